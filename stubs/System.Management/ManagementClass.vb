' Stand-in for WMI (System.Management): the few classes the library calls, answered from /proc, /sys and the network interfaces.
Namespace System.Management

    ''' <summary>
    ''' Unlike System.Management, where ManagementClass is a disposable component that queries WMI,
    ''' this stub keeps only the path and reads the machine through Win32.Ornekler each time
    ''' GetInstances is called.
    ''' </summary>
    Public Class ManagementClass
        Private ReadOnly _Yol As String

        Public Sub New(path As String)
            _Yol = path
        End Sub

        Public Function GetInstances() As ManagementObjectCollection
            Dim Sinif As String = _Yol.Substring(_Yol.LastIndexOf(":"c) + 1)
            Return New ManagementObjectCollection(Win32.Ornekler(Sinif))
        End Function
    End Class

    ''' <summary>
    ''' Unlike the library's collection, which is also an ICollection and IDisposable, this one only
    ''' counts and enumerates a fixed list.
    ''' </summary>
    Public Class ManagementObjectCollection
        Implements IEnumerable

        Private ReadOnly _Liste As List(Of ManagementObject)

        Friend Sub New(Liste As List(Of ManagementObject))
            _Liste = Liste
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Liste.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Liste.GetEnumerator()
        End Function
    End Class

    Public Class ManagementObject
        Private ReadOnly _Properties As New PropertyDataCollection()

        Friend Sub New(ParamArray Ozellikler As Object())
            For i As Integer = 0 To Ozellikler.Length - 1 Step 2
                _Properties.Ekle(CStr(Ozellikler(i)), Ozellikler(i + 1))
            Next
        End Sub

        ' Like WMI: a property of the class with no value gives Nothing, a name the class lacks throws.
        Default Public ReadOnly Property Item(propertyName As String) As Object
            Get
                Return _Properties(propertyName).Value
            End Get
        End Property

        Public ReadOnly Property Properties As PropertyDataCollection
            Get
                Return _Properties
            End Get
        End Property
    End Class

    Public Class PropertyDataCollection
        Implements IEnumerable

        Private ReadOnly _Liste As New List(Of PropertyData)

        Friend Sub Ekle(Ad As String, Deger As Object)
            _Liste.Add(New PropertyData(Ad, Deger))
        End Sub

        Default Public ReadOnly Property Item(propertyName As String) As PropertyData
            Get
                Dim Bulunan As PropertyData = _Liste.FirstOrDefault(Function(p) String.Equals(p.Name, propertyName, StringComparison.OrdinalIgnoreCase))
                If Bulunan Is Nothing Then Throw New ManagementException("Not found")
                Return Bulunan
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _Liste.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Liste.GetEnumerator()
        End Function
    End Class

    Public Class PropertyData
        Public ReadOnly Property Name As String
        Public ReadOnly Property Value As Object

        Friend Sub New(Ad As String, Deger As Object)
            Name = Ad
            Value = Deger
        End Sub
    End Class

    Public Class ManagementException
        Inherits SystemException

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace

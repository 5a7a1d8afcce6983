' Stand-in for the maker's settings module netwb.dll (not to be had): the library's Ayarlar.AyarlariYukle
' reads E1 and A1..D5 late-bound. The plain values come from netwb.ayar beside the library's DLL (KEY=value
' lines; the library loads this module from its bytes, so it has no place of its own)
' and are handed out encrypted with the library's own Crypto.ha under E1. It holds no licence of any kind.
Public Class Ayarlar
    Public ReadOnly Property E1 As String = "netwb yerine gecen ayar modulunun anahtar metni"

    Public ReadOnly Property ListeLisans As New Dictionary(Of String, String)

    Private Function Deger(Ad As String) As String
        Dim Dosya As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(TorriFen.v18.Genel.Crypto).Assembly.Location), "netwb.ayar")
        For Each Satir As String In IO.File.ReadAllLines(Dosya)
            If Satir.StartsWith(Ad & "=") Then Return TorriFen.v18.Genel.Crypto.ha(E1, Satir.Substring(Ad.Length + 1))
        Next
        Return String.Empty
    End Function

    Public ReadOnly Property A1 As String
        Get
            Return Deger("A1")
        End Get
    End Property
    Public ReadOnly Property A2 As String
        Get
            Return Deger("A2")
        End Get
    End Property
    Public ReadOnly Property A3 As String
        Get
            Return Deger("A3")
        End Get
    End Property
    Public ReadOnly Property A4 As String
        Get
            Return Deger("A4")
        End Get
    End Property
    Public ReadOnly Property A5 As String
        Get
            Return Deger("A5")
        End Get
    End Property
    Public ReadOnly Property B1 As String
        Get
            Return Deger("B1")
        End Get
    End Property
    Public ReadOnly Property B2 As String
        Get
            Return Deger("B2")
        End Get
    End Property
    Public ReadOnly Property B3 As String
        Get
            Return Deger("B3")
        End Get
    End Property
    Public ReadOnly Property C1 As String
        Get
            Return Deger("C1")
        End Get
    End Property
    Public ReadOnly Property C2 As String
        Get
            Return Deger("C2")
        End Get
    End Property
    Public ReadOnly Property C3 As String
        Get
            Return Deger("C3")
        End Get
    End Property
    Public ReadOnly Property D1 As String
        Get
            Return Deger("D1")
        End Get
    End Property
    Public ReadOnly Property D2 As String
        Get
            Return Deger("D2")
        End Get
    End Property
    Public ReadOnly Property D3 As String
        Get
            Return Deger("D3")
        End Get
    End Property
    Public ReadOnly Property D4 As String
        Get
            Return Deger("D4")
        End Get
    End Property
    Public ReadOnly Property D5 As String
        Get
            Return Deger("D5")
        End Get
    End Property
End Class

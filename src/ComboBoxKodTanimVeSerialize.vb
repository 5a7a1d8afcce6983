' Supplies two item types for DevExpress ComboBoxEdit lists, one keyed by a string code and one by
' an integer code, plus a wrapper around XmlSerializer. Items are created through YeniItem or
' Ekle, shown by their Tanim text and matched by code alone. KodSec then finds and selects an item
' by code, while KodVer, SqlKodVer and DegerBosMu read the current EditValue back and treat
' Nothing, DBNull or a foreign type as no selection. ClsSerialize keeps a template object whose
' runtime type drives XmlSerializer in both directions, writing to a string or file and reading
' from the string passed at construction. Option Strict Off lets the integer-to-string conversions
' below happen implicitly.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Drawing
Imports System.Management
Imports System.Xml.Serialization
Imports DevExpress.XtraEditors
Imports System.Math
Imports DevExpress.LookAndFeel
Imports System.Reflection
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraCharts
Imports DevExpress.XtraPivotGrid

Partial Public Module Genel

#Region "ComboboxKodTanimClass"

    ''' <summary>
    ''' Parametresi string olacak
    ''' Parametresi int olacak diye iki class oluşturduk.
    ''' Açıklama classta
    ''' </summary>
    Public Class ComboBoxKodTanimClassStr

        ''' <summary>
        ''' The combo box displays this value, so the user sees the description while the code stays
        ''' hidden.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Tanim
        End Function

        ''' <summary>
        ''' Two items are equal when their Kod values match, whatever their Tanim or spare fields
        ''' hold. Nothing, DBNull or any other type is never equal.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim Sonuc As Boolean
            'Eşit olmasını istediğimiz durumlar

            'Kod Eşit mi?
            If (obj Is Nothing OrElse obj Is DBNull.Value OrElse Not TypeOf obj Is ComboBoxKodTanimClassStr) Then
                Sonuc = False
            Else
                Dim _CbItemClass As ComboBoxKodTanimClassStr = CType(obj, ComboBoxKodTanimClassStr)
                Sonuc = _CbItemClass.Kod = Kod
            End If

            'EĞER EQUALS Metodunu kullanıyorsak Gethashcode'uda kullanmamız gerekmektedir. .net üste bazı şeyleri kontrol ediyor. o yüzden değiştirmedim.
            Return Sonuc
        End Function


#Region "Methods"

        ''' <summary>
        ''' The selection is cleared first, so a missed code leaves the editor empty rather than
        ''' keeping the old item. The first item whose Kod equals the argument is then selected and
        ''' True is returned; False means nothing matched. Every item in the list must be of this
        ''' class, because CType throws on any other item.
        ''' </summary>
        Public Shared Function KodSec(Cmb As DevExpress.XtraEditors.ComboBoxEdit, Kod As String) As Boolean
            AyarlarModulu.Ayarlar.AyarKontrol()

            Cmb.EditValue = DBNull.Value

            For i = 0 To Cmb.Properties.Items.Count - 1
                If CType(Cmb.Properties.Items(i), ComboBoxKodTanimClassStr).Kod = Kod Then
                    Cmb.EditValue = CType(Cmb.Properties.Items(i), ComboBoxKodTanimClassStr)
                    Return True
                End If
            Next
            Return False
        End Function

        Public Shared Function YeniItem(Kodu As String, Tanim As String) As ComboBoxKodTanimClassStr
            Return New ComboBoxKodTanimClassStr(Kodu, Tanim)
        End Function

        Public Shared Sub Temizle(Cmb As DevExpress.XtraEditors.ComboBoxEdit)
            Cmb.Properties.Items.Clear()
        End Sub

        ''' <summary>
        ''' Kodu is an Integer but the item stores a string code. With Option Strict Off it is
        ''' converted implicitly, so Ekle(cmb, 5, "Five") adds an item whose Kod is "5".
        ''' </summary>
        Public Shared Sub Ekle(Cmb As DevExpress.XtraEditors.ComboBoxEdit, Kodu As Integer, Tanimi As String)
            Cmb.Properties.Items.Add(YeniItem(Kodu, Tanimi))
        End Sub

        ''' <summary>Sql komut cümlesine veri eklemek için hazirlar. NULL olma durumuda dikkate alınmıştır.</summary>
        ''' <param name="Cmb">Combobox</param>
        Public Shared Function SqlKodVer(Cmb As DevExpress.XtraEditors.ComboBoxEdit) As String
            ' With no usable selection this returns the literal NULL without quotes, so the result
            ' can go straight into a SQL statement. Otherwise the Kod passes through
            ' Sql.SqlGuvenlikStr before it is returned.
            If Cmb Is Nothing OrElse IsNothing(Cmb.EditValue) OrElse IsDBNull(Cmb.EditValue) OrElse Not TypeOf Cmb.EditValue Is ComboBoxKodTanimClassStr Then
                Return "NULL"
            Else
                Return Sql.SqlGuvenlikStr(CType(Cmb.EditValue, ComboBoxKodTanimClassStr).Kod)
            End If
        End Function

        ''' <summary>Combobox seçili veriyi verir. Seçim yoksa String.Empty döner</summary>
        ''' <param name="Cmb">Combobox</param>
        Public Shared Function KodVer(Cmb As DevExpress.XtraEditors.ComboBoxEdit) As String
            ' Uses the same emptiness test as SqlKodVer, but an empty selection yields
            ' String.Empty. That result cannot be told apart from an item whose Kod is itself
            ' empty.
            If Cmb Is Nothing OrElse IsNothing(Cmb.EditValue) OrElse IsDBNull(Cmb.EditValue) OrElse Not TypeOf Cmb.EditValue Is ComboBoxKodTanimClassStr Then
                Return String.Empty
            Else
                Return CType(Cmb.EditValue, ComboBoxKodTanimClassStr).Kod
            End If
        End Function

        ''' <summary>
        ''' Also True for a live object of another type, such as an integer-class item. A False
        ''' result therefore means Deger can be cast to this class.
        ''' </summary>
        Public Shared Function DegerBosMu(Deger As Object) As Boolean
            Return (IsNothing(Deger) OrElse IsDBNull(Deger) OrElse Not TypeOf Deger Is ComboBoxKodTanimClassStr)
        End Function

        Public Sub New(Kod As String, Tanim As String)
            ' This call runs on every construction, so each YeniItem and Ekle call goes through it
            ' as well.
            AyarlarModulu.Ayarlar.AyarKontrol()

            Me.Kod = Kod
            Me.Tanim = Tanim
        End Sub

#End Region

#Region "Obje Variables"

        ''' <summary>
        ''' Kod is the identity used by Equals, KodSec and KodVer; Tanim is only display text.
        ''' </summary>
        Public Property Kod As String = String.Empty

        Public Property Tanim As String = String.Empty

        ''' <summary>
        ''' N1 through O4 are spare slots of each basic type that nothing in this file reads. They
        ''' keep their defaults until a caller sets them: 0, empty string, Date.MinValue, False and
        ''' Nothing.
        ''' </summary>
        Public Property N1 As Integer = 0

        Public Property N2 As Integer = 0

        Public Property N3 As Integer = 0

        Public Property N4 As Integer = 0

        Public Property D1 As Double = 0

        Public Property D2 As Double = 0

        Public Property D3 As Double = 0

        Public Property D4 As Double = 0

        Public Property S1 As String = String.Empty

        Public Property S2 As String = String.Empty

        Public Property S3 As String = String.Empty

        Public Property S4 As String = String.Empty

        Public Property T1 As Date = Date.MinValue

        Public Property T2 As Date = Date.MinValue

        Public Property T3 As Date = Date.MinValue

        Public Property T4 As Date = Date.MinValue

        Public Property B1 As Boolean = False

        Public Property B2 As Boolean = False

        Public Property B3 As Boolean = False

        Public Property B4 As Boolean = False

        Public Property O1 As Object = Nothing

        Public Property O2 As Object = Nothing

        Public Property O3 As Object = Nothing

        Public Property O4 As Object = Nothing


#End Region

    End Class

    ''' <summary>
    ''' Parametresi string olacak
    ''' Parametresi int olacak diye iki class oluşturduk.
    ''' Açıklama classta
    ''' </summary>
    Public Class ComboBoxKodTanimClassInt

        Public Overrides Function ToString() As String
            Return Tanim
        End Function

        ''' <summary>
        ''' Matches on the integer Kod only, so two items with code 3 are equal even if their texts
        ''' differ. A string-class item with Kod "3" is not equal, because the type check fails
        ''' first.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim Sonuc As Boolean
            'Eşit olmasını istediğimiz durumlar

            'Kod Eşit mi?
            If (obj Is Nothing OrElse obj Is DBNull.Value OrElse Not TypeOf obj Is ComboBoxKodTanimClassInt) Then
                Sonuc = False
            Else
                Dim _CbItemClass As ComboBoxKodTanimClassInt = CType(obj, ComboBoxKodTanimClassInt)
                Sonuc = _CbItemClass.Kod = Kod
            End If

            'EĞER EQUALS Metodunu kullanıyorsak Gethashcode'uda kullanmamız gerekmektedir. .net üste bazı şeyleri kontrol ediyor. o yüzden değiştirmedim.
            Return Sonuc
        End Function

#Region "Methods"

        ''' <summary>
        ''' The same search as the string version, but the comparison is numeric, so 7 matches only
        ''' an item whose Kod is 7, and the first such item wins.
        ''' </summary>
        Public Shared Function KodSec(Cmb As DevExpress.XtraEditors.ComboBoxEdit, Kod As Integer) As Boolean
            AyarlarModulu.Ayarlar.AyarKontrol()


            Cmb.EditValue = DBNull.Value

            For i = 0 To Cmb.Properties.Items.Count - 1
                If CType(Cmb.Properties.Items(i), ComboBoxKodTanimClassInt).Kod = Kod Then
                    Cmb.EditValue = CType(Cmb.Properties.Items(i), ComboBoxKodTanimClassInt)
                    Return True
                End If
            Next
            Return False
        End Function

        Public Shared Function YeniItem(Kodu As Integer, Tanim As String) As ComboBoxKodTanimClassInt
            Return New ComboBoxKodTanimClassInt(Kodu, Tanim)
        End Function

        Public Shared Sub Temizle(Cmb As DevExpress.XtraEditors.ComboBoxEdit)
            Cmb.Properties.Items.Clear()
        End Sub

        ''' <summary>
        ''' Here Kodu already has the item's Kod type, so no conversion takes place.
        ''' </summary>
        Public Shared Sub Ekle(Cmb As DevExpress.XtraEditors.ComboBoxEdit, Kodu As Integer, Tanimi As String)
            Cmb.Properties.Items.Add(YeniItem(Kodu, Tanimi))
        End Sub


        ''' <summary>Sql komut cümlesine veri eklemek için hazirlar. NULL olma durumuda dikkate alınmıştır. </summary>
        ''' <param name="Cmb">Combobox</param>
        Public Shared Function SqlKodVer(Cmb As DevExpress.XtraEditors.ComboBoxEdit) As String
            ' The integer code is returned as unquoted text, so Kod 42 gives "42" and no selection
            ' gives "NULL". Option Strict Off converts the Integer to String on return.
            If Cmb Is Nothing OrElse IsNothing(Cmb.EditValue) OrElse IsDBNull(Cmb.EditValue) OrElse Not TypeOf Cmb.EditValue Is ComboBoxKodTanimClassInt Then
                Return "NULL"
            Else
                Return CType(Cmb.EditValue, ComboBoxKodTanimClassInt).Kod
            End If
        End Function

        ''' <summary>
        ''' Returning a nullable keeps an absent selection (Nothing) distinct from a real item whose
        ''' Kod is 0.
        ''' </summary>
        Public Shared Function KodVer(Cmb As DevExpress.XtraEditors.ComboBoxEdit) As Integer?
            If Cmb Is Nothing OrElse IsNothing(Cmb.EditValue) OrElse IsDBNull(Cmb.EditValue) OrElse Not TypeOf Cmb.EditValue Is ComboBoxKodTanimClassInt Then
                Return Nothing
            Else
                Return CType(Cmb.EditValue, ComboBoxKodTanimClassInt).Kod
            End If
        End Function

        Public Shared Function DegerBosMu(Deger As Object) As Boolean
            Return (IsNothing(Deger) OrElse IsDBNull(Deger) OrElse Not TypeOf Deger Is ComboBoxKodTanimClassInt)
        End Function

        Public Sub New(Kod As Integer, Tanim As String)
            AyarlarModulu.Ayarlar.AyarKontrol()

            Me.Kod = Kod
            Me.Tanim = Tanim
        End Sub

#End Region


#Region "Obje Variables"

        Public Property Kod As Integer = 0

        Public Property Tanim As String = String.Empty

        Public Property N1 As Integer = 0

        Public Property N2 As Integer = 0

        Public Property N3 As Integer = 0

        Public Property N4 As Integer = 0

        Public Property D1 As Double = 0

        Public Property D2 As Double = 0

        Public Property D3 As Double = 0

        Public Property D4 As Double = 0

        Public Property S1 As String = String.Empty

        Public Property S2 As String = String.Empty

        Public Property S3 As String = String.Empty

        Public Property S4 As String = String.Empty

        Public Property T1 As Date = Date.MinValue

        Public Property T2 As Date = Date.MinValue

        Public Property T3 As Date = Date.MinValue

        Public Property T4 As Date = Date.MinValue

        Public Property B1 As Boolean = False

        Public Property B2 As Boolean = False

        Public Property B3 As Boolean = False

        Public Property B4 As Boolean = False

        Public Property O1 As Object = Nothing

        Public Property O2 As Object = Nothing

        Public Property O3 As Object = Nothing

        Public Property O4 As Object = Nothing


#End Region

    End Class

#End Region


End Module

#Region "Serilize İşlemleri"

Partial Public Module Genel

    Partial Public Class ClsSerialize

        ''' <summary>
        ''' Only the runtime type of Cls reaches XmlSerializer, and its current value is what
        ''' ToXMLStr writes.
        ''' </summary>
        Private Property Cls As Object

        ''' <summary>
        ''' Only the two-argument constructor sets Str, so XMLToCls needs an instance built that
        ''' way.
        ''' </summary>
        Private Property Str As String

        ''' <summary>
        ''' When True, every caught exception is passed to NetLog.HataGoster. When False, failures
        ''' show only through the False, empty or Nothing results.
        ''' </summary>
        Property HataGoster As Boolean = True

        Private NameSpaceListe As New List(Of ClsNameSpace)

        ''' <summary>
        ''' The StringWriter in ToXMLStr reports this encoding, and XmlSerializer names it in the
        ''' XML declaration it writes.
        ''' </summary>
        Property Encode As Encoding = Encoding.UTF8

        Sub New(_Cls As Object)
            Me.Cls = _Cls
            ' The empty prefix and namespace pair is registered during construction, so
            ' NameSpaceVer already holds it before any serialization call.
            NameSpaceEkle("", "")
        End Sub

        Sub New(_Cls As Object, _Str As String)
            Me.Cls = _Cls
            Str = _Str
            NameSpaceEkle("", "")
        End Sub

        ''' <summary>
        ''' Cancelling the dialog returns False without writing anything; the chosen path is handed
        ''' to the overload below.
        ''' </summary>
        Function ToXML() As Boolean
            Dim _Sfd As New System.Windows.Forms.SaveFileDialog
            _Sfd.Title = "Kayıt yolunu belirtin..."
            _Sfd.Filter = "Metin Dosyası|*.txt"

            If _Sfd.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Return False

            Return ToXML(_Sfd.FileName)
        End Function

        Function ToXML(Yol As String) As Boolean
            Try
                ' ToXMLStr returns an empty string instead of throwing, so a failed serialization
                ' returns False here before the file is touched. Otherwise an existing file at this
                ' path is replaced.
                Dim Xml As String = ToXMLStr()
                If String.IsNullOrEmpty(Xml) Then Return False
                Dim IO As New StreamWriter(Yol)
                IO.Write(Xml)
                IO.Flush()
                IO.Close()
                IO.Dispose()

                Return True
            Catch ex As Exception
                If HataGoster Then NetLog.HataGoster(ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Any failure is caught and turned into String.Empty, including a Nothing Cls whose
        ''' GetType call throws or a type XmlSerializer cannot handle. ToXML relies on that empty
        ''' result.
        ''' </summary>
        Function ToXMLStr() As String
            Dim Sonuc As String = String.Empty
            Try

                Dim Yaz As New StringWriter(Encode)
                Dim CXml As XmlSerializer
                ' The serializer is built from the runtime type, so a derived object is written
                ' under its own type rather than a declared base type.
                CXml = New XmlSerializer(Cls.GetType)
                CXml.Serialize(Yaz, Cls, NameSpaceVer)
                Sonuc = Yaz.ToString
                Yaz.Close()
                Yaz.Dispose()
                Yaz = Nothing

            Catch ex As Exception
                If HataGoster Then NetLog.HataGoster(ex)
                Sonuc = String.Empty
            End Try

            Return Sonuc
        End Function

        ''' <summary>
        ''' Deserializes Str into a new object of Cls's runtime type and returns it as Object. Cls
        ''' itself is not changed, so callers cast the result.
        ''' </summary>
        Function XMLToCls() As Object
            Dim Sonuc As Object
            Try
                ' An empty Str raises a deliberate exception, which the Catch reports and turns
                ' into Nothing, the same result as malformed XML.
                If String.IsNullOrEmpty(Str) Then Throw New Exception("Xml yüklenmeden DeSerialize işlemi yapılamaz!")

                Dim Oku As New StringReader(Str)
                Dim Xml As XmlSerializer
                Xml = New XmlSerializer(Cls.GetType)
                Sonuc = Xml.Deserialize(Oku)

                Oku.Close()
                Oku.Dispose()
                Oku = Nothing

            Catch ex As Exception
                Sonuc = Nothing
                If HataGoster Then Genel.NetLog.HataGoster(ex)
            End Try
            Return Sonuc
        End Function

    End Class

End Module

#End Region

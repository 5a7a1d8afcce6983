Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports System.Net
Imports System.Net.Mail
Imports System.Management
Imports System.Drawing

Partial Public Module Genel

    Partial Public Class Crypto
        ''' <summary>
        ''' Holds the four strings that key the cipher: PassPhrase feeds key derivation, SaltValue
        ''' and InitVector are used as ASCII bytes, and Metin is the key text that the one-argument
        ''' DeCrypto passes on.
        ''' </summary>
        Private Class ClsAnahtar
            Friend Property Metin As String = String.Empty
            Friend Property PassPhrase As String = String.Empty
            Friend Property SaltValue As String = String.Empty
            Friend Property InitVector As String = String.Empty
        End Class

        Private Shared CryptoAnahtarCls As ClsAnahtar

        ''' <summary>
        ''' Decrypts with the shared CryptoAnahtarCls, so that field must already hold a key set
        ''' when this is called.
        ''' </summary>
        Public Shared Function DeCrypto(ByVal cipherText As String) As String
            Return DeCrypto(CryptoAnahtarCls.Metin, cipherText)
        End Function

        ''' <summary>
        ''' Encrypts plainText with the key set CryptoClsVer returns for CryptoMetni, giving Base64
        ''' text that the two-argument DeCrypto reverses with the same CryptoMetni. Null or empty
        ''' input gives an empty string, and so does any failure, because every exception is caught.
        ''' </summary>
        Public Overloads Shared Function ha(ByVal CryptoMetni As String, ByVal plainText As String) As String
            Ayarlar.AyarKontrol()
            If String.IsNullOrEmpty(plainText) Then Return String.Empty
            Try
                Dim _CryptoAnahtarCls As ClsAnahtar = CryptoClsVer(CryptoMetni)
                ' The IV bytes must come to 16, the Rijndael default block size, or
                ' CreateEncryptor throws and the method returns an empty string.
                Dim initVectorBytes As Byte() = Encoding.ASCII.GetBytes(_CryptoAnahtarCls.InitVector)
                Dim saltValueBytes As Byte() = Encoding.ASCII.GetBytes(_CryptoAnahtarCls.SaltValue)
                ' The text is encoded as UTF-16, two bytes per character, and DeCrypto decodes
                ' with the same encoding.
                Dim plainTextBytes As Byte() = Encoding.Unicode.GetBytes(plainText)
                ' PBKDF2 derives the key from PassPhrase and the salt with two iterations, and 32
                ' bytes gives a 256-bit key. Both methods must use the same count and length or
                ' decryption fails.
                Dim password As New Rfc2898DeriveBytes(_CryptoAnahtarCls.PassPhrase, saltValueBytes, 2)
                Dim keyBytes As Byte() = password.GetBytes(32)
                ' CBC with the default PKCS7 padding always yields whole 16-byte blocks. For
                ' example, 10 characters give 20 bytes, which encrypt to 32.
                Dim symmetricKey As New RijndaelManaged() With {.Mode = CipherMode.CBC}
                Dim encryptor As ICryptoTransform = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes)
                Dim memoryStream As New MemoryStream()
                Dim cryptoStream As New CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write)
                cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)
                ' FlushFinalBlock writes the padded last block; without it the ciphertext would be
                ' cut short.
                cryptoStream.FlushFinalBlock()
                Dim cipherTextBytes As Byte() = memoryStream.ToArray()
                memoryStream.Close()
                cryptoStream.Close()
                Dim cipherText As String = Convert.ToBase64String(cipherTextBytes)
                Return cipherText
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Reverses ha: it Base64-decodes the text, derives the same key and IV from CryptoMetni
        ''' and decodes the result as UTF-16. Empty input, bad Base64, a wrong key or bad padding
        ''' all end as an empty string.
        ''' </summary>
        Public Shared Function DeCrypto(ByVal CryptoMetni As String, ByVal cipherText As String) As String
            Ayarlar.AyarKontrol()
            If String.IsNullOrEmpty(cipherText) Then Return String.Empty
            Try
                Dim _CryptoAnahtarCls As ClsAnahtar = CryptoClsVer(CryptoMetni)
                Dim initVectorBytes As Byte() = Encoding.ASCII.GetBytes(_CryptoAnahtarCls.InitVector)
                Dim saltValueBytes As Byte() = Encoding.ASCII.GetBytes(_CryptoAnahtarCls.SaltValue)
                Dim cipherTextBytes As Byte() = Convert.FromBase64String(cipherText)
                Dim password As New Rfc2898DeriveBytes(_CryptoAnahtarCls.PassPhrase, saltValueBytes, 2)
                Dim keyBytes As Byte() = password.GetBytes(32)
                Dim symmetricKey As New RijndaelManaged() With {.Mode = CipherMode.CBC}
                Dim decryptor As ICryptoTransform = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)
                Dim memoryStream As New MemoryStream(cipherTextBytes)
                Dim cryptoStream As New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read)
                ' Padded plaintext is never longer than its ciphertext, so this buffer (upper
                ' bound cipherTextBytes.Length, one extra byte) is large enough.
                Dim plainTextBytes As Byte() = New Byte(cipherTextBytes.Length) {}
                Dim decryptedByteCount As Integer = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length)
                memoryStream.Close()
                cryptoStream.Close()
                ' Only the decryptedByteCount bytes actually read are decoded, which drops the
                ' unused tail of the buffer.
                Dim plainText As String = Encoding.Unicode.GetString(plainTextBytes, 0, decryptedByteCount)
                Return plainText
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function

    End Class

    ''' <summary>
    ''' Each enum member name is passed as a WMI property name, so a member must spell a property of
    ''' its WMI class exactly.
    ''' </summary>
    Public Class DonanimBilgileri

        Public Enum Islemci
            UniqueId
            ProcessorId
            Name
        End Enum
        Public Enum Bios
            Manufacturer
            SMBIOSBIOSVersion
            IdentificationCode
            SerialNumber
            ReleaseDate
            Version
        End Enum
        Public Enum Disk
            Model
            Manufacturer
            Signature
            TotalHeads
        End Enum
        Public Enum Anakart
            Model
            Manufacturer
            Name
            SerialNumber
        End Enum
        Public Enum EkranKarti
            DriverVersion
            Name
        End Enum

        ''' <summary>
        ''' Walks every instance of the WMI class Tablo and returns the first non-empty value of
        ''' Alan, or an empty string when none has one. When Kisit is given, only instances whose
        ''' Kisit property reads as Boolean True count.
        ''' </summary>
        Private Shared Function Sorgula(Tablo As String, Alan As String, Optional Kisit As String = "") As String
            Ayarlar.AyarKontrol()
            Dim Sonuc As String = String.Empty
            For Each Obj As ManagementObject In New ManagementClass(Tablo).GetInstances()
                ' Boolean.ToString gives "True", which is the text this test matches.
                If String.IsNullOrEmpty(Kisit) OrElse Obj(Kisit).ToString = "True" Then
                    ' Once Sonuc holds a value, later instances are skipped, so the first match
                    ' wins.
                    If String.IsNullOrEmpty(Sonuc) Then
                        ' A null property value makes ToString throw; the catch leaves Sonuc empty
                        ' so the next instance is tried.
                        Try
                            Sonuc = Obj(Alan).ToString()
                        Catch
                        End Try
                    End If
                End If
            Next
            Return Sonuc
        End Function

        Public Shared Function IslemciId(Tip As DonanimBilgileri.Islemci) As String
            Return Sorgula(Tablo:="Win32_Processor", Alan:=Tip.ToString())
        End Function

        Public Shared Function BiosId(Tip As Bios) As String
            Return Sorgula(Tablo:="Win32_BIOS", Alan:=Tip.ToString())
        End Function

        Public Shared Function DiskId(Tip As Disk) As String
            Return Sorgula(Tablo:="Win32_DiskDrive", Alan:=Tip.ToString())
        End Function

        Public Shared Function AnaKartId(Tip As Anakart) As String
            Return Sorgula(Tablo:="Win32_BaseBoard", Alan:=Tip.ToString())
        End Function

        Public Shared Function EkranKartiId(Tip As EkranKarti) As String
            Return Sorgula(Tablo:="Win32_VideoController", Alan:=Tip.ToString())
        End Function

        Public Shared Function MacAdress() As String
            ' Only adapters with IPEnabled set are considered, so the result is the MAC of the
            ' first IP-enabled adapter that reports one.
            Return Sorgula(Tablo:="Win32_NetworkAdapterConfiguration", Alan:="MACAddress", Kisit:="IPEnabled")
        End Function
    End Class

    ''' <summary>
    ''' Sends mail through SmtpClient with the server, account and port fixed by the constructor.
    ''' Everything else is set through properties before Gonder or HazirKalipGonder is called.
    ''' </summary>
    Public Class Mail
        Property KullaniciGorunumAdi As String
        Private Property MailSunucu As String
        Private Property KullaniciAdi As String
        Private Property Parola As String
        Private Property Port As Integer = 25
        Property EnableSSL As Boolean = True
        ''' <summary>
        ''' When this is empty, KullaniciAdi becomes the sender address, so the user name must then
        ''' be a valid e-mail address or MailAddress throws.
        ''' </summary>
        Property GonderenAdresi As String = String.Empty
        Property Baslik As String
        Property HazirMailBaslik As String = "Bilgilendirme Servisi"
        Property Mesaj As String
        Property EkListesi As New List(Of String)()
        Property Domain As String = String.Empty
        Property SmtpTargetName As String = String.Empty
        ''' <summary>
        ''' Only each entry's Address is copied into the message, so recipient display names are
        ''' dropped.
        ''' </summary>
        Property MailListe As New Net.Mail.MailAddressCollection()

        ''' <summary>
        ''' Only one attachment can be given here; more are added through EkListesi.
        ''' </summary>
        Public Sub New(_MailSunucu As String, _KullaniciAdi As String, _Parola As String, Optional _Port As Integer = 25, Optional _DosyaEki As String = Nothing)
            Ayarlar.AyarKontrol()
            MailSunucu = _MailSunucu
            KullaniciAdi = _KullaniciAdi
            Parola = _Parola
            Port = _Port
            If Not String.IsNullOrEmpty(_DosyaEki) Then EkListesi.Add(_DosyaEki)
        End Sub

        Public Sub Gonder()
            Ayarlar.AyarKontrol()
            Dim MailMesaji As New MailMessage()
            'From
            If String.IsNullOrEmpty(GonderenAdresi) Then
                ' IIf picks the display name: KullaniciGorunumAdi when it is set, otherwise the
                ' address itself.
                MailMesaji.From = New MailAddress(KullaniciAdi, IIf(String.IsNullOrEmpty(KullaniciGorunumAdi), KullaniciAdi, KullaniciGorunumAdi))
            Else
                MailMesaji.From = New MailAddress(GonderenAdresi, IIf(String.IsNullOrEmpty(KullaniciGorunumAdi), GonderenAdresi, KullaniciGorunumAdi))
            End If
            'To
            For i As Integer = 0 To MailListe.Count - 1
                MailMesaji.[To].Add(MailListe(i).Address)
            Next
            'Subject
            MailMesaji.Subject = Baslik
            'Encoding
            MailMesaji.BodyEncoding = Encoding.GetEncoding("utf-8")
            'Dosya Eki
            For i As Integer = 0 To EkListesi.Count - 1
                ' Each attachment opens its file by path, so a missing file throws here, before
                ' anything is sent.
                MailMesaji.Attachments.Add(New Net.Mail.Attachment(EkListesi(i)))
            Next
            'Mail icerigi
            Dim Alternatif1 As AlternateView = AlternateView.CreateAlternateViewFromString(Regex.Replace(Mesaj, "<(.|\n)*?>", String.Empty), Nothing, "text/plain")
            ' The plain view above strips everything between angle brackets with a lazy match, so
            ' "<b>Hi</b>" becomes "Hi" while entities stay. Plain is added before HTML; in
            ' multipart/alternative a client shows the last part it supports, so HTML is shown
            ' where it can be.
            Dim Alternatif2 As AlternateView = AlternateView.CreateAlternateViewFromString(Mesaj, Nothing, "text/html")
            MailMesaji.AlternateViews.Add(Alternatif1)
            MailMesaji.AlternateViews.Add(Alternatif2)
            'Mail Gonder

            Dim SmtpGonder As New SmtpClient()
            SmtpGonder.Host = MailSunucu
            SmtpGonder.Port = Port
            SmtpGonder.EnableSsl = EnableSSL
            ' Domain is passed only when it is set, which selects the three-argument credential.
            If String.IsNullOrEmpty(Domain) Then
                SmtpGonder.Credentials = New NetworkCredential(KullaniciAdi, Parola)
            Else
                SmtpGonder.Credentials = New NetworkCredential(KullaniciAdi, Parola, Domain)
            End If
            If Not String.IsNullOrEmpty(SmtpTargetName) Then
                SmtpGonder.TargetName = SmtpTargetName
            End If
            ''
            Dim OzelHata As Exception = Nothing
            ' The send error is held so that Finally can dispose the views, client and message
            ' first. It is rethrown afterwards, so the caller still sees the failure.
            Try
                SmtpGonder.Send(MailMesaji)
            Catch ex As Exception
                OzelHata = ex
            Finally
                Alternatif1.Dispose()
                Alternatif1 = Nothing
                Alternatif2.Dispose()
                Alternatif2 = Nothing
                SmtpGonder.Dispose()
                SmtpGonder = Nothing
                MailMesaji.Dispose()
                MailMesaji = Nothing
            End Try
            If OzelHata IsNot Nothing Then
                Throw OzelHata
            End If
        End Sub

        ''' <summary>
        ''' Sends Mesaj inside a fixed HTML table: a header row with two images and HazirMailBaslik,
        ''' then Mesaj in a full-width cell. Sender, recipients, SMTP setup and error handling match
        ''' Gonder, but EkListesi is not attached here.
        ''' </summary>
        Public Sub HazirKalipGonder()
            Ayarlar.AyarKontrol()
            'Mesaj
            Dim NetTabloMail As String = Nothing
            ' Mesaj and HazirMailBaslik are inserted as they stand, so any HTML in them is
            ' rendered in the HTML view.
            NetTabloMail &= "<table border='0' width='100%' cellspacing='0' cellpadding='0'>"
            NetTabloMail &= "   <tr>"
            NetTabloMail &= "       <td width='15%' height='43'>"
            NetTabloMail &= "       <img border='0' src='http://www.firma.example/imajlar/mail_logo.png' width='187' height='43'></td>"
            NetTabloMail &= "       <td width='85%' height='43'><b><font face='Tahoma' color='#808080'>&nbsp;<font size='2'>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & HazirMailBaslik & "</font></font></b></td>"
            NetTabloMail &= "   </tr>"
            NetTabloMail &= "   <tr>"
            NetTabloMail &= "       <td colspan='2' height='12'>"
            NetTabloMail &= "       <img border='0' src='http://www.firma.example/imajlar/mail_logo_alt.png' width='776' height='10'></td>"
            NetTabloMail &= "   </tr>"
            NetTabloMail &= "   <tr>"
            NetTabloMail &= "       <td colspan='2'>" & Mesaj & "</td>"
            NetTabloMail &= "   </tr>"
            NetTabloMail &= "</table>"
            ''
            Dim MailMesaji As New MailMessage()
            'From
            If String.IsNullOrEmpty(GonderenAdresi) Then
                MailMesaji.From = New MailAddress(KullaniciAdi, IIf(String.IsNullOrEmpty(KullaniciGorunumAdi), KullaniciAdi, KullaniciGorunumAdi))
            Else
                MailMesaji.From = New MailAddress(GonderenAdresi, IIf(String.IsNullOrEmpty(KullaniciGorunumAdi), GonderenAdresi, KullaniciGorunumAdi))
            End If
            'To
            For i As Integer = 0 To MailListe.Count - 1
                MailMesaji.[To].Add(MailListe(i).Address)
            Next
            'Subject
            MailMesaji.Subject = Baslik
            'Encoding
            MailMesaji.BodyEncoding = Encoding.GetEncoding("utf-8")
            'Mail icerigi
            Dim Alternatif1 As AlternateView = AlternateView.CreateAlternateViewFromString(Regex.Replace(NetTabloMail, "<(.|\n)*?>", String.Empty), Nothing, "text/plain")
            ' The plain view strips tags from the whole table, so it carries the header title
            ' followed by Mesaj's text, with &nbsp; entities left as written.
            Dim Alternatif2 As AlternateView = AlternateView.CreateAlternateViewFromString(NetTabloMail, Nothing, "text/html")
            MailMesaji.AlternateViews.Add(Alternatif1)
            MailMesaji.AlternateViews.Add(Alternatif2)
            'Mail Gonder
            Dim SmtpGonder As New SmtpClient()
            SmtpGonder.Host = MailSunucu
            SmtpGonder.Port = Port
            SmtpGonder.EnableSsl = EnableSSL
            If String.IsNullOrEmpty(Domain) Then
                SmtpGonder.Credentials = New NetworkCredential(KullaniciAdi, Parola)
            Else
                SmtpGonder.Credentials = New NetworkCredential(KullaniciAdi, Parola, Domain)
            End If
            If Not String.IsNullOrEmpty(SmtpTargetName) Then
                SmtpGonder.TargetName = SmtpTargetName
            End If
            ''
            Dim OzelHata As Exception = Nothing
            Try
                SmtpGonder.Send(MailMesaji)
            Catch ex As Exception
                OzelHata = ex
            Finally
                Alternatif1.Dispose()
                Alternatif1 = Nothing
                Alternatif2.Dispose()
                Alternatif2 = Nothing
                SmtpGonder.Dispose()
                SmtpGonder = Nothing
                MailMesaji.Dispose()
                MailMesaji = Nothing
            End Try
            If OzelHata IsNot Nothing Then
                Throw OzelHata
            End If
        End Sub
    End Class

    Public Class WindowsKontrol
        ''' <summary>
        ''' Keeps the process KlavyeAc started, so a second call while that process is still running
        ''' starts nothing.
        ''' </summary>
        Private Shared OskIslem As Process = Nothing
        Public Shared Sub KlavyeAc()
            Try
                ' A keyboard is started only when none was started yet or the last one has exited,
                ' and the exited Process object is released first.
                If (OskIslem Is Nothing) OrElse (OskIslem.HasExited) Then
                    If (Not OskIslem Is Nothing) AndAlso (OskIslem.HasExited) Then
                        OskIslem.Close()
                        OskIslem.Dispose()
                        OskIslem = Nothing
                    End If
                    ' On 64-bit Windows, TabTip is tried first, then osk.exe in System32, then
                    ' Sysnative, the alias a 32-bit process uses to reach the real System32 when
                    ' redirection hides osk.exe.
                    If System.Environment.Is64BitOperatingSystem Then
                        If Dosya.VarMi("c:\Program Files\Common Files\Microsoft Shared\ink\TabTip.exe") Then
                            OskIslem = Process.Start("c:\Program Files\Common Files\Microsoft Shared\ink\TabTip.exe")
                        ElseIf Dosya.VarMi(Environment.GetEnvironmentVariable("WINDIR") & "\System32\osk.exe") Then
                            OskIslem = Process.Start(Environment.GetEnvironmentVariable("WINDIR") & "\System32\osk.exe")
                        Else
                            OskIslem = Process.Start(Environment.GetEnvironmentVariable("WINDIR") & "\Sysnative\osk.exe")
                        End If
                    Else
                        ' On 32-bit Windows the programs are started by name and found through the
                        ' search path.
                        If Dosya.VarMi("c:\Program Files\Common Files\Microsoft Shared\ink\TabTip.exe") Then
                            OskIslem = Process.Start("TabTip")
                        Else
                            OskIslem = Process.Start("osk")
                        End If
                    End If
                End If
            Catch ex As Exception
                NetLog.Hata(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Kills every process named osk or TabTip, including ones KlavyeAc did not start. An
        ''' exception from Kill ends the remaining kills and is ignored.
        ''' </summary>
        Public Shared Sub KlavyeKapat()
            Dim ProcOsk() As Process = Process.GetProcessesByName("osk")
            Dim ProcTabTip() As Process = Process.GetProcessesByName("TabTip")
            Try
                For Each proc As Process In ProcOsk
                    proc.Kill()
                Next
                For Each proc As Process In ProcTabTip
                    proc.Kill()
                Next
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Public Class DosyaIconClass
        ''' <summary>
        ''' With nIcons set to 1, one icon is extracted at nIconIndex, and the large and small
        ''' handles come back through the ByRef arguments.
        ''' </summary>
        Public Declare Ansi Function ExtractIconEx Lib "shell32.dll" (ByVal lpszFile As String, ByVal nIconIndex As IntPtr, ByRef phiconLarge As IntPtr, ByRef phiconSmall As IntPtr, ByVal nIcons As Integer) As IntPtr

        ''' <summary>
        ''' RegistryKey.ToString gives the hive name, so this becomes "HKEY_CLASSES_ROOT\", the
        ''' prefix Registry.GetValue needs for a full key path.
        ''' </summary>
        Private regKey As String = My.Computer.Registry.ClassesRoot.ToString & "\"

        ''' <summary>
        ''' Returns an Icon over the large handle only; the small handle is not used.
        ''' </summary>
        Private Function getIconFromEx(ByVal Dosya As String, ByVal index As Integer) As Object
            Dim handle As IntPtr = CType(index, IntPtr)
            Dim Buyuk, Kucuk As IntPtr
            ExtractIconEx(Dosya, handle, Buyuk, Kucuk, 1)
            Return Icon.FromHandle(Buyuk)
        End Function

        ''' <summary>
        ''' Builds a "path,index" icon location for the file's extension and extracts that icon.
        ''' Files ending in .exe use shell32.dll index 2, registered types use their DefaultIcon
        ''' value, and shell32.dll index 0 is the fallback.
        ''' </summary>
        Public Function getIcon(ByVal DosyaYolu As String) As Icon
            Dim uzantiValue As String = New FileInfo(DosyaYolu).[Extension]
            ' The default value of the extension's key names its file type, and it is Nothing when
            ' the extension is not registered.
            Dim dosyaTurValue As String = CStr(My.Computer.Registry.GetValue(regKey & uzantiValue, "", Nothing))
            Dim iconPathValue As String = ""
            Try
                If uzantiValue = ".exe" Then
                    iconPathValue = "shell32.dll,2"
                ElseIf Not String.IsNullOrEmpty(dosyaTurValue) Then
                    If Not My.Computer.Registry.GetValue(regKey & dosyaTurValue & "\DefaultIcon", "", Nothing) = Nothing Then
                        iconPathValue = CStr(My.Computer.Registry.GetValue(regKey & dosyaTurValue & "\DefaultIcon", "", Nothing))
                    Else
                        iconPathValue = "shell32.dll,0"
                    End If
                ElseIf uzantiValue = "dir" Then
                    iconPathValue = "shell32.dll,4"
                End If
                ' Values shorter than five characters, including the empty starting value, fall
                ' back to shell32.dll index 0.
                If iconPathValue.Length < 5 Then
                    iconPathValue = "shell32.dll,0"
                End If
                ' A location without an index gets ",0", so the split below always has a second
                ' part.
                If Not iconPathValue.Contains(",") Then iconPathValue &= ",0"
            Catch ex As Exception
            End Try
            ' The text before the first comma is the file, trimmed of spaces and quotes, and the
            ' text after it is the index. For example, a quoted C:\App\x.exe followed by ", 1"
            ' gives the file C:\App\x.exe and index 1.
            Return CType(getIconFromEx(iconPathValue.Split(","c)(0).Trim(" "c).Trim(ControlChars.Quote), CInt(iconPathValue.Split(","c)(1).Trim(" "c))), Icon)
        End Function
    End Class

    ''' <summary>
    ''' Collects tables in one private DataSet so relations can join them, then hands back single
    ''' tables or the whole set.
    ''' </summary>
    Public Class DataTableIliskilendir
        Private Ds As New DataSet()

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Renames the table and adds it to the set, where names must be unique. A table already
        ''' owned by another DataSet cannot be added, but a copy from DataTableAktar can.
        ''' </summary>
        Public Sub DataTableEkle(_Dt As DataTable, TableName As String)
            _Dt.TableName = TableName
            Ds.Tables.Add(_Dt)
        End Sub

        Public Sub IliskiEkle(IliskiAdi As String, ParentCol As DataColumn, ChildCol As DataColumn)
            ' Both columns must belong to tables already in the set. By default the relation also
            ' adds constraints, so parent values must be unique and every child value needs a
            ' parent row, or Add throws.
            Ds.Relations.Add(IliskiAdi, ParentCol, ChildCol)
        End Sub

        ''' <summary>
        ''' Copies column names, types and values into a new table that has no DataSet, keys or
        ''' constraints; rows keep the source order.
        ''' </summary>
        Public Function DataTableAktar(Dt As DataTable) As DataTable
            Dim NetDt As New DataTable()
            For i As Integer = 0 To Dt.Columns.Count - 1
                ' Columns.Add returns the new column, and its type is set while the table still
                ' has no rows.
                NetDt.Columns.Add(Dt.Columns(i).ColumnName).DataType = Dt.Columns(i).DataType
            Next
            Dim _NetDr As DataRow
            For R As Integer = 0 To Dt.Rows.Count - 1
                _NetDr = NetDt.Rows.Add()
                For C As Integer = 0 To Dt.Columns.Count - 1
                    _NetDr(C) = Dt.Rows(R)(C)
                Next
            Next
            Return NetDt
        End Function

        ''' <summary>
        ''' Returns Nothing when no table has that name; an index overload out of range throws
        ''' instead.
        ''' </summary>
        Public Overridable Function ToDt(TableName As String) As DataTable
            Return Ds.Tables(TableName)
        End Function

        Public Overridable Function ToDt(TableIndex As Integer) As DataTable
            Return Ds.Tables(TableIndex)
        End Function

        Public Overridable Function ToDs() As DataSet
            Return Ds
        End Function
    End Class

    Public Class FisNo
        ''' <summary>
        ''' Increments the number at the end of a document number and keeps the total length. The
        ''' text is split into a prefix (letters plus zeros) and the digits after it, and the prefix
        ''' is then rejoined with that number plus one.
        ''' </summary>
        Public Shared Function SeriArtir(Numara As String) As String
            Dim NumaraHanesi As Integer = Numara.Length
            Dim _NetNumara As String = Numara

            Dim SeriOnTakisi As String = Nothing
            ' Leading zeros move into the prefix, so "0012" leaves prefix "00" and "12". A first
            ' character other than zero moves nothing.
            For F As Integer = 0 To Numara.Length - 1
                Dim Karakter As Char = Numara(F)
                If Karakter.ToString <> "0" Then 'Sıfır harici bir karakterse
                    SeriOnTakisi &= KarakterAl(Numara, F, Enums.KarakterAlSil.Bastan)
                    Numara = KarakterSil(Numara, F, Enums.KarakterAlSil.Bastan)
                    Exit For
                End If
            Next

            'Seri Takibinde Bas taraftaki String karakter hariç Sayi arıyorum
            For i As Integer = Numara.Length - 1 To 0 Step -1
                ' Scanning from the end, everything up to the last non-digit moves into the
                ' prefix, so "AB0099" gives prefix "AB" and "0099".
                Dim Karakter As Char = Numara(i)
                Dim KarakterDegeri As Integer = 0
                If Not Integer.TryParse(Karakter.ToString, KarakterDegeri) Then 'Sayi degil yani harfse
                    SeriOnTakisi &= KarakterAl(Numara, i + 1, Enums.KarakterAlSil.Bastan)
                    Numara = KarakterSil(Numara, i + 1, Enums.KarakterAlSil.Bastan)
                    Exit For
                End If
            Next

            'Son kisim seri kısmındaki olası sıfır ları kaldır.
            For i As Integer = 0 To Numara.Length - 1
                Dim Karakter As Char = Numara(i)
                ' Zeros in front of the number also join the prefix, so "0099" becomes prefix
                ' "AB00" and number "99". If every remaining character is zero, nothing moves.
                If Karakter.ToString <> "0" Then 'Sıfır harici bir karakterse
                    SeriOnTakisi &= KarakterAl(Numara, i, Enums.KarakterAlSil.Bastan)
                    Numara = KarakterSil(Numara, i, Enums.KarakterAlSil.Bastan)
                    Exit For
                End If
            Next

            ' With no digits left, the input comes back unchanged. An all-zero number gives the
            ' prefix followed by SifirTamamla(1, remaining width). Otherwise the number plus one
            ' is appended; & binds looser than +, so the sum is formed first.
            Select Case True
                Case String.IsNullOrEmpty(Numara)
                    SeriArtir = _NetNumara
                Case CLng(Numara) = 0 'Sadece sifir
                    SeriArtir = SeriOnTakisi & SifirTamamla(1, NumaraHanesi - Len(SeriOnTakisi))
                ' For example, prefix "AB00" with 98 gives "AB0099", still six characters, so it
                ' is returned.
                Case (SeriOnTakisi & CLng(Numara) + 1).ToString.Length = NumaraHanesi 'Degilse normal akista devam et
                    SeriArtir = SeriOnTakisi & CLng(Numara) + 1
                ' When the sum gains a digit, as "AB00" with 99 giving "AB00100" (seven
                ' characters), one trailing zero is dropped from the prefix and the result is cut
                ' to the original length: "AB0" with 100 gives "AB0100".
                Case Else
                    If KarakterAl(SeriOnTakisi, 1, Enums.KarakterAlSil.Sondan) = "0" Then
                        SeriOnTakisi = KarakterSil(SeriOnTakisi, 1, Enums.KarakterAlSil.Sondan)
                    End If
                    SeriArtir = KarakterAl(SeriOnTakisi & CLng(Numara) + 1, NumaraHanesi, Enums.KarakterAlSil.Bastan)
            End Select
        End Function
    End Class

End Module

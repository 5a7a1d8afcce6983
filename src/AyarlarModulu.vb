' Holds the program's shared settings and user-specific saved layouts. The static `Ayarlar` class
' is filled once by `AyarlariYukle`, which reads an external library and decodes server, FTP and
' mail values; every other entry point calls `AyarKontrol` first and throws until that load has
' succeeded. `AyarIslemleri` keeps a table of named XML settings per report, class and user, and
' lists them in a menu. `AyarMenusu` (bar menus) and `GridAyarMenusu` (DX popup menus) wire save,
' edit, delete and save-as buttons to it, and exchange individual name/value pairs with the host
' form through events.
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars

Public Module AyarlarModulu
    ''' <summary>
    ''' All members are Shared, so the loaded values are process-wide and seen by every caller after
    ''' one successful `AyarlariYukle`.
    ''' </summary>
    Public Class Ayarlar
#Region "Ayarlar değerleri" 

        Public Shared Property ProgramAdi As String = String.Empty
        Public Shared Property FirmaAdi As String = String.Empty

        Public Shared Property KullaniciAdi As String = String.Empty
        Public Shared Property KullaniciKodu As String = String.Empty
        Public Shared Property KullAdmin As Boolean = False
        Public Shared Property KullaniciIsmi As String = String.Empty
        Public Shared Property KullaniciSoyismi As String = String.Empty
        ''' <summary>
        ''' Adds the space only when a surname exists, so first name "Ad" with empty surname gives
        ''' "Ad", and "Ad" with "Soyad" gives "Ad Soyad".
        ''' </summary>
        Public Shared ReadOnly Property KullaniciAdiSoyadi As String
            Get
                Return KullaniciIsmi & IIf(String.IsNullOrEmpty(KullaniciSoyismi), "", " ") & KullaniciSoyismi
            End Get
        End Property
     
        Public Shared Property Kimlik As String = String.Empty
        Public Shared Property SerbestRaporYetki As Boolean = False 'Her raporu serbest sec kullanabilsin

        Public Shared Property ProgramIcon() As System.Drawing.Icon = Nothing
        Public Shared Property ProgramGirisLogo() As System.Drawing.Image = Nothing
        Public Shared Property ProgramHakkindaLogo() As System.Drawing.Image = Nothing
        Public Shared Property ProgramRibbonLogo() As System.Drawing.Image = Nothing
        Public Shared Property ProgramEmbededLogo() As System.Drawing.Image = Nothing
        Public Shared Property ProgramSplashScreenLogo() As System.Drawing.Image = Nothing
        ''' <summary>
        ''' This and the two link properties below pick one of two fixed strings by comparing the
        ''' running assembly's name with one literal name.
        ''' </summary>
        Public Shared ReadOnly Property LinkFaceBook As String
            Get
                Return If(My.Application.Info.AssemblyName = "Cydazo", "https://www.facebook.com/OrnekMarka", "https://www.facebook.com/OrnekFirma")
            End Get
        End Property
        Public Shared ReadOnly Property LinkTwitter As String
            Get
                Return If(My.Application.Info.AssemblyName = "Cydazo", "https://www.twitter.com/OrnekMarka", "https://www.twitter.com/OrnekFirma")
            End Get
        End Property
        Public Shared ReadOnly Property LinkYoutube As String
            Get
                Return If(My.Application.Info.AssemblyName = "Cydazo", "http://www.youtube.com/OrnekMarka", "http://www.youtube.com/OrnekFirma")
            End Get
        End Property
        Public Shared Property TeamViewerDosyaAdi As String = "TeamViewerQS_tr-YOUR_CONFIG_ID.exe"


        ''' <summary>
        ''' These values stay unset until `AyarlariYukle` succeeds; the factory methods at the end
        ''' of the class read the connection-related ones.
        ''' </summary>
        Public Shared Property NFSunucuHttp As String
        Friend Shared Property NFSunucuSql As String
        Friend Shared Property NFVeritabani As String
        Friend Shared Property NFKullaniciAdiSql As String
        Friend Shared Property NFParolaSql As String
        Public Shared Property NFFtp As String
        Friend Shared Property NFFtpKullanici As String
        Friend Shared Property NFFtpParola As String
        Public Shared Property NFFtpDepo As String
        Friend Shared Property NFFtpDepoKullanici As String
        Friend Shared Property NFFtpDepoParola As String
        Public Shared Property NFDestekMail As String
        Public Shared Property NFAktivasyonMail As String
        Friend Shared Property NFMailSunucu As String
        Friend Shared Property NFMailParola As String
        Friend Shared Property NFMailPort As Integer
        ''' <summary>
        ''' Taken as-is from the loaded library object, with no decoding step.
        ''' </summary>
        Friend Shared Property ListeLisans As Dictionary(Of String, String) = Nothing
        ''' <summary>
        ''' Setting True stamps `AyarYuklenmeZamani` with the current time; setting False resets it
        ''' to the default DateTime, so the timestamp always matches the flag.
        ''' </summary>
        Public Shared Property AyarlarYuklendi As Boolean
            Get
                Return _AyarlarYuklendi
            End Get
            Set(value As Boolean)
                _AyarlarYuklendi = value
                If value = True Then
                    AyarYuklenmeZamani = DateTime.Now
                Else
                    AyarYuklenmeZamani = Nothing
                End If
            End Set
        End Property
        Private Shared Property _AyarlarYuklendi As Boolean = False
        Public Shared Property AyarYuklenmeZamani As DateTime = Nothing

#End Region
        ''' <summary>
        ''' Guard used at the top of nearly every public entry point in this module; it throws
        ''' rather than returning, so callers need no result check.
        ''' </summary>
        Friend Shared Sub AyarKontrol()
            If Not AyarlarYuklendi Then
                Throw New Exception("Ayarlar yüklenmediği için işleme devam edilemiyor!")
            End If
        End Sub

        ''' <summary>
        ''' Returns True on success, and otherwise throws with the inner message appended, so it
        ''' never returns False. Any failure in the steps below is captured and turned into one
        ''' exception after the flag is reset.
        ''' </summary>
        Public Shared Function AyarlariYukle() As Boolean
            Dim Hata As Exception = Nothing
            Try
                ' The flag is raised before loading; if any later step fails, it is reset to False
                ' below, so a failed load leaves `AyarKontrol` throwing.
                AyarlarYuklendi = True
                Kimlik = Sifre_Uret(6)

                ' Looks for the library in three places in order: the components subfolder of the
                ' app path, the app path itself, then the folder of the executing assembly; it
                ' throws only when all three are missing.
                Dim NetWbDosyaYolu As String = IO.Path.Combine(AppPath, "Bilesenler", "netwb.dll")
                If Not IO.File.Exists(NetWbDosyaYolu) Then NetWbDosyaYolu = IO.Path.Combine(AppPath, "netwb.dll")
                If Not IO.File.Exists(NetWbDosyaYolu) Then NetWbDosyaYolu = IO.Path.Combine(New IO.FileInfo(Reflection.Assembly.GetExecutingAssembly().Location).Directory.FullName, "netwb.dll")
                If Not IO.File.Exists(NetWbDosyaYolu) Then Throw New Exception("Netwb kütüphanesi eksik ! Lütfen yazılımın kurulu olduğu dizindeki Güncelle.exe'yi çalıştırın.")

                ' The result is an Object, so members such as E1, A1 or ListeLisans are resolved
                ' late at run time; a missing member throws and is reported through the catch
                ' below.
                Dim RtH As Object = DLLModulu.DLLIslemleri.Cagir(NetWbDosyaYolu, "Ayarlar", False, True)
                If RtH Is Nothing Then Throw New Exception("Netwb kütüphanesi hatalı ! Lütfen yazılımın kurulu olduğu dizindeki Güncelle.exe'yi çalıştırın.")

                'Anahtarlari Al
                Crypto.CryptoMetni = RtH.E1

                ' E1 has already been assigned to `Crypto.CryptoMetni` above, so each `DeCrypto`
                ' call below runs after it; that assignment has to stay first.
                NFSunucuHttp = Crypto.DeCrypto(RtH.A1)
                NFSunucuSql = Crypto.DeCrypto(RtH.A2)
                NFVeritabani = Crypto.DeCrypto(RtH.A3)
                NFKullaniciAdiSql = Crypto.DeCrypto(RtH.A4)
                NFParolaSql = Crypto.DeCrypto(RtH.A5)

                NFFtp = Crypto.DeCrypto(RtH.B1)
                NFFtpKullanici = Crypto.DeCrypto(RtH.B2)
                NFFtpParola = Crypto.DeCrypto(RtH.B3)

                NFFtpDepo = Crypto.DeCrypto(RtH.C1)
                NFFtpDepoKullanici = Crypto.DeCrypto(RtH.C2)
                NFFtpDepoParola = Crypto.DeCrypto(RtH.C3)

                NFDestekMail = Crypto.DeCrypto(RtH.D1)
                NFAktivasyonMail = Crypto.DeCrypto(RtH.D2)
                NFMailSunucu = Crypto.DeCrypto(RtH.D3)
                NFMailParola = Crypto.DeCrypto(RtH.D4)
                ' The decoded string is converted implicitly to Integer; a non-numeric value
                ' throws and fails the whole load.
                NFMailPort = Crypto.DeCrypto(RtH.D5)

                ListeLisans = RtH.ListeLisans

            Catch ex As Exception
                Hata = ex
            End Try

            ' Reached after both success and failure, so the flag ends True only when every
            ' assignment above completed.
            If Hata Is Nothing Then
                AyarlarYuklendi = True
                Return True
            Else
                AyarlarYuklendi = False
                Throw New Exception("Ayarlar yüklenirken bir hata oluştu!" & vbNewLine & Hata.Message)
            End If
        End Function

        ''' <summary>
        ''' With an AppSec argument (with or without a slash), a selection form lists the available
        ''' sub-apps. With more than one entry, the user chooses or the program exits on cancel.
        ''' With exactly one entry, it is taken silently. Either choice is also stored under
        ''' "SonSeciliApp". Without AppSec, a non-empty AppName argument value is used instead.
        ''' </summary>
        Public Shared Sub AppNameKontrol()

            If (ParametreKontrol("AppSec") OrElse ParametreKontrol("/AppSec")) Then
                Dim FormAppSec As New Form_AppSec
                If FormAppSec.Listele Then
                    ' With zero entries, or when `Listele` fails, nothing is set and `AltAppName`
                    ' keeps its previous value.
                    If FormAppSec.CMB_UYGULAMA.Properties.Items.Count > 1 Then
                        If FormAppSec.ShowDialog = DialogResult.OK Then
                            RegeditIslemleri.AltAppName = FormAppSec.CMB_UYGULAMA.EditValue
                            RegeditIslemleri.OpsiyonelStrOrtak("SonSeciliApp", String.Empty, My.Application.Info.AssemblyName) = RegeditIslemleri.AltAppName
                        Else
                            AppExit()
                        End If
                    ElseIf FormAppSec.CMB_UYGULAMA.Properties.Items.Count = 1 Then
                        RegeditIslemleri.AltAppName = FormAppSec.CMB_UYGULAMA.Properties.Items(0)
                        RegeditIslemleri.OpsiyonelStrOrtak("SonSeciliApp", String.Empty, My.Application.Info.AssemblyName) = RegeditIslemleri.AltAppName
                    End If
                End If
                FormAppSec.Dispose()
                FormAppSec = Nothing
            Else
                ' The argument value is read twice: once to test it and once to assign it.
                If Not String.IsNullOrEmpty(ParametreDegerKontrol("AppName")) Then RegeditIslemleri.AltAppName = ParametreDegerKontrol("AppName")
            End If
        End Sub

        ''' <summary>
        ''' Builds a whitelist of module file names and checks the given assembly against it. The
        ''' result is either True or an exception carrying the current stack trace, so a False
        ''' return never occurs.
        ''' </summary>
        Friend Shared Function DllErisimKontrol(Asm As Reflection.Assembly) As Boolean
            Dim ErisimListe As List(Of String) = New List(Of String)
            ErisimListe.Add(AppAktifProgram)
            ErisimListe.Add("NetStore.dll")
            ErisimListe.Add("ServisKurulumDLL.dll")

            Dim AppDosya As IO.FileInfo = New IO.FileInfo(AppFullPath)
            Dim AsmAdi As String = Asm.GetName.Name
            Dim ModulAdi As String
            ' When the assembly name matches the application file name after `KarakterSil` removes
            ' the extension's length with the `Sondan` option, the app's own extension is kept;
            ' every other assembly is treated as a ".dll". This lets the main executable match
            ' `AppAktifProgram` in the list.
            If AsmAdi = KarakterSil(AppDosya.Name, AppDosya.Extension.Length, Enums.KarakterAlSil.Sondan) Then
                ModulAdi = AsmAdi & AppDosya.Extension
            Else
                ModulAdi = AsmAdi & ".dll"
            End If

            For I As Integer = 0 To ErisimListe.Count - 1
                If ErisimListe(I) = ModulAdi Then Return True
            Next

            Throw New Exception("Bu fonksiyona " & ModulAdi & " modülünden erişim yetkisi bulunmamaktadır!" & vbNewLine & vbNewLine & New Diagnostics.StackTrace().ToString)
        End Function

        ''' <summary>
        ''' `GetCallingAssembly` identifies the assembly that called this factory, so only
        ''' whitelisted modules can obtain a connection built with the decoded SQL credentials.
        ''' </summary>
        Public Shared Function YeniSunucuBaglantisi() As Sql.SqlIslemleri
            AyarKontrol()
            If Not DllErisimKontrol(Reflection.Assembly.GetCallingAssembly) Then Return Nothing

            Return New Sql.SqlIslemleri(NFSunucuSql, NFVeritabani, NFKullaniciAdiSql, NFParolaSql, True)
        End Function
        ''' <summary>
        ''' Same as the overload above, but it uses the given database name in place of the decoded
        ''' one while keeping the decoded server and login.
        ''' </summary>
        Public Shared Function YeniSunucuBaglantisi(Database As String) As Sql.SqlIslemleri
            AyarKontrol()
            If Not DllErisimKontrol(Reflection.Assembly.GetCallingAssembly) Then Return Nothing

            Return New Sql.SqlIslemleri(NFSunucuSql, Database, NFKullaniciAdiSql, NFParolaSql, True)
        End Function
        ''' <summary>
        ''' This and the next factory differ only in the sender address; server, password and port
        ''' are shared.
        ''' </summary>
        Public Shared Function YeniAktivasyonMaili() As Genel.Mail
            AyarKontrol()

            Return New Genel.Mail(NFMailSunucu, NFAktivasyonMail, NFMailParola, NFMailPort, Nothing)
        End Function
        Public Shared Function YeniDestekMaili() As Genel.Mail
            AyarKontrol()

            Return New Genel.Mail(NFMailSunucu, NFDestekMail, NFMailParola, NFMailPort, Nothing)
        End Function
        ''' <summary>
        ''' Uses the caller's path with the decoded FTP login; the `NFFtp` address is not used here.
        ''' </summary>
        Public Shared Function YeniSunucuFtp(Yol As String) As FtpIslemleri
            AyarKontrol()

            Return New FtpIslemleri(Yol, NFFtpKullanici, NFFtpParola)
        End Function
    End Class

    ''' <summary>
    ''' Manages saved XML settings in TBLAYAR for one report, class and current user code. It tracks
    ''' which row is loaded through `AyarId`, `AyarAdi` and `VarsayilanMi`, and mirrors the rows
    ''' into one load menu.
    ''' </summary>
    Public Class AyarIslemleri
        ''' <summary>
        ''' Raised with the XML of a newly chosen setting when the user picks a menu entry different
        ''' from the loaded one.
        ''' </summary>
        Public Event AyarDegisti(Xml As String)
        Public Property RaporAdi As String
        Public Property ClassAdi As String
        ''' <summary>
        ''' -1 means no saved setting is loaded; menus and the save logic branch on this value.
        ''' </summary>
        Public Property AyarId As Integer = -1
        Public Property AyarAdi As String = Nothing
        Public Property VarsayilanMi As Boolean = False
        Private Property AyarYukleMenu As DevExpress.XtraBars.BarSubItem
        Private Property DxAyarYukleMenu As DevExpress.Utils.Menu.DXSubMenuItem

        ''' <summary>
        ''' Both constructors fill the load menu right away, so `RaporAdi` and `ClassAdi` must be
        ''' set before `AyarMenuYukle` runs.
        ''' </summary>
        Public Sub New(_RaporAdi As String, _ClassAdi As String, _AyarYukleMenu As DevExpress.XtraBars.BarSubItem)
            AyarlarModulu.Ayarlar.AyarKontrol()

            RaporAdi = _RaporAdi
            ClassAdi = _ClassAdi

            AyarYukleMenu = _AyarYukleMenu
            AyarMenuYukle()
        End Sub

        Public Sub New(_RaporAdi As String, _ClassAdi As String, _AyarYukleMenu As DevExpress.Utils.Menu.DXSubMenuItem)
            AyarlarModulu.Ayarlar.AyarKontrol()

            RaporAdi = _RaporAdi
            ClassAdi = _ClassAdi

            DxAyarYukleMenu = _AyarYukleMenu
            AyarMenuYukle()
        End Sub

        ''' <summary>
        ''' Loads the first row flagged 'E' for this report, class and user and makes it current.
        ''' With no such row, the state is reset to -1, empty and not-default, and an empty string
        ''' is returned.
        ''' </summary>
        Public Function VarsayilanAyariGetir() As String
            Dim Dt As DataTable = Sql_Tablo("SELECT ID, AYAR_ADI, VARSAYILAN, XML FROM TBLAYAR WHERE RAPOR = " & SqlGuvenlikStr(RaporAdi) & " AND CLASS = " & SqlGuvenlikStr(ClassAdi) & " AND KUL_ID = " & SqlGuvenlikStr(Ayarlar.KullaniciKodu) & " AND VARSAYILAN = 'E'", True, False)
            If Dt Is Nothing OrElse Dt.Rows.Count = 0 Then
                AyarId = -1
                AyarAdi = ""
                VarsayilanMi = False
                Return String.Empty
            Else
                VarsayilanMi = True
                AyarAdi = NULA(Dt, 0, "AYAR_ADI")
                AyarId = NULD(Dt, 0, "ID")
                Return NULA(Dt, 0, "XML")
            End If
        End Function

        ''' <summary>
        ''' Runs the delete only after the user answers yes and a setting is loaded. After a
        ''' successful delete, the state is reset and the menu is rebuilt so the removed entry
        ''' disappears.
        ''' </summary>
        Public Sub AyarSil()
            If NfBox(AyarAdi & " isimli ayarı silmek istediğinizden emin misiniz ?", Form_NfBox.Tur.EvetHayir, Form_NfBox.Tip.Sor) = Form_NfBox.Sonuc.Evet Then
                If AyarId <> -1 AndAlso Sql_Kos("DELETE FROM TBLAYAR WHERE ID = " & AyarId, True, False) Then
                    AyarId = -1
                    AyarAdi = ""
                    VarsayilanMi = False
                    AyarMenuYukle()
                End If
            End If
        End Sub
        ''' <summary>
        ''' Rebuilds the load menu from all of this user's rows for the report and class. The DX
        ''' submenu is used when it was supplied; otherwise the bar submenu is used, so one of the
        ''' two must be non-null.
        ''' </summary>
        Public Sub AyarMenuYukle()
            Dim Dt As DataTable = Sql_Tablo("SELECT ID, RAPOR, KUL_ID, AYAR_ADI, XML FROM TBLAYAR WHERE RAPOR = " & SqlGuvenlikStr(RaporAdi) & " AND CLASS = " & SqlGuvenlikStr(ClassAdi) & " AND KUL_ID = " & SqlGuvenlikStr(Ayarlar.KullaniciKodu) & Nothing, True, False)
            If DxAyarYukleMenu IsNot Nothing Then DxAyarYukleMenu.Items.Clear() Else AyarYukleMenu.ItemLinks.Clear()
            ' `Rows.Count` converts to Boolean here, so any non-zero count fills the menu.
            If Dt IsNot Nothing AndAlso Dt.Rows.Count Then
                If DxAyarYukleMenu IsNot Nothing Then
                    For I As Integer = 0 To Dt.Rows.Count - 1
                        Dim YeniAyar As DevExpress.Utils.Menu.DXMenuItem = New DevExpress.Utils.Menu.DXMenuItem
                        YeniAyar.Caption = NULA(Dt, I, "AYAR_ADI")
                        YeniAyar.Tag = NULI(Dt, I, "ID")
                        ' The lambda casts the sender back to `DXMenuItem`, and `DXMenuClick`
                        ' reads the row ID from its Tag.
                        AddHandler YeniAyar.Click, Sub(sender As Object, e As EventArgs) DXMenuClick(CType(sender, DevExpress.Utils.Menu.DXMenuItem))
                        DxAyarYukleMenu.Items.Add(YeniAyar)
                    Next
                Else
                    For I As Integer = 0 To Dt.Rows.Count - 1
                        Dim YeniAyar As DevExpress.XtraBars.BarButtonItem = New DevExpress.XtraBars.BarButtonItem
                        YeniAyar.Caption = NULA(Dt, I, "AYAR_ADI")
                        YeniAyar.Id = NULI(Dt, I, "ID")
                        AddHandler YeniAyar.ItemClick, AddressOf MenuClick
                        AyarYukleMenu.ItemLinks.Add(YeniAyar)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' The bar item's Id holds the row ID assigned in `AyarMenuYukle`. Picking the already
        ''' loaded setting raises nothing.
        ''' </summary>
        Public Sub MenuClick(sender As Object, e As ItemClickEventArgs)
            If e.Item.Id <> AyarId Then
                RaiseEvent AyarDegisti(AyarGetir(e.Item.Id))
            End If
        End Sub

        Public Sub DXMenuClick(Menu As DXMenuItem)
            If CInt(Menu.Tag) <> AyarId Then
                RaiseEvent AyarDegisti(AyarGetir(CInt(Menu.Tag)))
            End If
        End Sub

        ''' <summary>
        ''' Makes the requested row current and returns its XML; `AyarGetir` changes the state
        ''' fields even when the caller ignores the result. An empty result resets the state to -1.
        ''' </summary>
        Public Function AyarGetir(_AyarId As Integer) As String
            Dim Sorgu As String = ""
            Sorgu = "SELECT ID, AYAR_ADI, VARSAYILAN, XML FROM TBLAYAR"
            ' With -1, the row with the highest ID for this report, class and user is chosen. That
            ' is how `AyarKaydet` reloads a newly inserted row, provided IDs grow with each
            ' insert.
            If _AyarId = -1 Then
                Sorgu = Sorgu & " WHERE RAPOR = " & SqlGuvenlikStr(RaporAdi) & " AND CLASS = " & SqlGuvenlikStr(ClassAdi) & " AND KUL_ID = " & SqlGuvenlikStr(Ayarlar.KullaniciKodu) & " ORDER BY ID DESC"
            Else
                Sorgu = Sorgu & " WHERE ID = " & _AyarId
            End If
            Dim Dt As DataTable = Sql_Tablo(Sorgu, True, False)
            If Dt Is Nothing OrElse Dt.Rows.Count = 0 Then
                AyarId = -1
                AyarAdi = String.Empty
                VarsayilanMi = False
                Return String.Empty
            Else
                AyarId = NULD(Dt, 0, "ID")
                AyarAdi = NULA(Dt, 0, "AYAR_ADI")
                VarsayilanMi = If(NULA(Dt, 0, "VARSAYILAN") = "E", True, False)
                Return NULA(Dt, 0, "XML")
            End If
        End Function

        ''' <summary>
        ''' Builds one SQL batch that updates the loaded row if it exists and otherwise inserts a
        ''' new one. It then reloads the saved row and rebuilds the menu. It returns the result of
        ''' `Sql_Kos`.
        ''' </summary>
        Public Function AyarKaydet(Xml As String, Optional FarkliKaydet As Boolean = False) As Boolean
            Dim Sorgu As String = Nothing

            ' When the setting being saved is the default, every row for this report, class and
            ' user is first set to 'H'. The update or insert then writes 'E' on the saved row,
            ' leaving a single default among them.
            If VarsayilanMi Then Sorgu = Sorgu & "UPDATE TBLAYAR SET VARSAYILAN = 'H' WHERE RAPOR = " & SqlGuvenlikStr(RaporAdi) & " AND CLASS = " & SqlGuvenlikStr(ClassAdi) & " AND KUL_ID = " & SqlGuvenlikStr(Ayarlar.KullaniciKodu) & vbNewLine

            ' With save-as, -1 replaces the current ID. The EXISTS test then looks for the class's
            ' own "nothing loaded" marker, and the batch takes the INSERT branch. An unsaved
            ' setting with `AyarId` -1 follows the same path.
            Sorgu = Sorgu & "IF EXISTS(SELECT * FROM TBLAYAR WHERE ID = " & IIf(FarkliKaydet, -1, AyarId) & ")" & vbNewLine
            Sorgu = Sorgu & "BEGIN" & vbNewLine

            Sorgu = Sorgu & "UPDATE TBLAYAR SET XML = " & SqlGuvenlikStr(Xml) & ", AYAR_ADI = " & SqlGuvenlikStr(AyarAdi) & ", VARSAYILAN = '" & IIf(VarsayilanMi, "E", "H") & "'" & vbNewLine
            Sorgu = Sorgu & "WHERE ID = " & IIf(FarkliKaydet, -1, AyarId) & vbNewLine

            Sorgu = Sorgu & "END ELSE BEGIN" & vbNewLine

            Sorgu = Sorgu & "INSERT INTO TBLAYAR (RAPOR, CLASS, KUL_ID, AYAR_ADI, XML, VARSAYILAN) VALUES(" & SqlGuvenlikStr(RaporAdi) & ", " & SqlGuvenlikStr(ClassAdi) & ", " & SqlGuvenlikStr(Ayarlar.KullaniciKodu) & ", " & SqlGuvenlikStr(AyarAdi) & ", " & SqlGuvenlikStr(Xml) & ", '" & IIf(VarsayilanMi, "E", "H") & "')" & vbNewLine

            Sorgu = Sorgu & "END"

            If Sql_Kos(Sorgu, True, False) Then
                ' After an update, the same ID is reloaded. After save-as, -1 selects the newest
                ' row for this user.
                AyarGetir(IIf(FarkliKaydet, -1, AyarId))
                AyarMenuYukle()
                Return True
            Else
                Return False
            End If
        End Function

    End Class

    ''' <summary>
    ''' Connects a form's bar-menu buttons to `AyarIslemleri`. The host reports its values by
    ''' handling `AyarVer` and calling `AyarEkle`. It receives restored values one by one through
    ''' `AyarGeldi`. Call `Yukle` after construction; `BtnYukle` must be set, because the load menu
    ''' is built into it.
    ''' </summary>
    Public Class AyarMenusu
        ''' <summary>
        ''' When non-null, saving raises the `AyarKaydet` event for the host instead of opening the
        ''' built-in name and default dialog.
        ''' </summary>
        Public AyarlarFormu As Object = Nothing
        Public WithEvents AyarIslem As AyarIslemleri
        Public Property DllAdi As String = String.Empty
        Public Property ClassAdi As String = String.Empty
        Public Property BtnAyarlar As DevExpress.XtraBars.BarSubItem = Nothing
        Public Property BtnYukle As DevExpress.XtraBars.BarSubItem = Nothing
        Public Property BtnKaydet As DevExpress.XtraBars.BarButtonItem = Nothing
        Public Property BtnDuzelt As DevExpress.XtraBars.BarButtonItem = Nothing
        Public Property BtnSil As DevExpress.XtraBars.BarButtonItem = Nothing
        Public Property BtnFKaydet As DevExpress.XtraBars.BarButtonItem = Nothing

        Private Class AyarListeClass
            Public Property AyarAdi As String = String.Empty
            Public Property Deger As String = String.Empty
            Public Sub New(_AyarAdi As String, _Deger As String)
                AyarlarModulu.Ayarlar.AyarKontrol()
                AyarAdi = _AyarAdi
                Deger = _Deger
            End Sub
        End Class

        ''' <summary>
        ''' Filled only while `AyarVer` is being raised inside `AyarXmlVer`; the list is cleared
        ''' before each use.
        ''' </summary>
        Private Property AyarListe As List(Of AyarListeClass) = New List(Of AyarListeClass)

        Public Sub New(_DllAdi As String, _ClassAdi As String)
            AyarlarModulu.Ayarlar.AyarKontrol()

            DllAdi = _DllAdi
            ClassAdi = _ClassAdi
        End Sub

        Public Sub New(_DllAdi As String, _ClassAdi As String, _BtnAyarlar As DevExpress.XtraBars.BarSubItem, _BtnYukle As DevExpress.XtraBars.BarSubItem, _BtnKaydet As DevExpress.XtraBars.BarButtonItem, _BtnDuzelt As DevExpress.XtraBars.BarButtonItem, _BtnSil As DevExpress.XtraBars.BarButtonItem, _BtnFKaydet As DevExpress.XtraBars.BarButtonItem)
            AyarlarModulu.Ayarlar.AyarKontrol()

            DllAdi = _DllAdi
            ClassAdi = _ClassAdi

            BtnAyarlar = _BtnAyarlar
            BtnYukle = _BtnYukle
            BtnKaydet = _BtnKaydet
            BtnDuzelt = _BtnDuzelt
            BtnSil = _BtnSil
            BtnFKaydet = _BtnFKaydet
        End Sub

        ''' <summary>
        ''' Creates the settings manager, which fills the load menu, and hooks only the buttons that
        ''' were supplied. It then applies the user's default setting at once; when there is none,
        ''' the empty XML makes `AyarYukle` do nothing.
        ''' </summary>
        Public Sub Yukle()
            AyarIslem = New AyarlarModulu.AyarIslemleri(DllAdi, ClassAdi, BtnYukle)
            AddHandler AyarIslem.AyarDegisti, AddressOf AyarYukle

            If BtnAyarlar IsNot Nothing Then AddHandler BtnAyarlar.Popup, AddressOf BtnAyarlar_PopUp
            If BtnKaydet IsNot Nothing Then AddHandler BtnKaydet.ItemClick, AddressOf BtnKaydet_ItemClick
            If BtnDuzelt IsNot Nothing Then AddHandler BtnDuzelt.ItemClick, AddressOf BtnDuzelt_ItemClick
            If BtnSil IsNot Nothing Then AddHandler BtnSil.ItemClick, AddressOf BtnSil_ItemClick
            If BtnFKaydet IsNot Nothing Then AddHandler BtnFKaydet.ItemClick, AddressOf BtnFKaydet_ItemClick

            ' Form Yükletiliyorsa Varsayılan Ayarı Yükle
            AyarYukle(AyarIslem.VarsayilanAyariGetir)
        End Sub

        ''' <summary>
        ''' Raised once for each element that has text in a loaded setting, with the element name
        ''' and its text.
        ''' </summary>
        Public Event AyarGeldi(AyarAdi As String, Deger As String)

        Public Event AyarVer()
        Public Event AyarKaydet(FarkliKaydet As Boolean)

        ''' <summary>
        ''' Meant to be called from an `AyarVer` handler; each call becomes one child element of the
        ''' saved XML, in call order.
        ''' </summary>
        Public Sub AyarEkle(AyarAdi As String, Deger As String)
            Ayarlar.AyarKontrol()
            AyarListe.Add(New AyarListeClass(AyarAdi, Deger))
        End Sub

        ''' <summary>
        ''' Walks the XML nodes and remembers the last element name. For example,
        ''' `&lt;Ayarlar&gt;&lt;Renk&gt;1&lt;/Renk&gt;&lt;/Ayarlar&gt;` raises `AyarGeldi("Renk",
        ''' "1")`. A text node is reported only while a name is remembered.
        ''' </summary>
        Private Sub AyarYukle(Xml As String)
            AyarlarModulu.Ayarlar.AyarKontrol()
            If Not String.IsNullOrEmpty(Xml) Then
                Dim XXO As XmlIslemleri.XmlOku = New XmlIslemleri.XmlOku(Xml, "Ayarlar")
                Dim ElementAdi As String = Nothing
                Do While XXO.Read()
                    If XXO.Tip = System.Xml.XmlNodeType.Element Then
                        ElementAdi = XXO.GetName
                    ElseIf XXO.Tip = System.Xml.XmlNodeType.EndElement Then
                        'Bir turlu kurtulamadığımız boşluk karakterlerini ayırsın diye özellikle bu kontrolü yapıyoruz.
                    ElseIf XXO.Tip = System.Xml.XmlNodeType.Text Then
                        If Not String.IsNullOrEmpty(ElementAdi) Then RaiseEvent AyarGeldi(ElementAdi, XXO.GetValue)
                    Else
                        ' Any other node type clears the remembered name, so stray text after it
                        ' is not paired with an earlier element.
                        ElementAdi = Nothing
                    End If
                Loop
            End If
        End Sub

        ''' <summary>
        ''' Asks the host for its current values and wraps them as `&lt;Ayarlar&gt;` children under
        ''' a document started with `ProgramAdi`. With no values added, it returns an empty string
        ''' instead of an empty document.
        ''' </summary>
        Private Function AyarXmlVer() As String
            AyarListe.Clear()
            RaiseEvent AyarVer()
            If AyarListe.Count > 0 Then
                Dim Rtn As String = String.Empty
                Dim Xml As XmlIslemleri = New XmlIslemleri
                Xml.Baslat(Ayarlar.ProgramAdi)
                Xml.YeniElement("Ayarlar")
                For I As Integer = 0 To AyarListe.Count - 1
                    Xml.YeniElement(AyarListe(I).AyarAdi)
                    Xml.DegerEkle(AyarListe(I).Deger)
                    Xml.ElementKapat()
                Next
                Xml.ElementKapat()
                Xml.Bitir()
                Rtn = Xml.ToXml
                Xml = Nothing
                Return Rtn
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' For save-as, the dialog opens with an empty name and the default box unchecked;
        ''' otherwise it shows the loaded values. After OK, it saves the chosen name and flag, then
        ''' reloads by `AyarId`, which `AyarKaydet` has already refreshed.
        ''' </summary>
        Private Sub AyarKaydetForm(FarkliKaydet As Boolean)
            If AyarlarFormu Is Nothing Then
                Dim FormAyarKaydet As New FormGenelAyar(IIf(FarkliKaydet, "", AyarIslem.AyarAdi), IIf(FarkliKaydet, False, AyarIslem.VarsayilanMi))
                If FormAyarKaydet.ShowDialog = DialogResult.OK Then
                    AyarIslem.AyarAdi = FormAyarKaydet.TXT_AYARADI.Text
                    AyarIslem.VarsayilanMi = FormAyarKaydet.CHK_VARSAYILAN.Checked
                    AyarIslem.AyarKaydet(AyarXmlVer, FarkliKaydet)
                    AyarIslem.AyarGetir(AyarIslem.AyarId)
                End If
                FormAyarKaydet.Dispose()
            Else
                RaiseEvent AyarKaydet(FarkliKaydet)
            End If
        End Sub
#Region "Ayarlar Menü Eventleri"
        ''' <summary>
        ''' Edit, delete and save-as are enabled only while a saved setting is loaded. In the load
        ''' list, the loaded entry is disabled, so choosing it again is not offered.
        ''' </summary>
        Private Sub BtnAyarlar_PopUp()
            If BtnFKaydet IsNot Nothing Then BtnFKaydet.Enabled = AyarIslem.AyarId <> -1
            If BtnSil IsNot Nothing Then BtnSil.Enabled = AyarIslem.AyarId <> -1
            If BtnDuzelt IsNot Nothing Then BtnDuzelt.Enabled = AyarIslem.AyarId <> -1

            ' Compares each link's `ItemId` with `AyarId`, relying on `AyarMenuYukle` having
            ' stored row IDs as bar item Ids.
            For I As Integer = 0 To BtnYukle.ItemLinks.Count - 1
                CType(BtnYukle.ItemLinks(I).Item, BarButtonItem).Enabled = BtnYukle.ItemLinks(I).ItemId <> AyarIslem.AyarId
            Next
        End Sub
        ''' <summary>
        ''' With nothing loaded, the user is asked for a name first. Otherwise the loaded row is
        ''' overwritten directly under its current name and default flag.
        ''' </summary>
        Private Sub BtnKaydet_ItemClick()
            If AyarIslem.AyarId = -1 Then
                AyarKaydetForm(FarkliKaydet:=False)
            Else
                AyarIslem.AyarKaydet(AyarXmlVer())
            End If
        End Sub
        Private Sub BtnDuzelt_ItemClick()
            AyarKaydetForm(FarkliKaydet:=False)
        End Sub
        Private Sub BtnSil_ItemClick()
            AyarIslem.AyarSil()
        End Sub
        Private Sub BtnFKaydet_ItemClick()
            AyarKaydetForm(FarkliKaydet:=True)
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Same flow as `AyarMenusu`, but for DX popup menu items; row IDs are kept in each item's Tag
    ''' instead of a bar item Id.
    ''' </summary>
    Public Class GridAyarMenusu
        Public AyarlarFormu As Object = Nothing
        Public WithEvents AyarIslem As AyarIslemleri
        Public Property DllAdi As String = String.Empty
        Public Property ClassAdi As String = String.Empty
        Public Property BtnAyarlar As DevExpress.Utils.Menu.DXSubMenuItem = Nothing
        Public Property BtnYukle As DevExpress.Utils.Menu.DXSubMenuItem = Nothing
        Public Property BtnKaydet As DevExpress.Utils.Menu.DXMenuItem = Nothing
        Public Property BtnDuzelt As DevExpress.Utils.Menu.DXMenuItem = Nothing
        Public Property BtnSil As DevExpress.Utils.Menu.DXMenuItem = Nothing
        Public Property BtnFKaydet As DevExpress.Utils.Menu.DXMenuItem = Nothing

        Private Class AyarListeClass
            Public Property AyarAdi As String = String.Empty
            Public Property Deger As String = String.Empty
            Public Sub New(_AyarAdi As String, _Deger As String)
                AyarlarModulu.Ayarlar.AyarKontrol()
                AyarAdi = _AyarAdi
                Deger = _Deger
            End Sub
        End Class

        Private Property AyarListe As List(Of AyarListeClass) = New List(Of AyarListeClass)

        Public Sub New(_DllAdi As String, _ClassAdi As String)
            AyarlarModulu.Ayarlar.AyarKontrol()

            DllAdi = _DllAdi
            ClassAdi = _ClassAdi
        End Sub

        Public Sub New(_DllAdi As String, _ClassAdi As String, _BtnAyarlar As DevExpress.Utils.Menu.DXSubMenuItem, _BtnYukle As DevExpress.Utils.Menu.DXSubMenuItem, _BtnKaydet As DevExpress.Utils.Menu.DXMenuItem, _BtnDuzelt As DevExpress.Utils.Menu.DXMenuItem, _BtnSil As DevExpress.Utils.Menu.DXMenuItem, _BtnFKaydet As DevExpress.Utils.Menu.DXMenuItem)
            AyarlarModulu.Ayarlar.AyarKontrol()

            DllAdi = _DllAdi
            ClassAdi = _ClassAdi

            BtnAyarlar = _BtnAyarlar
            BtnYukle = _BtnYukle
            BtnKaydet = _BtnKaydet
            BtnDuzelt = _BtnDuzelt
            BtnSil = _BtnSil
            BtnFKaydet = _BtnFKaydet
        End Sub

        Public Sub Yukle()
            AyarIslem = New AyarlarModulu.AyarIslemleri(DllAdi, ClassAdi, BtnYukle)
            AddHandler AyarIslem.AyarDegisti, AddressOf AyarYukle

            ' `BeforePopup` refreshes the enabled states each time the submenu is about to open.
            If BtnAyarlar IsNot Nothing Then AddHandler BtnAyarlar.BeforePopup, AddressOf BtnAyarlar_PopUp
            If BtnKaydet IsNot Nothing Then AddHandler BtnKaydet.Click, AddressOf BtnKaydet_Click
            If BtnDuzelt IsNot Nothing Then AddHandler BtnDuzelt.Click, AddressOf BtnDuzelt_Click
            If BtnSil IsNot Nothing Then AddHandler BtnSil.Click, AddressOf BtnSil_Click
            If BtnFKaydet IsNot Nothing Then AddHandler BtnFKaydet.Click, AddressOf BtnFKaydet_Click

            ' Form Yükletiliyorsa Varsayılan Ayarı Yükle
            AyarYukle(AyarIslem.VarsayilanAyariGetir)
        End Sub

        Public Event AyarGeldi(AyarAdi As String, Deger As String)

        Public Event AyarVer()
        Public Event AyarKaydet(FarkliKaydet As Boolean)

        Public Sub AyarEkle(AyarAdi As String, Deger As String)
            Ayarlar.AyarKontrol()
            AyarListe.Add(New AyarListeClass(AyarAdi, Deger))
        End Sub

        ''' <summary>
        ''' Same parsing as in `AyarMenusu`: element names are remembered, text raises `AyarGeldi`,
        ''' and other node types clear the name.
        ''' </summary>
        Private Sub AyarYukle(Xml As String)
            AyarlarModulu.Ayarlar.AyarKontrol()
            If Not String.IsNullOrEmpty(Xml) Then
                Dim XXO As XmlIslemleri.XmlOku = New XmlIslemleri.XmlOku(Xml, "Ayarlar")
                Dim ElementAdi As String = Nothing
                Do While XXO.Read()
                    If XXO.Tip = System.Xml.XmlNodeType.Element Then
                        ElementAdi = XXO.GetName
                    ElseIf XXO.Tip = System.Xml.XmlNodeType.EndElement Then
                        'Bir turlu kurtulamadığımız boşluk karakterlerini ayırsın diye özellikle bu kontrolü yapıyoruz.
                    ElseIf XXO.Tip = System.Xml.XmlNodeType.Text Then
                        If Not String.IsNullOrEmpty(ElementAdi) Then RaiseEvent AyarGeldi(ElementAdi, XXO.GetValue)
                    Else
                        ElementAdi = Nothing
                    End If
                Loop
            End If
        End Sub

        Private Function AyarXmlVer() As String
            AyarListe.Clear()
            RaiseEvent AyarVer()
            If AyarListe.Count > 0 Then
                Dim Rtn As String = String.Empty
                Dim Xml As XmlIslemleri = New XmlIslemleri
                Xml.Baslat(Ayarlar.ProgramAdi)
                Xml.YeniElement("Ayarlar")
                For I As Integer = 0 To AyarListe.Count - 1
                    Xml.YeniElement(AyarListe(I).AyarAdi)
                    Xml.DegerEkle(AyarListe(I).Deger)
                    Xml.ElementKapat()
                Next
                Xml.ElementKapat()
                Xml.Bitir()
                Rtn = Xml.ToXml
                Xml = Nothing
                Return Rtn
            Else
                Return String.Empty
            End If
        End Function
        ''' <summary>
        ''' Same dialog and save sequence as the bar-menu version, or the `AyarKaydet` event when
        ''' `AyarlarFormu` is set.
        ''' </summary>
        Private Sub AyarKaydetForm(FarkliKaydet As Boolean)
            If AyarlarFormu Is Nothing Then
                Dim FormAyarKaydet As New FormGenelAyar(IIf(FarkliKaydet, "", AyarIslem.AyarAdi), IIf(FarkliKaydet, False, AyarIslem.VarsayilanMi))
                If FormAyarKaydet.ShowDialog = DialogResult.OK Then
                    AyarIslem.AyarAdi = FormAyarKaydet.TXT_AYARADI.Text
                    AyarIslem.VarsayilanMi = FormAyarKaydet.CHK_VARSAYILAN.Checked
                    AyarIslem.AyarKaydet(AyarXmlVer, FarkliKaydet)
                    AyarIslem.AyarGetir(AyarIslem.AyarId)
                End If
                FormAyarKaydet.Dispose()
            Else
                RaiseEvent AyarKaydet(FarkliKaydet)
            End If
        End Sub
#Region "Ayarlar Menü Eventleri"
        Private Sub BtnAyarlar_PopUp()
            If BtnFKaydet IsNot Nothing Then BtnFKaydet.Enabled = AyarIslem.AyarId <> -1
            If BtnSil IsNot Nothing Then BtnSil.Enabled = AyarIslem.AyarId <> -1
            If BtnDuzelt IsNot Nothing Then BtnDuzelt.Enabled = AyarIslem.AyarId <> -1

            ' The Tag holds the row ID set in `AyarMenuYukle`, so the loaded setting's entry is
            ' disabled.
            For I As Integer = 0 To BtnYukle.Items.Count - 1
                BtnYukle.Items(I).Enabled = CType(BtnYukle.Items(I).Tag, Integer) <> AyarIslem.AyarId
            Next
        End Sub
        ''' <summary>
        ''' With nothing loaded, a name is requested; otherwise the loaded row is overwritten in
        ''' place.
        ''' </summary>
        Private Sub BtnKaydet_Click()
            If AyarIslem.AyarId = -1 Then
                AyarKaydetForm(FarkliKaydet:=False)
            Else
                AyarIslem.AyarKaydet(AyarXmlVer())
            End If
        End Sub
        Private Sub BtnDuzelt_Click()
            AyarKaydetForm(FarkliKaydet:=False)
        End Sub
        Private Sub BtnSil_Click()
            AyarIslem.AyarSil()
        End Sub
        Private Sub BtnFKaydet_Click()
            AyarKaydetForm(FarkliKaydet:=True)
        End Sub
#End Region
    End Class
End Module

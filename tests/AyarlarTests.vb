' Ayarların yüklenmesi, şifreleme, kayıt defteri ayarları, pencere yeri.
Public Class AyarlarTests
    ''' <summary>
    ''' xUnit creates a new instance for each test, so the settings are loaded before every test
    ''' reads AyarlarModulu.Ayarlar or encrypts with Genel.Crypto.
    ''' </summary>
    Public Sub New()
        Ortak.AyarlariYukle()
    End Sub

    <Fact>
    Public Sub AyarlariYukle_NetwbDegerleriniCozerVeFabrikalaraVerir()
        ' AyarlariYukle returns True on success. The asserts below check that each NF value equals
        ' what Ortak.Ayar gives for the same key, so the loader passes the values through and the
        ' factories are built from them.
        Assert.True(AyarlarModulu.Ayarlar.AyarlariYukle())
        Assert.Equal(Ortak.Ayar("B1"), AyarlarModulu.Ayarlar.NFFtp)
        Assert.Equal(Ortak.Ayar("D1"), AyarlarModulu.Ayarlar.NFDestekMail)
        Assert.Equal(Ortak.Ayar("C1"), AyarlarModulu.Ayarlar.NFFtpDepo)
        ' StartsWith is used rather than Equal because FtpYolu can end with a separator.
        ' DisHizmetTests relies on that separator when it appends names straight onto FtpYolu.
        Assert.StartsWith(AyarlarModulu.Ayarlar.NFFtpDepo, AyarlarModulu.Ayarlar.YeniSunucuFtp(AyarlarModulu.Ayarlar.NFFtpDepo).FtpYolu)
        Assert.NotNull(AyarlarModulu.Ayarlar.YeniDestekMaili())
        ' Listede olmayan modül (test derlemesi) sunucu bağlantısı alamaz.
        Dim Hata = Assert.ThrowsAny(Of Exception)(Function() AyarlarModulu.Ayarlar.YeniSunucuBaglantisi())
        ' The message names the calling assembly, so this check holds only while the test assembly
        ' is called TorriFenTests.dll.
        Assert.Contains("TorriFenTests.dll modülünden erişim yetkisi bulunmamaktadır", Hata.Message)
    End Sub

    <Fact>
    Public Sub AyarlariYukle_NetwbYoksaHataVerirVeKapiKapanir()
        ' netwb.dll is looked up next to the assembly that holds Genel.Crypto, so moving it away
        ' from that folder makes it missing for the loader.
        Dim Dll As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Genel.Crypto).Assembly.Location), "netwb.dll")
        ' The file is renamed rather than deleted so the Finally block can put it back.
        IO.File.Move(Dll, Dll & ".yok")
        Try
            Dim Hata = Assert.ThrowsAny(Of Exception)(Function() AyarlarModulu.Ayarlar.AyarlariYukle())
            Assert.Contains("Netwb kütüphanesi eksik", Hata.Message)
            ' After a failed load the flag stays False and Genel.Crypto.ha throws, so nothing
            ' encrypts with half-loaded settings.
            Assert.False(AyarlarModulu.Ayarlar.AyarlarYuklendi)
            Assert.ThrowsAny(Of Exception)(Function() Genel.Crypto.ha("x"))
        Finally
            IO.File.Move(Dll & ".yok", Dll)
            ' The settings are shared static state. Reloading after the DLL is restored returns
            ' later tests to a loaded state; without it they would see AyarlarYuklendi as False.
            AyarlarModulu.Ayarlar.AyarlariYukle()
        End Try
    End Sub

    <Fact>
    Public Sub Sifreleme_AnahtarlaSifrelenenMetinGeriCozulur()
        ' The one-argument ha uses the built-in key. The Turkish letters check that non-ASCII
        ' characters survive the round trip through DeCrypto.
        Dim Sifreli As String = Genel.Crypto.ha("Gizli değer ğüşiöç")
        Assert.NotEqual("Gizli değer ğüşiöç", Sifreli)
        Assert.Equal("Gizli değer ğüşiöç", Genel.Crypto.DeCrypto(Sifreli))
        ' The two-argument overloads take the key text first, and DeCrypto needs the same key text
        ' that ha used.
        Assert.Equal("Gizli değer ğüşiöç", Genel.Crypto.DeCrypto("testlerin kendi anahtar metni 0123456789", Genel.Crypto.ha("testlerin kendi anahtar metni 0123456789", "Gizli değer ğüşiöç")))
        ' Reading CryptoMetni throws, so the built-in key text cannot be read back through this
        ' property.
        Assert.ThrowsAny(Of Exception)(Function() Genel.Crypto.CryptoMetni)
    End Sub

    <Fact>
    Public Sub Sifreleme_BaskaAnahtarlaCozulemez()
        Dim Sifreli As String = Genel.Crypto.ha("testlerin kendi anahtar metni 0123456789", "değer")
        ' A wrong key gives back some other text instead of throwing, so only inequality is
        ' asserted.
        Assert.NotEqual("değer", Genel.Crypto.DeCrypto("baska bir anahtar metni ile 9876543210", Sifreli))
    End Sub

    <Fact>
    Public Sub Regedit_YazilanOkunurBosYazmakSilerSifreliSifreliSaklanir()
        ' The indexed property takes the value name and then the section. In the read overload the
        ' third argument is the default returned when the value is absent.
        RegeditIslemleri.OpsiyonelStr("Deger", "Test") = "bir"
        Assert.Equal("bir", RegeditIslemleri.OpsiyonelStr("Deger", "Test", "yok"))
        ' Writing an empty string deletes the value, so the next read returns the default "yok"
        ' and not an empty string.
        RegeditIslemleri.OpsiyonelStr("Deger", "Test") = String.Empty
        Assert.Equal("yok", RegeditIslemleri.OpsiyonelStr("Deger", "Test", "yok"))
        RegeditIslemleri.OpsiyonelInt("Sayi", "Test") = 42
        RegeditIslemleri.OpsiyonelBool("Acik", "Test") = False
        Assert.Equal(42, RegeditIslemleri.OpsiyonelInt("Sayi", "Test"))
        Assert.False(RegeditIslemleri.OpsiyonelBool("Acik", "Test"))

        RegeditIslemleri.OpsiyonelStrCrypto("Parola", "Test") = "gizli"
        ' OpsiyonelStrCrypto stores the encrypted form under the same name, so a plain
        ' OpsiyonelStr read sees the ciphertext.
        Assert.NotEqual("gizli", RegeditIslemleri.OpsiyonelStr("Parola", "Test"))
        Assert.Equal("gizli", RegeditIslemleri.OpsiyonelStrCrypto("Parola", "Test"))

        ' Ortak değerler alt uygulamadan bağımsızdır.
        Dim Alt As String = RegeditIslemleri.AltAppName
        ' OpsiyonelStrOrtak values are stored apart from the current AltAppName. OpsiyonelStr
        ' values are stored per sub-application.
        RegeditIslemleri.OpsiyonelStrOrtak("OrtakDeger", "Test") = "ortak"
        RegeditIslemleri.OpsiyonelStr("Ozel", "Test") = "ozel"
        Try
            ' AltAppName is shared static state, so the Finally block restores the saved name for
            ' later tests.
            RegeditIslemleri.AltAppName = "BaskaUygulama"
            Assert.Equal("ortak", RegeditIslemleri.OpsiyonelStrOrtak("OrtakDeger", "Test"))
            ' With no default argument, a value that is missing for this sub-application reads as
            ' Nothing.
            Assert.Null(RegeditIslemleri.OpsiyonelStr("Ozel", "Test"))
        Finally
            RegeditIslemleri.AltAppName = Alt
        End Try
        ' After the restore the private value reads back, which shows it was scoped to the
        ' sub-application and not overwritten.
        Assert.Equal("ozel", RegeditIslemleri.OpsiyonelStr("Ozel", "Test"))
    End Sub

    <Fact>
    Public Sub Regedit_GorunumEntegrasyonVeRaporAyarlari()
        ' The size comes back clamped: width 2500 becomes 2000 and height 150 becomes 200.
        RegeditIslemleri.Gorunum.FormSize = New Size(2500, 150)
        Assert.Equal(New Size(2000, 200), RegeditIslemleri.Gorunum.FormSize)
        RegeditIslemleri.Netsis.SubeKodu = 7
        ' Netsis.SubeKodu is stored as the integer NetsisSubeKodu in the Netsis section, so the
        ' generic accessor reads the same value.
        Assert.Equal(7, RegeditIslemleri.OpsiyonelInt("NetsisSubeKodu", "Netsis"))
        RegeditIslemleri.Mikro.KullaniciAdi = "mikrokul"
        Assert.Equal("mikrokul", RegeditIslemleri.Mikro.KullaniciAdi)
        RegeditIslemleri.RaporReg("Satis") = "<xml/>"
        Assert.Equal("<xml/>", RegeditIslemleri.RaporReg("Satis"))
        ' RaporRegSil removes the entry, so a later read returns Nothing.
        RegeditIslemleri.RaporRegSil("Satis")
        Assert.Null(RegeditIslemleri.RaporReg("Satis"))
    End Sub

    <Fact>
    Public Sub FormLocSize_KapanirkenKaydedilenBoyutVeYerGeriGelir()
        ' Manual start position makes the given Location count when the form is shown.
        Using Pencere As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(120, 80), .ClientSize = New Size(333, 222)}
            FormLocSize.Ayarla(Pencere, "TestPencere", "Yer")
            Pencere.Show()
            ' Location and size are set again after Show, so the values present when Close saves
            ' them are exactly the ones the second form expects.
            Pencere.Location = New Point(120, 80)
            Pencere.ClientSize = New Size(333, 222)
            ' Closing triggers the save that FormLocSize.Ayarla hooked up. The same
            ' "TestPencere"/"Yer" pair lets the second form find it.
            Pencere.Close()
        End Using
        Using Pencere As New Form
            FormLocSize.Ayarla(Pencere, "TestPencere", "Yer")
            Assert.Equal(New Size(333, 222), Pencere.ClientSize)
            Assert.Equal(New Point(120, 80), Pencere.Location)
            ' Restoring also sets StartPosition to Manual; otherwise the restored Location would
            ' be ignored when the form is shown.
            Assert.Equal(FormStartPosition.Manual, Pencere.StartPosition)
            Assert.Equal(FormWindowState.Normal, Pencere.WindowState)
        End Using
    End Sub

    <Fact>
    Public Sub AppNameKontrol_AppNameVeAppSecAnahtarlariylaAltUygulamaSecilir()
        Const Test As String = "AppNameKontrol_AppNameVeAppSecAnahtarlariylaAltUygulamaSecilir"
        ' In the parent process the variable does not match, so the test runs itself twice in
        ' child processes. Inside a child the same method takes the branches below.
        If Environment.GetEnvironmentVariable("TORRIFEN_COCUK") <> Test Then
            ' Anahtarlar komut satırından okunur: her biri kendi sürecinde denenir.
            Assert.Contains("Failed: 0", Ortak.CocukCalistir(GetType(AyarlarTests), Test, "-notrait AppName=AltDeneme"))
            ' The extra tokens end up on the child's command line, where AppNameKontrol reads
            ' them. Each child run must report no failures.
            Assert.Contains("Failed: 0", Ortak.CocukCalistir(GetType(AyarlarTests), Test, "-notrait kip=AppSec"))
            Return
        End If
        ' Without AppSec, the AppName argument alone selects the sub-application directly, with no
        ' selector.
        If Not ParametreKontrol("AppSec") Then
            AyarlarModulu.Ayarlar.AppNameKontrol()
            Assert.Equal("AltDeneme", RegeditIslemleri.AltAppName)
            Return
        End If
        ' İki alt uygulama kayıtlı: seçici açılır, son seçilen önde gelir, kullanıcının seçtiği saklanır (Mono'nun
        ' kayıt defteri anahtar adlarını geçerli kültürle küçültür: Ikinci -> ıkinci).
        For Each Alt As String In {"Birinci", "Ikinci"}
            ' Storing a value under two sub-application names registers both, so AppNameKontrol
            ' has a choice to offer.
            RegeditIslemleri.AltAppName = Alt
            RegeditIslemleri.OpsiyonelStr("Var") = "1"
        Next
        ' Marking Ikinci as last selected makes it the selector's initial value.
        RegeditIslemleri.OpsiyonelStrOrtak("SonSeciliApp") = "Ikinci"
        Dim Onceki As Object = Nothing
        ' The callback runs when the selector opens. It records the initial value, picks the
        ' lower-case Birinci entry and closes with OK.
        Ortak.AcilacakPencerede(Sub(f)
                                    Dim Secici As DevExpress.XtraEditors.ComboBoxEdit = f.Controls.Find("CMB_UYGULAMA", True)(0)
                                    Onceki = Secici.EditValue
                                    Secici.EditValue = Secici.Properties.Items.Cast(Of String).First(Function(a) a = "Birinci".ToLower)
                                    f.DialogResult = DialogResult.OK
                                End Sub)
        AyarlarModulu.Ayarlar.AppNameKontrol()
        Assert.Equal("Ikinci".ToLower, Onceki)
        ' The chosen name becomes AltAppName and is saved as SonSeciliApp in the shared section.
        Assert.Equal("birinci", RegeditIslemleri.AltAppName)
        Assert.Equal("birinci", RegeditIslemleri.OpsiyonelStrOrtak("SonSeciliApp"))
    End Sub
End Class

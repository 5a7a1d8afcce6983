' Genel yardımcılar (tarih ve süre, metin ve sayı, program kimliği ve anahtarlar, dosya/zip/XML,
' resim, arayüz ve zamanlama, ekran). WindowsKontrol klavyesi Windows programı ister: testi yok.
Public Class GenelTests
    ''' <summary>
    ''' xUnit builds a fresh instance of the class for every test method, so the settings are loaded
    ''' again before each test runs.
    ''' </summary>
    Public Sub New()
        Ortak.AyarlariYukle()
    End Sub

    ''' <summary>
    ''' GeciciKlasor is called twice, and the folder from the first call is deleted with all its
    ''' contents. Directory.Delete throws if that folder is missing, so this relies on the first
    ''' call returning a folder that exists. The caller then gets whatever path the second call
    ''' returns, free of files from earlier runs.
    ''' </summary>
    Private Shared Function BosKlasor(Ad As String) As String
        IO.Directory.Delete(Ortak.GeciciKlasor(Ad), True)
        Return Ortak.GeciciKlasor(Ad)
    End Function

    ' --- tarih ve süre ---
    <Fact>
    Public Sub Tarih_NetsisAyVeSureCevirme()
        ' Dates in dd.MM.yyyy form become yyyy/MM/dd. The long form keeps hours and minutes and
        ' drops the seconds. Text that does not parse falls back to 1900/01/01.
        Assert.Equal("2024/03/05", TarihNetsis("05.03.2024"))
        Assert.Equal("2024/03/05 14:07", TarihNetsisUzun("05.03.2024 14:07:09"))
        Assert.Equal("1900/01/01", TarihNetsis("tarih değil"))
        ' A month number with or without a leading zero gives the uppercase Turkish month name.
        ' Text that is not a number throws InvalidCastException, and 13 gives Nothing.
        Assert.Equal("MART", AyCevir("3"))
        Assert.Equal("MART", AyCevir("03"))
        Assert.Throws(Of InvalidCastException)(Function() AyCevir("MART"))
        Assert.Null(AyCevir("13"))
        ' Mode 1 goes the other way, from name to a number with no leading zero. A number passed
        ' in mode 2 gives Nothing.
        Assert.Equal("4", AyCevir("NİSAN", 1))
        Assert.Null(AyCevir("3", 2))
        ' The result counts minutes: 2 * 60 + 30 = 150. Going back, 6005 = 100 * 60 + 5 becomes
        ' "100:05", so hours are neither wrapped at 24 nor limited to two digits.
        Assert.Equal(150, SaatSureCevir("02:30"))
        Assert.Equal("02:30", SureSaatCevir(150))
        Assert.Equal("100:05", SureSaatCevir(6005))
        ' The input counts seconds: 3725 = 3600 + 2 * 60 + 5, which gives "01:02:05".
        Assert.Equal("01:02:05", SureyiSaateCevir(3725))
        Assert.Equal(3725, SaatiSureyeCevir("01:02:05"))
    End Sub

    <Fact>
    Public Sub Tarih_AySonlariArtikYillarVeHaftalar()
        ' Leap years cover both century rules: 1900 is divisible by 100 but not by 400, so
        ' February has 28 days, while 2000 is divisible by 400 and has 29.
        For Each Ornek In {(#1/31/2024#, 31), (#2/15/2024#, 29), (#2/28/2023#, 28), (#2/1/1900#, 28), (#2/1/2000#, 29), (#4/30/2024#, 30), (#12/1/2024#, 31)}
            Assert.Equal(Ornek.Item2, CInt(AyinSonGunu(Ornek.Item1)))
        Next
        ' 1 Ocak'ı içeren hafta 1; haftalar pazartesi başlar (ISO değil: 1 Ocak 2021 cuma da 1. hafta).
        For Each Ornek In {(#1/1/2024#, 1), (#1/7/2024#, 1), (#1/8/2024#, 2), (#12/31/2024#, 53), (#1/1/2023#, 1), (#1/2/2023#, 2), (#12/31/2012#, 54), (#1/1/2021#, 1)}
            ' 1 January 2012 was a Sunday, so week 1 holds that one day and Monday 2 January
            ' starts week 2. Monday 31 December is 364 days (52 weeks) later, which makes it week
            ' 54. In 2024, 1 January is a Monday, so 30 and 31 December fall in week 53.
            Assert.Equal(Ornek.Item2, HaftaBul(Ornek.Item1))
        Next
    End Sub

    <Fact>
    Public Sub Sure_DakikaSaatVeGeceYarisiniGecen()
        ' Without a mode the input is seconds, and under an hour the text drops the hour field:
        ' 125 s gives "02:05".
        Assert.Equal("02:05", SureyiSaateCevir(125))
        ' The mode sets the unit of the input: 90 minutes gives "01:30:00" and 5 hours gives
        ' "05:00:00".
        Assert.Equal("01:30:00", SureyiSaateCevir(90, Enums.SureCevirIslemEnum.Dakika))
        Assert.Equal("05:00:00", SureyiSaateCevir(5, Enums.SureCevirIslemEnum.Saat))
        ' 90000 s is one day plus one hour, so a day field is put in front. Reading it back in
        ' Saat mode gives 24 + 1 = 25 hours.
        Assert.Equal("1:01:00:00", SureyiSaateCevir(90000))
        Assert.Equal(90000, SaatiSureyeCevir("1:01:00:00"))
        Assert.Equal(25, SaatiSureyeCevir("1:01:00:00", Enums.SureCevirIslemEnum.Saat))
        Assert.Equal(90, SaatiSureyeCevir("01:30:00", Enums.SureCevirIslemEnum.Dakika))
        ' Bir saatin altındaki "dk:sn" metni de geri okunur.
        Assert.Equal(125, SaatiSureyeCevir(SureyiSaateCevir(125)))
    End Sub

    ' --- metin ve sayı ---
    <Fact>
    Public Sub Metin_BicimlerSifreVeSeriNo()
        ' Padding only adds zeros on the left. A value longer than the width is returned as it is,
        ' not cut.
        Assert.Equal("07", SifirTamamla("7", 2))
        Assert.Equal("123", SifirTamamla("123", 2))
        Assert.True(KarakterKontrol("1,5", ","c))
        Assert.False(KarakterKontrol("15", ","c))
        Assert.Equal("İSTANBUL", MetniDegistir("istanbul", MetDegYontem.BuyukHarf))
        Assert.Equal("ışık", MetniDegistir("IŞIK", MetDegYontem.KucukHarf))
        Assert.Equal("İstanbul Irmak", MetniDegistir("iSTANBUL ırmak", MetDegYontem.Camel))
        ' Turkish number format is accepted, with a dot for thousands and a comma for decimals.
        Assert.True(Sayimi("1.234,5"))
        Assert.False(Sayimi("12a"))
        ' The comparison ignores case, and Nothing counts as equal to whitespace-only text.
        ' Leading spaces on a non-blank value still count, so " a" differs from "a".
        Assert.True(StrEqual("ABC", "abc"))
        Assert.True(StrEqual(Nothing, "  "))
        Assert.False(StrEqual("a", ""))
        Assert.False(StrEqual(" a", "a"))
        ' The unit suffix is stripped, with or without a space before it, and the value is rounded
        ' to two decimals (…,891 becomes …,89). The fourth argument adds thousands dots. The unit
        ' is written back after a space only when the second argument is True.
        Assert.Equal("1.234.567,89 TL", DegerFormatla("1234567,891 TL", True, "TL", True))
        Assert.Equal("12,50 kg", DegerFormatla("12,5kg", True, "kg"))
        Assert.Equal("1.234,50 kg", DegerFormatla("1234,5", True, "kg", True))
        Assert.Equal("12,50", DegerFormatla("12,5", False, "kg"))
        ' Dollar uses dot decimals with the sign in front. Euro uses Turkish separators with the
        ' sign after some whitespace character, which is why the check uses a \s pattern. The
        ' third argument 1 asks for one decimal place.
        Assert.Equal("$1,234.50", ParaFormatla(1234.5, Enums.ParaBirimleri.Dolar))
        Assert.Matches("^1\.234,50\s€$", ParaFormatla(1234.5, Enums.ParaBirimleri.Euro))
        Assert.Contains("1.234,5", ParaFormatla(1234.5, Enums.ParaBirimleri.TurkLirasi, 1))
        ' Her karakter A-Z ve 0-9'un tümünden, sabit bir sıra olmadan seçilir.
        Dim Sifre As String = Sifre_Uret(3000)
        ' With 3000 characters each of the 36 symbols is all but certain to appear. The sampled
        ' symbols check both ends of both ranges, and the run of three letters shows that letters
        ' and digits do not simply alternate.
        Assert.Matches("^[A-Z0-9]{3000}$", Sifre)
        Assert.All("AN0Z9", Sub(c) Assert.Contains(c.ToString(), Sifre))
        Assert.Matches("[A-Z]{3}", Sifre)
        Assert.Equal("", Sifre_Uret(0))
        ' The numeric tail is raised by one and keeps its width, so 009 becomes 010.
        Assert.Equal("ABC010", FisNo.SeriArtir("ABC009"))
    End Sub

    <Fact>
    Public Sub Metin_KarakterAlSilHerYon()
        ' Bastan works from the start and Sondan from the end. Sil removes the counted characters
        ' and Al keeps them.
        Assert.Equal("ABC", KarakterSil("ABCDE", 2, Enums.KarakterAlSil.Sondan))
        Assert.Equal("CDE", KarakterSil("ABCDE", 2, Enums.KarakterAlSil.Bastan))
        Assert.Equal("AB", KarakterAl("ABCDE", 2, Enums.KarakterAlSil.Bastan))
        Assert.Equal("DE", KarakterAl("ABCDE", 2, Enums.KarakterAlSil.Sondan))
        ' A count longer than the text returns the whole text. Empty text and Nothing both give
        ' Nothing.
        Assert.Equal("AB", KarakterAl("AB", 5, Enums.KarakterAlSil.Bastan))
        Assert.Null(KarakterSil("", 1, Enums.KarakterAlSil.Sondan))
        Assert.Null(KarakterAl(Nothing, 1, Enums.KarakterAlSil.Bastan))
    End Sub

    <Fact>
    Public Sub Sayi_YukariAsagiYuvarlama()
        ' YukariYuvarla rounds toward positive infinity, so 2.1 becomes 3 and -2.5 becomes -2. A
        ' whole value such as 2.0 stays unchanged.
        Assert.Equal(3, YukariYuvarla(2.1))
        Assert.Equal(2, YukariYuvarla(2.0))
        Assert.Equal(-2, YukariYuvarla(-2.5))
        ' AsagiYuvarla gives -2 for -2.5, so it cuts toward zero rather than flooring.
        Assert.Equal(2, AsagiYuvarla(2.9))
        Assert.Equal(-2, AsagiYuvarla(-2.5))
        ' A value outside the Integer range, or NaN, gives 0 instead of throwing.
        Assert.Equal(0, YukariYuvarla(1.0E+20))
        Assert.Equal(0, AsagiYuvarla(Double.NaN))
    End Sub

    <Fact>
    Public Sub FisNo_SeriArtirOnEkSifirVeTasma()
        ' Leading zeros and width are kept, even through a carry: A0099 becomes A0100. A value
        ' with no numeric tail is returned unchanged.
        Assert.Equal("ABC001", FisNo.SeriArtir("ABC000"))
        Assert.Equal("001", FisNo.SeriArtir("000"))
        Assert.Equal("A0100", FisNo.SeriArtir("A0099"))
        Assert.Equal("13", FisNo.SeriArtir("12"))
        Assert.Equal("ABC", FisNo.SeriArtir("ABC"))
    End Sub

    <Fact>
    Public Sub Tus_GirisEngelleVeOndalikKutusu()
        ' A key is returned only if it is in the allowed list, otherwise ChrW(0). Backspace (8)
        ' passes even though it is not listed.
        Assert.Equal("5"c, VeriGirisEngelle("0123456789", New KeyPressEventArgs("5"c)))
        Assert.Equal(ChrW(0), VeriGirisEngelle("0123456789", New KeyPressEventArgs("a"c)))
        Assert.Equal(ChrW(8), VeriGirisEngelle("0123456789", New KeyPressEventArgs(ChrW(8))))
        Using Kutu As New TextBox With {.Text = "12"}
            ' While the box has no comma, both '.' and ',' become ","; other non-digits give
            ' vbNullChar. Once a comma is present, '.' gives Nothing but ',' gives vbNullChar, two
            ' different results. Digits always pass.
            Assert.Equal(",", TextBoxDouble(Kutu, New KeyPressEventArgs("."c)))
            Assert.Equal(",", TextBoxDouble(Kutu, New KeyPressEventArgs(","c)))
            Assert.Equal(vbNullChar, TextBoxDouble(Kutu, New KeyPressEventArgs("x"c)))
            Kutu.Text = "1,2"
            Assert.Null(TextBoxDouble(Kutu, New KeyPressEventArgs("."c)))
            Assert.Equal(vbNullChar, TextBoxDouble(Kutu, New KeyPressEventArgs(","c)))
            Assert.Equal("3", TextBoxDouble(Kutu, New KeyPressEventArgs("3"c)))
        End Using
    End Sub

    <Fact>
    Public Sub HataMesaji_IcIceVeYuklemeHatalari()
        ' Messages are listed innermost first: "B" comes before "A".
        Assert.Equal("B" & vbCrLf & "A", HataMesajiVer(New Exception("A", New Exception("B"))))
        Dim Yukleme As New Reflection.ReflectionTypeLoadException({Nothing, Nothing}, {New Exception("L1", New Exception("L1i")), New Exception("L2")}, "Yükleme")
        ' For a ReflectionTypeLoadException, each loader exception comes with its inner messages
        ' in order, and the outer message comes last. Nothing gives an empty string.
        Assert.Equal("L1" & vbCrLf & "L1i" & vbCrLf & "L2" & vbCrLf & Yukleme.Message, HataMesajiVer(Yukleme))
        Assert.Equal("", HataMesajiVer(Nothing))
    End Sub

    ' --- program kimliği ve anahtarlar ---
    <Fact>
    Public Sub Program_KimlikVeModulAdlari()
        ' The running executable here is the test host. The names differ by extension: ExeAdiBul()
        ' strips it, while ExeAdiBul(False) and AppAktifProgram keep it.
        Dim Exe As String = AppFullPath()
        Assert.True(IO.File.Exists(Exe))
        Assert.Equal(IO.Path.GetDirectoryName(Exe), AppPath())
        Assert.Equal(IO.Path.GetFileNameWithoutExtension(Exe), ExeAdiBul())
        Assert.Equal(IO.Path.GetFileName(Exe), ExeAdiBul(False))
        Assert.Equal(IO.Path.GetFileName(Exe), AppAktifProgram())
        Assert.Equal(IO.Path.GetFileNameWithoutExtension(Exe), AppNameProgram())
        ' The executing module is the library under test, while the active module is the test
        ' assembly itself.
        Assert.Equal("TorriFen.v18.dll", AppCalistirilanModul())
        Assert.Equal("TorriFenTests.dll", AppAktifModul())
        Assert.Equal("TorriFenTests", AppNameModul())
        Assert.False(dizaynModMu())
        ' SistemDLLMi returns the text "True" or "False", not a Boolean.
        Assert.Equal("True", ModulAdlari.SistemDLLMi(ModulAdlari.GorselRapor))
        Assert.Equal("False", ModulAdlari.SistemDLLMi("nfajanda.dll"))
        Assert.Equal("False", ModulAdlari.SistemDLLMi(ModulAdlari.NetWB))
    End Sub

    <Fact>
    Public Sub Program_AnahtarlarDegerliDegersizVeCikis()
        ' The test runs twice. In the parent process the variable does not match, so the parent
        ' checks that no "kip" key exists and then starts itself as a child. The child takes the
        ' branch below, selected by TORRIFEN_COCUK matching this test's name.
        If Environment.GetEnvironmentVariable("TORRIFEN_COCUK") <> "Program_AnahtarlarDegerliDegersizVeCikis" Then
            Assert.Equal("", ParametreDegerKontrol("kip"))
            ' The extra arguments "-notrait kip=deneme" are added to the child's command line so
            ' the key functions have something to find.
            Dim Cikti As String = Ortak.CocukCalistir(GetType(GenelTests), "Program_AnahtarlarDegerliDegersizVeCikis", "-notrait kip=deneme")
            ' Çocuk AppExit ile çıkar: işaretini yazar, çalıştırıcının özeti gelmeden 0 ile biter.
            Assert.Contains("ANAHTARLAR TAMAM", Cikti)
            Assert.DoesNotContain("Total:", Cikti)
            Assert.EndsWith("Çıkış: 0", Cikti)
            Return
        End If
        ' Element 0 of the argument list is the test assembly's own path.
        Assert.Equal(GetType(GenelTests).Assembly.Location, AppExecParameter()(0))
        Assert.EndsWith(" -notrait kip=deneme", AppExecParameterStr())
        ' Switch names are matched without their dash and ignoring case. "DENEME" is found even
        ' though only "kip=deneme" contains it.
        Assert.True(ParametreKontrol("notrait"))
        Assert.True(ParametreKontrol("DENEME"))
        Assert.False(ParametreKontrol("yok"))
        ' A key gives the text after '='. A shorter prefix ("ki") or a switch with no '=' gives an
        ' empty string.
        Assert.Equal("deneme", ParametreDegerKontrol("kip"))
        Assert.Equal("", ParametreDegerKontrol("ki"))
        Assert.Equal("", ParametreDegerKontrol("notrait"))
        Console.WriteLine("ANAHTARLAR TAMAM")
        ' AppExit ends the child process here, so the runner never prints its summary.
        AppExit()
    End Sub

    ' --- dosya, zip, XML ---
    <Fact>
    Public Sub Dosya_VarlikUzantiKullanimVeBoyut()
        Dim Yol As String = IO.Path.Combine(BosKlasor("GenelDosya"), "veri.txt")
        IO.File.WriteAllText(Yol, "abc")
        Assert.True(Dosya.VarMi(Yol))
        Assert.False(Dosya.VarMi(Yol & ".yok"))
        Assert.Equal(".txt", Dosya.UzantiBul(Yol))
        ' The check turns True only while another stream holds the file open with FileShare.None.
        Assert.False(Dosya.KullaniliyorMu(Yol))
        Using Acik As New IO.FileStream(Yol, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
            Assert.True(Dosya.KullaniliyorMu(Yol))
        End Using
        ' Sizes step by 1024, and TB is the largest unit: 2048 × 1024⁴ bytes is shown as 2.048,00
        ' TB. 1500000 bytes is about 1.43 MB, yet the test expects 1,40 MB, so it fixes the
        ' current precision.
        Assert.Equal("500,00 B", Dosya.BoyutuHesapla(500))
        Assert.Equal("1,40 MB", Dosya.BoyutuHesapla(1500000))
        Assert.Equal("2.048,00 TB", Dosya.BoyutuHesapla(2048L * 1024 * 1024 * 1024 * 1024))
    End Sub

    <Fact>
    Public Sub Zip_KlasorZiplenipAyiklanincaAyniDosyalar()
        Dim Kok As String = BosKlasor("GenelZip"), Kaynak As String = IO.Path.Combine(Kok, "kaynak"), Hedef As String = IO.Path.Combine(Kok, "hedef")
        IO.Directory.CreateDirectory(IO.Path.Combine(Kaynak, "alt klasör"))
        IO.File.WriteAllText(IO.Path.Combine(Kaynak, "şirket.txt"), "Çalışma ğüşiöç")
        ' A 70000-byte binary file, an empty file, and names with spaces and Turkish letters test
        ' content and path handling together.
        IO.File.WriteAllBytes(IO.Path.Combine(Kaynak, "alt klasör", "veri.bin"), Enumerable.Range(0, 70000).Select(Function(i) CByte(i Mod 251)).ToArray())
        IO.File.WriteAllBytes(IO.Path.Combine(Kaynak, "bos.dat"), {})
        Dosya.Zip.DizinZiple(Kaynak & IO.Path.DirectorySeparatorChar, IO.Path.Combine(Kok, "arsiv.zip"))
        Dosya.Zip.DosyaAyikla(IO.Path.Combine(Kok, "arsiv.zip"), Hedef)
        ' Each entry pairs a relative path with its Base64 content in ordinal order. Comparing the
        ' two lists therefore checks names, structure and bytes at once.
        Dim Liste = Function(d As String) IO.Directory.GetFiles(d, "*", IO.SearchOption.AllDirectories).OrderBy(Function(f) f, StringComparer.Ordinal).Select(Function(f) f.Substring(d.Length) & ":" & Convert.ToBase64String(IO.File.ReadAllBytes(f))).ToList()
        Assert.Equal(3, Liste(Hedef).Count)
        Assert.Equal(Liste(Kaynak), Liste(Hedef))

        Dim Tek As String = IO.Path.Combine(Kok, "kaynak", "alt klasör", "veri.bin")
        ' Dosya returns Nothing on success and returns an exception on failure instead of
        ' throwing. After compressing and extracting, a .bak beside the original holds the same
        ' bytes.
        Assert.Null(Dosya.Zip.Dosya(Tek, Dosya.Zip.TipEnum.Sikistir))
        Assert.Null(Dosya.Zip.Dosya(IO.Path.ChangeExtension(Tek, "zip"), Dosya.Zip.TipEnum.Ayikla))
        Assert.Equal(IO.File.ReadAllBytes(Tek), IO.File.ReadAllBytes(IO.Path.ChangeExtension(Tek, "bak")))
        Assert.Equal("Dosya bulunamadı !", Dosya.Zip.Dosya(IO.Path.Combine(Kok, "yok.mdb"), Dosya.Zip.TipEnum.Sikistir).Message)
    End Sub

    <Fact>
    Public Sub Xml_YazilanXmlDosyayaAktarilirVeOkunur()
        Dim Yol As String = IO.Path.Combine(BosKlasor("GenelXml"), "liste.xml")
        Dim X As New XmlIslemleri
        ' Baslat gets no root name, and the check further down expects the root to be named
        ' TorriFen.
        X.Baslat("")
        ' The value holds '&' and Turkish letters, so escaping and encoding must survive both the
        ' text and the file path.
        X.YeniElement("Satir") : X.ParametreEkle("no", "1") : X.DegerEkle("Çağrı & ünlü") : X.ElementKapat()
        X.YeniElement("Satir") : X.ParametreEkle("no", "2") : X.ElementKapat()
        X.Bitir()
        Dim Metin As String = X.ToXml()
        X.Aktar(Yol)
        ' Both sides go through XDocument, so only content is compared, not whitespace or
        ' formatting.
        Assert.Equal(Xml.Linq.XDocument.Parse(Metin).ToString(), Xml.Linq.XDocument.Load(Yol).ToString())
        Assert.Equal("TorriFen", Xml.Linq.XDocument.Parse(Metin).Root.Name.LocalName)

        ' The reader starts on the first "Satir", so the attribute is readable before any Read.
        ' Read moves to its text node, and the next Read is expected to return False.
        Dim Oku As New XmlIslemleri.XmlOku(Metin, "Satir")
        Assert.Equal("1", Oku.GetAtt("no"))
        Assert.True(Oku.Read())
        Assert.Equal(Xml.XmlNodeType.Text, Oku.Tip())
        Assert.Equal("Çağrı & ünlü", Oku.GetValue)
        Assert.False(Oku.Read())

        ' Bitir yalnız en içteki öğeyi kapatır; açık kalan kök Dispose'da kapanır, Aktar'dan sonra da hata vermez.
        For Each Aktarilsin In {False, True}
            Dim Y As New XmlIslemleri
            Y.Baslat("Kok") : Y.YeniElement("Ic") : Y.Bitir()
            If Aktarilsin Then Y.Aktar(Yol)
            Y.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' XmlSerializer needs a public type with a parameterless constructor. Etiketler is created up
    ''' front so the list can be filled when reading back.
    ''' </summary>
    Public Class Kisi
        Public Property Ad As String
        Public Property Dogum As Date
        Public Property Tutar As Decimal
        Public Property Etiketler As New List(Of String)
    End Class

    <Fact>
    Public Sub Serialize_NesneXmlOlupGeriOkunur()
        ' A leap-day date, a Decimal and Turkish letters check that values keep their exact form.
        Dim K As New Kisi With {.Ad = "Çiğdem Öz", .Dogum = #2/29/2024#, .Tutar = 1234.56D}
        K.Etiketler.AddRange({"a", "ı"})
        Dim S As New ClsSerialize(K)
        Dim Metin As String = S.ToXMLStr()
        Assert.StartsWith("<?xml version=""1.0"" encoding=""utf-8""?>", Metin)
        Dim Yol As String = IO.Path.Combine(BosKlasor("GenelSerialize"), "kisi.xml")
        Assert.True(S.ToXML(Yol))
        ' The empty Kisi passed in only supplies the target type; the XML text is what gets read.
        Dim Geri As Kisi = New ClsSerialize(New Kisi, IO.File.ReadAllText(Yol)).XMLToCls()
        Assert.Equal(K.Ad, Geri.Ad)
        Assert.Equal(K.Dogum, Geri.Dogum)
        Assert.Equal(K.Tutar, Geri.Tutar)
        Assert.Equal(K.Etiketler, Geri.Etiketler)
        ' Without any XML text, reading gives Nothing when HataGoster is False.
        Assert.Null(New ClsSerialize(New Kisi) With {.HataGoster = False}.XMLToCls())
        ' Serileştirilemeyen nesne: False döner, var olan dosyaya dokunulmaz.
        Assert.False(New ClsSerialize(New Dictionary(Of String, String)) With {.HataGoster = False}.ToXML(Yol))
        ' Reading the file again proves the failed ToXML left the earlier content intact.
        Assert.Equal(K.Ad, CType(New ClsSerialize(New Kisi, IO.File.ReadAllText(Yol)).XMLToCls(), Kisi).Ad)
    End Sub

    ' --- resimler ---
    Private Shared Function OrnekResim(Genislik As Integer, Yukseklik As Integer) As Bitmap
        ' 16 piksellik tek renkli kareler: JPEG (kalite 100) bunları birebir geri verir.
        Dim B As New Bitmap(Genislik, Yukseklik)
        Using G As Graphics = Graphics.FromImage(B)
            G.Clear(Color.White)
            ' The black square sits in the top-left corner on a white background.
            G.FillRectangle(Brushes.Black, 0, 0, 16, 16)
        End Using
        Return B
    End Function

    <Fact>
    Public Sub Resim_BaytVeMetneCevrilipGeriGelir()
        Dim Desenli As New Bitmap(400, 400)
        For i As Integer = 0 To 400 * 400 - 1
            Desenli.SetPixel(i Mod 400, i \ 400, Color.FromArgb((i * 37) Mod 256, (i * 91) Mod 256, (i * 13) Mod 256))
        Next
        ' Kodlayıcı akışa birkaç parça yazar: yalnız yazılan baytlar döner (ToStr ile aynı JPEG).
        Assert.Equal(Convert.FromBase64String(ImageIslem.ToStr(Desenli)), ImageIslem.ToByte(Desenli))
        Dim Asil As Bitmap = OrnekResim(32, 16)
        Dim Bayt As Byte() = ImageIslem.ToByte(Asil)
        ' Both the byte and the Base64 round trips must give back every pixel unchanged. A Nothing
        ' input gives Nothing.
        Assert.Equal(ImageIslem.DonenSonuc.Esit, ImageIslem.Karsilastir(Asil, ImageIslem.ByteToImage(Bayt)))
        Assert.Equal(ImageIslem.DonenSonuc.Esit, ImageIslem.Karsilastir(Asil, New Bitmap(ImageIslem.StrToImage(ImageIslem.ToStr(Asil)))))
        Assert.Null(ImageIslem.ByteToImage(Nothing))
    End Sub

    <Fact>
    Public Sub Resim_KarsilastirBoyutlandirVeSimge()
        Dim Asil As Bitmap = OrnekResim(32, 16), Farkli As Bitmap = OrnekResim(32, 16)
        Farkli.SetPixel(20, 3, Color.Red)
        ' A size mismatch is reported before any pixel is compared. A single red pixel is enough
        ' for PixelUyumsuz.
        Assert.Equal(ImageIslem.DonenSonuc.BoyutUyumsuz, ImageIslem.Karsilastir(Asil, OrnekResim(16, 16)))
        Assert.Equal(ImageIslem.DonenSonuc.PixelUyumsuz, ImageIslem.Karsilastir(Asil, Farkli))

        ' En-boy oranı korunur, resim ortalanır, kalan şeritler saydam kalır.
        Dim Genis As Bitmap = ResizeImage(OrnekResim(400, 200), 100, 100)
        ' 400×200 scaled into 100×100 becomes 100×50, drawn at y 25 to 75. So (50,10) lies in a
        ' transparent band and (50,50) in white.
        Assert.Equal(New Size(100, 100), Genis.Size)
        Assert.Equal(0, Genis.GetPixel(50, 10).A)
        Assert.Equal(Color.White.ToArgb(), Genis.GetPixel(50, 50).ToArgb())
        ' 100×400 becomes 25×100, centred at about x 37 to 62, so (10,50) is transparent.
        Dim Uzun As Bitmap = ResizeImage(OrnekResim(100, 400), 100, 100)
        Assert.Equal(0, Uzun.GetPixel(10, 50).A)
        Assert.Equal(Color.White.ToArgb(), Uzun.GetPixel(50, 50).ToArgb())

        ' A missing path gives Nothing, and an existing file gives an icon.
        Assert.Null(DosyaIcon("/yok/boyle.dosya"))
        Assert.NotNull(DosyaIcon(GetType(GenelTests).Assembly.Location))
    End Sub

    ' --- arayüz ve zamanlama ---
    <Fact>
    Public Sub Arayuz_ImlecOdakOrtalamaFontSureVeMetinBoyutu()
        ' CursorGosterWait(True) sets a lock that a plain CursorGosterDefault() does not clear;
        ' only CursorGosterDefault(True) resets it. The test starts and ends with that call so
        ' shared cursor state does not leak into other tests.
        CursorGosterDefault(True)
        CursorGosterWait()
        Assert.Equal(Cursors.WaitCursor, Cursor.Current)
        CursorGosterDefault(True)
        CursorGosterWait(True)
        CursorGosterDefault()
        Assert.Equal(Cursors.WaitCursor, Cursor.Current)
        CursorGosterDefault(True)
        Assert.Equal(Cursors.Default, Cursor.Current)
        Assert.False(CursorGosterKilit)

        Using F As New Form, Kutu As New TextBox With {.Text = "deneme"}
            F.Controls.Add(Kutu)
            ' The form is shown so the box is on a visible window before it takes focus. objFocus
            ' then selects all six characters of "deneme".
            F.Show()
            objFocus(Kutu)
            Assert.Equal(6, Kutu.SelectionLength)
        End Using
        Using Neyi As New Panel With {.Size = New Size(200, 100)}, Neye As New Panel With {.Size = New Size(800, 600)}
            ' The panel is centred: ((800 - 200) / 2, (600 - 100) / 2) = (300, 250).
            NesneyiOrtala(Neyi, Neye)
            Assert.Equal(New Point(300, 250), Neyi.Location)
        End Using
        Assert.True(KalinYaziFontu().Bold)

        ' Measurements are shared state, so they are cleared first. Each Olcum call adds one line,
        ' and the first line always shows 0.
        ClsSureOlcer.Temizle()
        ClsSureOlcer.Olcum("başla")
        Threading.Thread.Sleep(60)
        ClsSureOlcer.Olcum("bitti")
        Dim Satirlar As String() = ClsSureOlcer.OlcumSonucu().Split({vbCrLf}, StringSplitOptions.None)
        Assert.Equal(2, Satirlar.Length)
        Assert.EndsWith("Süre: 0  Açıklama: başla", Satirlar(0))
        ' The duration is read with its dots removed and must fall in 50 to 5000 after a 60 ms
        ' sleep.
        Assert.InRange(CInt(Text.RegularExpressions.Regex.Match(Satirlar(1), "Süre: ([\d.]+)").Groups(1).Value.Replace(".", "")), 50, 5000)

        Using B As New Bitmap(10, 10), G As Graphics = Graphics.FromImage(B), Yazi As New Font(FontFamily.GenericSansSerif, 10)
            ' Sizes are measured with this Graphics and Font. Once MaxWidth is 60, long text
            ' wraps: height grows past one line while width stays within 1 to 60.
            Dim Olcu As New MetinBoyutu(G, Yazi)
            Dim TekSatir As Integer = Olcu.Yukseklik("kelime")
            Assert.True(Olcu.Genislik("kelime kelime") > Olcu.Genislik("kelime"))
            Olcu.MaxWidth = 60
            Assert.True(Olcu.Yukseklik("kelime kelime kelime kelime") > TekSatir)
            Assert.InRange(Olcu.Genislik("kelime kelime kelime kelime"), 1, 60)
        End Using
    End Sub

    <Fact>
    Public Sub Arayuz_InvokeZamanlayiciVeIsParcacigi()
        Using F As New Form
            ' Reading Handle creates the window so the worker thread has somewhere to send its
            ' call.
            Dim Tutamac As IntPtr = F.Handle
            Dim Calistigi As Integer = -1
            Dim Isci As New Threading.Thread(Sub() InvokeYap(F, Sub() Calistigi = Threading.Thread.CurrentThread.ManagedThreadId))
            Isci.Start()
            ' Messages are pumped here, for at most 10 seconds, so the sent call can run on this
            ' thread. The check then expects the test thread's id, not the worker's.
            Dim Son As Date = Date.Now.AddSeconds(10)
            Do While Isci.IsAlive AndAlso Date.Now < Son
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
            Assert.Equal(Threading.Thread.CurrentThread.ManagedThreadId, Calistigi)
            ' With Nothing as the control, the action runs at once on the calling thread.
            InvokeYap(Nothing, Sub() Calistigi = 0)
            Assert.Equal(0, Calistigi)
        End Using

        Dim Sayac As Integer
        ' Messages are pumped for a full second, yet Sayac must be 1, so the action runs once
        ' after about 50 ms rather than repeating.
        TimerlaIslemYap(50, Sub() Sayac += 1)
        Dim Bitis As Date = Date.Now.AddSeconds(1)
        Do While Date.Now < Bitis
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Assert.Equal(1, Sayac)

        Dim AnaMi As Boolean = True
        ' The action runs on another thread, and True comes back when it finishes within 5000 ms.
        Assert.True(threadIslem(Sub() AnaMi = MainThreadMi(), 5000))
        Assert.False(AnaMi)
        ' An exception inside the action reaches the caller with its message unchanged. A timeout
        ' throws with the given message, or returns False when the third argument is False.
        Assert.Equal("iç hata", Assert.ThrowsAny(Of InvalidOperationException)(Function() threadIslem(Sub() Throw New InvalidOperationException("iç hata"))).Message)
        Assert.Equal("İşlem zaman aşımına uğradı !", Assert.ThrowsAny(Of Exception)(Function() threadIslem(Sub() Threading.Thread.Sleep(1000), 50)).Message)
        Assert.False(threadIslem(Sub() Threading.Thread.Sleep(1000), 50, False))
    End Sub

    <Fact>
    Public Sub Veri_DtGruplaVeIliskilendir()
        Dim Dt As New DataTable
        Dt.Columns.Add("SEHIR")
        Dt.Columns.Add("ADET", GetType(Integer))
        For Each S As String In {"İzmir", "Ankara", "İzmir", "Bursa", "Ankara"}
            Dt.Rows.Add(S, S.Length)
        Next
        ' Distinct values are kept in first-seen order, and the last argument adds a 0-based ID
        ' column.
        Dim Gruplu As DataTable = DtGrupla(Dt, "SEHIR", Nothing, True)
        Assert.Equal({"0|İzmir", "1|Ankara", "2|Bursa"}, Gruplu.Rows.Cast(Of DataRow).Select(Function(r) r("ID") & "|" & r("SEHIR")))
        ' Name lengths 5, 6, 5, 5, 6 reduce to {5, 6}, and the given Integer type is kept on the
        ' column.
        Dim Sayilar As DataTable = DtGrupla(Dt, "ADET", GetType(Integer))
        Assert.Equal(GetType(Integer), Sayilar.Columns("ADET").DataType)
        Assert.Equal({5, 6}, Sayilar.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ADET"))))

        Dim Cari As New DataTable, Fatura As New DataTable
        Cari.Columns.Add("KOD")
        Cari.Rows.Add("C1") : Cari.Rows.Add("C2")
        Fatura.Columns.Add("CARI")
        Fatura.Columns.Add("TUTAR", GetType(Decimal))
        Fatura.Rows.Add("C1", 10D) : Fatura.Rows.Add("C1", 5D) : Fatura.Rows.Add("C2", 1D)
        Dim Iliski As New DataTableIliskilendir
        Iliski.DataTableEkle(Cari, "Cari")
        Iliski.DataTableEkle(Fatura, "Fatura")
        ' The relation ties KOD as parent to CARI as child, so C1 has two invoices.
        Iliski.IliskiEkle("CariFatura", Cari.Columns("KOD"), Fatura.Columns("CARI"))
        Assert.Equal(2, Iliski.ToDt("Cari").Rows(0).GetChildRows("CariFatura").Length)
        ' Tables are found by name or by the index they were added in. Assert.Same shows the same
        ' objects are kept and placed in the DataSet that ToDs returns.
        Assert.Same(Fatura, Iliski.ToDt(1))
        Assert.Same(Iliski.ToDs(), Fatura.DataSet)
        ' DataTableAktar returns a separate table with the same column types and rows in the
        ' original order.
        Dim Kopya As DataTable = Iliski.DataTableAktar(Fatura)
        Assert.NotSame(Fatura, Kopya)
        Assert.Equal(GetType(Decimal), Kopya.Columns("TUTAR").DataType)
        Assert.Equal({"C1|10", "C1|5", "C2|1"}, Kopya.Rows.Cast(Of DataRow).Select(Function(r) r("CARI") & "|" & r("TUTAR")))
    End Sub

    ' --- ekran (pil ve parlaklık Windows çağrıları ister: testi yok) ---
    <Fact>
    Public Sub Mobil_EkranBoyutuVeYonu()
        ' In the child, the screen size must equal the 600x800 passed as the last argument to
        ' CocukCalistir. Since height is greater than width, the screen counts as portrait.
        If Environment.GetEnvironmentVariable("TORRIFEN_COCUK") = "Mobil_EkranBoyutuVeYonu" Then
            Assert.Equal(New Size(600, 800), Mobil.EkranBoyutu())
            Assert.True(Mobil.EkranDikeyMi())
            Return
        End If
        Assert.Equal(Mobil.EkranBoyutu().Height > Mobil.EkranBoyutu().Width, Mobil.EkranDikeyMi())
        ' The parent checks that EkranDikeyMi agrees with the real screen, then that the child ran
        ' exactly one test with no errors or failures.
        Assert.Contains("Total: 1, Errors: 0, Failed: 0", Ortak.CocukCalistir(GetType(GenelTests), "Mobil_EkranBoyutuVeYonu", "", "600x800"))
    End Sub
End Class

' FtpIslemleri (stubs/Ftp üzerinde) ve Genel.Mail (.ci/run'ın başlattığı aiosmtpd üzerinde).
Public Class DisHizmetTests
    ''' <summary>
    ''' Settings are loaded before each test, so NFFtp, YeniSunucuFtp and YeniDestekMaili have their
    ''' values.
    ''' </summary>
    Public Sub New()
        Ortak.AyarlariYukle()
    End Sub

    ' --- FTP ---
    Private Shared Function YeniFtpKlasoru(Ad As String) As FtpIslemleri
        ' A six-character random suffix gives each call its own server folder, so tests do not see
        ' each other's files.
        Dim Ftp As FtpIslemleri = AyarlarModulu.Ayarlar.YeniSunucuFtp(AyarlarModulu.Ayarlar.NFFtp & "/" & Ad & Guid.NewGuid().ToString("N").Substring(0, 6))
        ' FtpKlasorOlustur returns Nothing on success and the error otherwise.
        Assert.Null(Ftp.FtpKlasorOlustur())
        Return Ftp
    End Function

    Private Shared Function YerelDosya(Ad As String, Boyut As Integer) As FtpIslemleri.YeniDosya
        ' Veri(Boyut - 1) holds Boyut bytes. Seeding Random with the size makes the content repeat
        ' for a given size.
        Dim Veri(Boyut - 1) As Byte
        Dim Rastgele As New Random(Boyut)
        Rastgele.NextBytes(Veri)
        Dim Yol As String = IO.Path.Combine(Ortak.GeciciKlasor("ftpyerel"), Ad)
        IO.File.WriteAllBytes(Yol, Veri)
        ' Only Yolu is set, so the upload names the remote file after the local file name, as the
        ' "yüklendi a.txt" event shows.
        Return New FtpIslemleri.YeniDosya With {.Yolu = Yol}
    End Function

    ''' <summary>Sunucunun bu FTP yoluna karşılık gelen yerel klasörü (stand-in'in kökü TORRIFEN_TEST_KLASOR/ftp).</summary>
    Private Shared Function SunucuKlasoru(Ftp As FtpIslemleri) As String
        Return IO.Path.Combine(Ortak.GeciciKlasor("ftp"), Uri.UnescapeDataString(New Uri(Ftp.FtpYolu).AbsolutePath.Trim("/"c)))
    End Function

    <Fact>
    Public Sub Ftp_KlasorYukleTaraIndirSil()
        Dim Ad As String = "J34_" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim Ftp As FtpIslemleri = AyarlarModulu.Ayarlar.YeniSunucuFtp(AyarlarModulu.Ayarlar.NFFtp & "/" & Ad)
        ' FtpKlasorVarMi returns an error while the folder is missing and Nothing once it exists,
        ' so the NotNull and Null asserts bracket the creation.
        Assert.NotNull(Ftp.FtpKlasorVarMi())
        Assert.Null(Ftp.FtpKlasorOlustur())
        Assert.Null(Ftp.FtpKlasorVarMi())
        ' FtpYolu already ends with a separator, so appending a name forms the subfolder path.
        Dim Alt As FtpIslemleri = AyarlarModulu.Ayarlar.YeniSunucuFtp(Ftp.FtpYolu & "Alt Klasor")
        Assert.Null(Alt.FtpKlasorOlustur())

        ' All handlers write to one list, so the assertions also check the order of events across
        ' upload, download and delete.
        Dim Olaylar As New List(Of String)
        AddHandler Ftp.YuklemeBitti, Sub(d) Olaylar.Add("yüklendi " & d.FtpAdi)
        AddHandler Ftp.IndirmeBitti, Sub(d) Olaylar.Add("indi " & d.Adi)
        AddHandler Ftp.DosyaSilindi, Sub(y) Olaylar.Add("silindi " & y)
        AddHandler Ftp.IndirmeHata, Sub(ex) Olaylar.Add("hata " & ex.Message)
        AddHandler Ftp.YuklemeHata, Sub(ex) Olaylar.Add("hata " & ex.Message)
        Dim A As FtpIslemleri.YeniDosya = YerelDosya("a.txt", 10)
        Dim B As FtpIslemleri.YeniDosya = YerelDosya("b.bin", 100000)
        ' Başka bir programın okumak için açık tuttuğu dosya da yüklenir.
        Using Tutan As New IO.FileStream(A.Yolu, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            Ftp.DosyaYukle(A)
        End Using
        ' When FtpAdi is set, the upload goes to that relative path, subfolder included, and the
        ' event reports it.
        B.FtpAdi = "Alt Klasor/ikinci dosya.bin"
        Ftp.DosyaYukle(B)
        Assert.Equal({"yüklendi a.txt", "yüklendi Alt Klasor/ikinci dosya.bin"}, Olaylar)
        Assert.Equal(IO.File.ReadAllBytes(B.Yolu), IO.File.ReadAllBytes(IO.Path.Combine(SunucuKlasoru(Ftp), "Alt Klasor", "ikinci dosya.bin")))

        ' With False only the top level is scanned: the file list has a.txt, and the folder list
        ' has the root (empty name) plus the subfolder. The default scans recursively and records
        ' each file's folder in Klasor.
        Assert.True(Ftp.DosyaveKlasorleriTara(False))
        Assert.Equal({"a.txt"}, Ftp.DosyaListe.Select(Function(d) d.Adi))
        Assert.Equal({"", "Alt Klasor"}, Ftp.KlasorListe.Select(Function(k) k.Adi))
        Assert.True(Ftp.DosyaveKlasorleriTara())
        Assert.Equal({"a.txt|", "ikinci dosya.bin|Alt Klasor"}, Ftp.DosyaListe.Select(Function(d) d.Adi & "|" & d.Klasor))
        ' The total covers both files: 10 + 100000 = 100010 bytes.
        Assert.Equal(100010L, Ftp.ToplamDosyaBoyutu())
        ' Liste satırının MM-dd-yy hh:mmtt tarihi dakikasına kadar okunur.
        Dim Zaman As Date = IO.File.GetLastWriteTime(IO.Path.Combine(SunucuKlasoru(Ftp), "a.txt"))
        ' Seconds are zeroed because the listing only gives the time to the minute.
        Assert.Equal(New Date(Zaman.Year, Zaman.Month, Zaman.Day, Zaman.Hour, Zaman.Minute, 0), Ftp.DosyaListe(0).DegistirilmeTarihi)
        Assert.Equal(Ftp.FtpYolu & "Alt Klasor/ikinci dosya.bin", Ftp.DosyaListe(1).Yolu)

        Dim Hedef As String = Ortak.GeciciKlasor("ftpindir_" & Ad)
        Olaylar.Clear()
        ' DosyalariIndir walks IndirilecekDosyaListesi in order and raises IndirmeBitti for each
        ' file.
        For Each D In Ftp.DosyaListe
            ' The target uses only Adi, so both files land flat in one local folder.
            D.IndirilecekYol = IO.Path.Combine(Hedef, D.Adi)
            Ftp.IndirilecekDosyaListesi.Add(D)
        Next
        Ftp.DosyalariIndir()
        Assert.Equal({"indi a.txt", "indi ikinci dosya.bin"}, Olaylar)
        Assert.Equal(IO.File.ReadAllBytes(B.Yolu), IO.File.ReadAllBytes(IO.Path.Combine(Hedef, "ikinci dosya.bin")))

        Olaylar.Clear()
        ' DosyaSilindi reports the full path that was passed in.
        Ftp.DosyaSil(Ftp.DosyaListe(0).Yolu)
        Assert.Equal({"silindi " & Ftp.FtpYolu & "a.txt"}, Olaylar)
        Assert.False(IO.File.Exists(IO.Path.Combine(SunucuKlasoru(Ftp), "a.txt")))
    End Sub

    <Fact>
    Public Sub Ftp_YanlisParolaHerIsteHataVerir()
        ' Built directly with a wrong password instead of through the settings factory.
        Dim Ftp As New FtpIslemleri(AyarlarModulu.Ayarlar.NFFtp, "ftpkullanici", "yanlis")
        Dim Hata As Net.WebException = Ftp.FtpKlasorVarMi()
        ' Errors are returned as WebException values, not thrown. The FTP status is NotLoggedIn
        ' (530).
        Assert.Equal(Net.FtpStatusCode.NotLoggedIn, CType(Hata.Response, Net.FtpWebResponse).StatusCode)
        Assert.NotNull(Ftp.FtpKlasorOlustur())
        ' A failed scan returns False, fills HataString and leaves KlasorListe empty with no root
        ' entry.
        Assert.False(Ftp.DosyaveKlasorleriTara())
        Assert.False(String.IsNullOrEmpty(Ftp.HataString))
        Assert.Empty(Ftp.KlasorListe)
        Dim Olaylar As New List(Of String)
        AddHandler Ftp.IndirmeHata, Sub(ex) Olaylar.Add("indirme")
        AddHandler Ftp.YuklemeHata, Sub(ex) Olaylar.Add("yükleme")
        AddHandler Ftp.DosyaSilmeHata, Sub(ex) Olaylar.Add("silme")
        AddHandler Ftp.IndirmeBitti, Sub(d) Olaylar.Add("indi")
        Dim Yerel As String = IO.Path.Combine(Ortak.GeciciKlasor("ftpyerel"), "inmeyecek.txt")
        ' The target is deleted first, so the last assertion proves a failed download leaves no
        ' local file.
        IO.File.Delete(Yerel)
        Ftp.DosyaIndir(New FtpIslemleri.YeniDosya With {.Yolu = Ftp.FtpYolu & "x.txt", .IndirilecekYol = Yerel})
        Ftp.DosyaYukle(YerelDosya("y.txt", 5))
        Ftp.DosyaSil(Ftp.FtpYolu & "x.txt")
        ' Each failing operation raises only its own error event, and IndirmeBitti never fires.
        Assert.Equal({"indirme", "yükleme", "silme"}, Olaylar)
        Assert.False(IO.File.Exists(Yerel))
    End Sub

    <Fact>
    Public Sub Ftp_EksikDosyaSonrakiIsiBozmazVeIptalTopluIndirmeyiDurdurur()
        Dim Ftp As FtpIslemleri = YeniFtpKlasoru("J34e_")
        Dim Olaylar As New List(Of String)
        AddHandler Ftp.IndirmeHata, Sub(ex) Olaylar.Add("indirme hatası")
        AddHandler Ftp.YuklemeHata, Sub(ex) Olaylar.Add("yükleme hatası")
        AddHandler Ftp.DosyaSilmeHata, Sub(ex) Olaylar.Add("silme hatası")
        AddHandler Ftp.IndirmeBitti, Sub(d) Olaylar.Add("indi " & d.Adi)
        AddHandler Ftp.YuklemeBitti, Sub(d) Olaylar.Add("yüklendi " & d.Adi)
        AddHandler Ftp.IndirmeHiz, Sub(b) Olaylar.Add("indirme hızı " & b)
        AddHandler Ftp.YuklemeHiz, Sub(b) Olaylar.Add("yükleme hızı " & b)
        Dim Hedef As String = Ortak.GeciciKlasor("ftpindir_" & Guid.NewGuid().ToString("N"))

        ' Başarısız bir indirme/yüklemeden sonraki tek dosyalık iş yine listeye girer ve hızı 0'dan başlatır.
        Ftp.DosyaIndir(New FtpIslemleri.YeniDosya With {.Adi = "yok.txt", .Yolu = Ftp.FtpYolu & "yok.txt", .IndirilecekYol = IO.Path.Combine(Hedef, "yok.txt")})
        ' Both failures, a missing remote file and a missing local file, raise a zero speed event
        ' first and then their error event.
        Ftp.DosyaYukle(New FtpIslemleri.YeniDosya With {.Yolu = IO.Path.Combine(Hedef, "yerelde yok.txt")})
        Assert.Equal({"indirme hızı 0", "indirme hatası", "yükleme hızı 0", "yükleme hatası"}, Olaylar)
        Assert.False(IO.File.Exists(IO.Path.Combine(Hedef, "yok.txt")))
        ' Temizle clears the lists, so the asserts below see only the work done after this point.
        Ftp.Temizle()
        Olaylar.Clear()
        Dim A As FtpIslemleri.YeniDosya = YerelDosya("a.bin", 200000)
        Ftp.DosyaYukle(A)
        Ftp.DosyaYukle(YerelDosya("b.bin", 1000))
        Dim Inecek As New FtpIslemleri.YeniDosya With {.Adi = "a.bin", .Yolu = Ftp.FtpYolu & "a.bin", .IndirilecekYol = IO.Path.Combine(Hedef, "a.bin")}
        Ftp.DosyaIndir(Inecek)
        ' Single-file calls also append to YuklenecekDosyaListesi and IndirilecekDosyaListesi, and
        ' every operation starts with a speed of 0.
        Assert.Equal({"yükleme hızı 0", "yüklendi a.bin", "yükleme hızı 0", "yüklendi b.bin", "indirme hızı 0", "indi a.bin"}, Olaylar)
        Assert.Equal({"a.bin", "b.bin"}, Ftp.YuklenecekDosyaListesi.Select(Function(d) d.Adi))
        Assert.Equal({Inecek}, Ftp.IndirilecekDosyaListesi)
        Assert.Equal(IO.File.ReadAllBytes(A.Yolu), IO.File.ReadAllBytes(Inecek.IndirilecekYol))

        ' Toplu indirmede iptal: dosya yarım kalır, IndirmeBitti gelmez, sıradaki dosyaya geçilmez.
        Olaylar.Clear()
        ' The batch list is rebuilt so DosyalariIndir processes only these two entries, a.bin
        ' first.
        Ftp.IndirilecekDosyaListesi.Clear()
        Ftp.IndirilecekDosyaListesi.Add(New FtpIslemleri.YeniDosya With {.Adi = "a.bin", .Yolu = Ftp.FtpYolu & "a.bin", .IndirilecekYol = IO.Path.Combine(Hedef, "iptal a.bin")})
        Ftp.IndirilecekDosyaListesi.Add(New FtpIslemleri.YeniDosya With {.Adi = "b.bin", .Yolu = Ftp.FtpYolu & "b.bin", .IndirilecekYol = IO.Path.Combine(Hedef, "iptal b.bin")})
        ' DosyaIndirme reports progress. Setting IslemIptal once any bytes have arrived cancels
        ' during the first file.
        AddHandler Ftp.DosyaIndirme, Sub(d) If d.ToplamInen > 0 Then Ftp.IslemIptal = True
        Ftp.DosyalariIndir()
        Assert.Equal({"indirme hızı 0"}, Olaylar)
        ' IslemIptal is reset to False after the cancelled batch, so the next operation is not
        ' cancelled as well.
        Assert.False(Ftp.IslemIptal)
        ' The partial file holds between 1 and 199999 of the 200000 source bytes.
        Assert.InRange(New IO.FileInfo(IO.Path.Combine(Hedef, "iptal a.bin")).Length, 1, 199999)
        Assert.False(IO.File.Exists(IO.Path.Combine(Hedef, "iptal b.bin")))

        ' Deleting a file that was never uploaded ends with the DosyaSilmeHata event.
        Ftp.DosyaSil(Ftp.FtpYolu & "yok.txt")
        Assert.Equal("silme hatası", Olaylar.Last())
    End Sub

    ' --- Mail ---
    ''' <summary>Alınan iletiyi (başlığında Anahtar geçen) Maildir'den okur; quoted-printable metni çözer.</summary>
    Private Shared Function GelenIleti(Anahtar As String) As String
        ' The receiving server writes each message as a file in the Maildir "new" subfolder under
        ' the temp "posta" folder.
        Dim Klasor As String = IO.Path.Combine(Ortak.GeciciKlasor("posta"), "new")
        ' Single fails when no message or more than one contains Anahtar, so callers use a GUID to
        ' make the key unique.
        Dim Ham As String = IO.Directory.GetFiles(Klasor).Select(Function(f) IO.File.ReadAllText(f)).Single(Function(m) m.Contains(Anahtar))
        Dim Baytlar As New List(Of Byte)
        ' Removes quoted-printable soft line breaks (an "=" at the end of a line) unless the next
        ' line is blank.
        Ham = Text.RegularExpressions.Regex.Replace(Ham, "=\r?\n(?!\r?\n)", "")
        Dim i As Integer = 0
        While i < Ham.Length
            ' The check i + 2 < Length makes sure both hex digits exist. Each =XX becomes one
            ' byte, and other characters are re-encoded as UTF-8 so everything decodes together;
            ' for example, "=C3=BC" yields bytes C3 BC, which decode as ü.
            If Ham(i) = "="c AndAlso i + 2 < Ham.Length AndAlso Uri.IsHexDigit(Ham(i + 1)) AndAlso Uri.IsHexDigit(Ham(i + 2)) Then
                Baytlar.Add(Convert.ToByte(Ham.Substring(i + 1, 2), 16))
                i += 3
            Else
                Baytlar.AddRange(Text.Encoding.UTF8.GetBytes(Ham(i)))
                i += 1
            End If
        End While
        Return Text.Encoding.UTF8.GetString(Baytlar.ToArray())
    End Function

    <Fact>
    Public Sub Mail_EkliSSLliVeSSLsizGonderVeHazirKalip()
        ' The GUID keeps subjects unique across runs and lets GelenIleti find each message.
        Dim Anahtar As String = Guid.NewGuid().ToString("N")
        Dim Ek As String = IO.Path.Combine(Ortak.GeciciKlasor("mailek"), "ek dosya.txt")
        IO.File.WriteAllText(Ek, "ek içeriği " & Anahtar)
        ' Appending the Ssl value (True or False) to the subject tells the two messages apart.
        For Each Ssl In {True, False}
            Dim Mail As Genel.Mail = AyarlarModulu.Ayarlar.YeniDestekMaili()
            Mail.EnableSSL = Ssl
            Mail.MailListe.Add("alici@localhost")
            Mail.MailListe.Add("ikinci@localhost")
            Mail.Baslik = "Sipariş " & Anahtar & Ssl
            Mail.Mesaj = "<b>Merhaba</b> dünya"
            Mail.EkListesi.Add(Ek)
            Mail.Gonder()
            Dim Ileti As String = GelenIleti(Anahtar & Ssl)
            Assert.Contains("Sipariş " & Anahtar & Ssl, Ileti)
            ' X-MailFrom and X-RcptTo record the SMTP envelope, showing the sender from settings
            ' and both recipients.
            Assert.Contains("X-MailFrom: destek@localhost", Ileti)
            Assert.Contains("X-RcptTo: alici@localhost, ikinci@localhost", Ileti)
            Assert.Contains("filename=""ek dosya.txt""", Ileti)
            Assert.Contains(Convert.ToBase64String(IO.File.ReadAllBytes(Ek)), Ileti)
            ' The message carries a tag-free text form at the start of a line as well as the
            ' original HTML.
            Assert.Contains(vbLf & "Merhaba dünya", Ileti)
            Assert.Contains("<b>Merhaba</b> dünya", Ileti)
        Next
        ' Kurucuya verilen dosya eki de gönderilir.
        Dim Ekli As New Genel.Mail(Ayar("D3"), Ayar("D1"), Ayar("D4"), CInt(Ayar("D5")), Ek) With {.Baslik = "Kurucu eki " & Anahtar, .Mesaj = "m"}
        ' The constructor gets server, sender, password, port and attachment path from settings,
        ' and the attachment given there is sent as well.
        Ekli.MailListe.Add("alici@localhost")
        Ekli.Gonder()
        Assert.Contains("filename=""ek dosya.txt""", GelenIleti("Kurucu eki " & Anahtar))

        ' HazirKalipGonder wraps Mesaj in an HTML template: HazirMailBaslik ends up in a font
        ' element and Mesaj in a two-column table cell.
        Dim Kalip As Genel.Mail = AyarlarModulu.Ayarlar.YeniAktivasyonMaili()
        Kalip.MailListe.Add("alici@localhost")
        Kalip.Baslik = "Aktivasyon " & Anahtar
        Kalip.HazirMailBaslik = "Lisans Servisi"
        Kalip.Mesaj = "Kodunuz: <i>1234</i>"
        Kalip.HazirKalipGonder()
        Dim Gelen As String = GelenIleti("Aktivasyon " & Anahtar)
        Assert.Contains("X-MailFrom: aktivasyon@localhost", Gelen)
        Assert.Contains("Lisans Servisi</font>", Gelen)
        Assert.Contains("<td colspan='2'>Kodunuz: <i>1234</i></td>", Gelen)
    End Sub

    ''' <summary>
    ''' 127.0.0.1'de STARTTLS ve AUTH sunan tek seferlik bir dinleyiciye Gonder'i çalıştırır ve istemcinin EHLO'dan
    ''' sonraki ilk komutunu döndürür (dinleyici sonra bağlantıyı keser, gönderim hata verir).
    ''' </summary>
    Private Shared Function EhlodanSonrakiKomut(Gonder As Action(Of Integer)) As String
        ' Port 0 lets the operating system choose a free port, which is read back from
        ' LocalEndpoint.
        Dim Dinleyici As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Dinleyici.Start()
        Dim Komut As String = Nothing
        Dim Is_ As New Threading.Thread(Sub()
                                            Using Baglanti = Dinleyici.AcceptTcpClient(), Akis = Baglanti.GetStream()
                                                Dim Okuyucu As New IO.StreamReader(Akis)
                                                Dim Yazici As New IO.StreamWriter(Akis) With {.NewLine = vbCrLf, .AutoFlush = True}
                                                Yazici.WriteLine("220 kayit")
                                                Okuyucu.ReadLine()
                                                Yazici.WriteLine("250-kayit" & vbCrLf & "250-STARTTLS" & vbCrLf & "250 AUTH LOGIN PLAIN")
                                                Komut = Okuyucu.ReadLine()
                                            End Using
                                        End Sub)
        Is_.Start()
        ' The send must fail because the listener hangs up after one command.
        Assert.ThrowsAny(Of Exception)(Sub() Gonder(CType(Dinleyici.LocalEndpoint, Net.IPEndPoint).Port))
        ' The join waits at most 5 seconds, so the test cannot hang if the client never connects.
        Is_.Join(5000)
        Dinleyici.Stop()
        Return Komut
    End Function

    <Fact>
    Public Sub Mail_SSLSecimiIkiGonderimdeDeVeReddedilenGonderim()
        ' EnableSSL is forced to False here, and the two send paths below are then compared with
        ' the default setting.
        Dim Yeni As Func(Of Integer, Genel.Mail) = Function(Port) New Genel.Mail("localhost", "x@localhost", "mailparola", Port) With {.EnableSSL = False, .Baslik = "b", .Mesaj = "m"}
        ' With EnableSSL False, both send paths go straight to AUTH even though STARTTLS is
        ' offered.
        Assert.StartsWith("AUTH", EhlodanSonrakiKomut(Sub(Port) Yeni(Port).Gonder()))
        Assert.StartsWith("AUTH", EhlodanSonrakiKomut(Sub(Port) Yeni(Port).HazirKalipGonder()))
        ' When EnableSSL is left at its default, HazirKalipGonder sends STARTTLS first.
        Assert.Equal("STARTTLS", EhlodanSonrakiKomut(Sub(Port) Call New Genel.Mail("localhost", "x@localhost", "mailparola", Port).HazirKalipGonder()))

        Dim Yanlis As New Genel.Mail("localhost", "x@localhost", "yanlis", 2525)
        Yanlis.MailListe.Add("alici@localhost")
        Yanlis.Baslik = "reddedilir"
        Yanlis.Mesaj = "m"
        ' A rejected login surfaces as SmtpException from both send paths.
        Assert.Throws(Of Net.Mail.SmtpException)(Sub() Yanlis.Gonder())
        Assert.Throws(Of Net.Mail.SmtpException)(Sub() Yanlis.HazirKalipGonder())
        ' Starting and immediately stopping a listener yields a port known to be closed, so the
        ' connection is refused.
        Dim Kapali As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Kapali.Start()
        Dim KapaliPort As Integer = CType(Kapali.LocalEndpoint, Net.IPEndPoint).Port
        Kapali.Stop()
        Dim Ulasilamaz As Genel.Mail = Yeni(KapaliPort)
        Ulasilamaz.MailListe.Add("alici@localhost")
        Assert.Throws(Of Net.Mail.SmtpException)(Sub() Ulasilamaz.Gonder())
    End Sub
End Class

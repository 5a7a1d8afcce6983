Imports System.Net
Imports System.Text
Imports System.IO

''' <summary>
''' Bir FTP klasörü altındaki klasörleri ve dosyaları taramanızı, dosya yüklemenizi, indirmenizi ve
''' ftpdeki dosyaları silmenizi sağlar...
''' </summary>
''' <remarks></remarks>
Public Class FtpIslemleri
    ''' <summary>
    ''' Returns Nothing when the folder can be listed, and the WebException otherwise, instead of
    ''' throwing.
    ''' </summary>
    Public Function FtpKlasorVarMi() As WebException
        Dim prequest As FtpWebRequest = DirectCast(WebRequest.Create(FtpYolu), FtpWebRequest)
        prequest.Credentials = New NetworkCredential(KullaniciAdi, Parola)
        prequest.UsePassive = True
        prequest.UseBinary = True
        prequest.KeepAlive = False
        prequest.Method = WebRequestMethods.Ftp.ListDirectory
        Try
            prequest.GetResponse()
            prequest.Abort()
            prequest = Nothing
            Return Nothing
        Catch ex As WebException

            prequest.Abort()
            prequest = Nothing
            Return ex
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing only when the server answers PathnameCreated. Any other status comes back as
    ''' a new WebException carrying the server's description; a failed request returns its own
    ''' WebException.
    ''' </summary>
    Public Function FtpKlasorOlustur() As WebException
        Dim prequest As FtpWebRequest = DirectCast(WebRequest.Create(FtpYolu), FtpWebRequest)
        prequest.Credentials = New NetworkCredential(KullaniciAdi, Parola)
        prequest.UsePassive = True
        prequest.UseBinary = True
        prequest.KeepAlive = False
        prequest.Method = WebRequestMethods.Ftp.MakeDirectory
        Try
            Dim response As FtpWebResponse = DirectCast(prequest.GetResponse(), FtpWebResponse)
            prequest.Abort()
            prequest = Nothing
            If response.StatusCode = FtpStatusCode.PathnameCreated Then
                Return Nothing
            Else
                Return New WebException("Klasor oluşturulamadı! (" + response.StatusDescription + ")")
            End If
        Catch ex As WebException
            prequest.Abort()
            prequest = Nothing
            Return ex
        End Try
    End Function

#Region "HIZ ÖLÇER"
    Private WithEvents TimerIndirmeHizOlcer As Timer
    Private WithEvents TimerYuklemeHizOlcer As Timer

    Private Property IndirmeBaslangic As DateTime
    Private Property YuklemeBaslangic As DateTime
    Private Property BirdenFazlaYukleme As Boolean = False
    Private Property BirdenFazlaIndirme As Boolean = False

    ''' <summary>
    ''' The average since IndirmeBaslangic, in bytes per second. For example, 3,000,000 bytes after
    ''' 6,000 ms gives 3,000,000 / 6,000 * 1,000 = 500,000. The first tick comes after the 1 second
    ''' set in Tanimlamalar, and later ones every 2 seconds.
    ''' </summary>
    Private Sub TimerIndirmeHizOlcer_Tick() Handles TimerIndirmeHizOlcer.Tick
        TimerIndirmeHizOlcer.Interval = 2000
        Dim zaman As TimeSpan = Date.Now - IndirmeBaslangic
        RaiseEvent IndirmeHiz(CLng((IndirilenDosyaBoyutu / zaman.TotalMilliseconds) * 1000))
    End Sub

    ''' <summary>
    ''' The same average for uploads, from YuklenenDosyaBoyutu and YuklemeBaslangic.
    ''' </summary>
    Private Sub TimerYuklemeHizOlcer_Tick() Handles TimerYuklemeHizOlcer.Tick
        TimerYuklemeHizOlcer.Interval = 2000
        Dim zaman As TimeSpan = Date.Now - YuklemeBaslangic
        RaiseEvent YuklemeHiz(CLng((YuklenenDosyaBoyutu / zaman.TotalMilliseconds) * 1000))
    End Sub

    ''' <summary>
    ''' Does nothing while the timer is running, so within a batch the start time and byte count
    ''' stay those of the first file. Each real start resets both and reports a speed of 0 at once.
    ''' </summary>
    Private Sub IndirmeTimerBaslat()
        If TimerIndirmeHizOlcer.Enabled = False Then
            IndirmeBaslangic = Date.Now
            IndirilenDosyaBoyutu = 0
            TimerIndirmeHizOlcer.Enabled = True
            RaiseEvent IndirmeHiz(0)
        End If
    End Sub

    Private Sub YuklemeTimerBaslat()
        If TimerYuklemeHizOlcer.Enabled = False Then
            YuklemeBaslangic = Date.Now
            YuklenenDosyaBoyutu = 0
            TimerYuklemeHizOlcer.Enabled = True
            RaiseEvent YuklemeHiz(0)
        End If
    End Sub

    Private Sub IndirmeTimerDurdur()
        TimerIndirmeHizOlcer.Enabled = False
    End Sub

    Private Sub YuklemeTimerDurdur()
        TimerYuklemeHizOlcer.Enabled = False
    End Sub
#End Region

#Region "EVENTLAR_DELEGATELAR"

    ''' <summary>
    ''' Bu event, sunucudaki bir dosya fazladan parçalar halinde indirilirken tetiklenir...
    ''' Ve kaç KB indirildiği gösterilir
    ''' </summary>
    Public Event DosyaIndirme(Bilgi As YeniDosya)

    ''' <summary>
    ''' Bu event, sunucudan indirme işlemi başladığında tetiklenir...
    ''' </summary>
    Public Event IndirmeBasladi(Bilgi As YeniDosya)

    ''' <summary>
    ''' Bu event, sunucudan dosya indirme işlemi bittiğinde tetiklenir...
    ''' </summary>
    Public Event IndirmeBitti(Bilgi As YeniDosya)

    ''' <summary>
    ''' Bu event, sunucundan dosya indirilirken hata oluştuğunda tetiklenir...
    ''' </summary>
    Public Event IndirmeHata(Hata As Exception)

    ''' <summary>
    ''' Bu event, sunucuya bir dosya fazladan parçalar halinde yüklenirken tetiklenir...
    ''' Ve kaç KB yüklendiği gösterilir
    ''' </summary>
    Public Event DosyaYukleme(Bilgi As YeniDosya)

    ''' <summary>
    ''' Bu event, sunucuya dosya yükleme işlemi başladığında tetiklenir...
    ''' </summary>
    Public Event YuklemeBasladi(Bilgi As YeniDosya)

    ''' <summary>
    ''' Bu event, sunucuya yüklenen dosya yükleme işlemi bittiğinde tetiklenir...
    ''' </summary>
    Public Event YuklemeBitti(Bilgi As YeniDosya)

    ''' <summary>
    ''' Bu event, sunucuya dosya yüklenirken hata oluştuğunda tetiklenir...
    ''' </summary>
    Public Event YuklemeHata(Hata As Exception)

    ''' <summary>
    ''' Bu event, ftp deki bir dosya siliniken hata oluştuğunda tetiklenir...
    ''' </summary>
    Public Event DosyaSilmeHata(Hata As Exception)

    ''' <summary>
    ''' Bu event,  sunucudaki bir dosya silindiğinde tetiklenir...
    ''' </summary>
    Public Event DosyaSilindi(DosyaFtpYolu As String)

    ''' <summary>
    ''' BirDosyayı sunucudan indirirken anlık ortalama indirme verisini(byte) verir...
    ''' Not: 2 Saniyede 1 defa tetiklenir!
    ''' </summary>
    Public Event IndirmeHiz(OrtalamaByte As Long)

    ''' <summary>
    ''' Bir dosyayı sunucuya yüklerken anlık ortalama yükleme verisini(byte) verir...
    ''' Not: 2 Saniyede 1 Defa tetiklenir!
    ''' </summary>
    Public Event YuklemeHiz(OrtalamaByte As Long)

#End Region

#Region "TANIMLAMALAR"
    ''' <summary>
    ''' FTP Yolunu burdan giriyoruz.
    ''' </summary>
    Public Property FtpYolu As String
    Private Property KullaniciAdi As String
    Private Property Parola As String

    Public Property AnonimBaglanti As Boolean


    ''' <summary>
    ''' Bu belirtilen değer dosya indirilirken her istekte sunucudan alınacak byte değeridir.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IndirmeHizi As Integer = 32784

    ''' <summary>
    ''' Bu belirtilen değer dosya yüklenirken her istekte sunucuya gönderilecek byte değeridir.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property YuklemeHizi As Integer = 4096

    ''' <summary>
    ''' Boolean değer ile çalıştırılmakta olan exe'yi listeden kaldırır veya ekler...
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AnaExeHaricTut As Boolean = True
    ''' <summary>
    ''' The path is stored with a trailing "/", which Tara and DosyaYukle rely on. With a null or
    ''' empty path nothing is set up, and the lists and timers stay Nothing.
    ''' </summary>
    Public Sub New(_FtpYolu As String, _KullaniciAdi As String, _Parola As String)
        AyarlarModulu.Ayarlar.AyarKontrol()
        If Not String.IsNullOrEmpty(_FtpYolu) Then
            FtpYolu = IIf(_FtpYolu(_FtpYolu.Length - 1) = "/", _FtpYolu, _FtpYolu + "/")
            KullaniciAdi = _KullaniciAdi
            Parola = _Parola
            AnonimBaglanti = False
            Tanimlamalar()
        End If
    End Sub
    ''' <summary>
    ''' Anonymous connection: listing, transfer and delete requests send no credentials while
    ''' AnonimBaglanti is True.
    ''' </summary>
    Public Sub New(_FtpYolu As String)
        AyarlarModulu.Ayarlar.AyarKontrol()
        If Not String.IsNullOrEmpty(_FtpYolu) Then
            FtpYolu = IIf(_FtpYolu(_FtpYolu.Length - 1) = "/", _FtpYolu, _FtpYolu + "/")
            AnonimBaglanti = True
            Tanimlamalar()
        End If
    End Sub
    ''' <summary>
    ''' FTP ye bağlanıldığında yapılacak işlemler...
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Tanimlamalar()
        AyarlarModulu.Ayarlar.AyarKontrol()
        ' The first tick comes after 1 second; the tick handlers then switch to 2 seconds.
        TimerIndirmeHizOlcer = New Timer()
        TimerIndirmeHizOlcer.Interval = 1000

        TimerYuklemeHizOlcer = New Timer()
        TimerYuklemeHizOlcer.Interval = 1000

        IndirilecekDosyaListesi = New List(Of YeniDosya)
        YuklenecekDosyaListesi = New List(Of YeniDosya)
        DosyaListe = New List(Of YeniDosya)
        KlasorListe = New List(Of YeniKlasor)

    End Sub

    ''' <summary>
    ''' Tarama işlemi sonucunda hata oluşursa, bu hatayı bize verir
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property HataString As String

    ''' <summary>
    ''' İndirilen dosyaya aşağıdan ulaşabilirsiniz
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IndirilenDosya As YeniDosya

    ''' <summary>
    ''' İndirilecek dosya listesi
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IndirilecekDosyaListesi As List(Of YeniDosya)

    ''' <summary>
    ''' Yüklenen dosyaya aşağıdan ulaşabilirsiniz
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property YuklenenDosya As YeniDosya = Nothing

    ''' <summary>
    ''' Yüklenecek dosya listesi
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property YuklenecekDosyaListesi As List(Of YeniDosya)

    ''' <summary>
    ''' Taranan dosyaların listesi
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DosyaListe As List(Of YeniDosya)

    ''' <summary>
    ''' Sistemde bulunan klasörlerin listesi
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property KlasorListe As List(Of YeniKlasor)

    Public Property YuklenenDosyaBoyutu As Long

    Public Property IndirilenDosyaBoyutu As Long
#End Region

    ''' <summary>
    ''' İstenilirse işlemleri iptal edebilmek için kullanılır
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IslemIptal As Boolean = False

    ''' <summary>
    ''' Dosya ve klasörler tarandığında geri dönüt 'true' olur
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DosyaveKlasorleriTara(Optional ByVal AltKlasorlerDahilMi As Boolean = True) As Boolean
        ' Both lists start empty on every scan. On failure they are emptied again, so no partial
        ' result is left.
        DosyaListe.Clear()
        KlasorListe.Clear()
        HataString = Nothing
        If Tara(FtpYolu, AltKlasorlerDahilMi) Then
            Return True
        Else
            'Burda tara döngüsünde hata oluşursa verdiği hatadan dolayı listeleri temizliyoruz...
            DosyaListe.Clear()
            KlasorListe.Clear()
            Return False
        End If
    End Function
    ' OUTPUT FTP ÖRNEK
    '220 Serv-U FTP Server v15.1 ready...
    '331 User name okay, need password.
    '230 User logged in, proceed.
    '200 Type set to I.
    '227 Entering Passive Mode (127,0,0,1,202,157)
    '150 Opening ASCII mode data connection for /*.*
    '08-24-17  09:54AM                 1870644 7.dat
    '08-24-17  02:34PM                       20 Data
    '                                           <-- Boş satır 
    '                                           <-- Boş satır 
    '226 Transfer finished successfully. Data connection closed.

    Private Function Tara(Yol As String, Optional AltKlasor As Boolean = False) As Boolean
        Try
            ' The trailing slash lets Yol be compared with FtpYolu, which always ends with "/",
            ' and lets names be appended directly.
            If Yol(Yol.Length - 1) <> "/" Then Yol = Yol + "/"

            ' The root folder is added only on the top-level call, as an entry with an empty Adi.
            If Yol = FtpYolu Then
                'Ana dizin eklemesi için...
                Dim anaKls As New YeniKlasor
                anaKls.Yol = FtpYolu
                KlasorListe.Add(anaKls)
            End If

            ' The listing request goes to the folder path without its trailing slash.
            Dim prequest As FtpWebRequest = DirectCast(WebRequest.Create(Left(Yol, Yol.Length - 1)), FtpWebRequest)
            prequest.Method = WebRequestMethods.Ftp.ListDirectoryDetails
            prequest.UsePassive = True
            prequest.UseBinary = True
            prequest.KeepAlive = False
            If AnonimBaglanti = False Then prequest.Credentials = New NetworkCredential(KullaniciAdi, Parola)
            Dim line() As String
            Using reader As New StreamReader(prequest.GetResponse().GetResponseStream(), Encoding.Default)
                '08-24-17  09:54AM                 1870644 7.dat
                '08-24-17  02:34PM                       21 Data
                line = reader.ReadToEnd.Split(vbNewLine)
                reader.Close()
            End Using
            prequest.Abort()
            prequest = Nothing
            ' The last element, the text after the final line break, is never parsed. When the
            ' listing ends in a line break it is empty.
            For i = 0 To UBound(line) - 1
                ' The cancel request is consumed by whichever level sees it first, and HataString
                ' stays Nothing. A False result with no HataString therefore means the scan was
                ' cancelled.
                If IslemIptal = True Then
                    IslemIptal = False
                    Return False
                End If
                If Not String.IsNullOrEmpty(line(i)) Then
                    ' The listing is split on its first separator character only, the carriage
                    ' return. Each following line therefore starts with the line feed left over
                    ' from the CR/LF pair. That one leading character is dropped here, before any
                    ' fixed column offsets are applied.
                    If Left(line(i), 1) = vbNewLine OrElse Left(line(i), 1) = vbCr OrElse Left(line(i), 1) = vbLf Then line(i) = Microsoft.VisualBasic.Right(line(i), line(i).Length - 1)
                    Dim Klasor, DosyaAdi, DosyaYolu As String
                    Dim DosyaDegistirilmeTarihi As DateTime
                    Try
                        ' Turns the MM-dd-yy date of a DOS-style listing line into dd.MM.yy text
                        ' for CDate. For example, "08-24-17  09:54AM" becomes "24.08.17 09:54AM".
                        ' The result depends on the current culture's date order, and any failure
                        ' leaves the date at Nothing.
                        Dim ay As String = Left(line(i), 8).Split("-")(1)
                        Dim gun As String = Left(line(i), 8).Split("-")(0)
                        Dim yil As String = Left(line(i), 8).Split("-")(2)
                        ' The time is the 7 characters starting at column 10, e.g. "09:54AM".
                        Dim saat As String = Left(Right(line(i), line(i).Length - 10), 7)
                        DosyaDegistirilmeTarihi = CDate(ay + "." + gun + "." + yil + " " + saat)
                    Catch ex As Exception
                        DosyaDegistirilmeTarihi = Nothing
                    End Try
                    ' Drops the fixed-width date and time columns. What remains is either the size
                    ' followed by the name, or "<DIR>" followed by the name.
                    If line(i).Length > 24 Then
                        line(i) = Microsoft.VisualBasic.Right(line(i), line(i).Length - 24)
                    End If
                    ' A line without "<DIR>" is a file. Its name is whatever follows the first
                    ' token, the size, so names with spaces survive. For example, "1870644 7.dat"
                    ' is 13 characters; removing the 7 digits of 1870644 leaves "7.dat".
                    If line(i).Length = line(i).Replace("<DIR>", "").Length Then
                        'Yolda bulunan dosyaysa
                        DosyaAdi = Microsoft.VisualBasic.Right(line(i).Trim, line(i).Trim.Length - CLng(line(i).Trim.Split(" ")(0).Trim).ToString.Length).Trim
                        If Yol.Trim = FtpYolu.Trim Then Klasor = String.Empty Else Klasor = Left(Yol.Trim.Replace(FtpYolu, ""), Yol.Trim.Replace(FtpYolu, "").Length - 1)
                        DosyaYolu = Yol.Trim + DosyaAdi
                        ' Only the name is compared, so a file named like the running assembly's
                        ' exe is skipped in every folder. The comparison is case-sensitive.
                        If AnaExeHaricTut = False OrElse DosyaAdi <> My.Application.Info.AssemblyName + ".exe" Then
                            Dim dsya As New YeniDosya
                            dsya.Adi = DosyaAdi
                            dsya.Klasor = Klasor
                            dsya.Yolu = DosyaYolu
                            dsya.Boyut = CLng(line(i).Trim.Split(" ")(0).Trim)
                            dsya.DegistirilmeTarihi = DosyaDegistirilmeTarihi
                            DosyaListe.Add(dsya)
                        End If
                    Else
                        'Yolda dosya haricinde klasör diğer her şey
                        Klasor = Microsoft.VisualBasic.Right(line(i), line(i).Length - 6).Trim
                        ' Assumes "<DIR>" starts exactly where the 24 stripped characters end.
                        ' Dropping it plus one space leaves the padded folder name, which is
                        ' trimmed here.
                        Dim TamYol As String = Yol.Trim + Microsoft.VisualBasic.Right(line(i), line(i).Length - 6).Trim
                        Dim Kls As New YeniKlasor
                        ' Yol always holds the scan root, not this folder's own path. The path
                        ' relative to the root, without a trailing slash, is in SafYol.
                        Kls.Yol = FtpYolu
                        Kls.Adi = Klasor
                        Kls.SafYol = TamYol.Replace(FtpYolu, String.Empty)
                        Kls.DegistirilmeTarihi = DosyaDegistirilmeTarihi
                        KlasorListe.Add(Kls)

                        If AltKlasor = True Then
                            ' A failure or cancel anywhere in a subfolder makes the whole scan
                            ' return False.
                            If Tara(TamYol, AltKlasor) = False Then Return False
                        End If
                    End If
                End If
            Next i
            Return True
        Catch ex As Exception
            ' Only the first message is kept; DosyaveKlasorleriTara clears it before each scan.
            If String.IsNullOrEmpty(HataString) Then HataString = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Values up to and including 1024 are shown in bytes. Above that, the value is divided by 1024
    ''' until it is 1024 or less. Only gb and tb get one decimal, and the number follows the current
    ''' culture. For example, 3,221,225,472 gives 3072 mb, then "3.0 gb". Values beyond tb stay in
    ''' tb.
    ''' </summary>
    Public Function DosyaBoyutHesapla(Boyut As Long) As String
        If Boyut > 1024 Then
            Dim sonek As String = "kb"
            Dim virgul As Boolean = False
            Dim sonuc As Double = Boyut / 1024
            Do While sonuc > 1024
                sonuc = sonuc / 1024
                If sonek = "kb" Then
                    sonek = "mb"
                Else
                    If sonek = "mb" Then
                        sonek = "gb"
                        virgul = True
                    Else
                        If sonek = "gb" Then
                            sonek = "tb"
                            virgul = True
                        End If
                    End If
                End If
            Loop
            Return String.Format("{0:N" & IIf(virgul, 1, 0) & "}", sonuc) + " " + sonek
        Else
            Return String.Format("{0:N0}", Boyut) + " b"
        End If
    End Function
    ''' <summary>
    ''' Taranan dosyaların büyüklüğünü KB,MB,GB cinsinden verir
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToplamDosyaBoyutuStr() As String
        Dim d As Long = 0
        For i = 0 To DosyaListe.Count - 1
            d += DosyaListe(i).Boyut
        Next
        Return DosyaBoyutHesapla(d)
    End Function
    ''' <summary>
    ''' Taranan dosyaların büyüklüğünü bizzat kendisini verir
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToplamDosyaBoyutu() As Long
        Dim d As Long = 0
        For i = 0 To DosyaListe.Count - 1
            d += DosyaListe(i).Boyut
        Next
        Return d
    End Function

    Public Sub DosyaIndir(Dosya As YeniDosya)
        Try
            ' A cancel pending from before the call is consumed here, and no event is raised.
            If IslemIptal = True Then
                IslemIptal = False
                Exit Sub
            End If
            ' A single call queues the file into IndirilecekDosyaListesi. Inside DosyalariIndir
            ' the timer is already running, so the file being walked is not added again.
            If TimerIndirmeHizOlcer.Enabled = False Then IndirilecekDosyaListesi.Add(Dosya)
            IndirmeTimerBaslat()
            IndirilenDosya = Dosya
            RaiseEvent IndirmeBasladi(IndirilenDosya)
            Dim prequest As FtpWebRequest = DirectCast(WebRequest.Create(Dosya.Yolu), FtpWebRequest)
            If AnonimBaglanti = False Then prequest.Credentials = New NetworkCredential(KullaniciAdi, Parola)
            prequest.KeepAlive = False
            prequest.UseBinary = True
            prequest.UsePassive = True
            prequest.Method = WebRequestMethods.Ftp.DownloadFile

            Using wResponse As FtpWebResponse = DirectCast(prequest.GetResponse(), FtpWebResponse)
                Using ftpStream As Stream = wResponse.GetResponseStream()
                    Using fs As FileStream = New FileStream(Dosya.IndirilecekYol, FileMode.Create)
                        ' VB arrays are declared by upper bound, so the buffer holds IndirmeHizi +
                        ' 1 bytes.
                        Dim buffer(IndirmeHizi) As Byte
                        Dim long_read As Integer = 0
                        Dim toplam As Int64 = 0
                        IndirilenDosya.ToplamInen = 0
                        IndirilenDosya.AnlikInen = long_read

                        RaiseEvent DosyaIndirme(IndirilenDosya)
                        Do
                            long_read = ftpStream.Read(buffer, 0, buffer.Length)
                            ' A cancel is treated like end of stream: the loop stops, the block
                            ' just read is not written, and the local file keeps only what was
                            ' written so far.
                            If IslemIptal = True Then
                                long_read = 0
                            End If
                            toplam = toplam + long_read
                            IndirilenDosyaBoyutu = IndirilenDosyaBoyutu + long_read
                            IndirilenDosya.ToplamInen = toplam
                            IndirilenDosya.AnlikInen = long_read

                            ' The last DosyaIndirme event of a file always carries AnlikInen 0.
                            RaiseEvent DosyaIndirme(IndirilenDosya)
                            fs.Write(buffer, 0, long_read)
                        Loop While long_read <> 0
                        fs.Flush()
                        fs.Close()
                    End Using
                    ftpStream.Close()
                    ftpStream.Dispose()
                End Using
                wResponse.Close()
            End Using
            prequest.Abort()
            prequest = Nothing
            ' Within DosyalariIndir the timer keeps running into the next file.
            If BirdenFazlaIndirme = False Then IndirmeTimerDurdur()
            ' A cancelled file raises no IndirmeBitti. In batch mode the flag is left set so that
            ' DosyalariIndir stops its loop and clears it.
            If IslemIptal = True Then
                If BirdenFazlaIndirme = False Then IslemIptal = False
                Exit Sub
            End If
            RaiseEvent IndirmeBitti(Dosya)
        Catch ex As Exception
            If BirdenFazlaIndirme = False Then IndirmeTimerDurdur()
            RaiseEvent IndirmeHata(ex)
        Finally
            ' Runs on success, cancel and error, so IndirilenDosya is Nothing after every call.
            IndirilenDosya = Nothing
        End Try
    End Sub

    Public Sub DosyaYukle(Dosyab As YeniDosya)
        Try
            ' A single call queues the file into YuklenecekDosyaListesi. Inside DosyalariYukle the
            ' running timer keeps it from being added again.
            If TimerYuklemeHizOlcer.Enabled = False Then YuklenecekDosyaListesi.Add(Dosyab)
            YuklemeTimerBaslat()
            Dim dosyabilgi As FileInfo = New FileInfo(Dosyab.Yolu)
            YuklenenDosya = Dosyab
            RaiseEvent YuklemeBasladi(YuklenenDosya)

            ' Without an FtpAdi the local file name is used. The target URI is FtpYolu followed by
            ' FtpAdi.
            If String.IsNullOrEmpty(Dosyab.FtpAdi) Then Dosyab.FtpAdi = dosyabilgi.Name
            Dim prequest As FtpWebRequest = DirectCast(WebRequest.Create(FtpYolu + Dosyab.FtpAdi), FtpWebRequest)
            If AnonimBaglanti = False Then prequest.Credentials = New NetworkCredential(KullaniciAdi, Parola)
            prequest.UsePassive = True
            prequest.UseBinary = True
            prequest.KeepAlive = False
            prequest.Method = WebRequestMethods.Ftp.UploadFile
            prequest.ContentLength = dosyabilgi.Length

            Dim byteStream As Stream = prequest.GetRequestStream()

            ' Opened for reading only, so a read-only file or one another program reads can be
            ' sent; Using closes it when the transfer fails.
            Using fstream As FileStream = New FileStream(Dosyab.Yolu, FileMode.Open, FileAccess.Read)
            Dim long_read As Integer = 0
            ' As with downloads, the buffer holds YuklemeHizi + 1 bytes.
            Dim buffer(YuklemeHizi) As Byte
            Dim toplam As Int64 = 0

            YuklenenDosya.AnlikYuklenen = long_read
            YuklenenDosya.ToplamYuklenen = 0

            RaiseEvent DosyaYukleme(YuklenenDosya)

            Do
                long_read = fstream.Read(buffer, 0, buffer.Length)
                ' A cancel ends the loop as if the file had been read to its end, and the block
                ' just read is not sent.
                If IslemIptal = True Then
                    long_read = 0
                End If
                toplam = toplam + long_read
                YuklenenDosyaBoyutu = YuklenenDosyaBoyutu + long_read
                YuklenenDosya.AnlikYuklenen = long_read
                YuklenenDosya.ToplamYuklenen = toplam

                RaiseEvent DosyaYukleme(YuklenenDosya)
                byteStream.Write(buffer, 0, long_read)
            Loop While long_read <> 0
            fstream.Flush()
            fstream.Close()
            End Using
            byteStream.Close()
            byteStream.Dispose()
            prequest.Abort()
            prequest = Nothing
            If BirdenFazlaYukleme = False Then YuklemeTimerDurdur()
            ' A cancelled file raises no YuklemeBitti. In batch mode the flag stays set for
            ' DosyalariYukle to stop on.
            If IslemIptal = True Then
                If BirdenFazlaYukleme = False Then IslemIptal = False
                Exit Sub
            End If
            RaiseEvent YuklemeBitti(Dosyab)
        Catch ex As Exception
            If BirdenFazlaYukleme = False Then YuklemeTimerDurdur()
            RaiseEvent YuklemeHata(ex)
        Finally
            YuklenenDosya = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Ftp ye bağlıyken, sunucudaki bir dosya silebiliyorsunuz...
    ''' </summary>
    ''' <param name="DosyaYolu"></param>
    ''' <remarks></remarks>
    Public Sub DosyaSil(DosyaYolu As String)
        ' Takes a full FTP URI. Success raises DosyaSilindi and any failure raises DosyaSilmeHata,
        ' so nothing is thrown.
        Try
            Dim prequest As FtpWebRequest = DirectCast(WebRequest.Create(DosyaYolu), FtpWebRequest)
            If AnonimBaglanti = False Then prequest.Credentials = New NetworkCredential(KullaniciAdi, Parola)
            prequest.UsePassive = True
            prequest.UseBinary = True
            prequest.KeepAlive = False
            prequest.Method = WebRequestMethods.Ftp.DeleteFile
            Dim ftpStream As FtpWebResponse = DirectCast(prequest.GetResponse(), FtpWebResponse)
            Dim wResponse As FtpWebResponse = DirectCast(prequest.GetResponse(), FtpWebResponse)
            wResponse.Close()
            wResponse.Close()
            prequest.Abort()
            prequest = Nothing
            RaiseEvent DosyaSilindi(DosyaYolu)
        Catch ex As Exception
            RaiseEvent DosyaSilmeHata(ex)
        End Try
    End Sub
    Public Class YeniDosya
        Public Property Adi As String = String.Empty
        Public Property Uzantisi As String = String.Empty
        Public Property Label As String = String.Empty
        Public Property DegistirilmeTarihi As Date = Nothing

        Private _Yolu As String = String.Empty
        ''' <summary>
        ''' Setting the path of an existing local file refreshes Boyut, Klasor (the parent folder's
        ''' name only), Adi, Uzantisi and Label from disk, overwriting earlier values. An FTP URI is
        ''' not a local file, so the values set next to it stay.
        ''' </summary>
        Public Property Yolu As String
            Get
                Return _Yolu
            End Get
            Set(value As String)
                _Yolu = value
                Try
                    If IO.File.Exists(value) Then
                        Dim finfo As New FileInfo(value)
                        Boyut = finfo.Length
                        Klasor = finfo.Directory.Name
                        Adi = finfo.Name
                        Uzantisi = finfo.Extension
                        Label = finfo.Name
                    End If
                Catch ex As Exception
                    Boyut = 0
                    Klasor = String.Empty
                    Adi = String.Empty
                    Uzantisi = String.Empty
                    Label = String.Empty
                    Icon = Nothing
                End Try
            End Set
        End Property
        Public Property Boyut As Long = 0
        Public Property Aciklama As String = String.Empty
        Public Property FtpAdi As String = String.Empty
        Public Property IndirilecekYol As String = String.Empty

        Public Property ToplamInen As Long = 0
        Public Property AnlikInen As Long = 0

        Public Property ToplamYuklenen As Long = 0
        Public Property AnlikYuklenen As Long = 0

        Public Property Index As Integer = -1
        Public Property Klasor As String = String.Empty

        Public Property Icon As Drawing.Icon = Nothing
    End Class
    Public Class YeniKlasor
        Public Property Adi As String = String.Empty
        Public Property SafYol As String = String.Empty
        Public Property Yol As String = String.Empty
        Public Property DegistirilmeTarihi As Date = Nothing
    End Class
    ''' <summary>
    ''' Also resets the byte counters that the speed events use.
    ''' </summary>
    Public Sub Temizle()
        KlasorListe.Clear()
        DosyaListe.Clear()
        IndirilecekDosyaListesi.Clear()
        YuklenecekDosyaListesi.Clear()
        YuklenenDosyaBoyutu = 0
        IndirilenDosyaBoyutu = 0
    End Sub
    ''' <summary>
    ''' Sums Boyut over the queued files. Entries whose size was never set count as 0.
    ''' </summary>
    Public Function YuklenecekDosyaBoyutu() As Long
        Dim Byte_ As Long = 0
        For i = 0 To YuklenecekDosyaListesi.Count - 1
            Byte_ += YuklenecekDosyaListesi(i).Boyut
        Next
        Return Byte_
    End Function
    Public Function IndirilecekDosyaBoyutu() As Long
        Dim Byte_ As Long = 0
        For i = 0 To IndirilecekDosyaListesi.Count - 1
            Byte_ += IndirilecekDosyaListesi(i).Boyut
        Next
        Return Byte_
    End Function

    ''' <summary>
    ''' Bazı olaylarda birden fazla dosyayı bir sonraki dosyaya geçerken hız ölçeri durdurmadan devam edebilmek için kullanmanız faydalı olacaktır...
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DosyalariIndir()
        ' Resets the byte counter so the speed covers this batch only. The timer is started before
        ' the loop, so each DosyaIndir leaves it running and does not add files back to the list.
        ' A single DosyaIndir resets IndirilenDosyaBoyutu when it starts the timer.
        IndirilenDosyaBoyutu = 0
        BirdenFazlaIndirme = True
        IndirmeTimerBaslat()
        For i = 0 To IndirilecekDosyaListesi.Count - 1
            DosyaIndir(IndirilecekDosyaListesi(i))
            ' A cancel ends the batch. The flag is cleared here because DosyaIndir leaves it set
            ' in batch mode.
            If IslemIptal = True Then
                IslemIptal = False
                Exit For
            End If
        Next
        IndirmeTimerDurdur()
        BirdenFazlaIndirme = False
    End Sub
    ''' <summary>
    ''' Bazı olaylarda birden fazla dosyayı bir sonraki dosyaya geçerken hız ölçeri durdurmadan devam edebilmek için kullanmanız faydalı olacaktır...
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DosyalariYukle()
        ' Same as DosyalariIndir, for uploads: counter reset, timer started first, and a cancel
        ' ends the batch.
        YuklenenDosyaBoyutu = 0
        BirdenFazlaYukleme = True
        YuklemeTimerBaslat()
        For i = 0 To YuklenecekDosyaListesi.Count - 1
            DosyaYukle(YuklenecekDosyaListesi(i))
            If IslemIptal = True Then
                IslemIptal = False
                Exit For
            End If
        Next
        YuklemeTimerDurdur()
        BirdenFazlaYukleme = False
    End Sub
End Class

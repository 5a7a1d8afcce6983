Option Strict Off
Imports System.Management
Imports System.Drawing.Printing
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Data.SqlClient
Imports DevExpress.XtraBars
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraVerticalGrid
Partial Public Module Genel

#Region "Public Değişkenler"

    ''' <summary>
    ''' Şirket login bilgileri bu değişkene işlenir
    ''' </summary>
    Public ReadOnly Property SirketListe As New List(Of SirketListeClass)

    ''' <summary>
    ''' Forms/TorriFen.vb formu atanır new keywordü kullanılmaz.
    ''' </summary>
    Public Property AnaForm As Object = Nothing

    ''' <summary>
    ''' Ribbon kontrolü bu değişkene atanır.
    ''' </summary>
    Public Property NRibbon As Object = Nothing

    ''' <summary>
    ''' StatusBar kontrolü bu değişkene atanır.
    ''' </summary>
    Public Property NStatusbar As Object = Nothing

    ''' <summary>
    ''' NRibbon kontrolü bu değişkene atanır.
    ''' </summary>
    Public Property NMenu As Object = Nothing

    ''' <summary>
    ''' NMdiManager kontrolü bu değişkene atanır.
    ''' </summary>
    Public Property NMdiManager As Object = Nothing

    ''' <summary>
    ''' Aktif Form buna atanırsa kolaylık sağlanmış olur. Tüm formları döndürmek yerine aktif formu döndürürseniz method bitince sağladığınız yeri ok patlatır.
    ''' </summary>
    Public Property AktifMDIForm As Object = Nothing

    ''' <summary>
    ''' Kullanıcı yetkileri bu değişkene atanır.
    ''' </summary>
    Public Property NFKulYetki As KullYetki = Nothing

#End Region

#Region "Buruya Kodlar Calismiyor Ama Önemli"
    Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal process As IntPtr, ByVal minimumWorkingSetSize As Integer, ByVal maximumWorkingSetSize As Integer) As Integer
#End Region

    ''' <summary>
    ''' Verilen tarihin ayının son gününü döndürür
    ''' </summary>
    Public Function AyinSonGunu(ByVal GecerliTarih As Date) As Byte
        ' Steps back to day 1 before adding the month, so DateAdd never clamps to a shorter month.
        ' For 15 Feb 2024: 1 Feb, then 1 Mar, then 29 Feb, giving 29.
        AyinSonGunu = DatePart("d", DateAdd("d", -1, DateAdd("m", 1, DateAdd("d", -DatePart("d", GecerliTarih) + 1, GecerliTarih))))
    End Function
    ''' <summary>
    ''' Verilen tarihin yılın kaçıncı haftası olduğunu bulmayı sağlar
    ''' </summary>
    Public Function HaftaBul(ByVal TARIH As Date) As Double
        ' Week 1 is the week holding 1 January and weeks start on Monday. This is not the ISO
        ' week, and late December can fall in week 53 or 54.
        HaftaBul = DatePart(DateInterval.WeekOfYear, TARIH, FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1)
    End Function
    ''' <summary>
    ''' Text taki tarihin netsis formatında olmasını sağlar
    ''' </summary>
    Public Function TarihNetsis(ByVal T As String) As String
        Try
            ' CDate parses with the current culture, e.g. "05.03.2024" gives "2024/03/05" under
            ' tr-TR. Unparsable text gives the fixed "1900/01/01" instead of throwing.
            TarihNetsis = CDate(T).Year & "/" & SifirTamamla(CDate(T).Month, 2) & "/" & SifirTamamla(CDate(T).Day, 2)
        Catch ex As Exception
            TarihNetsis = "1900/01/01"
        End Try
    End Function
    ''' <summary>
    ''' Text taki tarihin netsis formatında (saatli) olmasını sağlar
    ''' </summary>
    Public Function TarihNetsisUzun(ByVal T As String) As String
        Try
            ' Same as TarihNetsis plus 24-hour HH:mm; seconds are dropped.
            TarihNetsisUzun = CDate(T).Year & "/" & SifirTamamla(CDate(T).Month, 2) & "/" & SifirTamamla(CDate(T).Day, 2) & " " & SifirTamamla(CDate(T).Hour, 2) & ":" & SifirTamamla(CDate(T).Minute, 2)
        Catch ex As Exception
            TarihNetsisUzun = "1900/01/01 00:00"
        End Try
    End Function
    ''' <summary>
    ''' Saat verisini dakika olarak dondurur
    ''' </summary>
    Public Function SaatSureCevir(ByVal Saat As String) As Integer
        ' Expects "H:mm", so "02:30" gives 150. Anything after a second colon is ignored, and text
        ' without a colon throws.
        SaatSureCevir = CInt(CDbl(Saat.Split(":")(0)) * 60) + CInt(Saat.Split(":")(1))
    End Function
    ''' <summary>
    ''' dakikayi saat formatında geri dondurur
    ''' </summary>
    Public Function SureSaatCevir(ByVal Sure As Integer) As String
        ' Sure / 60 is floating division, so it is truncated for the hours and the remainder gives
        ' the minutes: 150 gives "02:30" and 6005 gives "100:05".
        SureSaatCevir = SifirTamamla(AsagiYuvarla(Sure / 60), 2) & ":" & SifirTamamla(Sure - AsagiYuvarla(Sure / 60) * 60, 2)
    End Function
    ''' <summary>
    ''' Sayi verisini saat formatında dondurur.
    ''' </summary>
    Public Function SureyiSaateCevir(ByVal Sure As Integer, Optional ByVal EklemeTipi As SureCevirIslemEnum = SureCevirIslemEnum.Saniye) As String
        Dim HesaplananTarih As Date

        Select Case EklemeTipi
            Case SureCevirIslemEnum.Saat
                'Saat olarak ekle
                HesaplananTarih = DateAdd(DateInterval.Hour, Sure, Date.Now.Date)
            Case SureCevirIslemEnum.Dakika
                'Dakika olarak ekle
                HesaplananTarih = DateAdd(DateInterval.Minute, Sure, Date.Now.Date)
            Case Else
                'Saniye olarak ekle
                HesaplananTarih = DateAdd(DateInterval.Second, Sure, Date.Now.Date)
        End Select

        'sonraki güne geçmişse gün farkını da ekleyerek dondur
        If Date.Now.Date < HesaplananTarih.Date Then
            ' Crossing midnight adds a leading day count, e.g. 90000 seconds gives "1:01:00:00",
            ' which SaatiSureyeCevir reads back.
            SureyiSaateCevir = DateDiff(DateInterval.Day, Date.Now.Date, HesaplananTarih.Date) & ":" & String.Format("{0:HH:mm:ss}", HesaplananTarih)
        Else
            ' Under one hour only minutes and seconds are shown, so 125 seconds gives "02:05".
            If HesaplananTarih.Hour > 0 Then
                SureyiSaateCevir = String.Format("{0:HH:mm:ss}", HesaplananTarih)
            Else
                SureyiSaateCevir = String.Format("{0:mm:ss}", HesaplananTarih)
            End If
        End If
    End Function
    ''' <summary>
    ''' saati saniyeye cevirir
    ''' </summary>
    Public Function SaatiSureyeCevir(ByVal Sure As String, Optional ByVal SonucTipi As SureCevirIslemEnum = SureCevirIslemEnum.Saniye) As Integer
        Dim HesaplananTarih As Date

        If Sure.Length > 8 Then
            'tarih de gonderilmişse
            HesaplananTarih = DateAdd(DateInterval.Second, -SaatiSureyeCevir(KarakterAl(Sure, 8, KarakterAlSil.Sondan), SureCevirIslemEnum.Saniye), DateAdd(DateInterval.Day, -CInt(Sure.Split(":")(0)), Date.Now.Date).Date)
        Else
            'saat olarak şimdiki tarih ekle
            ' A "mm:ss" text, as SureyiSaateCevir gives under one hour, is read as minutes and seconds.
            HesaplananTarih = CDate(Date.Now.Date & " " & If(Sure.Split(":"c).Length = 2, "00:" & Sure, Sure))
        End If

        'hedef tarihten şimdiki zaman küçükmüyse
        If HesaplananTarih < Date.Now.Date Then
            'şimdiki zamandan küçükse gecmiş zaman istenilen fark döndür
            If SonucTipi = SureCevirIslemEnum.Saat Then
                'saat olarak farkı dondur
                Return DateDiff(DateInterval.Hour, HesaplananTarih, Date.Now.Date)
            ElseIf SonucTipi = SureCevirIslemEnum.Dakika Then
                Return DateDiff(DateInterval.Minute, HesaplananTarih, Date.Now.Date)
            Else
                Return DateDiff(DateInterval.Second, HesaplananTarih, Date.Now.Date)
            End If
        Else
            ' Both branches pass the earlier date first, so the result is the distance from
            ' today's midnight and is never negative.
            If SonucTipi = SureCevirIslemEnum.Saat Then
                Return DateDiff(DateInterval.Hour, Date.Now.Date, HesaplananTarih)
            ElseIf SonucTipi = SureCevirIslemEnum.Dakika Then
                Return DateDiff(DateInterval.Minute, Date.Now.Date, HesaplananTarih)
            Else
                Return DateDiff(DateInterval.Second, Date.Now.Date, HesaplananTarih)
            End If
        End If
    End Function
    ''' <summary>
    ''' Şifre üretir
    ''' </summary>
    Public Function Sifre_Uret(ByVal Boy As Integer) As String
        Dim i As Integer
        Dim rndm As New Security.Cryptography.RNGCryptoServiceProvider

        Sifre_Uret = String.Empty
        For i = 0 To Boy - 1
            Randomize()
            Dim Bayt(7) As Byte
            rndm.GetBytes(Bayt)
            ' Keeps the top 53 bits of 8 random bytes and divides by 2^53, so the value is uniform
            ' in [0, 1) and never reaches 1.
            Dim Oran As Double = (BitConverter.ToUInt64(Bayt, 0) >> 11) / 9007199254740992.0

            ' Each character is drawn alike from the 36 of A to Z and 0 to 9, so letters and digits
            ' come in no fixed order; Boy of 0 or less gives an empty string.
            Dim Sira As Integer = Int(36 * Oran)
            If Sira < 26 Then
                'harf sec
                Sifre_Uret = Sifre_Uret & Chr(65 + Sira)
            Else
                'rakam sec
                Sifre_Uret = Sifre_Uret & Chr(48 + Sira - 26)
            End If
        Next
    End Function
    ''' <summary>
    ''' Şablonda olmayan tuşların girişini engeller
    ''' </summary>
    Public Function VeriGirisEngelle(ByVal Sablon As String, ByVal TUS As KeyPressEventArgs) As Char
        Dim Tus_ As Short
        Tus_ = Asc(TUS.KeyChar)
        ' Enter (13) and Backspace (8) always pass. Any other character not in Sablon
        ' (case-sensitive) becomes Chr(0), which the caller can assign to KeyChar to drop the key.
        If InStr(1, Sablon, Chr(Tus_), CompareMethod.Binary) <= 0 And Tus_ <> 13 And Tus_ <> 8 Then Tus_ = 0
        VeriGirisEngelle = Chr(Tus_)
    End Function
    ''' <summary>
    ''' Verilen ayin metinsel ifadesini dondurur
    ''' </summary>
    Public Function AyCevir(ByVal Ay As String, Optional ByVal Tip As Byte = 0) As String
        If Tip = 0 Then
            ' Ay is compared as a number, so "3" and "03" both give MART. Text that isn't numeric
            ' throws instead of reaching Case Else.
            Select Case CDbl(Ay)
                Case Is = 1
                    AyCevir = "OCAK"
                Case Is = 2
                    AyCevir = "ŞUBAT"
                Case Is = 3
                    AyCevir = "MART"
                Case Is = 4
                    AyCevir = "NİSAN"
                Case Is = 5
                    AyCevir = "MAYIS"
                Case Is = 6
                    AyCevir = "HAZİRAN"
                Case Is = 7
                    AyCevir = "TEMMUZ"
                Case Is = 8
                    AyCevir = "AĞUSTOS"
                Case Is = 9
                    AyCevir = "EYLÜL"
                Case Is = 10
                    AyCevir = "EKİM"
                Case Is = 11
                    AyCevir = "KASIM"
                Case Is = 12
                    AyCevir = "ARALIK"
                Case Else
                    AyCevir = Nothing
            End Select

        ElseIf Tip = 1 Then
            ' Needs the exact uppercase Turkish spelling, e.g. "NİSAN" with dotted İ. The month
            ' comes back as text such as "4"; Tip values other than 0 and 1 return Nothing.
            Select Case Ay
                Case Is = "OCAK"
                    AyCevir = 1
                Case Is = "ŞUBAT"
                    AyCevir = 2
                Case Is = "MART"
                    AyCevir = 3
                Case Is = "NİSAN"
                    AyCevir = 4
                Case Is = "MAYIS"
                    AyCevir = 5
                Case Is = "HAZİRAN"
                    AyCevir = 6
                Case Is = "TEMMUZ"
                    AyCevir = 7
                Case Is = "AĞUSTOS"
                    AyCevir = 8
                Case Is = "EYLÜL"
                    AyCevir = 9
                Case Is = "EKİM"
                    AyCevir = 10
                Case Is = "KASIM"
                    AyCevir = 11
                Case Is = "ARALIK"
                    AyCevir = 12
                Case Else
                    AyCevir = Nothing
            End Select
        Else
            AyCevir = Nothing
        End If
    End Function
    ''' <summary>
    ''' Metinden istenilen sayıda karakteri siler
    ''' </summary>
    Public Function KarakterSil(ByVal Deger As String, ByVal Hane As Double, ByVal Nerden As KarakterAlSil) As String
        AyarlarModulu.Ayarlar.AyarKontrol()
        ' An empty string also equals Nothing here. Hane larger than the length throws. "ABCDE"
        ' with 2 gives "ABC" from Sondan and "CDE" otherwise.
        If Deger = Nothing Then Return Nothing
        If Nerden = KarakterAlSil.Sondan Then
            Deger = Left$(Deger, Deger.Length - Hane)
        Else
            Deger = Right$(Deger, Deger.Length - Hane)
        End If
        KarakterSil = Deger
    End Function
    ''' <summary>
    ''' Metinden istenilen sayıda karakteri alır
    ''' </summary>
    Public Function KarakterAl(ByVal Deger As String, ByVal Hane As Double, ByVal Nerden As KarakterAlSil) As String
        AyarlarModulu.Ayarlar.AyarKontrol()
        ' Hane beyond the length returns the whole text. Any Nerden other than Baştan takes from
        ' the end.
        If Deger = Nothing Then Return Nothing
        If Nerden = KarakterAlSil.Bastan Then
            Deger = Left(Deger, Hane)
        Else
            Deger = Right(Deger, Hane)
        End If
        KarakterAl = Deger
    End Function
    ''' <summary>
    ''' Verilen deger i sıfır tamamlayarak haneli hale getirir.
    ''' </summary>
    Public Function SifirTamamla(ByVal DEGER As String, ByVal HANE As Integer) As String
        Dim SIFIR_I As Double = 0, MAX_SIFIR As Double
        ' Empty input returns Nothing, and text already HANE long or longer stays unchanged. ("7",
        ' 2) gives "07".
        If DEGER = Nothing Then Return Nothing
        'max sifir hesapla
        MAX_SIFIR = HANE - DEGER.Length
        SIFIR_I = 1
        Do While SIFIR_I <= MAX_SIFIR
            DEGER = "0" & DEGER
            SIFIR_I = SIFIR_I + 1
        Loop

        SifirTamamla = DEGER
    End Function
    ''' <summary>
    ''' Verilen metin icerisinde karakter var mı
    ''' </summary>
    Public Function KarakterKontrol(ByVal Metin As String, ByVal Chr As Char) As Boolean
        For I As Integer = 0 To Metin.Length - 1
            If Metin(I) = Chr Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' parametreler sıralı olarak döndürülür
    ''' </summary>
    Public Function AppExecParameter() As List(Of String)
        Dim Param As New List(Of String)
        For Each i As String In Environment.GetCommandLineArgs
            ' Arguments equal to AppFullPath() exactly, case included, are left out; the rest keep
            ' their order.
            If i <> AppFullPath() Then Param.Add(i)
        Next
        Return Param
    End Function
    ''' <summary>
    ''' Parametre listesini string olarak dondurur.
    ''' </summary>
    Public Function AppExecParameterStr() As String
        Dim Param As String = String.Empty
        Dim ParamList As List(Of String) = AppExecParameter()
        For I As Integer = 0 To ParamList.Count - 1
            ' Arguments are joined by single spaces without re-quoting, so one containing spaces
            ' can't be split back out.
            If I > 0 Then Param += " "
            Param += ParamList.Item(I)
        Next
        Return Param
    End Function
    ''' <summary>
    ''' Parametre kontrol
    ''' </summary>
    Public Function ParametreKontrol(ByVal Parametre As String) As Boolean
        Dim ParamList As List(Of String) = AppExecParameter()
        For I As Integer = 0 To ParamList.Count - 1
            ' Matches the end of each argument, so "debug" also hits "/debug" and "nodebug". Under
            ' a Turkish culture, "i" and "I" are not case variants.
            If Right(ParamList.Item(I), Parametre.Length).Equals(Parametre, StringComparison.CurrentCultureIgnoreCase) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Parametre değerini döndürür.
    ''' </summary>
    Public Function ParametreDegerKontrol(ByVal Parametre As String) As String
        Dim ParamList As List(Of String) = AppExecParameter()
        For I As Integer = 0 To ParamList.Count - 1
            ' The name must equal the whole part before the first "=", and the value stops at a
            ' second "=", so "a=b=c" gives "b". The first match wins. No match and an empty value
            ' both return String.Empty.
            If UBound(ParamList.Item(I).Split("=")) > 0 AndAlso ParamList.Item(I).Split("=")(0).Equals(Parametre, StringComparison.CurrentCultureIgnoreCase) Then Return ParamList.Item(I).Split("=")(1)
        Next
        Return String.Empty
    End Function
    ''' <summary>
    ''' Verilen sayiyi yukarı yuvarlar (kusuratsız)
    ''' </summary>
    Public Function YukariYuvarla(ByVal num As Double) As Integer
        Try
            ' Only a positive fraction adds one, which is still a ceiling for negatives: 2.1 gives
            ' 3 and -2.5 gives -2. Values outside Integer range, or NaN, give 0.
            num = IIf(num - Math.Truncate(num) > 0, num + 1, num)
            Return CInt(Math.Truncate(num))
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Verilen sayiyi aşağı yuvarlar (kusuratsız)
    ''' </summary>
    Public Function AsagiYuvarla(ByVal num As Double) As Integer
        Try
            ' Truncates toward zero, so -2.5 gives -2. Values out of range give 0.
            Return CInt(Math.Truncate(num))
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Verilen Metnin Buyuk, Kucuk, veya Yazı verilmişse baş harfleri buyuk olarak donderir.
    ''' </summary>
    Public Function MetniDegistir(ByVal Metin As String, ByVal Yontem As MetDegYontem) As String
        If Yontem = MetDegYontem.BuyukHarf Then Return Metin.ToUpper
        If Yontem = MetDegYontem.KucukHarf Then Return Metin.ToLower
        Dim Txt As Globalization.TextInfo = Threading.Thread.CurrentThread.CurrentCulture.TextInfo
        ' Lowering first lets ToTitleCase capitalise all-caps words, which it would otherwise
        ' leave as acronyms. Casing follows the current culture, so under tr-TR "i" becomes "İ".
        Return (Txt.ToTitleCase(Txt.ToLower(Metin)))
    End Function
    ''' <summary>
    ''' Verilen değer sayımı diye bakar
    ''' </summary>
    Public Function Sayimi(ByVal Deger As String) As Boolean
        Dim tmp1 As Integer = Nothing
        Dim tmp2 As Decimal = Nothing
        ' Parses with the current culture, so under tr-TR "1.234,5" counts as a number.
        If Integer.TryParse(Deger, tmp1) Or Decimal.TryParse(Deger, tmp2) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Verilen textbox sadece double değer girilmesine fırsat verir
    ''' </summary>
    Public Function TextBoxDouble(ByVal sender As Object, ByVal e As KeyPressEventArgs) As String
        ' A dot becomes the comma decimal separator, but only while the text has no comma yet; a
        ' second separator is dropped.
        If e.KeyChar.ToString = "." Then
            'Nokta İşareti Varsa İşlem Yap
            If Not KarakterKontrol(sender.Text, ",") Then
                Return ","
            Else
                Return Nothing
            End If
        End If
        If Asc(e.KeyChar) = Keys.Back Or Asc(e.KeyChar) = Keys.Delete Then
            Return e.KeyChar
        End If
        If KarakterKontrol(sender.Text, ",") Then
            'Eger metnin icinde , varsa sadece rakam girilsin
            Return VeriGirisEngelle("0123456789", e)
        Else
            Return VeriGirisEngelle("0123456789,", e)
        End If
    End Function
    ''' <summary>
    ''' Degeri verilen değere göre formatlar. Eger birimle gönderilmişse ve birim getir true değil ise değer
    '''  dondurulur
    ''' Basamakla true ise Verilen sayıyı 1.000.000 seklinde verir
    ''' </summary>
    Public Function DegerFormatla(ByVal Deger As String, ByVal BirimGetir As Boolean, ByVal Birim As String, Optional ByVal Basamakla As Boolean = False) As String
        If Deger = Nothing Then Return Nothing
        ' Birim must be a non-empty string, because String.Replace throws on an empty or null old
        ' value. The unit and spaces are stripped before CDbl, which parses with the current
        ' culture.
        Deger = Deger.Replace(Birim, "").Replace(" ", "")
        If Deger = Nothing Then Return Nothing
        If Basamakla Then
            If BirimGetir Then
                ' N2 groups by the current culture, so 1234567.891 with Birim "TL" gives
                ' "1.234.567,89 TL" under tr-TR.
                Return String.Format("{0:N2} {1}", Math.Round(CDbl(Deger), 2), Birim)
            Else
                Return String.Format("{0:N2}", Math.Round(CDbl(Deger), 2))
            End If
        Else
            If BirimGetir Then
                Return Format(CDbl(Deger), "0.00") & " " & Birim
            Else
                Return Format(CDbl(Deger), "0.00")
            End If
        End If
    End Function
    ''' <summary>
    ''' Tutarı Formatlayarak geri döndürür
    ''' </summary>
    Public Function ParaFormatla(ByVal Tutar As Double, ByVal Birim As ParaBirimleri,
                                 Optional ByVal HaneSayisi As Byte = 2) As String
        If Birim = ParaBirimleri.Dolar Then
            Return Tutar.ToString("c" & HaneSayisi, New Globalization.CultureInfo("en-US"))
        ElseIf Birim = ParaBirimleri.Euro Then
            ' The culture decides symbol, separators and placement, e.g. 1234.5 gives "1.234,50 €"
            ' under de-DE. HaneSayisi sets the decimal count.
            Return Tutar.ToString("c" & HaneSayisi, New Globalization.CultureInfo("de-DE"))
        Else
            Return Tutar.ToString("c" & HaneSayisi, New Globalization.CultureInfo("tr-TR"))
        End If
    End Function
    ''' <summary>
    ''' Verilen dosya yolundaki dosyayı icon olarak döndürür
    ''' </summary>
    Public Function DosyaIcon(ByVal yol As String) As System.Drawing.Icon
        Try
            ' A missing file, a bad path or any other failure returns Nothing.
            Return System.Drawing.Icon.ExtractAssociatedIcon(yol)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Datatable daki bir sütünü gruplar.
    ''' </summary>
    Public Function DtGrupla(ByVal Dt As DataTable, ByVal AlanAdi As String, Optional ByVal VeriTipi As Type = Nothing, Optional ByVal IdKoy As Boolean = False) As DataTable

        Dim DtSonuc As New DataTable
        'tabloyu doldur
        If IdKoy Then DtSonuc.Columns.Add("ID")
        DtSonuc.Columns.Add(AlanAdi)
        If VeriTipi Is Nothing Then
            DtSonuc.Columns.Item(AlanAdi).DataType = GetType(String)
        Else
            DtSonuc.Columns.Item(AlanAdi).DataType = VeriTipi
        End If

        Dim Bu As Boolean
        For I As Integer = 0 To Dt.Rows.Count - 1
            Bu = True
            'varmı kontrol et
            For I2 As Integer = 0 To DtSonuc.Rows.Count - 1
                ' Values are compared as text, and the result keeps the order in which each value
                ' first appears.
                If Dt.Rows(I)(AlanAdi).ToString = DtSonuc.Rows(I2)(AlanAdi).ToString Then Bu = False
            Next
            If Bu Then
                If IdKoy Then
                    ' ID is a string column holding 0, 1, 2… in insertion order. Values are added
                    ' as text and converted to VeriTipi, so text that doesn't parse as that type
                    ' throws.
                    DtSonuc.Rows.Add(DtSonuc.Rows.Count, Dt.Rows(I)(AlanAdi).ToString)
                Else
                    DtSonuc.Rows.Add(Dt.Rows(I)(AlanAdi).ToString)
                End If
            End If
        Next

        Return DtSonuc
    End Function

End Module

' Testlerin ortak yardımcısı: ev sahibi program gibi ayarları bir kez yükler (stubs/netwb, .ci/run'ın başlattığı
' yerine geçen sunuculara yönelir).
Public Module Ortak
    Private Yuklendi As Boolean

    Public Sub AyarlariYukle()
        If Yuklendi Then Return
        AyarlarModulu.Ayarlar.AyarlariYukle()
        Yuklendi = True
    End Sub

    ''' <summary>Testin geçici klasörü (.ci/run verir, yoksa sistemin geçici klasörü).</summary>
    Public Function GeciciKlasor(Ad As String) As String
        Dim Kok As String = Environment.GetEnvironmentVariable("TORRIFEN_TEST_KLASOR")
        If String.IsNullOrEmpty(Kok) Then Kok = IO.Path.GetTempPath()
        Dim Yol As String = IO.Path.Combine(Kok, Ad)
        IO.Directory.CreateDirectory(Yol)
        Return Yol
    End Function

    ''' <summary>
    ''' Bundan sonra açılan ilk yeni görünür pencerede İşlem'i çalıştırır (modal diyalogları test içinden sürmek
    ''' için); pencere 10 saniyede açılmazsa hiçbir şey yapmaz. Diyaloğu açan iş parçacığından çağrılmalıdır.
    ''' </summary>
    Public Sub AcilacakPencerede(Islem As Action(Of Form))
        Dim Onceki As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim Zamanlayici As New Timer With {.Interval = 100}
        Dim Sayac As Integer
        AddHandler Zamanlayici.Tick, Sub()
                                         Sayac += 1
                                         Dim Yeni As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso Not Onceki.Contains(f))
                                         If Yeni Is Nothing AndAlso Sayac < 100 Then Return
                                         Zamanlayici.Stop()
                                         Zamanlayici.Dispose()
                                         If Yeni IsNot Nothing Then Islem(Yeni)
                                     End Sub
        Zamanlayici.Start()
    End Sub

    ''' <summary>
    ''' Sinif'in Test'ini ayrı bir xunit sürecinde, komut satırına Anahtarlar eklenerek çalıştırır (Ekran verilirse
    ''' o boyutta kendi Xvfb ekranında, Klasor verilirse oradaki kopyadan). Çocuk süreçte TORRIFEN_COCUK ortam
    ''' değişkeni testin adıdır. Çıktıyı ve sonunda "Çıkış: kod" döndürür.
    ''' </summary>
    Public Function CocukCalistir(Sinif As Type, Test As String, Anahtarlar As String, Optional Ekran As String = Nothing, Optional Klasor As String = Nothing) As String
        If Klasor Is Nothing Then Klasor = IO.Path.GetDirectoryName(Sinif.Assembly.Location)
        Dim Komut As String = """" & IO.Path.Combine(Klasor, "xunit.console.exe") & """ """ & IO.Path.Combine(Klasor, IO.Path.GetFileName(Sinif.Assembly.Location)) & """ -noappdomain -method " & Sinif.FullName & "." & Test & " " & Anahtarlar
        Dim Bilgi As New ProcessStartInfo(If(Ekran Is Nothing, "mono", "xvfb-run"), If(Ekran Is Nothing, "", "-a -s ""-screen 0 " & Ekran & "x24"" mono ") & Komut) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Bilgi.EnvironmentVariables("TORRIFEN_COCUK") = Test
        Using P As Process = Process.Start(Bilgi)
            Dim Cikti As String = P.StandardOutput.ReadToEnd()
            P.WaitForExit()
            Return Cikti & "Çıkış: " & P.ExitCode
        End Using
    End Function

    ''' <summary>stubs/netwb/netwb.ayar'ın düz değerleri (A2 SQL sunucusu, A3 veritabanı, A4 kullanıcı, A5 parola, ...).</summary>
    Public ReadOnly Ayar As Dictionary(Of String, String) = IO.File.ReadAllLines(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(RegeditIslemleri).Assembly.Location), "netwb.ayar")) _
        .Where(Function(s) s.Contains("=")).ToDictionary(Function(s) s.Substring(0, s.IndexOf("="c)), Function(s) s.Substring(s.IndexOf("="c) + 1))

    ''' <summary>
    ''' Ev sahibinin giriş ekranı gibi SQL sunucusu bilgilerini (netwb.ayar'dan) kayıt defterine yazar, ana
    ''' veritabanını ve verilenleri yoksa kurar; Sql modülü bundan sonra bağlantısını bu ayarlardan kurar.
    ''' </summary>
    Public Sub SqlHazirla(ParamArray Vtler() As String)
        RegeditIslemleri.ServerIp = Ayar("A2")
        RegeditIslemleri.ServerVeriTabani = Ayar("A3")
        RegeditIslemleri.ServerKullaniciAdi = Ayar("A4")
        RegeditIslemleri.ServerParola = Ayar("A5")
        Sql.BaglantiKodu = Sql.YeniSqlBaglantiCumlesi(Ayar("A2"), "master", Ayar("A4"), Ayar("A5"))
        For Each Vt As String In {Ayar("A3")}.Concat(Vtler)
            Sql.Sql_Kos("IF NOT EXISTS (SELECT * FROM sys.databases WHERE name = " & Sql.SqlGuvenlikStr(Vt) & ") CREATE DATABASE [" & Vt & "]", False, True)
        Next
        Sql.BaglantiKodu = Nothing
    End Sub

    ''' <summary>Denetimin altındaki bütün denetimler, derinlemesine.</summary>
    Public Iterator Function Altlar(C As Control) As IEnumerable(Of Control)
        For Each A As Control In C.Controls
            Yield A
            For Each B In Altlar(A) : Yield B : Next
        Next
    End Function
End Module

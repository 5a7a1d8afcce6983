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
End Module

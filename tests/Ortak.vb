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
End Module

' Testlerin yüklediği eklenti modülü: DLLIslemleri'nin taradığı, açtığı ve kapıdan geçirdiği sınıflar.
<Assembly: Runtime.InteropServices.Guid("3f2a6c1e-9b7d-4e58-a0c4-5d1e8f7b2a90")>

''' <summary>Menüde görünen form: bütün özellikleri Shared, tarama kurucu çalıştırmaz.</summary>
Public Class Form
    Inherits Windows.Forms.Form
    Public Shared ReadOnly Property RaporTanimi As String = "Deneme Formu"
    Public Shared ReadOnly Property Kategori As String = "Testler"
    Public Shared ReadOnly Property DLLTipi As Enums.DLLTipi = Enums.DLLTipi.Rapor
    Public Shared ReadOnly Property YetkiSilme As Boolean = False
    Public ReadOnly Property TanimlamalarYuklensin As Boolean = True
End Class

''' <summary>Örnek özellikleri olan sınıf: taranırken kurulur; okunamayan üyeler varsayılana düşer.</summary>
Public Class Liste
    Public ReadOnly Property RaporTanimi As String = "Deneme Listesi"
    Public ReadOnly Property MenudeGozuksun As Boolean = False
    Public ReadOnly Property Kategori As String
        Get
            Throw New InvalidOperationException("kategori yok")
        End Get
    End Property
End Class

''' <summary>Ekle'nin açmayı reddettiği sınıf.</summary>
Public Class Kapali
    Public ReadOnly Property AcilisKontrol As Boolean = False
End Class

''' <summary>Modülün açılış kapısı: EKLENTI_KAPALI ortam değişkeni varken yüklemeyi reddeder.</summary>
Public Class AcilisKontrol
    Public ReadOnly Property Kontrol As Boolean = Environment.GetEnvironmentVariable("EKLENTI_KAPALI") Is Nothing
End Class

''' <summary>TanimlamalarYuklensin isteyen sınıf açılınca kurulur; her kuruluşu sayar.</summary>
Public Class Tanimlamalar
    Public Sub New()
        AppDomain.CurrentDomain.SetData("EklentiTanimlamalar", CInt(If(AppDomain.CurrentDomain.GetData("EklentiTanimlamalar"), 0)) + 1)
    End Sub
End Class

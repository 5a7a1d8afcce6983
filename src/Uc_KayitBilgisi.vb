''' <summary>
''' Record info shown by NFWUP's "Kayıt Bilgisi" button: who saved and when, who last edited and
''' when. An empty value shows as "-".
''' </summary>
Public Class Uc_KayitBilgisi
    Public Sub New(ByVal KayitYapanKullanici As String, ByVal KayitTarihi As String, ByVal DuzeltmeYapanKullanici As String, ByVal DuzeltmeTarihi As String)
        ' Bu çağrı Windows Form Tasarımcısı için gereklidir.
        InitializeComponent()

        LBL_KAYITYAPAN_DEGER.Text = Goster(KayitYapanKullanici)
        LBL_KAYITTARIHI_DEGER.Text = Goster(KayitTarihi)
        LBL_DUZELTMEYAPAN_DEGER.Text = Goster(DuzeltmeYapanKullanici)
        LBL_DUZELTMETARIHI_DEGER.Text = Goster(DuzeltmeTarihi)
    End Sub

    Private Shared Function Goster(ByVal Deger As String) As String
        Return If(String.IsNullOrEmpty(Deger), "-", Deger)
    End Function
End Class

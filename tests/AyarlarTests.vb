' J1-J4: ayarların yüklenmesi, şifreleme, kayıt defteri ayarları, pencere yeri.
Public Class AyarlarTests
    Public Sub New()
        Ortak.AyarlariYukle()
    End Sub

    <Fact>
    Public Sub Sifreleme_AnahtarlaSifrelenenMetinGeriCozulur()
        Dim Sifreli As String = Genel.Crypto.ha("Gizli değer ğüşiöç")
        Assert.NotEqual("Gizli değer ğüşiöç", Sifreli)
        Assert.Equal("Gizli değer ğüşiöç", Genel.Crypto.DeCrypto(Sifreli))
        Assert.Equal("Gizli değer ğüşiöç", Genel.Crypto.DeCrypto("testlerin kendi anahtar metni 0123456789", Genel.Crypto.ha("testlerin kendi anahtar metni 0123456789", "Gizli değer ğüşiöç")))
        Assert.ThrowsAny(Of Exception)(Function() Genel.Crypto.CryptoMetni)
    End Sub
End Class

Imports System.Security.Cryptography

Partial Public Module Genel
    Partial Public Class Crypto

        ''' <summary>
        ''' Şifreleme mekanizmasında kullanılan anahtar metni. Verilen metinden üç değerden oluşan bir anahtar sınıfı oluşturulur.
        ''' Değer sadece yazılabilir, geri okunamaz.
        ''' </summary>
        Public Shared Property CryptoMetni As String
            Set(value As String)
                CryptoAnahtarCls = CryptoClsVer(value)
            End Set
            Get
                ' The property is write-only: reading always throws, so the key text cannot be got
                ' back.
                Throw New Exception("Şifreli anahtara erişim yetkisi yok!")
            End Get
        End Property

        ''' <summary>
        ''' İstenen CryptoMetni kullanılarak bir cryptoclass verir.
        ''' </summary>
        Private Shared Function CryptoClsVer(ByVal Metin As String) As Crypto.ClsAnahtar
            Dim ClsAnahtar As New Crypto.ClsAnahtar
            ClsAnahtar.Metin = Metin
            ' The text must be at least 16 characters; otherwise Strings.Left gets a negative
            ' length and throws. The last 16 characters form InitVector, and the rest is split,
            ' with the salt taking the odd one. For example, 27 characters leave 11, giving a
            ' 5-character PassPhrase and a 6-character SaltValue.
            ClsAnahtar.InitVector = Strings.Right(Metin, 16)
            ClsAnahtar.PassPhrase = Mid(Strings.Left(Metin, Metin.Length - 16), 1, Math.Floor(Strings.Left(Metin, Metin.Length - 16).Length / 2))
            ClsAnahtar.SaltValue = Mid(Strings.Left(Metin, Metin.Length - 16), Math.Floor(Strings.Left(Metin, Metin.Length - 16).Length / 2) + 1)
            Return ClsAnahtar
        End Function

        ''' <summary>
        ''' CryptoMetni değerine göre şifreler
        ''' </summary>
        Public Overloads Shared Function ha(ByVal plainText As String) As String
            ' CryptoMetni must be set first; otherwise CryptoAnahtarCls is Nothing and this
            ' throws.
            Return ha(CryptoAnahtarCls.Metin, plainText)
        End Function
    End Class
End Module

Imports TorriFen.v18.Genel

Public Module Sql
    ''' <summary>
    ''' SqlServer IP Adresini Döndürür.
    ''' Servis Aracı Kullanılıyorsa = "," olur.
    ''' </summary>
    Public Function SqlServer() As String
        Return RegeditIslemleri.ServerIp
    End Function

    ''' <summary>
    ''' SqlServer Ana Veri Tabanını Döndürür.
    ''' </summary>
    Public Function SqlAnaVeriTabani() As String
        Return RegeditIslemleri.ServerVeriTabani
    End Function

    ''' <summary>
    ''' SqlServer Kullanıcı Adını Döndürür.
    ''' Windows Doğrulaması Kullanıyorsa Boş Döner.
    ''' </summary>
    Public Function SqlKullaniciAdi() As String
        Return RegeditIslemleri.ServerKullaniciAdi
    End Function

    ''' <summary>
    ''' SqlServer Parolasını Döndürür.
    ''' Windows Doğrulaması Kullanıyorsa Boş Döner.
    ''' </summary>
    Public Function SqlParola() As String
        Return RegeditIslemleri.ServerParola
    End Function

    Private _BaglantiKodu As String = Nothing

    ''' <summary>
    ''' Bağlantı Zaman Aşımı Süresini arttırmak için kullanılır. (Saniye)
    ''' Bu süre Yalnızca Bağlantı Sırasında Geçerlidir. (VarsayılanDeğer = 10 sn, MinimumDeğer = 10 sn)
    ''' </summary>
    Public Property ConnectionTimeOut As Integer = 10

    ''' <summary>
    ''' Sorgu Zaman Aşımı Süresini arttırmak için kullanılır. (Saniye)
    ''' Bu süre Sadece Sorgu Çalıştırılma Sırasında Geçerlidir. (Varsayılan = 300 sn, 0 = Sınırsız)
    ''' </summary>
    Public Property CommandTimeOut As Integer = 300

    ''' <summary>
    ''' Bu Program ile Açılan Sql İşlemlerinde Kullanılacak Olan Bağlantı Kodunu Alır veya Değiştirir
    ''' </summary>
    Public Property BaglantiKodu() As String
        Get
            If _BaglantiKodu = Nothing Then
                If String.IsNullOrEmpty(RegeditIslemleri.ServerKullaniciAdi) Then
                    _BaglantiKodu = YeniSqlBaglantiCumlesiWindows(RegeditIslemleri.ServerIp, RegeditIslemleri.ServerVeriTabani)
                Else
                    _BaglantiKodu = YeniSqlBaglantiCumlesi(RegeditIslemleri.ServerIp, RegeditIslemleri.ServerVeriTabani, RegeditIslemleri.ServerKullaniciAdi, RegeditIslemleri.ServerParola)
                End If
            End If

            Return _BaglantiKodu
        End Get
        Set(value As String)
            _BaglantiKodu = value
        End Set
    End Property

    ''' <summary>
    ''' Program Adı, Kimlik, Kullanıcı, Bilgisayar Adından Oluşan App Name Döndürür.
    ''' </summary>
    Friend Function SqlAppNameVer() As String
        Return Ayarlar.ProgramAdi & "_" & Ayarlar.Kimlik & "_" & Ayarlar.KullaniciAdi & "_" & Environment.MachineName & "_" & Environment.UserName
    End Function

    Public Function YeniSqlBaglantiCumlesiWindows(Sunucu As String, Vt_Adi As String) As String
        Ayarlar.AyarKontrol()

        Return "Data Source=" & Sunucu & ";Initial Catalog=" & Vt_Adi & ";Integrated Security=SSPI;Application Name=" & SqlAppNameVer() & ";Connection Timeout=" & ConnectionTimeOut
    End Function

    Public Function YeniSqlBaglantiCumlesi(Sunucu As String, Vt_Adi As String, Kul_Adi As String, Sifre As String) As String
        Ayarlar.AyarKontrol()

        Return "Data Source=" & Sunucu & ";Initial Catalog=" & Vt_Adi & ";User ID=" & Kul_Adi & ";Password=" & Sifre & ";Application Name=" & SqlAppNameVer() & ";Connection Timeout=" & ConnectionTimeOut
    End Function

    ''' <summary>
    ''' NULA = NULL AS STRING
    ''' İstenilen Kayıttaki İstenilen Alanın String Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' (Varsayılan Kaynak = DT.Rows)
    ''' </summary>
    Public Function NULA(DT As DataTable, Satir As Long, Alan As String) As String
        Try
            Return DT.Rows(Satir)(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULA = NULL AS STRING
    ''' İstenilen Kayıttaki İstenilen Alana String Değeri Atar.
    ''' (Varsayılan Kaynak = DT.Rows)
    ''' </summary>
    Public Sub NULA(DT As DataTable, Satir As Long, Alan As String, Deger As String)
        DT.Rows(Satir)(Alan) = Deger
    End Sub
    ''' <summary>
    ''' NULAW = NULL AS STRING W = Window Row
    ''' İstenilen Kayıttaki İstenilen Alanın String Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' (Kaynak = DT.DefaultView)
    ''' </summary>
    Public Function NULAW(DT As DataTable, Satir As Long, Alan As String) As String
        Try
            Return DT.DefaultView(Satir)(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULAW = NULL AS STRING W = Window Row
    ''' İstenilen Kayıttaki İstenilen Alana String Değeri Atar.
    ''' (Kaynak = DT.DefaultView)
    ''' </summary>
    Public Sub NULAW(DT As DataTable, Satir As Long, Alan As String, Deger As String)
        DT.DefaultView(Satir)(Alan) = Deger
    End Sub
    ''' <summary>
    ''' NULADR = NULL AS STRING DR = Data Row
    ''' İstenilen Kayıttaki İstenilen Alanın String Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' (Kaynak = DR)
    ''' </summary>
    Public Function NULADR(Dr As DataRow, Alan As String) As String
        Try
            Return Dr(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULADR = NULL AS STRING DR = Data Row
    ''' İstenilen Kayıttaki İstenilen Alana String Değeri Atar.
    ''' (Kaynak = DR)
    ''' </summary>
    Public Sub NULADR(Dr As DataRow, Alan As String, Deger As String)
        Dr(Alan) = Deger
    End Sub
    ''' <summary>
    ''' NULAT = NULA + TR
    ''' İstenilen Kayıttaki İstenilen Alanın String Karşılığını Verir. Gridden Gelen Değer Boşsa Boş Döner.
    ''' (TR Karakterleri Sql_Server ile Eşleşir !)
    ''' (Varsayılan Kaynak = DT.Rows)
    ''' </summary>
    Public Function NULAT(DT As DataTable, Satir As Long, Alan As String) As String
        Dim Deger = DT.Rows(Satir)(Alan)

        If Not DevExpressFonksiyonlari.GridDegerBosMu(Deger) Then
            Return SqlTurkceyeCevir(Deger)
        Else
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' NULATW = NULA + TR W = Window Row
    ''' İstenilen Kayıttaki İstenilen Alanın String Karşılığını Verir. Gridden Gelen Değer Boşsa Boş Döner.
    ''' (TR Karakterleri Sql_Server ile Eşleşir !)
    ''' (Kaynak = DT.DefaultView)
    ''' </summary>
    Public Function NULATW(DT As DataTable, Satir As Long, Alan As String) As String
        Dim Deger = DT.DefaultView(Satir)(Alan)

        If Not DevExpressFonksiyonlari.GridDegerBosMu(Deger) Then
            Return SqlTurkceyeCevir(Deger)
        Else
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' NULATDR = NULA + TR DR = Data Row
    ''' İstenilen Kayıttaki İstenilen Alanın String Karşılığını Verir. Gridden Gelen Değer Boşsa Boş Döner.
    ''' (TR Karakterleri Sql_Server ile Eşleşir !)
    ''' (Kaynak = DR)
    ''' </summary>
    Public Function NULATDR(Dr As DataRow, Alan As String) As String
        Dim Deger = Dr(Alan)

        If Not DevExpressFonksiyonlari.GridDegerBosMu(Deger) Then
            Return SqlTurkceyeCevir(Deger)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' NULO = NULL AS OBJECT
    ''' İstenilen Kayıttaki İstenilen Alanın Object Karşılığını Verir.
    ''' (Varsayılan Kaynak = DT.Rows)
    ''' </summary>
    Public Function NULO(DT As DataTable, Satir As Long, Alan As String) As Object
        Return DT.Rows(Satir)(Alan)
    End Function
    ''' <summary>
    ''' NULO = NULL AS OBJECT
    ''' İstenilen Kayıttaki İstenilen Alana Object Değeri Atar.
    ''' (Varsayılan Kaynak = DT.Rows)
    ''' </summary>
    Public Sub NULO(DT As DataTable, Satir As Long, Alan As String, Deger As Object)
        DT.Rows(Satir)(Alan) = Deger
    End Sub
    ''' <summary>
    ''' NULOW = NULL AS OBJECT W = Window Row 
    ''' İstenilen Kayıttaki İstenilen Alanın Object Karşılığını Verir.
    ''' (Kaynak = DT.DefaultView)
    ''' </summary>
    Public Function NULOW(DT As DataTable, Satir As Long, Alan As String) As Object
        Return DT.DefaultView(Satir)(Alan)
    End Function
    ''' <summary>
    ''' NULOW = NULL AS OBJECT W = Window Row 
    ''' İstenilen Kayıttaki İstenilen Alana Object Değeri Atar.
    ''' (Kaynak = DT.DefaultView)
    ''' </summary>
    Public Sub NULOW(DT As DataTable, Satir As Long, Alan As String, Deger As Object)
        DT.DefaultView(Satir)(Alan) = Deger
    End Sub
    ''' <summary>
    ''' NULODR = NULL AS OBJECT DR = Data Row
    ''' İstenilen Kayıttaki İstenilen Alanın Object Karşılığını Verir.
    ''' (Kaynak = DR)
    ''' </summary>
    Public Function NULODR(Dr As DataRow, Alan As String) As Object
        Return Dr(Alan)
    End Function
    ''' <summary>
    ''' NULODR = NULL AS OBJECT DR = Data Row
    ''' İstenilen Kayıttaki İstenilen Alana Object Değeri Atar.
    ''' (Kaynak = DR)
    ''' </summary>
    Public Sub NULODR(Dr As DataRow, Alan As String, Deger As Object)
        Dr(Alan) = Deger
    End Sub

    ''' <summary>
    ''' NULI = NULL AS INTEGER
    ''' İstenilen Kayıttaki İstenilen Alanın Integer Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' (Varsayılan Kaynak = DT.Rows)
    ''' </summary>
    Public Function NULI(DT As DataTable, Satir As Long, Alan As String) As Integer
        Try
            Return DT.Rows(Satir)(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULI = NULL AS INTEGER
    ''' İstenilen Kayıttaki İstenilen Alana Integer Değeri Atar. 
    ''' (Varsayılan Kaynak = DT.Rows)
    ''' </summary>
    Public Sub NULI(DT As DataTable, Satir As Long, Alan As String, Deger As Integer)
        DT.Rows(Satir)(Alan) = Deger
    End Sub
    ''' <summary>
    ''' NULI = NULL AS INTEGER
    ''' İstenilen Kayıttaki İstenilen Alanın Integer Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' (Kaynak = DT.DefaultView)
    ''' </summary>
    Public Function NULIW(DT As Object, Satir As Long, Alan As String) As Integer
        Try
            Return DT.DefaultView(Satir)(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULI = NULL AS INTEGER
    ''' İstenilen Kayıttaki İstenilen Alana Integer Değeri Atar.
    ''' (Kaynak = DT.DefaultView)
    ''' </summary>
    Public Sub NULIW(DT As Object, Satir As Long, Alan As String, Deger As Integer)
        DT.DefaultView(Satir)(Alan) = Deger
    End Sub
    ''' <summary>
    ''' NULIDR = Integer Alan Sql_Tablodan Dr ile Satır Okunur İse Kullanılır.
    ''' İstenilen Kayıttaki İstenilen Alanın Integer Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' (Kaynak = DR)
    ''' </summary>
    Public Function NULIDR(Dr As DataRow, Alan As String) As Integer
        Try
            Return Dr(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULIDR = Integer Alan Sql_Tablodan Dr ile Satır Okunur İse Kullanılır.
    ''' İstenilen Kayıttaki İstenilen Alana Integer Değeri Atar.
    ''' (Kaynak = DR)
    ''' </summary>
    Public Sub NULIDR(Dr As DataRow, Alan As String, Deger As Integer)
        Dr(Alan) = Deger
    End Sub

    ''' <summary>
    ''' NULD = NULL AS DOUBLE
    ''' İstenilen Kayıttaki İstenilen Alanın Double Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' (Varsayılan Kaynak = DT.Rows)
    ''' </summary>
    Public Function NULD(DT As DataTable, Satir As Long, Alan As String) As Double
        Try
            Return DT.Rows(Satir)(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULD = NULL AS DOUBLE
    ''' İstenilen Kayıttaki İstenilen Alana Double Değeri Atar.
    ''' (Varsayılan Kaynak = DT.Rows)
    ''' </summary>
    Public Sub NULD(DT As DataTable, Satir As Long, Alan As String, Deger As Double)
        DT.Rows(Satir)(Alan) = Deger
    End Sub
    ''' <summary>
    ''' NULDW = NULL AS DOUBLE W = Window Row
    ''' İstenilen Kayıttaki İstenilen Alanın Double Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' (Kaynak = DT.DefaultView)
    ''' </summary>
    Public Function NULDW(DT As Object, Satir As Long, Alan As String) As Double
        Try
            Return DT.DefaultView(Satir)(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULDW = NULL AS DOUBLE W = Window Row
    ''' İstenilen Kayıttaki İstenilen Alana Double Değeri Atar.
    ''' (Kaynak = DT.DefaultView)
    ''' </summary>
    Public Sub NULDW(DT As Object, Satir As Long, Alan As String, Deger As Double)
        DT.DefaultView(Satir)(Alan) = Deger
    End Sub
    ''' <summary>
    ''' NULDDR = NULL AS DOUBLE DR = Data Row 
    ''' İstenilen Kayıttaki İstenilen Alanın Double Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' (Kaynak = DR)
    ''' </summary>
    Public Function NULDDR(Dr As DataRow, Alan As String) As Double
        Try
            Return Dr(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULDDR = NULL AS DOUBLE DR = Data Row 
    ''' İstenilen Kayıttaki İstenilen Alana Double Değeri Atar.
    ''' (Kaynak = DR)
    ''' </summary>
    Public Sub NULDDR(Dr As DataRow, Alan As String, Deger As Double)
        Dr(Alan) = Deger
    End Sub

    ''' <summary>
    ''' NULN = NULL AS LONG
    ''' İstenilen Kayıttaki İstenilen Alanın Long Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' (Kaynak = DT.Rows)
    ''' </summary>
    Public Function NULN(DT As DataTable, Satir As Long, Alan As String) As Long
        Try
            Return DT.Rows(Satir)(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULN = NULL AS LONG
    ''' İstenilen Kayıttaki İstenilen Alana Long Değeri Atar. 
    ''' (Kaynak = DT.Rows)
    ''' </summary>
    Public Sub NULN(DT As DataTable, Satir As Long, Alan As String, Deger As Long)
        DT.Rows(Satir)(Alan) = Deger
    End Sub
    ''' <summary>
    ''' NULN = NULL AS LONG
    ''' İstenilen Kayıttaki İstenilen Alanın Long Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' ( Kaynak = DT.DefaultView)
    ''' </summary>
    Public Function NULNW(DT As DataTable, Satir As Long, Alan As String) As Long
        Try
            Return DT.DefaultView(Satir)(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULN = NULL AS LONG
    ''' İstenilen Kayıttaki İstenilen Alana Long Değeri Atar.
    ''' ( Kaynak = DT.DefaultView )
    ''' </summary>
    Public Sub NULNW(DT As DataTable, Satir As Long, Alan As String, Deger As Long)
        DT.DefaultView(Satir)(Alan) = Deger
    End Sub
    ''' <summary>
    ''' NULNDR = NULL AS LONG DR = DataRow
    ''' İstenilen Kayıttaki İstenilen Alanın Long Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' ( Kaynak = DR )
    ''' </summary>
    Public Function NULNDR(Dr As DataRow, Alan As String) As Long
        Try
            Return Dr(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULN = NULL AS LONG
    ''' İstenilen Kayıttaki İstenilen Alana Long Değeri Atar.
    ''' ( Kaynak = DR )
    ''' </summary>
    Public Sub NULNDR(Dr As DataRow, Alan As String, Deger As Long)
        Dr(Alan) = Deger
    End Sub

    ''' <summary>
    ''' NULT = NULL AS DATETIME
    ''' İstenilen Kayıttaki İstenilen Alanın Datetime Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' ( Kaynak = DT.Rows)
    ''' </summary>
    Public Function NULT(DT As DataTable, Satir As Long, Alan As String) As Date
        Try
            Return DT.Rows(Satir)(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULT = NULL AS DATETIME
    ''' İstenilen Kayıttaki İstenilen Alana Datetime Değeri Atar.
    ''' ( Kaynak = DT.Rows )
    ''' </summary>
    Public Sub NULT(DT As DataTable, Satir As Long, Alan As String, Deger As Date)
        DT.Rows(Satir)(Alan) = Deger
    End Sub
    ''' <summary>
    ''' NULTW = NULL AS DATETIME TW = DateTimeWindow
    ''' İstenilen Kayıttaki İstenilen Alanın Datetime Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' ( Kaynak = DT.DefaultView)
    ''' </summary>
    Public Function NULTW(DT As DataTable, Satir As Long, Alan As String) As Date
        Try
            Return DT.DefaultView(Satir)(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULTW = NULL AS DATETIME TW = DateTimeWindow
    ''' İstenilen Kayıttaki İstenilen Alana Datetime Değeri Atar.
    ''' ( Kaynak = DT.DefaultView )
    ''' </summary>
    Public Sub NULTW(DT As DataTable, Satir As Long, Alan As String, Deger As Date)
        DT.DefaultView(Satir)(Alan) = Deger
    End Sub
    ''' <summary>
    ''' NULTDR = NULL AS DATETIME TDR = DateTimeDataRow
    ''' İstenilen Kayıttaki İstenilen Alanın Datetime Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' ( Kaynak = DR )
    ''' </summary>
    Public Function NULTDR(Dr As DataRow, Alan As String) As Date
        Try
            Return Dr(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULTDR = NULL AS DATETIME TDR = DateTimeDataRow
    ''' İstenilen Kayıttaki İstenilen Alana Datetime Değeri Atar.
    ''' ( Kaynak = DR )
    ''' </summary>
    Public Sub NULTDR(Dr As DataRow, Alan As String, Deger As Date)
        Dr(Alan) = Deger
    End Sub

    ''' <summary>
    ''' NULBY = NULL AS BYTE
    ''' İstenilen Kayıttaki İstenilen Alanın Byte Dizisi Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' ( Kaynak = DT.Rows)
    ''' </summary>
    Public Function NULBY(DT As DataTable, Satir As Long, Alan As String) As Byte()
        Try
            Return DT.Rows(Satir)(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULBY = NULL AS BYTE
    ''' İstenilen Kayıttaki İstenilen Alana Byte Dizisi Değeri Atar.
    ''' ( Kaynak = DT.Rows )
    ''' </summary>
    Public Sub NULBY(DT As DataTable, Satir As Long, Alan As String, Deger() As Byte)
        DT.Rows(Satir)(Alan) = Deger
    End Sub
    ''' <summary>
    ''' NULBYW = NULL AS BYTE BW = ByteWindow
    ''' İstenilen Kayıttaki İstenilen Alanın Byte Dizisi Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' ( Kaynak = DT.DefaultView)
    ''' </summary>
    Public Function NULBYW(DT As DataTable, Satir As Long, Alan As String) As Byte()
        Try
            Return DT.DefaultView(Satir)(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULBYW = NULL AS BYTE BW = ByteWindow
    ''' İstenilen Kayıttaki İstenilen Alana Byte Dizisi Değeri Atar.
    ''' ( Kaynak = DT.DefaultView )
    ''' </summary>
    Public Sub NULBYW(DT As DataTable, Satir As Long, Alan As String, Deger() As Byte)
        DT.DefaultView(Satir)(Alan) = Deger
    End Sub
    ''' <summary>
    ''' NULBYDR = NULL AS BYTE BDR = ByteDataRow
    ''' İstenilen Kayıttaki İstenilen Alanın Byte Dizisi Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' ( Kaynak = DR )
    ''' </summary>
    Public Function NULBYDR(Dr As DataRow, Alan As String) As Byte()
        Try
            Return Dr(Alan)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULBYDR = NULL AS BYTE TBYDR = ByteDataRow
    ''' İstenilen Kayıttaki İstenilen Alana Byte Dizisi Değeri Atar.
    ''' ( Kaynak = DR )
    ''' </summary>
    Public Sub NULBYDR(Dr As DataRow, Alan As String, Deger() As Byte)
        Dr(Alan) = Deger
    End Sub

    ''' <summary>
    ''' NULR = NULL AS IMAGE
    ''' İstenilen Kayıttaki İstenilen Alanın Image Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' ( Kaynak = DT.Rows)
    ''' </summary>
    Public Function NULR(DT As DataTable, Satir As Long, Alan As String) As Image
        Try
            Return ImageIslem.ByteToImage(NULBY(DT, Satir, Alan))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULR = NULL AS IMAGE
    ''' İstenilen Kayıttaki İstenilen Alana Image Değeri Atar.
    ''' ( Kaynak = DT.Rows )
    ''' </summary>
    Public Sub NULR(DT As DataTable, Satir As Long, Alan As String, Deger As Image)
        DT.Rows(Satir)(Alan) = Deger
    End Sub
    ''' <summary>
    ''' NULRW = NULL AS IMAGE RW = ImageWindow
    ''' İstenilen Kayıttaki İstenilen Alanın Image Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' ( Kaynak = DT.DefaultView)
    ''' </summary>
    Public Function NULRW(DT As DataTable, Satir As Long, Alan As String) As Image
        Try
            Return ImageIslem.ByteToImage(NULBYW(DT, Satir, Alan))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULRW = NULL AS IMAGE RW = ImageWindow
    ''' İstenilen Kayıttaki İstenilen Alana Image Değeri Atar.
    ''' ( Kaynak = DT.DefaultView )
    ''' </summary>
    Public Sub NULRW(DT As DataTable, Satir As Long, Alan As String, Deger As Image)
        DT.DefaultView(Satir)(Alan) = Deger
    End Sub
    ''' <summary>
    ''' NULRDR = NULL AS IMAGE RDR = ImageDataRow
    ''' İstenilen Kayıttaki İstenilen Alanın Image Karşılığını Verir. (Hata Olursa Boş Döner)
    ''' ( Kaynak = DR )
    ''' </summary>
    Public Function NULRDR(Dr As DataRow, Alan As String) As Image
        Try
            Return ImageIslem.ByteToImage(NULBYDR(Dr, Alan))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' NULRDR = NULL AS IMAGE RDR = ImageDataRow
    ''' İstenilen Kayıttaki İstenilen Alana Image Değeri Atar.
    ''' ( Kaynak = DR )
    ''' </summary>
    Public Sub NULRDR(Dr As DataRow, Alan As String, Deger As Image)
        Dr(Alan) = Deger
    End Sub


    ''' <summary>
    ''' Güvenli Sql İçin Stringler Kodu Yazılmadan Önce Döndürülür. (Üzerinde ' Varsa Düzeltir)
    ''' </summary>
    ''' <returns>Örnek: Deger = '''' ise Çıktı = '''''' olur. 
    ''' Deger Null ise ya da Boş ise Nulla Döner</returns>
    Public Function SqlGuvenlik(Deger As String) As String
        If Deger Is Nothing Then
            Return "NULL"
        Else
            Deger = Deger.Replace("'", "''")
            If Deger = Nothing OrElse Deger = "" Then
                Deger = "NULL"
            Else
                Deger = "'" & Deger & "'"
            End If
            Return Deger
        End If
    End Function

    ''' <summary>
    ''' String Birşey Geliyor ise Kullanılabilir.
    ''' Güvenli Sql İçin Stringler Kodu Yazılmadan Önce Döndürülür. (Üzerinde ' Varsa Düzeltir)
    ''' Deger Null ise ya da Boş ise Nulla Döner. Değer Olduğu Gibi Dönderilir. (Noktalama, vs...)
    ''' (Çağrılış N'Değer' olacak şeklindedir.)
    ''' </summary>
    ''' <returns>Örnek: Değer = Merhaba Canım Ne Yaptın'ın Sonu
    ''' Çıktı = N'Merhaba Canım Ne Yaptın''ın Sonu'</returns>
    Public Function SqlGuvenlikStr(Obj As Object) As String
        If DevExpressFonksiyonlari.GridDegerBosMu(Obj) Then
            Return "NULL"
        Else
            Dim DegerTemp = Sql.SqlGuvenlik(Obj)

            If StrEqual(DegerTemp, "NULL", StringComparison.CurrentCultureIgnoreCase) Then
                Return DegerTemp
            Else
                Return "N" & DegerTemp
            End If
        End If
    End Function

    ''' <summary>
    ''' Güvenli Sql Üzerinde N'Değer' Olacak Şekilde String Oluşturur, Netsis Sunucularda Uygun Çevrimleri Yapar. İlerde Kullanılması Önerilir.
    ''' </summary>
    Public Function SqlGuvenlikStrN(Obj As Object) As String
        If DevExpressFonksiyonlari.GridDegerBosMu(Obj) Then
            Return "NULL"
        Else
            Dim DegerTemp = Sql.SqlGuvenlik(Obj)

            If RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Netsis Then
                DegerTemp = Replace(DegerTemp, "ı", "ý")
                DegerTemp = Replace(DegerTemp, "İ", "Ý")
                DegerTemp = Replace(DegerTemp, "ğ", "ð")
                DegerTemp = Replace(DegerTemp, "Ğ", "Ð")
                DegerTemp = Replace(DegerTemp, "ş", "þ")
                DegerTemp = Replace(DegerTemp, "Ş", "Þ")
            End If

            If StrEqual(DegerTemp, "NULL", StringComparison.CurrentCultureIgnoreCase) Then
                Return DegerTemp
            Else
                Return "N" & DegerTemp
            End If
        End If
    End Function

    ''' <summary>
    ''' Double Birşey Geliyor ise Kullanılabilir. Double Türü İçin Noktayı Virgüle Çevirir.
    ''' Deger Eğer Sayı Değilse Null Döner.
    ''' Örnek Kullanım: .SqlString & "KDVTutari = " & Sql.SqlGuvenlikDbl(txtKdvTutari.Text) & "," & .SqlString
    ''' </summary>
    Public Function SqlGuvenlikDbl(Deger As Object, Optional SifirNull As Boolean = False) As String
        If DevExpressFonksiyonlari.GridDegerBosMu(Deger) OrElse Not IsNumeric(Deger) Then
            Return "NULL"
        ElseIf SifirNull AndAlso CDbl(Deger) = 0 Then
            Return "NULL"
        Else
            Return Replace(Deger, ",", ".")
        End If
    End Function

    ''' <summary>
    ''' Integer Birşey Geliyor İse Kullanılabilir.
    ''' Deger Eğer Sayı Değilse Null Döner.
    ''' </summary>
    Public Function SqlGuvenlikInt(Deger As Object, Optional SifirNull As Boolean = False) As String
        If DevExpressFonksiyonlari.GridDegerBosMu(Deger) OrElse Not IsNumeric(Deger) Then
            Return "NULL"
        ElseIf SifirNull AndAlso CInt(Deger) = 0 Then
            Return "NULL"
        Else
            ' The whole number is written, so "12,7" (a Turkish decimal) gives 13 and no comma
            ' reaches the statement.
            Return CLng(Deger)
        End If
    End Function

    ''' <summary>
    ''' Tarih Birşey Geliyor İse Kullanılabilir. (Dönüş Formatı: CONVERT(DATETIME, '25.03.2014', 104))
    ''' Eğer Tarih Değil İse Null Döner.
    ''' </summary>
    Public Function SqlGuvenlikTarih(Deger As Object) As String
        If DevExpressFonksiyonlari.GridDegerBosMu(Deger) OrElse Not IsDate(Deger) Then
            Return "NULL"
        Else
            Return "CONVERT(DATETIME, '" & CDate(Deger).ToString("dd.MM.yyyy") & "', 104)"
        End If
    End Function

    ''' <summary>
    ''' Tarih Birşey Geliyor İse Kullanılabilir. (Dönüş Formatı: CONVERT(DATETIME, '25.03.2014 20:15:30:521', 104))
    ''' Eğer Tarih Değil İse Null Döner.
    ''' </summary>
    Public Function SqlGuvenlikTarihUzun(Deger As Object) As String
        If DevExpressFonksiyonlari.GridDegerBosMu(Deger) OrElse Not IsDate(Deger) Then
            Return "NULL"
        Else
            Return "CONVERT(DATETIME, '" & CDate(Deger).ToString("dd.MM.yyyy HH:mm:ss:fff") & "', 104)"
        End If
    End Function

    ''' <summary>
    ''' Sql Server'dan gelen Latin1_General_CI_AS Codepage'ini Varsayılan Dil Seçeneğine Dönüştürür.
    ''' </summary>
    Public Function SqlTurkceyeCevir(Str As String)
        If String.IsNullOrEmpty(Str) Then
            Return String.Empty
        Else
            Return System.Text.Encoding.Default.GetString(System.Text.Encoding.GetEncoding(1252).GetBytes(Str))
        End If
    End Function

    ''' <summary>
    ''' Sql Server'dan gelen Latin1_General_CI_AS Codepage'ini Varsayılan Karakter Çevir. (SLOW !)
    ''' Bu Fonksiyonu String Alanlarda kullanın. NULAT Dahil Edilmemiştir !
    ''' </summary>
    Public Function sqlTurkceyeCevirDt(dt As DataTable) As DataTable
        If dt Is Nothing Then Return dt

        'Performans İçin.
        Dim Deger As String = String.Empty
        Dim Bas As Date = Date.Now
        Dim StrSutunSayisi As Integer = 0

        'Listeye Alınca Performans Artıyor.
        Dim ListeStrSutunlar As New List(Of DataColumn)

        'Tüm Sütünları Dolaş, Sadece DataType'i String İse Listeye Al.
        For Each col As DataColumn In dt.Columns
            If col.DataType Is GetType(String) Then
                ListeStrSutunlar.Add(col)
                StrSutunSayisi += 1
            End If
        Next

        'Eğer Listede Alan Var ise işlem yap.
        If ListeStrSutunlar.Count > 0 Then
            'Satırlar ile Seferde Dön.
            For i As Integer = 0 To dt.Rows.Count - 1
                'Tüm String Alanlarda Dönüşümü Yap.
                For Each col As DataColumn In ListeStrSutunlar
                    If Not DevExpressFonksiyonlari.degerBosMu(dt.Rows(i)(col.ColumnName)) Then
                        Deger = CStr(dt.Rows(i)(col.ColumnName))

                        Deger = Replace(Deger, "ý", "ı")
                        Deger = Replace(Deger, "Ý", "İ")
                        Deger = Replace(Deger, "ð", "ğ")
                        Deger = Replace(Deger, "Ð", "Ğ")
                        Deger = Replace(Deger, "þ", "ş")
                        Deger = Replace(Deger, "Þ", "Ş")

                        dt.Rows(i)(col.ColumnName) = Deger
                    End If
                Next
            Next
        End If

        'Performans Kaybına Müdahale Et.
        Dim Fark As TimeSpan = Date.Now - Bas
        If Fark.TotalSeconds > 5 Then
            NetLog.Uyari("Türkçe karakter çevrim işlemi performans kaybına neden oldu !" & vbNewLine & "Toplam Kayıt Sayısı: " & dt.Rows.Count.ToString("N0") & vbNewLine & "Sütun Sayısı: " & StrSutunSayisi.ToString("N0"), Bas)
        End If

        Return dt
    End Function

    ''' <summary>
    ''' sqlTurkceyeCevirDt Fonksiyonu Sql Server'dan gelen Latin1_General_CI_AS Codepage'ini Varsayılan Dil Seçeneğine Dönüştürür. 
    ''' Bu Fonksiyon Varsayılan Dil Seçeneğinden Sql Server Codepage'ine Karakter Çevirir.
    ''' (Fast)
    ''' Bu Fonksiyon Yalnızca Ters İşlem Yapmak İsteyenler İçin Yazılmıştır.
    ''' </summary>
    Public Function sqlTurkceyeCevirTers(deger As String) As String
        If DevExpressFonksiyonlari.degerBosMu(deger) Then Return String.Empty
        If RegeditIslemleri.EntegrasyonTipi <> Enums.EntegrasyonTipi.Netsis Then Return deger

        deger = Replace(deger, "ı", "ý")
        deger = Replace(deger, "İ", "Ý")
        deger = Replace(deger, "ğ", "ð")
        deger = Replace(deger, "Ğ", "Ð")
        deger = Replace(deger, "ş", "þ")
        deger = Replace(deger, "Ş", "Þ")

        Return deger
    End Function

    ''' <summary>
    ''' Linq'dan ListView'a, Pivot Table'a, TreeList'e verilebilecek DataTable Kaynağı Oluşturur.
    ''' </summary>
    Public Function LinqToDt(Deger As IEnumerable(Of Object)) As DataTable
        If Deger.Count = 0 Then Return Nothing

        Dim dstPropertis As System.Reflection.PropertyInfo() = Deger(0).GetType().GetProperties()
        Dim dstGridSource As New DataTable()
        Dim Satir As DataRow
        For Each property_ As System.Reflection.PropertyInfo In dstPropertis
            Dim propertyType As Type = property_.PropertyType

            If propertyType.IsGenericType AndAlso propertyType.GetGenericTypeDefinition() = GetType(Nullable(Of )) Then
                dstGridSource.Columns.Add(property_.Name, Nullable.GetUnderlyingType(propertyType))
            Else
                dstGridSource.Columns.Add(property_.Name, property_.PropertyType)
            End If
        Next
        'Verileri Çek Satır Ekle
        For Each itm As Object In Deger
            Satir = dstGridSource.Rows.Add()
            For i As Integer = 0 To dstGridSource.Columns.Count - 1
                Satir(i) = IIf(dstPropertis(i).GetValue(itm, Nothing) IsNot Nothing, dstPropertis(i).GetValue(itm, Nothing), DBNull.Value)
            Next
        Next
        dstGridSource.AcceptChanges()

        Return dstGridSource
    End Function

    ''' <summary>
    ''' SqlHatasiFirlat(Exception,Sorgu)
    ''' Sql Hataları Bu Sub'a Gönderildiğinde, 
    ''' NetLog'a Yazar,
    ''' Log Kullanılmıyorsa NetBox Gösterir.
    ''' </summary>
    Private Sub SqlHatasiFirlat(ex As Exception, SQ As String, NfBoxHata As Boolean, Exception As Boolean, Optional NetLogKullan As Boolean = True)
        If NetLogKullan Then
            NetLog.Sql(SQ)
            NetLog.Hata(ex)
        End If

        If NfBoxHata Then
            NfBox(ex.Message, "Hata: " & ex.Message & vbNewLine & vbNewLine & "Sql Sorgusu: " & vbNewLine & SQ)
        ElseIf Exception Then
            Throw New Exception(ex.Message)
        End If
    End Sub

    ''' <summary>
    ''' Sql_Tablo(SqlSorgu)
    ''' Bu Komut SQL Veri Tabanına bağlanır Sorguyu Çalıştırır Derhal Veri Tabanından Koparak Sonuçları Data Table Olarak Döndürür.
    ''' </summary>
    ''' <param name="SQ">Çalıştırılacak Veri Tabanı Sorgusu</param>
    ''' <param name="NfBoxHata">Default: True = Hataları NfBox'da Gösterir.</param>
    ''' <param name="Exception">Default: False = Hata Olursa Yukarı Fırlat</param>
    Public Function Sql_Tablo(SQ As String, Optional NfBoxHata As Boolean = True, Optional Exception As Boolean = False) As DataTable
        Ayarlar.AyarKontrol()

        Dim Baglanti As SqlClient.SqlConnection = New SqlClient.SqlConnection(BaglantiKodu)
        Dim Bas As Date = Date.Now

        Dim Ds As DataSet = New DataSet
        Dim sqlDa As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(SQ, Baglanti)

        If sqlDa.SelectCommand IsNot Nothing Then sqlDa.SelectCommand.CommandTimeout = CommandTimeOut
        If sqlDa.DeleteCommand IsNot Nothing Then sqlDa.DeleteCommand.CommandTimeout = CommandTimeOut
        If sqlDa.InsertCommand IsNot Nothing Then sqlDa.InsertCommand.CommandTimeout = CommandTimeOut
        If sqlDa.UpdateCommand IsNot Nothing Then sqlDa.UpdateCommand.CommandTimeout = CommandTimeOut


        Dim Ret As DataTable = Nothing

        Try
            Try
                'DataTable Doldurur Ve Bağlantı Kapatılır.
                Baglanti.Open()
                sqlDa.Fill(Ds)

                'Gelen Değer Null ise Boş Bir DataTable Döndürecek.
                If RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Netsis Then
                    Ret = sqlTurkceyeCevirDt(Ds.Tables(0))
                Else
                    Ret = Ds.Tables(0)
                End If
            Catch ex As Exception
                Throw ex
            Finally
                Baglanti.Close()
                Baglanti.Dispose()
                Baglanti = Nothing

                NetLog.Sql(SQ, Bas)
            End Try
        Catch ex As Exception
            SqlHatasiFirlat(ex, SQ, NfBoxHata, Exception, True)
            Return Nothing
        End Try

        Return Ret
    End Function

    ''' <summary>
    ''' Çok Sorgu Olan Durumlarda Kullanılabilir. Transaction Kullanilmaz.
    ''' </summary>
    ''' <param name="SQ">Çalıştırılacak Veri Tabanı Sorgusu</param>
    ''' <param name="NfBoxHata">Default: True = Hataları NfBox'da Gösterir.</param>
    ''' <param name="Exception">Default: False = Hata Olursa Yukarı Fırlat</param>
    Public Function Sql_TabloListe(SQ As String, Optional NfBoxHata As Boolean = True, Optional Exception As Boolean = False) As List(Of DataTable)
        Ayarlar.AyarKontrol()

        Dim Baglanti As SqlClient.SqlConnection = New SqlClient.SqlConnection(BaglantiKodu)
        Dim Bas As Date = Date.Now

        Dim Ds As DataSet = New DataSet
        Dim sqlDa As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(SQ, Baglanti)

        If sqlDa.SelectCommand IsNot Nothing Then sqlDa.SelectCommand.CommandTimeout = CommandTimeOut
        If sqlDa.DeleteCommand IsNot Nothing Then sqlDa.DeleteCommand.CommandTimeout = CommandTimeOut
        If sqlDa.InsertCommand IsNot Nothing Then sqlDa.InsertCommand.CommandTimeout = CommandTimeOut
        If sqlDa.UpdateCommand IsNot Nothing Then sqlDa.UpdateCommand.CommandTimeout = CommandTimeOut

        Try
            Try
                'DataTable Doldurur Ve Bağlantı Kapatılır.
                Baglanti.Open()
                sqlDa.Fill(Ds)

                Dim Ret As New List(Of DataTable)

                For i As Integer = 0 To Ds.Tables.Count - 1
                    Dim DtNow As DataTable

                    'Gelen Değer Null ise Boş Bir DataTable Döndürecek.
                    If RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Netsis Then
                        DtNow = sqlTurkceyeCevirDt(Ds.Tables(i))
                    Else
                        DtNow = Ds.Tables(i)
                    End If

                    Ret.Add(DtNow)
                Next

                Return Ret
            Catch ex As Exception
                Throw ex
            Finally
                Baglanti.Close()
                Baglanti.Dispose()
                Baglanti = Nothing

                NetLog.Sql(SQ, Bas)
            End Try
        Catch ex As Exception
            SqlHatasiFirlat(ex, SQ, NfBoxHata, Exception, True)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sql_Kos(SqlSorgu)
    ''' Bu Komut SQL Veri Tabanına bağlanır Komutu Çalıştırır Derhal Veri Tabanından Koparak Sonucu Döndürür.
    ''' </summary>
    ''' <param name="SQL">Çalıştırılacak Veri Tabanı Sorgusu</param>
    ''' <param name="NfBoxHata">Default: True = Hataları NfBox'da Gösterir.</param>
    ''' <param name="Exception">Default: False = Hata Olursa Yukarı Fırlat</param>
    Public Function Sql_Kos(SQL As String, Optional NfBoxHata As Boolean = True, Optional Exception As Boolean = False) As Boolean
        Ayarlar.AyarKontrol()

        'Bağlantı ve Komut oluştur.
        Dim Baglanti As SqlClient.SqlConnection = New SqlClient.SqlConnection(BaglantiKodu)
        Dim Bas As Date = Date.Now

        Dim Sc As SqlClient.SqlCommand = New SqlClient.SqlCommand(SQL, Baglanti)
        Sc.CommandTimeout = CommandTimeOut

        'SQL Komutunu Çalıştır.
        Dim Ret As Boolean = False

        Try
            Try
                Baglanti.Open()
                Sc.ExecuteNonQuery()
                Ret = True
            Catch ex As Exception
                Ret = False
                Throw ex
            Finally
                Baglanti.Close()
                Baglanti.Dispose()
                Baglanti = Nothing

                NetLog.Sql(SQL, Bas)
            End Try
        Catch ex As Exception
            SqlHatasiFirlat(ex, SQL, NfBoxHata, Exception, True)
            Ret = False
        End Try

        Return Ret
    End Function

    ''' <summary>
    ''' Sql_KosID(SqlSorgu)
    ''' Bu Komut SQL Veri Tabanına bağlanır Komutu Çalıştırır Derhal Veri Tabanından Koparak Sonucu Döndürür.
    ''' Insert Komutları için Kullanılır.
    ''' </summary>
    ''' <param name="SQL">Çalıştırılacak Veri Tabanı Sorgusu</param>
    ''' <param name="NfBoxHata">Default: True = Hataları NfBox'da Gösterir.</param>
    ''' <param name="Exception">Default: False = Hata Olursa Yukarı Fırlat</param>
    Public Function Sql_KosID(SQL As String, Optional NfBoxHata As Boolean = True, Optional Exception As Boolean = False) As String
        Ayarlar.AyarKontrol()

        'Bağlantı ve Komut oluştur.
        Dim Baglanti As SqlClient.SqlConnection = New SqlClient.SqlConnection(BaglantiKodu)
        Dim Bas As Date = Date.Now

        SQL = SQL & "; SELECT SCOPE_IDENTITY()"

        Dim Sc As SqlClient.SqlCommand = New SqlClient.SqlCommand(SQL, Baglanti)
        Sc.CommandTimeout = CommandTimeOut

        'SQL Komutunu Çalıştır.
        Dim Ret As String = String.Empty

        Try
            Try
                Baglanti.Open()
                Ret = Sc.ExecuteScalar.ToString
            Catch ex As Exception
                Throw ex
            Finally
                Baglanti.Close()
                Baglanti.Dispose()
                Baglanti = Nothing

                NetLog.Sql(SQL, Bas)
            End Try
        Catch ex As Exception
            SqlHatasiFirlat(ex, SQL, NfBoxHata, Exception, True)
            Ret = String.Empty
        End Try

        Return Ret
    End Function

    ''' <summary>
    ''' Bir Veri Tabanından Bir Kayıt Bulup Sutün Değerini Döndürür.
    ''' </summary>
    ''' <param name="Tablo">Veri Tabanı Tablo Adı</param>
    ''' <param name="Galan">Kayıt Aranan Sütun Adı</param>
    ''' <param name="Calan">Döndürülecek Sütun Adı</param>
    ''' <param name="Sorgu">Sorgulanacak Kayıt'ın Galan Sütunundaki Değeri</param>
    ''' <param name="Exception">Default: False = Hata Olursa Yukarı Fırlat</param>
    Public Function Vt_Bilgi(Tablo As String, Galan As String, Calan As String, Sorgu As String, Optional NfBoxHata As Boolean = True, Optional Exception As Boolean = False) As String
        Ayarlar.AyarKontrol()

        Dim Baglanti As SqlClient.SqlConnection = New SqlClient.SqlConnection(BaglantiKodu)
        Dim Bas As Date = Date.Now

        Dim Sq As String = String.Empty
        Dim Dr As SqlClient.SqlDataReader = Nothing
        Dim Deger As String = String.Empty

        'Sorguyu Oluştur.
        Sq = ""
        Sq = "SELECT " & Galan & ", " & Calan
        Sq = Sq & " FROM " & Tablo
        Sq = Sq & " WHERE " & Galan & " = '" & Replace(Sorgu, "'", "''") & "'"

        Try
            Try
                'Sqldatareader Aç, Command Başlat.
                Baglanti.Open()

                Dr = New SqlClient.SqlCommand(Sq, Baglanti) With {.CommandTimeout = CommandTimeOut}.ExecuteReader

                'Satır Eğer Varsa %99 Gelecektir.
                'Fakat; REAL - Primary Key Aynı Anda Value="" olarakta gelebilir. Bunun İşlem Yapılmadan Denetlenmesi Lazım.
                If Dr.Read Then
                    Deger = Trim(Dr.Item(1).ToString)
                Else
                    Deger = String.Empty
                End If
            Catch ex As Exception
                Throw ex
            Finally
                'DataReader'a Close Eklenmelidir.
                If Dr IsNot Nothing Then Dr.Close()
                Dr = Nothing
                Baglanti.Close()
                Baglanti.Dispose()
                Baglanti = Nothing

                NetLog.Sql(Sq, Bas)
            End Try
        Catch ex As Exception
            SqlHatasiFirlat(ex, Sq, NfBoxHata, Exception, True)
            Return String.Empty
        End Try

        Return Deger
    End Function

    ''' <summary>
    ''' Bir Veri Tabanından Bir Kayıt Bulup Sutün Değerini Döndürür.
    ''' </summary>
    ''' <param name="Tablo">Veri Tabanı Tablo Adı</param>
    ''' <param name="Calan">Döndürülecek Sütun Adı</param>
    ''' <param name="Sorgu">Sorgulanacak Kayıt'ın Galan Sütunundaki Değeri</param>
    ''' <param name="Exception">Default: False = Hata Olursa Yukarı Fırlat</param>
    Public Function Vt_Bilgi(Tablo As String, Calan As String, Sorgu As String, Optional NfBoxHata As Boolean = True, Optional Exception As Boolean = False) As String
        Ayarlar.AyarKontrol()

        Dim Baglanti As SqlClient.SqlConnection = New SqlClient.SqlConnection(BaglantiKodu)
        Dim Bas As Date = Date.Now

        Dim Sq As String = String.Empty
        Dim Dr As SqlClient.SqlDataReader = Nothing
        Dim Deger As String = String.Empty

        'Sorguyu Oluştur.
        Sq = ""
        Sq = "SELECT " & Calan
        Sq = Sq & " FROM " & Tablo
        Sq = Sq & " " & Sorgu

        Try
            Try
                'Sqldatareader Aç, Command Başlat.
                Baglanti.Open()

                Dr = New SqlClient.SqlCommand(Sq, Baglanti) With {.CommandTimeout = CommandTimeOut}.ExecuteReader

                'Satır Eğer Varsa %99 Gelecektir.
                'Fakat; REAL - Primary Key Aynı Anda Value="" olarakta gelebilir. Bunun İşlem Yapılmadan Denetlenmesi Lazım.
                If Dr.Read Then
                    Deger = Trim(Dr.Item(0).ToString)
                Else
                    Deger = String.Empty
                End If
            Catch ex As Exception
                Throw ex
            Finally
                'DataReader'a Close Eklenmelidir.
                If Dr IsNot Nothing Then Dr.Close()
                Dr = Nothing
                Baglanti.Close()
                Baglanti.Dispose()
                Baglanti = Nothing

                NetLog.Sql(Sq, Bas)
            End Try
        Catch ex As Exception
            SqlHatasiFirlat(ex, Sq, NfBoxHata, Exception, True)
            Return String.Empty
        End Try

        Return Deger
    End Function

    ''' <summary>
    ''' Veri Tabanına Transactionlu Sorgu Çalıştırır.
    ''' </summary>
    Public Function Sql_Kos_Tran(SQ As String, Optional NfBoxHata As Boolean = False, Optional Exception As Boolean = True) As Boolean
        Ayarlar.AyarKontrol()

        Return Sql_Kos_TranListe(New List(Of String) From {SQ}, NfBoxHata, Exception)
    End Function

    ''' <summary>
    ''' Veri Tabanına Transactionlu Sorgu Çalıştırır.
    ''' Birden Fazla Sorgu Çalıştırmak İstendiğinde Kullanılmasına Yöneliktir.
    ''' </summary>
    ''' <param name="ListeSQ">Çalıştırılacak Veri Tabanı Sorgusu Listesi</param>
    ''' <param name="NfBoxHata">Default: False = Hataları NfBox'da Gösterir.</param>
    ''' <param name="Exception">Default: True = Hata Olursa Yukarı Fırlat</param>
    Public Function Sql_Kos_TranListe(ListeSQ As List(Of String), Optional NfBoxHata As Boolean = False, Optional Exception As Boolean = True) As Boolean
        Ayarlar.AyarKontrol()

        If ListeSQ.Count = 0 Then Throw New Exception("Sorgu listesi boş olamaz !")

        'Bağlantı ve Komut oluştur.
        Dim Sql As New Sql.SqlIslemleri()
        Dim Hata As Exception = Nothing
        Dim SOR As String = String.Empty

        Sql.ExceptionHata = True
        Sql.NfBoxHata = False
        Sql.TransactionBaslat()

        Try
            'Sql Komutunu Çalıştır.
            For i As Integer = 0 To ListeSQ.Count - 1
                SOR = ListeSQ(i)
                Sql.Sql_Kos(SOR)
            Next

            Sql.TransactionBitir()
        Catch ex As Exception
            Sql.TransactionGeriAl()
            Hata = ex
        Finally
            Sql.Close()
            Sql.Dispose()
        End Try

        'Sql Exception Kısmı.
        If Hata Is Nothing Then
            Return True
        Else
            If Exception Then Throw Hata
            If NfBoxHata Then NfBox("Sorgu çalıştırılırken bir hata oluştu !", "Hata: " & Hata.Message & vbNewLine & vbNewLine & "Sorgu: " & SOR)

            Return False
        End If
    End Function

    ''' <summary>
    ''' Sql Sorgularını Birden Fazla Yapacaksanız Detaylı Sql İşlemleri İçin Kullanın.
    ''' BaglantiKodu Eşitlenince BaglantiKodu Farklı Farklı Yöntemler İle Otomatik Atanabilir.
    ''' </summary>
    Public Class SqlIslemleri
        Private Baglanti As SqlClient.SqlConnection = Nothing
        Private SqlCom As SqlClient.SqlCommand = Nothing

        Public Property Parametreler As New List(Of SqlClient.SqlParameter)
        Public Property TransactionAutoRollBack As Boolean = True
        Public Property NetLogKullan As Boolean = True
        Private _BaglantiKodu As String = Nothing

        Private Property BaglantiKodu() As String
            Get
                If String.IsNullOrEmpty(_BaglantiKodu) Then _BaglantiKodu = Sql.BaglantiKodu

                Return _BaglantiKodu
            End Get
            Set(value As String)
                _BaglantiKodu = value
            End Set
        End Property

        Private _NfBoxHata As Boolean = True

        Public Property NfBoxHata() As Boolean
            Get
                Return _NfBoxHata
            End Get
            Set(value As Boolean)
                _NfBoxHata = value
                If value = True Then _ExceptionHata = False
            End Set
        End Property

        Private _ExceptionHata As Boolean = False

        Public Property ExceptionHata() As Boolean
            Get
                Return _ExceptionHata
            End Get
            Set(value As Boolean)
                _ExceptionHata = value
                If value = True Then _NfBoxHata = False
            End Set
        End Property

        Public Sub New(Optional _Sunucu As String = Nothing, Optional _VtAdi As String = Nothing, Optional _KullaniciAdi As String = Nothing, Optional _Parola As String = Nothing, Optional AyarlardanAl As Boolean = True)
            Ayarlar.AyarKontrol()

            If String.IsNullOrEmpty(_Sunucu) Then _Sunucu = RegeditIslemleri.ServerIp
            If String.IsNullOrEmpty(_VtAdi) Then _VtAdi = RegeditIslemleri.ServerVeriTabani
            If String.IsNullOrEmpty(_KullaniciAdi) Then _KullaniciAdi = RegeditIslemleri.ServerKullaniciAdi
            If String.IsNullOrEmpty(_Parola) Then _Parola = RegeditIslemleri.ServerParola

            If String.IsNullOrEmpty(_KullaniciAdi) Then
                If Not String.IsNullOrEmpty(_Sunucu) AndAlso Not String.IsNullOrEmpty(_VtAdi) Then
                    _BaglantiKodu = Sql.YeniSqlBaglantiCumlesiWindows(_Sunucu, _VtAdi)
                End If
            ElseIf Not String.IsNullOrEmpty(_Sunucu) AndAlso Not String.IsNullOrEmpty(_VtAdi) AndAlso Not String.IsNullOrEmpty(_KullaniciAdi) AndAlso Not String.IsNullOrEmpty(_Parola) Then
                _BaglantiKodu = Sql.YeniSqlBaglantiCumlesi(_Sunucu, _VtAdi, _KullaniciAdi, _Parola)
            End If
        End Sub

        Public Sub Open()
            Ayarlar.AyarKontrol()

            If Baglanti Is Nothing Then
                Baglanti = New SqlClient.SqlConnection(BaglantiKodu)
            End If
            ' Close leaves the connection object in place, so a closed one is opened again.
            If Baglanti.State = ConnectionState.Closed Then Baglanti.Open()

            If SqlCom Is Nothing Then
                SqlCom = New SqlClient.SqlCommand
                SqlCom.Connection = Baglanti
                SqlCom.CommandTimeout = Sql.CommandTimeOut
            End If
        End Sub

        Public Sub Close()
            If Baglanti Is Nothing OrElse Baglanti.State = ConnectionState.Closed Then Return

            'Eğer Commit Olmamışsa GeriAl.
            TransactionGeriAl()

            'Command'i Her Defasında Tazele. 
            'Sql Injection (Sql Komutu Birden Fazla Yerden Kullanılır) Olmaması İçin.
            If SqlCom IsNot Nothing Then
                ' The parameters are let go, so the next command after Open can take them.
                SqlCom.Parameters.Clear()
                SqlCom.Dispose()
                SqlCom = Nothing
            End If

            Baglanti.Close()
        End Sub

        Public Sub Dispose()
            If Baglanti Is Nothing Then Return

            Close()
            Baglanti.Dispose()
            Baglanti = Nothing
        End Sub

        Public Sub TransactionBaslat()
            Open()

            If SqlCom.Transaction Is Nothing Then
                SqlCom.Transaction = Baglanti.BeginTransaction()
            Else
                Throw New Exception("Başlatılmış bir transaction mevcut ! Aynı anda iki transaction kullanımalaz.")
            End If
        End Sub

        Public Sub TransactionBitir()
            If SqlCom Is Nothing Then Return
            If SqlCom.Transaction Is Nothing Then Return

            'Save Et.
            SqlCom.Transaction.Commit()
        End Sub

        Public Sub TransactionGeriAl()
            If SqlCom Is Nothing Then Return
            If SqlCom.Transaction Is Nothing Then Return

            'Geri Al.
            SqlCom.Transaction.Rollback()
        End Sub

        Public Function Sql_Tablo(SQ As String) As DataTable
            Dim Ds As New DataSet
            Dim Bas As Date = Date.Now

            Try
                'DataTable Doldurur Ve Bağlantı Kapatılır.
                Open()
                ParametreleriYukle(SqlCom)

                SqlCom.CommandText = SQ

                Dim sqlDa As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(SqlCom)
                sqlDa.Fill(Ds)

                If NetLogKullan Then NetLog.Sql(SQ, Bas, BaglantiKodu, Parametreler)

                'Gelen Değer Null ise Boş Bir DataTable Döndürecek.
                If RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Netsis Then
                    Return sqlTurkceyeCevirDt(Ds.Tables(0))
                Else
                    Return Ds.Tables(0)
                End If
            Catch ex As Exception
                If TransactionAutoRollBack Then TransactionGeriAl()

                SqlHatasiFirlat(ex, SQ, NfBoxHata, ExceptionHata, NetLogKullan)
                Return Nothing
            End Try
        End Function

        Public Function Sql_TabloListe(SQ As String) As List(Of DataTable)
            Dim Ds As New DataSet
            Dim Bas As Date = Date.Now

            Try
                'DataTable Doldurur Ve Bağlantı Kapatılır.
                Open()
                ParametreleriYukle(SqlCom)

                SqlCom.CommandText = SQ

                Dim sqlDa As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(SqlCom)
                sqlDa.Fill(Ds)

                Dim Ret As New List(Of DataTable)

                For i As Integer = 0 To Ds.Tables.Count - 1
                    If RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Netsis Then
                        Ret.Add(sqlTurkceyeCevirDt(Ds.Tables(i)))
                    Else
                        Ret.Add(Ds.Tables(i))
                    End If
                Next

                If NetLogKullan Then NetLog.Sql(SQ, Bas, BaglantiKodu, Parametreler)

                Return Ret
            Catch ex As Exception
                If TransactionAutoRollBack Then TransactionGeriAl()

                SqlHatasiFirlat(ex, SQ, NfBoxHata, ExceptionHata, NetLogKullan)
                Return Nothing
            End Try
        End Function

        Public Function Sql_Kos(SQL As String) As Boolean
            Dim Bas As Date = Date.Now

            Try
                Open()
                ParametreleriYukle(SqlCom)

                'SQL Komutunu Çalıştır.
                SqlCom.CommandText = SQL
                SqlCom.ExecuteNonQuery()

                If NetLogKullan Then NetLog.Sql(SQL, Bas, BaglantiKodu, Parametreler)
                Return True
            Catch ex As Exception
                If TransactionAutoRollBack Then TransactionGeriAl()

                SqlHatasiFirlat(ex, SQL, NfBoxHata, ExceptionHata, NetLogKullan)
                Return False
            End Try
        End Function

        Public Function Sql_KosID(SQL As String) As Integer
            Dim Bas As Date = Date.Now
            SQL = SQL & "; SELECT SCOPE_IDENTITY()"

            Try
                Open()
                ParametreleriYukle(SqlCom)

                'SQL Komutunu Çalıştır.
                SqlCom.CommandText = SQL
                Dim Sonuc = SqlCom.ExecuteScalar.ToString

                If NetLogKullan Then NetLog.Sql(SQL, Bas, BaglantiKodu, Parametreler)

                If Sonuc = "" Then Return Nothing
                Return CInt(Sonuc)
            Catch ex As Exception
                If TransactionAutoRollBack Then TransactionGeriAl()

                SqlHatasiFirlat(ex, SQL, NfBoxHata, ExceptionHata, NetLogKullan)
                Return -1
            End Try
        End Function

        Public Function Vt_Bilgi(Tablo As String, Galan As String, Calan As String, Sorgu As String) As String
            Dim Bas As Date = Date.Now

            Dim Sq As String = ""
            Dim Dr As SqlClient.SqlDataReader = Nothing

            Sq = "SELECT " & Galan & ", " & Calan & vbNewLine
            Sq = Sq & "FROM " & Tablo & vbNewLine
            Sq = Sq & "WHERE " & Galan & " = " & Sql.SqlGuvenlikStr(Sorgu)

            Try
                'Sqldatareader Aç, Command Başlat.
                Open()
                ParametreleriYukle(SqlCom)

                SqlCom.CommandText = Sq

                'Satır Eğer Varsa %99 Gelecektir.
                'Fakat; REAL - Primary Key Aynı Anda Value="" olarakta gelebilir. Bunun İşlem Yapılmadan Denetlenmesi Lazım.
                Dr = SqlCom.ExecuteReader

                If Dr.Read Then
                    Vt_Bilgi = Trim(Dr.Item(1).ToString)
                Else
                    Vt_Bilgi = Nothing
                End If

                'DataReader'a Close Eklenmelidir.
                Dr.Close()

                If NetLogKullan Then NetLog.Sql(Sq, Bas, BaglantiKodu, Parametreler)
            Catch ex As Exception
                If Dr IsNot Nothing Then Dr.Close()
                If TransactionAutoRollBack Then TransactionGeriAl()

                SqlHatasiFirlat(ex, Sq, NfBoxHata, ExceptionHata, NetLogKullan)
                Return Nothing
            End Try
        End Function

        Public Function Vt_Bilgi(Tablo As String, Calan As String, Sorgu As String) As String
            Dim Bas As Date = Date.Now

            Dim Sq As String = ""
            Dim Dr As SqlClient.SqlDataReader = Nothing

            Sq = "SELECT " & Calan
            Sq = Sq & " FROM " & Tablo
            Sq = Sq & " " & Sorgu

            Try
                'Sqldatareader Aç, Command Başlat.
                Open()
                ParametreleriYukle(SqlCom)

                SqlCom.CommandText = Sq

                'Satır Eğer Varsa %99 Gelecektir.
                'Fakat; REAL - Primary Key Aynı Anda Value="" olarakta gelebilir. Bunun İşlem Yapılmadan Denetlenmesi Lazım.
                Dr = SqlCom.ExecuteReader

                If Dr.Read Then
                    Vt_Bilgi = Trim(Dr.Item(0).ToString)
                Else
                    Vt_Bilgi = Nothing
                End If

                'DataReader'a Close Eklenmelidir.
                Dr.Close()

                If NetLogKullan Then NetLog.Sql(Sq, Bas, BaglantiKodu, Parametreler)
            Catch ex As Exception
                If Dr IsNot Nothing Then Dr.Close()
                If TransactionAutoRollBack Then TransactionGeriAl()

                SqlHatasiFirlat(ex, Sq, NfBoxHata, ExceptionHata, NetLogKullan)
                Return Nothing
            End Try
        End Function

        Public Sub ParametreEkle(ParametreAdi As String, Data As Object)
            Dim Parametre As New SqlClient.SqlParameter

            'Parametreyi Doldur.
            Parametre.ParameterName = ParametreAdi
            Parametre.Direction = ParameterDirection.InputOutput

            'İnceki 4000 Karakterden daha uzun metinler için NVARCHAR Kullanılmalıdır. + Null özelliği eklendi.
            If TypeOf Data Is String Then
                Parametre.SqlDbType = SqlDbType.NVarChar
                Parametre.Size = 4000

                'Null Girilmesini Engeller.
                If String.IsNullOrEmpty(CStr(Data)) Then
                    Parametre.Value = DBNull.Value
                Else
                    Parametre.Value = Data
                End If
            Else
                Parametre.Value = Data
            End If

            ParametreEkle(Parametre)
        End Sub
        Public Sub ParametreEkle(Parametre As SqlClient.SqlParameter)
            'Önce Aynı Ada Ait Tüm Parametreleri Sil. Daha Sonra Eklemek Gerekiyor.
            For i As Integer = Parametreler.Count - 1 To 0 Step -1
                If Parametreler(i).ParameterName = Parametre.ParameterName Then Parametreler.Remove(Parametreler(i))
            Next

            'Listeye Ekle.
            Parametreler.Add(Parametre)
        End Sub
        ''' <summary>
        ''' Parametre Adının Değerini Değiştir. Eğer Parametre Adı Yok İse Oluştur.
        ''' </summary>
        Default Public Property ParametreObj(ParametreAdi As String) As Object
            Get
                For i As Integer = 0 To Parametreler.Count - 1
                    If Parametreler(i).ParameterName = ParametreAdi Then Return Parametreler(i).Value
                Next

                Return Nothing
            End Get
            Set(value As Object)
                Dim KayitNo As Integer = -1

                'Eğer Varsa Kaydedilecek Kayıt Numarasını Bul
                For i As Integer = 0 To Parametreler.Count - 1
                    If Parametreler(i).ParameterName = ParametreAdi Then KayitNo = i
                Next

                'Eğer Kayıt Yok İse Yeni Ekle
                If KayitNo < 0 Then
                    ParametreEkle(ParametreAdi, value)
                Else 'Kayıt Var İse Değiştir.
                    Parametreler(KayitNo).Value = value
                End If
            End Set
        End Property

        Public Property Parametre(ParametreAdi As String) As SqlClient.SqlParameter
            Get
                For i As Integer = 0 To Parametreler.Count - 1
                    If Parametreler(i).ParameterName = ParametreAdi Then Return Parametreler(i)
                Next

                Return Nothing
            End Get
            Set(value As SqlClient.SqlParameter)
                Dim KayitNo As Integer = -1

                'Eğer Varsa Kaydedilecek Kayıt Numarasını Bul
                For i As Integer = 0 To Parametreler.Count - 1
                    If Parametreler(i).ParameterName = ParametreAdi Then KayitNo = i
                Next

                'Eğer Kayıt Yok İse Yeni Ekle
                If KayitNo < 0 Then
                    ParametreEkle(value)
                Else 'Kayıt Var İse Değiştir.
                    Parametreler(KayitNo) = value
                End If
            End Set
        End Property

        Public Sub ParametreleriTemizle()
            Parametreler.Clear()
        End Sub

        Private Sub ParametreleriYukle(Com As SqlClient.SqlCommand)
            If Com Is Nothing Then Return

            Dim AlanAdi As String = String.Empty

            Try
                For i As Integer = 0 To Parametreler.Count - 1
                    AlanAdi = Parametreler(i).ParameterName

                    'Eğer Yeni Listedeki Parametre Varsa Sil. Daha Sonra Ekle.
                    For t As Integer = Com.Parameters.Count - 1 To 0 Step -1
                        If Com.Parameters(t).ParameterName = Parametreler(i).ParameterName Then
                            Com.Parameters.Remove(Com.Parameters(t))
                        End If
                    Next

                    Com.Parameters.Add(Parametreler(i))
                Next
            Catch ex As Exception
                'Mesajı Göster.
                If String.IsNullOrEmpty(AlanAdi) Then
                    Throw New Exception("Parametreler yüklenirken bir hata oluştu !", ex)
                Else
                    Throw New Exception(AlanAdi & " parametresi yüklenirken bir hata oluştu !", ex)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Tabloya Alan Eklemesi Yapmak için Kullanılır.
        ''' Eklenecek Alan Tabloda Var Mı Diye Kontrol Edilir.
        ''' </summary>
        ''' <param name="TabloAdi">Alanın Ekleneceği Tablonun Adı</param>
        ''' <param name="AlanAdi">Eklenecek Alanın Adı</param>
        ''' <param name="VeriTipi">Eklenecek Alanın Veri Tipi</param>
        Public Shared Function SqlFieldEkle(TabloAdi As String, AlanAdi As String, VeriTipi As String) As String
            Return "IF NOT EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = " & Sql.SqlGuvenlikStr(TabloAdi) & " AND COLUMN_NAME = " & Sql.SqlGuvenlikStr(AlanAdi) & ") BEGIN ALTER TABLE " & TabloAdi & " ADD " & AlanAdi & " " & VeriTipi & " END"
        End Function

        ''' <summary>
        ''' Tablo Eklemeye Kullanılır.
        ''' Tablo Veri Tabanında Var İse UnChanged Sorgu Döndürür.
        ''' </summary>
        ''' <param name="TabloAdi">Oluşturulacak Tablonun Adı</param>
        ''' <param name="Sorgu">Tablo Yok ise Çalıştırılacak Sorgu</param>
        Public Shared Function SqlTabloEkle(TabloAdi As String, Sorgu As String) As String
            Dim Sq As String = String.Empty

            Sq = Sq & "DECLARE @SQ AS NVARCHAR(MAX)" & vbNewLine
            Sq = Sq & "SET @SQ = " & Sql.SqlGuvenlikStr(Sorgu) & vbNewLine & vbNewLine

            Sq = Sq & "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = " & Sql.SqlGuvenlikStr(TabloAdi) & ") BEGIN EXEC(@SQ) END"

            Return Sq
        End Function

        Private Shared Function SorguBaslangicKontrol(Sorgu As String, Baslangic As String) As Boolean
            Dim SorguTemp As String = String.Empty

            'Trimle
            SorguTemp = Replace(Sorgu, ControlChars.NullChar, String.Empty)
            SorguTemp = Replace(SorguTemp, ControlChars.Lf, String.Empty)
            SorguTemp = Replace(SorguTemp, ControlChars.Cr, String.Empty)
            SorguTemp = KarakterAl(Trim(Replace(SorguTemp, vbNewLine, String.Empty)), Baslangic.Length, Enums.KarakterAlSil.Bastan)

            'Baslangic ile Sorguyu Karşılaştır.
            If String.Compare(SorguTemp, Baslangic, True) = 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' View Eklemesini Kolaylaştırır. 
        ''' Fakat; Başına CREATE VIEW İşini otomatik yapmaz.
        ''' Hangi Sql Server İşleteim Sistemi Kullanırsa Kullansın View'ın 1. kelimesi = CREATE olmalıdır.
        ''' </summary>
        Public Shared Function SqlViewEkle(ViewAdi As String, Sorgu As String) As String
            'Sorgu Create ile Başlamıyorsa CREATE VIEW iste, İle Başlat. Değiştirmek için SqlViewEkleDegistir kullan
            If Not SorguBaslangicKontrol(Sorgu, "CREATE") Then
                Sorgu = "CREATE VIEW " & ViewAdi & " AS" & vbNewLine & Sorgu
            End If

            Dim Sq As String = String.Empty

            Sq = Sq & "DECLARE @SQ AS NVARCHAR(MAX)" & vbNewLine
            Sq = Sq & "SET @SQ = " & Sql.SqlGuvenlikStr(Sorgu) & vbNewLine & vbNewLine

            Sq = Sq & "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.VIEWS WHERE TABLE_NAME = " & Sql.SqlGuvenlikStr(ViewAdi) & ") BEGIN EXEC(@SQ) END"

            Return Sq
        End Function

        ''' <summary>
        ''' 1) View Yoksa Oluşturur.
        ''' 2) View Varsa Ve Başında Create Veya Alter Varsa 1. Kelimeyi Değiştirir.
        ''' 3) View Varsa, Create Veya Alter Yoksa, 1. Kelimeyi View İmi Yapar Ve ALTER Yazar.
        ''' </summary>
        Public Shared Function SqlViewEkleDegistir(ViewAdi As String, Sorgu As String) As String
            Dim Sq As String = String.Empty

            'Değişken Tanımla
            Sq = Sq & "DECLARE @SQ AS NVARCHAR(MAX)" & vbNewLine

            'Eğer Değişken Boş ise Boş Değer ile Başlat.
            Sq = Sq & "SET @SQ = ''" & vbNewLine

            'Sorgu Create veya Alter İle Başlıyorsa 1. kelimeyi Değiştir.
            If SorguBaslangicKontrol(Sorgu, "CREATE") OrElse SorguBaslangicKontrol(Sorgu, "ALTER") Then
                'Kaçıncı StringDen Sorguyu Değiştireceğini Bulmak İçin.
                Dim BaslangicIndex As Integer

                'ALTER 'dan Sonra Sorguyu Kes.
                If SorguBaslangicKontrol(Sorgu, "ALTER") Then
                    BaslangicIndex = Sorgu.IndexOf("ALTER", StringComparison.OrdinalIgnoreCase) + 5
                Else
                    BaslangicIndex = Sorgu.IndexOf("CREATE", StringComparison.OrdinalIgnoreCase) + 6
                End If

                'CREATE 'dan Sonra Sorguyu Kes.
                Sorgu = KarakterSil(Sorgu, BaslangicIndex, Enums.KarakterAlSil.Bastan)

                'Yukarıda Yazılanlara Göre CREATE VIEW AS Şuan (CREATE) Yazıyor. (BÖYLE OLMALI)
                'AS'dan Sonra Her Şey Sorgu Olarak Var.

                'İçerisinde (CREATE) Yazıyor Çünkü Varsayılan Sorgu Budur.
                Sq = Sq & "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.VIEWS WHERE TABLE_NAME = " & Sql.SqlGuvenlikStr(ViewAdi) & ")" & vbNewLine
                Sq = Sq & "BEGIN" & vbNewLine
                Sq = Sq & "SET @SQ = @SQ + 'CREATE'" & vbNewLine
                Sq = Sq & "END ELSE BEGIN" & vbNewLine
                Sq = Sq & "SET @SQ = @SQ + 'ALTER'" & vbNewLine
                Sq = Sq & "END" & vbNewLine
            Else
                'CREATE Değil ise VIEW Eklenecek. View if kontrolü İçin Ekliyor.
                Sq = Sq & "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.VIEWS WHERE TABLE_NAME = " & Sql.SqlGuvenlikStr(ViewAdi) & ")" & vbNewLine
                Sq = Sq & "BEGIN" & vbNewLine
                Sq = Sq & "SET @SQ = @SQ + 'CREATE'" & vbNewLine
                Sq = Sq & "END ELSE BEGIN" & vbNewLine
                Sq = Sq & "SET @SQ = @SQ + 'ALTER'" & vbNewLine
                Sq = Sq & "END" & vbNewLine

                'Sorgu Create 'ile Başlamıyor ise; Solisyona = [CREATE VIEW 'VIEW_ADI' AS (Diye Devam Et. Fakat; AS'dan Sonra CHAR(10) olmalı)
                'Çünkü Her 1. Kelimeden Sonra AS her zaman geliyor.
                Sq = Sq & "SET @SQ = @SQ + ' VIEW " & ViewAdi & " AS' + CHAR(10)" & vbNewLine
            End If

            'Her Ne İse Sorguyu Ekle Ve Çalıştır.
            Sq = Sq & "SET @SQ = @SQ + " & Sql.SqlGuvenlikStr(Sorgu) & vbNewLine & vbNewLine

            Sq = Sq & "EXEC(@SQ)"

            Return Sq
        End Function

        Public Shared Function SqlFunctionEkle(FonksiyonAdi As String, FonksiyonTipi As String, Sorgu As String) As String
            Dim Sq As String = String.Empty

            Sq = Sq & "DECLARE @SQ AS NVARCHAR(MAX)" & vbNewLine
            Sq = Sq & "SET @SQ = " & Sql.SqlGuvenlikStr(Sorgu) & vbNewLine & vbNewLine

            Sq = Sq & "IF NOT EXISTS (SELECT * FROM sys.objects WHERE name = " & Sql.SqlGuvenlikStr(FonksiyonAdi) & " AND type = " & Sql.SqlGuvenlikStr(FonksiyonTipi) & ") BEGIN EXEC(@SQ) END"

            Return Sq
        End Function

        Public Sub BaglantiKoduAyarla(BaglantiKodu As String)
            _BaglantiKodu = BaglantiKodu
        End Sub

        Public Class DBIslemleri

            Public Shared Function DbListesi() As List(Of ClsDatabase)
                Return DbListeGetir()
            End Function

            Public Shared Function DbListesi(Baglanti As SqlIslemleri) As List(Of ClsDatabase)
                Return DbListeGetir(Baglanti)
            End Function

            Private Shared Function DbListeGetir(Optional Baglanti As SqlIslemleri = Nothing) As List(Of ClsDatabase)
                Dim Listem As List(Of ClsDatabase) = New List(Of ClsDatabase)

                Dim Sq As String = String.Empty
                Sq = Sq & "SELECT database_id, name, create_date, compatibility_level, collation_name, user_access, user_access_desc, is_read_only, is_auto_close_on, is_auto_shrink_on, state, state_desc" & vbNewLine
                Sq = Sq & "FROM sys.databases" & vbNewLine
                Sq = Sq & "WHERE database_id > 4" & vbNewLine
                Sq = Sq & "ORDER BY name asc"

                'Veri Tabanı Satırlar Okunur. Bağlantı Kurulur.
                Dim Dt As DataTable

                If Baglanti Is Nothing Then
                    Dt = Sql.Sql_Tablo(Sq)
                Else
                    Dt = Baglanti.Sql_Tablo(Sq)
                End If

                If Dt Is Nothing OrElse Dt.Rows.Count <= 0 Then Return Listem

                For i As Integer = 0 To Dt.Rows.Count - 1
                    Dim VtNow As New ClsDatabase

                    VtNow.ID = NULI(Dt, i, "database_id")
                    VtNow.Name = NULA(Dt, i, "name")
                    VtNow.CreateDate = NULT(Dt, i, "create_date")
                    VtNow.CompLevel = NULI(Dt, i, "compatibility_level")
                    VtNow.Collation = NULA(Dt, i, "collation_name")
                    VtNow.AccMode = NULI(Dt, i, "user_access")
                    VtNow.AccModeDescription = NULA(Dt, i, "user_access_desc")
                    VtNow.IsReadOnly = NULI(Dt, i, "is_read_only") <> 0
                    VtNow.IsAutoCloseOn = NULI(Dt, i, "is_auto_close_on") <> 0
                    VtNow.IsAutoShrink = NULI(Dt, i, "is_auto_shrink_on") <> 0
                    VtNow.State = NULI(Dt, i, "state") <> 0
                    VtNow.StateDescription = NULA(Dt, i, "state_desc")

                    Listem.Add(VtNow)
                Next

                Return Listem
            End Function

            Public Class ClsDatabase
                Public Property ID As Integer
                Public Property Name As String
                Public Property CreateDate As Date
                Public Property CompLevel As Integer
                Public Property Collation As String
                Public Property AccMode As Integer
                Public Property AccModeDescription As String
                Public Property IsReadOnly As Boolean
                Public Property IsAutoCloseOn As Boolean
                Public Property IsAutoShrink As Boolean
                Public Property State As Boolean
                Public Property StateDescription As String
            End Class
        End Class
    End Class

    Public Class InsertUpdateSorgu
        Public Property Dt As DataTable = Nothing
        Public Property DtKayit As DataTable = Nothing
        Public Property DtGuncelle As DataTable = Nothing
        Public Property TabloAdi As String = String.Empty
        Public Property KayitYapanKul As Boolean = False
        Public Property KayitTarihi As Boolean = False
        Public Property DuzeltmeYapanKul As Boolean = False
        Public Property DuzeltmeTarihi As Boolean = False
        Public Property InsertOncesi As String = String.Empty
        Public Property InsertSonrasi As String = String.Empty
        Public Property UpdateOncesi As String = String.Empty
        Public Property UpdateSonrasi As String = String.Empty
        Public Property tabKullan As Boolean = True

        Public Sub New(_TabloAdi As String)
            YeniDt()
            TabloAdi = _TabloAdi
        End Sub
        Public Sub New(_TabloAdi As String, KayitBilgisi As Boolean)
            YeniDt()
            TabloAdi = _TabloAdi
            KayitYapanKul = KayitBilgisi
            KayitTarihi = KayitBilgisi
            DuzeltmeYapanKul = KayitBilgisi
            DuzeltmeTarihi = KayitBilgisi
        End Sub
        Public Sub New(_TabloAdi As String, _KayitYapanKul As Boolean, _KayitTarihi As Boolean)
            YeniDt()
            TabloAdi = _TabloAdi
            KayitYapanKul = _KayitYapanKul
            KayitTarihi = _KayitTarihi
        End Sub
        Public Sub New(_TabloAdi As String, _KayitYapanKul As Boolean, _KayitTarihi As Boolean, _DuzeltmeYapanKul As Boolean, _DuzeltmeTarihi As Boolean)
            YeniDt()
            TabloAdi = _TabloAdi
            KayitYapanKul = _KayitYapanKul
            KayitTarihi = _KayitTarihi
            DuzeltmeYapanKul = _DuzeltmeYapanKul
            DuzeltmeTarihi = _DuzeltmeTarihi
        End Sub

        Private Sub YeniDt()
            Ayarlar.AyarKontrol()

            Dt = New DataTable
            DtKayit = New DataTable
            DtGuncelle = New DataTable

            Dt.Columns.Add("ALAN")
            Dt.Columns.Add("DEGER")
            Dt.Columns.Add("KOSUL", GetType(Boolean))

            DtKayit.Columns.Add("ALAN")
            DtKayit.Columns.Add("DEGER")
            DtKayit.Columns.Add("KOSUL", GetType(Boolean))

            DtGuncelle.Columns.Add("ALAN")
            DtGuncelle.Columns.Add("DEGER")
            DtGuncelle.Columns.Add("KOSUL", GetType(Boolean))
        End Sub

        Public Sub Temizle()
            Dt.Rows.Clear()
            DtKayit.Rows.Clear()
            DtGuncelle.Rows.Clear()
            InsertOncesi = String.Empty
            InsertSonrasi = String.Empty
            UpdateOncesi = String.Empty
            UpdateSonrasi = String.Empty
        End Sub

        Public Sub AlanEkle(Alan As String, Deger As String)
            Me.AlanEkle(Alan, Deger, False)
        End Sub
        Public Sub AlanEkleKayit(Alan As String, Deger As String)
            Me.AlanEkleKayit(Alan, Deger, False)
        End Sub

        Public Sub AlanEkleGuncelle(Alan As String, Deger As String)
            Me.AlanEkleGuncelle(Alan, Deger, False)
        End Sub

        Public Sub AlanEkle(Alan As String, Deger As String, Kosul As Boolean)
            Dt.Rows.Add({Alan, Deger, Kosul})
        End Sub
        Public Sub AlanEkleKayit(Alan As String, Deger As String, Kosul As Boolean)
            DtKayit.Rows.Add({Alan, Deger, Kosul})
        End Sub

        Public Sub AlanEkleGuncelle(Alan As String, Deger As String, Kosul As Boolean)
            DtGuncelle.Rows.Add({Alan, Deger, Kosul})
        End Sub

        Public Sub KayitLogTut(_KayitYapanKul As Boolean, _KayitTarihi As Boolean, _DuzeltmeYapanKul As Boolean, _DuzeltmeTarihi As Boolean)
            KayitYapanKul = _KayitYapanKul
            KayitTarihi = _KayitTarihi
            DuzeltmeYapanKul = _DuzeltmeYapanKul
            DuzeltmeTarihi = _DuzeltmeTarihi
        End Sub

        Private Function KullaniciAdi() As String
            'Netsiste VarChar 12 Olduğu için - Bu bir yamadır.
            If RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Netsis Then
                Return KarakterAl(Ayarlar.KullaniciAdi, 12, Enums.KarakterAlSil.Bastan)
            Else
                Return Ayarlar.KullaniciAdi
            End If
        End Function

        Private Sub KayitYapanKontrol()
            Dim DevamEt As Boolean = True

            'Kayıt Yapan Kul Denetle.
            If KayitYapanKul Then
                For i As Integer = 0 To Dt.Rows.Count - 1
                    If NULA(Dt, i, "ALAN") = "KAYITYAPANKUL" Then
                        DevamEt = False
                    End If
                Next

                For i As Integer = 0 To DtKayit.Rows.Count - 1
                    If NULA(DtKayit, i, "ALAN") = "KAYITYAPANKUL" Then
                        DevamEt = False
                    End If
                Next
            Else
                DevamEt = False
            End If

            If DevamEt Then AlanEkleKayit("KAYITYAPANKUL", Sql.SqlGuvenlikStr(KullaniciAdi))


            'Kayıt Tarihi Denetle.
            DevamEt = True
            If KayitTarihi Then
                For i As Integer = 0 To Dt.Rows.Count - 1
                    If NULA(Dt, i, "ALAN") = "KAYITTARIHI" Then
                        DevamEt = False
                    End If
                Next

                For i As Integer = 0 To DtKayit.Rows.Count - 1
                    If NULA(DtKayit, i, "ALAN") = "KAYITTARIHI" Then
                        DevamEt = False
                    End If
                Next
            Else
                DevamEt = False
            End If

            If DevamEt Then AlanEkleKayit("KAYITTARIHI", "GETDATE()")

            'Düzeltme Yapan Denetle
            DevamEt = True
            If DuzeltmeYapanKul Then
                For i As Integer = 0 To Dt.Rows.Count - 1
                    If NULA(Dt, i, "ALAN") = "DUZELTMEYAPANKUL" Then
                        DevamEt = False
                    End If
                Next

                For i As Integer = 0 To DtGuncelle.Rows.Count - 1
                    If NULA(DtGuncelle, i, "ALAN") = "DUZELTMEYAPANKUL" Then
                        DevamEt = False
                    End If
                Next
            Else
                DevamEt = False
            End If

            If DevamEt Then AlanEkleGuncelle("DUZELTMEYAPANKUL", Sql.SqlGuvenlikStr(KullaniciAdi))


            'Düzeltme Tarihi Denetle.
            DevamEt = True
            If DuzeltmeTarihi Then
                For i As Integer = 0 To Dt.Rows.Count - 1
                    If NULA(Dt, i, "ALAN") = "DUZELTMETARIHI" Then
                        DevamEt = False
                    End If
                Next

                For i As Integer = 0 To DtGuncelle.Rows.Count - 1
                    If NULA(DtGuncelle, i, "ALAN") = "DUZELTMETARIHI" Then
                        DevamEt = False
                    End If
                Next
            Else
                DevamEt = False
            End If

            If DevamEt Then AlanEkleGuncelle("DUZELTMETARIHI", "GETDATE()")
        End Sub

        Public Function Insert() As String
            KayitYapanKontrol()

            If Dt.Rows.Count <= 0 AndAlso DtKayit.Rows.Count <= 0 Then Return String.Empty

            Dim Sq As String = Nothing

            If Not String.IsNullOrEmpty(InsertOncesi) Then _
                Sq = Sq & InsertOncesi & vbNewLine

            Sq = Sq & "INSERT INTO " & TabloAdi & " ("
            For i As Integer = 0 To Dt.Rows.Count - 1
                If i > 0 Then Sq = Sq & ", "

                Sq = Sq & NULA(Dt, i, "ALAN")
            Next

            If DtKayit.Rows.Count > 0 Then
                If Dt.Rows.Count > 0 Then Sq = Sq & ", "

                For i As Integer = 0 To DtKayit.Rows.Count - 1
                    If i > 0 Then Sq = Sq & ", "

                    Sq = Sq & NULA(DtKayit, i, "ALAN")
                Next
            End If

            Sq = Sq & ")" & vbNewLine
            Sq = Sq & "VALUES("

            For i As Integer = 0 To Dt.Rows.Count - 1
                If i > 0 Then Sq = Sq & ", "

                Sq = Sq & NULA(Dt, i, "DEGER")
            Next

            If DtKayit.Rows.Count > 0 Then
                If Dt.Rows.Count > 0 Then Sq = Sq & ", "

                For i As Integer = 0 To DtKayit.Rows.Count - 1
                    If i > 0 Then Sq = Sq & ", "

                    Sq = Sq & NULA(DtKayit, i, "DEGER")
                Next
            End If

            Sq = Sq & ")"

            'INSERT'den SONRA..
            If Not String.IsNullOrEmpty(InsertSonrasi) Then _
                Sq = Sq & vbNewLine & InsertSonrasi

            Return Sq
        End Function

        Public Function Update(Optional Kosul As String = "") As String
            KayitYapanKontrol()

            If Dt.Rows.Count <= 0 AndAlso DtGuncelle.Rows.Count <= 0 Then Return String.Empty

            Dim Sq As String = Nothing

            If Not String.IsNullOrEmpty(UpdateOncesi) Then _
                Sq = Sq & UpdateOncesi & vbNewLine

            Sq = Sq & "UPDATE " & TabloAdi & " SET "

            For i As Integer = 0 To Dt.Rows.Count - 1
                If i > 0 Then Sq = Sq & ", " & vbNewLine & "       "

                Sq = Sq & NULA(Dt, i, "ALAN") & " = " & NULA(Dt, i, "DEGER")
            Next


            If DtGuncelle.Rows.Count > 0 Then
                If Dt.Rows.Count > 0 Then Sq = Sq & ", " & vbNewLine & "       "
                For i As Integer = 0 To DtGuncelle.Rows.Count - 1
                    If i > 0 Then Sq = Sq & ", " & vbNewLine & "       "

                    Sq = Sq & NULA(DtGuncelle, i, "ALAN") & " = " & NULA(DtGuncelle, i, "DEGER")
                Next
            End If

            If String.IsNullOrEmpty(Kosul) Then Kosul = DataTableKosulGetir()
            If Not String.IsNullOrEmpty(Kosul) Then Sq = Sq & vbNewLine & Kosul
            If Not String.IsNullOrEmpty(UpdateSonrasi) Then Sq = Sq & vbNewLine & UpdateSonrasi

            Return Sq
        End Function

        Public Function Exists(Optional Kosul As String = "") As String
            If String.IsNullOrEmpty(Kosul) Then Kosul = DataTableKosulGetir()
            Dim Girinti As String = String.Empty

            If tabKullan Then Girinti = vbTab

            Return "IF EXISTS(SELECT * FROM " & TabloAdi & IIf(String.IsNullOrEmpty(Kosul), String.Empty, " ") & Kosul & ") BEGIN" & vbNewLine &
            Girinti & Replace(Update(Kosul), vbNewLine, vbNewLine & Girinti) & vbNewLine & "END ELSE BEGIN" & vbNewLine &
            Girinti & Replace(Insert, vbNewLine, vbNewLine & Girinti) & vbNewLine & "END"
        End Function

        Private Function DataTableKosulGetir() As String
            Dim Liste As New List(Of DataRow)

            For Each satir As DataRow In Dt.Rows
                If satir("KOSUL") IsNot Nothing AndAlso satir("KOSUL") IsNot DBNull.Value AndAlso satir("KOSUL") Then
                    Liste.Add(satir)
                End If
            Next

            For Each satir As DataRow In DtKayit.Rows
                If satir("KOSUL") IsNot Nothing AndAlso satir("KOSUL") IsNot DBNull.Value AndAlso satir("KOSUL") Then
                    Liste.Add(satir)
                End If
            Next

            For Each satir As DataRow In DtGuncelle.Rows
                If satir("KOSUL") IsNot Nothing AndAlso satir("KOSUL") IsNot DBNull.Value AndAlso satir("KOSUL") Then
                    Liste.Add(satir)
                End If
            Next

            If Liste.Count > 0 Then
                Dim Sq As String = "WHERE "

                For i As Integer = 0 To Liste.Count - 1
                    If i > 0 Then Sq = Sq & " AND "

                    Sq = Sq & NULADR(Liste(i), "ALAN") & " = " & NULADR(Liste(i), "DEGER")
                Next

                Return Sq
            Else
                Return String.Empty
            End If
        End Function
    End Class

End Module

' Bağlantı cümleleri, tek seferlik sorgular, SqlIslemleri, hücre erişimi, SQL değişmezleri ve Netsis
' çevrimleri, SQL metin kurucuları, veritabanı listesi, parametre tablosu; SQL Server yerine geçen sunucuya karşı.
Imports System.Data.SqlClient

''' <summary>
''' Integration tests that run against a live server through the shared settings loaded by Ortak.
''' Each test uses its own KOD prefix (J6, J7, J8 and so on) and clears it first, so tests do not
''' see each other's rows and can be rerun.
''' </summary>
Public Class SqlTests
    ''' <summary>
    ''' Shared, so the SQLTEST_CARI setup runs once per process even though xUnit creates a new
    ''' instance of the class for every test.
    ''' </summary>
    Private Shared Hazir As Boolean

    ''' <summary>
    ''' Settings and the registry-backed connection values are reloaded for every instance, but the
    ''' table check after them runs only until it succeeds once.
    ''' </summary>
    Public Sub New()
        Ortak.AyarlariYukle()
        ' Ev sahibi program gibi: SQL sunucusu, veritabanı, kullanıcı ve parola kayıt defterinde (değerler netwb.ayar'dan).
        Ortak.SqlHazirla()
        If Hazir Then Return
        ' The IF NOT EXISTS guard lets reruns keep the table. The two flags (no message box,
        ' throw) make a setup failure fail the test instead of opening a window.
        Sql_Kos("IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'SQLTEST_CARI') CREATE TABLE SQLTEST_CARI (ID INT IDENTITY(1,1) PRIMARY KEY, KOD NVARCHAR(20), AD NVARCHAR(50), TUTAR DECIMAL(18,2), TARIH DATETIME, RESIM VARBINARY(MAX)," &
                " KAYITYAPANKUL NVARCHAR(50), KAYITTARIHI DATETIME, DUZELTMEYAPANKUL NVARCHAR(50), DUZELTMETARIHI DATETIME)", False, True)
        ' Set only after the statement returns, so a failed create is retried by the next test's
        ' constructor.
        Hazir = True
    End Sub

    Private Shared Sub Temizle(Onek As String)
        ' Removes every row whose KOD starts with the prefix. The prefix is concatenated into the
        ' SQL, so callers pass only fixed test prefixes.
        Sql_Kos("DELETE FROM SQLTEST_CARI WHERE KOD LIKE N'" & Onek & "%'", False, True)
    End Sub

    Private Shared Function Sayi(Kosul As String) As Integer
        ' COUNT(*) always yields exactly one row, so Rows(0)(0) is safe. Kosul is pasted raw after
        ' WHERE.
        Return CInt(Sql_Tablo("SELECT COUNT(*) AS N FROM SQLTEST_CARI WHERE " & Kosul, False, True).Rows(0)(0))
    End Function

    ''' <summary>Açılacak NfBox'ı kapatır ve içindeki metinleri Metin'e yazar.</summary>
    Private Shared Sub NfBoxKapat(Metin As Text.StringBuilder)
        ' Must be called before the statement that shows the box, because the callback acts on the
        ' form handed to it.
        Ortak.AcilacakPencerede(Sub(f)
                                    ' Walks the form and every nested control with an explicit
                                    ' stack, depth first. The collected order does not follow the
                                    ' screen, so callers only check with Contains.
                                    Dim Yigin As New Stack(Of Control)({f})
                                    While Yigin.Count > 0
                                        Dim C = Yigin.Pop()
                                        Metin.Append(C.Text).Append(" "c)
                                        For Each A As Control In C.Controls : Yigin.Push(A) : Next
                                    End While
                                    ' The form is closed after all its text is gathered.
                                    f.Close()
                                End Sub)
    End Sub

    <Fact>
    Public Sub BaglantiCumlesiKayitDefterindenKurulur()
        ' Each accessor must return the same value that the settings file supplied as A2 to A5.
        Assert.Equal(Ortak.Ayar("A2"), Sql.SqlServer())
        Assert.Equal(Ortak.Ayar("A3"), SqlAnaVeriTabani())
        Assert.Equal(Ortak.Ayar("A4"), SqlKullaniciAdi())
        Assert.Equal(Ortak.Ayar("A5"), SqlParola())
        Dim Kod As String = Sql.BaglantiKodu
        ' The prefix fixes the key order: Data Source, Initial Catalog, User ID, Password, then
        ' Application Name. Only the start is compared because the application name varies.
        Assert.StartsWith("Data Source=" & Ortak.Ayar("A2") & ";Initial Catalog=" & Ortak.Ayar("A3") & ";User ID=" & Ortak.Ayar("A4") & ";Password=" & Ortak.Ayar("A5") & ";Application Name=", Kod)
        ' The connection string is parsed with SqlConnectionStringBuilder rather than sliced, so
        ' the application name is extracted regardless of what follows it.
        Dim Uygulama As String = New SqlConnectionStringBuilder(Kod).ApplicationName
        Assert.Contains("_" & Ayarlar.Kimlik & "_", Uygulama)
        ' APP_NAME() and DB_NAME() show that the server received the same application name and
        ' database as the built string.
        Dim Dt = Sql_Tablo("SELECT APP_NAME() AS UYG, DB_NAME() AS VT", False, True)
        Assert.Equal(Uygulama, NULA(Dt, 0, "UYG"))
        Assert.Equal(Ortak.Ayar("A3"), NULA(Dt, 0, "VT"))

        ' Kullanıcı adı yoksa Windows doğrulaması.
        Try
            ' Clearing the user name and setting BaglantiKodu to Nothing makes the next read
            ' rebuild the string, this time with integrated security.
            RegeditIslemleri.ServerKullaniciAdi = ""
            Sql.BaglantiKodu = Nothing
            ' The exact expected string has no User ID or Password, keeps the same application
            ' name, and ends with the ConnectionTimeOut value.
            Assert.Equal("Data Source=" & Ortak.Ayar("A2") & ";Initial Catalog=" & Ortak.Ayar("A3") & ";Integrated Security=SSPI;Application Name=" & Uygulama & ";Connection Timeout=" & ConnectionTimeOut, Sql.BaglantiKodu)
        Finally
            ' Restores the user name and drops the cached string again, so later tests rebuild the
            ' SQL-login form.
            RegeditIslemleri.ServerKullaniciAdi = Ortak.Ayar("A4")
            Sql.BaglantiKodu = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub YanlisGirisHataVerir()
        Try
            ' A correct server, database and user with a wrong password, so the failure comes from
            ' the login itself.
            Sql.BaglantiKodu = YeniSqlBaglantiCumlesi(Ortak.Ayar("A2"), Ortak.Ayar("A3"), Ortak.Ayar("A4"), "yanlis")
            ' With the throw flag the server's login error reaches the caller as an Exception, and
            ' its message keeps the server text.
            Dim Hata = Assert.Throws(Of Exception)(Sub() Sql_Tablo("SELECT 1 AS A", False, True))
            Assert.Contains("Login failed", Hata.Message)
            ' With both flags off the same failure is swallowed and Sql_Kos reports it only as
            ' False.
            Assert.False(Sql_Kos("SELECT 1", False, False))
            ' The instance class takes the connection parts directly and follows its own
            ' ExceptionHata flag rather than the shared BaglantiKodu.
            Dim S As New Sql.SqlIslemleri(Ortak.Ayar("A2"), Ortak.Ayar("A3"), Ortak.Ayar("A4"), "yanlis") With {.ExceptionHata = True}
            Assert.Contains("Login failed", Assert.Throws(Of Exception)(Sub() S.Sql_Tablo("SELECT 1 AS A")).Message)
        Finally
            Sql.BaglantiKodu = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub TekSeferlikSorgular()
        ' Clears earlier leftovers so the later counts and ordered lists are exact.
        Temizle("J6")
        Assert.True(Sql_Kos("INSERT INTO SQLTEST_CARI (KOD, AD) VALUES (N'J6A', N'Ayşe')"))
        ' Sql_KosID returns the new identity as a string, so it is compared with the ToString of
        ' the selected ID.
        Dim Id As String = Sql_KosID("INSERT INTO SQLTEST_CARI (KOD, AD) VALUES (N'J6B', N'Şükrü')")
        Assert.Equal(Sql_Tablo("SELECT ID FROM SQLTEST_CARI WHERE KOD = N'J6B'").Rows(0)(0).ToString, Id)
        ' Two statements in one batch give two tables in the list, in statement order.
        Dim Liste = Sql_TabloListe("SELECT AD FROM SQLTEST_CARI WHERE KOD = N'J6A'; SELECT KOD FROM SQLTEST_CARI WHERE KOD LIKE N'J6%' ORDER BY KOD")
        Assert.Equal(2, Liste.Count)
        Assert.Equal("Ayşe", NULA(Liste(0), 0, "AD"))
        Assert.Equal({"J6A", "J6B"}, Liste(1).Rows.Cast(Of DataRow).Select(Function(r) r("KOD").ToString))
        ' Four-argument form: finds the row where KOD equals the last argument and returns its AD.
        Assert.Equal("Şükrü", Vt_Bilgi("SQLTEST_CARI", "KOD", "AD", "J6B"))
        ' Three-argument form: the third argument is a full WHERE clause and KOD is returned.
        Assert.Equal("J6A", Vt_Bilgi("SQLTEST_CARI", "KOD", "WHERE AD = N'Ayşe' AND KOD LIKE N'J6%'"))
        ' No matching row gives an empty string, not Nothing.
        Assert.Equal("", Vt_Bilgi("SQLTEST_CARI", "KOD", "AD", "yok"))
        Assert.True(Sql_Kos_Tran("UPDATE SQLTEST_CARI SET AD = N'Veli' WHERE KOD = N'J6A'"))
        ' Both statements run in one transaction, so afterwards J6C exists and J6B is gone.
        Assert.True(Sql_Kos_TranListe(New List(Of String) From {"INSERT INTO SQLTEST_CARI (KOD) VALUES (N'J6C')", "DELETE FROM SQLTEST_CARI WHERE KOD = N'J6B'"}))
        Assert.Equal("Veli", Vt_Bilgi("SQLTEST_CARI", "KOD", "AD", "J6A"))
        Assert.Equal(2, Sayi("KOD IN (N'J6A', N'J6C')"))
        Assert.Equal(0, Sayi("KOD = N'J6B'"))
    End Sub

    <Fact>
    Public Sub HataBayraklari_NfBoxYaDaIstisna_ListeGeriAlinir()
        Temizle("HB")
        ' Refers to a table that never exists, so every call below fails on the server.
        Const Bozuk As String = "SELECT * FROM SQLTEST_OLMAYAN"
        ' Varsayılan: NfBox gösterilir, Nothing döner.
        Dim Metin As New Text.StringBuilder
        ' Registered before the failing call so the box it opens is read and closed.
        NfBoxKapat(Metin)
        Assert.Null(Sql_Tablo(Bozuk))
        Assert.Contains("SQLTEST_OLMAYAN", Metin.ToString)
        ' Exception: yukarı fırlatır; ikisi de kapalı: sessizce Nothing/False/"".
        Assert.Contains("SQLTEST_OLMAYAN", Assert.Throws(Of Exception)(Sub() Sql_TabloListe(Bozuk, False, True)).Message)
        Assert.Throws(Of Exception)(Sub() Sql_KosID("INSERT INTO SQLTEST_OLMAYAN (A) VALUES (1)", False, True))
        Assert.Null(Sql_Tablo(Bozuk, False, False))
        Assert.False(Sql_Kos(Bozuk, False, False))
        ' Silent mode returns the same empty string as a lookup that finds nothing.
        Assert.Equal("", Vt_Bilgi("SQLTEST_OLMAYAN", "A", "B", "x", False, False))

        ' Liste ya hep ya hiç: ikinci sorgu düşerse ilki geri alınır; varsayılan fırlatır, NfBox bayrağıyla gösterip False döner.
        Dim Liste As New List(Of String) From {"INSERT INTO SQLTEST_CARI (KOD) VALUES (N'HB1')", "INSERT INTO SQLTEST_OLMAYAN (A) VALUES (1)"}
        ' Unlike Sql_Tablo, the list runner throws by default.
        Assert.Throws(Of Exception)(Sub() Sql_Kos_TranListe(Liste))
        ' A count of zero shows the first insert was rolled back along with the failing one.
        Assert.Equal(0, Sayi("KOD = N'HB1'"))
        Metin.Clear()
        NfBoxKapat(Metin)
        ' With the box flag on and throw off, the list reports failure as False and the box
        ' carries a generic message.
        Assert.False(Sql_Kos_TranListe(Liste, True, False))
        Assert.Contains("Sorgu çalıştırılırken bir hata oluştu", Metin.ToString)
        Assert.Equal(0, Sayi("KOD = N'HB1'"))
        ' An empty list also throws rather than returning True.
        Assert.Throws(Of Exception)(Sub() Sql_Kos_TranListe(New List(Of String)))

        ' SqlIslemleri: bayraklar birbirini kapatır; NfBox bayrağıyla hata gösterilir.
        Dim S As New Sql.SqlIslemleri With {.ExceptionHata = True}
        Assert.False(S.NfBoxHata)
        Assert.Throws(Of Exception)(Sub() S.Sql_Kos(Bozuk))
        S.NfBoxHata = True
        Assert.False(S.ExceptionHata)
        Metin.Clear()
        NfBoxKapat(Metin)
        Assert.Null(S.Sql_Tablo(Bozuk))
        Assert.Contains("SQLTEST_OLMAYAN", Metin.ToString)
        S.Dispose()
    End Sub

    <Fact>
    Public Sub SqlIslemleri_ParametreVeTransaction()
        Temizle("J7")
        Dim S As New Sql.SqlIslemleri With {.ExceptionHata = True}
        ' Parameters can be added with ParametreEkle or through the default indexer. A value
        ' containing an apostrophe goes in as a parameter, so it needs no quote doubling.
        S.ParametreEkle("@KOD", "J7A")
        S("@AD") = "O'Neil"
        S.TransactionBaslat()
        Assert.True(S.Sql_Kos("INSERT INTO SQLTEST_CARI (KOD, AD) VALUES (@KOD, @AD)"))
        ' The lookup runs on the same connection and transaction, so it sees the uncommitted
        ' insert.
        Assert.Equal("O'Neil", S.Vt_Bilgi("SQLTEST_CARI", "KOD", "AD", "J7A"))
        S.TransactionGeriAl()
        ' Sayi uses the shared connection, so zero here proves the rollback.
        Assert.Equal(0, Sayi("KOD = N'J7A'"))

        S.TransactionBaslat()
        Dim Id As Integer = S.Sql_KosID("INSERT INTO SQLTEST_CARI (KOD, AD) VALUES (@KOD, @AD)")
        ' Changing only @KOD reuses the parameter list, so the second insert gets the same AD
        ' under KOD J7B.
        S("@KOD") = "J7B"
        S.Sql_Kos("INSERT INTO SQLTEST_CARI (KOD, AD) VALUES (@KOD, @AD)")
        S.TransactionBitir()
        ' After clearing, only @ID is present for the lookups that follow.
        S.ParametreleriTemizle()
        S.ParametreEkle("@ID", Id)
        Assert.Equal("J7A", S.Vt_Bilgi("SQLTEST_CARI", "KOD", "WHERE ID = @ID"))
        ' The single parameter set applies to every statement of the batch.
        Dim Liste = S.Sql_TabloListe("SELECT KOD FROM SQLTEST_CARI WHERE ID = @ID; SELECT COUNT(*) AS N FROM SQLTEST_CARI WHERE KOD LIKE N'J7%'")
        Assert.Equal("J7A", NULA(Liste(0), 0, "KOD"))
        Assert.Equal(2, NULI(Liste(1), 0, "N"))
        ' The parameters survive Close, and the next lookup still uses @ID.
        S.Close()
        ' Kapatılan bağlantı bir sonraki sorguda yeniden açılır.
        Assert.Equal("J7A", S.Vt_Bilgi("SQLTEST_CARI", "KOD", "WHERE ID = @ID"))
        S.Dispose()
        ' Kapatılınca kaydedilmemiş transaction geri alınır.
        S = New Sql.SqlIslemleri With {.ExceptionHata = True}
        S.TransactionBaslat()
        S.Sql_Kos("DELETE FROM SQLTEST_CARI WHERE KOD LIKE N'J7%'")
        S.Close()
        S.Dispose()
        ' Both J7 rows remain because the delete was never committed before Close.
        Assert.Equal(2, Sayi("KOD LIKE N'J7%'"))
    End Sub

    <Fact>
    Public Sub ParametreDegistirmeAyniKaydiBulur()
        Dim S As New Sql.SqlIslemleri
        Dim P As New SqlParameter("@ID", SqlDbType.Int)
        S.ParametreEkle(P)
        S.ParametreEkle("@AD", "x")
        ' Assigning through the indexer changes the value of the existing parameter object, so it
        ' keeps its Int SqlDbType.
        S("@ID") = 5
        Assert.Same(P, S.Parametre("@ID"))
        Assert.Equal(SqlDbType.Int, S.Parametre("@ID").SqlDbType)
        Assert.Equal(5, S("@ID"))
        Dim Yeni As New SqlParameter("@ID", 7)
        ' Replacing a parameter by name puts the new object at the old position (index 0) instead
        ' of adding one, so the count stays 2.
        S.Parametre("@ID") = Yeni
        Assert.Same(Yeni, S.Parametreler(0))
        Assert.Equal(2, S.Parametreler.Count)
    End Sub

    <Fact>
    Public Sub HucreErisimi()
        Temizle("J8")
        ' A 3 by 2 bitmap. Only its size is checked after the round trip through bytes and the
        ' database.
        Dim Resim As New Bitmap(3, 2)
        Dim S As New Sql.SqlIslemleri With {.ExceptionHata = True}
        S.ParametreEkle("@R", ImageIslem.ToByte(Resim))
        ' J8B gets only KOD, so its other columns are NULL and row 1 serves the null-handling
        ' checks.
        S.Sql_Kos("INSERT INTO SQLTEST_CARI (KOD, AD, TUTAR, TARIH, RESIM) VALUES (N'J8A', N'Ali', 12.5, CONVERT(DATETIME, '25.03.2014', 104), @R); INSERT INTO SQLTEST_CARI (KOD) VALUES (N'J8B')")
        S.Dispose()
        ' ORDER BY KOD puts J8A in row 0 and J8B in row 1.
        Dim Dt = Sql_Tablo("SELECT ID, KOD, AD, TUTAR, TARIH, RESIM FROM SQLTEST_CARI WHERE KOD LIKE N'J8%' ORDER BY KOD", False, True)
        Assert.Equal("Ali", NULA(Dt, 0, "AD"))
        Assert.Equal("Ali", NULAT(Dt, 0, "AD"))
        ' Each typed reader converts the cell: NULD to Double, NULN to Long, NULT to Date, NULR to
        ' an image, NULI to Integer.
        Assert.Equal(12.5, NULD(Dt, 0, "TUTAR"))
        Assert.Equal(CLng(Dt.Rows(0)("ID")), NULN(Dt, 0, "ID"))
        Assert.Equal(#3/25/2014#, NULT(Dt, 0, "TARIH"))
        Assert.Equal(New Size(3, 2), NULR(Dt, 0, "RESIM").Size)
        Assert.Equal(CInt(Dt.Rows(0)("ID")), NULI(Dt, 0, "ID"))
        ' NULO returns the stored cell object itself, which is why Assert.Same is used.
        Assert.Same(Dt.Rows(0)("KOD"), NULO(Dt, 0, "KOD"))
        ' NULL ve olmayan sütun hata vermez: Nothing / 0.
        Assert.Null(NULA(Dt, 1, "AD"))
        Assert.Equal("", NULAT(Dt, 1, "AD"))
        ' The column YOK does not exist, yet the reader returns 0 instead of throwing.
        Assert.Equal(0, NULI(Dt, 1, "YOK"))
        Assert.Equal(0.0, NULD(Dt, 1, "TUTAR"))
        Assert.Equal(Date.MinValue, NULT(Dt, 1, "TARIH"))
        Assert.Null(NULBY(Dt, 1, "RESIM"))
        Assert.Null(NULR(Dt, 1, "RESIM"))
        ' The anonymous type's Nullable Decimal property shows how LinqToDt turns Nothing into
        ' DBNull in a Decimal column.
        Dim Linq = LinqToDt(Dt.Rows.Cast(Of DataRow).Select(Function(r) New With {.Kod = r("KOD").ToString, .Tutar = If(r.IsNull("TUTAR"), CType(Nothing, Decimal?), CDec(r("TUTAR")))}))
        ' Columns follow the property declaration order.
        Assert.Equal({"Kod", "Tutar"}, Linq.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal(GetType(Decimal), Linq.Columns("Tutar").DataType)
        Assert.Equal({12.5D, DBNull.Value}, {Linq.Rows(0)("Tutar"), Linq.Rows(1)("Tutar")})
        ' W: DefaultView sırası; DR: satırdan.
        Dt.DefaultView.Sort = "KOD DESC"
        ' Under KOD DESC, view row 0 is J8B and view row 1 is J8A. The W readers index the view,
        ' while plain readers index Rows.
        Assert.Equal("J8B", NULAW(Dt, 0, "KOD"))
        Assert.Equal(12.5, NULDW(Dt, 1, "TUTAR"))
        Assert.Equal(#3/25/2014#, NULTW(Dt, 1, "TARIH"))
        Assert.NotNull(NULBYW(Dt, 1, "RESIM"))
        Assert.Equal("Ali", NULATDR(Dt.Rows(0), "AD"))
        ' Atayıcılar.
        NULA(Dt, 1, "AD", "Veli")
        NULD(Dt, 1, "TUTAR", 3.25)
        NULT(Dt, 1, "TARIH", #1/2/2020#)
        NULIDR(Dt.Rows(1), "ID", 99)
        ' ID 99 was written to Rows(1), which is J8B, and J8B is view row 0 under the descending
        ' sort, so NULIW reads 99.
        Assert.Equal(99, NULIW(Dt, 0, "ID"))
        ' View row 1 is J8A, so its KOD becomes J8X. J8A is still Rows(0), which NULA reads on the
        ' next line.
        NULAW(Dt, 1, "KOD", "J8X")
        Assert.Equal({"Veli", "J8X"}, {NULADR(Dt.Rows(1), "AD"), NULA(Dt, 0, "KOD")})
        Assert.Equal(3.25, NULDDR(Dt.Rows(1), "TUTAR"))
        Assert.Equal(#1/2/2020#, NULTDR(Dt.Rows(1), "TARIH"))
        ' An empty sequence yields Nothing rather than an empty table.
        Assert.Null(LinqToDt(New Object() {}))
    End Sub

    <Fact>
    Public Sub SqlDegismezleriVeNetsisCevrimi()
        Temizle("J9")
        ' Single quotes are doubled and the value is wrapped in quotes. Empty or Nothing input
        ' becomes the bare NULL keyword.
        Assert.Equal("'O''Neil'", SqlGuvenlik("O'Neil"))
        Assert.Equal("NULL", SqlGuvenlik(""))
        Assert.Equal("NULL", SqlGuvenlik(Nothing))
        Assert.Equal("N'O''Neil'", SqlGuvenlikStr("O'Neil"))
        Assert.Equal("NULL", SqlGuvenlikStr(DBNull.Value))
        ' A comma is taken as the decimal separator and written with a dot. Text that is not a
        ' number becomes NULL.
        Assert.Equal("12.5", SqlGuvenlikDbl("12,5"))
        Assert.Equal("NULL", SqlGuvenlikDbl("abc"))
        ' The second argument True turns a zero value into NULL.
        Assert.Equal("NULL", SqlGuvenlikDbl(0, True))
        Assert.Equal("7", SqlGuvenlikInt(7))
        Assert.Equal("NULL", SqlGuvenlikInt("0", True))
        ' A fractional input is rounded: 12,7 becomes 13.
        Assert.Equal("13", SqlGuvenlikInt("12,7"))
        ' Style 104 is SQL Server's dd.mm.yyyy format. The short form drops the time, while the
        ' long form keeps 24-hour time with milliseconds.
        Assert.Equal("CONVERT(DATETIME, '25.03.2014', 104)", SqlGuvenlikTarih(#3/25/2014 10:11:12 PM#))
        Assert.Equal("CONVERT(DATETIME, '25.03.2014 22:11:12:000', 104)", SqlGuvenlikTarihUzun(#3/25/2014 10:11:12 PM#))
        Assert.Equal("NULL", SqlGuvenlikTarih("tarih değil"))
        ' Değişmezler sunucuda yazılır ve aynen okunur.
        Sql_Kos("INSERT INTO SQLTEST_CARI (KOD, AD, TUTAR, TARIH, KAYITTARIHI) VALUES (" & SqlGuvenlikStr("J9A") & ", " & SqlGuvenlikStr("O'Neil") & ", " & SqlGuvenlikDbl("12,5") & ", " &
                SqlGuvenlikTarih(#3/25/2014#) & ", " & SqlGuvenlikTarihUzun(#3/25/2014 10:11:12 PM#) & ")", False, True)
        Dim Dt = Sql_Tablo("SELECT AD, TUTAR, TARIH, KAYITTARIHI FROM SQLTEST_CARI WHERE KOD = N'J9A'", False, True)
        Assert.Equal("O'Neil", NULA(Dt, 0, "AD"))
        Assert.Equal(12.5, NULD(Dt, 0, "TUTAR"))
        Assert.Equal(#3/25/2014#, NULT(Dt, 0, "TARIH"))
        Assert.Equal(#3/25/2014 10:11:12 PM#, NULT(Dt, 0, "KAYITTARIHI"))

        ' Mono'da Encoding.Default UTF-8: ASCII aynen kalır; cp1252 baytı varsayılan kod sayfasıyla okunur.
        Assert.Equal("", SqlTurkceyeCevir(Nothing))
        Assert.Equal("Kod 12", SqlTurkceyeCevir("Kod 12"))
        ' The expectation is computed through Encoding.Default instead of being written out, so it
        ' matches whatever the default code page decodes.
        Assert.Equal(Text.Encoding.Default.GetString({&HDD}), SqlTurkceyeCevir("Ý"))

        ' Saved so the Finally block can restore the global integration type for other tests.
        Dim Tip = RegeditIslemleri.EntegrasyonTipi
        Try
            ' Before the switch, the function is expected to return the text unchanged.
            Assert.Equal("ığş", sqlTurkceyeCevirTers("ığş"))
            RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Netsis
            ' After the switch, each of the six Turkish letters maps to one substitute character.
            Assert.Equal("ýðþÝÐÞ", sqlTurkceyeCevirTers("ığşİĞŞ"))
            ' SqlGuvenlikStrN applies the same mapping and then quotes the result with an N
            ' prefix.
            Assert.Equal("N'Ýþýk'", SqlGuvenlikStrN("Işık".Replace("I", "İ")))
            Sql_Kos("UPDATE SQLTEST_CARI SET AD = " & SqlGuvenlikStrN("İğneşı") & " WHERE KOD = N'J9A'", False, True)
            ' Sunucuda Netsis harfleriyle durur; Sql_Tablo Türkçeye çevirir.
            RegeditIslemleri.EntegrasyonTipi = Tip
            Assert.Equal("Ýðneþý", Vt_Bilgi("SQLTEST_CARI", "KOD", "AD", "J9A", False, True))
            RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Netsis
            ' Under the switched type, Sql_Tablo maps the stored characters back to Turkish
            ' letters.
            Assert.Equal("İğneşı", NULA(Sql_Tablo("SELECT AD FROM SQLTEST_CARI WHERE KOD = N'J9A'", False, True), 0, "AD"))
            Dim Dt2 As New DataTable
            Dt2.Columns.Add("A", GetType(String))
            Dt2.Columns.Add("B", GetType(Integer))
            Dt2.Rows.Add("þý", 1)
            Dt2.Rows.Add(DBNull.Value, 2)
            ' Converts string cells of the table in place and leaves DBNull cells as DBNull. The
            ' Integer column B is present in the table as well.
            sqlTurkceyeCevirDt(Dt2)
            Assert.Equal("şı", Dt2.Rows(0)("A"))
            Assert.Equal(DBNull.Value, Dt2.Rows(1)("A"))
        Finally
            RegeditIslemleri.EntegrasyonTipi = Tip
        End Try
    End Sub

    <Fact>
    Public Sub SqlMetinKuruculari()
        Temizle("J10")
        ' Removes objects left by an earlier run, so the first loop pass creates them and the
        ' second finds them.
        Sql_Kos("IF EXISTS (SELECT * FROM INFORMATION_SCHEMA.VIEWS WHERE TABLE_NAME = 'SQLTEST_VIEW') DROP VIEW SQLTEST_VIEW" & vbNewLine &
                "IF EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'SQLTEST_TABLO') DROP TABLE SQLTEST_TABLO" & vbNewLine &
                "IF EXISTS (SELECT * FROM sys.objects WHERE name = 'SQLTEST_PROC') DROP PROCEDURE SQLTEST_PROC", False, True)
        ' Each builder returns SQL text guarded by an existence check, so running it again must
        ' still return True without changing anything.
        For i As Integer = 1 To 2 ' ikinci kez: var olan dokunulmaz
            Assert.True(Sql_Kos_Tran(Sql.SqlIslemleri.SqlTabloEkle("SQLTEST_TABLO", "CREATE TABLE SQLTEST_TABLO (ID INT, AD NVARCHAR(20))")))
            Assert.True(Sql_Kos_Tran(Sql.SqlIslemleri.SqlFieldEkle("SQLTEST_TABLO", "TUTAR", "DECIMAL(18,2)")))
            Assert.True(Sql_Kos_Tran(Sql.SqlIslemleri.SqlViewEkle("SQLTEST_VIEW", "SELECT ID FROM SQLTEST_TABLO")))
            Assert.True(Sql_Kos_Tran(Sql.SqlIslemleri.SqlFunctionEkle("SQLTEST_PROC", "P", "CREATE PROCEDURE SQLTEST_PROC AS SELECT 1 AS A")))
        Next
        Sql_Kos("INSERT INTO SQLTEST_TABLO (ID, AD, TUTAR) VALUES (1, N'Bir', 2.5)", False, True)
        ' The view created by the loop exposes only ID.
        Assert.Equal({"ID"}, Sql_Tablo("SELECT * FROM SQLTEST_VIEW", False, True).Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        ' Değiştir: CREATE ile verilen ve yalın SELECT, var olan görünümü ALTER eder.
        Assert.True(Sql_Kos_Tran(Sql.SqlIslemleri.SqlViewEkleDegistir("SQLTEST_VIEW", "CREATE VIEW SQLTEST_VIEW AS SELECT ID, AD FROM SQLTEST_TABLO")))
        Assert.Equal("Bir", NULA(Sql_Tablo("SELECT * FROM SQLTEST_VIEW", False, True), 0, "AD"))
        ' The bare SELECT form replaces the column list, leaving only TUTAR.
        Assert.True(Sql_Kos_Tran(Sql.SqlIslemleri.SqlViewEkleDegistir("SQLTEST_VIEW", "SELECT TUTAR FROM SQLTEST_TABLO")))
        Assert.Equal(2.5, NULD(Sql_Tablo("SELECT * FROM SQLTEST_VIEW", False, True), 0, "TUTAR"))
        Assert.Equal("1", Sql_Tablo("EXEC SQLTEST_PROC", False, True).Rows(0)(0).ToString)
        ' The script is held in an NVARCHAR(MAX) variable and run with EXEC only if no object with
        ' that name and type exists. A CREATE FUNCTION must start its own batch, so it cannot sit
        ' inside an IF directly.
        Assert.Equal("DECLARE @SQ AS NVARCHAR(MAX)" & vbNewLine & "SET @SQ = N'CREATE FUNCTION dbo.F() RETURNS INT AS BEGIN RETURN 1 END'" & vbNewLine & vbNewLine &
                     "IF NOT EXISTS (SELECT * FROM sys.objects WHERE name = N'F' AND type = N'FN') BEGIN EXEC(@SQ) END",
                     Sql.SqlIslemleri.SqlFunctionEkle("F", "FN", "CREATE FUNCTION dbo.F() RETURNS INT AS BEGIN RETURN 1 END"))

        ' InsertUpdateSorgu: Exists yoksa ekler (kayıt sütunları), varsa KOSUL alanlarıyla günceller (düzeltme sütunları).
        Dim Kul = Ayarlar.KullaniciAdi
        Try
            Ayarlar.KullaniciAdi = "sqltest"
            ' The second argument True turns on the audit columns. Iu2 below omits it and gets
            ' none.
            Dim Iu As New InsertUpdateSorgu("SQLTEST_CARI", True)
            ' The third argument True marks KOD as the key that forms the WHERE of the existence
            ' check.
            Iu.AlanEkle("KOD", SqlGuvenlikStr("J10A"), True)
            Iu.AlanEkle("AD", SqlGuvenlikStr("İlk"))
            Assert.StartsWith("IF EXISTS(SELECT * FROM SQLTEST_CARI WHERE KOD = N'J10A') BEGIN", Iu.Exists)
            Assert.True(Sql_Kos(Iu.Exists, False, True))
            Dim Dt = Sql_Tablo("SELECT * FROM SQLTEST_CARI WHERE KOD = N'J10A'", False, True)
            Assert.Equal({"İlk", "sqltest", Nothing}, {NULA(Dt, 0, "AD"), NULA(Dt, 0, "KAYITYAPANKUL"), NULA(Dt, 0, "DUZELTMEYAPANKUL")})
            ' The audit time only has to fall within five minutes of the local clock.
            Assert.True(Math.Abs((NULT(Dt, 0, "KAYITTARIHI") - Date.Now).TotalMinutes) < 5)
            ' Temizle empties the field list so the same object can build a new statement. This
            ' second run finds the row and takes the update path.
            Iu.Temizle()
            Iu.AlanEkle("KOD", SqlGuvenlikStr("J10A"), True)
            Iu.AlanEkle("AD", SqlGuvenlikStr("İkinci"))
            Assert.True(Sql_Kos(Iu.Exists, False, True))
            Dt = Sql_Tablo("SELECT * FROM SQLTEST_CARI WHERE KOD = N'J10A'", False, True)
            ' The update leaves KAYITYAPANKUL unchanged and fills DUZELTMEYAPANKUL.
            Assert.Equal({"İkinci", "sqltest", "sqltest"}, {NULA(Dt, 0, "AD"), NULA(Dt, 0, "KAYITYAPANKUL"), NULA(Dt, 0, "DUZELTMEYAPANKUL")})
            Assert.NotEqual(Date.MinValue, NULT(Dt, 0, "DUZELTMETARIHI"))
            ' Verilen koşul ve öncesi/sonrası metinleri; kayıt bilgisi istenmeyince eklenmez.
            Dim Iu2 As New InsertUpdateSorgu("SQLTEST_CARI") With {.UpdateSonrasi = "SELECT 1"}
            ' AlanEkle takes a ready-made SQL literal, so the value here is quoted by hand.
            Iu2.AlanEkle("AD", "N'Üç'")
            ' The layout is the SET line, a newline, the given WHERE text, a newline, then
            ' UpdateSonrasi. Insert on the next line does not include UpdateSonrasi.
            Assert.Equal("UPDATE SQLTEST_CARI SET AD = N'Üç'" & vbNewLine & "WHERE KOD = N'J10A'" & vbNewLine & "SELECT 1", Iu2.Update("WHERE KOD = N'J10A'"))
            Assert.Equal("INSERT INTO SQLTEST_CARI (AD)" & vbNewLine & "VALUES(N'Üç')", Iu2.Insert)
        Finally
            Ayarlar.KullaniciAdi = Kul
        End Try
    End Sub

    <Fact>
    Public Sub SqlFunctionEkle_SkalerFonksiyonKurulurVeCagrilir()
        Sql_Kos("IF EXISTS (SELECT * FROM sys.objects WHERE name = 'SQLTEST_TOPLA') DROP FUNCTION dbo.SQLTEST_TOPLA", False, True)
        For i As Integer = 1 To 2 ' ikinci kez: var olan dokunulmaz
            ' The second pass must return True while leaving the existing function alone.
            Assert.True(Sql_Kos(Sql.SqlIslemleri.SqlFunctionEkle("SQLTEST_TOPLA", "FN", "CREATE FUNCTION dbo.SQLTEST_TOPLA(@A INT, @B NVARCHAR(10)) RETURNS NVARCHAR(20) AS BEGIN RETURN CAST(@A * 2 AS NVARCHAR(10)) + N'-' + @B END"), False, True))
        Next
        ' In sys.objects, type FN marks a scalar function.
        Assert.Equal("FN", NULA(Sql_Tablo("SELECT type FROM sys.objects WHERE name = 'SQLTEST_TOPLA'", False, True), 0, "type"))
        ' Worked value: (3 + 4) * 2 = 14, joined with a dash and J6, gives 14-J6.
        Assert.Equal("14-J6", NULA(Sql_Tablo("SELECT dbo.SQLTEST_TOPLA(3 + 4, N'J6') AS T", False, True), 0, "T"))
    End Sub

    <Fact>
    Public Sub SqlKosID_KimlikYalnizAyniKapsamdanVeArtimla()
        ' IDENTITY(100,5) starts at 100 and steps by 5. The second table has no identity column at
        ' all.
        Sql_Kos("IF EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'SQLTEST_KIMLIK') DROP TABLE SQLTEST_KIMLIK" & vbNewLine &
                "IF EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'SQLTEST_KIMLIKSIZ') DROP TABLE SQLTEST_KIMLIKSIZ" & vbNewLine &
                "CREATE TABLE SQLTEST_KIMLIK (ID INT IDENTITY(100,5) PRIMARY KEY, AD NVARCHAR(10)) CREATE TABLE SQLTEST_KIMLIKSIZ (AD NVARCHAR(10))", False, True)
        ' The three inserts yield 100, 105 and 110, returned as strings in insert order.
        Assert.Equal({"100", "105", "110"}, {1, 2, 3}.Select(Function(n) Sql_KosID("INSERT INTO SQLTEST_KIMLIK (AD) VALUES (N'K" & n & "')")))
        ' Ekleme yapılmayan kapsamda ve kimlik sütunu olmayan tabloya eklemede SCOPE_IDENTITY() NULL'dır.
        Assert.Equal("", Sql_KosID("UPDATE SQLTEST_KIMLIK SET AD = N'Y' WHERE ID = 105"))
        Assert.Equal("", Sql_KosID("INSERT INTO SQLTEST_KIMLIKSIZ (AD) VALUES (N'Y')"))
    End Sub

    <Fact>
    Public Sub VeritabaniListesi()
        Dim Liste = Sql.SqlIslemleri.DBIslemleri.DbListesi()
        ' Single also proves that the configured database appears exactly once.
        Dim Vt = Liste.Single(Function(d) d.Name = Ortak.Ayar("A3"))
        ' Ids one to four belong to SQL Server's system databases, and master is checked as absent
        ' on the next line, so the list is expected to hold user databases only.
        Assert.True(Vt.ID > 4)
        Assert.DoesNotContain(Liste, Function(d) d.Name = "master")
        ' The list is expected to be sorted by name, ignoring case.
        Assert.Equal(Liste.Select(Function(d) d.Name).OrderBy(Function(n) n, StringComparer.OrdinalIgnoreCase), Liste.Select(Function(d) d.Name))
        Assert.True(Math.Abs((Vt.CreateDate - Date.Now).TotalDays) < 365)
        Assert.False(Vt.IsReadOnly)
        ' A connection to master must return the same list as the default one.
        Dim S As New Sql.SqlIslemleri(Nothing, "master") With {.ExceptionHata = True}
        Assert.Equal(Liste.Count, Sql.SqlIslemleri.DBIslemleri.DbListesi(S).Count)
        S.Dispose()
    End Sub

    <Fact>
    Public Sub DbListesi_BitSutunlari()
        Dim S As New Sql.SqlIslemleri(Nothing, "master") With {.ExceptionHata = True}
        ' The database persists between runs. IF NOT EXISTS keeps reruns from failing, and the
        ' ALTER statements set each flag explicitly.
        S.Sql_Kos("IF NOT EXISTS (SELECT * FROM sys.databases WHERE name = 'SQLTEST_SALTOKUNUR') CREATE DATABASE SQLTEST_SALTOKUNUR")
        S.Sql_Kos("ALTER DATABASE SQLTEST_SALTOKUNUR SET READ_ONLY")
        S.Sql_Kos("ALTER DATABASE SQLTEST_SALTOKUNUR SET AUTO_CLOSE ON")
        S.Sql_Kos("ALTER DATABASE SQLTEST_SALTOKUNUR SET AUTO_SHRINK ON")
        Dim Vt = Sql.SqlIslemleri.DBIslemleri.DbListesi(S).Single(Function(d) d.Name = "SQLTEST_SALTOKUNUR")
        Assert.Equal({True, True, True}, {Vt.IsReadOnly, Vt.IsAutoCloseOn, Vt.IsAutoShrink})
        ' Only READ_ONLY and AUTO_SHRINK are turned back, so the expected row is {False, True,
        ' False}, proving each bit is read independently.
        S.Sql_Kos("ALTER DATABASE SQLTEST_SALTOKUNUR SET READ_WRITE")
        S.Sql_Kos("ALTER DATABASE SQLTEST_SALTOKUNUR SET AUTO_SHRINK OFF")
        Vt = Sql.SqlIslemleri.DBIslemleri.DbListesi(S).Single(Function(d) d.Name = "SQLTEST_SALTOKUNUR")
        Assert.Equal({False, True, False}, {Vt.IsReadOnly, Vt.IsAutoCloseOn, Vt.IsAutoShrink})
        S.Dispose()
    End Sub

    <Fact>
    Public Sub ParametreTablosu()
        ' Dropping the table first makes the read below hit the missing-table path.
        Sql_Kos("IF EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'PARAMETRELER') DROP TABLE PARAMETRELER", False, True)
        ' Tablo yokken okumak hatayı NfBox'ta gösterir ve Nothing döner.
        Dim Metin As New Text.StringBuilder
        NfBoxKapat(Metin)
        Dim P As New Parametre("SQLTEST_METIN")
        Assert.Null(P.DegerOku())
        Assert.Contains("PARAMETRELER", Metin.ToString)
        ' Writing must succeed right after the table was dropped, and an apostrophe in the value
        ' must survive the round trip.
        Assert.True(P.DegerYaz("Ayşe'nin"))
        Assert.Equal("Ayşe'nin", P.DegerOku())

        Dim L As New Parametre
        ' Each entry carries a name, an SQL type and a value. The lowercase int entry checks that
        ' type names are accepted regardless of case.
        L.Add("SQLTEST_SAYI", "INT", 42)
        L.Add("SQLTEST_TUTAR", "DECIMAL(18,2)", 12.5)
        L.Add("SQLTEST_TARIH", "DATETIME", #3/25/2014#)
        L.Add("SQLTEST_METIN", "NVARCHAR(50)", "Veli")
        L.Add("SQLTEST_BIT", "BIT", True)
        L.Add("SQLTEST_ORAN", "FLOAT", 0.25)
        L.Add("SQLTEST_KUCUK", "int", 7)
        Assert.True(L.DegerYazListe())
        Dim Oku As New Parametre
        ' The reader list copies only names and types, so every value below must come from the
        ' database.
        For Each A In L.AlanListesi : Oku.Add(A.AlanAdi, A.VeriTipi) : Next
        Assert.True(Oku.DegerOkuListe())
        ' The INT value is compared as the Double 42.0.
        Assert.Equal(42.0, Oku.ListeOku("SQLTEST_SAYI"))
        Assert.Equal(12.5, Oku.ListeOku("SQLTEST_TUTAR"))
        Assert.Equal(#3/25/2014#, CDate(Oku.ListeOku("SQLTEST_TARIH")))
        Assert.Equal("Veli", Oku.ListeOku("SQLTEST_METIN"))
        Assert.Equal(0.25, CDbl(Oku.ListeOku("SQLTEST_ORAN")))
        Assert.Equal(7, CInt(Oku.ListeOku("SQLTEST_KUCUK")))
        Assert.True(CBool(Oku.ListeOku("SQLTEST_BIT")))
        ' An existing name accepts Nothing and returns True. An unknown name returns False.
        Assert.True(Oku.ListeYaz("SQLTEST_SAYI", Nothing))
        Assert.False(Oku.ListeYaz("YOK", 1))
        Assert.True(Oku.DegerYazListe())
        ' After the list with the cleared value is written, a fresh single read returns Nothing.
        Assert.Null(New Parametre("SQLTEST_SAYI").DegerOku())
        ' All the writes above leave exactly one row in PARAMETRELER.
        Assert.Equal(1, CInt(Sql_Tablo("SELECT COUNT(*) FROM PARAMETRELER", False, True).Rows(0)(0)))
    End Sub
End Class

' Kullanıcı ve grup yetkileri, entegrasyon bağlamı ve oturum kaydı, TBLAYAR'da saklanan ayarlar, NetLog.
' SQL yerine geçen sunucu netwb.ayar'daki (TORRIFEN); kendi satırları "kayittest"/"KAYIT..." adlarıyla.
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars

''' <summary>
''' Runs permission merging, integration context and session rows, saved-settings menus and the
''' NetLog viewer against a live SQL Server. Most tests first seed or clear the rows they touch.
''' xUnit builds a new instance for every test, so the constructor reloads shared settings before
''' each one. Helpers cover repeated steps: polling a condition while pumping Windows messages,
''' finding child controls by name, and pre-answering the next window through a callback. Tests that
''' change process-wide values such as connection fields, the user code or logging flags save them
''' first and restore them in Finally blocks.
''' </summary>
Public Class KayitTests
    ''' <summary>
    ''' Shared and read once, when the class is first used. It is the server half of every explicit
    ''' connection that the tests build to other databases.
    ''' </summary>
    Private Shared ReadOnly SqlSunucu As String = Ortak.Ayar("A2")

    Public Sub New()
        ' The last test sets AyarlarYuklendi to False and reloads only in its Finally block.
        ' Reloading here as well means no other test depends on that block having run.
        Ortak.AyarlariYukle()
    End Sub

#Region "Yardımcılar"
    ''' <summary>
    ''' Searches the controls that Altlar returns, filtered by type. First throws when no control
    ''' has that name, so a renamed control fails the test at this call, not later.
    ''' </summary>
    Private Shared Function Bul(Of T As Control)(F As Control, Ad As String) As T
        Return Altlar(F).OfType(Of T).First(Function(c) c.Name = Ad)
    End Function

    ''' <summary>Açılacak FormGenelAyar'a Ad'ı yazar, varsayılanı işaretler ve Tamam'a basar (Ad Nothing ise Vazgeç).</summary>
    Private Shared Sub AyarFormunda(Ad As String, Varsayilan As Boolean, Optional Once As Action(Of Form) = Nothing)
        ' Once runs before any field is filled, so it sees the dialog as it opened. The tests use
        ' it to capture the initial name, default and Tamam states.
        Ortak.AcilacakPencerede(Sub(f)
                                    If Once IsNot Nothing Then Once(f)
                                    ' Because this is a single-line If, the PerformClick and the
                                    ' Return both run only when Ad is Nothing. The name and
                                    ' checkbox are then never touched.
                                    If Ad Is Nothing Then Bul(Of Button)(f, "BTN_IPTAL").PerformClick() : Return
                                    Bul(Of DevExpress.XtraEditors.TextEdit)(f, "TXT_AYARADI").Text = Ad
                                    Bul(Of CheckBox)(f, "CHK_VARSAYILAN").Checked = Varsayilan
                                    Bul(Of Button)(f, "BTN_TAMAM").PerformClick()
                                End Sub)
    End Sub

    Private Shared Function AyarSayisi(Sinif As String) As Integer
        ' Counts the rows of one settings class. This lets a test check whether a save added a row
        ' or overwrote an existing one.
        Return Sql_Tablo("SELECT ID FROM TBLAYAR WHERE CLASS = N'" & Sinif & "'", False, True).Rows.Count
    End Function

    Private Shared Sub AyarTablosu(Sinif As String)
        Ortak.SqlHazirla()
        ' One batch creates the table if it is missing, then deletes this class's rows. Each
        ' settings test starts with zero saved settings, and the delete never fails on a fresh
        ' database.
        Sql_Kos("IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'TBLAYAR') CREATE TABLE TBLAYAR (ID INT IDENTITY(1,1) PRIMARY KEY, RAPOR NVARCHAR(100), CLASS NVARCHAR(200), KUL_ID INT, AYAR_ADI NVARCHAR(100), XML NVARCHAR(MAX), VARSAYILAN NVARCHAR(1))" & vbCrLf &
                "DELETE FROM TBLAYAR WHERE CLASS = N'" & Sinif & "'", False, True)
    End Sub

    ''' <summary>
    ''' Returns False on timeout instead of throwing, so callers wrap it in Assert.True. Callers
    ''' that pass a condition that is always False use it as a fixed-length message pump.
    ''' </summary>
    Private Shared Function Bekle(Kosul As Func(Of Boolean), Optional Saniye As Integer = 10) As Boolean
        Dim Son As Date = Date.Now.AddSeconds(Saniye)
        ' The condition is checked before the deadline. A condition that becomes true exactly at
        ' the deadline still counts as success.
        Do Until Kosul()
            If Date.Now > Son Then Return False
            ' DoEvents lets the test thread process pending window messages, timers and Invoke
            ' calls while it waits. Without it, forms opened by the code under test could not
            ' progress.
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    Private Shared Function Izleyici() As Form_NetLog
        ' Returns Nothing when no viewer is open. Both the open and close waits rely on this.
        Return Application.OpenForms.OfType(Of Form_NetLog).FirstOrDefault()
    End Function

    ''' <summary>NetLog.Ac ile açılan izleyicinin tablosu (kendi iş parçacığında açılır).</summary>
    Private Shared Function IzleyiciAc() As DataTable
        NetLog.Ac()
        ' Waits for a visible viewer, then for its grid to have a data source. The returned table
        ' is the one the viewer keeps filling, so callers poll its row count.
        Assert.True(Bekle(Function() Izleyici() IsNot Nothing AndAlso Izleyici().Visible))
        Dim Gc = Altlar(Izleyici()).OfType(Of DevExpress.XtraGrid.GridControl).First()
        Assert.True(Bekle(Function() Gc.DataSource IsNot Nothing))
        Return CType(Gc.DataSource, DataTable)
    End Function

    Private Shared Sub IzleyiciKapat()
        NetLog.Kapat()
        ' Closing is confirmed only when no viewer remains in OpenForms, so the next test's
        ' IzleyiciAc cannot find the old window.
        Assert.True(Bekle(Function() Izleyici() Is Nothing))
    End Sub

    Private Shared Sub IzleyicideTikla(Ad As String, Deger As Boolean)
        Dim F As Form_NetLog = Izleyici()
        ' The checkbox is set inside Invoke because the viewer's controls belong to the thread
        ' that created it. Changing Checked there also triggers the viewer's own reaction to the
        ' option.
        F.Invoke(Sub() Bul(Of CheckBox)(F, Ad).Checked = Deger)
    End Sub
#End Region

#Region "KullYetki"
    ''' <summary>
    ''' Creates the six permission tables if they are missing. It then rebuilds a fixed set of rows
    ''' for user kayittest and group KAYITGRP, so the permission tests see the same data on every
    ''' run.
    ''' </summary>
    Private Shared Sub YetkiHazirla()
        Ortak.SqlHazirla()
        Dim Tablolar As String = ""
        For Each T As String() In {({"TBLKULLANICI", "ID INT IDENTITY(1,1) PRIMARY KEY, KULADI NVARCHAR(50)"}),
                                   ({"TBLKULLANICIYETKI", "KUL_KOD INT, RAPOR NVARCHAR(100), CLASS NVARCHAR(100), GORUNTULEME NVARCHAR(1), YENIKAYIT NVARCHAR(1), DUZELTME NVARCHAR(1), SILME NVARCHAR(1)"}),
                                   ({"TBLKULLANICIYETKIO", "KUL_KOD INT, RAPOR NVARCHAR(100), CLASS NVARCHAR(100), KODU NVARCHAR(50), YETKI NVARCHAR(1)"}),
                                   ({"TBLKULLANICIGRUPY", "GRUP_KODU NVARCHAR(50), RAPOR NVARCHAR(100), CLASS NVARCHAR(100), GORUNTULEME NVARCHAR(1), YENIKAYIT NVARCHAR(1), DUZELTME NVARCHAR(1), SILME NVARCHAR(1)"}),
                                   ({"TBLKULLANICIGRUPYO", "GRUP_KODU NVARCHAR(50), RAPOR NVARCHAR(100), CLASS NVARCHAR(100), KODU NVARCHAR(50), YETKI NVARCHAR(1)"}),
                                   ({"TBLKULLANICIGRUPK", "GRUP_KODU NVARCHAR(50), KULLANICI_ADI NVARCHAR(50)"})}
            ' Each pair is a table name and its column list, turned into one guarded CREATE
            ' statement. The whole list runs as a single batch.
            Tablolar &= "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = '" & T(0) & "') CREATE TABLE " & T(0) & " (" & T(1) & ")" & vbCrLf
        Next
        Sql_Kos(Tablolar, False, True)
        ' Satırlar: Y = kullanıcı formu/serbest raporu, O = kullanıcı özel hakkı, GY/GO = grubun (KAYITGRP) hakları.
        Const Kul As String = " FROM TBLKULLANICI WHERE KULADI = N'kayittest'"
        ' INSERT ... SELECT takes the new user's identity ID from TBLKULLANICI, so KUL_KOD matches
        ' without a separate lookup. Haklar holds four SQL literals in column order: view, new,
        ' edit, delete.
        Dim Y = Function(R As String, C As String, Haklar As String) "INSERT INTO TBLKULLANICIYETKI SELECT ID, N'" & R & "', N'" & C & "', " & Haklar & Kul & vbCrLf
        ' Special-code rows always use report Kayit.dll. Hak is stored as given, with E for
        ' granted and H for refused.
        Dim O = Function(C As String, Kod As String, Hak As String) "INSERT INTO TBLKULLANICIYETKIO SELECT ID, N'Kayit.dll', N'" & C & "', N'" & Kod & "', N'" & Hak & "'" & Kul & vbCrLf
        ' Order matters. Permission rows are deleted through the user's ID before the user row
        ' itself, and the user is inserted before the Y and O inserts that select its ID.
        ' Reversing either step would leave stale rows or insert none.
        Sql_Kos("DELETE FROM TBLKULLANICIYETKI WHERE KUL_KOD IN (SELECT ID" & Kul & ")" & vbCrLf &
                "DELETE FROM TBLKULLANICIYETKIO WHERE KUL_KOD IN (SELECT ID" & Kul & ")" & vbCrLf &
                "DELETE" & Kul & vbCrLf &
                "DELETE FROM TBLKULLANICIGRUPY WHERE GRUP_KODU = N'KAYITGRP'" & vbCrLf &
                "DELETE FROM TBLKULLANICIGRUPYO WHERE GRUP_KODU = N'KAYITGRP'" & vbCrLf &
                "DELETE FROM TBLKULLANICIGRUPK WHERE GRUP_KODU = N'KAYITGRP'" & vbCrLf &
                "INSERT INTO TBLKULLANICI (KULADI) VALUES (N'kayittest')" & vbCrLf &
                Y("Kayit.dll", "FormA", "N'E', N'', N'', NULL") & Y("42", "", "N'E', N'E', N'', N'E'") & Y("TorriFenTests.dll", "FormC", "N'E', N'', N'', N''") &
                O("FormA", "OZEL1", "E") & O("FormA", "OZEL2", "H") &
                "INSERT INTO TBLKULLANICIGRUPK VALUES (N'KAYITGRP', N'kayittest')" & vbCrLf &
                "INSERT INTO TBLKULLANICIGRUPY VALUES (N'KAYITGRP', N'Kayit.dll', N'FormA', N'H', N'E', N'', N'')" & vbCrLf &
                "INSERT INTO TBLKULLANICIGRUPY VALUES (N'KAYITGRP', N'Kayit.dll', N'FormB', N'E', N'', N'', N'')" & vbCrLf &
                "INSERT INTO TBLKULLANICIGRUPYO VALUES (N'KAYITGRP', N'Kayit.dll', N'FormA', N'OZEL2', N'E')" & vbCrLf &
                "INSERT INTO TBLKULLANICIGRUPYO VALUES (N'KAYITGRP', N'Kayit.dll', N'FormA', N'OZEL3', N'E')", False, True)
    End Sub

    <Fact>
    Public Sub KullaniciYetkileriGrubunkilerleBirlesir()
        YetkiHazirla()
        ' Merged result for FormA: view comes from the user's own E, even though the group has H.
        ' New-record comes from the group's E. Edit and delete are empty or NULL in both sources,
        ' so they stay False.
        Dim Y As New KullYetki("kayittest", False)
        ' Kullanıcının kendi hakları, gruptan gelen yeni kayıt hakkı ve gruptan eklenen form.
        Assert.True(Y.YetkiGoruntuleme("FormA", "Kayit.dll"))
        Assert.True(Y.YetkiKaydet("FormA", "Kayit.dll"))
        Assert.False(Y.YetkiDuzelt("FormA", "Kayit.dll"))
        Assert.False(Y.YetkiSil("FormA", "Kayit.dll"))
        ' FormB has no user row at all. It is visible only because the group row adds it.
        Assert.True(Y.YetkiSorForm("FormB", Enums.YetkiTipi.Goruntuleme, "Kayit.dll"))
        Assert.True(Y.YetkiSorDLL("Kayit.dll"))
        ' Özel haklar: grup yalnız ekler (OZEL2 "H" iken grupta "E").
        Assert.True(Y.YetkiSorFormOzel("FormA", "OZEL2", "Kayit.dll"))
        ' OZEL1 comes from the user, OZEL2 is H for the user but E in the group, and OZEL3 exists
        ' only in the group. All three appear. The list is sorted because only its content is
        ' asserted, not its order.
        Assert.Equal({"OZEL1", "OZEL2", "OZEL3"}, Y.OzelYetkiListe("FormA", "Kayit.dll").OrderBy(Function(k) k).ToArray())
        ' Serbest rapor 42 (CLASS boş): görüntüleme ve silme var, düzeltme yok.
        Assert.True(Y.YetkiSorSerbestRapor(42))
        Assert.True(Y.YetkiSorSerbestRapor(42, Enums.YetkiTipi.Silme))
        Assert.False(Y.YetkiSorSerbestRapor(42, Enums.YetkiTipi.Duzeltme))
        ' RaporAdi verilmezse çağıran derleme (TorriFenTests.dll) sorulur.
        Assert.True(Y.YetkiGoruntuleme("FormC"))

        ' Grubun kendi hakları.
        Dim G As New KullYetki("KAYITGRP")
        Assert.True(G.YetkiKaydet("FormA", "Kayit.dll"))
        Assert.False(G.YetkiGoruntuleme("FormA", "Kayit.dll"))
        Assert.True(G.YetkiSorFormOzel("FormA", "OZEL3", "Kayit.dll"))
    End Sub

    <Fact>
    Public Sub YetkisizBilinmeyenKullaniciGrupsuzVeYonetici()
        YetkiHazirla()
        ' Grupsuz yükleme yalnız kullanıcının kendi haklarını görür.
        Dim Kendi As New KullYetki("kayittest", False, False)
        Assert.False(Kendi.YetkiKaydet("FormA", "Kayit.dll"))
        Assert.False(Kendi.YetkiGoruntuleme("FormB", "Kayit.dll"))
        Assert.False(Kendi.YetkiSorFormOzel("FormA", "OZEL2", "Kayit.dll"))
        ' Kaydı olmayan form, kod, rapor ve DLL reddedilir.
        Assert.False(Kendi.YetkiGoruntuleme("FormX", "Kayit.dll"))
        Assert.False(Kendi.YetkiSorFormOzel("FormA", "OZELX", "Kayit.dll"))
        Assert.False(Kendi.YetkiSorSerbestRapor(43))
        Assert.False(Kendi.YetkiSorDLL("Baska.dll"))

        ' Bilinmeyen kullanıcı: hiçbir hak yok.
        Dim Yok As New KullYetki("kayityok", False)
        Assert.Empty(Yok.FormYetkiListe)
        Assert.False(Yok.YetkiGoruntuleme("FormA", "Kayit.dll"))
        Assert.False(Yok.YetkiSorSerbestRapor(42))

        ' Yönetici her şeye yetkili; özel listesi yüklenmediği için boş kalır.
        Dim Yonetici As New KullYetki("kayittest", True)
        Assert.True(Yonetici.YetkiSil("FormX", "Kayit.dll"))
        Assert.True(Yonetici.YetkiSorFormOzel("FormX", "HERHANGI", "Kayit.dll"))
        Assert.True(Yonetici.YetkiSorSerbestRapor(999, Enums.YetkiTipi.Duzeltme))
        Assert.True(Yonetici.YetkiSorDLL("Baska.dll"))
        Assert.Empty(Yonetici.OzelYetkiListe("FormA", "Kayit.dll"))
    End Sub
#End Region

#Region "Entegrasyon"
    <Fact>
    Public Sub EntegrasyonBaglamiSirketKontroluVeOturum()
        Ortak.SqlHazirla("KAYITANA", "KAYITSIRKET")
        ' Snapshot of every global value this test changes. The Finally block restores Onceki by
        ' index, so the array order must match the restore order.
        Dim OncekiTip = RegeditIslemleri.EntegrasyonTipi
        Dim Onceki() As String = {RegeditIslemleri.ServerIp, RegeditIslemleri.ServerVeriTabani, RegeditIslemleri.ServerKullaniciAdi, RegeditIslemleri.ServerParola, RegeditIslemleri.AktifSirket}
        Dim OncekiKul As String = AyarlarModulu.Ayarlar.KullaniciAdi
        Try
            RegeditIslemleri.ServerIp = SqlSunucu
            RegeditIslemleri.ServerVeriTabani = "KAYITANA"
            RegeditIslemleri.ServerKullaniciAdi = "sa"
            RegeditIslemleri.ServerParola = "Deneme.1234"
            RegeditIslemleri.AktifSirket = "KAYITSIRKET"
            AyarlarModulu.Ayarlar.KullaniciAdi = "kayitkul"

            ' Kayıt defterindeki entegrasyona göre işletme/şube kodu ve şirket tablosu.
            RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Mikro
            ' With the integration type set here, the business code comes straight from FirmaKodu,
            ' so 5 comes back as 5.
            RegeditIslemleri.Mikro.FirmaKodu = 5
            Assert.Equal(5, Entegrasyon.IsLetmeKoduBul())
            Assert.Equal("SELECT * FROM VERI_TABANLARI", Entegrasyon.SirketSelectSorgusu())
            Assert.True(Entegrasyon.MasterDBVarMi())
            ' With no integration, the branch code is -1 and there is no company query. The main
            ' database and active company are taken from the values set above.
            RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.Yok
            Assert.Equal(-1, Entegrasyon.SubeKoduBul())
            Assert.Null(Entegrasyon.SirketSelectSorgusu())
            Assert.Equal("KAYITANA", Entegrasyon.anaVeritabani())
            Assert.Equal("KAYITSIRKET", Entegrasyon.aktifSirket())

            ' Hakkında tablosu: sunucudan gelen sürüm, oturum kimliği, veritabanı adı, aktif şirket yerine program adı.
            Dim H As DataTable = Entegrasyon.HakkindaDataTable()
            ' Single throws if a title is missing or appears twice, so each row title must be
            ' unique.
            Dim Deger = Function(Baslik As String) H.Rows.Cast(Of DataRow)().Single(Function(r) CStr(r("BASLIK")) = Baslik)("ACIKLAMA").ToString()
            Assert.False(String.IsNullOrEmpty(Deger("Veritabanı")))
            Assert.Equal(AyarlarModulu.Ayarlar.Kimlik, Deger("Veritabanı SID"))
            Assert.Equal("KAYITANA", Deger("Veritabanı Adı"))
            Assert.Equal(AyarlarModulu.Ayarlar.ProgramAdi, Deger("Aktif Şirket"))

            ' TorriFen ERP: şirket görünümü TBLSIRKET'ten kurulur; devredilmiş şirkete girişte uyarı çıkar, giriş yine olur.
            RegeditIslemleri.EntegrasyonTipi = Enums.EntegrasyonTipi.TorriFenERP
            ' Switches the shared connection to the main database, so the batch below and the view
            ' creation run there.
            Sql.BaglantiKodu = Sql.YeniSqlBaglantiCumlesi(SqlSunucu, "KAYITANA", "sa", "Deneme.1234")
            ' The old view is dropped first so the view built from SirketViewSorgusu can be
            ' created again. The table then holds one company, with year 2023, that was carried
            ' over to KAYITYENI.
            Sql_Kos("IF EXISTS (SELECT * FROM INFORMATION_SCHEMA.VIEWS WHERE TABLE_NAME = 'SIRKETLER') DROP VIEW SIRKETLER" & vbCrLf &
                    "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'TBLSIRKET') CREATE TABLE TBLSIRKET (ADI NVARCHAR(50), YIL INT, DEVREDEN_SIRKET NVARCHAR(50))" & vbCrLf &
                    "DELETE FROM TBLSIRKET" & vbCrLf &
                    "INSERT INTO TBLSIRKET (ADI, YIL, DEVREDEN_SIRKET) VALUES (N'KAYITSIRKET', 2023, N'KAYITYENI')", False, True)
            Sql_Kos(Entegrasyon.SirketViewSorgusu("KAYITANA", Enums.EntegrasyonTipi.TorriFenERP), False, True)
            ' Swapping the table name for the view name makes the company query read through the
            ' new view. Its one row must give year 2023.
            Assert.Equal("2023", NULA(Sql_Tablo(Entegrasyon.SirketSelectSorgusu().Replace("TBLSIRKET", "SIRKETLER"), False, True), 0, "YIL"))
            Dim Uyari As String = Nothing
            ' The callback joins the texts of all the warning's controls for the assertion below,
            ' then answers OK so the login check can finish.
            Ortak.AcilacakPencerede(Sub(f)
                                        Uyari = String.Join(" ", Altlar(f).Select(Function(c) c.Text))
                                        f.DialogResult = DialogResult.OK
                                    End Sub)
            Assert.True(Entegrasyon.SirketGirisKontrolu())
            Assert.Contains("Şu anki aktif şirket : KAYITYENI", Uyari)

            ' Oturum: ana veritabanında TBLNF_SESSION ve PNF_SESSION, şirket veritabanında bağlantının kendi satırını gösteren VNF_SESSION.
            RegeditIslemleri.TorriFenERP.IsletmeKodu = 3
            RegeditIslemleri.TorriFenERP.SubeKodu = 4
            ' Called twice on purpose. The single row asserted below shows that a repeated update
            ' keeps one session row for this connection.
            Entegrasyon.SessionGuncelle()
            Entegrasyon.SessionGuncelle()
            ' The view is read in the company database, so the shared connection is moved there
            ' before the query.
            Sql.BaglantiKodu = Sql.YeniSqlBaglantiCumlesi(SqlSunucu, "KAYITSIRKET", "sa", "Deneme.1234")
            Dim Oturum As DataTable = Sql_Tablo("SELECT * FROM VNF_SESSION", False, True)
            Assert.Equal(1, Oturum.Rows.Count)
            Assert.Equal(3, NULI(Oturum, 0, "NS$ISLETME_KODU"))
            Assert.Equal(4, NULI(Oturum, 0, "NS$SUBE_KODU"))
            Assert.Equal("kayitkul", NULA(Oturum, 0, "NS$KULLANICI_ADI"))
        Finally
            RegeditIslemleri.EntegrasyonTipi = OncekiTip
            RegeditIslemleri.ServerIp = Onceki(0)
            RegeditIslemleri.ServerVeriTabani = Onceki(1)
            RegeditIslemleri.ServerKullaniciAdi = Onceki(2)
            RegeditIslemleri.ServerParola = Onceki(3)
            RegeditIslemleri.AktifSirket = Onceki(4)
            AyarlarModulu.Ayarlar.KullaniciAdi = OncekiKul
            ' Resets the shared connection after the registry values are restored, so later tests
            ' start from the default database.
            Ortak.SqlHazirla()
        End Try
    End Sub

    <Fact>
    Public Sub SirketYiliBulVeTurlereGoreSirketKurallari()
        ' Two entries share a name. The expected 2023 is both the first one added and the lower
        ' year.
        Genel.SirketListe.Add(New SirketListeClass("KAYITSIRKET", 2023))
        Genel.SirketListe.Add(New SirketListeClass("KAYITSIRKET", 2024))
        Try
            Assert.Equal(2023, SirketListeClass.SirketYiliBul("KAYITSIRKET"))
            ' A name that differs only in case returns 0, so the lookup is case-sensitive and a
            ' miss gives 0.
            Assert.Equal(0, SirketListeClass.SirketYiliBul("kayitsirket"))
        Finally
            ' Removed in Finally so the shared list keeps no test entries, even when an assertion
            ' fails.
            Genel.SirketListe.RemoveAll(Function(s) s.SirketAdi = "KAYITSIRKET")
        End Try
        ' Tür kuralları; oturum yalnız Netsis/ERP/Trade için yazılır (Mikro'da tablo kurulmaz).
        Assert.False(Entegrasyon.SirketleMiCalisir(Enums.EntegrasyonTipi.Yok))
        Assert.False(Entegrasyon.MasterDBVarMi(Enums.EntegrasyonTipi.Trade))
        Assert.Equal("SELECT * FROM SIRKETLER30", Entegrasyon.SirketSelectSorgusu(Enums.EntegrasyonTipi.Netsis))
        Ortak.SqlHazirla("KAYITBOS")
        ' Uses the overload that takes its own connection, database names and integration type.
        ' The shared connection is not needed for the update itself.
        Entegrasyon.SessionGuncelle(New Sql.SqlIslemleri(SqlSunucu, "KAYITBOS", "sa", "Deneme.1234", False), "KAYITBOS", "KAYITBOS", Enums.EntegrasyonTipi.Mikro, 1, 1)
        ' The shared connection must point at KAYITBOS before the check, because Sql_Tablo queries
        ' through it.
        Sql.BaglantiKodu = Sql.YeniSqlBaglantiCumlesi(SqlSunucu, "KAYITBOS", "sa", "Deneme.1234")
        Assert.Equal(0, Sql_Tablo("SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'TBLNF_SESSION'", False, True).Rows.Count)
        Ortak.SqlHazirla()
    End Sub
#End Region

#Region "Ayarlar"
    <Fact>
    Public Sub AyarMenusuKaydederYuklerVeSiler()
        Const Sinif As String = "KayitTests_Ayar"
        AyarTablosu(Sinif)
        Dim OncekiKod As String = AyarlarModulu.Ayarlar.KullaniciKodu
        ' A fixed user code is set so saved settings are tied to a known user. The previous code
        ' is restored in Finally.
        AyarlarModulu.Ayarlar.KullaniciKodu = "9107"
        Try
            Dim Deger As String = "bir"
            Dim Gelen As New List(Of String)
            Dim Yukle As BarSubItem = Nothing, Ayar As BarSubItem = Nothing
            Dim Kaydet As BarButtonItem = Nothing, Duzelt As BarButtonItem = Nothing, Sil As BarButtonItem = Nothing, FKaydet As BarButtonItem = Nothing
            ' Each call creates fresh bar items and reassigns the outer variables. Later clicks
            ' always reach the items of the newest menu.
            Dim Menu = Function() As AyarMenusu
                           Yukle = New BarSubItem : Ayar = New BarSubItem : Kaydet = New BarButtonItem : Duzelt = New BarButtonItem : Sil = New BarButtonItem : FKaydet = New BarButtonItem
                           Dim M As New AyarMenusu("Kayit.dll", Sinif, Ayar, Yukle, Kaydet, Duzelt, Sil, FKaydet)
                           ' The handler reads Deger through the closure at save time. Changing
                           ' Deger before a click changes the value that gets stored.
                           AddHandler M.AyarVer, Sub() M.AyarEkle("Deger", Deger)
                           AddHandler M.AyarGeldi, Sub(n, d) Gelen.Add(n & "=" & d)
                           ' Yukle fills the menu and loads the default setting, if there is one.
                           ' On an empty table, AyarId stays at -1 and nothing is delivered.
                           M.Yukle()
                           Return M
                       End Function
            Dim A As AyarMenusu = Menu()
            Assert.Equal(-1, A.AyarIslem.AyarId)
            Assert.Empty(Gelen)

            ' İlk kayıt ad sorar; ikinci kayıt aynı satırı günceller.
            AyarFormunda("Birinci", True)
            Kaydet.PerformClick()
            Dim Birinci As Integer = A.AyarIslem.AyarId
            Assert.NotEqual(-1, Birinci)
            Assert.True(A.AyarIslem.VarsayilanMi)
            Deger = "iki"
            ' The second save with value iki overwrites the same row. The row count stays 1 and
            ' the ID is unchanged.
            Kaydet.PerformClick()
            Assert.Equal(1, AyarSayisi(Sinif))
            Assert.Equal(Birinci, A.AyarIslem.AyarId)

            ' Farklı kaydet boş adla ve varsayılansız sorar, yeni satır ekler; menüde iki ayar olur.
            Dim Bos As Boolean
            ' The Once callback records that Save As opens with an empty name and an unchecked
            ' default, before AyarFormunda fills the fields.
            AyarFormunda("Ikinci", False, Sub(f) Bos = Bul(Of DevExpress.XtraEditors.TextEdit)(f, "TXT_AYARADI").Text = "" AndAlso Not Bul(Of CheckBox)(f, "CHK_VARSAYILAN").Checked)
            Deger = "uc"
            FKaydet.PerformClick()
            Assert.True(Bos)
            Assert.Equal(2, AyarSayisi(Sinif))
            Assert.Equal("Ikinci", A.AyarIslem.AyarAdi)
            Assert.Equal({"Birinci", "Ikinci"}, Yukle.ItemLinks.Select(Function(l) l.Item.Caption).ToArray())
            ' Opening the popup refreshes the item states. The entry for Ikinci, the setting just
            ' saved, is disabled, and the other entry stays enabled.
            Ayar.ShowPopup()
            Assert.True(Yukle.ItemLinks(0).Item.Enabled)
            Assert.False(Yukle.ItemLinks(1).Item.Enabled)

            ' Menüden yükleme değerleri AyarGeldi ile verir.
            Yukle.ItemLinks(0).Item.PerformClick()
            Assert.Equal({"Deger=iki"}, Gelen)
            Assert.Equal(Birinci, A.AyarIslem.AyarId)

            ' Yeni açılan menü varsayılan ayarı hemen yükler.
            Gelen.Clear()
            ' The fresh menu loads Birinci, which was saved as default, and delivers its value at
            ' once. The first menu's items are abandoned.
            A = Menu()
            Assert.Equal({"Deger=iki"}, Gelen)

            ' AyarlarFormu verilince kaydetme ev sahibine AyarKaydet olayıyla bırakılır.
            Dim Olay As New List(Of Boolean)
            AddHandler A.AyarKaydet, Sub(f) Olay.Add(f)
            ' Any non-Nothing object switches saving to the AyarKaydet event. Duzelt raises it
            ' with False, Save As with True, and no name dialog opens.
            A.AyarlarFormu = New Object
            Duzelt.PerformClick()
            FKaydet.PerformClick()
            Assert.Equal({False, True}, Olay)

            ' Silme onay ister.
            Ortak.AcilacakPencerede(Sub(f) f.DialogResult = DialogResult.Yes)
            ' After Yes, the loaded setting (Birinci, the default loaded by the new menu) is
            ' deleted. AyarId returns to -1 and one row remains.
            Sil.PerformClick()
            Assert.Equal(-1, A.AyarIslem.AyarId)
            Assert.Equal(1, AyarSayisi(Sinif))

            ' Son ayar da silinince yükleme menüsü boşalır.
            Yukle.ItemLinks(0).Item.PerformClick()
            Ortak.AcilacakPencerede(Sub(f) f.DialogResult = DialogResult.Yes)
            Sil.PerformClick()
            Assert.Equal(0, AyarSayisi(Sinif))
            Assert.Empty(Yukle.ItemLinks)
        Finally
            AyarlarModulu.Ayarlar.KullaniciKodu = OncekiKod
        End Try
    End Sub

    <Fact>
    Public Sub GridAyarMenusuIptalRetVeBosAd()
        Const Sinif As String = "KayitTests_Grid"
        AyarTablosu(Sinif)
        Dim OncekiKod As String = AyarlarModulu.Ayarlar.KullaniciKodu
        AyarlarModulu.Ayarlar.KullaniciKodu = "9107"
        Try
            Dim Gelen As New List(Of String)
            Dim Yukle As New DXSubMenuItem, Ayar As New DXSubMenuItem
            Dim Kaydet As New DXMenuItem, Duzelt As New DXMenuItem, Sil As New DXMenuItem, FKaydet As New DXMenuItem
            ' Same flow as the bar-menu test, but built on DevExpress popup menu items.
            ' GenerateClickEvent and RaiseBeforePopup stand in for clicking and opening.
            Dim G As New GridAyarMenusu("Kayit.dll", Sinif, Ayar, Yukle, Kaydet, Duzelt, Sil, FKaydet)
            Dim Deger As String = "a"
            AddHandler G.AyarVer, Sub() G.AyarEkle("Genislik", Deger)
            AddHandler G.AyarGeldi, Sub(n, d) Gelen.Add(n & "=" & d)
            G.Yukle()

            ' Adsız Tamam olmaz; vazgeçmek kaydetmez.
            Dim TamamAcik As Boolean = True
            ' With no name typed, Tamam is disabled. The callback records this and then cancels,
            ' so no row is written and AyarId stays -1.
            AyarFormunda(Nothing, False, Sub(f) TamamAcik = Bul(Of Button)(f, "BTN_TAMAM").Enabled)
            Kaydet.GenerateClickEvent()
            Assert.False(TamamAcik)
            Assert.Equal(0, AyarSayisi(Sinif))
            Assert.Equal(-1, G.AyarIslem.AyarId)

            AyarFormunda("Dar", False)
            Kaydet.GenerateClickEvent()
            Dim Dar As Integer = G.AyarIslem.AyarId
            Deger = "b"
            AyarFormunda("Genis", False)
            FKaydet.GenerateClickEvent()
            Assert.Equal(2, Yukle.Items.Count)
            Ayar.RaiseBeforePopup()
            ' Genis was saved last, so its entry is disabled and Dar stays selectable.
            Assert.Equal({True, False}, Yukle.Items.Select(Function(i) i.Enabled).ToArray())
            ' Dar was saved while Deger was still a, so loading it delivers Genislik=a.
            Yukle.Items(0).GenerateClickEvent()
            Assert.Equal({"Genislik=a"}, Gelen)
            Assert.Equal(Dar, G.AyarIslem.AyarId)

            ' Silme sorusuna Hayır: satır kalır.
            Ortak.AcilacakPencerede(Sub(f) f.DialogResult = DialogResult.No)
            Sil.GenerateClickEvent()
            Assert.Equal(2, AyarSayisi(Sinif))
            Assert.Equal(Dar, G.AyarIslem.AyarId)

        Finally
            AyarlarModulu.Ayarlar.KullaniciKodu = OncekiKod
        End Try
    End Sub
#End Region

#Region "NetLog"
    <Fact>
    Public Sub NetLogIzleyiciKayitlarDosyaVeHataGoster()
        Ortak.SqlHazirla()
        ' The viewer is opened before Temizle. The clearing can then be observed in the same table
        ' that later receives the new rows.
        Dim Dt As DataTable = IzleyiciAc()
        Try
            NetLog.Temizle()
            Assert.True(Bekle(Function() Dt.Rows.Count = 0))
            NetLog.Uyari("uyarı")
            ' Bilgi is given a start time two seconds in the past, and its SURE column is later
            ' expected to end with ms.
            NetLog.Bilgi("bilgi", Date.Now.AddSeconds(-2))
            NetLog.Okey("tamam")
            NetLog.Hata(New Exception("hata"))
            Dim B As New Sql.SqlIslemleri(SqlSunucu, "TORRIFEN", "sa", "Deneme.1234", False) With {.ExceptionHata = True}
            B.ParametreEkle("@P", 41)
            ' The parameterised query runs through its own connection, and its result 41 + 1 must
            ' be 42. Running it logs a fifth entry of type Q.
            Assert.Equal(42, CInt(B.Sql_Tablo("SELECT @P + 1 AS S").Rows(0)(0)))
            B.Dispose()
            ' Rows reach the table after the calls return, so the count is polled rather than
            ' checked at once.
            Assert.True(Bekle(Function() Dt.Rows.Count = 5))
            Assert.Equal({"W", "I", "O", "E", "Q"}, Dt.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("TIP"))).ToArray())
            Assert.EndsWith(" ms.", CStr(Dt.Rows(1)("SURE")))
            Assert.Equal("hata", CType(Dt.Rows(3)("EX"), Exception).Message)
            Dim Q As DataRow = Dt.Rows(4)
            Assert.Equal("SELECT @P + 1 AS S", CStr(Q("MESAJ")))
            Assert.EndsWith(" ms.", CStr(Q("SURE")))
            ' SQL_PARAMS holds an object that carries both the parameter list and the connection
            ' string the query used.
            Assert.Equal("@P", Q("SQL_PARAMS").paramListe(0).ParameterName)
            Assert.Contains("Initial Catalog=TORRIFEN", CStr(Q("SQL_PARAMS").connectionString))

            ' Seçenekler kayıt defterine yazılır; Not Defteri açıkken kayıt dosyaya da yazılır.
            IzleyicideTikla("CHK_USTTE", True)
            ' TopMost is set on the viewer's thread, so the test polls for it instead of reading
            ' it at once.
            Assert.True(Bekle(Function() Izleyici().TopMost))
            IzleyicideTikla("CHK_USTTE", False)
            IzleyicideTikla("CHK_NOTEPAD", True)
            Assert.True(RegeditIslemleri.OpsiyonelBoolOrtak("NotepadYaz", "ConsoleParam", False))
            ' The file name combines the current date in yyyyMMdd form and the process ID, under a
            ' NetLog folder in AppPath.
            Dim Dosya As String = IO.Path.Combine(AppPath, "NetLog", String.Format("NetLog_{0:yyyyMMdd}_{1}.txt", Date.Now, Process.GetCurrentProcess.Id))
            NetLog.Bilgi("dosyaya yazılan")
            ' The file is read right after the Bilgi call, with no polling. The entry is expected
            ' to be on disk by then.
            Dim Metin As String = IO.File.ReadAllText(Dosya)
            Assert.Contains("Log Tipi: Bilgi" & vbCrLf, Metin)
            Assert.Contains("Mesaj: dosyaya yazılan" & vbCrLf, Metin)
            IzleyicideTikla("CHK_NOTEPAD", False)

            ' İkinci Ac yeni pencere açmaz.
            NetLog.Ac()
            Bekle(Function() False, 1)
            Assert.Equal(1, Application.OpenForms.OfType(Of Form_NetLog).Count())
        Finally
            ' Both flags the checkboxes wrote are reset even if an assertion fails, so the next
            ' run does not start always-on-top or writing to a file.
            RegeditIslemleri.OpsiyonelBoolOrtak("NotepadYaz", "ConsoleParam", False) = False
            RegeditIslemleri.OpsiyonelBoolOrtak("HerZamanUstte", "ConsoleParam", False) = False
            IzleyiciKapat()
        End Try

        ' HataGoster kaydeder ve hata penceresini gösterir.
        Dim Mesaj As String = Nothing
        ' Only the error window's message is captured. Any window that opens is closed, so
        ' HataGoster can return.
        Ortak.AcilacakPencerede(Sub(f)
                                    If TypeOf f Is Form_HataGoster Then Mesaj = Bul(Of DevExpress.XtraEditors.MemoEdit)(f, "TXT_MESAJ").Text
                                    f.Close()
                                End Sub)
        NetLog.HataGoster(New InvalidOperationException("gösterilen hata"))
        Assert.Equal("gösterilen hata", Mesaj)
    End Sub

    <Fact>
    Public Sub SurekliLogVeAyarlarYuklenmedenHicbirSeyYok()
        Ortak.SqlHazirla()
        ' İzleyici kapalıyken kayıtlar yalnız SurekliLog açıksa tutulur; yutulan oturum hatası da kayda geçer.
        RegeditIslemleri.OpsiyonelBoolOrtak("SurekliLog", "ConsoleParam", False) = False
        ' With the viewer closed and SurekliLog off, this entry is dropped and must not appear
        ' once the viewer opens.
        NetLog.Bilgi("tutulmayan")
        RegeditIslemleri.OpsiyonelBoolOrtak("SurekliLog", "ConsoleParam", False) = True
        Try
            NetLog.Bilgi("tutulan")
            ' İzleyici kapalıyken birçok iş parçacığından gelen kayıtların hepsi tutulur.
            Threading.Tasks.Parallel.For(0, 400, Sub(i) NetLog.Bilgi("paralel"))
            ' The update targets a database name that does not exist. The exception is caught, but
            ' it must still leave an E entry in the log.
            Entegrasyon.SessionGuncelle(New Sql.SqlIslemleri(SqlSunucu, "TORRIFEN", "sa", "Deneme.1234", False), "KAYITYOKVT", "KAYITYOKVT", Enums.EntegrasyonTipi.Trade, 1, 1)
            Dim Dt As DataTable = IzleyiciAc()
            ' Each entry becomes its type letter followed by its message. For example,
            ' Bilgi("tutulan") becomes Itutulan.
            Dim Mesajlar = Function() Dt.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("TIP")) & CStr(r("MESAJ"))).ToList()
            Assert.True(Bekle(Function() Mesajlar().Contains("Itutulan")))
            Assert.Contains("ESession kaydı sırasında bir hata oluştu !", Mesajlar())
            Assert.DoesNotContain("Itutulmayan", Mesajlar())
            Assert.Equal(400, Mesajlar().Where(Function(m) m = "Iparalel").Count())
            Assert.True(Bul(Of CheckBox)(Izleyici(), "CHK_SUREKLI").Checked)
            ' Unchecking the box writes False back to the registry, which the next line reads.
            IzleyicideTikla("CHK_SUREKLI", False)
            Assert.False(RegeditIslemleri.OpsiyonelBoolOrtak("SurekliLog", "ConsoleParam", False))
        Finally
            RegeditIslemleri.OpsiyonelBoolOrtak("SurekliLog", "ConsoleParam", False) = False
            IzleyiciKapat()
        End Try

        ' Ayarlar yüklenmemişken: izleyici açılmaz, hata gösterilmez, yetki ve ayar nesneleri kurulmaz.
        AyarlarModulu.Ayarlar.AyarlarYuklendi = False
        Dim Gosterildi As Boolean
        ' The timer ticks on the test thread during Bekle's DoEvents. It closes any error window
        ' that appears and records that one was shown.
        Using Kapatici As New Timer With {.Interval = 100}
            AddHandler Kapatici.Tick, Sub()
                                          For Each F In Application.OpenForms.OfType(Of Form_HataGoster).ToList()
                                              Gosterildi = True
                                              F.Close()
                                          Next
                                      End Sub
            Kapatici.Start()
            Try
                NetLog.Ac()
                NetLog.HataGoster(New Exception("gösterilmez"))
                Bekle(Function() False, 1)
                Assert.Null(Izleyici())
                Assert.False(Gosterildi)
                ' The KullYetki constructor must throw, and its message must mention that settings
                ' are not loaded. The AyarMenusu constructor only has to throw.
                Assert.Contains("Ayarlar yüklenmediği", Assert.ThrowsAny(Of Exception)(Function() New KullYetki("kayittest", False)).Message)
                Assert.ThrowsAny(Of Exception)(Function() New AyarMenusu("Kayit.dll", "KayitTests_Ayar"))
            Finally
                Kapatici.Stop()
                ' Reloads settings in Finally so later tests in the same process are not left with
                ' AyarlarYuklendi set to False.
                AyarlarModulu.Ayarlar.AyarlariYukle()
            End Try
        End Using
    End Sub
#End Region
End Class

' DLLIslemleri (eklenti modülleri) testleri: tests/Eklenti'den derlenen Eklenti.dll'i bir ev sahibi program gibi
' yükler, tarar ve açar. Lisans ve demo kontrolleri bu makinede kayıt olmadığı için reddeder.
Public Class ModulTests
    ''' <summary>
    ''' Read once when the class is initialised; A2 is the SQL server entry of netwb.ayar, and only
    ''' the SQL-backed permission test uses it.
    ''' </summary>
    Private Shared ReadOnly SqlSunucu As String = Ortak.Ayar("A2")

    Public Sub New()
        ' Settings are loaded before each test, and the shared flag in Ortak makes repeated calls
        ' do nothing.
        Ortak.AyarlariYukle()
    End Sub

    ''' <summary>Derlenen Eklenti.dll'i (gerekirse .pdb'siyle) testin kendi klasörüne kopyalar.</summary>
    Private Shared Function Kopya(Ad As String, Optional PdbIle As Boolean = False) As String
        ' The source is the folder the test assembly runs from, where the built Eklenti.dll and
        ' Eklenti.pdb sit.
        Dim Kaynak As String = IO.Path.GetDirectoryName(GetType(ModulTests).Assembly.Location)
        ' Each test passes its own name, so each test here works on its own path, and cached loads
        ' for one path are not reused by another test.
        Dim Klasor As String = Ortak.GeciciKlasor("Modul_" & Ad)
        Dim Yol As String = IO.Path.Combine(Klasor, "Eklenti.dll")
        IO.File.Copy(IO.Path.Combine(Kaynak, "Eklenti.dll"), Yol, True)
        ' A pdb left over from an earlier run is removed first, so whether one sits beside the
        ' copy depends only on PdbIle.
        IO.File.Delete(IO.Path.Combine(Klasor, "Eklenti.pdb"))
        If PdbIle Then IO.File.Copy(IO.Path.Combine(Kaynak, "Eklenti.pdb"), IO.Path.Combine(Klasor, "Eklenti.pdb"), True)
        Return Yol
    End Function

    Private Shared Function TanimlamaSayisi() As Integer
        ' The slot is Nothing until a count is stored there, and Nothing reads as 0; tests compare
        ' before and after values, so counts left by other tests do not matter.
        Return CInt(If(AppDomain.CurrentDomain.GetData("EklentiTanimlamalar"), 0))
    End Function

    <Fact>
    Public Sub Yukle_OnbellekYenidenYuklemeVeOlay()
        Dim Yol As String = Kopya("Yukle")
        Dim Olaylar As New List(Of String)
        Dim Dinleyici As NFEvents.dllYukleniyorEventHandler = Sub(y) Olaylar.Add(y)
        AddHandler NFEvents.dllYukleniyor, Dinleyici
        Try
            Dim A1 = DLLIslemleri.Yukle(Yol)
            Assert.Equal("Eklenti", A1.GetName.Name)
            ' With the same path and the same timestamp the cached assembly is returned, yet the
            ' event still fires, hence two entries for two calls.
            Assert.Same(A1, DLLIslemleri.Yukle(Yol))
            Assert.Equal({Yol, Yol}, Olaylar)

            ' A newer write time makes the cache treat the file as changed and load it again.
            IO.File.SetLastWriteTime(Yol, DateTime.Now.AddMinutes(1))
            Dim A2 = DLLIslemleri.Yukle(Yol)
            Assert.NotSame(A1, A2)
            Assert.Same(A2, DLLIslemleri.Yukle(Yol))

            ' gecmisTemizle empties the cache, so even an unchanged file is loaded anew.
            DLLIslemleri.gecmisTemizle()
            Dim A3 = DLLIslemleri.Yukle(Yol)
            Assert.NotSame(A2, A3)
            ' There are five events, one per Yukle call in this block: the first load, its cache
            ' hit, the reload, its cache hit and the load after clearing.
            Assert.Equal(5, Olaylar.Count)
        Finally
            ' The event is shared, so a handler left attached would keep adding entries to this
            ' list during later tests.
            RemoveHandler NFEvents.dllYukleniyor, Dinleyici
        End Try
    End Sub

    <Fact>
    Public Sub Yukle_PdbDegisimiEksikDosyaVeAcilisKontrolReddi()
        ' Yanına .pdb gelen ya da giden modül yeniden yüklenir.
        Dim Yol As String = Kopya("YuklePdb")
        Dim A1 = DLLIslemleri.Yukle(Yol)
        ' The pdb is copied beside the already loaded dll, and the next call must treat this as a
        ' change.
        IO.File.Copy(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(ModulTests).Assembly.Location), "Eklenti.pdb"), IO.Path.ChangeExtension(Yol, ".pdb"))
        Dim A2 = DLLIslemleri.Yukle(Yol)
        Assert.NotSame(A1, A2)
        Assert.Same(A2, DLLIslemleri.Yukle(Yol))
        IO.File.Delete(IO.Path.ChangeExtension(Yol, ".pdb"))
        ' Deleting the pdb again also counts as a change, so a third assembly comes back.
        Assert.NotSame(A2, DLLIslemleri.Yukle(Yol))

        ' Olmayan dosya: Nothing, olay yok.
        Dim Olaylar As Integer
        Dim Dinleyici As NFEvents.dllYukleniyorEventHandler = Sub(y) Olaylar += 1
        AddHandler NFEvents.dllYukleniyor, Dinleyici
        Try
            Assert.Null(DLLIslemleri.Yukle(IO.Path.Combine(IO.Path.GetDirectoryName(Yol), "Yok.dll")))
            Assert.Equal(0, Olaylar)
        Finally
            RemoveHandler NFEvents.dllYukleniyor, Dinleyici
        End Try

        ' AcilisKontrol kapısı reddedince modül yüklenmez, hiçbir sınıf açılmaz; ret önbelleğe girmez.
        Dim Kapali As String = Kopya("YukleKapali")
        ' Setting this variable makes the gate refuse for the block below; Finally clears it so
        ' that other tests are unaffected.
        Environment.SetEnvironmentVariable("EKLENTI_KAPALI", "1")
        Try
            Assert.Null(DLLIslemleri.Yukle(Kapali))
            ' Each entry point reports the refusal in its own way: an empty list, Nothing or
            ' False.
            Assert.Empty(DLLIslemleri.Tara(Kapali, False, False))
            Assert.Null(DLLIslemleri.Ekle(Kapali, "Form", False, False))
            Assert.False(DLLIslemleri.YetkiKontrol(Kapali, "Form", False, False))
            Assert.Null(DLLIslemleri.Eklentileri(Kapali, False))
        Finally
            Environment.SetEnvironmentVariable("EKLENTI_KAPALI", Nothing)
        End Try
        ' Once the variable is gone the same path loads, so the refusal was not cached.
        Assert.NotNull(DLLIslemleri.Yukle(Kapali))
    End Sub

    <Fact>
    Public Sub Tara_MenuGirisleriVeYetkileri()
        Dim Yol As String = Kopya("Tara")
        ' Named arguments turn off the licence check and make failures return rather than throw.
        Dim Liste = DLLIslemleri.Tara(Yol, LisansKontrol:=False, HataFirlat:=False)
        ' Ordinal sorting makes the comparison independent of the order Tara returns; only these
        ' two classes appear, not Kapali, which the DLL also holds.
        Assert.Equal({"Form", "Liste"}, Liste.Select(Function(d) d.ClassAdi).OrderBy(Function(s) s, StringComparer.Ordinal))

        ' Shared özellikler kurucu çalıştırmadan okunur; verilmeyenler varsayılanlarını alır.
        Dim F = Liste.Single(Function(d) d.ClassAdi = "Form")
        Assert.Equal("Deneme Formu", F.RaporTanimi)
        Assert.Equal("Deneme Formu", F.MenuAdi)
        Assert.Equal("Testler", F.Kategori)
        Assert.Equal(Enums.DLLTipi.Rapor, F.DLLTipi)
        Assert.False(F.YetkiSilme)
        Assert.True(F.YetkiGoruntuleme AndAlso F.YetkiYeniKayit AndAlso F.YetkiDuzeltme)
        Assert.True(F.MenudeGozuksun AndAlso F.Yetkilendirilsin)
        Assert.False(F.MdiParentMi)
        Assert.Equal(-1, F.AktifGrafikTipi)
        Assert.Equal("v2.3", F.Versiyonu)
        ' Yolu, DLLDosyaAdi and DosyaBoyutu come from the scanned file itself: its full path, its
        ' file name and its length in bytes.
        Assert.Equal(Yol, F.Yolu)
        Assert.Equal("Eklenti.dll", F.DLLDosyaAdi)
        Assert.Equal(New IO.FileInfo(Yol).Length, F.DosyaBoyutu)

        ' Örnek özellikli sınıf kurularak okunur; hata veren üye yalnız kendi varsayılanına düşer.
        Dim L = DLLIslemleri.Tara(Yol, False, False).Single(Function(d) d.ClassAdi = "Liste")
        Assert.Equal("Deneme Listesi", L.RaporTanimi)
        Assert.False(L.MenudeGozuksun)
        Assert.Equal(String.Empty, L.Kategori)
        Assert.Equal(Enums.DLLTipi.Modul, L.DLLTipi)

        ' A missing file gives an empty list rather than Nothing.
        Assert.Empty(DLLIslemleri.Tara(IO.Path.Combine(IO.Path.GetDirectoryName(Yol), "Yok.dll"), False, False))
    End Sub

    <Fact>
    Public Sub Ekle_SinifOrnegiVeTanimlamalar()
        Dim Yol As String = Kopya("Ekle")
        Dim Once As Integer = TanimlamaSayisi()
        ' Without a class name Ekle opens the Form class, returned as a late-bound Object.
        Dim F As Object = DLLIslemleri.Ekle(Yol, LisansKontrol:=False, HataFirlat:=False)
        Assert.Equal("Eklenti.Form", F.GetType.FullName)
        ' The instance is a real Windows Forms form, so it is disposed before the test goes on.
        Assert.IsAssignableFrom(Of Form)(F)
        F.Dispose()
        ' Opening a class raises the counter by exactly one.
        Assert.Equal(Once + 1, TanimlamaSayisi())

        Dim L As Object = DLLIslemleri.Ekle(Yol, "Liste", False, False)
        Assert.Equal("Deneme Listesi", L.RaporTanimi)
        ' A second class from the same file leaves the counter unchanged, so the count does not
        ' grow with each Ekle call.
        Assert.Equal(Once + 1, TanimlamaSayisi())
    End Sub

    <Fact>
    Public Sub Cagir_SinifOrnegi()
        Dim Yol As String = Kopya("Cagir")
        Dim Once As Integer = TanimlamaSayisi()
        ' Cagir also opens the Form class when no class name is given.
        Dim F As Object = DLLIslemleri.Cagir(Yol, LisansKontrol:=False)
        Assert.Equal("Eklenti.Form", F.GetType.FullName)
        F.Dispose()
        ' Cagir ne Tanimlamalar'ı kurar ne de sınıfın AcilisKontrol özelliğine bakar.
        Assert.Equal(Once, TanimlamaSayisi())
        ' Kapali, which Ekle refuses, does open through Cagir.
        Assert.Equal("Eklenti.Kapali", DLLIslemleri.Cagir(Yol, "Kapali", False).GetType.FullName)
    End Sub

    <Fact>
    Public Sub Ekle_Cagir_HataYollari()
        Dim Yol As String = Kopya("EkleHata")
        Dim Yok As String = IO.Path.Combine(IO.Path.GetDirectoryName(Yol), "Yok.dll")
        ' Sınıfın AcilisKontrol özelliği False ise Ekle açmaz.
        Assert.Null(DLLIslemleri.Ekle(Yol, "Kapali", False, False))
        ' Olmayan sınıf ve olmayan dosya.
        Assert.Null(DLLIslemleri.Ekle(Yol, "YokSinif", False, False))
        Assert.Null(DLLIslemleri.Ekle(Yok, "Form", False, False))
        ' With HataFirlat False, Cagir returns Nothing for a missing class or file, just as Ekle
        ' does.
        Assert.Null(DLLIslemleri.Cagir(Yol, "YokSinif", False, False))
        Assert.Null(DLLIslemleri.Cagir(Yok, "Form", False, False))
        ' HataFirlat ile Cagir hatayı fırlatır.
        Dim Ex = Assert.ThrowsAny(Of Exception)(Function() DLLIslemleri.Cagir(Yol, "YokSinif", False, True))
        ' The message names the class with the Eklenti namespace prefix.
        Assert.Contains("Eklenti.YokSinif sınıfı yüklenemedi!", Ex.Message)
        Ex = Assert.ThrowsAny(Of Exception)(Function() DLLIslemleri.Cagir(Yok, "Form", False, True))
        ' A missing file gives a different message, saying the file may have been deleted.
        Assert.Contains("silinmiş olabilir", Ex.Message)
    End Sub

    <Fact>
    Public Sub Eklentileri_Bagimliliklar()
        Dim Yol As String = Kopya("Eklentileri")
        ' Eklentileri lists the names of the assemblies the DLL references, here the TorriFen.v18
        ' host library, Windows Forms and the core library among them.
        Dim Adlar = DLLIslemleri.Eklentileri(Yol, False).Select(Function(a) a.Name).ToList()
        Assert.Contains("TorriFen.v18", Adlar)
        Assert.Contains("System.Windows.Forms", Adlar)
        Assert.Contains("mscorlib", Adlar)
        ' For a missing file it returns Nothing, whereas Tara returns an empty list.
        Assert.Null(DLLIslemleri.Eklentileri(IO.Path.Combine(IO.Path.GetDirectoryName(Yol), "Yok.dll"), False))
    End Sub

    <Fact>
    Public Sub Versiyonu_DosyaSurumu()
        Dim Yol As String = Kopya("Versiyonu")
        Assert.Equal("v2.3", DLLIslemleri.Versiyonu(Yol))
        Assert.Equal("2.3.4.5", DLLIslemleri.Versiyonu(Yol, OrjVersiyonVer:=True))
        ' A missing file gives Nothing.
        Assert.Null(DLLIslemleri.Versiyonu(IO.Path.Combine(IO.Path.GetDirectoryName(Yol), "Yok.dll")))
    End Sub

    <Fact>
    Public Sub GetGuid_GetPublicKeyToken()
        Dim Asm = DLLIslemleri.Yukle(Kopya("Kimlik"))
        ' GetGuid returns the DLL's GUID text as it stands, and an empty string for the test
        ' assembly.
        Assert.Equal("3f2a6c1e-9b7d-4e58-a0c4-5d1e8f7b2a90", DLLIslemleri.GetGuid(Asm))
        Assert.Equal(String.Empty, DLLIslemleri.GetGuid(GetType(ModulTests).Assembly))
        ' An unsigned assembly gives None, while a signed one gives its token as lower-case hex,
        ' as the assembly that defines Object shows.
        Assert.Equal("None", DLLIslemleri.GetPublicKeyToken(Asm))
        Assert.Equal("b77a5c561934e089", DLLIslemleri.GetPublicKeyToken(GetType(Object).Assembly))
    End Sub

    <Fact>
    Public Sub YetkiKontrol_YoneticiVeYetkisiz()
        Dim Yol As String = Kopya("Yetki")
        Dim Onceki As KullYetki = Genel.NFKulYetki
        Try
            ' The second argument marks the user as an administrator, so no permission rows are
            ' needed.
            Genel.NFKulYetki = New KullYetki("yonetici", True)
            Assert.True(DLLIslemleri.YetkiKontrol(Yol, "Form", False, False))
            ' Without a class name the default class is checked.
            Assert.True(DLLIslemleri.YetkiKontrol(Yol, LisansKontrol:=False, HataFirlat:=False))
            ' Yönetici de olsa olmayan sınıf ve olmayan dosya reddedilir.
            Assert.False(DLLIslemleri.YetkiKontrol(Yol, "YokSinif", False, False))
            Assert.False(DLLIslemleri.YetkiKontrol(IO.Path.Combine(IO.Path.GetDirectoryName(Yol), "Yok.dll"), "Form", False, False))
            ' Ev sahibi yetki nesnesi vermediyse izin yok.
            Genel.NFKulYetki = Nothing
            Assert.False(DLLIslemleri.YetkiKontrol(Yol, "Form", False, False))
        Finally
            ' NFKulYetki is shared state, so the previous value is restored even when an assertion
            ' fails.
            Genel.NFKulYetki = Onceki
        End Try
    End Sub

    <Fact>
    Public Sub YetkiKontrol_KullaniciYetkisiSqldenOkunur()
        Dim Yol As String = Kopya("YetkiSql")
        ' Ev sahibi oturum açınca bağlantıyı ve kullanıcının yetki nesnesini kurar (burada .ci/run'ın SQL yerine geçeni).
        Dim OncekiBaglanti As String = Sql.BaglantiKodu
        Dim Onceki As KullYetki = Genel.NFKulYetki
        Try
            ' The database is first created through master, because the connection string set
            ' below points at TORRIFEN and needs it to exist.
            Using Bag As New SqlClient.SqlConnection(Sql.YeniSqlBaglantiCumlesi(SqlSunucu, "master", "sa", "Deneme.1234"))
                Bag.Open()
                Using Kmt As New SqlClient.SqlCommand("IF NOT EXISTS (SELECT * FROM sys.databases WHERE name = 'TORRIFEN') CREATE DATABASE TORRIFEN", Bag)
                    Kmt.ExecuteNonQuery()
                End Using
            End Using
            Sql.BaglantiKodu = Sql.YeniSqlBaglantiCumlesi(SqlSunucu, "TORRIFEN", "sa", "Deneme.1234")
            ' Tables are created only when absent, so reruns against the same server work.
            Sql_Kos("IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'TBLKULLANICI') CREATE TABLE TBLKULLANICI (ID INT IDENTITY(1,1) PRIMARY KEY, KULADI NVARCHAR(50))" & vbCrLf &
                    "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'TBLKULLANICIYETKI') CREATE TABLE TBLKULLANICIYETKI (KUL_KOD INT, RAPOR NVARCHAR(100), CLASS NVARCHAR(100), GORUNTULEME NVARCHAR(1), YENIKAYIT NVARCHAR(1), DUZELTME NVARCHAR(1), SILME NVARCHAR(1))" & vbCrLf &
                    "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'TBLKULLANICIYETKIO') CREATE TABLE TBLKULLANICIYETKIO (KUL_KOD INT, RAPOR NVARCHAR(100), CLASS NVARCHAR(100), KODU NVARCHAR(50), YETKI NVARCHAR(1))", False, True)
            ' The test user and its rows are deleted and inserted again so each run starts from
            ' the same data; the new IDENTITY value differs between runs, which is why the rights
            ' rows take the ID by subquery. E grants a right and an empty value does not, so Form
            ' gets only viewing and Liste gets everything except viewing.
            Sql_Kos("DELETE FROM TBLKULLANICIYETKI WHERE KUL_KOD IN (SELECT ID FROM TBLKULLANICI WHERE KULADI = 'eklentitest')" & vbCrLf &
                    "DELETE FROM TBLKULLANICI WHERE KULADI = 'eklentitest'" & vbCrLf &
                    "INSERT INTO TBLKULLANICI (KULADI) VALUES ('eklentitest')" & vbCrLf &
                    "INSERT INTO TBLKULLANICIYETKI (KUL_KOD, RAPOR, CLASS, GORUNTULEME, YENIKAYIT, DUZELTME, SILME) SELECT ID, 'Eklenti.dll', 'Form', 'E', '', '', '' FROM TBLKULLANICI WHERE KULADI = 'eklentitest'" & vbCrLf &
                    "INSERT INTO TBLKULLANICIYETKI (KUL_KOD, RAPOR, CLASS, GORUNTULEME, YENIKAYIT, DUZELTME, SILME) SELECT ID, 'Eklenti.dll', 'Liste', '', 'E', 'E', 'E' FROM TBLKULLANICI WHERE KULADI = 'eklentitest'", False, True)

            ' This is a non-administrator user whose rights are looked up in the tables filled
            ' above.
            Genel.NFKulYetki = New KullYetki("eklentitest", False, False)
            Assert.True(DLLIslemleri.YetkiKontrol(Yol, "Form", False, False))
            ' Görüntüleme hakkı olmayan ve hiç kaydı olmayan sınıf reddedilir.
            Assert.False(DLLIslemleri.YetkiKontrol(Yol, "Liste", False, False))
            Assert.False(DLLIslemleri.YetkiKontrol(Yol, "Kapali", False, False))
        Finally
            Genel.NFKulYetki = Onceki
            ' The connection string is put back together with the user, so later tests reach their
            ' own database.
            Sql.BaglantiKodu = OncekiBaglanti
        End Try
    End Sub

    <Fact>
    Public Sub LisansVeDemoKontrolleriReddeder()
        ' Bu makinede lisans kaydı yok: her kontrol reddeder.
        Dim Yol As String = Kopya("Lisans")
        ' The licence account read from the registry is empty on this machine.
        Assert.Equal(String.Empty, RegeditIslemleri.LisansAnaHesap)
        Assert.False(DllLisansliMi(Yol))
        Assert.True(DllDemoMu("Eklenti.dll"))
        Assert.True(DllDemoDolduMu("Eklenti.dll"))
        ' The three ByRef outputs start as True, True and x, so the assertions below prove the
        ' call overwrites each one.
        Dim Var As Boolean = True, Gecerli As Boolean = True, Anahtar As String = "x"
        LisansAnahtariKontrol(Var, Gecerli, Anahtar)
        Assert.False(Var)
        Assert.False(Gecerli)
        Assert.Equal(String.Empty, Anahtar)
        ' Sistem modülleri demo sayılmaz.
        Assert.False(DllDemoMu(ModulAdlari.Ajanda))
        Assert.False(DllDemoDolduMu(ModulAdlari.Ajanda))

        ' LisansKontrol:=True ile modül taranmaz, açılmaz, yetki verilmez.
        Dim Onceki As KullYetki = Genel.NFKulYetki
        Try
            ' Even an administrator is refused once LisansKontrol is True.
            Genel.NFKulYetki = New KullYetki("yonetici", True)
            Assert.Empty(DLLIslemleri.Tara(Yol, True, False))
            Assert.Null(DLLIslemleri.Ekle(Yol, "Form", True, False))
            Assert.Null(DLLIslemleri.Cagir(Yol, "Form", True, False))
            Assert.False(DLLIslemleri.YetkiKontrol(Yol, "Form", True, False))
            Dim Ex = Assert.ThrowsAny(Of Exception)(Function() DLLIslemleri.Cagir(Yol, "Form", True, True))
            ' With HataFirlat the refusal is thrown, and its message asks the user to report the
            ' problem to an address.
            Assert.Contains("adresine bildirin", Ex.Message)
        Finally
            Genel.NFKulYetki = Onceki
        End Try
    End Sub
End Class

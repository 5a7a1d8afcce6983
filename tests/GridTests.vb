' Rehberler, veri gösterimleri, kod listeleri, grid görünümü, menüleri, verisi ve satırları, çok kelimeli filtre ve filtre satırı editörü.
Imports System.Reflection
Imports DevExpress.Data.Filtering
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Menu
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraPivotGrid

''' <summary>
''' Tests the grid, lookup ("rehber"), combo, layout-saving and filter helpers through real WinForms
''' forms. GridFormu builds a form around a GridView bound to a fresh four-row customer table. Cagir
''' invokes Control's protected On* methods by reflection to simulate keys, clicks and drags without
''' real input. Any dialog a call opens is answered by a handler queued with Ortak.AcilacakPencerede
''' (directly or through Yanitla and RehberdeSec), so that queuing must come before the call. Tests
''' that use SQL first run SqlHazirla to rebuild TEST_CARI; layout tests open, change, close and
''' reopen a form to check what was persisted.
''' </summary>
Public Class GridTests
    ''' <summary>
    ''' Server name written into the registry by the database layout test, so that SqlIslemleri
    ''' connections reach the same server as the test's own SQL.
    ''' </summary>
    Private Shared ReadOnly SqlSunucu As String = Ortak.Ayar("A2")

    Public Sub New()
        ' xUnit creates a new instance for each test, so settings are loaded again before every
        ' test.
        Ortak.AyarlariYukle()
    End Sub

#Region "Yardımcılar"
    ' Ev sahibinin formları gibi bu derlemenin formu (TBLAYAR'da RAPOR formun derlemesidir).
    Private Class TestFormu
        Inherits Form
    End Class

    ''' <summary>
    ''' Returns a new table on each call, so a test can change rows without affecting other tests.
    ''' The names are chosen for the multi-word filter tests: "Ali Veli", "Veli Ali" and "ali can
    ''' veli" contain both words in different orders and cases, while "Ayşe Can" contains neither.
    ''' The table name CARILER becomes the window title in the data-display test.
    ''' </summary>
    Private Shared Function Cariler() As DataTable
        Dim Dt As New DataTable("CARILER")
        Dt.Columns.Add("KOD", GetType(String))
        Dt.Columns.Add("AD", GetType(String))
        Dt.Columns.Add("BAKIYE", GetType(Integer))
        Dt.Rows.Add("C1", "Ali Veli", 10)
        Dt.Rows.Add("C2", "Ayşe Can", 20)
        Dt.Rows.Add("C3", "Veli Ali", 30)
        Dt.Rows.Add("C4", "ali can veli", 40)
        Return Dt
    End Function

    ''' <summary>
    ''' Builds a TestFormu named FormAdi with the grid docked to fill it and returns the grid's
    ''' MainView. FormAdi and the fixed view name DGV_TEST make up the layout keys the layout tests
    ''' read back. Passing Gc lets a test supply an NFCustomGridControl. Goster=False leaves the
    ''' form hidden, so layout saving can be attached before it is shown.
    ''' </summary>
    Private Shared Function GridFormu(Dt As DataTable, FormAdi As String, Optional Goster As Boolean = True, Optional Gc As GridControl = Nothing) As GridView
        Dim F As New TestFormu With {.Name = FormAdi, .Size = New Size(500, 400)}
        Gc = If(Gc, New GridControl)
        Gc.Dock = DockStyle.Fill
        F.Controls.Add(Gc)
        Dim V As GridView = CType(Gc.MainView, GridView)
        V.Name = "DGV_TEST"
        ' Dt may be Nothing; the grid then has no columns until the test adds them.
        Gc.DataSource = Dt
        If Goster Then F.Show()
        Return V
    End Function

    Private Shared Function Formu(V As GridView) As Form
        Return V.GridControl.FindForm()
    End Function

    ''' <summary>
    ''' Reads KOD for handles 0 to RowCount-1, that is, in visible order. The result therefore
    ''' reflects sorting, filtering, drag moves and deletions; after sorting BAKIYE descending it
    ''' gives C4, C3, C2, C1.
    ''' </summary>
    Private Shared Function Kodlar(V As GridView) As String()
        Return Enumerable.Range(0, V.RowCount).Select(Function(h) CStr(V.GetRowCellValue(h, "KOD"))).ToArray()
    End Function

    ''' <summary>
    ''' Looks up Control's non-public instance method, such as OnKeyDown or OnMouseUp, and invokes
    ''' it on C. Because these methods are virtual, the grid's own override runs as if Windows had
    ''' delivered the input.
    ''' </summary>
    Private Shared Sub Cagir(C As Control, Olay As String, E As EventArgs)
        GetType(Control).GetMethod(Olay, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(C, {E})
    End Sub

    Private Shared Sub Tus(C As Control, Tuslar As Keys)
        Cagir(C, "OnKeyDown", New KeyEventArgs(Tuslar))
    End Sub

    ''' <summary>
    ''' Returns a point in grid client coordinates, 30 pixels in from the row's left edge and
    ''' halfway down it. It reads the current view info, so the row must be laid out on screen.
    ''' </summary>
    Private Shared Function Nokta(V As GridView, Satir As Integer) As Point
        Dim B As Rectangle = CType(V.GetViewInfo(), GridViewInfo).GetGridRowInfo(Satir).Bounds
        Return New Point(B.X + 30, B.Y + B.Height \ 2)
    End Function

    ''' <summary>İmleci P'ye getirip sağ tıklar; PopupMenuShowing işleyicilerinin doldurduğu menüyü göstermeden verir.</summary>
    Private Shared Function SagTik(V As GridView, P As Point) As GridViewMenu
        ' The handler keeps the menu the grid built and sets Allow to False, so the menu is never
        ' shown and the test does not block.
        Dim Menu As GridViewMenu = Nothing
        Dim Yakala As GridView.PopupMenuShowingEventHandler = Sub(s, e)
            Menu = e.Menu
            e.Allow = False
        End Sub
        AddHandler V.PopupMenuShowing, Yakala
        ' The cursor is also moved to P, so code that reads the current mouse position sees the
        ' same point as the event arguments.
        Cursor.Position = V.GridControl.PointToScreen(P)
        Cagir(V.GridControl, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, P.X, P.Y, 0))
        ' The handler is removed so later menus in the same test open normally. Menu stays Nothing
        ' if no menu event was raised.
        RemoveHandler V.PopupMenuShowing, Yakala
        Return Menu
    End Function

    ''' <summary>
    ''' First throws if no item has that caption. GenerateClickEvent runs the item's click handler
    ''' as if the user had chosen it.
    ''' </summary>
    Private Shared Sub Tikla(Menu As DevExpress.Utils.Menu.DXSubMenuItem, Baslik As String)
        Menu.Items.First(Function(i) i.Caption = Baslik).GenerateClickEvent()
    End Sub

    ''' <summary>
    ''' Returns the first control of type T among Altlar(F), optionally matched by Name. First
    ''' throws when there is no match, so a wrong name fails the test at once.
    ''' </summary>
    Private Shared Function Bul(Of T As Control)(F As Control, Optional Ad As String = Nothing) As T
        Return Altlar(F).OfType(Of T).First(Function(c) Ad Is Nothing OrElse c.Name = Ad)
    End Function

    Private Shared Function Gv(F As Control) As GridView
        Return CType(Bul(Of GridControl)(F).MainView, GridView)
    End Function

    ''' <summary>
    ''' The next window to open gets DialogResult=Yanit, which closes a modal dialog with that
    ''' answer.
    ''' </summary>
    Private Shared Sub Yanitla(Yanit As DialogResult)
        Ortak.AcilacakPencerede(Sub(f) f.DialogResult = Yanit)
    End Sub

    ''' <summary>Açılacak rehberde Aranan'ı arar, ilk satırı seçer; Aranan Nothing ise vazgeçer.</summary>
    Private Shared Sub RehberdeSec(Aranan As String)
        ' Nothing means the next lookup window is cancelled instead of searched.
        If Aranan Is Nothing Then Yanitla(DialogResult.Cancel) : Return
        ' Fills the search box and presses OK; the calling test then expects the first row of the
        ' search result to be returned.
        Ortak.AcilacakPencerede(Sub(f)
            Bul(Of TextEdit)(f, "TXT_ARA").Text = Aranan
            Bul(Of Button)(f, "BTN_TAMAM").PerformClick()
        End Sub)
    End Sub

    ''' <summary>
    ''' Creates TEST_CARI if missing, empties it and inserts KOD and AD of the four Cariler rows
    ''' (BAKIYE is not stored). SQL lookups therefore see the same four codes as the in-memory
    ''' table.
    ''' </summary>
    Private Shared Sub SqlHazirla()
        Ortak.SqlHazirla()
        Sql_Kos("IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'TEST_CARI') CREATE TABLE TEST_CARI (KOD NVARCHAR(10), AD NVARCHAR(50))" & vbCrLf &
                "DELETE FROM TEST_CARI" & vbCrLf & String.Concat(Cariler().Rows.Cast(Of DataRow).Select(Function(r) "INSERT INTO TEST_CARI (KOD, AD) VALUES (N'" & r(0) & "', N'" & r(1) & "')" & vbCrLf)), False, True)
    End Sub

    ''' <summary>
    ''' Untyped two-column table with no rows, used as the target grid that F3 lookups write into.
    ''' </summary>
    Private Shared Function Siparisler() As DataTable
        Dim Dt As New DataTable
        Dt.Columns.Add("CARI_KOD")
        Dt.Columns.Add("CARI_AD")
        Return Dt
    End Function
#End Region

    ''' <summary>
    ''' Checks that the chosen lookup row is written to text boxes (by SQL, by DataTable, and with a
    ''' code box only) and, through F3, into the focused grid row.
    ''' </summary>
    <Fact>
    Public Sub Rehber_SecilenSatirKutularaVeGridSatirinaYazilir()
        SqlHazirla()
        Dim Kod As New TextEdit, Ad As New TextEdit
        RehberdeSec("Ayşe")
        ' Column index 0 goes to Kod and column index 1 to Ad; a search for "Ayşe" leaves only C2.
        Assert.Equal(DialogResult.OK, RehberAc("Cariler", "SELECT KOD, AD FROM TEST_CARI", Kod, Ad, 0, 1, 1))
        Assert.Equal({"C2", "Ayşe Can"}, {Kod.EditValue, Ad.EditValue})
        RehberdeSec("Veli A")
        ' Index 2 is BAKIYE, so Ad receives the integer 30 from C3, not a name.
        Assert.Equal(DialogResult.OK, RehberAcDt("Cariler", Cariler(), Kod, Ad, 0, 2, 1))
        Assert.Equal({"C3", 30}, {Kod.EditValue, Ad.EditValue})
        RehberdeSec("C4")
        Assert.Equal(DialogResult.OK, RehberDt("Cariler", Cariler(), Kod))
        Assert.Equal("C4", Kod.EditValue)
        ' Gridde F3 odaktaki satıra kodu ve tanımı yazar.
        Dim Siparis As DataTable = Siparisler()
        Siparis.Rows.Add("", "")
        Dim V As GridView = GridFormu(Siparis, "Form_J23")
        Dim DxG As New DxGrid(V)
        ' Ties a lookup to the CARI_KOD column, writing result column 0 into CARI_KOD and result
        ' column 1 into CARI_AD.
        DxG.Rehber("Cariler", "SELECT KOD, AD FROM TEST_CARI", V.Columns("CARI_KOD"), 0, V.Columns("CARI_AD"), 1, 1)
        DxG.GridKeydownRehberAcEventEkle()
        ' F3 opens the lookup bound to the focused column, so CARI_KOD must be focused.
        V.FocusedColumn = V.Columns("CARI_KOD")
        RehberdeSec("Veli A")
        Tus(V.GridControl, Keys.F3)
        ' ItemArray compares both cells of the only row, so the code and the name are both
        ' checked.
        Assert.Equal({"C3", "Veli Ali"}, Siparis.Rows(0).ItemArray)
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub Rehber_HazirFormSatirSiniriVazgecYeniSatirVeSorguDegisimi()
        SqlHazirla()
        Dim Kod As New TextEdit, Gorulen As Integer
        ' Creates the lookup form without showing it; Frm.Sq supplies the query reused later in
        ' the test.
        Dim Frm As Form_Rehber = RehberFormYeni("Cariler", "SELECT KOD, AD FROM TEST_CARI", Kod)
        ' Records how many rows the prepared form shows, focuses the last one and accepts it.
        Ortak.AcilacakPencerede(Sub(f)
            Gorulen = Gv(f).RowCount
            Gv(f).FocusedRowHandle = Gorulen - 1
            Bul(Of Button)(f, "BTN_TAMAM").PerformClick()
        End Sub)
        Assert.Equal(DialogResult.OK, RehberSq("Cariler", Frm.Sq, Kod, 0, 2, Frm))
        ' The prepared form showed two rows and the last one was C2.
        Assert.Equal(2, Gorulen)
        Assert.Equal("C2", Kod.EditValue)
        RehberdeSec(Nothing)
        ' Cancelling leaves Kod at its previous value C2.
        Assert.Equal(DialogResult.Cancel, RehberAcSatirKisitli("Cariler", Frm.Sq, Kod, MaxSatirSayisi:=1))
        Assert.Equal("C2", Kod.EditValue)
        ' Sorgusu hatalı rehber açılmaz (hata kutusu kapatılır).
        Ortak.AcilacakPencerede(Sub(f) f.Close())
        Assert.Equal(DialogResult.Cancel, RehberAc("Cariler", "SELECT YOK FROM OLMAYAN_TABLO", Kod))

        ' Yeni satırda F3'ten vazgeçmek satırı siler; GridRehberSq sonraki rehberin sorgusunu değiştirir.
        Dim Siparis As DataTable = Siparisler()
        Dim V As GridView = GridFormu(Siparis, "Form_J23b")
        Dim DxG As New DxGrid(V)
        DxG.Rehber("Cariler", Frm.Sq, V.Columns("CARI_KOD"), 0, V.Columns("CARI_AD"), 1, 1)
        DxG.GridKeydownRehberAcEventEkle()
        ' Replaces the query of the CARI_KOD column's lookup, so the next F3 can only return C4.
        DxG.GridRehberSq(V.Columns("CARI_KOD"), "SELECT KOD, AD FROM TEST_CARI WHERE KOD = N'C4'")
        V.FocusedColumn = V.Columns("CARI_KOD")
        V.AddNewRow()
        V.SetFocusedRowCellValue("CARI_KOD", "X")
        RehberdeSec(Nothing)
        Tus(V.GridControl, Keys.F3)
        ' Cancelling F3 on a new row that already has a typed value removes the new row entirely.
        Assert.False(V.IsValidRowHandle(GridControl.NewItemRowHandle))
        V.AddNewRow()
        ' An empty search keeps every row of the replaced query, so the single row C4 is chosen.
        RehberdeSec("")
        Tus(V.GridControl, Keys.F3)
        ' Commits the new row to the DataTable; without this Siparis.Rows.Count would not yet
        ' include it.
        V.UpdateCurrentRow()
        Assert.Equal(1, Siparis.Rows.Count)
        Assert.Equal({"C4", "ali can veli"}, Siparis.Rows(0).ItemArray)
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub VeriGosterimleri_TabloVeSorguSonucuGriddeGosterilir()
        Dim Satir As Integer, Metin As String = Nothing
        Ortak.AcilacakPencerede(Sub(f)
            Metin = f.Text
            Satir = Gv(f).RowCount
            f.Close()
        End Sub)
        DataTableShowDialog(Cariler())
        Assert.Equal("CARILER", Metin)
        Assert.Equal(4, Satir)
        ' Modal olmayanda gridde Escape pencereyi kapatır.
        DataTableShow(Cariler())
        ' The non-modal window is found by its title among the open forms; Last picks the newest
        ' one.
        Dim Pencere As Form = Application.OpenForms.Cast(Of Form).Last(Function(x) x.Text = "CARILER")
        Assert.Equal(4, Gv(Pencere).RowCount)
        ' A form closed with Close while shown non-modally is disposed by WinForms, so IsDisposed
        ' proves that Escape closed it.
        Tus(Bul(Of GridControl)(Pencere), Keys.Escape)
        Assert.True(Pencere.IsDisposed)

        SqlHazirla()
        ' Excludes C1, so three of the four TEST_CARI rows remain.
        Const Sq As String = "SELECT KOD, AD FROM TEST_CARI WHERE KOD <> N'C1'"
        Ortak.AcilacakPencerede(Sub(f)
            Satir = Gv(f).RowCount
            Metin = Bul(Of MemoEdit)(f).Text
            f.Close()
        End Sub)
        SqlSorguShowDialog(Sq)
        Assert.Equal(3, Satir)
        Assert.Equal(Sq, Metin)
    End Sub

    <Fact>
    Public Sub KodListeleri_DoldurKodlaSecKodVeSqlDegeriVer()
        Dim Cmb As New ComboBoxEdit
        Cmb.Properties.Items.Add(ComboBoxKodTanimClassStr.YeniItem("TL", "Türk Lirası"))
        Cmb.Properties.Items.Add(ComboBoxKodTanimClassStr.YeniItem("O'N", "Tırnaklı"))
        ' The integer 42 is found later by the text "42", so codes are compared as text.
        ComboBoxKodTanimClassStr.Ekle(Cmb, 42, "Kırk İki")
        Assert.True(ComboBoxKodTanimClassStr.KodSec(Cmb, "42"))
        Assert.Equal("Kırk İki", Cmb.Text)
        Assert.Equal("42", ComboBoxKodTanimClassStr.KodVer(Cmb))
        Assert.True(ComboBoxKodTanimClassStr.KodSec(Cmb, "O'N"))
        ' The code is returned as an N-prefixed literal with the quote doubled: O'N becomes
        ' N'O''N'.
        Assert.Equal("N'O''N'", ComboBoxKodTanimClassStr.SqlKodVer(Cmb))
        ' Bulunamayan kod seçimi boşaltır.
        Assert.False(ComboBoxKodTanimClassStr.KodSec(Cmb, "USD"))
        Assert.Equal(String.Empty, ComboBoxKodTanimClassStr.KodVer(Cmb))
        Assert.Equal("NULL", ComboBoxKodTanimClassStr.SqlKodVer(Cmb))

        Dim CmbI As New ComboBoxEdit
        ' The items come out as the enum names in the order Pdf, Excel, Word.
        CmbI.Properties.Items.AddRange(EnumListeVer(GetType(Enums.Aktar)).ToArray())
        Assert.Equal({"Pdf", "Excel", "Word"}, CmbI.Properties.Items.Cast(Of Object).Select(Function(i) i.ToString()))
        Assert.True(ComboBoxKodTanimClassInt.KodSec(CmbI, Enums.Aktar.Word))
        Assert.Equal("Word", CmbI.Text)
        Assert.Equal(CInt(Enums.Aktar.Word), ComboBoxKodTanimClassInt.KodVer(CmbI))
        Assert.Equal(CStr(CInt(Enums.Aktar.Word)), ComboBoxKodTanimClassInt.SqlKodVer(CmbI))
        Assert.False(ComboBoxKodTanimClassInt.KodSec(CmbI, 99))
        ' The integer helper returns Nothing when nothing is selected, where the string helper
        ' returns an empty string.
        Assert.Null(ComboBoxKodTanimClassInt.KodVer(CmbI))
        Assert.Equal("NULL", ComboBoxKodTanimClassInt.SqlKodVer(CmbI))
    End Sub

    <Fact>
    Public Sub Gorunum_KapanistaKayitDefterineYazilirAcilistaGelirSifirlanir()
        ' Layout key made of a prefix, the form name and the grid view name set by GridFormu.
        Const Anahtar As String = "TorriFenTests_Form_J26_DGV_TEST"
        ' Clears any stored layout so earlier runs cannot affect the first opening.
        RegeditIslemleri.OpsiyonelStrOrtak(Anahtar, "Gorunum", String.Empty) = String.Empty
        Dim Ac = Function() As GridView
            Dim G As GridView = GridFormu(Cariler(), "Form_J26", False)
            ' Attached while the form is still hidden, before Show; "v1" is the layout version
            ' stored in front of the saved text.
            DxGrid.saklaRegedit(G, Formu(G), False, False, True, "v1")
            Formu(G).Show()
            Return G
        End Function
        Dim V As GridView = Ac()
        V.Columns("AD").Width = 222
        V.Columns("KOD").Visible = False
        ' Closing writes the layout, which then starts with the version followed by "<".
        Formu(V).Close()
        Assert.StartsWith("v1<", RegeditIslemleri.OpsiyonelStrOrtak(Anahtar, "Gorunum", String.Empty))
        V = Ac()
        Assert.Equal(222, V.Columns("AD").Width)
        Assert.False(V.Columns("KOD").Visible)
        ' Görünümü Sıfırla: Hayır'da bir şey olmaz, Evet'te formun açılıştaki görünümüne döner.
        For Each Yanit In {DialogResult.No, DialogResult.Yes}
            Yanitla(Yanit)
            Tikla(SagTik(V, Nokta(V, 0)), "Görünümü Sıfırla")
            Assert.Equal(If(Yanit = DialogResult.Yes, 75, 222), V.Columns("AD").Width)
        Next
        ' The reset also makes KOD visible again in first position.
        Assert.Equal(0, V.Columns("KOD").VisibleIndex)
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub Gorunum_VeritabanindaKullaniciVeVersiyonIleSaklanir()
        SqlHazirla()
        Const Sinif As String = "TorriFenTests_Form_J26db_DGV_TEST"
        ' Creates TBLAYAR if missing and deletes only this test's CLASS rows, so other saved
        ' layouts are untouched.
        Sql_Kos("IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'TBLAYAR') CREATE TABLE TBLAYAR (ID INT IDENTITY(1,1) PRIMARY KEY, RAPOR NVARCHAR(100), CLASS NVARCHAR(200), KUL_ID INT, AYAR_ADI NVARCHAR(100), XML NVARCHAR(MAX), VARSAYILAN NVARCHAR(1))" & vbCrLf &
                "DELETE FROM TBLAYAR WHERE CLASS = N'" & Sinif & "'", False, True)
        ' Kendi bağlantısını açan SqlIslemleri sunucuyu, ev sahibindeki gibi, kayıt defterinden okur.
        Dim OncekiKullanici As String = AyarlarModulu.Ayarlar.KullaniciKodu
        ' The current registry connection settings are saved here and restored in Finally, even
        ' when an assertion fails.
        Dim Onceki() As String = {RegeditIslemleri.ServerIp, RegeditIslemleri.ServerVeriTabani, RegeditIslemleri.ServerKullaniciAdi, RegeditIslemleri.ServerParola}
        Dim Yaz = Sub(D() As String)
            RegeditIslemleri.ServerIp = D(0) : RegeditIslemleri.ServerVeriTabani = D(1)
            RegeditIslemleri.ServerKullaniciAdi = D(2) : RegeditIslemleri.ServerParola = D(3)
        End Sub
        Yaz({SqlSunucu, "TORRIFEN", "sa", "Deneme.1234"})
        ' The user code is set before each opening because the saved row is keyed by KUL_ID.
        Dim Ac = Function(Kullanici As String, Versiyon As String) As GridView
            AyarlarModulu.Ayarlar.KullaniciKodu = Kullanici
            Dim G As GridView = GridFormu(Cariler(), "Form_J26db", False)
            DxGrid.saklaDatabase(G, Formu(G), Versiyon)
            Formu(G).Show()
            Return G
        End Function
        Try
            Dim V As GridView = Ac("7", "v1")
            V.Columns("AD").Width = 150
            Formu(V).Close()
            V = Ac("7", "v1")
            Assert.Equal(150, V.Columns("AD").Width)
            V.Columns("AD").Width = 160
            Formu(V).Close()
            ' İkinci kapanış aynı kaydı günceller.
            Assert.Equal(1, Sql_Tablo("SELECT ID FROM TBLAYAR WHERE RAPOR = N'TorriFenTests' AND CLASS = N'" & Sinif & "' AND KUL_ID = 7").Rows.Count)
            ' Each case is user, version and expected width: user 7 with v1 gets its saved 160,
            ' while user 8 and version v2 both fall back to the default 75.
            For Each Durum In {"7 v1 160", "8 v1 75", "7 v2 75"}
                Dim P() As String = Durum.Split(" "c)
                V = Ac(P(0), P(1))
                Assert.Equal(CInt(P(2)), V.Columns("AD").Width)
                ' Dispose is used without Close, so the closing events do not fire and these
                ' openings do not change the saved rows.
                Formu(V).Dispose()
            Next
        Finally
            AyarlarModulu.Ayarlar.KullaniciKodu = OncekiKullanici
            Yaz(Onceki)
        End Try
    End Sub

    <Fact>
    Public Sub Pivot_GorunumSaklanirBaslikMenusuAyarlarVeSifirlar()
        ' Clears the stored pivot layout so the first opening starts from the defaults.
        RegeditIslemleri.OpsiyonelStrOrtak("TorriFenTests_Form_J26p_PG_TEST", "Gorunum", String.Empty) = String.Empty
        Dim Ac = Function() As PivotGridControl
            Dim F As New TestFormu With {.Name = "Form_J26p"}
            Dim P As New PivotGridControl With {.Name = "PG_TEST", .Dock = DockStyle.Fill, .DataSource = Cariler()}
            P.Fields.Add("KOD", PivotArea.RowArea)
            P.Fields.Add("BAKIYE", PivotArea.DataArea)
            F.Controls.Add(P)
            DxPGrid.GridDizayn(P, F, True, True, True, "v1")
            F.Show()
            Return P
        End Function
        ' Works like SagTik for the pivot: it right-clicks at (20, 5) in the header area and keeps
        ' the menu without showing it.
        Dim BaslikMenusu = Function(P As PivotGridControl) As PivotGridMenu
            Dim Menu As PivotGridMenu = Nothing
            AddHandler P.PopupMenuShowing, Sub(s, e)
                Menu = e.Menu
                e.Allow = False
            End Sub
            Cursor.Position = P.PointToScreen(New Point(20, 5))
            Cagir(P, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 20, 5, 0))
            Return Menu
        End Function
        Dim Pv As PivotGridControl = Ac()
        Dim M As PivotGridMenu = BaslikMenusu(Pv)
        Assert.Equal({"Grid Ayarları", "Sütun Ayarları", "Görünümü Sıfırla"}, M.Items.Select(Function(i) i.Caption))
        ' Sütun Ayarları imlecin altındaki alanı açar.
        Ortak.AcilacakPencerede(Sub(f)
            Bul(Of TextBox)(f, "TXT_BASLIK").Text = "Cari"
            f.AcceptButton.PerformClick()
        End Sub)
        Tikla(M, "Sütun Ayarları")
        Assert.Equal("Cari", Pv.Fields(0).Caption)
        Pv.FindForm().Close()
        Pv = Ac()
        ' The caption set before closing comes back when the pivot is opened again.
        Assert.Equal("Cari", Pv.Fields(0).Caption)
        Yanitla(DialogResult.Yes)
        Tikla(BaslikMenusu(Pv), "Görünümü Sıfırla")
        ' After reset the field has no caption of its own, so GetCaption returns the field name
        ' KOD.
        Assert.Equal("KOD", Pv.Fields(0).GetCaption())
        Pv.FindForm().Dispose()
    End Sub

    <Fact>
    Public Sub SagTikMenusu_OgelerCalisirAyarFormlariGridiDegistirir()
        Dim V As GridView = GridFormu(Cariler(), "Form_J27")
        Dim DxG As New DxGrid(V)
        Dim Satirda As Boolean, Silinen As Object = Nothing, Dizayn As DxGrid.ClsDxAyarKaydet = Nothing
        ' The menu is rebuilt each time it opens, and HitInfoInRow records whether the click
        ' landed on a data row.
        AddHandler V.PopupMenuShowing, Sub(s, e)
            Satirda = DxG.HitInfoInRow(e)
            DxG.Menu_YeniKayit(e.Menu)
            DxG.Menu_Sil(e.Menu, Sub() Silinen = V.GetFocusedRowCellValue("KOD"))
            DxG.Menu_GridAyar(e.Menu)
            DxG.Menu_GridAyarSutun(e.Menu)
            Dizayn = DxG.Menu_Dizayn()
            e.Menu.Items.Add(Dizayn.MenuAyarlar)
        End Sub
        Dim Menu As GridViewMenu = SagTik(V, Nokta(V, 2))
        Assert.True(Satirda)
        ' A right-click on row 2 also focuses that row.
        Assert.Equal(2, V.FocusedRowHandle)
        Assert.Equal({"Yeni Kayıt", "Sil", "Grid Ayarları", "Sütun Ayarları", "Ayarlar"}, Menu.Items.Select(Function(i) i.Caption))
        ' Grid Ayarları and Ayarlar start new groups, so separators appear before them.
        Assert.Equal({False, False, True, False, True}, Menu.Items.Select(Function(i) i.BeginGroup))
        Assert.Equal({"&Yükle", "&Kaydet", "&Düzenle", "&Sil", "&Farklı Kaydet"}, Dizayn.MenuAyarlar.Items.Select(Function(i) i.Caption))
        Tikla(Menu, "Sil")
        ' The delete callback reads the focused row, which is row 2, C3.
        Assert.Equal("C3", Silinen)
        ' Checking the first option in the grid settings dialog turns on the auto filter row.
        Ortak.AcilacakPencerede(Sub(f)
            Bul(Of CheckedListBox)(f).SetItemChecked(0, True)
            f.AcceptButton.PerformClick()
        End Sub)
        Tikla(Menu, "Grid Ayarları")
        Assert.True(V.OptionsView.ShowAutoFilterRow)
        ' Başlıkta açılan menüde Sütun Ayarları imlecin altındaki sütunu açar.
        Dim Hucre As Rectangle = CType(V.GetViewInfo(), GridViewInfo).GetGridCellInfo(0, V.Columns("AD")).Bounds
        Ortak.AcilacakPencerede(Sub(f)
            Bul(Of TextBox)(f, "TXT_BASLIK").Text = "Cari Adı"
            Bul(Of NumericUpDown)(f).Value = 140
            f.AcceptButton.PerformClick()
        End Sub)
        Tikla(SagTik(V, New Point(Hucre.X + 10, 5)), "Sütun Ayarları")
        Assert.Equal({"KOD", "Cari Adı"}, {V.Columns("KOD").Caption, V.Columns("AD").Caption})
        Assert.Equal(140, V.Columns("AD").Width)
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub GridVerisi_YukleBulSilOkuTemizle()
        Dim V As GridView = GridFormu(Nothing, "Form_J28")
        V.Columns.AddVisible("A")
        V.Columns.AddVisible("B")
        Dim DxG As New DxGrid(V)
        Dim Dt As DataTable = Cariler()
        ' The manual columns A and B are matched to the table by position, so column 1 now shows
        ' AD; the grid holds a copy, not Dt itself.
        DxG.DataSource = Dt
        Assert.Equal("AD", V.Columns(1).FieldName)
        Assert.NotSame(Dt, DxG.DataSource)
        ' Matching ignores case: "veli ali" finds "Veli Ali" at row 2, which is also selected.
        Assert.True(DxGrid.SatirFocus(V, V.Columns(1), "veli ali"))
        Assert.Equal(2, V.FocusedRowHandle)
        Assert.True(V.IsRowSelected(2))
        Assert.True(DxGrid.SatirSil(V, V.Columns(0), "c1"))
        Assert.Equal({"C2", "C3", "C4"}, Kodlar(V))
        ' After C1 is deleted, Rows(2) is C4, and the table is keyed by the grid column name colB.
        Assert.Equal("ali can veli", DxG.DataTableYukle.Rows(2)("colB"))
        DxG.SatirlariTemizle()
        Assert.Equal(0, V.RowCount)
        ' Clearing removes the grid's rows only; Dt keeps its four rows because the grid works on
        ' a copy.
        Assert.Equal(4, Dt.Rows.Count)
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub SatirBulmaSilmeVeBoslukKurallari()
        Dim V As GridView = GridFormu(Cariler(), "Form_J28a")
        Dim Bakiye = V.Columns("BAKIYE"), Ad = V.Columns("AD")
        ' Boş değer aranmaz; sayı türü farklı da olsa eşleşir; bulunamayınca odak kalmaz.
        Assert.False(DxGrid.SatirFocus(V, Bakiye, ""))
        ' The Long 30 matches the Integer 30 in BAKIYE, at row 2.
        Assert.True(DxGrid.SatirFocus(V, Bakiye, 30L))
        Assert.Equal(2, V.FocusedRowHandle)
        ' A failed SatirFocus leaves no data row focused.
        Assert.False(DxGrid.SatirFocus(V, Bakiye, 99))
        Assert.False(V.IsDataRow(V.FocusedRowHandle))
        ' Paylaşılan Focuslan son eşleşmede durur, bulamazsa odağı bırakır.
        V.SetRowCellValue(1, "AD", "Ali Veli")
        DxGrid.Focuslan(V, "Ali Veli", Ad)
        Assert.Equal(1, V.FocusedRowHandle)
        ' Unlike SatirFocus, a failed Focuslan keeps the previous focus.
        DxGrid.Focuslan(V, "Yok", Ad)
        Assert.Equal(1, V.FocusedRowHandle)
        ' Boş (DBNull) hücreler Focuslan'da da SatirSil'de de atlanır.
        V.SetRowCellValue(0, "AD", DBNull.Value)
        DxGrid.Focuslan(V, "Veli Ali", Ad)
        Assert.Equal(2, V.FocusedRowHandle)
        Assert.False(DxGrid.SatirSil(V, Ad, "Yok"))
        ' SatirSil eşleşen tüm satırları siler; boş değer silmez.
        Assert.False(DxGrid.SatirSil(V, Ad, DBNull.Value))
        ' Deletes row 1 ("Ali Veli"); row 0 is skipped because its AD is DBNull, and "ali can
        ' veli" is a different value.
        Assert.True(DxGrid.SatirSil(V, Ad, "ali veli"))
        Assert.Equal({"C1", "C3", "C4"}, Kodlar(V))
        ' degerBosMu yalnız Nothing, DBNull ve ""; GridDegerBosMu metni boş olanı da sayar.
        Assert.Equal({True, False, False}, {degerBosMu(DBNull.Value), degerBosMu(0), degerBosMu(New Char() {})})
        ' GridDegerBosMu counts an empty char array as empty but not a single space.
        Assert.Equal({True, False}, {GridDegerBosMu(New Char() {}), GridDegerBosMu(" ")})
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub SutunluYuklemeEslestirmeTurVeBaskaIsParcacigindan()
        Dim V As GridView = GridFormu(Nothing, "Form_J28b")
        V.Columns.AddVisible("")
        V.Columns.AddVisible("")
        Dim DxG As New DxGrid(V)
        ' Columns without field names get their index as a name: "0" and "1".
        DxG.GridSutunEslestir()
        Assert.Equal({"0", "1"}, {V.Columns(0).FieldName, V.Columns(1).FieldName})
        ' Binds by position, so column 1 shows AD; row 1 gives "Ayşe Can".
        DxG.DataSourceSutunlu = Cariler()
        Assert.Equal("Ayşe Can", V.GetRowCellValue(1, V.Columns(1)))
        DxG.GridSutunEslestir(Cariler())
        Assert.Equal("AD", V.Columns(1).FieldName)
        ' Boş tabloda sütun türü değişir; DataTableYukle satırları grid üzerinden yazar.
        Dim W As GridView = GridFormu(Cariler().Clone(), "Form_J28c")
        Dim DxW As New DxGrid(W)
        ' The clone has no rows, so the column type can still change from Integer to Decimal.
        DxW.SutunDataType("BAKIYE", GetType(Decimal))
        Assert.Equal(GetType(Decimal), W.Columns("BAKIYE").ColumnType)
        ' Rows are written through the grid, so BAKIYE 30 arrives as 30D.
        DxW.DataTableYukle = Cariler()
        Assert.Equal({"C1", "C2", "C3", "C4"}, Kodlar(W))
        Assert.Equal(30D, W.GetRowCellValue(2, "BAKIYE"))
        ' DataSourceYukle tablonun görünümünü bağlar (sıralaması geçerli); boş tablo bağı kaldırır.
        Dim Dt As DataTable = Cariler()
        Dt.DefaultView.Sort = "BAKIYE DESC"
        ' The DefaultView is bound, so its sort applies (C4 down to C1), and DataSource returns Dt
        ' itself.
        DxGrid.DataSourceYukle(W, Dt)
        Assert.Equal({"C4", "C3", "C2", "C1"}, Kodlar(W))
        Assert.Same(Dt, DxW.DataSource)
        DxW.SatirlariTemizle()
        Assert.Equal(0, W.RowCount)
        ' A table with no rows unbinds the grid, leaving DataSource Nothing.
        DxGrid.DataSourceYukle(W, Dt.Clone())
        Assert.Null(W.GridControl.DataSource)
        ' DataSourceInvoke başka iş parçacığından çağrılır, formun iş parçacığında bağlar.
        Dim Is_ As New Threading.Thread(Sub() Call New DxGrid.DataSourceInvoke(Formu(W), Cariler(), W).Yukle())
        Is_.Start()
        ' The test thread pumps messages while the worker runs, so work marshalled to the form's
        ' thread can finish before the worker ends.
        While Is_.IsAlive
            Application.DoEvents()
        End While
        Assert.Equal(4, W.RowCount)
        Formu(V).Close()
        Formu(W).Close()
    End Sub

    <Fact>
    Public Sub KopyalaKisayollari()
        Dim V As GridView = GridFormu(Cariler(), "Form_J28d")
        AddHandler V.GridControl.KeyDown, AddressOf DxGrid.DxGridCopy
        V.FocusedRowHandle = 1
        V.FocusedColumn = V.Columns("AD")
        Tus(V.GridControl, Keys.Control Or Keys.C)
        Assert.Equal("Ayşe Can", Clipboard.GetText())
        RemoveHandler V.GridControl.KeyDown, AddressOf DxGrid.DxGridCopy
        AddHandler V.GridControl.KeyDown, AddressOf DxGrid.KopyalaKisayol
        V.FocusedColumn = V.Columns("BAKIYE")
        Tus(V.GridControl, Keys.Control Or Keys.C)
        ' The integer 20 is placed on the clipboard as the text "20".
        Assert.Equal("20", Clipboard.GetText())
        Dim Agac As New DevExpress.XtraTreeList.TreeList
        Agac.Columns.AddField("KOD").Visible = True
        Agac.Columns.AddField("AD").Visible = True
        Agac.FocusedNode = Agac.Nodes.Add("K1", "Kök")
        Agac.FocusedColumn = Agac.Columns("AD")
        ' The tree list is hosted on the open test form before the copy keys are sent.
        Formu(V).Controls.Add(Agac)
        AddHandler Agac.KeyDown, AddressOf DxTreeCopy
        Tus(Agac, Keys.Control Or Keys.C)
        Assert.Equal("Kök", Clipboard.GetText())
        ' Gizli sütun varken de odaktaki sütunun değeri kopyalanır.
        Agac.Columns("KOD").Visible = False
        Tus(Agac, Keys.Control Or Keys.C)
        Assert.Equal("Kök", Clipboard.GetText())
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub SutunHatalari_KontrolVeListe()
        Dim V As GridView = GridFormu(Cariler(), "Form_J28e")
        Dim DxG As New DxGrid(V)
        V.FocusedRowHandle = 1
        ' SetColumnError marks the focused row, so this is row 1 AD; the next call marks row 3
        ' KOD.
        V.SetColumnError(V.Columns("AD"), "Uyarı", ErrorType.Warning)
        V.FocusedRowHandle = 3
        V.SetColumnError(V.Columns("KOD"), "Kritik", ErrorType.Critical)
        ' Fails and moves focus to the first error, row 1 AD.
        Assert.False(DxG.SutunHataKontrol())
        Assert.Equal(1, V.FocusedRowHandle)
        Assert.Same(V.Columns("AD"), V.FocusedColumn)
        ' With True the focus goes to the critical error on row 3 instead.
        Assert.False(DxG.SutunHataKontrol(True))
        Assert.Equal(3, V.FocusedRowHandle)
        Assert.Same(V.Columns("KOD"), V.FocusedColumn)
        V.FocusedRowHandle = 0
        ' Lists errors in row order, each with row, field and text, without moving focus.
        Assert.Equal({"1 AD Uyarı", "3 KOD Kritik"}, DxG.SutunHataListeVer().Select(Function(h) h.Satir & " " & h.Sutun.FieldName & " " & h.ErrorIconText))
        Assert.Equal(0, V.FocusedRowHandle)
        ' With True the list call also focuses the first error, row 1.
        DxG.SutunHataListeVer(True)
        Assert.Equal(1, V.FocusedRowHandle)
        ' ClearColumnErrors clears only the focused row, so it is called on row 1 and then on row
        ' 3.
        V.ClearColumnErrors()
        V.FocusedRowHandle = 3
        V.ClearColumnErrors()
        Assert.True(DxG.SutunHataKontrol())
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub SutunBaslikCheckBox_SecimSiralamadaKalirBaslikHepsiniSecer()
        Dim V As GridView = GridFormu(Cariler(), "Form_J28f")
        Dim Secim As New DxGrid.SutunBaslikCheckBox(V)
        Dim Degisim As Integer
        AddHandler Secim.SecimDegisti, Sub() Degisim += 1
        Secim.SelectRow(1, True)
        ' Setting the check cell directly counts the same as SelectRow, giving two selected rows.
        V.SetRowCellValue(2, Secim.Sutun, True)
        Assert.Equal(2, Secim.SelectedCount)
        Assert.True(Degisim >= 2)
        ' Seçim satır nesnesinde tutulur: sıralamadan sonra da aynı kayıtlar seçili.
        V.Columns("BAKIYE").SortOrder = DevExpress.Data.ColumnSortOrder.Descending
        ' After sorting by BAKIYE descending the order is C4, C3, C2, C1, and C3 and C2 are still
        ' the selected rows.
        Assert.Equal({False, True, True, False}, Enumerable.Range(0, 4).Select(Function(h) CBool(V.GetRowCellValue(h, Secim.Sutun))))
        ' Başlıktaki kutuya tıklamak hepsini seçer, hepsi seçiliyken temizler.
        Cursor.Position = V.GridControl.PointToScreen(New Point(30, 10))
        For Each Beklenen In {4, 0}
            Cagir(V.GridControl, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 30, 10, 0))
            Assert.Equal(Beklenen, Secim.SelectedCount)
        Next
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub GridDrag_SatirAsagiVeYukariTasinir()
        Dim V As GridView = GridFormu(Cariler(), "Form_J28g")
        Dim Surukle As New DxGrid.GridDrag(V)
        Dim Tamam As Integer
        AddHandler Surukle.TasimaTamamlandi, Sub() Tamam += 1
        ' Focuses the dragged row, then raises DragOver and DragDrop; DragEventArgs take screen
        ' coordinates, hence PointToScreen.
        Dim Birak = Sub(Satir As Integer, Hedef As Point)
            V.FocusedRowHandle = Satir
            Dim P As Point = V.GridControl.PointToScreen(Hedef)
            Dim E As New DragEventArgs(New DataObject(), 1, P.X, P.Y, DragDropEffects.Move, DragDropEffects.None)
            Cagir(V.GridControl, "OnDragOver", E)
            Cagir(V.GridControl, "OnDragDrop", E)
        End Sub
        Birak(0, Nokta(V, 2))
        ' C1 dropped on row 2 takes that place, pushing C2 and C3 up.
        Assert.Equal({"C2", "C3", "C1", "C4"}, Kodlar(V))
        Birak(3, Nokta(V, 0))
        Assert.Equal({"C4", "C2", "C3", "C1"}, Kodlar(V))
        ' Başlığa bırakılan satır yerinde kalır.
        Birak(0, New Point(30, 5))
        Assert.Equal({"C4", "C2", "C3", "C1"}, Kodlar(V))
        Assert.Equal(2, Tamam)
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub CokKelimeliFiltre_AliVeliSiraliEslesenleriBirakir()
        Dim Dt As DataTable = Cariler()
        ' "Vali Velican" contains "ali" followed by "veli" inside longer words.
        Dt.Rows.Add("C5", "Vali Velican", 50)
        Dim V As GridView = GridFormu(Dt, "Form_J29", Gc:=New NFCustomGridControl)
        Assert.IsType(Of NFCustomGridControl.NFGridView)(V)
        V.OptionsView.ShowAutoFilterRow = True
        V.Columns("AD").OptionsFilter.AutoFilterCondition = AutoFilterCondition.Like
        V.SetRowCellValue(GridControl.AutoFilterRowHandle, V.Columns("AD"), "ali veli")
        ' C1, C4 and C5 have "ali" before "veli" in any case; C3 "Veli Ali" has them in the
        ' reverse order and is dropped.
        Assert.Equal({"C1", "C4", "C5"}, Kodlar(V))
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub CokKelimeliFiltre_YuzdeliDesenVeBaskaKosulDegismez()
        Dim V As GridView = GridFormu(Cariler(), "Form_J29b", Gc:=New NFCustomGridControl)
        Dim Ad = V.Columns("AD")
        Ad.OptionsFilter.AutoFilterCondition = AutoFilterCondition.Like
        ' Baştaki ve sondaki boşluk atılır; yazılan % deseni olduğu gibi kalır.
        V.SetRowCellValue(GridControl.AutoFilterRowHandle, Ad, "  veli  ")
        ' "  veli  " is trimmed and wrapped in %, matching C1, C3 and C4.
        Assert.Equal("%veli%", V.GetRowCellValue(GridControl.AutoFilterRowHandle, Ad))
        Assert.Equal({"C1", "C3", "C4"}, Kodlar(V))
        ' With a % of its own the pattern is kept, so only names starting with veli remain: C3.
        V.SetRowCellValue(GridControl.AutoFilterRowHandle, Ad, "veli%")
        Assert.Equal({"C3"}, Kodlar(V))
        ' Like olmayan koşulda kelimeler bölünmez.
        Ad.OptionsFilter.AutoFilterCondition = AutoFilterCondition.Contains
        ' Contains looks for the whole phrase, so "ali can veli" no longer matches.
        V.SetRowCellValue(GridControl.AutoFilterRowHandle, Ad, "ali veli")
        Assert.Equal({"C1"}, Kodlar(V))
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub FiltreSatiriEditoru_YazilaniGecikmeyleSuzerVeriSatirinaYazar()
        Dim Dt As DataTable = Cariler()
        ' Adds 846 rows to the four, giving 850 rows whose names match neither filter word.
        For i As Integer = 5 To 850 : Dt.Rows.Add("C" & i, "Kayıt " & i, i) : Next
        Dim V As NFCustomGridControl.NFGridView = GridFormu(Dt, "Form_J29c", Gc:=New NFCustomGridControl)
        ' Delay in milliseconds that the large grid gives the filter editor.
        V.EditValueChDelay = 200
        V.OptionsView.ShowAutoFilterRow = True
        V.Columns("AD").OptionsFilter.AutoFilterCondition = AutoFilterCondition.Like
        V.FocusedRowHandle = GridControl.AutoFilterRowHandle
        V.FocusedColumn = V.Columns("AD")
        ' 850 x 3 >= 2500 hücre: yazınca açılan editörü NFGridView_ShownEditor bekletmeli yapar.
        Cagir(V.GridControl, "OnKeyPress", New KeyPressEventArgs("a"c))
        Dim Ed As BaseEdit = V.ActiveEditor
        Assert.Equal(DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Buffered, Ed.Properties.EditValueChangedFiringMode)
        Assert.Equal(200, Ed.Properties.EditValueChangedDelay)
        ' Buffered firing means the filter is not applied yet, so all 850 rows are still shown.
        Ed.Text = "ali veli"
        Assert.Equal(850, V.RowCount)
        ' Pumps messages for up to five seconds until the delayed filter reduces the rows.
        Dim Son As Date = Date.Now.AddSeconds(5)
        While V.RowCount = 850 AndAlso Date.Now < Son : Application.DoEvents() : End While
        Assert.Equal({"C1", "C4"}, Kodlar(V))
        ' Filtering does not replace the open editor.
        Assert.Same(Ed, V.ActiveEditor)
        ' Veri satırı: odaklı hücreye tıklamak editörü açar; Escape bırakır, Enter yazar.
        V.FocusedRowHandle = 0
        V.FocusedColumn = V.Columns("KOD")
        Assert.Null(V.ActiveEditor)
        Dim Degisen As Object = Nothing
        AddHandler V.CellValueChanged, Sub(s, e) Degisen = e.Value
        Dim P As Point = Nokta(V, 0)
        ' A mouse down on the already focused cell opens its editor with the current value C1.
        Cagir(V.GridControl, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, P.X, P.Y, 0))
        Assert.Equal("C1", V.ActiveEditor.Text)
        V.ActiveEditor.Text = "X"
        ' Escape closes the editor without saving X.
        Tus(V.ActiveEditor, Keys.Escape)
        Assert.Null(V.ActiveEditor)
        ' Typing Y opens the editor with Y, and Enter saves it; row 0 still matches the filter, so
        ' it stays first as Y.
        Cagir(V.GridControl, "OnKeyPress", New KeyPressEventArgs("Y"c))
        Tus(V.ActiveEditor, Keys.Enter)
        Assert.Null(V.ActiveEditor)
        Assert.Equal({"Y", "C4"}, Kodlar(V))
        Assert.Equal("Y", Degisen)
        Formu(V).Close()
    End Sub
End Class

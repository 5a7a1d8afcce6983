' J23-J29: rehberler, veri gösterimleri, kod listeleri, grid görünümü, menüleri, verisi ve satırları, çok kelimeli filtre.
Imports System.Reflection
Imports DevExpress.Data.Filtering
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Menu
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraPivotGrid

Public Class GridTests
    Private Const SqlSunucu As String = "127.0.0.1,14336"

    Public Sub New()
        Ortak.AyarlariYukle()
    End Sub

#Region "Yardımcılar"
    ''' <summary>Ev sahibinin formları gibi bu derlemede tanımlı bir form (TBLAYAR'da RAPOR, formun derlemesidir).</summary>
    Private Class TestFormu
        Inherits Form
    End Class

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

    ''' <summary>FormAdi adlı bir formda Dt'ye bağlı grid (görünümü DGV_TEST); Goster ise form gösterilir.</summary>
    Private Shared Function GridFormu(Dt As DataTable, FormAdi As String, Optional Goster As Boolean = True, Optional Gc As GridControl = Nothing) As GridView
        Dim F As New TestFormu With {.Name = FormAdi, .Size = New Size(500, 400)}
        Gc = If(Gc, New GridControl)
        Gc.Dock = DockStyle.Fill
        F.Controls.Add(Gc)
        Dim V As GridView = CType(Gc.MainView, GridView)
        V.Name = "DGV_TEST"
        Gc.DataSource = Dt
        If Goster Then F.Show()
        Return V
    End Function

    Private Shared Function Formu(V As GridView) As Form
        Return V.GridControl.FindForm()
    End Function

    Private Shared Function Kodlar(V As GridView) As String()
        Return Enumerable.Range(0, V.RowCount).Select(Function(h) CStr(V.GetRowCellValue(h, "KOD"))).ToArray()
    End Function

    ''' <summary>Denetimin korumalı On... olayını çağırır (tuş, fare, sürükle-bırak).</summary>
    Private Shared Sub Cagir(C As Control, Olay As String, E As EventArgs)
        GetType(Control).GetMethod(Olay, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(C, {E})
    End Sub

    Private Shared Sub Tus(C As Control, Tuslar As Keys)
        Cagir(C, "OnKeyDown", New KeyEventArgs(Tuslar))
    End Sub

    Private Shared Function Nokta(V As GridView, Satir As Integer) As Point
        Dim B As Rectangle = CType(V.GetViewInfo(), GridViewInfo).GetGridRowInfo(Satir).Bounds
        Return New Point(B.X + 30, B.Y + B.Height \ 2)
    End Function

    ''' <summary>Satıra sağ tıklar; PopupMenuShowing işleyicilerinin doldurduğu menüyü göstermeden verir.</summary>
    Private Shared Function SagTik(V As GridView, Satir As Integer) As GridViewMenu
        Dim Menu As GridViewMenu = Nothing
        Dim Yakala As GridView.PopupMenuShowingEventHandler = Sub(s, e)
                                                                  Menu = e.Menu
                                                                  e.Allow = False
                                                              End Sub
        AddHandler V.PopupMenuShowing, Yakala
        Dim P As Point = Nokta(V, Satir)
        Cagir(V.GridControl, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, P.X, P.Y, 0))
        RemoveHandler V.PopupMenuShowing, Yakala
        Return Menu
    End Function

    Private Shared Sub Tikla(Menu As GridViewMenu, Baslik As String)
        Menu.Items.First(Function(i) i.Caption = Baslik).GenerateClickEvent()
    End Sub

    Private Shared Iterator Function Altlar(C As Control) As IEnumerable(Of Control)
        For Each A As Control In C.Controls
            Yield A
            For Each B In Altlar(A) : Yield B : Next
        Next
    End Function

    Private Shared Function Bul(Of T As Control)(F As Control, Optional Ad As String = Nothing) As T
        Return Altlar(F).OfType(Of T).First(Function(c) Ad Is Nothing OrElse c.Name = Ad)
    End Function

    ''' <summary>Açılacak rehberde Aranan'ı arar ve ilk satırı seçer; Aranan Nothing ise vazgeçer.</summary>
    Private Shared Sub RehberdeSec(Aranan As String)
        Ortak.AcilacakPencerede(Sub(f)
                                    If Aranan Is Nothing Then
                                        f.DialogResult = DialogResult.Cancel
                                    Else
                                        Bul(Of TextEdit)(f, "TXT_ARA").Text = Aranan
                                        Bul(Of Button)(f, "BTN_TAMAM").PerformClick()
                                    End If
                                End Sub)
    End Sub

    Private Shared Sub SqlHazirla()
        Sql.BaglantiKodu = Sql.YeniSqlBaglantiCumlesi(SqlSunucu, "master", "sa", "Deneme.1234")
        Sql_Kos("IF NOT EXISTS (SELECT * FROM sys.databases WHERE name = 'TORRIFEN') CREATE DATABASE TORRIFEN", False, True)
        Sql.BaglantiKodu = Sql.YeniSqlBaglantiCumlesi(SqlSunucu, "TORRIFEN", "sa", "Deneme.1234")
        Sql_Kos("IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'TEST_CARI') CREATE TABLE TEST_CARI (KOD NVARCHAR(10), AD NVARCHAR(50))" & vbCrLf &
                "DELETE FROM TEST_CARI" & vbCrLf &
                "INSERT INTO TEST_CARI (KOD, AD) VALUES (N'C1', N'Ali Veli')" & vbCrLf &
                "INSERT INTO TEST_CARI (KOD, AD) VALUES (N'C2', N'Ayşe Can')" & vbCrLf &
                "INSERT INTO TEST_CARI (KOD, AD) VALUES (N'C3', N'Veli Ali')" & vbCrLf &
                "INSERT INTO TEST_CARI (KOD, AD) VALUES (N'C4', N'ali can veli')", False, True)
    End Sub
#End Region

#Region "J23 Rehber"
    <Fact>
    Public Sub J23_Rehber_SecilenSatirKutularaVeGridSatirinaYazilir()
        SqlHazirla()
        Dim Kod As New TextEdit, Ad As New TextEdit
        RehberdeSec("Ayşe")
        Assert.Equal(DialogResult.OK, RehberAc("Cariler", "SELECT KOD, AD FROM TEST_CARI", Kod, Ad, 0, 1, 1))
        Assert.Equal("C2", Kod.EditValue)
        Assert.Equal("Ayşe Can", Ad.EditValue)
        ' DataTable'dan: tanım üçüncü sütundan.
        RehberdeSec("Veli A")
        Assert.Equal(DialogResult.OK, RehberAcDt("Cariler", Cariler(), Kod, Ad, 0, 2, 1))
        Assert.Equal("C3", Kod.EditValue)
        Assert.Equal(30, Ad.EditValue)
        RehberdeSec("C4")
        Assert.Equal(DialogResult.OK, RehberDt("Cariler", Cariler(), Kod))
        Assert.Equal("C4", Kod.EditValue)

        ' Gridde: F3 odaktaki satıra kodu ve tanımı yazar.
        Dim Siparis As New DataTable
        Siparis.Columns.Add("CARI_KOD")
        Siparis.Columns.Add("CARI_AD")
        Siparis.Rows.Add("", "")
        Dim V As GridView = GridFormu(Siparis, "Form_J23")
        Dim DxG As New DxGrid(V)
        DxG.Rehber("Cariler", "SELECT KOD, AD FROM TEST_CARI", V.Columns("CARI_KOD"), 0, V.Columns("CARI_AD"), 1, 1)
        DxG.GridKeydownRehberAcEventEkle()
        V.FocusedColumn = V.Columns("CARI_KOD")
        RehberdeSec("Veli A")
        Tus(V.GridControl, Keys.F3)
        Assert.Equal("C3", Siparis.Rows(0)("CARI_KOD"))
        Assert.Equal("Veli Ali", Siparis.Rows(0)("CARI_AD"))
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub J23_Rehber_HazirFormSatirSiniriVazgecYeniSatirVeSorguDegisimi()
        SqlHazirla()
        Dim Kod As New TextEdit
        Dim Frm As Form_Rehber = RehberFormYeni("Cariler", "SELECT KOD, AD FROM TEST_CARI", Kod)
        Dim Gorulen As Integer
        Ortak.AcilacakPencerede(Sub(f)
                                    Dim G As GridView = CType(Bul(Of GridControl)(f).MainView, GridView)
                                    Gorulen = G.RowCount
                                    G.FocusedRowHandle = G.RowCount - 1
                                    Bul(Of Button)(f, "BTN_TAMAM").PerformClick()
                                End Sub)
        Assert.Equal(DialogResult.OK, RehberSq("Cariler", Frm.Sq, Kod, 0, 2, Frm))
        Assert.Equal(2, Gorulen)
        Assert.Equal("C2", Kod.EditValue)
        RehberdeSec(Nothing)
        Assert.Equal(DialogResult.Cancel, RehberAcSatirKisitli("Cariler", "SELECT KOD, AD FROM TEST_CARI", Kod, MaxSatirSayisi:=1))
        Assert.Equal("C2", Kod.EditValue)
        ' Sorgusu hatalı rehber açılmaz (hata kutusu kapatılır).
        Ortak.AcilacakPencerede(Sub(f) f.Close())
        Assert.Equal(DialogResult.Cancel, RehberAc("Cariler", "SELECT YOK FROM OLMAYAN_TABLO", Kod))

        ' Yeni satırda F3'ten vazgeçmek satırı siler; GridRehberSq sonraki rehberin sorgusunu değiştirir.
        Dim Siparis As New DataTable
        Siparis.Columns.Add("CARI_KOD")
        Siparis.Columns.Add("CARI_AD")
        Dim V As GridView = GridFormu(Siparis, "Form_J23b")
        Dim DxG As New DxGrid(V)
        DxG.Rehber("Cariler", "SELECT KOD, AD FROM TEST_CARI", V.Columns("CARI_KOD"), 0, V.Columns("CARI_AD"), 1, 1)
        DxG.GridKeydownRehberAcEventEkle()
        DxG.GridRehberSq(V.Columns("CARI_KOD"), "SELECT KOD, AD FROM TEST_CARI WHERE KOD = N'C4'")
        V.FocusedColumn = V.Columns("CARI_KOD")
        V.AddNewRow()
        V.SetFocusedRowCellValue("CARI_KOD", "X")
        RehberdeSec(Nothing)
        Tus(V.GridControl, Keys.F3)
        Assert.False(V.IsValidRowHandle(GridControl.NewItemRowHandle))
        V.AddNewRow()
        RehberdeSec("")
        Tus(V.GridControl, Keys.F3)
        V.UpdateCurrentRow()
        Assert.Equal(1, Siparis.Rows.Count)
        Assert.Equal("C4", Siparis.Rows(0)("CARI_KOD"))
        Assert.Equal("ali can veli", Siparis.Rows(0)("CARI_AD"))
        Formu(V).Close()
    End Sub
#End Region

#Region "J24 Veri gösterimleri"
    <Fact>
    Public Sub J24_VeriGosterimleri_TabloVeSorguSonucuGriddeGosterilir()
        Dim Satir As Integer, Baslik As String = Nothing, Metin As String = Nothing
        Ortak.AcilacakPencerede(Sub(f)
                                    Baslik = f.Text
                                    Satir = CType(Bul(Of GridControl)(f).MainView, GridView).RowCount
                                    f.Close()
                                End Sub)
        DataTableShowDialog(Cariler())
        Assert.Equal("CARILER", Baslik)
        Assert.Equal(4, Satir)
        ' Modal olmayanda gridde Escape pencereyi kapatır.
        DataTableShow(Cariler())
        Dim Pencere As Form = Application.OpenForms.Cast(Of Form).Last(Function(x) x.Text = "CARILER")
        Assert.Equal(4, CType(Bul(Of GridControl)(Pencere).MainView, GridView).RowCount)
        Tus(Bul(Of GridControl)(Pencere), Keys.Escape)
        Assert.True(Pencere.IsDisposed)

        SqlHazirla()
        Const Sq As String = "SELECT KOD, AD FROM TEST_CARI WHERE KOD <> N'C1'"
        Ortak.AcilacakPencerede(Sub(f)
                                    Satir = CType(Bul(Of GridControl)(f).MainView, GridView).RowCount
                                    Metin = Bul(Of MemoEdit)(f).Text
                                    f.Close()
                                End Sub)
        SqlSorguShowDialog(Sq)
        Assert.Equal(3, Satir)
        Assert.Equal(Sq, Metin)
    End Sub
#End Region

#Region "J25 Kod listeleri"
    <Fact>
    Public Sub J25_KodListeleri_DoldurKodlaSecKodVeSqlDegeriVer()
        Dim Cmb As New ComboBoxEdit
        Cmb.Properties.Items.Add(ComboBoxKodTanimClassStr.YeniItem("TL", "Türk Lirası"))
        Cmb.Properties.Items.Add(ComboBoxKodTanimClassStr.YeniItem("O'N", "Tırnaklı"))
        ComboBoxKodTanimClassStr.Ekle(Cmb, 42, "Kırk İki")
        Assert.True(ComboBoxKodTanimClassStr.KodSec(Cmb, "42"))
        Assert.Equal("Kırk İki", Cmb.Text)
        Assert.Equal("42", ComboBoxKodTanimClassStr.KodVer(Cmb))
        Assert.True(ComboBoxKodTanimClassStr.KodSec(Cmb, "O'N"))
        Assert.Equal("N'O''N'", ComboBoxKodTanimClassStr.SqlKodVer(Cmb))
        ' Bulunamayan kod seçimi boşaltır.
        Assert.False(ComboBoxKodTanimClassStr.KodSec(Cmb, "USD"))
        Assert.True(ComboBoxKodTanimClassStr.DegerBosMu(Cmb.EditValue))
        Assert.Equal(String.Empty, ComboBoxKodTanimClassStr.KodVer(Cmb))
        Assert.Equal("NULL", ComboBoxKodTanimClassStr.SqlKodVer(Cmb))

        Dim CmbI As New ComboBoxEdit
        CmbI.Properties.Items.AddRange(EnumListeVer(GetType(Enums.Aktar)).ToArray())
        Assert.Equal({"Pdf", "Excel", "Word"}, CmbI.Properties.Items.Cast(Of Object).Select(Function(i) i.ToString()))
        Assert.True(ComboBoxKodTanimClassInt.KodSec(CmbI, Enums.Aktar.Word))
        Assert.Equal("Word", CmbI.Text)
        Assert.Equal(CInt(Enums.Aktar.Word), ComboBoxKodTanimClassInt.KodVer(CmbI))
        Assert.Equal(CStr(CInt(Enums.Aktar.Word)), ComboBoxKodTanimClassInt.SqlKodVer(CmbI))
        Assert.False(ComboBoxKodTanimClassInt.KodSec(CmbI, 99))
        Assert.Null(ComboBoxKodTanimClassInt.KodVer(CmbI))
        Assert.Equal("NULL", ComboBoxKodTanimClassInt.SqlKodVer(CmbI))
    End Sub
#End Region

#Region "J26 Görünüm"
    <Fact>
    Public Sub J26_Gorunum_KapanistaKayitDefterineYazilirAcilistaGelirSifirlanir()
        Const Anahtar As String = "TorriFenTests_Form_J26_DGV_TEST"
        RegeditIslemleri.OpsiyonelStrOrtak(Anahtar, "Gorunum", String.Empty) = String.Empty
        Dim V As GridView = GridFormu(Cariler(), "Form_J26", False)
        DxGrid.saklaRegedit(V, Formu(V), False, False, True, "v1")
        Formu(V).Show()
        V.Columns("AD").Width = 222
        V.Columns("KOD").Visible = False
        Formu(V).Close()
        Assert.StartsWith("v1<", RegeditIslemleri.OpsiyonelStrOrtak(Anahtar, "Gorunum", String.Empty))

        V = GridFormu(Cariler(), "Form_J26", False)
        DxGrid.saklaRegedit(V, Formu(V), False, False, True, "v1")
        Formu(V).Show()
        Assert.Equal(222, V.Columns("AD").Width)
        Assert.False(V.Columns("KOD").Visible)
        ' Görünümü Sıfırla, onaylanınca formun açılıştaki görünümüne döner.
        Ortak.AcilacakPencerede(Sub(f) f.DialogResult = DialogResult.Yes)
        Tikla(SagTik(V, 0), "Görünümü Sıfırla")
        Assert.Equal(75, V.Columns("AD").Width)
        Assert.Equal(0, V.Columns("KOD").VisibleIndex)
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub J26_Gorunum_VeritabanindaKullaniciVeVersiyonIleSaklanir()
        SqlHazirla()
        Const Sinif As String = "TorriFenTests_Form_J26db_DGV_TEST"
        Sql_Kos("IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'TBLAYAR') CREATE TABLE TBLAYAR (ID INT IDENTITY(1,1) PRIMARY KEY, RAPOR NVARCHAR(100), CLASS NVARCHAR(200), KUL_ID INT, AYAR_ADI NVARCHAR(100), XML NVARCHAR(MAX), VARSAYILAN NVARCHAR(1))" & vbCrLf &
                "DELETE FROM TBLAYAR WHERE CLASS = N'" & Sinif & "'", False, True)
        Dim OncekiKullanici As String = AyarlarModulu.Ayarlar.KullaniciKodu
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
            V = Ac("7", "v1")
            Assert.Equal(160, V.Columns("AD").Width)
            Formu(V).Dispose()
            ' Başka kullanıcı ve başka sürüm kayıtlı görünümü almaz.
            V = Ac("8", "v1")
            Assert.Equal(75, V.Columns("AD").Width)
            Formu(V).Dispose()
            V = Ac("7", "v2")
            Assert.Equal(75, V.Columns("AD").Width)
            Formu(V).Dispose()
        Finally
            AyarlarModulu.Ayarlar.KullaniciKodu = OncekiKullanici
        End Try
    End Sub

    <Fact>
    Public Sub J26_GorunumXml_GidipGelirVarsayilansizSifirlaIslemsiz()
        Dim V As GridView = GridFormu(Cariler(), "Form_J26x")
        DxGrid.defaultLayoutSakla(V)
        V.Columns("KOD").VisibleIndex = 2
        V.Columns("AD").Caption = "Ünvan"
        Dim Xml As String = DevexpressGorunumXML(V)
        Dim V2 As GridView = GridFormu(Cariler(), "Form_J26y")
        DevexpressGorunumYukle(V2, Xml)
        DevexpressGorunumYukle(V2, String.Empty)
        Assert.Equal(2, V2.Columns("KOD").VisibleIndex)
        Assert.Equal("Ünvan", V2.Columns("AD").Caption)
        ' V2'nin varsayılanı alınmadı: öğe eklenir ama tıklamak bir şey yapmaz.
        Dim M As GridViewMenu = Nothing
        Dim Oge As DevExpress.Utils.Menu.DXMenuItem = New DxGrid(V2).Menu_GorunumuSifirla(M)
        Assert.Same(Oge, M.Items(0))
        Oge.GenerateClickEvent()
        Assert.Equal("Ünvan", V2.Columns("AD").Caption)
        ' V'de Hayır bir şey yapmaz, Evet varsayılana döndürür.
        Ortak.AcilacakPencerede(Sub(f) f.DialogResult = DialogResult.No)
        Call New DxGrid(V).Menu_GorunumuSifirla(M).GenerateClickEvent()
        Assert.Equal("Ünvan", V.Columns("AD").Caption)
        Ortak.AcilacakPencerede(Sub(f) f.DialogResult = DialogResult.Yes)
        Call New DxGrid(V).Menu_GorunumuSifirla(M).GenerateClickEvent()
        Assert.Equal("AD", V.Columns("AD").Caption)
        Assert.Equal(0, V.Columns("KOD").VisibleIndex)
        Formu(V).Close()
        Formu(V2).Close()
    End Sub

    <Fact>
    Public Sub J26_PivotGorunumu_KayitDefterindeSaklanir()
        RegeditIslemleri.OpsiyonelStrOrtak("TorriFenTests_Form_J26p_PG_TEST", "Gorunum", String.Empty) = String.Empty
        Dim Ac = Function() As PivotGridControl
                     Dim F As New TestFormu With {.Name = "Form_J26p"}
                     Dim P As New PivotGridControl With {.Name = "PG_TEST", .Dock = DockStyle.Fill}
                     P.Fields.Add("KOD", PivotArea.RowArea)
                     P.Fields.Add("BAKIYE", PivotArea.DataArea)
                     P.DataSource = Cariler()
                     F.Controls.Add(P)
                     DxPGrid.GridDizayn(P, F, "v1")
                     F.Show()
                     Return P
                 End Function
        Dim Pv As PivotGridControl = Ac()
        Pv.Fields(0).Caption = "Cari"
        Pv.Fields(0).Area = PivotArea.ColumnArea
        Pv.FindForm().Close()
        Pv = Ac()
        Assert.Equal("Cari", Pv.Fields(0).Caption)
        Assert.Equal(PivotArea.ColumnArea, Pv.Fields(0).Area)
        Pv.FindForm().Dispose()
    End Sub
#End Region

#Region "J27 Menüler"
    <Fact>
    Public Sub J27_SagTikMenusu_OgelerCalisirAyarFormlariGridiDegistirir()
        Dim V As GridView = GridFormu(Cariler(), "Form_J27")
        Dim DxG As New DxGrid(V)
        Dim Satirda As Boolean, Silinen As Object = Nothing
        Dim Dizayn As DxGrid.ClsDxAyarKaydet = Nothing
        AddHandler V.PopupMenuShowing, Sub(s, e)
                                           Satirda = DxG.HitInfoInRow(e)
                                           DxG.Menu_YeniKayit(e.Menu)
                                           DxG.Menu_Sil(e.Menu, Sub() Silinen = V.GetFocusedRowCellValue("KOD"))
                                           DxG.Menu_GridAyar(e.Menu)
                                           DxG.Menu_GridAyarSutun(e.Menu)
                                           Dizayn = DxG.Menu_Dizayn()
                                           e.Menu.Items.Add(Dizayn.MenuAyarlar)
                                       End Sub
        Dim Menu As GridViewMenu = SagTik(V, 2)
        Assert.True(Satirda)
        Assert.Equal(2, V.FocusedRowHandle)
        Assert.Equal({"Yeni Kayıt", "Sil", "Grid Ayarları", "Sütun Ayarları", "Ayarlar"}, Menu.Items.Select(Function(i) i.Caption))
        Assert.Equal({False, False, True, False, True}, Menu.Items.Select(Function(i) i.BeginGroup))
        Assert.Equal({"&Yükle", "&Kaydet", "&Düzenle", "&Sil", "&Farklı Kaydet"}, Dizayn.MenuAyarlar.Items.Select(Function(i) i.Caption))
        Tikla(Menu, "Sil")
        Assert.Equal("C3", Silinen)

        Ortak.AcilacakPencerede(Sub(f)
                                    Bul(Of CheckedListBox)(f).SetItemChecked(0, True)
                                    f.AcceptButton.PerformClick()
                                End Sub)
        Tikla(Menu, "Grid Ayarları")
        Assert.True(V.OptionsView.ShowAutoFilterRow)
        Ortak.AcilacakPencerede(Sub(f)
                                    Bul(Of ComboBox)(f, "CMB_SUTUN").SelectedIndex = 1
                                    Bul(Of TextBox)(f, "TXT_BASLIK").Text = "Cari Adı"
                                    Bul(Of NumericUpDown)(f).Value = 140
                                    f.AcceptButton.PerformClick()
                                End Sub)
        Tikla(Menu, "Sütun Ayarları")
        Assert.Equal("Cari Adı", V.Columns("AD").Caption)
        Assert.Equal(140, V.Columns("AD").Width)
        Formu(V).Close()
    End Sub
#End Region

#Region "J28 Veri ve satırlar"
    <Fact>
    Public Sub J28_GridVerisi_YukleBulSilOkuTemizle()
        Dim V As GridView = GridFormu(Nothing, "Form_J28")
        V.Columns.AddVisible("A")
        V.Columns.AddVisible("B")
        Dim DxG As New DxGrid(V)
        Dim Dt As DataTable = Cariler()
        DxG.DataSource = Dt
        Assert.Equal("AD", V.Columns(1).FieldName)
        Assert.NotSame(Dt, DxG.DataSource)
        Assert.Equal("Ayşe Can", V.GetRowCellValue(1, V.Columns(1)))
        Assert.True(DxGrid.SatirFocus(V, V.Columns(1), "veli ali"))
        Assert.Equal(2, V.FocusedRowHandle)
        Assert.True(V.IsRowSelected(2))
        Assert.True(DxGrid.SatirSil(V, V.Columns(0), "c1"))
        Assert.Equal({"C2", "C3", "C4"}, Kodlar(V))
        Dim Okunan As DataTable = DxG.DataTableYukle
        Assert.Equal("ali can veli", Okunan.Rows(2)("colB"))
        DxG.SatirlariTemizle()
        Assert.Equal(0, V.RowCount)
        Assert.Equal(4, Dt.Rows.Count)
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub J28_SatirBulmaSilmeVeBoslukKurallari()
        Dim V As GridView = GridFormu(Cariler(), "Form_J28a")
        Dim Bakiye = V.Columns("BAKIYE")
        ' Boş değer aranmaz, odak kalkar; sayı türü farklı da olsa eşleşir; bulunamazsa odak kalmaz.
        Assert.False(DxGrid.SatirFocus(V, Bakiye, ""))
        Assert.False(V.IsDataRow(V.FocusedRowHandle))
        Assert.True(DxGrid.SatirFocus(V, Bakiye, 30L))
        Assert.Equal(2, V.FocusedRowHandle)
        Assert.False(DxGrid.SatirFocus(V, Bakiye, 99))
        Assert.False(V.IsDataRow(V.FocusedRowHandle))
        ' Paylaşılan Focuslan son eşleşmede durur, bulamazsa odağı bırakır.
        V.SetRowCellValue(3, "AD", "Ali Veli")
        V.FocusedRowHandle = 1
        DxGrid.Focuslan(V, "Ali Veli", V.Columns("AD"))
        Assert.Equal(3, V.FocusedRowHandle)
        DxGrid.Focuslan(V, "Yok", V.Columns("AD"))
        Assert.Equal(3, V.FocusedRowHandle)
        Call New DxGrid(V).Focuslan("C2", V.Columns("KOD"))
        Assert.Equal(1, V.FocusedRowHandle)
        ' SatirSil eşleşen tüm satırları siler; boş değer silmez.
        Assert.False(DxGrid.SatirSil(V, V.Columns("AD"), DBNull.Value))
        Assert.True(DxGrid.SatirSil(V, V.Columns("AD"), "ali veli"))
        Assert.Equal({"C2", "C3"}, Kodlar(V))
        ' degerBosMu yalnız Nothing, DBNull ve "" için; GridDegerBosMu metne çevrilince boş olanı da sayar.
        Assert.True(degerBosMu(DBNull.Value))
        Assert.True(degerBosMu(String.Empty))
        Assert.False(degerBosMu(" "))
        Assert.False(degerBosMu(0))
        Assert.False(degerBosMu(New Char() {}))
        Assert.True(GridDegerBosMu(New Char() {}))
        Assert.False(GridDegerBosMu(0))
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub J28_SutunluYuklemeEslestirmeTurVeBaskaIsParcacigindan()
        Dim V As GridView = GridFormu(Nothing, "Form_J28b")
        V.Columns.AddVisible("")
        V.Columns.AddVisible("")
        Dim DxG As New DxGrid(V)
        DxG.GridSutunEslestir()
        Assert.Equal({"0", "1"}, V.Columns.Cast(Of DevExpress.XtraGrid.Columns.GridColumn).Select(Function(c) c.FieldName))
        DxG.DataSourceSutunlu = Cariler()
        Assert.Equal("Ayşe Can", V.GetRowCellValue(1, V.Columns(1)))
        DxG.GridSutunEslestir(Cariler())
        Assert.Equal("AD", V.Columns(1).FieldName)

        ' Boş tabloda sütun türü değişir; DataTableYukle satırları grid üzerinden yazar.
        Dim W As GridView = GridFormu(Cariler().Clone(), "Form_J28c")
        Dim DxW As New DxGrid(W)
        DxW.SutunDataType("BAKIYE", GetType(Decimal))
        Assert.Equal(GetType(Decimal), W.Columns("BAKIYE").ColumnType)
        DxW.DataTableYukle = Cariler()
        Assert.Equal({"C1", "C2", "C3", "C4"}, Kodlar(W))
        Assert.Equal(30D, W.GetRowCellValue(2, "BAKIYE"))

        ' DataSourceYukle tablonun görünümünü bağlar (sıralaması geçerli); boş tablo bağı kaldırır.
        Dim Dt As DataTable = Cariler()
        Dt.DefaultView.Sort = "BAKIYE DESC"
        DxGrid.DataSourceYukle(W, Dt)
        Assert.Equal({"C4", "C3", "C2", "C1"}, Kodlar(W))
        DxGrid.DataSourceYukle(W, Dt.Clone())
        Assert.Null(W.GridControl.DataSource)

        ' DataSourceInvoke başka iş parçacığından formun iş parçacığında bağlar.
        Dim Is_ As New Threading.Thread(Sub() Call New DxGrid.DataSourceInvoke(Formu(W), Cariler(), W).Yukle())
        Is_.Start()
        While Is_.IsAlive
            Application.DoEvents()
        End While
        Assert.Equal(4, W.RowCount)
        Formu(V).Close()
        Formu(W).Close()
    End Sub

    <Fact>
    Public Sub J28_KopyalaKisayollari()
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
        Assert.Equal("20", Clipboard.GetText())

        Dim Agac As New DevExpress.XtraTreeList.TreeList With {.Dock = DockStyle.Fill}
        Agac.Columns.AddField("KOD").Visible = True
        Agac.Columns.AddField("AD").Visible = True
        Agac.Nodes.Add("K1", "Kök")
        Agac.FocusedNode = Agac.Nodes(0)
        Agac.FocusedColumn = Agac.Columns("AD")
        Formu(V).Controls.Add(Agac)
        AddHandler Agac.KeyDown, AddressOf DxTreeCopy
        Tus(Agac, Keys.Control Or Keys.C)
        Assert.Equal("Kök", Clipboard.GetText())
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub J28_SutunHatalari_KontrolVeListe()
        Dim V As GridView = GridFormu(Cariler(), "Form_J28e")
        Dim DxG As New DxGrid(V)
        V.FocusedRowHandle = 1
        V.SetColumnError(V.Columns("AD"), "Uyarı", ErrorType.Warning)
        V.FocusedRowHandle = 3
        V.SetColumnError(V.Columns("KOD"), "Kritik", ErrorType.Critical)
        V.FocusedRowHandle = 0
        Assert.False(DxG.SutunHataKontrol())
        Assert.Equal(1, V.FocusedRowHandle)
        Assert.Same(V.Columns("AD"), V.FocusedColumn)
        Assert.False(DxG.SutunHataKontrol(True))
        Assert.Equal(3, V.FocusedRowHandle)
        Assert.Same(V.Columns("KOD"), V.FocusedColumn)
        V.FocusedRowHandle = 0
        Dim Liste As List(Of DxGrid.SutunHataClass) = DxG.SutunHataListeVer()
        Assert.Equal({"1 AD Uyarı", "3 KOD Kritik"}, Liste.Select(Function(h) h.Satir & " " & h.Sutun.FieldName & " " & h.ErrorIconText))
        Assert.Equal(0, V.FocusedRowHandle)
        DxG.SutunHataListeVer(True)
        Assert.Equal(1, V.FocusedRowHandle)
        V.ClearColumnErrors()
        V.FocusedRowHandle = 3
        V.ClearColumnErrors()
        Assert.True(DxG.SutunHataKontrol())
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub J28_SutunBaslikCheckBox_SecimSiralamadaKalirBaslikHepsiniSecer()
        Dim V As GridView = GridFormu(Cariler(), "Form_J28f")
        Dim Secim As New DxGrid.SutunBaslikCheckBox(V)
        Dim Degisim As Integer
        AddHandler Secim.SecimDegisti, Sub() Degisim += 1
        Secim.SelectRow(1, True)
        V.SetRowCellValue(2, Secim.Sutun, True)
        Assert.Equal(2, Secim.SelectedCount)
        Assert.True(Degisim >= 2)
        ' Seçim satır nesnesinde tutulur: sıralama sonrası da aynı kayıtlar seçili.
        V.Columns("BAKIYE").SortOrder = DevExpress.Data.ColumnSortOrder.Descending
        Assert.Equal({False, True, True, False}, Enumerable.Range(0, 4).Select(Function(h) CBool(V.GetRowCellValue(h, Secim.Sutun))))
        ' Başlıktaki kutuya tıklamak hepsini seçer, hepsi seçiliyken temizler.
        Dim Baslik As New Point(30, 10)
        Cursor.Position = V.GridControl.PointToScreen(Baslik)
        Cagir(V.GridControl, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, Baslik.X, Baslik.Y, 0))
        Assert.Equal(4, Secim.SelectedCount)
        Cagir(V.GridControl, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, Baslik.X, Baslik.Y, 0))
        Assert.Equal(0, Secim.SelectedCount)
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub J28_GridDrag_SatirAsagiVeYukariTasinir()
        Dim Dt As DataTable = Cariler()
        Dim V As GridView = GridFormu(Dt, "Form_J28g")
        Dim Surukle As New DxGrid.GridDrag(V)
        Dim Tamam As Integer
        AddHandler Surukle.TasimaTamamlandi, Sub() Tamam += 1
        Dim Birak = Sub(Satir As Integer, Hedef As Point)
                        V.FocusedRowHandle = Satir
                        Dim P As Point = V.GridControl.PointToScreen(Hedef)
                        Dim E As New DragEventArgs(New DataObject(), 1, P.X, P.Y, DragDropEffects.Move, DragDropEffects.None)
                        Cagir(V.GridControl, "OnDragOver", E)
                        Cagir(V.GridControl, "OnDragDrop", E)
                    End Sub
        Birak(0, Nokta(V, 2))
        Assert.Equal({"C2", "C3", "C1", "C4"}, Kodlar(V))
        Birak(3, Nokta(V, 0))
        Assert.Equal({"C4", "C2", "C3", "C1"}, Kodlar(V))
        ' Başlığa bırakılan satır yerinde kalır.
        Birak(0, New Point(30, 5))
        Assert.Equal({"C4", "C2", "C3", "C1"}, Kodlar(V))
        Assert.Equal(2, Tamam)
        Formu(V).Close()
    End Sub
#End Region

#Region "J29 Çok kelimeli filtre"
    <Fact>
    Public Sub J29_CokKelimeliFiltre_AliVeliSiraliEslesenleriBirakir()
        Dim V As GridView = GridFormu(Cariler(), "Form_J29", Gc:=New NFCustomGridControl)
        Assert.IsType(Of NFCustomGridControl.NFGridView)(V)
        V.OptionsView.ShowAutoFilterRow = True
        V.Columns("AD").OptionsFilter.AutoFilterCondition = AutoFilterCondition.Like
        V.SetRowCellValue(GridControl.AutoFilterRowHandle, V.Columns("AD"), "ali veli")
        Assert.Equal({"C1", "C4"}, Kodlar(V))
        Formu(V).Close()
    End Sub

    <Fact>
    Public Sub J29_CokKelimeliFiltre_YuzdeliDesenVeBaskaKosulDegismez()
        Dim V As GridView = GridFormu(Cariler(), "Form_J29b", Gc:=New NFCustomGridControl)
        Dim Ad = V.Columns("AD")
        Ad.OptionsFilter.AutoFilterCondition = AutoFilterCondition.Like
        ' Baştaki ve sondaki boşluk atılır.
        V.SetRowCellValue(GridControl.AutoFilterRowHandle, Ad, "  veli  ")
        Assert.Equal("%veli%", V.GetRowCellValue(GridControl.AutoFilterRowHandle, Ad))
        Assert.Equal({"C1", "C3", "C4"}, Kodlar(V))
        ' Yazılan % deseni olduğu gibi kalır.
        V.SetRowCellValue(GridControl.AutoFilterRowHandle, Ad, "veli%")
        Assert.Equal({"C3"}, Kodlar(V))
        ' Like olmayan koşulda kelimeler bölünmez.
        Ad.OptionsFilter.AutoFilterCondition = AutoFilterCondition.Contains
        V.SetRowCellValue(GridControl.AutoFilterRowHandle, Ad, "ali veli")
        Assert.Equal({"C1"}, Kodlar(V))
        Formu(V).Close()
    End Sub
#End Region
End Class

' Dışa aktarım ve yazdırma, .repx raporları, grafikler, dizayn basımı.
Imports DevExpress.XtraCharts
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraPrinting

''' <summary>
''' Every window these tests meet is answered by a handler given to Ortak.AcilacakPencerede, so each
''' handler has to be registered before the call that opens its window.
''' </summary>
Public Class AktarimTests
    Public Sub New()
        ' xUnit builds a new instance for each test, so the settings are loaded again before every
        ' test.
        Ortak.AyarlariYukle()
    End Sub

#Region "Yardımcılar"
    Private Shared Function Grid() As GridView
        Dim Dt As New DataTable
        Dt.Columns.Add("KOD", GetType(String))
        Dt.Columns.Add("TUTAR", GetType(Integer))
        Dt.Rows.Add("A01", 10)
        Dt.Rows.Add("B02", 20)
        Return CType(New GridControl With {.DataSource = Dt}.MainView, GridView)
    End Function

    ''' <summary>
    ''' Mono'nun SaveFileDialog'u bir Form'dur (CommonDialog+DialogForm): açılınca dosya adı kutusuna Yol yazılır,
    ''' Kaydet'e (AcceptButton) ya da Iptal ise İptal'e (CancelButton) basılır. Sonra verilirse sonraki pencerede çalışır.
    ''' </summary>
    Private Shared Sub KayitDiyalogu(Yol As String, Optional Iptal As Boolean = False, Optional Sonra As Action(Of Form) = Nothing)
        If IO.File.Exists(Yol) Then IO.File.Delete(Yol) ' var olan dosyada diyalog üzerine yazmayı sorar
        Ortak.AcilacakPencerede(Sub(f)
                                    ' Sonra is registered only once the dialog is open, so it
                                    ' waits for the window after the dialog instead of catching
                                    ' the dialog itself.
                                    If Sonra IsNot Nothing Then Ortak.AcilacakPencerede(Sonra)
                                    ' The file name box is taken as the first editable ComboBox
                                    ' among the dialog's controls; First throws if there is none.
                                    Altlar(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Yol
                                    CType(If(Iptal, f.CancelButton, f.AcceptButton), IButtonControl).PerformClick()
                                End Sub)
    End Sub

    ''' <summary>"Dosyayı açmak istiyor musunuz ?" sorusuna Hayır (bekleme ekranı geçilir).</summary>
    Private Shared Sub Hayir(f As Form)
        ' A splash screen is passed over by registering this same handler for the next window, so
        ' the No reaches the question after any number of splash screens in a row.
        If TypeOf f Is SplashScreen Then Ortak.AcilacakPencerede(AddressOf Hayir) Else f.DialogResult = DialogResult.No
    End Sub

    ''' <summary>
    ''' The file is read as plain text, so this passes only where the export writes each grid row as
    ''' KOD, a tab, then TUTAR, e.g. "A01", tab, "10".
    ''' </summary>
    Private Shared Sub SatirlarYazildi(Yol As String)
        Dim Metin As String = IO.File.ReadAllText(Yol)
        Assert.Contains("A01" & vbTab & "10", Metin)
        Assert.Contains("B02" & vbTab & "20", Metin)
    End Sub

    Private Shared Function Repx(Ad As String) As String
        ' Each call rewrites the file in the shared J31 folder. The layout has exactly one
        ' parameter, Musteri, which the report tests count on.
        Dim Yol As String = IO.Path.Combine(Ortak.GeciciKlasor("J31"), Ad)
        IO.File.WriteAllText(Yol, "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<XtraReportsLayoutSerializer SerializerVersion=""18.1.3.0"" Ref=""1"" ControlType=""DevExpress.XtraReports.UI.XtraReport"" Name=""Fatura"">" &
            "<Parameters><Item1 Ref=""2"" Description=""Müşteri"" Name=""Musteri"" ValueInfo=""-"" /></Parameters>" &
            "<Bands><Item1 Ref=""3"" ControlType=""DetailBand"" Name=""Detail"" /></Bands></XtraReportsLayoutSerializer>")
        Return Yol
    End Function
    ''' <summary>PARAMETRELER'in dizayn alanlarını yazar (veri tabanı, tablo ya da sütun yoksa ekler; hata kutu açmadan fırlar).</summary>
    Private Shared Sub DizaynYeriYaz(Yeri As String, Yolu As String)
        Ortak.SqlHazirla()
        Dim Sutun As String = "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = 'PARAMETRELER' AND COLUMN_NAME = '{0}') ALTER TABLE PARAMETRELER ADD {0} NVARCHAR(250) NULL"
        Sql_Kos("IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'PARAMETRELER') CREATE TABLE PARAMETRELER (ID INT IDENTITY(1,1) NOT NULL)" & vbCrLf &
                String.Format(Sutun, "DIZAYN_YERI") & vbCrLf & String.Format(Sutun, "DIZAYN_YOLU"), False, True)
        ' The INSERT makes sure one row exists, because the UPDATE has no WHERE and changes every
        ' row; on an empty table it would change nothing.
        Sql_Kos("IF NOT EXISTS (SELECT * FROM PARAMETRELER) INSERT INTO PARAMETRELER (DIZAYN_YERI) VALUES (NULL)" & vbCrLf &
                "UPDATE PARAMETRELER SET DIZAYN_YERI = N'" & Yeri & "', DIZAYN_YOLU = N'" & Yolu & "'", False, True)
    End Sub
#End Region

    <Fact>
    Public Sub DisaAktarim_SecilenDosyayaGridSatirlariYazilir()
        Dim Klasor As String = Ortak.GeciciKlasor("J30")
        Dim Gv As GridView = Grid()

        ' The dialog answer goes in before DevNesneDisaAktar opens the dialog, and Hayir then
        ' answers the question that follows the save.
        KayitDiyalogu(IO.Path.Combine(Klasor, "disa.xls"), Sonra:=AddressOf Hayir)
        DevNesneDisaAktar(Gv, Enums.Aktar.Excel)
        SatirlarYazildi(IO.Path.Combine(Klasor, "disa.xls"))

        ' DosyayiAcSor False keeps DirekAktar from asking to open the file, so no handler is
        ' needed for it.
        Using P As New DevNesnePrintable(Gv.GridControl, Enums.Aktar.Word) With {.Metin = "Satış Listesi", .DosyayiAcSor = False}
            P.YeniKagitAyari()
            P.DirekAktar(IO.Path.Combine(Klasor, "liste.docx"))
            ' The three print calls have no asserts; they only have to finish without an
            ' exception.
            P.Yazdir()
            P.Yazdir(False)
            P.DirekYazdir()
        End Using
        Assert.Equal("Satış Listesi", IO.File.ReadAllLines(IO.Path.Combine(Klasor, "liste.docx"))(0))
        SatirlarYazildi(IO.Path.Combine(Klasor, "liste.docx"))

        Dim Dx As New DxGrid(Gv)
        Dx.ToXls(IO.Path.Combine(Klasor, "grid.xls"))
        Dx.ToXlsx(IO.Path.Combine(Klasor, "grid.xlsx"))
        Dx.ToPdf(IO.Path.Combine(Klasor, "grid.pdf"))
        ' Only Aktar asks for a path, so only it needs a dialog answer; the To* calls above write
        ' straight to the paths given.
        KayitDiyalogu(IO.Path.Combine(Klasor, "aktar.xlsx"))
        Dx.Aktar()
        For Each Ad In {"grid.xls", "grid.xlsx", "grid.pdf", "aktar.xlsx"}
            SatirlarYazildi(IO.Path.Combine(Klasor, Ad))
        Next
    End Sub

    <Fact>
    Public Sub IptalEdilenKayitDiyalogu_DosyaYazmaz()
        Dim Yol As String = IO.Path.Combine(Ortak.GeciciKlasor("J30Iptal"), "iptal.xlsx")
        Dim Gv As GridView = Grid()
        Dim Chart As New ChartControl
        Chart.Series.Add(New Series("S", ViewType.Bar))

        ' Each KayitDiyalogu answers a single dialog, so it is registered again before every call
        ' that opens one.
        KayitDiyalogu(Yol, True)
        Using P As New DevNesnePrintable(Gv.GridControl, Enums.Aktar.Excel)
            Assert.Equal(DialogResult.Cancel, P.Aktar())
        End Using
        KayitDiyalogu(Yol, True)
        Call New DxGrid(Gv).ToXlsx()
        KayitDiyalogu(Yol, True)
        Call New DxGrid(Gv).Aktar()
        KayitDiyalogu(Yol, True)
        Call New GrafikIslemleri(Chart).Aktar()
        ' KayitDiyalogu deleted Yol first, so its absence shows that none of the four cancelled
        ' exports wrote the file.
        Assert.False(IO.File.Exists(Yol))
    End Sub

    <Fact>
    Public Sub Rapor_RepxYuklenirParametreAlirOnizlenirYazdirilir()
        Dim R As New DevexpressRapor(Repx("Fatura.repx"))
        Assert.True(R.RaporYuklendimi())
        Assert.False(R.Report.RequestParameters)

        R.ParametreEkle("Musteri", "ABC Ltd.")
        ' A name the report lacks is dropped: Assert.Single shows that no parameter was added for
        ' Olmayan.
        R.ParametreEkle("Olmayan", 1)
        Assert.Equal("ABC Ltd.", R.Report.Parameters("Musteri").Value)
        Assert.Single(R.Report.Parameters)

        R.Onizle()
        R.Onizle(False)
        Assert.False(R.OnizleForm.AutoShowParametersPanel)
        Assert.Equal(CommandVisibility.None, R.OnizleForm.PrintingSystem.GetCommandVisibility(PrintingSystemCommand.Parameters))
        R.Yazdir()
    End Sub

    <Fact>
    Public Sub EksikRaporDosyasi_UyariVerirRaporIslemleriBirSeyYapmaz()
        Dim Yol As String = IO.Path.Combine(Ortak.GeciciKlasor("J31"), "yok.repx")
        If IO.File.Exists(Yol) Then IO.File.Delete(Yol)
        Dim Uyari As String = Nothing
        ' The constructor opens the warning box, so this handler must be in place before New. It
        ' gathers the text of all the box's controls and closes the box with OK.
        Ortak.AcilacakPencerede(Sub(f)
                                    Uyari = String.Join(" ", Altlar(f).Select(Function(c) c.Text))
                                    f.DialogResult = DialogResult.OK
                                End Sub)
        Dim R As New DevexpressRapor(Yol)
        Assert.Contains("Rapor dosyası bulunamadı!", Uyari)
        Assert.False(R.RaporYuklendimi())
        ' After a failed load, these calls only have to return without an exception.
        R.ParametreEkle("Musteri", "ABC Ltd.")
        R.Onizle()
        R.Yazdir()

        ' Yüklendikten sonra silinen dosya da yüklenmemiş sayılır.
        Dim Silinen As New DevexpressRapor(Repx("Silinecek.repx"))
        ' RaporYuklendimi checks the file at call time, not only whether loading once succeeded.
        IO.File.Delete(Silinen.RaporYolu)
        Assert.False(Silinen.RaporYuklendimi())
    End Sub

    <Fact>
    Public Sub Grafik_VeridenSeriTopNBaslikPaneRegresyonAktar()
        Dim Chart As New ChartControl
        Dim G As New GrafikIslemleri(Chart)
        Dim Seri As Series = G.YeniSeries(SeriesTipVer(Enums.GrafikTipi.Sutun))
        For Each Nokta In {("Ankara", 50), ("İzmir", 30), ("Bursa", 15), ("Konya", 5)}
            G.SeriesDegerEkle(Seri, G.YeniSeriesDeger(Nokta.Item1, Nokta.Item2))
        Next
        Chart.Series.Add(Seri)
        ' Series names carry a three-digit number: the first made is Series001 and the next
        ' Series002.
        Assert.Equal("Series001", Seri.Name)
        Assert.Equal("Series002", G.YeniSeries(ViewType.Line).Name)

        ' With 50, 30, 15 and 5 and a count of 2, Ankara and İzmir stay. Bursa and Konya fold into
        ' one Diğer point of 15 + 5 = 20, as the export check below shows.
        G.PastaSeriesGrupla(Seri, "Diğer", 2)
        G.BaslikEkle("Satışlar", ChartTitleDockStyle.Top)
        Dim Pane As XYDiagramPane = G.YeniPane()
        Assert.Contains(Pane, CType(Chart.Diagram, XYDiagram).Panes)
        Dim Cizgi As RegressionLine = G.OrtalamaCizgisiEkle(Seri)
        Assert.True(Cizgi.ShowInLegend)
        Assert.Contains(Cizgi, CType(Seri.View, BarSeriesView).Indicators)

        Dim Yol As String = IO.Path.Combine(Ortak.GeciciKlasor("J32"), "grafik.xlsx")
        KayitDiyalogu(Yol)
        G.Aktar()
        ' The export lines are the title, then series name, argument and value joined by tabs for
        ' each point left after grouping. Series002 was never added to the chart, so it has no
        ' lines.
        Assert.Equal({"Satışlar", "Series001" & vbTab & "Ankara" & vbTab & "50", "Series001" & vbTab & "İzmir" & vbTab & "30",
                      "Series001" & vbTab & "Diğer" & vbTab & "20"}, IO.File.ReadAllLines(Yol))

        G.Temizle()
        Assert.Empty(Chart.Series)
        Assert.Empty(Chart.Titles)
        Assert.Empty(CType(Chart.Diagram, XYDiagram).Panes)
    End Sub

    <Fact>
    Public Sub GrafikGorunumTipleri_HerTipEslenirBoyutDegisipGeriDoner()
        Dim Chart As New ChartControl
        Dim Beklenen As New Dictionary(Of Enums.GrafikTipi, ViewType) From {
            {Enums.GrafikTipi.Pasta, ViewType.Pie}, {Enums.GrafikTipi.Cizgi, ViewType.Line},
            {Enums.GrafikTipi.Sutun, ViewType.Bar}, {Enums.GrafikTipi.Alan, ViewType.Area}}
        For Each T In Beklenen
            Assert.Equal(T.Value, SeriesTipVer(T.Key))
            Assert.Equal(T.Value, GrafikSeriesTipVer(T.Key))
            ' Each series gets its view from GrafikSeriesTipVer, so these 2D types are what the
            ' second toggle must bring back.
            Chart.Series.Add(New Series(T.Key.ToString(), GrafikSeriesTipVer(T.Key)))
        Next
        Dim Ilk = Chart.Series.Select(Function(s) s.View.GetType()).ToList()

        ' The first call turns every view into its 3D counterpart in the same order; the second
        ' call restores the types saved in Ilk.
        GrafikBoyutDegistir(Chart)
        Assert.Equal({GetType(Pie3DSeriesView), GetType(Line3DSeriesView), GetType(Bar3DSeriesView), GetType(Area3DSeriesView)},
                     Chart.Series.Select(Function(s) s.View.GetType()))
        GrafikBoyutDegistir(Chart)
        Assert.Equal(Ilk, Chart.Series.Select(Function(s) s.View.GetType()))

        ' Pasta etiketleri yalnız pasta serilerinde değişir.
        Call New GrafikIslemleri(Chart).PastaYuzdeOlarakGoster(True)
        ' {VP:P2} shows a point's value as a percent with two decimals; the line, bar and area
        ' series have an empty pattern.
        Assert.Equal({"{VP:P2}", "", "", ""}, Chart.Series.Select(Function(s) s.Label.TextPattern))
    End Sub

    <Fact>
    Public Sub DizaynBasim_RaporModulunuYukleyipDegerleriVerirDizaynKlasoruOkunur()
        ' TorriFenRapor.dll ev sahibi programın klasöründen (AppPath: test çalıştırıcısının yanı) yüklenir.
        Dim Veri As DataTable = Grid().GridControl.DataSource
        ' The values set here reach the report module's object, and the asserts read them back
        ' through D.dll after yazdir.
        Using D As New dizaynBasim("Fatura.repx") With {.yaziciAdi = "Yazıcı 1", .veriTabani = "TORRIFEN", .kopyaSayisi = 2, .datatable = Veri}
            D.addParam("FATNO", "F001")
            D.yazdir()
            Assert.Equal("TorriFenRapor.Form_Yazdir", D.dll.GetType().FullName)
            Assert.Equal("Fatura.repx", D.dll.RaporAdi)
            Assert.Equal("Yazıcı 1", D.dll.YaziciAdi)
            Assert.Equal(2, D.dll.KopyaSayisi)
            Assert.Same(Veri, D.dll.Datatable)
            Assert.Equal("TORRIFEN", D.dll.Baglanti.SQLVeriTabani)
            Assert.True(D.dll.Baglanti.SQLManuel)
            Assert.Equal("F001", D.dll.Parametreler("FATNO"))
            D.clearParam()
            D.onizle()
            Assert.Equal(0, D.dll.Parametreler.Count)
        End Using

        DizaynYeriYaz("O", "/srv/dizayn")
        ' With DIZAYN_YERI O, DizaynKlasoru returns DIZAYN_YOLU as written. With P, the stored
        ' path is ignored and the Rapor folder under AppPath is used instead.
        Assert.Equal("/srv/dizayn", DizaynKlasoru())
        DizaynYeriYaz("P", "/srv/dizayn")
        Assert.Equal(IO.Path.Combine(AppPath(), "Rapor"), DizaynKlasoru())
    End Sub
End Class

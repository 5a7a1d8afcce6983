' J30-J33: dışa aktarım ve yazdırma, .repx raporları, grafikler, dizayn basımı.
Imports DevExpress.XtraCharts
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid

Public Class AktarimTests
    Public Sub New()
        Ortak.AyarlariYukle()
    End Sub

#Region "Yardımcılar"
    Private Shared Function Tablo() As DataTable
        Dim Dt As New DataTable
        Dt.Columns.Add("KOD", GetType(String))
        Dt.Columns.Add("TUTAR", GetType(Decimal))
        Dt.Rows.Add("A01", 10.5D)
        Dt.Rows.Add("B02", 20D)
        Return Dt
    End Function

    Private Shared Function Grid() As GridView
        Dim Gc As New GridControl With {.DataSource = Tablo()}
        Return CType(Gc.MainView, GridView)
    End Function

    Private Shared Iterator Function Altlar(C As Control) As IEnumerable(Of Control)
        For Each A As Control In C.Controls
            Yield A
            For Each B In Altlar(A) : Yield B : Next
        Next
    End Function

    ''' <summary>
    ''' Mono'nun SaveFileDialog'u bir Form'dur (CommonDialog+DialogForm): açılınca dosya adı kutusuna Yol yazılır ve
    ''' Kaydet'e (AcceptButton) basılır; Yol Nothing ise diyalog iptal edilir. Sonra verilirse sonraki pencerede çalışır.
    ''' </summary>
    Private Shared Sub KayitDiyalogu(Yol As String, Optional Sonra As Action(Of Form) = Nothing)
        Ortak.AcilacakPencerede(Sub(f)
                                    If Sonra IsNot Nothing Then Ortak.AcilacakPencerede(Sonra)
                                    If Yol Is Nothing Then
                                        f.DialogResult = DialogResult.Cancel
                                    Else
                                        Altlar(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Yol
                                        CType(f.AcceptButton, IButtonControl).PerformClick()
                                    End If
                                End Sub)
    End Sub

    ''' <summary>"Dosyayı açmak istiyor musunuz ?" sorusuna Hayır (bekleme ekranı geçilir).</summary>
    Private Shared Sub Hayir(f As Form)
        If TypeOf f Is SplashScreen Then Ortak.AcilacakPencerede(AddressOf Hayir) Else f.DialogResult = DialogResult.No
    End Sub

    Private Shared Sub SatirlarYazildi(Yol As String)
        Dim Metin As String = IO.File.ReadAllText(Yol)
        Assert.Contains("A01", Metin)
        Assert.Contains("B02", Metin)
    End Sub
#End Region

    <Fact>
    Public Sub J30_DisaAktarim_SecilenDosyayaGridSatirlariYazilir()
        Dim Klasor As String = Ortak.GeciciKlasor("J30")
        Dim Gv As GridView = Grid()

        Dim Yol As String = IO.Path.Combine(Klasor, "disa.xls")
        KayitDiyalogu(Yol, AddressOf Hayir)
        DevNesneDisaAktar(Gv, Enums.Aktar.Excel)
        SatirlarYazildi(Yol)

        Using P As New DevNesnePrintable(Gv.GridControl, Enums.Aktar.Word) With {.Metin = "Satış Listesi", .DosyayiAcSor = False}
            P.YeniKagitAyari()
            P.DirekAktar(IO.Path.Combine(Klasor, "liste.docx"))
            P.Yazdir()
            P.Yazdir(False)
            P.DirekYazdir()
        End Using
        Dim Satirlar As String() = IO.File.ReadAllLines(IO.Path.Combine(Klasor, "liste.docx"))
        Assert.Equal("Satış Listesi", Satirlar(0))
        SatirlarYazildi(IO.Path.Combine(Klasor, "liste.docx"))

        Dim Dx As New DxGrid(Gv)
        For Each Ad In {"grid.xls", "grid.xlsx", "grid.pdf"}
            Dim Hedef As String = IO.Path.Combine(Klasor, Ad)
            If Ad.EndsWith(".xls") Then Dx.ToXls(Hedef) Else If Ad.EndsWith(".xlsx") Then Dx.ToXlsx(Hedef) Else Dx.ToPdf(Hedef)
            SatirlarYazildi(Hedef)
        Next
        KayitDiyalogu(IO.Path.Combine(Klasor, "aktar.xlsx"))
        Dx.Aktar()
        SatirlarYazildi(IO.Path.Combine(Klasor, "aktar.xlsx"))
    End Sub

    <Fact>
    Public Sub IptalEdilenKayitDiyalogu_DosyaYazmaz()
        Dim Klasor As String = Ortak.GeciciKlasor("J30Iptal")
        For Each Eski In IO.Directory.GetFiles(Klasor) : IO.File.Delete(Eski) : Next
        Dim Gv As GridView = Grid()

        KayitDiyalogu(Nothing)
        Using P As New DevNesnePrintable(Gv.GridControl, Enums.Aktar.Pdf)
            Assert.Equal(DialogResult.Cancel, P.Aktar())
        End Using
        KayitDiyalogu(Nothing)
        New DxGrid(Gv).ToXls()
        KayitDiyalogu(Nothing)
        New DxGrid(Gv).Aktar()
        Dim Chart As New ChartControl
        Chart.Series.Add(New Series("S", ViewType.Bar))
        KayitDiyalogu(Nothing)
        New GrafikIslemleri(Chart).Aktar()

        Assert.Empty(IO.Directory.GetFiles(Klasor))
        Assert.Empty(IO.Directory.GetFiles(Environment.CurrentDirectory, "*.xls*"))
    End Sub
End Class

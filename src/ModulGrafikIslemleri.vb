''' <summary>
''' Wraps a DevExpress ChartControl with helpers that reset it, create series and points, and adjust
''' labels, fills, axes, panes and titles, and that export the chart. Module-level functions toggle
''' series between 2D and 3D views and map the program's chart-type enum to a view type. A
''' GrafikIslemleri instance holds one chart, and each member works on that chart or on a series
''' passed in. Series made by YeniSeries are not added to the chart, so callers must add them before
''' any loop over Chart.Series can see them. Many members use late binding through CObj because the
''' members they need sit on specific view or label subclasses.
''' </summary>
Public Module ModulGrafikIslemleri

    ''' <summary>
    ''' Members read Chart directly, so it must be set through the constructor or the property
    ''' before any of them runs.
    ''' </summary>
    Public Class GrafikIslemleri
        Public Property Chart As DevExpress.XtraCharts.ChartControl
        Public Sub New(ByVal Chrt As DevExpress.XtraCharts.ChartControl)
            Me.Chart = Chrt
        End Sub
        ''' <summary>
        ''' Series are made visible before being cleared. On XY diagrams, secondary axes and panes
        ''' from YeniSecondaryAxisY and YeniPane are removed, along with constant lines and strips,
        ''' so the chart can be rebuilt from an empty state.
        ''' </summary>
        Public Sub Temizle()
            For i As Integer = 0 To Chart.Series.Count - 1 Step 1
                Chart.Series(i).Visible = True
            Next
            ' TypeOf yields False for Nothing, so only an XYDiagram reaches this block; pie
            ' diagrams skip it.
            If TypeOf Chart.Diagram Is DevExpress.XtraCharts.XYDiagram And Chart.Diagram IsNot Nothing Then
                DirectCast(Chart.Diagram, DevExpress.XtraCharts.XYDiagram).SecondaryAxesY.Clear()
                DirectCast(Chart.Diagram, DevExpress.XtraCharts.XYDiagram).Panes.Clear()
                DirectCast(Chart.Diagram, DevExpress.XtraCharts.XYDiagram).AxisY.ConstantLines.Clear()
                DirectCast(Chart.Diagram, DevExpress.XtraCharts.XYDiagram).AxisX.ConstantLines.Clear()
                DirectCast(Chart.Diagram, DevExpress.XtraCharts.XYDiagram).AxisX.Strips.Clear()
                DirectCast(Chart.Diagram, DevExpress.XtraCharts.XYDiagram).AxisY.Strips.Clear()
            End If
            Chart.Series.Clear()
            ' Titles added by BaslikEkle are removed here as well.
            Chart.Titles.Clear()
        End Sub
        Public Sub SeriesDegerEkle(ByVal Series As DevExpress.XtraCharts.Series, ByVal Deger As DevExpress.XtraCharts.SeriesPoint)
            Series.Points.AddRange(New DevExpress.XtraCharts.SeriesPoint() {Deger})
        End Sub
        ''' <summary>
        ''' The name uses the current series count plus one: with four series, Genel.SifirTamamla
        ''' receives 5 and 3. The series is not added here, so two calls made before adding it
        ''' produce the same name.
        ''' </summary>
        Public Function YeniSeries(ByVal Tip As DevExpress.XtraCharts.ViewType) As DevExpress.XtraCharts.Series
            Return New DevExpress.XtraCharts.Series("Series" & Genel.SifirTamamla(Chart.Series.Count + 1, 3), Tip)
        End Function
        Public Function YeniSeriesDeger(ByVal Isim As String, ByVal Deger As Double) As DevExpress.XtraCharts.SeriesPoint
            ' Each point carries a single numeric value under the argument Isim.
            Return New DevExpress.XtraCharts.SeriesPoint(Isim, New Object() {Deger}, 0)
        End Function
        Public Sub SeriesGradient(ByVal Series As DevExpress.XtraCharts.Series)
            ' Errors are suppressed, so a late-bound member that is missing on a particular view
            ' does not throw.
            On Error Resume Next
            ' Only bar and pie-family views get the gradient; every other view is left unchanged.
            If Not TypeOf Series.View Is DevExpress.XtraCharts.BarSeriesView And Not TypeOf Series.View Is DevExpress.XtraCharts.PieSeriesViewBase Then Exit Sub
            CObj(Series.View).FillStyle.FillMode = DevExpress.XtraCharts.FillMode.Gradient
            ' The second gradient color is a fixed light blue, and the blend runs right to left.
            CObj(Series.View).FillStyle.Options.Color2 = System.Drawing.Color.FromArgb(199, 233, 245)
            CObj(Series.View).FillStyle.Options.GradientMode = DevExpress.XtraCharts.RectangleGradientMode.RightToLeft
        End Sub
        Public Sub PastaSeriesGrupla(ByVal Series As DevExpress.XtraCharts.Series, ByVal Isim As String, ByVal Adet As Byte)
            ' Shows the top Adet points and folds the rest into one slice whose argument is Isim;
            ' because Adet is a Byte, the count is limited to 0–255.
            Series.TopNOptions.Mode = DevExpress.XtraCharts.TopNMode.Count
            Series.TopNOptions.Count = Adet
            Series.TopNOptions.ShowOthers = True
            Series.TopNOptions.Enabled = True
            Series.TopNOptions.OthersArgument = Isim
        End Sub
        Public Sub SeriesPointEtiketAci(ByVal Aci As Double, Optional ByVal Staggered As Boolean = False, Optional ByVal Antialiasing As Boolean = True)
            ' Diagrams other than XYDiagram have no X axis here, so the call does nothing for
            ' them.
            If Not TypeOf Chart.Diagram Is DevExpress.XtraCharts.XYDiagram Then Exit Sub
            ' The implicit conversion to XYDiagram cannot fail after the check above.
            Dim DiagramXY As DevExpress.XtraCharts.XYDiagram = Chart.Diagram
            DiagramXY.AxisX.Label.Angle = Aci
            ' The label property is tri-state DefaultBoolean, but only True or False is ever set
            ' here.
            DiagramXY.AxisX.Label.EnableAntialiasing = If(Antialiasing, DevExpress.Utils.DefaultBoolean.True, DevExpress.Utils.DefaultBoolean.False)
            DiagramXY.AxisX.Label.Staggered = Staggered
        End Sub
        ''' <summary>
        ''' All four tickmark properties follow this pattern: a set on a non-XY diagram is ignored,
        ''' and a get returns False, so False can mean either hidden tickmarks or no XY diagram.
        ''' </summary>
        Public Property AxisXMajorVisible As Boolean
            Set(ByVal value As Boolean)
                If TypeOf Chart.Diagram Is DevExpress.XtraCharts.XYDiagram Then
                    DirectCast(Chart.Diagram, DevExpress.XtraCharts.XYDiagram).AxisX.Tickmarks.Visible = value
                End If
            End Set
            Get
                If Not TypeOf Chart.Diagram Is DevExpress.XtraCharts.XYDiagram Then
                    Return False
                Else
                    Return DirectCast(Chart.Diagram, DevExpress.XtraCharts.XYDiagram).AxisX.Tickmarks.Visible
                End If
            End Get
        End Property
        Public Property AxisXMinorVisible As Boolean
            Set(ByVal value As Boolean)
                If TypeOf Chart.Diagram Is DevExpress.XtraCharts.XYDiagram Then
                    DirectCast(Chart.Diagram, DevExpress.XtraCharts.XYDiagram).AxisX.Tickmarks.MinorVisible = value
                End If
            End Set
            Get
                If Not TypeOf Chart.Diagram Is DevExpress.XtraCharts.XYDiagram Then
                    Return False
                Else
                    Return DirectCast(Chart.Diagram, DevExpress.XtraCharts.XYDiagram).AxisX.Tickmarks.MinorVisible
                End If
            End Get
        End Property
        Public Property AxisYMajorVisible As Boolean
            Set(ByVal value As Boolean)
                If TypeOf Chart.Diagram Is DevExpress.XtraCharts.XYDiagram Then
                    DirectCast(Chart.Diagram, DevExpress.XtraCharts.XYDiagram).AxisY.Tickmarks.Visible = value
                End If
            End Set
            Get
                If Not TypeOf Chart.Diagram Is DevExpress.XtraCharts.XYDiagram Then
                    Return False
                Else
                    Return DirectCast(Chart.Diagram, DevExpress.XtraCharts.XYDiagram).AxisY.Tickmarks.Visible
                End If
            End Get
        End Property
        Public Property AxisYMinorVisible As Boolean
            Set(ByVal value As Boolean)
                If TypeOf Chart.Diagram Is DevExpress.XtraCharts.XYDiagram Then
                    DirectCast(Chart.Diagram, DevExpress.XtraCharts.XYDiagram).AxisY.Tickmarks.MinorVisible = value
                End If
            End Set
            Get
                If Not TypeOf Chart.Diagram Is DevExpress.XtraCharts.XYDiagram Then
                    Return False
                Else
                    Return DirectCast(Chart.Diagram, DevExpress.XtraCharts.XYDiagram).AxisY.Tickmarks.MinorVisible
                End If
            End Get
        End Property
        ''' <summary>
        ''' Only pie labels change: {VP} shows each slice's percentage and {V} its raw value.
        ''' </summary>
        Public Sub PastaValuePercent(ByVal Series As DevExpress.XtraCharts.Series, ByVal Deger As Boolean)
            If TypeOf Series.Label Is DevExpress.XtraCharts.PieSeriesLabel Then
                If Deger Then
                    DirectCast(Series.Label, DevExpress.XtraCharts.PieSeriesLabel).TextPattern = "{VP}"
                Else
                    DirectCast(Series.Label, DevExpress.XtraCharts.PieSeriesLabel).TextPattern = "{V}"
                End If
            End If
        End Sub
        ''' <summary>
        ''' Applies to every Pie and Pie3D series, and Hane sets the decimal places: Hane 2 builds
        ''' {VP:P2} for percentages or {V:N2} for values.
        ''' </summary>
        Public Sub PastaYuzdeOlarakGoster(ByVal YuzdeMi As Boolean, Optional ByVal Hane As Byte = 2)
            Dim i As Integer
            For i = 0 To Chart.Series.Count - 1 Step 1
                If TypeOf Chart.Series(i).View Is DevExpress.XtraCharts.PieSeriesView Or TypeOf Chart.Series(i).View Is DevExpress.XtraCharts.Pie3DSeriesView Then
                    If YuzdeMi Then
                        DirectCast(Chart.Series(i).Label, DevExpress.XtraCharts.PieSeriesLabel).TextPattern = "{VP:P" & Hane & "}"
                    Else
                        DirectCast(Chart.Series(i).Label, DevExpress.XtraCharts.PieSeriesLabel).TextPattern = "{V:N" & Hane & "}"
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Under On Error Resume Next the new axis is still returned even when the diagram has no
        ''' SecondaryAxesY collection, but it is then attached to nothing.
        ''' </summary>
        Public Function YeniSecondaryAxisY() As DevExpress.XtraCharts.SecondaryAxisY
            On Error Resume Next
            Dim Diyagram As Object = Chart.Diagram
            Dim Axis As New DevExpress.XtraCharts.SecondaryAxisY
            Diyagram.SecondaryAxesY.AddRange(New DevExpress.XtraCharts.SecondaryAxisY() {Axis})
            Return Axis
        End Function
        ''' <summary>
        ''' The regression line is added late-bound to the view's Indicators and appears in the
        ''' legend; the returned object lets the caller style it further.
        ''' </summary>
        Public Function OrtalamaCizgisiEkle(ByVal Series As DevExpress.XtraCharts.Series) As DevExpress.XtraCharts.RegressionLine
            Dim RegressionLine As DevExpress.XtraCharts.RegressionLine = New DevExpress.XtraCharts.RegressionLine
            RegressionLine.ShowInLegend = True
            CObj(Series.View).Indicators.Add(RegressionLine)
            Return RegressionLine
        End Function
        Public Sub PastaLabelGorunum(ByVal Series As DevExpress.XtraCharts.Series, ByVal Tip As DevExpress.XtraCharts.PieSeriesLabelPosition)
            If TypeOf Series.Label Is DevExpress.XtraCharts.PieSeriesLabel Then
                DirectCast(Series.Label, DevExpress.XtraCharts.PieSeriesLabel).Position = Tip
            End If
        End Sub
        ''' <summary>
        ''' The mode is set on any label type, and pie labels also get a ResolveOverlappingMinIndent
        ''' of 100.
        ''' </summary>
        Public Sub EtiketHizlamaModu(ByVal Series As DevExpress.XtraCharts.Series, ByVal Mode As DevExpress.XtraCharts.ResolveOverlappingMode)
            CObj(Series.Label).ResolveOverlappingMode = Mode
            If TypeOf Series.Label Is DevExpress.XtraCharts.PieSeriesLabel Then
                CObj(Series.Label).ResolveOverlappingMinIndent = 100
            End If
        End Sub
        Public Sub PastaDilimAcmaModu(ByVal Series As DevExpress.XtraCharts.Series, ByVal Mode As DevExpress.XtraCharts.PieExplodeMode)
            ' Only Pie and Pie3D views change; other series are left as they are.
            If TypeOf Series.View Is DevExpress.XtraCharts.PieSeriesView Or TypeOf Series.View Is DevExpress.XtraCharts.Pie3DSeriesView Then
                CObj(Series.View).ExplodeMode = Mode
            End If
        End Sub
        Public Function YeniPane() As DevExpress.XtraCharts.XYDiagramPane
            ' Together the two checks let any XYDiagram through. Any other diagram would have to
            ' be both an XYDiagram2D and an XYDiagram3D to pass, so everything else returns
            ' Nothing.
            If Not TypeOf Chart.Diagram Is DevExpress.XtraCharts.XYDiagram And Not TypeOf Chart.Diagram Is DevExpress.XtraCharts.XYDiagram2D Then Return Nothing
            If Not TypeOf Chart.Diagram Is DevExpress.XtraCharts.XYDiagram And Not TypeOf Chart.Diagram Is DevExpress.XtraCharts.XYDiagram3D Then Return Nothing
            Dim yeni As New DevExpress.XtraCharts.XYDiagramPane
            ' The pane is added late-bound through Panes, and Temizle removes it again.
            CObj(Chart.Diagram).Panes.Add(yeni)
            Return yeni
        End Function
        Public Sub SeriesEtiketFormat(ByVal Series As DevExpress.XtraCharts.Series, ByVal Format As String)
            ' This pattern replaces any pattern set earlier by PastaValuePercent or
            ' PastaYuzdeOlarakGoster.
            Series.Label.TextPattern = Format
        End Sub
        ''' <summary>
        ''' These private menu handlers apply one setting to every series; those that read the
        ''' sender require it to be a ToolStripMenuItem.
        ''' </summary>
        Private Sub Menu_PastaDilimAc(ByVal sender As Object, ByVal e As System.EventArgs)
            For i As Integer = 0 To Chart.Series.Count - 1 Step 1
                PastaDilimAcmaModu(Chart.Series(i), DevExpress.XtraCharts.PieExplodeMode.All)
            Next
        End Sub
        Private Sub Menu_Sutun0Goster(ByVal sender As Object, ByVal e As System.EventArgs)
            For i As Integer = 0 To Chart.Series.Count - 1 Step 1
                ' Only bar and 3D bar series change, and the menu check state decides whether zero
                ' values still get a label.
                If TypeOf Chart.Series(i).View Is DevExpress.XtraCharts.BarSeriesView Or TypeOf Chart.Series(i).View Is DevExpress.XtraCharts.Bar3DSeriesView Then
                    If DirectCast(sender, ToolStripMenuItem).CheckState = CheckState.Checked Then
                        CObj(Chart.Series(i).Label).ShowForZeroValues = True
                    Else
                        CObj(Chart.Series(i).Label).ShowForZeroValues = False
                    End If
                End If
            Next
        End Sub
        Private Sub Menu_DegerleriGoster(ByVal sender As Object, ByVal e As System.EventArgs)
            For i As Integer = 0 To Chart.Series.Count - 1 Step 1
                ' Label visibility follows the menu check state for every series, whatever its
                ' view.
                If DirectCast(sender, ToolStripMenuItem).CheckState = CheckState.Checked Then
                    CObj(Chart.Series(i).Label).Visible = True
                Else
                    CObj(Chart.Series(i).Label).Visible = False
                End If
            Next
        End Sub
        Private Sub Menu_YuzdeGoster(ByVal sender As Object, ByVal e As System.EventArgs)
            ' A checked item gives percentages with two decimals; an unchecked one gives plain
            ' values with two decimals.
            PastaYuzdeOlarakGoster(DirectCast(sender, ToolStripMenuItem).Checked, 2)
        End Sub
        Private Sub Menu_PastaDilimKapat(ByVal sender As Object, ByVal e As System.EventArgs)
            For i As Integer = 0 To Chart.Series.Count - 1 Step 1
                ' Mode None undoes the All mode that Menu_PastaDilimAc sets.
                PastaDilimAcmaModu(Chart.Series(i), DevExpress.XtraCharts.PieExplodeMode.None)
            Next
        End Sub
        Public Sub BaslikEkle(ByVal Text As String, ByVal Dock As DevExpress.XtraCharts.ChartTitleDockStyle)
            Dim tit As New DevExpress.XtraCharts.ChartTitle
            tit.Text = Text
            tit.Dock = Dock
            ' Titles accumulate with each call until Temizle clears them.
            Chart.Titles.AddRange(New DevExpress.XtraCharts.ChartTitle() {tit})
        End Sub
        Public Sub PastaBaslikEkle(ByVal Series As DevExpress.XtraCharts.Series, ByVal Text As String)
            ' Non-pie series are ignored, and pie titles are attached to the series view rather
            ' than to the chart.
            If TypeOf Series.View Is DevExpress.XtraCharts.PieSeriesView Or TypeOf Series.View Is DevExpress.XtraCharts.Pie3DSeriesView Then
                Dim Baslik As New DevExpress.XtraCharts.SeriesTitle
                Baslik.Text = Text
                CObj(Series.View).Titles.Add(Baslik)
            End If
        End Sub
        Public Sub Aktar()
            Dim Dosya As New SaveFileDialog
            Dosya.Title = "Kayıt Yolu..."
            Dosya.Filter = "Office 97-2003 (*.xls)|*.xls|Office 2007-2010 (*.xlsx)|*.xlsx|Pdf (*.pdf)|*.pdf"
            If Dosya.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' FilterIndex is 1-based in filter order, so 2 exports XLSX, 3 exports PDF, and 1
                ' falls to the XLS case; nothing is exported when the dialog is cancelled.
                Select Case Dosya.FilterIndex
                    Case 2
                        Chart.ExportToXlsx(Dosya.FileName)
                    Case 3
                        Chart.ExportToPdf(Dosya.FileName)
                    Case Else
                        Chart.ExportToXls(Dosya.FileName)
                End Select
            End If
            ' The dialog is disposed on both the OK path and the cancel path.
            Dosya.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Each series swaps between the 2D and 3D forms of pie, bar, area or line, so calling twice
    ''' restores the original views; series with any other view type stay as they are.
    ''' </summary>
    Public Sub GrafikBoyutDegistir(ByVal Chart As DevExpress.XtraCharts.ChartControl)
        For i As Integer = 0 To Chart.Series.Count - 1 Step 1
            If TypeOf Chart.Series(i).View Is DevExpress.XtraCharts.PieSeriesView Then
                Chart.Series(i).ChangeView(DevExpress.XtraCharts.ViewType.Pie3D)
            ElseIf TypeOf Chart.Series(i).View Is DevExpress.XtraCharts.Pie3DSeriesView Then
                Chart.Series(i).ChangeView(DevExpress.XtraCharts.ViewType.Pie)
            ElseIf TypeOf Chart.Series(i).View Is DevExpress.XtraCharts.BarSeriesView Then
                Chart.Series(i).ChangeView(DevExpress.XtraCharts.ViewType.Bar3D)
            ElseIf TypeOf Chart.Series(i).View Is DevExpress.XtraCharts.Bar3DSeriesView Then
                Chart.Series(i).ChangeView(DevExpress.XtraCharts.ViewType.Bar)
            ElseIf TypeOf Chart.Series(i).View Is DevExpress.XtraCharts.AreaSeriesView Then
                Chart.Series(i).ChangeView(DevExpress.XtraCharts.ViewType.Area3D)
            ElseIf TypeOf Chart.Series(i).View Is DevExpress.XtraCharts.Area3DSeriesView Then
                Chart.Series(i).ChangeView(DevExpress.XtraCharts.ViewType.Area)
            ElseIf TypeOf Chart.Series(i).View Is DevExpress.XtraCharts.LineSeriesView Then
                Chart.Series(i).ChangeView(DevExpress.XtraCharts.ViewType.Line3D)
            ElseIf TypeOf Chart.Series(i).View Is DevExpress.XtraCharts.Line3DSeriesView Then
                Chart.Series(i).ChangeView(DevExpress.XtraCharts.ViewType.Line)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Alan, Cizgi and Pasta map to area, line and pie; every other value falls back to bar.
    ''' </summary>
    Public Function SeriesTipVer(ByVal AKTIFGRAFIK As Enums.GrafikTipi) As DevExpress.XtraCharts.ViewType
        If AKTIFGRAFIK = Enums.GrafikTipi.Alan Then
            Return DevExpress.XtraCharts.ViewType.Area
        ElseIf AKTIFGRAFIK = Enums.GrafikTipi.Cizgi Then
            Return DevExpress.XtraCharts.ViewType.Line
        ElseIf AKTIFGRAFIK = Enums.GrafikTipi.Pasta Then
            Return DevExpress.XtraCharts.ViewType.Pie
        Else
            Return DevExpress.XtraCharts.ViewType.Bar
        End If
    End Function

    ''' <summary>
    ''' Gives the same mapping as SeriesTipVer for every input.
    ''' </summary>
    Public Function GrafikSeriesTipVer(ByVal GrafikTipi As Enums.GrafikTipi) As DevExpress.XtraCharts.ViewType
        If GrafikTipi = Enums.GrafikTipi.Alan Then
            Return DevExpress.XtraCharts.ViewType.Area
        ElseIf GrafikTipi = Enums.GrafikTipi.Cizgi Then
            Return DevExpress.XtraCharts.ViewType.Line
        ElseIf GrafikTipi = Enums.GrafikTipi.Pasta Then
            Return DevExpress.XtraCharts.ViewType.Pie
        Else
            Return DevExpress.XtraCharts.ViewType.Bar
        End If
    End Function

End Module

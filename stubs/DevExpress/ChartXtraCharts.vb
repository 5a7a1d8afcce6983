' Stand-in for DevExpress.XtraCharts (ChartControl, series, points, views, diagrams, titles): keeps the data, draws nothing.

Namespace DevExpress.XtraCharts

    Public Enum ViewType
        Bar
        Line
        Area
        Pie
        Bar3D
        Line3D
        Area3D
        Pie3D
    End Enum
    Public Enum FillMode
        Empty
        Solid
        Gradient
        Hatch
    End Enum
    Public Enum RectangleGradientMode
        TopToBottom
        BottomToTop
        LeftToRight
        RightToLeft
        TopLeftToBottomRight
        BottomRightToTopLeft
        TopRightToBottomLeft
        BottomLeftToTopRight
        FromCenterHorizontal
        ToCenterHorizontal
        FromCenterVertical
        ToCenterVertical
    End Enum
    Public Enum TopNMode
        Count
        ThresholdValue
        ThresholdPercent
    End Enum
    Public Enum PieExplodeMode
        None
        All
        MinValue
        MaxValue
        UsePoints
        UseFilters
        Others
    End Enum
    Public Enum PieSeriesLabelPosition
        Inside
        Outside
        TwoColumns
        Radial
        Tangent
    End Enum
    Public Enum ResolveOverlappingMode
        None
        [Default]
        HideOverlapped
        JustifyAroundPoint
        JustifyAllAroundPoint
    End Enum
    Public Enum ChartTitleDockStyle
        Top
        Bottom
        Left
        Right
    End Enum

    Public Class ChartCollection(Of T)
        Inherits System.Collections.ObjectModel.Collection(Of T)
        Public Sub AddRange(ByVal items As T())
            For Each i In items : Add(i) : Next
        End Sub
    End Class

    Public Class SeriesPoint
        Public Property Argument As String
        Public Property Values As Double()
        Public Property Tag As Object
        Public Sub New(ByVal argument As Object, ByVal values As Object(), ByVal tag As Object)
            Me.Argument = CStr(argument)
            Me.Values = values.Select(Function(v) CDbl(v)).ToArray()
            Me.Tag = tag
        End Sub
        Public Sub New(ByVal argument As Object, ParamArray values As Double())
            Me.Argument = CStr(argument)
            Me.Values = values
        End Sub
    End Class

    Public Class TopNOptions
        Public Property Enabled As Boolean
        Public Property Mode As TopNMode = TopNMode.Count
        Public Property Count As Integer = 5
        Public Property ShowOthers As Boolean = True
        Public Property OthersArgument As String = "Others"
    End Class

    Public Class SeriesLabelBase
        Public Property Visible As Boolean = True
        Public Property TextPattern As String = ""
        Public Property ResolveOverlappingMode As ResolveOverlappingMode
        Public Property ResolveOverlappingMinIndent As Integer = -1
    End Class
    Public Class PieSeriesLabel
        Inherits SeriesLabelBase
        Public Property Position As PieSeriesLabelPosition = PieSeriesLabelPosition.Outside
    End Class
    Public Class BarSeriesLabel
        Inherits SeriesLabelBase
        Public Property ShowForZeroValues As Boolean
    End Class

    Public Class FillOptions
        Public Property Color2 As Color = Color.Empty
        Public Property GradientMode As RectangleGradientMode
    End Class
    Public Class FillStyle
        Public Property FillMode As FillMode = FillMode.Empty
        Public ReadOnly Property Options As New FillOptions
    End Class

    Public Class Indicator
        Public Property Name As String
        Public Property ShowInLegend As Boolean
    End Class
    Public Class RegressionLine
        Inherits Indicator
    End Class

    Public Class Title
        Public Property Text As String
    End Class
    Public Class SeriesTitle
        Inherits Title
    End Class
    Public Class ChartTitle
        Inherits Title
        Public Property Dock As ChartTitleDockStyle = ChartTitleDockStyle.Top
    End Class

    Public MustInherit Class SeriesViewBase
    End Class
    ''' <summary>2D XY views: they hold indicators and a fill style.</summary>
    Public MustInherit Class XYDiagramSeriesViewBase
        Inherits SeriesViewBase
        Public ReadOnly Property Indicators As New ChartCollection(Of Indicator)
        Public ReadOnly Property FillStyle As New FillStyle
    End Class
    Public Class BarSeriesView
        Inherits XYDiagramSeriesViewBase
    End Class
    Public Class LineSeriesView
        Inherits XYDiagramSeriesViewBase
    End Class
    Public Class AreaSeriesView
        Inherits XYDiagramSeriesViewBase
    End Class
    Public Class Bar3DSeriesView
        Inherits SeriesViewBase
    End Class
    Public Class Line3DSeriesView
        Inherits SeriesViewBase
    End Class
    Public Class Area3DSeriesView
        Inherits SeriesViewBase
    End Class
    Public MustInherit Class PieSeriesViewBase
        Inherits SeriesViewBase
        Public Property ExplodeMode As PieExplodeMode = PieExplodeMode.None
        Public ReadOnly Property Titles As New ChartCollection(Of SeriesTitle)
        Public ReadOnly Property FillStyle As New FillStyle
    End Class
    Public Class PieSeriesView
        Inherits PieSeriesViewBase
    End Class
    Public Class Pie3DSeriesView
        Inherits PieSeriesViewBase
    End Class

    Public Class Series
        Public Property Name As String
        Public Property Visible As Boolean = True
        Public ReadOnly Property Points As New ChartCollection(Of SeriesPoint)
        Public ReadOnly Property TopNOptions As New TopNOptions
        Private _View As SeriesViewBase, _Label As SeriesLabelBase
        Friend Tip As ViewType
        Public ReadOnly Property View As SeriesViewBase
            Get
                Return _View
            End Get
        End Property
        Public ReadOnly Property Label As SeriesLabelBase
            Get
                Return _Label
            End Get
        End Property

        Public Sub New(ByVal name As String, ByVal viewType As ViewType)
            Me.Name = name
            ChangeView(viewType)
        End Sub

        ''' <summary>Gives the series a new view of the type and a label that fits it (text pattern and visibility kept).</summary>
        Public Sub ChangeView(ByVal viewType As ViewType)
            Tip = viewType
            Select Case viewType
                Case ViewType.Bar : _View = New BarSeriesView
                Case ViewType.Line : _View = New LineSeriesView
                Case ViewType.Area : _View = New AreaSeriesView
                Case ViewType.Pie : _View = New PieSeriesView
                Case ViewType.Bar3D : _View = New Bar3DSeriesView
                Case ViewType.Line3D : _View = New Line3DSeriesView
                Case ViewType.Area3D : _View = New Area3DSeriesView
                Case Else : _View = New Pie3DSeriesView
            End Select
            Dim Yeni As SeriesLabelBase = If(TypeOf _View Is PieSeriesViewBase, New PieSeriesLabel,
                If(viewType = ViewType.Bar OrElse viewType = ViewType.Bar3D, New BarSeriesLabel, New SeriesLabelBase))
            If _Label IsNot Nothing Then
                Yeni.TextPattern = _Label.TextPattern
                Yeni.Visible = _Label.Visible
            End If
            _Label = Yeni
        End Sub

        ''' <summary>The points shown: with TopN (Count) on, the Count largest by first value and, if ShowOthers, one point summing the rest.</summary>
        Public Function GosterilenNoktalar() As List(Of SeriesPoint)
            ' Only TopNMode.Count is applied here. With ThresholdValue or ThresholdPercent, every
            ' point is returned unfiltered, whereas DevExpress keeps the points whose value, or
            ' share of the total, passes the threshold.
            If Not TopNOptions.Enabled OrElse TopNOptions.Mode <> TopNMode.Count Then Return Points.ToList()
            Dim Sirali = Points.OrderByDescending(Function(p) If(p.Values.Length > 0, p.Values(0), 0)).ToList()
            Dim Donen = Sirali.Take(TopNOptions.Count).ToList()
            Dim Kalan = Sirali.Skip(TopNOptions.Count).ToList()
            If TopNOptions.ShowOthers AndAlso Kalan.Count > 0 Then
                Donen.Add(New SeriesPoint(TopNOptions.OthersArgument, Kalan.Sum(Function(p) If(p.Values.Length > 0, p.Values(0), 0))))
            End If
            Return Donen
        End Function
    End Class

    Public Class SeriesCollection
        Inherits ChartCollection(Of Series)
    End Class

    Public Class ConstantLine
        Public Property Name As String
    End Class
    Public Class Strip
        Public Property Name As String
    End Class
    Public Class AxisLabel
        Public Property Angle As Integer
        Public Property EnableAntialiasing As DevExpress.Utils.DefaultBoolean
        Public Property Staggered As Boolean
    End Class
    Public Class Tickmarks
        Public Property Visible As Boolean = True
        Public Property MinorVisible As Boolean = True
    End Class
    Public Class AxisBase
        Public ReadOnly Property ConstantLines As New ChartCollection(Of ConstantLine)
        Public ReadOnly Property Strips As New ChartCollection(Of Strip)
        Public ReadOnly Property Label As New AxisLabel
        Public ReadOnly Property Tickmarks As New Tickmarks
    End Class
    Public Class AxisX
        Inherits AxisBase
    End Class
    Public Class AxisY
        Inherits AxisBase
    End Class
    Public Class SecondaryAxisY
        Inherits AxisY
    End Class
    Public Class XYDiagramPane
        Public Property Name As String
    End Class

    Public MustInherit Class Diagram
    End Class
    Public Class SimpleDiagram
        Inherits Diagram
    End Class
    Public Class SimpleDiagram3D
        Inherits Diagram
    End Class
    Public Class XYDiagram3D
        Inherits Diagram
    End Class
    Public MustInherit Class XYDiagram2D
        Inherits Diagram
        Public ReadOnly Property Panes As New ChartCollection(Of XYDiagramPane)
        Public ReadOnly Property SecondaryAxesY As New ChartCollection(Of SecondaryAxisY)
    End Class
    Public Class XYDiagram
        Inherits XYDiagram2D
        Public ReadOnly Property AxisX As New AxisX
        Public ReadOnly Property AxisY As New AxisY
    End Class

    ''' <summary>
    ''' Keeps series and titles. Its Diagram follows the first series' view (XYDiagram for 2D bar/line/area,
    ''' XYDiagram3D, SimpleDiagram for pie, SimpleDiagram3D), is Nothing before any series and is kept when
    ''' the series are cleared. Exports write the shown points as tab-separated text.
    ''' </summary>
    Public Class ChartControl
        Inherits Control
        Public ReadOnly Property Series As New SeriesCollection
        Public ReadOnly Property Titles As New ChartCollection(Of ChartTitle)
        Private _Diagram As Diagram

        Public ReadOnly Property Diagram As Diagram
            Get
                If Series.Count > 0 Then
                    Dim Gereken As Type
                    Select Case Series(0).Tip
                        Case ViewType.Pie : Gereken = GetType(SimpleDiagram)
                        Case ViewType.Pie3D : Gereken = GetType(SimpleDiagram3D)
                        Case ViewType.Bar3D, ViewType.Line3D, ViewType.Area3D : Gereken = GetType(XYDiagram3D)
                        Case Else : Gereken = GetType(XYDiagram)
                    End Select
                    If _Diagram Is Nothing OrElse _Diagram.GetType() IsNot Gereken Then _Diagram = CType(Activator.CreateInstance(Gereken), Diagram)
                End If
                Return _Diagram
            End Get
        End Property

        ''' <summary>
        ''' DevExpress writes an Excel workbook here and a PDF document in ExportToPdf. This stub
        ''' writes plain text lines through NoktalariYaz whatever the method or file extension, so
        ''' the file is not a real workbook or PDF.
        ''' </summary>
        Public Sub ExportToXls(ByVal filePath As String)
            NoktalariYaz(filePath)
        End Sub
        Public Sub ExportToXlsx(ByVal filePath As String)
            NoktalariYaz(filePath)
        End Sub
        Public Sub ExportToPdf(ByVal filePath As String)
            NoktalariYaz(filePath)
        End Sub

        ''' <summary>One line per shown point of each visible series: series name, argument, values.</summary>
        Friend Sub NoktalariYaz(ByVal Yol As String)
            Dim Satirlar As New List(Of String)
            For Each t In Titles
                Satirlar.Add(t.Text)
            Next
            For Each s In Series.Where(Function(x) x.Visible)
                For Each p In s.GosterilenNoktalar()
                    Satirlar.Add(s.Name & vbTab & p.Argument & vbTab & String.Join(vbTab, p.Values))
                Next
            Next
            System.IO.File.WriteAllLines(Yol, Satirlar)
        End Sub
    End Class

End Namespace

' Stand-in for DevExpress.XtraPivotGrid: PivotGridControl (fields over a DataSource, summarized by row/column fields, painted as a plain table), its menus, hit info and layout XML.
Imports System.Xml.Linq
Imports DevExpress.Data.Helpers
Imports DevExpress.Data.PivotGrid

Namespace DevExpress.XtraPivotGrid
    Public Enum PivotArea
        RowArea
        ColumnArea
        FilterArea
        DataArea
    End Enum

    Public Enum PivotGridMenuType
        Header
        HeaderArea
        FieldValue
        Cell
    End Enum

    Public Enum PivotGridHitTest
        None
        HeadersArea
        Value
        Cell
    End Enum

    Public Class PivotGridField
        Inherits Component
        Friend _pivot As PivotGridControl

        Public Property Name As String = String.Empty
        Public Property FieldName As String = String.Empty
        Public Property Caption As String = String.Empty
        Public Property Area As PivotArea = PivotArea.FilterArea
        Public Property AreaIndex As Integer = -1
        Public Property Visible As Boolean = True
        Public Property Width As Integer = 100
        Public Property Tag As Object
        Public Property SummaryType As PivotSummaryType = PivotSummaryType.Sum

        Public Sub New()
        End Sub
        Public Sub New(ByVal fieldName As String, ByVal area As PivotArea)
            Me.FieldName = fieldName
            Me.Area = area
        End Sub

        Public ReadOnly Property PivotGrid As PivotGridControl
            Get
                Return _pivot
            End Get
        End Property

        Public Function GetCaption() As String
            Return If(String.IsNullOrEmpty(Caption), FieldName, Caption)
        End Function

        Public Overrides Function ToString() As String
            Return GetCaption()
        End Function
    End Class

    Public Class PivotGridFieldCollection
        Implements IEnumerable

        Private ReadOnly _list As New List(Of PivotGridField)
        Private ReadOnly _pivot As PivotGridControl

        Public Sub New(ByVal pivot As PivotGridControl)
            _pivot = pivot
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As PivotGridField
            Get
                Return _list(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal fieldName As String) As PivotGridField
            Get
                Return _list.FirstOrDefault(Function(f) f.FieldName = fieldName)
            End Get
        End Property

        Public Function Add(ByVal field As PivotGridField) As Integer
            _list.Add(field)
            field._pivot = _pivot
            _pivot.Invalidate()
            Return _list.Count - 1
        End Function

        Public Function Add(ByVal fieldName As String, ByVal area As PivotArea) As PivotGridField
            Dim f As New PivotGridField(fieldName, area)
            Add(f)
            Return f
        End Function

        Public Sub AddRange(ByVal fields() As PivotGridField)
            For Each f As PivotGridField In fields
                Add(f)
            Next
        End Sub

        Public Sub Remove(ByVal field As PivotGridField)
            _list.Remove(field)
            _pivot.Invalidate()
        End Sub

        Public Sub Clear()
            _list.Clear()
            _pivot.Invalidate()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class PivotGridOptionsView
        Public Property ShowColumnGrandTotals As Boolean = True
        Public Property ShowRowGrandTotals As Boolean = True
        Public Property ShowColumnTotals As Boolean = True
        Public Property ShowRowTotals As Boolean = True
        Public Property ShowFilterHeaders As Boolean = True
    End Class

    Public Class PivotGridMenu
        Inherits DevExpress.Utils.Menu.DXPopupMenu
        Public Sub New()
        End Sub
    End Class

    Public Class PivotGridHitInfo
        Public Property HitTest As PivotGridHitTest = PivotGridHitTest.None
        Public Property HeaderField As PivotGridField
        Public Property HitPoint As Point
    End Class

    Public Class PopupMenuShowingEventArgs
        Inherits EventArgs
        Public ReadOnly Property MenuType As PivotGridMenuType
        Public Property Menu As PivotGridMenu
        Public ReadOnly Property Point As Point
        Public ReadOnly Property HitInfo As PivotGridHitInfo
        Public ReadOnly Property Field As PivotGridField
            Get
                Return HitInfo.HeaderField
            End Get
        End Property
        Public Property Allow As Boolean = True
        Public Sub New(ByVal menuType As PivotGridMenuType, ByVal menu As PivotGridMenu, ByVal point As Point, ByVal hitInfo As PivotGridHitInfo)
            Me.MenuType = menuType : Me.Menu = menu : Me.Point = point : Me.HitInfo = hitInfo
        End Sub
    End Class

    ''' <summary>
    ''' Shows one line per distinct combination of the row and column fields' values, with the data
    ''' fields summarized (SummaryType); a strip of field headers sits on top.
    ''' </summary>
    Public Class PivotGridControl
        Inherits Control
        Implements ISupportInitialize

        Private Const HeaderStripH As Integer = 24
        Private _dataSource As Object
        Private _lock As Integer

        Public ReadOnly Property Fields As PivotGridFieldCollection
        Public Property DataMember As String = String.Empty
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
        Public ReadOnly Property OptionsView As New PivotGridOptionsView

        Public Event PopupMenuShowing(ByVal sender As Object, ByVal e As PopupMenuShowingEventArgs)

        Public Sub New()
            Fields = New PivotGridFieldCollection(Me)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
        End Sub

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(ByVal value As Object)
                _dataSource = value
                Invalidate()
            End Set
        End Property

        Public Sub RefreshData()
            Invalidate()
        End Sub

        Public Sub BeginUpdate()
            _lock += 1
        End Sub

        Public Sub EndUpdate()
            If _lock > 0 Then _lock -= 1
            Invalidate()
        End Sub

        ''' <summary>
        ''' Empty in this stub, so field widths stay as they were set; the DevExpress control's
        ''' BestFit resizes fields to fit their content.
        ''' </summary>
        Public Sub BestFit()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Function AreaFields(ByVal area As PivotArea) As List(Of PivotGridField)
            Return Fields.Cast(Of PivotGridField).Where(Function(f) f.Visible AndAlso f.Area = area).OrderBy(Function(f) f.AreaIndex).ToList()
        End Function

        ''' <summary>Fields in display order: row, column, then data area.</summary>
        Private Function ShownFields() As List(Of PivotGridField)
            ' Filter-area fields never appear in the table or narrow the data here, while the
            ' DevExpress pivot shows them as filter headers whose chosen values filter the
            ' records.
            Return AreaFields(PivotArea.RowArea).Concat(AreaFields(PivotArea.ColumnArea)).Concat(AreaFields(PivotArea.DataArea)).ToList()
        End Function

        ''' <summary>The summarized lines: keys of the row and column fields, then the data fields' summaries.</summary>
        Friend Function BuildRows() As List(Of String())
            ' Column-area fields become extra key columns beside the row fields, so each
            ' combination is one line; the DevExpress control spreads column-field values across
            ' the top as column headers instead.
            Dim keys As List(Of PivotGridField) = AreaFields(PivotArea.RowArea).Concat(AreaFields(PivotArea.ColumnArea)).ToList()
            Dim data As List(Of PivotGridField) = AreaFields(PivotArea.DataArea)
            Dim result As New List(Of String())
            Dim list As IList = ListDataHelper.ResolveList(_dataSource, DataMember)
            If list Is Nothing Then Return result
            Dim props As PropertyDescriptorCollection = ListBindingHelper.GetListItemProperties(list)
            Dim groups As New Dictionary(Of String, List(Of Object))
            Dim order As New List(Of String)
            For Each item As Object In list
                Dim k As String = String.Join(ChrW(1), keys.Select(Function(f) ListDataHelper.DisplayText(ListDataHelper.GetValue(item, props, f.FieldName))))
                If Not groups.ContainsKey(k) Then
                    groups(k) = New List(Of Object)
                    order.Add(k)
                End If
                groups(k).Add(item)
            Next
            ' Lines sort by the joined key text in culture order, ignoring case, so numbers and
            ' dates compare as text ("10" before "9"); the DevExpress control sorts each field by
            ' its own values.
            For Each k As String In order.OrderBy(Function(x) x, StringComparer.CurrentCultureIgnoreCase)
                Dim items As List(Of Object) = groups(k)
                Dim line As New List(Of String)(If(keys.Count = 0, New String() {}, k.Split(ChrW(1))))
                For Each f As PivotGridField In data
                    Dim vals As List(Of Object) = items.Select(Function(i) ListDataHelper.GetValue(i, props, f.FieldName)).Where(Function(v) v IsNot Nothing AndAlso Not IsDBNull(v)).ToList()
                    line.Add(ListDataHelper.DisplayText(Summarize(vals, f.SummaryType)))
                Next
                result.Add(line.ToArray())
            Next
            Return result
        End Function

        Private Shared Function Summarize(ByVal vals As List(Of Object), ByVal type As PivotSummaryType) As Object
            If type = PivotSummaryType.Count Then Return vals.Count
            If vals.Count = 0 Then Return Nothing
            If type = PivotSummaryType.Min OrElse type = PivotSummaryType.Max Then
                Dim best As Object = vals(0)
                For Each v As Object In vals
                    Dim c As Integer? = DevExpress.Data.Filtering.CriteriaOperator.Compare(v, best)
                    If c.HasValue AndAlso ((type = PivotSummaryType.Min AndAlso c.Value < 0) OrElse (type = PivotSummaryType.Max AndAlso c.Value > 0)) Then best = v
                Next
                Return best
            End If
            ' Every summary type other than Count, Min, Max and Average falls through to a plain
            ' sum here, so StdDev or Var give the sum, unlike DevExpress, which computes them.
            Dim sum As Decimal = 0
            For Each v As Object In vals
                sum += Convert.ToDecimal(v)
            Next
            Return If(type = PivotSummaryType.Average, sum / vals.Count, sum)
        End Function

        Private Function HeaderBounds(ByVal field As PivotGridField) As Rectangle
            Dim x As Integer = 0
            ' The header strip lays out every visible field in collection order, ignoring Area and
            ' AreaIndex; the DevExpress control groups its headers by area.
            For Each f As PivotGridField In Fields.Cast(Of PivotGridField).Where(Function(ff) ff.Visible)
                If f Is field Then Return New Rectangle(x, 0, f.Width, HeaderStripH)
                x += f.Width
            Next
            Return Rectangle.Empty
        End Function

        Public Function CalcHitInfo(ByVal pt As Point) As PivotGridHitInfo
            Dim hi As New PivotGridHitInfo With {.HitPoint = pt}
            If Not ClientRectangle.Contains(pt) Then Return hi
            If pt.Y < HeaderStripH Then
                hi.HitTest = PivotGridHitTest.HeadersArea
                hi.HeaderField = Fields.Cast(Of PivotGridField).FirstOrDefault(Function(f) f.Visible AndAlso HeaderBounds(f).Contains(pt))
            Else
                ' Anything below the header strip counts as a cell, so this stub never reports
                ' PivotGridHitTest.Value and the FieldValue menu type never occurs, unlike
                ' DevExpress.
                hi.HitTest = PivotGridHitTest.Cell
            End If
            Return hi
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.Clear(SystemColors.Window)
            If _lock = 0 Then
                For Each f As PivotGridField In Fields.Cast(Of PivotGridField).Where(Function(ff) ff.Visible)
                    Dim r As Rectangle = HeaderBounds(f)
                    ControlPaint.DrawButton(e.Graphics, r, ButtonState.Normal)
                    TextRenderer.DrawText(e.Graphics, f.GetCaption(), Font, r, SystemColors.ControlText, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                Next
                Dim shown As List(Of PivotGridField) = ShownFields()
                ListDataHelper.DrawTable(e.Graphics, New Rectangle(0, HeaderStripH + 4, Width, Height - HeaderStripH - 4), Font,
                                         shown.Select(Function(f) f.GetCaption()).ToList(), shown.Select(Function(f) f.Width).ToList(), BuildRows(), 0, -1)
            End If
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If e.Button <> MouseButtons.Right Then Return
            Dim hi As PivotGridHitInfo = CalcHitInfo(e.Location)
            Dim type As PivotGridMenuType = If(hi.HeaderField IsNot Nothing, PivotGridMenuType.Header, If(hi.HitTest = PivotGridHitTest.HeadersArea, PivotGridMenuType.HeaderArea, PivotGridMenuType.Cell))
            ' Handlers get an empty menu here, whereas the DevExpress control fills its default
            ' menus with items before raising PopupMenuShowing.
            Dim a As New PopupMenuShowingEventArgs(type, New PivotGridMenu, e.Location, hi)
            RaiseEvent PopupMenuShowing(Me, a)
            If a.Allow AndAlso a.Menu IsNot Nothing Then a.Menu.ShowPopup(Me, e.Location)
        End Sub

#Region "Layout and export"
        ''' <summary>
        ''' Writes this stub's own field-list XML, which differs from the DevExpress layout format.
        ''' </summary>
        Public Sub SaveLayoutToStream(ByVal stream As System.IO.Stream)
            Dim x As New XElement("PivotGrid")
            For Each f As PivotGridField In Fields
                x.Add(New XElement("Field", New XAttribute("Name", f.Name), New XAttribute("FieldName", f.FieldName), New XAttribute("Caption", f.Caption),
                                   New XAttribute("Area", f.Area.ToString()), New XAttribute("AreaIndex", f.AreaIndex), New XAttribute("Visible", f.Visible), New XAttribute("Width", f.Width)))
            Next
            Dim st As New System.Xml.XmlWriterSettings With {.Encoding = New System.Text.UTF8Encoding(False), .Indent = True}
            Using w As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, st)
                x.Save(w)
            End Using
        End Sub

        Public Sub RestoreLayoutFromStream(ByVal stream As System.IO.Stream)
            For Each e As XElement In XDocument.Load(stream).Root.Elements("Field")
                Dim n As String = CStr(e.Attribute("Name"))
                Dim f As PivotGridField = Fields.Cast(Of PivotGridField).FirstOrDefault(Function(ff) If(String.IsNullOrEmpty(n), ff.FieldName = CStr(e.Attribute("FieldName")), ff.Name = n))
                If f Is Nothing Then Continue For
                f.Caption = CStr(e.Attribute("Caption"))
                f.Area = DirectCast([Enum].Parse(GetType(PivotArea), CStr(e.Attribute("Area"))), PivotArea)
                f.AreaIndex = CInt(e.Attribute("AreaIndex"))
                f.Visible = CBool(e.Attribute("Visible"))
                f.Width = CInt(e.Attribute("Width"))
            Next
            Invalidate()
        End Sub

        Public Sub SaveLayoutToXml(ByVal xmlFile As String)
            Using fs As New System.IO.FileStream(xmlFile, System.IO.FileMode.Create)
                SaveLayoutToStream(fs)
            End Using
        End Sub

        Public Sub RestoreLayoutFromXml(ByVal xmlFile As String)
            Using fs As New System.IO.FileStream(xmlFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                RestoreLayoutFromStream(fs)
            End Using
        End Sub

        Public Sub ExportToText(ByVal filePath As String)
            ListDataHelper.WriteText(filePath, ShownFields().Select(Function(f) f.GetCaption()).ToList(), BuildRows())
        End Sub
        ''' <summary>
        ''' Each export method here writes the plain text of ExportToText whatever its name or the
        ''' file's extension; DevExpress writes real XLS, XLSX, PDF, RTF and DOCX files.
        ''' </summary>
        Public Sub ExportToXls(ByVal filePath As String)
            ExportToText(filePath)
        End Sub
        Public Sub ExportToXlsx(ByVal filePath As String)
            ExportToText(filePath)
        End Sub
        Public Sub ExportToPdf(ByVal filePath As String)
            ExportToText(filePath)
        End Sub
        Public Sub ExportToRtf(ByVal filePath As String)
            ExportToText(filePath)
        End Sub
        Public Sub ExportToDocx(ByVal filePath As String)
            ExportToText(filePath)
        End Sub
#End Region
    End Class
End Namespace

Namespace DevExpress.XtraPivotGrid.Data
    ''' <summary>The pivot's summarized lines, as the control shows and exports them.</summary>
    Public Class PivotGridData
        Public ReadOnly Property PivotGrid As PivotGridControl
        Public Sub New(ByVal pivot As PivotGridControl)
            PivotGrid = pivot
        End Sub
        Public Function GetRows() As List(Of String())
            Return PivotGrid.BuildRows()
        End Function
    End Class
End Namespace

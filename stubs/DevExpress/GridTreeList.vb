' Stand-in for DevExpress.XtraTreeList (TreeList: columns and nodes holding values, painted as indented lines) and DevExpress.XtraVerticalGrid (plain).
Imports DevExpress.Data.Helpers
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

Namespace DevExpress.XtraTreeList
    Public Class TreeListOptionsBehavior
        ''' <summary>
        ''' The stub has no in-place editor, so Editable and ReadOnly change nothing; the DevExpress
        ''' TreeList opens cell editors when Editable is set.
        ''' </summary>
        Public Property Editable As Boolean = True
        Public Property [ReadOnly] As Boolean
    End Class

    Public Class TreeListOptionsMenu
        Public Property EnableColumnMenu As Boolean = True
        Public Property EnableFooterMenu As Boolean = True
        Public Property ShowAutoFilterRowItem As Boolean = True
    End Class

    Public Class TreeListOptionsView
        Public Property ShowColumns As Boolean = True
        Public Property ShowHorzLines As Boolean = True
        Public Property ShowVertLines As Boolean = True
        Public Property ShowIndicator As Boolean = True
    End Class

    Public Class TreeList
        Inherits Control
        Implements ISupportInitialize

        Private Const RowH As Integer = 20, Indent As Integer = 16
        Private _focusedNode As TreeListNode
        Private _focusedColumn As TreeListColumn
        Private _lock As Integer

        Public ReadOnly Property Columns As TreeListColumnCollection
        Public ReadOnly Property Nodes As TreeListNodes
        Public ReadOnly Property OptionsBehavior As New TreeListOptionsBehavior
        Public ReadOnly Property OptionsMenu As New TreeListOptionsMenu
        Public ReadOnly Property OptionsView As New TreeListOptionsView
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles

        Public Event FocusedNodeChanged As EventHandler

        Public Sub New()
            Columns = New TreeListColumnCollection(Me)
            Nodes = New TreeListNodes(Me, Nothing)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
        End Sub

        Public Property FocusedNode As TreeListNode
            Get
                Return _focusedNode
            End Get
            Set(ByVal value As TreeListNode)
                If value Is _focusedNode Then Return
                _focusedNode = value
                RaiseEvent FocusedNodeChanged(Me, EventArgs.Empty)
                Invalidate()
            End Set
        End Property

        Public Property FocusedColumn As TreeListColumn
            Get
                If _focusedColumn Is Nothing Then Return Columns.Cast(Of TreeListColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).FirstOrDefault()
                Return _focusedColumn
            End Get
            Set(ByVal value As TreeListColumn)
                _focusedColumn = value
                Invalidate()
            End Set
        End Property

        Friend Sub NodeAdded(ByVal node As TreeListNode)
            If _focusedNode Is Nothing Then _focusedNode = node
            If _lock = 0 Then Invalidate()
        End Sub

        Public Sub BeginUpdate()
            _lock += 1
        End Sub

        Public Sub EndUpdate()
            If _lock > 0 Then _lock -= 1
            Invalidate()
        End Sub

        Public Sub ClearNodes()
            Nodes.Clear()
            _focusedNode = Nothing
            Invalidate()
        End Sub

        Public Sub ExpandAll()
            ForEachNode(Sub(n) n.Expanded = True)
        End Sub

        Public Sub CollapseAll()
            ForEachNode(Sub(n) n.Expanded = False)
        End Sub

        ''' <summary>
        ''' Empty in this stub, so column widths stay as set; DevExpress resizes the columns to fit
        ''' their content.
        ''' </summary>
        Public Sub BestFitColumns()
        End Sub

        Public Sub ForEachNode(ByVal action As Action(Of TreeListNode))
            Dim walk As Action(Of TreeListNodes) = Nothing
            walk = Sub(ns)
                       For Each n As TreeListNode In ns
                           action(n)
                           walk(n.Nodes)
                       Next
                   End Sub
            walk(Nodes)
            Invalidate()
        End Sub

        ''' <summary>The nodes shown (parents expanded), top to bottom.</summary>
        Private Function ShownNodes() As List(Of TreeListNode)
            Dim l As New List(Of TreeListNode)
            Dim walk As Action(Of TreeListNodes) = Nothing
            walk = Sub(ns)
                       For Each n As TreeListNode In ns
                           l.Add(n)
                           If n.Expanded Then walk(n.Nodes)
                       Next
                   End Sub
            walk(Nodes)
            Return l
        End Function

        Private Function ShownColumns() As List(Of TreeListColumn)
            Return Columns.Cast(Of TreeListColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
        End Function

        Public Function CalcHitInfo(ByVal pt As Point) As TreeListHitInfo
            ' Only Node is filled, found from the row position alone with X ignored; the
            ' DevExpress hit info also reports the column and the kind of element hit.
            Dim top As Integer = If(OptionsView.ShowColumns, RowH, 0)
            Dim hi As New TreeListHitInfo
            Dim k As Integer = (pt.Y - top) \ RowH
            Dim shown As List(Of TreeListNode) = ShownNodes()
            If pt.Y >= top AndAlso k < shown.Count Then hi.Node = shown(k)
            Return hi
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.Clear(SystemColors.Window)
            If _lock > 0 Then Return
            Dim cols As List(Of TreeListColumn) = ShownColumns()
            Dim y As Integer = 0
            If OptionsView.ShowColumns Then
                Dim x As Integer = 0
                For Each c As TreeListColumn In cols
                    Dim r As New Rectangle(x, 0, c.Width, RowH)
                    e.Graphics.FillRectangle(SystemBrushes.Control, r)
                    TextRenderer.DrawText(e.Graphics, c.Caption, Font, r, SystemColors.ControlText, TextFormatFlags.VerticalCenter)
                    x += c.Width
                Next
                y = RowH
            End If
            For Each n As TreeListNode In ShownNodes()
                ' Painting stops at the bottom edge and the control has no scroll bars, so nodes
                ' below it cannot be reached; the DevExpress TreeList scrolls.
                If y > Height Then Exit For
                Dim sel As Boolean = n Is _focusedNode
                If sel Then e.Graphics.FillRectangle(SystemBrushes.Highlight, 0, y, Width, RowH)
                Dim x As Integer = 0
                For i As Integer = 0 To cols.Count - 1
                    Dim off As Integer = If(i = 0, n.Level * Indent + Indent, 0)
                    Dim r As New Rectangle(x + off, y, Math.Max(0, If(i = cols.Count - 1, Width - x, cols(i).Width) - off), RowH)
                    If i = 0 AndAlso n.HasChildren Then TextRenderer.DrawText(e.Graphics, If(n.Expanded, "−", "+"), Font, New Rectangle(x + off - Indent, y, Indent, RowH), SystemColors.ControlText)
                    TextRenderer.DrawText(e.Graphics, n.GetDisplayText(cols(i)), Font, r, If(sel, SystemColors.HighlightText, SystemColors.WindowText), TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                    x += cols(i).Width
                Next
                y += RowH
            Next
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If CanFocus Then Focus()
            Dim n As TreeListNode = CalcHitInfo(e.Location).Node
            If n Is Nothing Then Return
            ' A second click anywhere on the focused row of a parent node toggles it here, and
            ' there is no keyboard navigation; the DevExpress TreeList toggles through the expand
            ' button.
            If n Is _focusedNode AndAlso n.HasChildren Then n.Expanded = Not n.Expanded
            FocusedNode = n
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>Export rows: the shown nodes, the first column indented by level.</summary>
        Public Sub ExportToText(ByVal filePath As String)
            Dim cols As List(Of TreeListColumn) = ShownColumns()
            Dim rows As New List(Of String())
            ForEachNode(Sub(n) rows.Add(cols.Select(Function(c, i) If(i = 0, New String(" "c, n.Level * 2), "") & n.GetDisplayText(c)).ToArray()))
            ListDataHelper.WriteText(filePath, cols.Select(Function(c) c.Caption).ToList(), rows)
        End Sub
        ''' <summary>
        ''' Each export method here writes the plain text of ExportToText whatever its name;
        ''' DevExpress writes files in the named formats.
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
    End Class

    Public Class TreeListHitInfo
        Public Property Node As TreeListNode
    End Class
End Namespace

Namespace DevExpress.XtraTreeList.Columns
    Public Class TreeListColumn
        Inherits Component
        Friend _tree As TreeList
        Private _visible As Boolean = True
        Private _visibleIndex As Integer = -1

        Public Property Name As String = String.Empty
        Public Property FieldName As String = String.Empty
        Public Property Caption As String = String.Empty
        Public Property Width As Integer = 100
        Public Property Tag As Object

        Public ReadOnly Property TreeList As TreeList
            Get
                Return _tree
            End Get
        End Property

        Public ReadOnly Property AbsoluteIndex As Integer
            Get
                Return If(_tree Is Nothing, -1, _tree.Columns.IndexOf(Me))
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                If value AndAlso _visibleIndex < 0 Then _visibleIndex = Integer.MaxValue
                If _tree IsNot Nothing Then _tree.Invalidate()
            End Set
        End Property

        ''' <summary>Position among the visible columns; -1 hides the column.</summary>
        Public Property VisibleIndex As Integer
            Get
                If Not _visible OrElse _tree Is Nothing Then Return If(_visible, _visibleIndex, -1)
                Return _tree.Columns.Cast(Of TreeListColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c._visibleIndex).ThenBy(Function(c) c.AbsoluteIndex).ToList().IndexOf(Me)
            End Get
            Set(ByVal value As Integer)
                _visibleIndex = value
                _visible = value >= 0
                If _tree IsNot Nothing Then _tree.Invalidate()
            End Set
        End Property
    End Class

    Public Class TreeListColumnCollection
        Inherits System.Collections.ObjectModel.Collection(Of TreeListColumn)
        Private ReadOnly _tree As TreeList

        Public Sub New(ByVal tree As TreeList)
            _tree = tree
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal fieldName As String) As TreeListColumn
            Get
                Return Me.FirstOrDefault(Function(c) c.FieldName = fieldName)
            End Get
        End Property

        Public Overloads Function Add() As TreeListColumn
            Dim c As New TreeListColumn
            Add(c)
            Return c
        End Function

        Public Function AddField(ByVal fieldName As String) As TreeListColumn
            Dim c As New TreeListColumn With {.FieldName = fieldName, .Caption = fieldName}
            Add(c)
            Return c
        End Function

        Public Sub AddRange(ByVal columns() As TreeListColumn)
            For Each c As TreeListColumn In columns
                Add(c)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As TreeListColumn)
            MyBase.InsertItem(index, item)
            item._tree = _tree
            _tree.Invalidate()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraTreeList.Nodes
    Public Class TreeListNode
        Private ReadOnly _values As New List(Of Object)
        Private _expanded As Boolean

        Public ReadOnly Property TreeList As TreeList
        Public ReadOnly Property ParentNode As TreeListNode
        Public ReadOnly Property Nodes As TreeListNodes
        Public Property Tag As Object

        Friend Sub New(ByVal tree As TreeList, ByVal parent As TreeListNode, ByVal values() As Object)
            TreeList = tree
            ParentNode = parent
            Nodes = New TreeListNodes(tree, Me)
            If values IsNot Nothing Then _values.AddRange(values)
        End Sub

        Public ReadOnly Property Level As Integer
            Get
                Return If(ParentNode Is Nothing, 0, ParentNode.Level + 1)
            End Get
        End Property

        Public ReadOnly Property HasChildren As Boolean
            Get
                Return Nodes.Count > 0
            End Get
        End Property

        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(ByVal value As Boolean)
                _expanded = value
                TreeList.Invalidate()
            End Set
        End Property

        ''' <summary>Column index of a column id: a TreeListColumn, its absolute index or its field name.</summary>
        Private Function IndexOf(ByVal columnId As Object) As Integer
            If TypeOf columnId Is TreeListColumn Then Return DirectCast(columnId, TreeListColumn).AbsoluteIndex
            If TypeOf columnId Is String Then
                Dim c As TreeListColumn = TreeList.Columns(CStr(columnId))
                Return If(c Is Nothing, -1, c.AbsoluteIndex)
            End If
            Return Convert.ToInt32(columnId)
        End Function

        Public Function GetValue(ByVal columnId As Object) As Object
            Dim i As Integer = IndexOf(columnId)
            Return If(i >= 0 AndAlso i < _values.Count, _values(i), Nothing)
        End Function

        Public Sub SetValue(ByVal columnId As Object, ByVal value As Object)
            Dim i As Integer = IndexOf(columnId)
            If i < 0 Then Return
            While _values.Count <= i
                _values.Add(Nothing)
            End While
            _values(i) = value
            TreeList.Invalidate()
        End Sub

        Default Public Property Item(ByVal columnId As Object) As Object
            Get
                Return GetValue(columnId)
            End Get
            Set(ByVal value As Object)
                SetValue(columnId, value)
            End Set
        End Property

        Public Function GetDisplayText(ByVal columnId As Object) As String
            Return ListDataHelper.DisplayText(GetValue(columnId))
        End Function
    End Class

    Public Class TreeListNodes
        Implements IEnumerable

        Private ReadOnly _list As New List(Of TreeListNode)
        Private ReadOnly _tree As TreeList
        Private ReadOnly _parent As TreeListNode

        Friend Sub New(ByVal tree As TreeList, ByVal parent As TreeListNode)
            _tree = tree
            _parent = parent
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As TreeListNode
            Get
                Return _list(index)
            End Get
        End Property

        ''' <summary>Adds a node whose values go to the columns in order.</summary>
        Public Function Add(ParamArray nodeData() As Object) As TreeListNode
            Dim n As New TreeListNode(_tree, _parent, nodeData)
            _list.Add(n)
            _tree.NodeAdded(n)
            Return n
        End Function

        Public Sub Remove(ByVal node As TreeListNode)
            _list.Remove(node)
            _tree.Invalidate()
        End Sub

        Public Sub Clear()
            _list.Clear()
            _tree.Invalidate()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToArray().GetEnumerator()
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraVerticalGrid
    ''' <summary>Plain vertical grid: holds its rows and data source.</summary>
    Public Class VGridControl
        Inherits Control
        ''' <summary>
        ''' Nothing is painted or bound in this stub, so Rows and DataSource are only stored, unlike
        ''' the DevExpress VGridControl, which shows a record's fields as rows.
        ''' </summary>
        Public ReadOnly Property Rows As New List(Of DevExpress.XtraVerticalGrid.Rows.BaseRow)
        Public Property DataSource As Object
    End Class
End Namespace

Namespace DevExpress.XtraVerticalGrid.Rows
    Public Class BaseRow
        Public Property Name As String = String.Empty
        Public Property Caption As String = String.Empty
        Public Property FieldName As String = String.Empty
    End Class

    Public Class EditorRow
        Inherits BaseRow
    End Class
End Namespace

Namespace DevExpress.XtraVerticalGrid.Handler
    Public Class VGridHandler
    End Class
End Namespace

' Stand-in for DevExpress.XtraGrid.Views.Grid (GridView: options, plain table painting, hit testing, popup menus, auto-filter row), its ViewInfo, and the BandedGrid/Layout views.
Imports DevExpress.Data
Imports DevExpress.Data.Filtering
Imports DevExpress.Data.Helpers
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Menu
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Namespace DevExpress.XtraGrid.Views.Grid
    Public Enum NewItemRowPosition
        None
        Top
        Bottom
    End Enum

    Public Enum DrawFocusRectStyle
        None
        CellFocus
        RowFocus
        RowFullFocus
    End Enum

    Public Enum GridMultiSelectMode
        RowSelect
        CellSelect
        CheckBoxRowSelect
    End Enum

    Public Enum GridMenuType
        Column
        Group
        Summary
        User
        Row
        AutoFilter
    End Enum

    Public Class GridOptionsView
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowIndicator As Boolean = True
        Public Property ShowAutoFilterRow As Boolean
        Public Property ShowColumnHeaders As Boolean = True
        Public Property ShowFooter As Boolean
        Public Property ColumnAutoWidth As Boolean = True
        Public Property NewItemRowPosition As NewItemRowPosition = NewItemRowPosition.None
        Public Property ShowHorizontalLines As DevExpress.Utils.DefaultBoolean = DevExpress.Utils.DefaultBoolean.Default
        Public Property ShowVerticalLines As DevExpress.Utils.DefaultBoolean = DevExpress.Utils.DefaultBoolean.Default
        Public Property EnableAppearanceEvenRow As Boolean
        Public Property RowAutoHeight As Boolean
    End Class

    Public Class GridOptionsBehavior
        Public Property Editable As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property EditorShowMode As DevExpress.Utils.EditorShowMode = DevExpress.Utils.EditorShowMode.Default
        Public Property AllowAddRows As DevExpress.Utils.DefaultBoolean = DevExpress.Utils.DefaultBoolean.Default
        Public Property AllowDeleteRows As DevExpress.Utils.DefaultBoolean = DevExpress.Utils.DefaultBoolean.Default
        Public Property AutoPopulateColumns As Boolean = True
    End Class

    Public Class GridOptionsSelection
        Public Property MultiSelect As Boolean
        ''' <summary>
        ''' MultiSelectMode is stored but not read by this stub, so selection is always whole rows;
        ''' the DevExpress GridView supports cell and check-box selection through this setting.
        ''' </summary>
        Public Property MultiSelectMode As GridMultiSelectMode = GridMultiSelectMode.RowSelect
        Public Property EnableAppearanceFocusedCell As Boolean = True
        Public Property EnableAppearanceFocusedRow As Boolean = True
    End Class

    Public Class GridOptionsCustomization
        Public Property AllowFilter As Boolean = True
        Public Property AllowGroup As Boolean = True
        Public Property AllowSort As Boolean = True
        Public Property AllowQuickHideColumns As Boolean = True
        Public Property AllowColumnMoving As Boolean = True
        Public Property AllowColumnResizing As Boolean = True
    End Class

    Public Class GridOptionsMenu
        Public Property EnableColumnMenu As Boolean = True
        Public Property EnableFooterMenu As Boolean = True
        Public Property EnableGroupPanelMenu As Boolean = True
        Public Property ShowAutoFilterRowItem As Boolean = True
    End Class

    Public Class GridOptionsNavigation
        Public Property EnterMoveNextColumn As Boolean
        Public Property AutoMoveRowFocus As Boolean = True
        Public Property UseTabKey As Boolean = True
    End Class

    Public Class GridOptionsClipboard
        Public Property CopyColumnHeaders As DevExpress.Utils.DefaultBoolean = DevExpress.Utils.DefaultBoolean.Default
        Public Property AllowCopy As DevExpress.Utils.DefaultBoolean = DevExpress.Utils.DefaultBoolean.Default
    End Class

    Public Class ColumnViewOptionsFind
        Public Property AllowFindPanel As Boolean = True
        Public Property AlwaysVisible As Boolean
    End Class

    Public Class PopupMenuShowingEventArgs
        Inherits EventArgs
        Public ReadOnly Property MenuType As GridMenuType
        Public Property Menu As GridViewMenu
        Public ReadOnly Property Point As Point
        Public ReadOnly Property HitInfo As GridHitInfo
        Public Property Allow As Boolean = True
        Public Sub New(ByVal menuType As GridMenuType, ByVal menu As GridViewMenu, ByVal point As Point, ByVal hitInfo As GridHitInfo)
            Me.MenuType = menuType : Me.Menu = menu : Me.Point = point : Me.HitInfo = hitInfo
        End Sub
    End Class

    Public Class ColumnHeaderCustomDrawEventArgs
        Inherits EventArgs
        Public Property Column As GridColumn
        Public Property Info As Object
        Public Property Painter As Object
        Public Property Graphics As Graphics
        Public Property Bounds As Rectangle
        Public Property Handled As Boolean
    End Class

    Public Class RowStyleEventArgs
        Inherits EventArgs
        Public Property RowHandle As Integer
        Public Property HighPriority As Boolean
    End Class

    Public Class GridView
        Inherits ColumnView

        ''' <summary>
        ''' Rows and headers have fixed pixel heights here, and RowAutoHeight,
        ''' EnableAppearanceEvenRow and the line options are not read by this stub, whereas the
        ''' DevExpress GridView sizes and styles rows from the font, skin and these options.
        ''' </summary>
        Private Const HeaderH As Integer = 22, RowH As Integer = 20
        Private _leftCoord As Integer

        Public ReadOnly Property OptionsView As New GridOptionsView
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior
        Public ReadOnly Property OptionsSelection As New GridOptionsSelection
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization
        Public ReadOnly Property OptionsMenu As New GridOptionsMenu
        Public ReadOnly Property OptionsNavigation As New GridOptionsNavigation
        Public ReadOnly Property OptionsClipboard As New GridOptionsClipboard
        Public ReadOnly Property OptionsFind As New ColumnViewOptionsFind
        Public Property FocusRectStyle As DrawFocusRectStyle = DrawFocusRectStyle.CellFocus
        Public Property GroupPanelText As String = String.Empty

        Public Event PopupMenuShowing(ByVal sender As Object, ByVal e As PopupMenuShowingEventArgs)
        Public Event CustomDrawCell(ByVal sender As Object, ByVal e As RowCellCustomDrawEventArgs)
        Public Event CustomDrawColumnHeader(ByVal sender As Object, ByVal e As ColumnHeaderCustomDrawEventArgs)
        Public Event CustomDrawGroupRow(ByVal sender As Object, ByVal e As RowObjectCustomDrawEventArgs)
        ''' <summary>
        ''' This stub never raises RowStyle, CustomDrawColumnHeader or CustomDrawGroupRow; only
        ''' CustomDrawCell fires while painting, whereas the DevExpress GridView raises all of these
        ''' as it draws rows, headers and group rows.
        ''' </summary>
        Public Event RowStyle(ByVal sender As Object, ByVal e As RowStyleEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(ByVal grid As GridControl)
            _grid = grid
        End Sub

        Protected Overrides ReadOnly Property ViewName As String
            Get
                Return "GridView"
            End Get
        End Property

        Friend Overrides ReadOnly Property MultiSelectOn As Boolean
            Get
                Return OptionsSelection.MultiSelect
            End Get
        End Property

        Public Property LeftCoord As Integer
            Get
                Return _leftCoord
            End Get
            Set(ByVal value As Integer)
                _leftCoord = Math.Max(0, value)
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property ViewRect As Rectangle
            Get
                Return If(_grid Is Nothing, Rectangle.Empty, _grid.ClientRectangle)
            End Get
        End Property

        ''' <summary>
        ''' Always 0 in this stub, even when columns have a GroupIndex, unlike the DevExpress
        ''' GridView, which returns the number of grouped columns.
        ''' </summary>
        Public ReadOnly Property GroupCount As Integer
            Get
                Return 0
            End Get
        End Property

        Public Sub ClearGrouping()
            For Each c As GridColumn In Columns
                c.GroupIndex = -1
            Next
        End Sub

        ''' <summary>
        ''' Empty body in this stub because it builds no group rows; in the DevExpress GridView this
        ''' expands every group row.
        ''' </summary>
        Public Sub ExpandAllGroups()
        End Sub

        Public Sub BestFitColumns()
            For Each c As GridColumn In VisibleColumns.ToList()
                c.BestFit()
            Next
        End Sub

        ''' <summary>Builds the auto-filter row's criterion for a typed value; NFGridView overrides it.</summary>
        Protected Overridable Function CreateAutoFilterCriterion(ByVal column As GridColumn, ByVal condition As AutoFilterCondition, ByVal _value As Object, ByVal strVal As String) As CriteriaOperator
            If String.IsNullOrEmpty(strVal) Then Return Nothing
            Dim prop As New OperandProperty(column.FieldName)
            Dim val As New OperandValue(strVal)
            If condition = AutoFilterCondition.Default Then
                condition = If(column.ColumnType Is GetType(String) OrElse column.ColumnType Is GetType(Object), AutoFilterCondition.Like, AutoFilterCondition.Equals)
            End If
            Select Case condition
                Case AutoFilterCondition.Like
                    Return New FunctionOperator("Like", prop, New OperandValue(If(strVal.Contains("%"), strVal, strVal & "%")))
                Case AutoFilterCondition.BeginsWith : Return New FunctionOperator("StartsWith", prop, val)
                Case AutoFilterCondition.EndsWith : Return New FunctionOperator("EndsWith", prop, val)
                Case AutoFilterCondition.Contains : Return New FunctionOperator("Contains", prop, val)
                Case AutoFilterCondition.DoesNotContain : Return New UnaryOperator(UnaryOperatorType.Not, New FunctionOperator("Contains", prop, val))
            End Select
            Dim t As BinaryOperatorType
            Select Case condition
                Case AutoFilterCondition.DoesNotEqual : t = BinaryOperatorType.NotEqual
                Case AutoFilterCondition.Greater : t = BinaryOperatorType.Greater
                Case AutoFilterCondition.GreaterOrEqual : t = BinaryOperatorType.GreaterOrEqual
                Case AutoFilterCondition.Less : t = BinaryOperatorType.Less
                Case AutoFilterCondition.LessOrEqual : t = BinaryOperatorType.LessOrEqual
                Case Else : t = BinaryOperatorType.Equal
            End Select
            Return New BinaryOperator(prop, New OperandValue(ListDataHelper.ConvertTo(_value, column.ColumnType)), t)
        End Function

        Friend Overrides Function CreateAutoFilterCriterionCore(ByVal column As GridColumn, ByVal condition As AutoFilterCondition, ByVal value As Object, ByVal strVal As String) As CriteriaOperator
            Return CreateAutoFilterCriterion(column, condition, value, strVal)
        End Function

        Public Overrides Function GetViewInfo() As DevExpress.XtraGrid.Views.Base.ViewInfo.BaseViewInfo
            Return New GridViewInfo(Me)
        End Function

#Region "Geometry"
        Private ReadOnly Property IndicatorW As Integer
            Get
                Return If(OptionsView.ShowIndicator, 16, 0)
            End Get
        End Property

        Private ReadOnly Property TopH As Integer
            Get
                Return If(OptionsView.ShowColumnHeaders, HeaderH, 0)
            End Get
        End Property

        Friend Overrides Function VisibleRowSlots() As Integer
            Return Math.Max(1, (ViewRect.Height - TopH) \ RowH - If(OptionsView.ShowAutoFilterRow, 1, 0) - If(OptionsView.NewItemRowPosition <> NewItemRowPosition.None, 1, 0))
        End Function

        ''' <summary>The row handles drawn from the top: filter row, new item row (top), data rows, new item row (bottom).</summary>
        Private Function DisplayRows() As List(Of Integer)
            Dim l As New List(Of Integer)
            If OptionsView.ShowAutoFilterRow Then l.Add(XtraGrid.GridControl.AutoFilterRowHandle)
            If OptionsView.NewItemRowPosition = NewItemRowPosition.Top Then l.Add(XtraGrid.GridControl.NewItemRowHandle)
            Dim slots As Integer = Math.Max(1, (ViewRect.Height - TopH) \ RowH + 1)
            For h As Integer = TopRowIndex To RowCount - 1
                If l.Count >= slots Then Exit For
                l.Add(h)
            Next
            If OptionsView.NewItemRowPosition = NewItemRowPosition.Bottom Then l.Add(XtraGrid.GridControl.NewItemRowHandle)
            Return l
        End Function

        Friend Function ColumnBounds(ByVal column As GridColumn, ByVal y As Integer, ByVal h As Integer) As Rectangle
            Dim x As Integer = IndicatorW - _leftCoord
            For Each c As GridColumn In _visibleColumns
                If c Is column Then Return New Rectangle(x, y, c.Width, h)
                x += c.Width
            Next
            Return Rectangle.Empty
        End Function

        Private Function ColumnAtX(ByVal px As Integer) As GridColumn
            Dim x As Integer = IndicatorW - _leftCoord
            For Each c As GridColumn In _visibleColumns
                If px >= x AndAlso px < x + c.Width Then Return c
                x += c.Width
            Next
            Return Nothing
        End Function

        ''' <summary>Bounds of a displayed row, or empty when the row is not on screen.</summary>
        Friend Function RowBounds(ByVal rowHandle As Integer) As Rectangle
            Dim i As Integer = DisplayRows().IndexOf(rowHandle)
            If i < 0 Then Return Rectangle.Empty
            Return New Rectangle(0, TopH + i * RowH, ViewRect.Width, RowH)
        End Function

        ''' <summary>A displayed cell takes an editor in the auto-filter row, elsewhere when the view and the column allow editing (read-only by their ReadOnly).</summary>
        Friend Overrides Function EditorBounds(ByVal rowHandle As Integer, ByVal column As GridColumn, ByRef [readOnly] As Boolean) As Rectangle
            Dim rb As Rectangle = RowBounds(rowHandle)
            If rb.IsEmpty Then Return Rectangle.Empty
            If IsFilterRow(rowHandle) Then
                If Not column.OptionsFilter.AllowAutoFilter Then Return Rectangle.Empty
            ElseIf OptionsBehavior.Editable AndAlso column.OptionsColumn.AllowEdit Then
                [readOnly] = OptionsBehavior.ReadOnly OrElse column.OptionsColumn.ReadOnly
            Else
                Return Rectangle.Empty
            End If
            Return ColumnBounds(column, rb.Y, rb.Height)
        End Function

        Public Function CalcHitInfo(ByVal pt As Point) As GridHitInfo
            Dim hi As New GridHitInfo With {.HitPoint = pt}
            If _grid Is Nothing OrElse Not ViewRect.Contains(pt) Then Return hi
            Dim col As GridColumn = ColumnAtX(pt.X)
            If pt.Y < TopH Then
                hi.Column = col
                hi.HitTest = If(col Is Nothing, GridHitTest.ColumnPanel, GridHitTest.Column)
                Return hi
            End If
            Dim k As Integer = (pt.Y - TopH) \ RowH
            Dim rows As List(Of Integer) = DisplayRows()
            If k < rows.Count Then
                hi.RowHandle = rows(k)
                hi.Column = col
                hi.HitTest = If(pt.X < IndicatorW, GridHitTest.RowIndicator, If(col Is Nothing, GridHitTest.Row, GridHitTest.RowCell))
            Else
                hi.HitTest = GridHitTest.EmptyRow
            End If
            Return hi
        End Function

        Public Function CalcHitInfo(ByVal x As Integer, ByVal y As Integer) As GridHitInfo
            Return CalcHitInfo(New Point(x, y))
        End Function
#End Region

#Region "Painting"
        ''' <summary>
        ''' Paints only headers, an indicator and flat cells in system colours, with no skin, group
        ''' panel, group rows or footer, even when ShowGroupPanel or ShowFooter is set, unlike the
        ''' DevExpress GridView.
        ''' </summary>
        Friend Overrides Sub Draw(ByVal g As Graphics, ByVal bounds As Rectangle)
            g.Clear(SystemColors.Window)
            Dim font As Font = _grid.Font
            Const flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.Left Or TextFormatFlags.NoPrefix
            If OptionsView.ShowColumnHeaders Then
                For Each c As GridColumn In _visibleColumns
                    Dim r As Rectangle = ColumnBounds(c, 0, HeaderH)
                    g.FillRectangle(SystemBrushes.Control, r)
                    g.DrawRectangle(SystemPens.ControlDark, r)
                    Dim cap As String = If(c.OptionsColumn.ShowCaption, c.GetCaption(), String.Empty)
                    If c.SortOrder = ColumnSortOrder.Ascending Then cap &= " ▲" Else If c.SortOrder = ColumnSortOrder.Descending Then cap &= " ▼"
                    TextRenderer.DrawText(g, cap, font, r, SystemColors.ControlText, flags)
                Next
            End If
            Dim y As Integer = TopH
            For Each h As Integer In DisplayRows()
                If y > bounds.Bottom Then Exit For
                Dim sel As Boolean = h = FocusedRowHandle OrElse (h >= 0 AndAlso IsRowSelected(h))
                If IndicatorW > 0 Then
                    Dim ir As New Rectangle(0, y, IndicatorW, RowH)
                    g.FillRectangle(SystemBrushes.Control, ir)
                    g.DrawRectangle(SystemPens.ControlDark, ir)
                    If h = FocusedRowHandle Then TextRenderer.DrawText(g, If(h = XtraGrid.GridControl.NewItemRowHandle, "*", "▸"), font, ir, SystemColors.ControlText, flags)
                End If
                For Each c As GridColumn In _visibleColumns
                    Dim r As Rectangle = ColumnBounds(c, y, RowH)
                    Dim v As Object = GetRowCellValue(h, c)
                    Dim e As New RowCellCustomDrawEventArgs(h, c, v, ListDataHelper.DisplayText(v), g, r)
                    RaiseEvent CustomDrawCell(Me, e)
                    If e.Handled Then Continue For
                    g.FillRectangle(If(h = XtraGrid.GridControl.AutoFilterRowHandle, SystemBrushes.Info, If(sel, SystemBrushes.Highlight, SystemBrushes.Window)), r)
                    g.DrawRectangle(If(String.IsNullOrEmpty(CellError(h, c, Nothing)), SystemPens.ControlLight, Pens.Red), r)
                    TextRenderer.DrawText(g, e.DisplayText, font, r, If(sel AndAlso h <> XtraGrid.GridControl.AutoFilterRowHandle, SystemColors.HighlightText, SystemColors.WindowText), flags)
                Next
                y += RowH
            Next
        End Sub
#End Region

#Region "Mouse and keys"
        ''' <summary>Handlers get a DXMouseEventArgs; setting its Handled skips the grid's own processing.</summary>
        Friend Overrides Sub HandleMouseDown(ByVal e As MouseEventArgs)
            Dim dx As DevExpress.Utils.DXMouseEventArgs = DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(e)
            MyBase.HandleMouseDown(dx)
            If dx.Handled OrElse e.Button <> MouseButtons.Left Then Return
            Dim hi As GridHitInfo = CalcHitInfo(e.Location)
            If hi.InColumn AndAlso OptionsCustomization.AllowSort AndAlso hi.Column.OptionsColumn.AllowSort <> DevExpress.Utils.DefaultBoolean.False Then
                Dim c As GridColumn = hi.Column
                Dim nxt As ColumnSortOrder = If(c.SortOrder = ColumnSortOrder.Ascending, ColumnSortOrder.Descending, ColumnSortOrder.Ascending)
                BeginUpdate()
                If (System.Windows.Forms.Control.ModifierKeys And Keys.Shift) = 0 Then ClearSorting()
                c.SortOrder = nxt
                EndUpdate()
            ElseIf hi.InRow Then
                Dim onFocusedCell As Boolean = hi.InRowCell AndAlso hi.RowHandle = FocusedRowHandle AndAlso hi.Column Is FocusedColumn
                If OptionsSelection.MultiSelect AndAlso (System.Windows.Forms.Control.ModifierKeys And Keys.Control) <> 0 AndAlso hi.RowHandle >= 0 Then
                    If IsRowSelected(hi.RowHandle) Then UnselectRow(hi.RowHandle) Else SelectRow(hi.RowHandle)
                Else
                    ClearSelection()
                End If
                FocusedRowHandle = hi.RowHandle
                If hi.Column IsNot Nothing Then FocusedColumn = hi.Column
                If onFocusedCell Then ShowEditor()
            End If
        End Sub

        Friend Overrides Sub HandleMouseUp(ByVal e As MouseEventArgs)
            Dim dx As DevExpress.Utils.DXMouseEventArgs = DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(e)
            MyBase.HandleMouseUp(dx)
            If Not dx.Handled AndAlso e.Button = MouseButtons.Right Then ShowPopupMenu(e.Location)
        End Sub

        Friend Overrides Sub HandleMouseMove(ByVal e As MouseEventArgs)
            MyBase.HandleMouseMove(DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(e))
        End Sub

        Friend Overrides Sub HandleMouseWheel(ByVal e As MouseEventArgs)
            TopRowIndex -= Math.Sign(e.Delta) * 3
        End Sub

        ''' <summary>Raises PopupMenuShowing for the point and shows the menu the handlers filled.</summary>
        Friend Sub ShowPopupMenu(ByVal pt As Point)
            Dim hi As GridHitInfo = CalcHitInfo(pt)
            Dim type As GridMenuType = GridMenuType.User
            Dim menu As GridViewMenu = Nothing
            If hi.InColumnPanel Then
                type = GridMenuType.Column
                If OptionsMenu.EnableColumnMenu Then menu = New GridViewMenu(Me)
            ElseIf hi.InRow Then
                type = If(hi.RowHandle = XtraGrid.GridControl.AutoFilterRowHandle, GridMenuType.AutoFilter, GridMenuType.Row)
            End If
            Dim e As New PopupMenuShowingEventArgs(type, menu, pt, hi)
            RaiseEvent PopupMenuShowing(Me, e)
            If e.Allow AndAlso e.Menu IsNot Nothing AndAlso _grid IsNot Nothing Then e.Menu.ShowPopup(_grid, pt)
        End Sub

        Friend Overrides Sub ProcessKey(ByVal e As KeyEventArgs)
            Dim h As Integer = FocusedRowHandle
            Select Case e.KeyCode
                Case Keys.Up : If h > 0 Then h -= 1
                Case Keys.Down : If h < RowCount - 1 Then h += 1
                Case Keys.PageUp : h = Math.Max(0, h - VisibleRowSlots())
                Case Keys.PageDown : h = Math.Min(RowCount - 1, h + VisibleRowSlots())
                Case Keys.Home : If e.Control Then h = 0
                Case Keys.End : If e.Control Then h = RowCount - 1
                Case Keys.Left, Keys.Right
                    Dim i As Integer = _visibleColumns.IndexOf(FocusedColumn) + If(e.KeyCode = Keys.Left, -1, 1)
                    If i >= 0 AndAlso i < _visibleColumns.Count Then FocusedColumn = _visibleColumns(i)
                    e.Handled = True
                    Return
                Case Keys.C
                    If e.Control Then
                        CopyToClipboard()
                        e.Handled = True
                    End If
                    Return
                Case Else
                    Return
            End Select
            If h >= 0 AndAlso h <> FocusedRowHandle Then
                FocusedRowHandle = h
                MakeRowVisible(h)
            End If
            e.Handled = True
        End Sub
#End Region

        ''' <summary>Copies the selected rows (or the focused one) as tab-separated text.</summary>
        Public Sub CopyToClipboard()
            Dim sb As New System.Text.StringBuilder
            If OptionsClipboard.CopyColumnHeaders <> DevExpress.Utils.DefaultBoolean.False Then sb.Append(String.Join(vbTab, ExportHeaders())).Append(vbCrLf)
            For Each h As Integer In GetSelectedRows()
                Dim hh As Integer = h
                sb.Append(String.Join(vbTab, _visibleColumns.Select(Function(c) GetRowCellDisplayText(hh, c)))).Append(vbCrLf)
            Next
            If sb.Length > 0 Then Clipboard.SetText(sb.ToString())
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid.ViewInfo
    ''' <summary>
    ''' This stub's hit testing only reaches Column, ColumnPanel, RowIndicator, Row, RowCell and
    ''' EmptyRow; the DevExpress GridView also reports areas such as the group panel and footer.
    ''' </summary>
    Public Enum GridHitTest
        None
        Column
        ColumnPanel
        RowIndicator
        RowCell
        Row
        RowGroupButton
        EmptyRow
    End Enum

    Public Class GridHitInfo
        Public Property HitTest As GridHitTest = GridHitTest.None
        Public Property RowHandle As Integer = XtraGrid.GridControl.InvalidRowHandle
        Public Property Column As GridColumn
        Public Property HitPoint As Point

        Public ReadOnly Property InRow As Boolean
            Get
                Return HitTest = GridHitTest.Row OrElse HitTest = GridHitTest.RowCell OrElse HitTest = GridHitTest.RowIndicator OrElse HitTest = GridHitTest.RowGroupButton
            End Get
        End Property
        Public ReadOnly Property InRowCell As Boolean
            Get
                Return HitTest = GridHitTest.RowCell
            End Get
        End Property
        Public ReadOnly Property InColumn As Boolean
            Get
                Return HitTest = GridHitTest.Column
            End Get
        End Property
        Public ReadOnly Property InColumnPanel As Boolean
            Get
                Return HitTest = GridHitTest.Column OrElse HitTest = GridHitTest.ColumnPanel
            End Get
        End Property
        Public ReadOnly Property InDataRow As Boolean
            Get
                Return InRow AndAlso RowHandle >= 0
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return HitTest <> GridHitTest.None
            End Get
        End Property
    End Class

    Public Class GridRowInfo
        Public Property RowHandle As Integer
        Public Property Bounds As Rectangle
    End Class

    Public Class GridGroupRowInfo
        Inherits GridRowInfo
        Public Property GroupText As String = String.Empty
        Public Property ButtonBounds As Rectangle
    End Class

    Public Class GridCellInfo
        Public Property RowHandle As Integer
        Public Property Column As GridColumn
        Public Property Bounds As Rectangle
        Public Property CellValue As Object
        Public Property ViewInfo As DevExpress.XtraEditors.ViewInfo.BaseEditViewInfo
    End Class

    Public Class GridViewInfo
        Inherits DevExpress.XtraGrid.Views.Base.ViewInfo.BaseViewInfo

        Public Sub New(ByVal view As GridView)
            MyBase.New(view)
        End Sub

        Public Shadows ReadOnly Property View As GridView
            Get
                Return DirectCast(MyBase.View, GridView)
            End Get
        End Property

        Public Function GetGridRowInfo(ByVal rowHandle As Integer) As GridRowInfo
            Dim b As Rectangle = View.RowBounds(rowHandle)
            If b.IsEmpty Then Return Nothing
            Return New GridRowInfo With {.RowHandle = rowHandle, .Bounds = b}
        End Function

        ''' <summary>Cell info of any row of the view (data, new item or filter row), with its column error.</summary>
        Public Function GetGridCellInfo(ByVal rowHandle As Integer, ByVal column As GridColumn) As GridCellInfo
            If column Is Nothing OrElse Not View.Columns.Contains(column) Then Return Nothing
            If Not View.IsValidRowHandle(rowHandle) AndAlso rowHandle <> XtraGrid.GridControl.AutoFilterRowHandle Then Return Nothing
            Dim rb As Rectangle = View.RowBounds(rowHandle)
            Dim cb As Rectangle = If(rb.IsEmpty, Rectangle.Empty, View.ColumnBounds(column, rb.Y, rb.Height))
            Dim t As DevExpress.XtraEditors.DXErrorProvider.ErrorType
            Dim err As String = View.CellError(rowHandle, column, t)
            Dim vi As New DevExpress.XtraEditors.ViewInfo.BaseEditViewInfo(column.ColumnEdit) With {.EditValue = View.GetRowCellValue(rowHandle, column), .Bounds = cb, .ErrorIconText = err, .ShowErrorIcon = Not String.IsNullOrEmpty(err),
                .ErrorIconBounds = If(cb.IsEmpty OrElse String.IsNullOrEmpty(err), Rectangle.Empty, New Rectangle(cb.Right - 16, cb.Y + (cb.Height - 14) \ 2, 14, 14))}
            Return New GridCellInfo With {.RowHandle = rowHandle, .Column = column, .Bounds = cb, .CellValue = View.GetRowCellValue(rowHandle, column), .ViewInfo = vi}
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.BandedGrid
    ''' <summary>
    ''' Painted and hit-tested as a plain table by the inherited GridView code, with no bands,
    ''' unlike the DevExpress BandedGridView.
    ''' </summary>
    Public Class BandedGridView
        Inherits DevExpress.XtraGrid.Views.Grid.GridView
        Public Sub New()
        End Sub
        Public Sub New(ByVal grid As GridControl)
            MyBase.New(grid)
        End Sub
        Protected Overrides ReadOnly Property ViewName As String
            Get
                Return "BandedGridView"
            End Get
        End Property
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Layout
    ''' <summary>
    ''' Derives from GridView here and is drawn as a table, whereas the DevExpress LayoutView
    ''' derives from ColumnView and shows records as cards.
    ''' </summary>
    Public Class LayoutView
        Inherits DevExpress.XtraGrid.Views.Grid.GridView
        Public Sub New()
        End Sub
        Public Sub New(ByVal grid As GridControl)
            MyBase.New(grid)
        End Sub
        Protected Overrides ReadOnly Property ViewName As String
            Get
                Return "LayoutView"
            End Get
        End Property
    End Class
End Namespace

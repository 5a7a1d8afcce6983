' Stand-in for DevExpress.XtraGrid.Views.Base: BaseView and ColumnView (the data side of a grid view: binding, rows, focus, selection, cell values, errors, filter, sort, layout XML, exports).
Imports System.Xml.Linq
Imports DevExpress.Data
Imports DevExpress.Data.Filtering
Imports DevExpress.Data.Helpers
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.DXErrorProvider

Namespace DevExpress.XtraGrid.Views.Base.ViewInfo
    Public Class BaseViewInfo
        Public ReadOnly Property View As BaseView
        Public Sub New(ByVal view As BaseView)
            Me.View = view
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Base
    Public Class FocusedRowChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property PrevFocusedRowHandle As Integer
        Public ReadOnly Property FocusedRowHandle As Integer
        Public Sub New(ByVal prev As Integer, ByVal focused As Integer)
            PrevFocusedRowHandle = prev : FocusedRowHandle = focused
        End Sub
    End Class

    Public Class FocusedColumnChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property PrevFocusedColumn As GridColumn
        Public ReadOnly Property FocusedColumn As GridColumn
        Public Sub New(ByVal prev As GridColumn, ByVal focused As GridColumn)
            PrevFocusedColumn = prev : FocusedColumn = focused
        End Sub
    End Class

    Public Class CustomColumnDataEventArgs
        Inherits EventArgs
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property ListSourceRowIndex As Integer
        Public ReadOnly Property Row As Object
        Public ReadOnly Property IsGetData As Boolean
        Public Property Value As Object
        Public ReadOnly Property IsSetData As Boolean
            Get
                Return Not IsGetData
            End Get
        End Property
        Public Sub New(ByVal column As GridColumn, ByVal listSourceRowIndex As Integer, ByVal row As Object, ByVal isGetData As Boolean, ByVal value As Object)
            Me.Column = column : Me.ListSourceRowIndex = listSourceRowIndex : Me.Row = row : Me.IsGetData = isGetData : Me.Value = value
        End Sub
    End Class

    Public Class CellValueChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Value As Object
        Public Sub New(ByVal rowHandle As Integer, ByVal column As GridColumn, ByVal value As Object)
            Me.RowHandle = rowHandle : Me.Column = column : Me.Value = value
        End Sub
    End Class

    Public Class RowCellCustomDrawEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property CellValue As Object
        Public Property DisplayText As String
        Public ReadOnly Property Graphics As Graphics
        Public ReadOnly Property Bounds As Rectangle
        Public Property Handled As Boolean
        Public Sub New(ByVal rowHandle As Integer, ByVal column As GridColumn, ByVal cellValue As Object, ByVal displayText As String, ByVal graphics As Graphics, ByVal bounds As Rectangle)
            Me.RowHandle = rowHandle : Me.Column = column : Me.CellValue = cellValue : Me.DisplayText = displayText : Me.Graphics = graphics : Me.Bounds = bounds
        End Sub
    End Class

    ''' <summary>Custom draw of a row object (the stand-in paints no group rows, so it is not raised).</summary>
    Public Class RowObjectCustomDrawEventArgs
        Inherits EventArgs
        Public Property RowHandle As Integer
        Public Property Info As Object
        Public Property Painter As Object
        Public Property Appearance As Object
        Public Property Cache As Object
        Public Property Graphics As Graphics
        Public Property Bounds As Rectangle
        Public Property Handled As Boolean
    End Class

    Public MustInherit Class BaseView
        Inherits Component
        Implements ISupportInitialize

        Friend _grid As GridControl
        Private _lock As Integer
        Friend _dirty As Boolean

        Public Property Name As String = String.Empty
        Public Property Tag As Object
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles

        Public Event MouseDown As MouseEventHandler
        Public Event MouseUp As MouseEventHandler
        Public Event MouseMove As MouseEventHandler
        Public Event Click As EventHandler
        Public Event DoubleClick As EventHandler
        Public Event KeyDown As KeyEventHandler
        Public Event KeyUp As KeyEventHandler
        Public Event KeyPress As KeyPressEventHandler

        Protected Overridable ReadOnly Property ViewName As String
            Get
                Return "BaseView"
            End Get
        End Property

        Public Property GridControl As GridControl
            Get
                Return _grid
            End Get
            Set(ByVal value As GridControl)
                If _grid Is value Then Return
                _grid = value
                If value IsNot Nothing Then
                    If Not value.ViewCollection.Contains(Me) Then value.ViewCollection.Add(Me)
                    If value._mainView Is Me Then BindData()
                End If
            End Set
        End Property

        Public ReadOnly Property IsLockUpdate As Boolean
            Get
                Return _lock > 0
            End Get
        End Property

        Public Overridable Sub BeginUpdate()
            _lock += 1
        End Sub

        Public Overridable Sub EndUpdate()
            If _lock > 0 Then _lock -= 1
            If _lock = 0 Then RefreshData()
        End Sub

        Public Sub CancelUpdate()
            If _lock > 0 Then _lock -= 1
        End Sub

        Public Sub BeginDataUpdate()
            BeginUpdate()
        End Sub

        Public Sub EndDataUpdate()
            EndUpdate()
        End Sub

        Public Overridable Sub RefreshData()
            Invalidate()
        End Sub

        Public Overridable Sub LayoutChanged()
            Invalidate()
        End Sub

        Public Sub Invalidate()
            If _grid IsNot Nothing AndAlso _grid._mainView Is Me AndAlso _lock = 0 Then _grid.Invalidate()
        End Sub

        Public Sub Focus()
            If _grid IsNot Nothing Then _grid.Focus()
        End Sub

        ''' <summary>
        ''' In this stub every call builds a fresh BaseViewInfo that holds only the view. In
        ''' DevExpress, GetViewInfo returns the view's computed view info, which carries layout and
        ''' hit-test data.
        ''' </summary>
        Public Overridable Function GetViewInfo() As DevExpress.XtraGrid.Views.Base.ViewInfo.BaseViewInfo
            Return New DevExpress.XtraGrid.Views.Base.ViewInfo.BaseViewInfo(Me)
        End Function

        ''' <summary>Binds the view to its control's data source (main view only).</summary>
        Friend Overridable Sub BindData()
        End Sub

        Friend Overridable Sub Draw(ByVal g As Graphics, ByVal bounds As Rectangle)
        End Sub

        Friend Overridable Sub HandleMouseDown(ByVal e As MouseEventArgs)
            RaiseEvent MouseDown(Me, e)
        End Sub
        Friend Overridable Sub HandleMouseUp(ByVal e As MouseEventArgs)
            RaiseEvent MouseUp(Me, e)
        End Sub
        Friend Overridable Sub HandleMouseMove(ByVal e As MouseEventArgs)
            RaiseEvent MouseMove(Me, e)
        End Sub
        ''' <summary>
        ''' This empty body ignores the wheel in the base view. DevExpress scrolls the view on the
        ''' mouse wheel.
        ''' </summary>
        Friend Overridable Sub HandleMouseWheel(ByVal e As MouseEventArgs)
        End Sub
        Friend Sub HandleClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
        Friend Sub HandleDoubleClick()
            RaiseEvent DoubleClick(Me, EventArgs.Empty)
        End Sub
        Friend Sub RaiseKeyDown(ByVal e As KeyEventArgs)
            RaiseEvent KeyDown(Me, e)
        End Sub
        Friend Sub RaiseKeyUp(ByVal e As KeyEventArgs)
            RaiseEvent KeyUp(Me, e)
        End Sub
        Friend Sub RaiseKeyPress(ByVal e As KeyPressEventArgs)
            RaiseEvent KeyPress(Me, e)
        End Sub
        Friend Overridable Sub ProcessKey(ByVal e As KeyEventArgs)
        End Sub
        Friend Overridable Sub ProcessKey(ByVal e As KeyPressEventArgs)
        End Sub

#Region "Layout"
        Friend Overridable Function SaveLayoutCore() As XElement
            Return New XElement("View", New XAttribute("ViewName", ViewName), New XAttribute("Name", Name))
        End Function

        Friend Overridable Sub RestoreLayoutCore(ByVal x As XElement)
        End Sub

        ''' <summary>Writes the layout as XML (UTF-8) to the stream and leaves the stream open.</summary>
        Public Overridable Sub SaveLayoutToStream(ByVal stream As System.IO.Stream)
            ' In this stub the saved layout is a single View element with ViewName and Name
            ' attributes, plus whatever overrides add. The real XtraGrid layout serializer writes
            ' a different XML structure, so layout files are not interchangeable between this stub
            ' and the library.
            Dim st As New System.Xml.XmlWriterSettings With {.Encoding = New System.Text.UTF8Encoding(False), .Indent = True}
            Using w As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, st)
                Dim d As New XDocument(SaveLayoutCore())
                d.Save(w)
            End Using
        End Sub

        Public Overridable Sub RestoreLayoutFromStream(ByVal stream As System.IO.Stream)
            RestoreLayoutCore(XDocument.Load(stream).Root)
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
#End Region

#Region "Export"
        Friend Overridable Function ExportHeaders() As List(Of String)
            Return New List(Of String)
        End Function

        Friend Overridable Function ExportRows() As List(Of String())
            Return New List(Of String())
        End Function

        Public Sub ExportToText(ByVal filePath As String)
            ListDataHelper.WriteText(filePath, ExportHeaders(), ExportRows())
        End Sub
        ''' <summary>
        ''' Unlike DevExpress, where each of these methods writes its own file format, this stub
        ''' sends every format through ExportToText, so the .xls, .xlsx, .pdf, .rtf, .docx and .csv
        ''' targets all receive the same plain-text dump of visible captions and display texts.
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
        Public Sub ExportToCsv(ByVal filePath As String)
            ExportToText(filePath)
        End Sub
#End Region

        ''' <summary>
        ''' Both ISupportInitialize methods are empty in this stub. DevExpress uses BeginInit and
        ''' EndInit to defer layout and data processing while the designer-generated code sets
        ''' properties.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>
    ''' Rows are the bound list's items that pass the active filter, in sort order; a row handle is
    ''' the row's position (0..RowCount-1). A new row (AddNewRow) is kept apart under
    ''' XtraGrid.GridControl.NewItemRowHandle until UpdateCurrentRow or a focus change adds it to the source.
    ''' </summary>
    Public Class ColumnView
        Inherits BaseView

        Private Shared ReadOnly RowErrorKey As New Object
        Friend ReadOnly _visibleColumns As New List(Of GridColumn)
        Friend _list As IList
        Friend _props As PropertyDescriptorCollection
        Private _bindingList As IBindingList
        Friend ReadOnly _rows As New List(Of Integer)
        Friend _newRow As Object
        Friend _focused As Integer = XtraGrid.GridControl.InvalidRowHandle
        Private _focusedColumn As GridColumn
        Private _filter As CriteriaOperator
        Private _filterEnabled As Boolean = True
        Private ReadOnly _selected As New List(Of Object)
        Private ReadOnly _errors As New Dictionary(Of Object, Dictionary(Of Object, KeyValuePair(Of String, ErrorType)))
        Private ReadOnly _unbound As New Dictionary(Of Object, Dictionary(Of GridColumn, Object))
        Private _topRow As Integer
        Private _focusKey As Object
        Private _editor As DevExpress.XtraEditors.TextEdit
        Private _editorModified As Boolean

        Public ReadOnly Property Columns As GridColumnCollection

        Public Event FocusedRowChanged(ByVal sender As Object, ByVal e As FocusedRowChangedEventArgs)
        Public Event FocusedColumnChanged(ByVal sender As Object, ByVal e As FocusedColumnChangedEventArgs)
        Public Event CustomUnboundColumnData(ByVal sender As Object, ByVal e As CustomColumnDataEventArgs)
        Public Event CellValueChanged(ByVal sender As Object, ByVal e As CellValueChangedEventArgs)
        Public Event ShownEditor As EventHandler
        Public Event ColumnFilterChanged As EventHandler

        Public Sub New()
            Columns = New GridColumnCollection(Me)
        End Sub

        Public ReadOnly Property VisibleColumns As IList(Of GridColumn)
            Get
                Return _visibleColumns.AsReadOnly()
            End Get
        End Property

        Public ReadOnly Property DataSource As Object
            Get
                If _grid Is Nothing OrElse _grid._mainView IsNot Me Then Return Nothing
                Return _grid.DataSource
            End Get
        End Property

        Friend Overridable ReadOnly Property MultiSelectOn As Boolean
            Get
                Return False
            End Get
        End Property

#Region "Binding and rows"
        Friend Overrides Sub BindData()
            If _bindingList IsNot Nothing Then RemoveHandler _bindingList.ListChanged, AddressOf OnListChanged
            _newRow = Nothing
            _list = ListDataHelper.ResolveList(DataSource, If(_grid IsNot Nothing, _grid.DataMember, Nothing))
            _props = If(_list Is Nothing, Nothing, ListBindingHelper.GetListItemProperties(_list))
            _bindingList = TryCast(_list, IBindingList)
            If _bindingList IsNot Nothing Then AddHandler _bindingList.ListChanged, AddressOf OnListChanged
            If _list IsNot Nothing AndAlso Columns.Count = 0 Then PopulateColumns()
            _focused = XtraGrid.GridControl.InvalidRowHandle
            _topRow = 0
            RebuildRows()
            Invalidate()
        End Sub

        Private Sub OnListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
            If e.ListChangedType = ListChangedType.PropertyDescriptorAdded OrElse e.ListChangedType = ListChangedType.PropertyDescriptorDeleted OrElse e.ListChangedType = ListChangedType.PropertyDescriptorChanged Then
                _props = ListBindingHelper.GetListItemProperties(_list)
            End If
            If IsLockUpdate Then
                _dirty = True
                Return
            End If
            RebuildRows()
            Invalidate()
        End Sub

        ''' <summary>Creates one visible column per field of the data source.</summary>
        Public Sub PopulateColumns()
            Columns.Clear()
            If _props Is Nothing Then Return
            Dim dv As DataView = TryCast(_list, DataView)
            For Each pd As PropertyDescriptor In _props
                If Not pd.IsBrowsable OrElse GetType(IBindingList).IsAssignableFrom(pd.PropertyType) Then Continue For
                Dim cap As String = pd.DisplayName
                If dv IsNot Nothing AndAlso dv.Table IsNot Nothing AndAlso dv.Table.Columns.Contains(pd.Name) Then cap = dv.Table.Columns(pd.Name).Caption
                Dim c As New GridColumn With {.FieldName = pd.Name, .Name = "col" & pd.Name, .Caption = cap, .Visible = True}
                Columns.Add(c)
            Next
        End Sub

        Friend Function GetFieldType(ByVal field As String) As Type
            Return ListDataHelper.FieldType(_list, _props, field)
        End Function

        Public Overrides Sub RefreshData()
            If IsLockUpdate Then
                _dirty = True
                Return
            End If
            RebuildRows()
            Invalidate()
        End Sub

        Private Function KeyOfItem(ByVal item As Object) As Object
            Return If(TypeOf item Is DataRowView, DirectCast(item, DataRowView).Row, item)
        End Function

        ''' <summary>Applies filter and sort; keeps focus on the same record where it stays visible.</summary>
        Friend Sub RebuildRows()
            _dirty = False
            Dim oldFocus As Integer = _focused
            Dim focusKey As Object = If(oldFocus >= 0, _focusKey, Nothing)
            _rows.Clear()
            If _list IsNot Nothing Then
                Dim crit As CriteriaOperator = If(_filterEnabled, _filter, Nothing)
                For i As Integer = 0 To _list.Count - 1
                    If crit IsNot Nothing Then
                        Dim item As Object = _list(i), idx As Integer = i
                        Dim fits As Boolean
                        Try
                            fits = crit.Fit(Function(n) FieldValueByName(item, idx, n))
                        Catch ex As Exception
                            fits = False
                        End Try
                        If Not fits Then Continue For
                    End If
                    _rows.Add(i)
                Next
                Dim sortCols As List(Of GridColumn) = Columns.Cast(Of GridColumn).Where(Function(c) c.SortOrder <> ColumnSortOrder.None).OrderBy(Function(c) c.SortIndex).ToList()
                If sortCols.Count > 0 Then
                    _rows.Sort(Function(a, b)
                                   For Each c As GridColumn In sortCols
                                       Dim va As Object = CellValue(_list(a), a, c), vb As Object = CellValue(_list(b), b, c)
                                       Dim r As Integer
                                       If CriteriaOperator.IsNull(va) OrElse CriteriaOperator.IsNull(vb) Then
                                           r = If(CriteriaOperator.IsNull(va), If(CriteriaOperator.IsNull(vb), 0, -1), 1)
                                       Else
                                           r = CriteriaOperator.Compare(va, vb).Value
                                       End If
                                       If c.SortOrder = ColumnSortOrder.Descending Then r = -r
                                       If r <> 0 Then Return r
                                   Next
                                   Return a.CompareTo(b)
                               End Function)
                End If
            End If
            Dim nf As Integer = oldFocus
            If focusKey IsNot Nothing Then
                nf = _rows.FindIndex(Function(i) KeyOfItem(_list(i)) Is focusKey)
                If nf < 0 Then nf = Math.Min(oldFocus, _rows.Count - 1)
                If nf < 0 Then nf = XtraGrid.GridControl.InvalidRowHandle
            ElseIf oldFocus = XtraGrid.GridControl.InvalidRowHandle AndAlso _rows.Count > 0 Then
                nf = 0
            ElseIf oldFocus >= _rows.Count Then
                nf = If(_rows.Count > 0, _rows.Count - 1, XtraGrid.GridControl.InvalidRowHandle)
            End If
            If _topRow >= _rows.Count Then _topRow = Math.Max(0, _rows.Count - 1)
            If _focusedColumn Is Nothing AndAlso _visibleColumns.Count > 0 Then _focusedColumn = _visibleColumns(0)
            ChangeFocus(nf)
        End Sub

        Private Sub ChangeFocus(ByVal handle As Integer)
            Dim key As Object = RowKey(handle)
            ' An open editor belongs to its record: it goes without writing when another record takes the focus here.
            If _editor IsNot Nothing AndAlso key IsNot _focusKey Then HideEditor()
            _focusKey = key
            If handle = _focused Then Return
            Dim old As Integer = _focused
            _focused = handle
            RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(old, handle))
            Invalidate()
        End Sub

        Public ReadOnly Property RowCount As Integer
            Get
                Return _rows.Count
            End Get
        End Property

        ''' <summary>
        ''' This returns the same count as RowCount. In DevExpress, RowCount also includes group
        ''' rows while DataRowCount counts only data rows; the two can match here only because this
        ''' stub builds no group rows.
        ''' </summary>
        Public ReadOnly Property DataRowCount As Integer
            Get
                Return _rows.Count
            End Get
        End Property

        ''' <summary>The row object of a handle: the list item (a DataRowView for tables) or the pending new row.</summary>
        Friend Function ItemAt(ByVal rowHandle As Integer) As Object
            If rowHandle >= 0 AndAlso rowHandle < _rows.Count Then Return _list(_rows(rowHandle))
            If rowHandle = XtraGrid.GridControl.NewItemRowHandle Then Return _newRow
            Return Nothing
        End Function

        Private Function RowKey(ByVal rowHandle As Integer) As Object
            Return KeyOfItem(ItemAt(rowHandle))
        End Function

        Private Function HandleOfKey(ByVal key As Object) As Integer
            If key Is Nothing Then Return XtraGrid.GridControl.InvalidRowHandle
            If key Is _newRow Then Return XtraGrid.GridControl.NewItemRowHandle
            Dim h As Integer = _rows.FindIndex(Function(i) KeyOfItem(_list(i)) Is key)
            Return If(h < 0, XtraGrid.GridControl.InvalidRowHandle, h)
        End Function

        Public Function GetDataSourceRowIndex(ByVal rowHandle As Integer) As Integer
            If rowHandle >= 0 AndAlso rowHandle < _rows.Count Then Return _rows(rowHandle)
            If rowHandle = XtraGrid.GridControl.NewItemRowHandle AndAlso _newRow IsNot Nothing Then Return _list.Count
            Return -1
        End Function

        Public Function GetRowHandle(ByVal dataSourceIndex As Integer) As Integer
            Dim h As Integer = _rows.IndexOf(dataSourceIndex)
            Return If(h < 0, XtraGrid.GridControl.InvalidRowHandle, h)
        End Function

        Public Function GetRow(ByVal rowHandle As Integer) As Object
            Return ItemAt(rowHandle)
        End Function

        Public Function GetDataRow(ByVal rowHandle As Integer) As DataRow
            Return TryCast(RowKey(rowHandle), DataRow)
        End Function

        Public Function GetFocusedRow() As Object
            Return GetRow(_focused)
        End Function

        Public Function GetFocusedDataRow() As DataRow
            Return GetDataRow(_focused)
        End Function

        Public Function IsDataRow(ByVal rowHandle As Integer) As Boolean
            Return rowHandle >= 0 AndAlso rowHandle < _rows.Count
        End Function

        ''' <summary>
        ''' This stub always returns False because it never creates group rows. DevExpress gives
        ''' group rows negative handles and reports True for them when the grid is grouped.
        ''' </summary>
        Public Function IsGroupRow(ByVal rowHandle As Integer) As Boolean
            Return False
        End Function

        Public Function IsNewItemRow(ByVal rowHandle As Integer) As Boolean
            Return rowHandle = XtraGrid.GridControl.NewItemRowHandle
        End Function

        Public Function IsFilterRow(ByVal rowHandle As Integer) As Boolean
            Return rowHandle = XtraGrid.GridControl.AutoFilterRowHandle
        End Function

        Public Function IsValidRowHandle(ByVal rowHandle As Integer) As Boolean
            Return IsDataRow(rowHandle) OrElse (rowHandle = XtraGrid.GridControl.NewItemRowHandle AndAlso _newRow IsNot Nothing)
        End Function

        ''' <summary>
        ''' In this stub the child row count is always 0 and the child handle is always invalid. In
        ''' DevExpress these calls walk the rows under a group row.
        ''' </summary>
        Public Function GetChildRowCount(ByVal rowHandle As Integer) As Integer
            Return 0
        End Function

        Public Function GetChildRowHandle(ByVal rowHandle As Integer, ByVal childIndex As Integer) As Integer
            Return XtraGrid.GridControl.InvalidRowHandle
        End Function

        Public Property TopRowIndex As Integer
            Get
                Return _topRow
            End Get
            Set(ByVal value As Integer)
                _topRow = Math.Max(0, Math.Min(value, _rows.Count - 1))
                Invalidate()
            End Set
        End Property

        Public Sub MakeRowVisible(ByVal rowHandle As Integer)
            If rowHandle < 0 Then Return
            If rowHandle < _topRow Then TopRowIndex = rowHandle Else If rowHandle >= _topRow + VisibleRowSlots() Then TopRowIndex = rowHandle - VisibleRowSlots() + 1
        End Sub

        Friend Overridable Function VisibleRowSlots() As Integer
            Return Integer.MaxValue
        End Function
#End Region

#Region "Focus"
        Public Property FocusedRowHandle As Integer
            Get
                Return _focused
            End Get
            Set(ByVal value As Integer)
                If value <> _focused Then CloseEditor()
                If value <> XtraGrid.GridControl.NewItemRowHandle AndAlso _newRow IsNot Nothing AndAlso _focused = XtraGrid.GridControl.NewItemRowHandle Then CommitNewRow()
                If value >= 0 AndAlso value >= _rows.Count Then value = If(_rows.Count > 0, _rows.Count - 1, XtraGrid.GridControl.InvalidRowHandle)
                ChangeFocus(value)
            End Set
        End Property

        Public Property FocusedColumn As GridColumn
            Get
                Return _focusedColumn
            End Get
            Set(ByVal value As GridColumn)
                If value Is _focusedColumn Then Return
                CloseEditor()
                Dim old As GridColumn = _focusedColumn
                _focusedColumn = value
                RaiseEvent FocusedColumnChanged(Me, New FocusedColumnChangedEventArgs(old, value))
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property ActiveEditor As DevExpress.XtraEditors.BaseEdit
            Get
                Return _editor
            End Get
        End Property

        ''' <summary>Where the focused cell's editor goes, or empty when that cell takes none; GridView says.</summary>
        Friend Overridable Function EditorBounds(ByVal rowHandle As Integer, ByVal column As GridColumn, ByRef [readOnly] As Boolean) As Rectangle
            Return Rectangle.Empty
        End Function

        ''' <summary>Opens a TextEdit with the focused cell's value over the cell, then raises ShownEditor.</summary>
        Public Sub ShowEditor()
            If _editor IsNot Nothing OrElse _focusedColumn Is Nothing OrElse _grid Is Nothing Then Return
            MakeRowVisible(_focused)
            Dim ro As Boolean
            Dim b As Rectangle = EditorBounds(_focused, _focusedColumn, ro)
            If b.IsEmpty Then Return
            ' This stub always opens a plain TextEdit with no border. DevExpress instead opens the
            ' column's in-place editor, taken from its ColumnEdit repository item or chosen by the
            ' field type, and can open a check box, a lookup, a date editor and so on.
            _editor = New DevExpress.XtraEditors.TextEdit With {.Bounds = b, .BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder}
            _editor.EditValue = GetRowCellValue(_focused, _focusedColumn)
            _editor.Properties.ReadOnly = ro
            _editorModified = False
            AddHandler _editor.TextChanged, Sub() _editorModified = True
            AddHandler _editor.EditValueChanged, Sub(s, e)
                                                     ' In the auto-filter row the value becomes the column's filter as the change fires.
                                                     If s Is _editor AndAlso IsFilterRow(_focused) Then PostEditor()
                                                 End Sub
            AddHandler _editor.KeyDown, Sub(s, e)
                                            If e.KeyCode = Keys.Enter Then CloseEditor() Else If e.KeyCode = Keys.Escape Then HideEditor() Else Return
                                            e.Handled = True
                                        End Sub
            _grid.Controls.Add(_editor)
            _editor.Focus()
            _editor.SelectAll()
            RaiseShownEditor()
        End Sub

        ''' <summary>Closes the editor and drops a value not yet posted.</summary>
        Public Sub HideEditor()
            Dim ed As DevExpress.XtraEditors.TextEdit = _editor
            If ed Is Nothing Then Return
            _editor = Nothing
            Dim hadFocus As Boolean = ed.Focused
            ed.Dispose()
            If hadFocus AndAlso _grid IsNot Nothing Then _grid.Focus()
        End Sub

        Public Sub CloseEditor()
            If PostEditor() Then HideEditor()
        End Sub

        ''' <summary>Writes a changed editor value to its cell as SetRowCellValue does; the editor stays open.</summary>
        Public Function PostEditor() As Boolean
            ' This stub returns True in every case and writes the value without validation. In
            ' DevExpress, PostEditor raises ValidatingEditor first and returns False, leaving the
            ' value unposted, when validation fails.
            If _editor Is Nothing OrElse Not _editorModified Then Return True
            _editorModified = False
            SetRowCellValue(_focused, _focusedColumn, _editor.EditValue)
            Return True
        End Function

        ''' <summary>Typing a character in the focused cell opens its editor with that character.</summary>
        Friend Overrides Sub ProcessKey(ByVal e As KeyPressEventArgs)
            If _editor IsNot Nothing OrElse Char.IsControl(e.KeyChar) Then Return
            ShowEditor()
            If _editor Is Nothing OrElse _editor.ReadOnly Then Return
            _editor.Text = e.KeyChar
            _editor.SelectionStart = _editor.TextLength
            e.Handled = True
        End Sub
#End Region

#Region "Cell values"
        Friend Function CellValue(ByVal item As Object, ByVal listIndex As Integer, ByVal column As GridColumn) As Object
            If item Is Nothing OrElse column Is Nothing Then Return Nothing
            If column.UnboundType <> UnboundColumnType.Bound Then
                Dim stored As Object = Nothing
                Dim d As Dictionary(Of GridColumn, Object) = Nothing
                If _unbound.TryGetValue(KeyOfItem(item), d) Then d.TryGetValue(column, stored)
                Dim e As New CustomColumnDataEventArgs(column, listIndex, item, True, stored)
                RaiseEvent CustomUnboundColumnData(Me, e)
                Return e.Value
            End If
            Return ListDataHelper.GetValue(item, _props, column.FieldName)
        End Function

        Private Function FieldValueByName(ByVal item As Object, ByVal listIndex As Integer, ByVal field As String) As Object
            Dim c As GridColumn = Columns.ColumnByFieldName(field)
            If c IsNot Nothing Then Return CellValue(item, listIndex, c)
            Return ListDataHelper.GetValue(item, _props, field)
        End Function

        Public Function GetRowCellValue(ByVal rowHandle As Integer, ByVal column As GridColumn) As Object
            If column Is Nothing Then Return Nothing
            If rowHandle = XtraGrid.GridControl.AutoFilterRowHandle Then Return AutoFilterValue(column)
            Return CellValue(ItemAt(rowHandle), GetDataSourceRowIndex(rowHandle), column)
        End Function

        Public Function GetRowCellValue(ByVal rowHandle As Integer, ByVal fieldName As String) As Object
            Dim c As GridColumn = Columns.ColumnByFieldName(fieldName)
            If c IsNot Nothing Then Return GetRowCellValue(rowHandle, c)
            Return ListDataHelper.GetValue(ItemAt(rowHandle), _props, fieldName)
        End Function

        Public Sub SetRowCellValue(ByVal rowHandle As Integer, ByVal column As GridColumn, ByVal value As Object)
            If column Is Nothing Then Return
            If rowHandle = XtraGrid.GridControl.AutoFilterRowHandle Then
                SetAutoFilterValue(column, value)
                Return
            End If
            If rowHandle = XtraGrid.GridControl.NewItemRowHandle AndAlso _newRow Is Nothing Then AddNewRow()
            Dim item As Object = ItemAt(rowHandle)
            If item Is Nothing Then Return
            If column.UnboundType <> UnboundColumnType.Bound Then
                Dim key As Object = KeyOfItem(item)
                If Not _unbound.ContainsKey(key) Then _unbound(key) = New Dictionary(Of GridColumn, Object)
                _unbound(key)(column) = value
                RaiseEvent CustomUnboundColumnData(Me, New CustomColumnDataEventArgs(column, GetDataSourceRowIndex(rowHandle), item, False, value))
            Else
                ListDataHelper.SetValue(item, _props, column.FieldName, value)
            End If
            Dim h As Integer = HandleOfKey(KeyOfItem(item))
            RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs(h, column, value))
            Invalidate()
        End Sub

        Public Sub SetRowCellValue(ByVal rowHandle As Integer, ByVal fieldName As String, ByVal value As Object)
            Dim c As GridColumn = Columns.ColumnByFieldName(fieldName)
            If c IsNot Nothing Then
                SetRowCellValue(rowHandle, c, value)
            Else
                If rowHandle = XtraGrid.GridControl.NewItemRowHandle AndAlso _newRow Is Nothing Then AddNewRow()
                ListDataHelper.SetValue(ItemAt(rowHandle), _props, fieldName, value)
                Invalidate()
            End If
        End Sub

        Public Function GetFocusedRowCellValue(ByVal column As GridColumn) As Object
            Return GetRowCellValue(_focused, column)
        End Function
        Public Function GetFocusedRowCellValue(ByVal fieldName As String) As Object
            Return GetRowCellValue(_focused, fieldName)
        End Function
        Public Sub SetFocusedRowCellValue(ByVal column As GridColumn, ByVal value As Object)
            SetRowCellValue(_focused, column, value)
        End Sub
        Public Sub SetFocusedRowCellValue(ByVal fieldName As String, ByVal value As Object)
            SetRowCellValue(_focused, fieldName, value)
        End Sub
        Public Function GetFocusedValue() As Object
            Return GetRowCellValue(_focused, _focusedColumn)
        End Function
        Public Sub SetFocusedValue(ByVal value As Object)
            SetRowCellValue(_focused, _focusedColumn, value)
        End Sub

        Public Function GetRowCellDisplayText(ByVal rowHandle As Integer, ByVal column As GridColumn) As String
            Return ListDataHelper.DisplayText(GetRowCellValue(rowHandle, column))
        End Function
        Public Function GetRowCellDisplayText(ByVal rowHandle As Integer, ByVal fieldName As String) As String
            Return ListDataHelper.DisplayText(GetRowCellValue(rowHandle, fieldName))
        End Function
        Public Function GetFocusedRowCellDisplayText(ByVal column As GridColumn) As String
            Return GetRowCellDisplayText(_focused, column)
        End Function
        Public Function GetFocusedDisplayText() As String
            Return GetRowCellDisplayText(_focused, _focusedColumn)
        End Function

        ''' <summary>
        ''' Both methods here ignore their row and column arguments and repaint the whole grid.
        ''' DevExpress repaints only the given row or cell.
        ''' </summary>
        Public Sub RefreshRow(ByVal rowHandle As Integer)
            Invalidate()
        End Sub
        Public Sub RefreshRowCell(ByVal rowHandle As Integer, ByVal column As GridColumn)
            Invalidate()
        End Sub
#End Region

#Region "Add and delete"
        ''' <summary>Starts a new row (focused as NewItemRowHandle); it joins the source on UpdateCurrentRow.</summary>
        Public Sub AddNewRow()
            ' In this stub the new row object is created and focused without an InitNewRow event.
            ' DevExpress raises InitNewRow so that handlers can fill in default values.
            If _newRow IsNot Nothing Then CommitNewRow()
            If _list Is Nothing Then Return
            Dim obj As Object
            If TypeOf _list Is DataView Then
                obj = DirectCast(_list, DataView).Table.NewRow()
            Else
                Try
                    obj = Activator.CreateInstance(ListBindingHelper.GetListItemType(_list))
                Catch ex As Exception
                    Return
                End Try
            End If
            _newRow = obj
            ChangeFocus(XtraGrid.GridControl.NewItemRowHandle)
        End Sub

        Public Function UpdateCurrentRow() As Boolean
            ' For a data row this stub returns True straight away. DevExpress raises ValidateRow
            ' for a modified focused row and returns False when the row fails validation.
            If _focused = XtraGrid.GridControl.NewItemRowHandle Then Return CommitNewRow()
            Return True
        End Function

        Public Sub CancelUpdateCurrentRow()
            If _focused = XtraGrid.GridControl.NewItemRowHandle Then DeleteRow(_focused)
        End Sub

        Friend Function CommitNewRow() As Boolean
            Dim obj As Object = _newRow
            If obj Is Nothing Then Return True
            _newRow = Nothing
            Try
                If TypeOf obj Is DataRow Then
                    DirectCast(obj, DataRow).Table.Rows.Add(DirectCast(obj, DataRow))
                Else
                    _list.Add(obj)
                End If
            Catch ex As Exception
                _newRow = obj
                Return False
            End Try
            RebuildRows()
            Dim h As Integer = HandleOfKey(obj)
            ChangeFocus(If(h = XtraGrid.GridControl.InvalidRowHandle AndAlso _rows.Count > 0, _rows.Count - 1, h))
            Return True
        End Function

        Public Sub DeleteRow(ByVal rowHandle As Integer)
            If rowHandle = XtraGrid.GridControl.NewItemRowHandle Then
                If _newRow Is Nothing Then Return
                _selected.Remove(_newRow)
                _newRow = Nothing
                ChangeFocus(If(_rows.Count > 0, _rows.Count - 1, XtraGrid.GridControl.InvalidRowHandle))
                Invalidate()
                Return
            End If
            If Not IsDataRow(rowHandle) Then Return
            DeleteItems({ItemAt(rowHandle)})
        End Sub

        Public Sub DeleteSelectedRows()
            Dim hs() As Integer = GetSelectedRows()
            If hs.Contains(XtraGrid.GridControl.NewItemRowHandle) Then DeleteRow(XtraGrid.GridControl.NewItemRowHandle)
            DeleteItems(hs.Where(Function(h) IsDataRow(h)).Select(Function(h) ItemAt(h)).ToList())
        End Sub

        Private Sub DeleteItems(ByVal items As IList(Of Object))
            If items.Count = 0 Then Return
            Dim keep As Integer = _focused
            BeginUpdate()
            For Each item As Object In items
                Dim key As Object = KeyOfItem(item)
                _selected.Remove(key)
                _errors.Remove(key)
                _unbound.Remove(key)
                If TypeOf key Is DataRow Then
                    DirectCast(key, DataRow).Delete()
                Else
                    _list.Remove(item)
                End If
            Next
            CancelUpdate()
            RebuildRows()
            If keep >= 0 Then ChangeFocus(If(_rows.Count = 0, XtraGrid.GridControl.InvalidRowHandle, Math.Min(keep, _rows.Count - 1)))
            Invalidate()
        End Sub
#End Region

#Region "Selection"
        Public Sub SelectRow(ByVal rowHandle As Integer)
            Dim key As Object = RowKey(rowHandle)
            If key IsNot Nothing AndAlso Not _selected.Contains(key) Then _selected.Add(key)
            Invalidate()
        End Sub

        Public Sub UnselectRow(ByVal rowHandle As Integer)
            _selected.Remove(RowKey(rowHandle))
            Invalidate()
        End Sub

        Public Sub SelectAll()
            _selected.Clear()
            For h As Integer = 0 To _rows.Count - 1
                _selected.Add(RowKey(h))
            Next
            Invalidate()
        End Sub

        Public Sub ClearSelection()
            _selected.Clear()
            Invalidate()
        End Sub

        ''' <summary>Selected row handles in order; with none selected, the focused row.</summary>
        Public Function GetSelectedRows() As Integer()
            If _selected.Count > 0 Then
                Return _selected.Select(Function(k) HandleOfKey(k)).Where(Function(h) h <> XtraGrid.GridControl.InvalidRowHandle).OrderBy(Function(h) h).ToArray()
            End If
            If IsValidRowHandle(_focused) Then Return {_focused}
            Return New Integer() {}
        End Function

        Public ReadOnly Property SelectedRowsCount As Integer
            Get
                Return GetSelectedRows().Length
            End Get
        End Property

        Public Function IsRowSelected(ByVal rowHandle As Integer) As Boolean
            Return GetSelectedRows().Contains(rowHandle)
        End Function
#End Region

#Region "Column errors"
        Private Function ErrorsOf(ByVal key As Object, ByVal create As Boolean) As Dictionary(Of Object, KeyValuePair(Of String, ErrorType))
            Dim d As Dictionary(Of Object, KeyValuePair(Of String, ErrorType)) = Nothing
            If key Is Nothing Then Return Nothing
            If Not _errors.TryGetValue(key, d) AndAlso create Then
                d = New Dictionary(Of Object, KeyValuePair(Of String, ErrorType))
                _errors(key) = d
            End If
            Return d
        End Function

        ''' <summary>Sets (or with an empty text clears) the error of a cell of the focused row; column Nothing is the row's error.</summary>
        Public Sub SetColumnError(ByVal column As GridColumn, ByVal errorText As String, Optional ByVal errorType As ErrorType = ErrorType.Default)
            Dim d As Dictionary(Of Object, KeyValuePair(Of String, ErrorType)) = ErrorsOf(RowKey(_focused), True)
            If d Is Nothing Then Return
            Dim k As Object = If(column, RowErrorKey)
            If String.IsNullOrEmpty(errorText) Then d.Remove(k) Else d(k) = New KeyValuePair(Of String, ErrorType)(errorText, errorType)
            Invalidate()
        End Sub

        Friend Function CellError(ByVal rowHandle As Integer, ByVal column As GridColumn, ByRef type As ErrorType) As String
            type = ErrorType.None
            Dim item As Object = ItemAt(rowHandle)
            Dim d As Dictionary(Of Object, KeyValuePair(Of String, ErrorType)) = ErrorsOf(KeyOfItem(item), False)
            Dim kv As KeyValuePair(Of String, ErrorType)
            If d IsNot Nothing AndAlso d.TryGetValue(If(column, RowErrorKey), kv) Then
                type = kv.Value
                Return kv.Key
            End If
            Dim info As IDataErrorInfo = TryCast(item, IDataErrorInfo)
            If info IsNot Nothing AndAlso (column Is Nothing OrElse (_props IsNot Nothing AndAlso _props.Find(column.FieldName, True) IsNot Nothing)) Then
                Dim t As String = If(column Is Nothing, info.Error, info(column.FieldName))
                If Not String.IsNullOrEmpty(t) Then
                    type = ErrorType.Default
                    Return t
                End If
            End If
            Return String.Empty
        End Function

        Public Function GetColumnError(ByVal column As GridColumn) As String
            Return CellError(_focused, column, Nothing)
        End Function

        Public Function GetColumnErrorType(ByVal column As GridColumn) As ErrorType
            Dim t As ErrorType
            CellError(_focused, column, t)
            Return t
        End Function

        Public ReadOnly Property HasColumnErrors As Boolean
            Get
                If Not String.IsNullOrEmpty(CellError(_focused, Nothing, Nothing)) Then Return True
                Return Columns.Cast(Of GridColumn).Any(Function(c) Not String.IsNullOrEmpty(CellError(_focused, c, Nothing)))
            End Get
        End Property

        Public Sub ClearColumnErrors()
            Dim key As Object = RowKey(_focused)
            If key IsNot Nothing Then _errors.Remove(key)
            If TypeOf key Is DataRow Then DirectCast(key, DataRow).ClearErrors()
            Invalidate()
        End Sub
#End Region

#Region "Filter and sort"
        Public Property ActiveFilterCriteria As CriteriaOperator
            Get
                Return _filter
            End Get
            Set(ByVal value As CriteriaOperator)
                For Each c As GridColumn In Columns
                    c._autoFilter = Nothing : c._autoFilterText = Nothing
                Next
                _filter = value
                RaiseEvent ColumnFilterChanged(Me, EventArgs.Empty)
                RefreshData()
            End Set
        End Property

        Public Property ActiveFilterString As String
            Get
                Return If(_filter Is Nothing, String.Empty, _filter.ToString())
            End Get
            Set(ByVal value As String)
                ActiveFilterCriteria = CriteriaOperator.Parse(value)
            End Set
        End Property

        Public Property ActiveFilterEnabled As Boolean
            Get
                Return _filterEnabled
            End Get
            Set(ByVal value As Boolean)
                _filterEnabled = value
                RefreshData()
            End Set
        End Property

        Public Sub ClearColumnsFilter()
            ActiveFilterCriteria = Nothing
        End Sub

        ''' <summary>What typing a value into the auto-filter row does: the column's criterion joins the filter.</summary>
        Friend Sub SetAutoFilterValue(ByVal column As GridColumn, ByVal value As Object)
            Dim s As String = If(CriteriaOperator.IsNull(value), Nothing, Convert.ToString(value))
            column._autoFilterText = value
            column._autoFilter = If(String.IsNullOrEmpty(s), Nothing, CreateAutoFilterCriterionCore(column, column.OptionsFilter.AutoFilterCondition, value, s))
            _filter = CriteriaOperator.And(Columns.Cast(Of GridColumn).Select(Function(c) c._autoFilter).ToArray())
            RaiseEvent ColumnFilterChanged(Me, EventArgs.Empty)
            RefreshData()
        End Sub

        Friend Overridable Function CreateAutoFilterCriterionCore(ByVal column As GridColumn, ByVal condition As AutoFilterCondition, ByVal value As Object, ByVal strVal As String) As CriteriaOperator
            ' This base version ignores the condition and string arguments and always builds an
            ' equality criterion on the field. DevExpress builds criteria such as Like or Contains
            ' according to the column's AutoFilterCondition.
            Return New BinaryOperator(column.FieldName, value)
        End Function

        ''' <summary>The auto-filter row's cell value: the value inside the column's criterion.</summary>
        Private Function AutoFilterValue(ByVal column As GridColumn) As Object
            Dim f As CriteriaOperator = column._autoFilter
            If TypeOf f Is UnaryOperator Then f = DirectCast(f, UnaryOperator).Operand
            If TypeOf f Is FunctionOperator AndAlso DirectCast(f, FunctionOperator).Operands.Count > 1 AndAlso TypeOf DirectCast(f, FunctionOperator).Operands(1) Is OperandValue Then
                Return DirectCast(DirectCast(f, FunctionOperator).Operands(1), OperandValue).Value
            End If
            If TypeOf f Is BinaryOperator AndAlso TypeOf DirectCast(f, BinaryOperator).RightOperand Is OperandValue Then
                Return DirectCast(DirectCast(f, BinaryOperator).RightOperand, OperandValue).Value
            End If
            Return column._autoFilterText
        End Function

        Public Sub ClearSorting()
            For Each c As GridColumn In Columns
                If c.SortOrder <> ColumnSortOrder.None Then c.SortOrder = ColumnSortOrder.None
            Next
            RefreshData()
        End Sub
#End Region

#Region "Layout and export"
        Friend Overrides Function SaveLayoutCore() As XElement
            Dim x As XElement = MyBase.SaveLayoutCore()
            x.Add(New XAttribute("ActiveFilterString", ActiveFilterString))
            For Each c As GridColumn In Columns
                x.Add(New XElement("Column", New XAttribute("Name", c.Name), New XAttribute("FieldName", c.FieldName), New XAttribute("Caption", c.Caption),
                                   New XAttribute("Visible", c.Visible), New XAttribute("VisibleIndex", c.VisibleIndex), New XAttribute("Width", c.Width),
                                   New XAttribute("SortOrder", c.SortOrder.ToString()), New XAttribute("SortIndex", c.SortIndex)))
            Next
            Return x
        End Function

        Friend Overrides Sub RestoreLayoutCore(ByVal x As XElement)
            BeginUpdate()
            Try
                Dim shown As New List(Of KeyValuePair(Of Integer, GridColumn))
                For Each e As XElement In x.Elements("Column")
                    Dim n As String = CStr(e.Attribute("Name")), f As String = CStr(e.Attribute("FieldName"))
                    Dim c As GridColumn = If(String.IsNullOrEmpty(n), Nothing, Columns.ColumnByName(n))
                    If c Is Nothing Then c = Columns.ColumnByFieldName(f)
                    If c Is Nothing Then Continue For
                    If e.Attribute("Caption") IsNot Nothing Then c.Caption = CStr(e.Attribute("Caption"))
                    If e.Attribute("Width") IsNot Nothing Then c.Width = CInt(e.Attribute("Width"))
                    If e.Attribute("SortOrder") IsNot Nothing Then
                        c.SortOrder = DirectCast([Enum].Parse(GetType(ColumnSortOrder), CStr(e.Attribute("SortOrder"))), ColumnSortOrder)
                        c.SortIndex = CInt(e.Attribute("SortIndex"))
                    End If
                    c.Visible = False
                    If CBool(e.Attribute("Visible")) Then shown.Add(New KeyValuePair(Of Integer, GridColumn)(CInt(e.Attribute("VisibleIndex")), c))
                Next
                For Each kv As KeyValuePair(Of Integer, GridColumn) In shown.OrderBy(Function(k) k.Key)
                    kv.Value.VisibleIndex = kv.Key
                Next
                If x.Attribute("ActiveFilterString") IsNot Nothing Then ActiveFilterString = CStr(x.Attribute("ActiveFilterString"))
            Finally
                EndUpdate()
            End Try
        End Sub

        Friend Overrides Function ExportHeaders() As List(Of String)
            Return _visibleColumns.Select(Function(c) c.GetCaption()).ToList()
        End Function

        Friend Overrides Function ExportRows() As List(Of String())
            Dim l As New List(Of String())
            For h As Integer = 0 To RowCount - 1
                Dim hh As Integer = h
                l.Add(_visibleColumns.Select(Function(c) GetRowCellDisplayText(hh, c)).ToArray())
            Next
            Return l
        End Function
#End Region

        Friend Sub RaiseShownEditor()
            RaiseEvent ShownEditor(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace

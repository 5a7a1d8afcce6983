' Stand-in for DevExpress.XtraGrid.Columns: GridColumn (field, caption, visibility and order, width, editor, options, unbound type, sort) and its collection.
Imports DevExpress.Data
Imports DevExpress.Data.Filtering
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid.Columns
    Public Class OptionsColumn
        Public Property AllowEdit As Boolean = True
        Public Property AllowFocus As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property ShowCaption As Boolean = True
        Public Property AllowSort As DevExpress.Utils.DefaultBoolean = DevExpress.Utils.DefaultBoolean.Default
        Public Property AllowSize As Boolean = True
        Public Property AllowMove As Boolean = True
        Public Property FixedWidth As Boolean
    End Class

    Public Class OptionsColumnFilter
        Public Property AllowFilter As Boolean = True
        Public Property AllowAutoFilter As Boolean = True
        Public Property AutoFilterCondition As AutoFilterCondition = AutoFilterCondition.Default
    End Class

    Public Class GridColumn
        Inherits Component

        Friend _view As ColumnView
        Private _visible As Boolean
        Private _visIndex As Integer = -1
        Private _sortOrder As ColumnSortOrder = ColumnSortOrder.None
        Private _fieldName As String = String.Empty
        Friend _autoFilter As CriteriaOperator
        Friend _autoFilterText As Object

        Public Property Name As String = String.Empty
        Public Property Caption As String = String.Empty
        Public Property Width As Integer = 75
        Public Property Tag As Object
        Public Property ColumnEdit As DevExpress.XtraEditors.Repository.RepositoryItem
        Public Property UnboundType As UnboundColumnType = UnboundColumnType.Bound
        Public Property SortIndex As Integer = -1
        Public Property GroupIndex As Integer = -1
        Public ReadOnly Property OptionsColumn As New OptionsColumn
        Public ReadOnly Property OptionsFilter As New OptionsColumnFilter

        Public ReadOnly Property View As ColumnView
            Get
                Return _view
            End Get
        End Property

        Public Property FieldName As String
            Get
                Return _fieldName
            End Get
            Set(ByVal value As String)
                _fieldName = If(value, String.Empty)
                If _view IsNot Nothing Then _view.LayoutChanged()
            End Set
        End Property

        ''' <summary>Caption shown in the header and exports: Caption, else the field name.</summary>
        Public Function GetCaption() As String
            Return If(String.IsNullOrEmpty(Caption), FieldName, Caption)
        End Function

        Public ReadOnly Property AbsoluteIndex As Integer
            Get
                Return If(_view Is Nothing, -1, _view.Columns.IndexOf(Me))
            End Get
        End Property

        Public ReadOnly Property ColumnType As Type
            Get
                Select Case UnboundType
                    Case UnboundColumnType.Boolean : Return GetType(Boolean)
                    Case UnboundColumnType.DateTime : Return GetType(Date)
                    Case UnboundColumnType.Decimal : Return GetType(Decimal)
                    Case UnboundColumnType.Integer : Return GetType(Integer)
                    Case UnboundColumnType.String : Return GetType(String)
                    Case UnboundColumnType.Object : Return GetType(Object)
                End Select
                If _view Is Nothing Then Return GetType(Object)
                Return _view.GetFieldType(FieldName)
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                If _view Is Nothing Then Return _visible
                Return _view._visibleColumns.Contains(Me)
            End Get
            Set(ByVal value As Boolean)
                If _view Is Nothing Then
                    _visible = value
                    If Not value Then _visIndex = -1
                    Return
                End If
                If value = Visible Then Return
                If value Then _view._visibleColumns.Add(Me) Else _view._visibleColumns.Remove(Me)
                _view.LayoutChanged()
            End Set
        End Property

        Public Property VisibleIndex As Integer
            Get
                If _view Is Nothing Then Return If(_visible, _visIndex, -1)
                Return _view._visibleColumns.IndexOf(Me)
            End Get
            Set(ByVal value As Integer)
                If _view Is Nothing Then
                    _visIndex = value
                    _visible = value >= 0
                    Return
                End If
                Dim l As List(Of GridColumn) = _view._visibleColumns
                l.Remove(Me)
                If value >= 0 Then l.Insert(Math.Min(value, l.Count), Me)
                _view.LayoutChanged()
            End Set
        End Property

        ''' <summary>Applies visibility set before the column joined a view.</summary>
        Friend Sub Attach(ByVal view As ColumnView)
            _view = view
            If _visible AndAlso Not view._visibleColumns.Contains(Me) Then
                view._visibleColumns.Insert(If(_visIndex < 0, view._visibleColumns.Count, Math.Min(_visIndex, view._visibleColumns.Count)), Me)
            End If
        End Sub

        Friend Sub Detach()
            If _view Is Nothing Then Return
            _visible = Visible
            _visIndex = VisibleIndex
            _view._visibleColumns.Remove(Me)
            _view = Nothing
        End Sub

        Public Property SortOrder As ColumnSortOrder
            Get
                Return _sortOrder
            End Get
            Set(ByVal value As ColumnSortOrder)
                _sortOrder = value
                If value = ColumnSortOrder.None Then
                    SortIndex = -1
                ElseIf SortIndex < 0 AndAlso _view IsNot Nothing Then
                    SortIndex = _view.Columns.Cast(Of GridColumn).Count(Function(c) c IsNot Me AndAlso c.SortIndex >= 0)
                End If
                If _view IsNot Nothing Then _view.RefreshData()
            End Set
        End Property

        ''' <summary>Sets the width to fit the caption and the visible rows' texts.</summary>
        Public Sub BestFit()
            ' This stub sets the width from SystemFonts.DefaultFont, measuring the caption and at
            ' most the first 1000 rows' display texts and adding 10 pixels. DevExpress measures
            ' with the view's own appearance fonts and cell painting, so widths fitted here can
            ' differ from the ones the real grid gives.
            If _view Is Nothing Then Return
            Using f As Font = New Font(SystemFonts.DefaultFont, FontStyle.Regular)
                Dim w As Integer = TextRenderer.MeasureText(GetCaption(), f).Width
                For r As Integer = 0 To Math.Min(_view.RowCount, 1000) - 1
                    w = Math.Max(w, TextRenderer.MeasureText(_view.GetRowCellDisplayText(r, Me), f).Width)
                Next
                Width = w + 10
            End Using
            _view.LayoutChanged()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso _view IsNot Nothing Then _view.Columns.Remove(Me)
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Function ToString() As String
            Return GetCaption()
        End Function
    End Class

    Public Class GridColumnCollection
        Implements IEnumerable

        Private ReadOnly _list As New List(Of GridColumn)
        Private ReadOnly _view As ColumnView

        Public Sub New(ByVal view As ColumnView)
            _view = view
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As GridColumn
            Get
                Return _list(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal fieldName As String) As GridColumn
            Get
                Return ColumnByFieldName(fieldName)
            End Get
        End Property

        Public Function Add() As GridColumn
            Dim c As New GridColumn
            Add(c)
            Return c
        End Function

        Public Sub Add(ByVal column As GridColumn)
            If column Is Nothing OrElse _list.Contains(column) Then Return
            If column._view IsNot Nothing Then column._view.Columns.Remove(column)
            _list.Add(column)
            column.Attach(_view)
            _view.LayoutChanged()
        End Sub

        Public Sub AddRange(ByVal columns() As GridColumn)
            For Each c As GridColumn In columns
                Add(c)
            Next
        End Sub

        Public Function AddField(ByVal fieldName As String) As GridColumn
            Dim c As New GridColumn With {.FieldName = fieldName, .Name = "col" & fieldName}
            Add(c)
            Return c
        End Function

        Public Function AddVisible(ByVal fieldName As String, Optional ByVal caption As String = Nothing) As GridColumn
            Dim c As GridColumn = AddField(fieldName)
            If caption IsNot Nothing Then c.Caption = caption
            c.Visible = True
            Return c
        End Function

        Public Sub Remove(ByVal column As GridColumn)
            If Not _list.Remove(column) Then Return
            column.Detach()
            _view.LayoutChanged()
        End Sub

        Public Sub Clear()
            For Each c As GridColumn In _list.ToArray()
                Remove(c)
            Next
        End Sub

        Public Function IndexOf(ByVal column As GridColumn) As Integer
            Return _list.IndexOf(column)
        End Function

        Public Function Contains(ByVal column As GridColumn) As Boolean
            Return _list.Contains(column)
        End Function

        Public Function ColumnByFieldName(ByVal fieldName As String) As GridColumn
            Return _list.FirstOrDefault(Function(c) String.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function ColumnByName(ByVal name As String) As GridColumn
            Return _list.FirstOrDefault(Function(c) c.Name = name)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToArray().GetEnumerator()
        End Function
    End Class
End Namespace

' Stand-in for DevExpress.XtraGrid: GridControl (a Control that holds the DataSource and paints its MainView) and DevExpress.XtraGrid.Registrator (view registration).
Imports DevExpress.XtraGrid.Registrator
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid
    Public Class ViewOperationEventArgs
        Inherits EventArgs
        Public ReadOnly Property View As BaseView
        Public Sub New(ByVal view As BaseView)
            Me.View = view
        End Sub
    End Class

    Public Class BaseViewCollection
        Inherits System.Collections.ObjectModel.Collection(Of BaseView)

        Public Sub AddRange(ByVal views() As BaseView)
            For Each v As BaseView In views
                If Not Contains(v) Then Add(v)
            Next
        End Sub
    End Class

    Public Class GridControl
        Inherits Control
        Implements ISupportInitialize

        Public Const InvalidRowHandle As Integer = Integer.MinValue
        Public Const NewItemRowHandle As Integer = -2147483647
        Public Const AutoFilterRowHandle As Integer = -2147483646

        Private _dataSource As Object
        Private _dataMember As String = String.Empty
        Friend _mainView As BaseView
        Private _available As InfoCollection
        Private ReadOnly _registered As New List(Of BaseView)

        Public ReadOnly Property ViewCollection As New BaseViewCollection
        Public ReadOnly Property RepositoryItems As New DevExpress.XtraEditors.Repository.RepositoryItemCollection
        ''' <summary>
        ''' UseEmbeddedNavigator and ShowOnlyPredefinedDetails are only stored in this stub. OnPaint
        ''' draws just the main view, so no navigator bar appears, unlike DevExpress, which shows
        ''' one along the grid's bottom edge when UseEmbeddedNavigator is True.
        ''' </summary>
        Public Property UseEmbeddedNavigator As Boolean
        Public Property ShowOnlyPredefinedDetails As Boolean

        Public Event ProcessGridKey As KeyEventHandler
        Public Event ViewRegistered(ByVal sender As Object, ByVal e As ViewOperationEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            TabStop = True
        End Sub

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(ByVal value As Object)
                _dataSource = value
                MainView.BindData()
            End Set
        End Property

        Public Property DataMember As String
            Get
                Return _dataMember
            End Get
            Set(ByVal value As String)
                _dataMember = If(value, String.Empty)
                If _mainView IsNot Nothing Then _mainView.BindData()
            End Set
        End Property

        ''' <summary>The view shown; created through CreateDefaultView when first needed.</summary>
        Public Property MainView As BaseView
            Get
                If _mainView Is Nothing Then SetMainView(CreateDefaultView())
                Return _mainView
            End Get
            Set(ByVal value As BaseView)
                SetMainView(value)
            End Set
        End Property

        Private Sub SetMainView(ByVal value As BaseView)
            If value Is _mainView Then Return
            _mainView = value
            If value IsNot Nothing Then
                If Not ViewCollection.Contains(value) Then ViewCollection.Add(value)
                value._grid = Me
                value.BindData()
                If IsHandleCreated Then RegisterView(value)
            End If
            Invalidate()
        End Sub

        ''' <summary>
        ''' FocusedView always returns MainView in this stub, while in DevExpress it returns
        ''' whichever view holds focus, which can be a detail view in a master-detail grid.
        ''' </summary>
        Public ReadOnly Property FocusedView As BaseView
            Get
                Return MainView
            End Get
        End Property

        Public ReadOnly Property DefaultView As BaseView
            Get
                Return MainView
            End Get
        End Property

        Public ReadOnly Property AvailableViews As InfoCollection
            Get
                If _available Is Nothing Then
                    _available = New InfoCollection
                    RegisterAvailableViewsCore(_available)
                End If
                Return _available
            End Get
        End Property

        Protected Overridable Sub RegisterAvailableViewsCore(ByVal collection As InfoCollection)
            collection.Add(New GridInfoRegistrator())
        End Sub

        Protected Overridable Function CreateDefaultView() As BaseView
            Return CreateView("GridView")
        End Function

        Public Function CreateView(ByVal name As String) As BaseView
            Dim r As BaseInfoRegistrator = AvailableViews.FirstOrDefault(Function(i) i.ViewName = name)
            If r Is Nothing Then Throw New ArgumentException("View '" & name & "' is not registered.")
            Return r.CreateView(Me)
        End Function

        Private Sub RegisterView(ByVal view As BaseView)
            If _registered.Contains(view) Then Return
            _registered.Add(view)
            RaiseEvent ViewRegistered(Me, New ViewOperationEventArgs(view))
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            RegisterView(MainView)
        End Sub

        Public Sub BeginUpdate()
            MainView.BeginUpdate()
        End Sub

        Public Sub EndUpdate()
            MainView.EndUpdate()
        End Sub

        Public Sub RefreshDataSource()
            MainView.RefreshData()
        End Sub

        ''' <summary>
        ''' ForceInitialize does nothing in this stub; in DevExpress it makes the grid finish its
        ''' pending initialization, creating its views and binding data before the control is shown.
        ''' </summary>
        Public Sub ForceInitialize()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Sub ExportToText(ByVal filePath As String)
            MainView.ExportToText(filePath)
        End Sub
        Public Sub ExportToXls(ByVal filePath As String)
            MainView.ExportToXls(filePath)
        End Sub
        Public Sub ExportToXlsx(ByVal filePath As String)
            MainView.ExportToXlsx(filePath)
        End Sub
        Public Sub ExportToPdf(ByVal filePath As String)
            MainView.ExportToPdf(filePath)
        End Sub
        Public Sub ExportToRtf(ByVal filePath As String)
            MainView.ExportToRtf(filePath)
        End Sub
        Public Sub ExportToDocx(ByVal filePath As String)
            MainView.ExportToDocx(filePath)
        End Sub
        Public Sub ExportToCsv(ByVal filePath As String)
            MainView.ExportToCsv(filePath)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If _mainView IsNot Nothing AndAlso Not _mainView.IsLockUpdate Then _mainView.Draw(e.Graphics, ClientRectangle) Else e.Graphics.Clear(SystemColors.Window)
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        ''' <summary>Key order: the control's KeyDown, the view's KeyDown, ProcessGridKey, then navigation and Ctrl+C.</summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse _mainView Is Nothing Then Return
            _mainView.RaiseKeyDown(e)
            If e.Handled Then Return
            RaiseEvent ProcessGridKey(Me, e)
            If Not e.Handled Then _mainView.ProcessKey(e)
        End Sub

        Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            If _mainView IsNot Nothing Then _mainView.RaiseKeyUp(e)
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If _mainView Is Nothing Then Return
            _mainView.RaiseKeyPress(e)
            If Not e.Handled Then _mainView.ProcessKey(e)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If CanFocus Then Focus()
            If _mainView IsNot Nothing Then _mainView.HandleMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If _mainView IsNot Nothing Then _mainView.HandleMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If _mainView IsNot Nothing Then _mainView.HandleMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If _mainView IsNot Nothing Then _mainView.HandleMouseWheel(e)
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            If _mainView IsNot Nothing Then _mainView.HandleClick()
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            If _mainView IsNot Nothing Then _mainView.HandleDoubleClick()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Registrator
    Public MustInherit Class BaseInfoRegistrator
        Public MustOverride ReadOnly Property ViewName As String
        Public MustOverride Function CreateView(ByVal grid As GridControl) As BaseView
    End Class

    Public Class GridInfoRegistrator
        Inherits BaseInfoRegistrator

        Public Overrides ReadOnly Property ViewName As String
            Get
                Return "GridView"
            End Get
        End Property

        Public Overrides Function CreateView(ByVal grid As GridControl) As BaseView
            Return New DevExpress.XtraGrid.Views.Grid.GridView(grid)
        End Function
    End Class

    Public Class InfoCollection
        Inherits System.Collections.ObjectModel.Collection(Of BaseInfoRegistrator)
    End Class
End Namespace

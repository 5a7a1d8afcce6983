' Stand-in for DevExpress.Utils.Menu (DXMenuItem, DXSubMenuItem, DXMenuCheckItem, DXPopupMenu) and DevExpress.XtraGrid.Menu (GridViewMenu); popups show as a ContextMenuStrip.
Namespace DevExpress.Utils.Menu
    Public Class DXMenuItemImageOptions
        Public Property SvgImage As DevExpress.Utils.Svg.SvgImage
        Public Property Image As Image
    End Class

    Public Class DXMenuItem
        Public Property Caption As String = String.Empty
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public Property BeginGroup As Boolean
        Public Property Tag As Object
        Public Property Image As Image
        Public Property LargeImage As Image
        Public ReadOnly Property ImageOptions As New DXMenuItemImageOptions
        Public Event Click As EventHandler

        Public Sub New()
        End Sub
        Public Sub New(ByVal caption As String)
            Me.Caption = caption
        End Sub
        Public Sub New(ByVal caption As String, ByVal click As EventHandler, Optional ByVal image As Image = Nothing)
            Me.Caption = caption
            Me.Image = image
            If click IsNot Nothing Then AddHandler Me.Click, click
        End Sub

        ''' <summary>Runs the item's Click handlers, as a click on it does.</summary>
        Public Sub GenerateClickEvent()
            OnClick()
        End Sub

        Protected Overridable Sub OnClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        Friend Overridable Function ToToolStripItem() As ToolStripMenuItem
            ' Only Image, or failing that ImageOptions.Image, reaches the ToolStripMenuItem.
            ' ImageOptions.SvgImage and LargeImage are never drawn in this stub, whereas
            ' DevExpress menus also render an item's SVG image.
            Dim t As New ToolStripMenuItem(Caption, If(Image, ImageOptions.Image)) With {.Enabled = Enabled, .Tag = Me}
            AddHandler t.Click, Sub() GenerateClickEvent()
            Return t
        End Function

        Public Overrides Function ToString() As String
            Return Caption
        End Function
    End Class

    Public Class DXMenuCheckItem
        Inherits DXMenuItem
        Private _checked As Boolean
        Public Event CheckedChanged As EventHandler

        Public Sub New()
        End Sub
        Public Sub New(ByVal caption As String, Optional ByVal check As Boolean = False)
            MyBase.New(caption)
            _checked = check
        End Sub

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(ByVal value As Boolean)
                If _checked = value Then Return
                _checked = value
                RaiseEvent CheckedChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnClick()
            Checked = Not Checked
            MyBase.OnClick()
        End Sub

        Friend Overrides Function ToToolStripItem() As ToolStripMenuItem
            Dim t As ToolStripMenuItem = MyBase.ToToolStripItem()
            t.Checked = Checked
            Return t
        End Function
    End Class

    Public Class DXMenuItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of DXMenuItem)

        Public Sub AddRange(ByVal items As IEnumerable(Of DXMenuItem))
            For Each i As DXMenuItem In items
                Add(i)
            Next
        End Sub
    End Class

    Public Class DXSubMenuItem
        Inherits DXMenuItem
        Public ReadOnly Property Items As New DXMenuItemCollection
        Public Event BeforePopup As EventHandler
        Public Event CloseUp As EventHandler

        Public Sub New()
        End Sub
        Public Sub New(ByVal caption As String)
            MyBase.New(caption)
        End Sub

        Public Sub RaiseBeforePopup()
            RaiseEvent BeforePopup(Me, EventArgs.Empty)
        End Sub

        Friend Sub FillItems(ByVal target As ToolStripItemCollection)
            For Each i As DXMenuItem In Items
                If Not i.Visible Then Continue For
                If i.BeginGroup AndAlso target.Count > 0 Then target.Add(New ToolStripSeparator)
                target.Add(i.ToToolStripItem())
            Next
        End Sub

        Friend Overrides Function ToToolStripItem() As ToolStripMenuItem
            Dim t As ToolStripMenuItem = MyBase.ToToolStripItem()
            t.DropDownItems.Add(New ToolStripSeparator)
            AddHandler t.DropDownOpening, Sub()
                                              RaiseBeforePopup()
                                              t.DropDownItems.Clear()
                                              FillItems(t.DropDownItems)
                                          End Sub
            AddHandler t.DropDownClosed, Sub() RaiseEvent CloseUp(Me, EventArgs.Empty)
            Return t
        End Function
    End Class

    Public Class DXPopupMenu
        Inherits DXSubMenuItem

        Public Sub New()
        End Sub

        ''' <summary>Shows the menu at a point of the control's client area.</summary>
        Public Sub ShowPopup(ByVal control As Control, ByVal pt As Point)
            RaiseBeforePopup()
            Dim cms As New ContextMenuStrip
            FillItems(cms.Items)
            If cms.Items.Count = 0 Then Return
            ' Closing this popup only disposes the strip and never raises CloseUp for the
            ' top-level menu, unlike DevExpress, which raises CloseUp when a popup menu closes.
            AddHandler cms.Closed, Sub() cms.BeginInvoke(New MethodInvoker(AddressOf cms.Dispose))
            cms.Show(control, pt)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Menu
    Public Class GridViewMenu
        Inherits DevExpress.Utils.Menu.DXPopupMenu
        Public ReadOnly Property View As DevExpress.XtraGrid.Views.Grid.GridView

        Public Sub New(ByVal view As DevExpress.XtraGrid.Views.Grid.GridView)
            Me.View = view
        End Sub
    End Class
End Namespace

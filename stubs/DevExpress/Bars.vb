' Stand-in for DevExpress.XtraBars (bar items, sub menus, controller), XtraBars.Alerter (alert windows) and XtraBars.Navigation (TabPane on TabControl).

Namespace DevExpress.XtraBars

    Public Class ItemClickEventArgs
        Inherits EventArgs
        Public Sub New(item As BarItem, link As BarItemLink)
            Me.Item = item : Me.Link = link
        End Sub
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Link As BarItemLink
    End Class
    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    ''' <summary>A bar or menu command; PerformClick raises ItemClick when it is enabled.</summary>
    Public Class BarItem
        Inherits Component
        Public Event ItemClick As ItemClickEventHandler
        Public Property Caption As String = String.Empty
        Public Property Id As Integer = -1
        Public Property Enabled As Boolean = True
        Public Sub PerformClick()
            If Enabled Then RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me, Nothing))
        End Sub
    End Class

    Public Class BarButtonItem
        Inherits BarItem
    End Class

    Public Class BarItemLink
        Friend Sub New(item As BarItem)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property ItemId As Integer
            Get
                Return Item.Id
            End Get
        End Property
    End Class

    Public Class BarItemLinkCollection
        Inherits System.Collections.ObjectModel.Collection(Of BarItemLink)
        Public Overloads Function Add(item As BarItem) As BarItemLink
            Dim l As New BarItemLink(item)
            MyBase.Add(l)
            Return l
        End Function
    End Class

    ''' <summary>A sub menu holding item links; Popup is raised by ShowPopup (when the menu opens).</summary>
    Public Class BarSubItem
        Inherits BarItem
        Public Event Popup As EventHandler
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection
        Public Sub ShowPopup()
            RaiseEvent Popup(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>
    ''' Empty here, so it holds no look-and-feel settings and changes no bar, unlike DevExpress,
    ''' where this component supplies those settings to the bars and dock panels it controls.
    ''' </summary>
    Public Class DefaultBarAndDockingController
        Inherits Component
    End Class

End Namespace

Namespace DevExpress.XtraBars.Alerter

    Public Class AlertButton
        Public Property Name As String
        Public Property Hint As String
        Public Property Image As Image
    End Class

    Public Class AlertButtonCollection
        Inherits System.Collections.ObjectModel.Collection(Of AlertButton)
    End Class

    Public Class AlertInfo
        Public Sub New(caption As String, text As String)
            Me.Caption = caption : Me.Text = text
        End Sub
        Public Property Caption As String
        Public Property Text As String
    End Class

    Public Class AlertButtonClickEventArgs
        Inherits EventArgs
        Public Sub New(button As AlertButton, info As AlertInfo, form As Form)
            Me.Button = button : Me.Info = info : AlertForm = form
        End Sub
        Public ReadOnly Property Button As AlertButton
        Public ReadOnly Property Info As AlertInfo
        ''' <summary>
        ''' Typed as a plain Form here, namely the window built by AlertControl.Show, where
        ''' DevExpress gives its own alert form type.
        ''' </summary>
        Public ReadOnly Property AlertForm As Form
    End Class
    Public Delegate Sub AlertButtonClickEventHandler(sender As Object, e As AlertButtonClickEventArgs)

    Public Class AlertFormClosingEventArgs
        Inherits EventArgs
        Public Sub New(info As AlertInfo, form As Form, reason As CloseReason)
            Me.Info = info : AlertForm = form : CloseReason = reason
        End Sub
        Public ReadOnly Property Info As AlertInfo
        Public ReadOnly Property AlertForm As Form
        Public ReadOnly Property CloseReason As CloseReason
    End Class
    Public Delegate Sub AlertFormClosingEventHandler(sender As Object, e As AlertFormClosingEventArgs)

    ''' <summary>
    ''' Shows a small topmost window (caption, text, one button per AlertButton, close button) at the
    ''' bottom right of the screen for AutoFormDelay ms; raises ButtonClick and FormClosing.
    ''' </summary>
    Public Class AlertControl
        Inherits Component
        Private ReadOnly acikFormlar As New List(Of Form)
        Public Event ButtonClick As AlertButtonClickEventHandler
        Public Event FormClosing As AlertFormClosingEventHandler
        Public ReadOnly Property Buttons As New AlertButtonCollection
        Public Property AutoFormDelay As Integer = 7000

        Public Sub Show(owner As Form, caption As String, text As String)
            Show(owner, New AlertInfo(caption, text))
        End Sub
        Public Sub Show(owner As Form, info As AlertInfo)
            Dim f As New Form With {.FormBorderStyle = FormBorderStyle.FixedToolWindow, .ShowInTaskbar = False, .TopMost = True,
                                    .StartPosition = FormStartPosition.Manual, .Size = New Size(320, 130), .Text = info.Caption}
            Dim alan = Screen.PrimaryScreen.WorkingArea
            f.Location = New Point(alan.Right - f.Width - 10, alan.Bottom - f.Height - 10 - acikFormlar.Count * (f.Height + 5))
            Dim lblBaslik As New Label With {.Text = info.Caption, .Dock = DockStyle.Top, .Height = 24, .Font = New Font(f.Font, FontStyle.Bold)}
            Dim lblMetin As New Label With {.Text = info.Text, .Dock = DockStyle.Fill}
            Dim serit As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32}
            For Each ab In Buttons
                Dim b = ab
                ' An alert button shows its Hint (or its Name) as button text beside its image,
                ' while DevExpress draws alert buttons as small image buttons with the hint as a
                ' tooltip.
                Dim btn As New Button With {.Text = If(b.Hint, b.Name), .Image = b.Image, .AutoSize = True, .Tag = b}
                AddHandler btn.Click, Sub() RaiseEvent ButtonClick(Me, New AlertButtonClickEventArgs(b, info, f))
                serit.Controls.Add(btn)
            Next
            Dim kapat As New Button With {.Text = "×", .Width = 30}
            AddHandler kapat.Click, Sub() f.Close()
            serit.Controls.Add(kapat)
            f.Controls.AddRange(New Control() {lblMetin, serit, lblBaslik})
            Dim zaman As New Timer With {.Interval = Math.Max(1, AutoFormDelay)}
            AddHandler zaman.Tick, Sub()
                                       zaman.Stop()
                                       f.Close()
                                   End Sub
            AddHandler f.FormClosing, Sub(s, e)
                                          zaman.Dispose()
                                          acikFormlar.Remove(f)
                                          RaiseEvent FormClosing(Me, New AlertFormClosingEventArgs(info, f, e.CloseReason))
                                      End Sub
            acikFormlar.Add(f)
            If owner IsNot Nothing AndAlso owner.Visible Then f.Show(owner) Else f.Show()
            zaman.Start()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                For Each f In acikFormlar.ToList() : f.Close() : Next
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraBars.Navigation

    ''' <summary>A TabPage of a TabPane; PageVisible takes it out of the tabs or puts it back in its place.</summary>
    Public Class NavigationPageBase
        Inherits TabPage
        Private _gorunur As Boolean = True
        Friend Sahip As TabPane
        Public Property Caption As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
        Public Property PageVisible As Boolean
            Get
                Return _gorunur
            End Get
            Set(value As Boolean)
                _gorunur = value
                If Sahip Is Nothing Then Return
                If value AndAlso Not Sahip.Pages.Contains(Me) AndAlso Not Sahip.TabPages.Contains(Me) Then Sahip.TabPages.Add(Me)
                Sahip.Esitle()
            End Set
        End Property
        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            If TypeOf Parent Is TabPane Then Sahip = CType(Parent, TabPane)
        End Sub
    End Class

    Public Class TabNavigationPage
        Inherits NavigationPageBase
    End Class

    Public Class NavigationPageCollection
        Inherits System.Collections.ObjectModel.Collection(Of NavigationPageBase)
        Private ReadOnly pane As TabPane
        Friend Sub New(pane As TabPane)
            Me.pane = pane
        End Sub
        Public Sub AddRange(pages As NavigationPageBase())
            For Each p In pages : MyBase.InsertItem(Count, p) : p.Sahip = pane : Next
            pane.Esitle()
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As NavigationPageBase)
            MyBase.InsertItem(index, item) : item.Sahip = pane : pane.Esitle()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            Dim p = Me(index)
            MyBase.RemoveItem(index)
            pane.TabPages.Remove(p)
        End Sub
    End Class

    ''' <summary>A TabControl whose tabs are the visible Pages, in the order of Pages.</summary>
    Public Class TabPane
        Inherits TabControl
        Implements ISupportInitialize
        ''' <summary>
        ''' TabPane derives from TabControl here, so its tabs are standard Windows Forms tabs and
        ''' any TabPage in TabPages shows as one, whereas DevExpress's TabPane is a control of its
        ''' own with a header of page buttons.
        ''' </summary>
        Public Sub New()
            Pages = New NavigationPageCollection(Me)
        End Sub
        Public ReadOnly Property Pages As NavigationPageCollection
        Public Property RegularSize As Size
        Public Property SelectedPage As NavigationPageBase
            Get
                Return TryCast(SelectedTab, NavigationPageBase)
            End Get
            Set(value As NavigationPageBase)
                If value IsNot Nothing AndAlso TabPages.Contains(value) Then SelectedTab = value
            End Set
        End Property

        ''' <summary>Puts the visible pages in Pages order first; hidden ones are removed.</summary>
        Friend Sub Esitle()
            Dim hedef As New List(Of TabPage)
            For Each p In Pages
                If p.PageVisible Then hedef.Add(p)
            Next
            For Each tp In TabPages.Cast(Of TabPage)().ToList()
                Dim np = TryCast(tp, NavigationPageBase)
                If np IsNot Nothing AndAlso Not np.PageVisible Then TabPages.Remove(tp)
            Next
            For Each tp In TabPages.Cast(Of TabPage)()
                If Not hedef.Contains(tp) Then hedef.Add(tp)
            Next
            For i = 0 To hedef.Count - 1
                If i < TabPages.Count AndAlso TabPages(i) Is hedef(i) Then Continue For
                If TabPages.Contains(hedef(i)) Then TabPages.Remove(hedef(i))
                TabPages.Insert(i, hedef(i))
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

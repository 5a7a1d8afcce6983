' Stand-in for DevExpress.XtraBars.Docking2010 (WindowsUIButtonPanel and its buttons) and the flyout dialog (Views.WindowsUI, Customization), on Windows Forms.

Namespace DevExpress.XtraBars.Docking2010

    Public Interface IButton
        Inherits DevExpress.XtraEditors.ButtonPanel.IBaseButton
    End Interface

    Public Enum ButtonStyle
        PushButton = 0
        CheckButton = 1
    End Enum

    Public Class WindowsUIButtonImageOptions
        Inherits DevExpress.Utils.ImageOptions
    End Class

    Public Class WindowsUIButton
        Inherits DevExpress.XtraEditors.ButtonPanel.BaseButton
        Public Sub New()
            ImageOptionsCore = New WindowsUIButtonImageOptions()
        End Sub
        ''' <summary>
        ''' superTip and isLeft are ignored here: no super tooltip is kept and no button is ever put
        ''' on the left side, unlike DevExpress, which shows the super tip and places isLeft buttons
        ''' at the panel's left.
        ''' </summary>
        Public Sub New(caption As String, useCaption As Boolean, imageOptions As WindowsUIButtonImageOptions, style As ButtonStyle, toolTip As String,
                       visibleIndex As Integer, enabled As Boolean, superTip As Object, useImage As Boolean, checked As Boolean, visible As Boolean,
                       tag As Object, groupIndex As Integer, isLeft As Boolean)
            ImageOptionsCore = If(imageOptions, New WindowsUIButtonImageOptions())
            Me.Caption = caption : Me.UseCaption = useCaption : Me.Style = style : Me.ToolTip = toolTip
            Me.VisibleIndex = visibleIndex : Me.Enabled = enabled : Me.UseImage = useImage
            Me.Checked = checked : Me.Visible = visible : Me.Tag = tag
        End Sub
        Public ReadOnly Property ImageOptions As WindowsUIButtonImageOptions
            Get
                Return CType(ImageOptionsCore, WindowsUIButtonImageOptions)
            End Get
        End Property
    End Class

    Public Class WindowsUISeparator
        Inherits DevExpress.XtraEditors.ButtonPanel.BaseButton
    End Class

    Public Class ButtonEventArgs
        Inherits EventArgs
        Public Sub New(button As IButton)
            Me.Button = button
        End Sub
        Public ReadOnly Property Button As IButton
    End Class
    Public Delegate Sub ButtonEventHandler(sender As Object, e As ButtonEventArgs)

    Public Class WindowsUIButtonCollection
        Inherits System.Collections.ObjectModel.Collection(Of DevExpress.XtraEditors.ButtonPanel.IBaseButton)
        Private ReadOnly panel As WindowsUIButtonPanel
        Friend Sub New(panel As WindowsUIButtonPanel)
            Me.panel = panel
        End Sub
        Public Sub AddRange(buttons As DevExpress.XtraEditors.ButtonPanel.IBaseButton())
            For Each b In buttons : MyBase.InsertItem(Count, b) : Next
            panel.Yenile()
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As DevExpress.XtraEditors.ButtonPanel.IBaseButton)
            MyBase.InsertItem(index, item) : panel.Yenile()
        End Sub
        Protected Overrides Sub SetItem(index As Integer, item As DevExpress.XtraEditors.ButtonPanel.IBaseButton)
            MyBase.SetItem(index, item) : panel.Yenile()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index) : panel.Yenile()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems() : panel.Yenile()
        End Sub
    End Class

    ''' <summary>
    ''' A Control that shows its Buttons as real buttons (centred, in VisibleIndex order); clicking a
    ''' visible, enabled one raises ButtonClick with that very button object.
    ''' </summary>
    Public Class WindowsUIButtonPanel
        Inherits Control
        Private ReadOnly serit As New Panel With {.Dock = DockStyle.Fill}
        Private ReadOnly kontroller As New Dictionary(Of DevExpress.XtraEditors.ButtonPanel.IBaseButton, Control)
        Private ReadOnly ipucu As New ToolTip
        Private _interval As Integer = 5
        Public Event ButtonClick As ButtonEventHandler

        Public Sub New()
            Buttons = New WindowsUIButtonCollection(Me)
            AddHandler serit.Layout, Sub() Yerlestir()
            Controls.Add(serit)
        End Sub

        Public ReadOnly Property Buttons As WindowsUIButtonCollection
        ''' <summary>
        ''' Stored but never read, so the buttons always look like standard Windows Forms buttons,
        ''' while in DevExpress this switches the buttons' skin background images on or off.
        ''' </summary>
        Public Property UseButtonBackgroundImages As Boolean = True
        Public Property ButtonInterval As Integer
            Get
                Return _interval
            End Get
            Set(value As Integer)
                _interval = value : serit.PerformLayout()
            End Set
        End Property

        Public Sub RaiseButtonClick(e As ButtonEventArgs)
            RaiseEvent ButtonClick(Me, e)
        End Sub

        Private Sub Tikla(b As DevExpress.XtraEditors.ButtonPanel.BaseButton)
            If Not (b.Properties.Enabled AndAlso b.Properties.Visible) OrElse TypeOf b Is WindowsUISeparator Then Return
            ' Checking toggles only this button; groupIndex was dropped by the constructor, so
            ' check buttons never uncheck one another as buttons of one group do in DevExpress.
            If b.Style = ButtonStyle.CheckButton Then b.Checked = Not b.Checked
            RaiseButtonClick(New ButtonEventArgs(b))
        End Sub

        ''' <summary>Makes the shown buttons match the collection (kept controls are reused).</summary>
        Friend Sub Yenile()
            serit.SuspendLayout()
            For Each eski In kontroller.Keys.Where(Function(k) Not Buttons.Contains(k)).ToList()
                Dim c = kontroller(eski)
                kontroller.Remove(eski)
                RemoveHandler CType(eski, DevExpress.XtraEditors.ButtonPanel.BaseButton).Degisti, AddressOf Guncelle
                serit.Controls.Remove(c)
                If c.IsHandleCreated Then c.BeginInvoke(New Action(AddressOf c.Dispose)) Else c.Dispose()
            Next
            For Each ib In Buttons
                Dim b = TryCast(ib, DevExpress.XtraEditors.ButtonPanel.BaseButton)
                If b Is Nothing OrElse kontroller.ContainsKey(b) Then Continue For
                Dim c As Control
                If TypeOf b Is WindowsUISeparator Then
                    c = New Label With {.BorderStyle = BorderStyle.Fixed3D, .Width = 2, .AutoSize = False}
                Else
                    Dim btn As New Button With {.AutoSize = True, .MinimumSize = New Size(60, 30), .TextImageRelation = TextImageRelation.ImageBeforeText, .UseVisualStyleBackColor = True}
                    AddHandler btn.Click, Sub() Tikla(b)
                    c = btn
                End If
                c.Tag = b
                kontroller(b) = c
                serit.Controls.Add(c)
                AddHandler b.Degisti, AddressOf Guncelle
                Guncelle(b)
            Next
            serit.ResumeLayout(True)
        End Sub

        Private Sub Guncelle(b As DevExpress.XtraEditors.ButtonPanel.BaseButton)
            Dim c As Control = Nothing
            If Not kontroller.TryGetValue(b, c) Then Return
            c.Visible = b.Visible
            c.Enabled = b.Enabled
            Dim btn = TryCast(c, Button)
            If btn IsNot Nothing Then
                btn.Text = b.Caption
                btn.Image = If(b.UseImage, b.Image, Nothing)
                btn.Font = If(b.Appearance.FontSet, Font)
                btn.FlatStyle = If(b.Checked, FlatStyle.Flat, FlatStyle.Standard)
                ipucu.SetToolTip(btn, b.ToolTip)
            End If
            serit.PerformLayout()
        End Sub

        Private Sub Yerlestir()
            Dim sirali = Buttons.OfType(Of DevExpress.XtraEditors.ButtonPanel.BaseButton)().Select(Function(b, i) New With {b, .k = If(b.VisibleIndex >= 0, b.VisibleIndex, i)}) _
                                .OrderBy(Function(o) o.k).Select(Function(o) If(kontroller.ContainsKey(o.b), kontroller(o.b), Nothing)).Where(Function(c) c IsNot Nothing AndAlso CType(c.Tag, DevExpress.XtraEditors.ButtonPanel.BaseButton).Visible).ToList()
            Dim h = Math.Max(10, serit.ClientSize.Height - 4)
            For Each c In sirali
                If TypeOf c Is Button Then c.MaximumSize = New Size(0, h) : c.Height = Math.Min(c.Height, h) Else c.Height = h * 2 \ 3
            Next
            Dim toplam = sirali.Sum(Function(c) c.Width) + Math.Max(0, sirali.Count - 1) * _interval
            Dim x = Math.Max(0, (serit.ClientSize.Width - toplam) \ 2)
            For Each c In sirali
                c.Location = New Point(x, Math.Max(0, (serit.ClientSize.Height - c.Height) \ 2))
                x += c.Width + _interval
            Next
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            For Each b In kontroller.Keys.OfType(Of DevExpress.XtraEditors.ButtonPanel.BaseButton)().ToList() : Guncelle(b) : Next
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraBars.Docking2010.Views.WindowsUI

    Public Class FlyoutCommand
        Public Property Text As String
        Public Property Result As DialogResult
    End Class

    Public Class FlyoutAction
        Public Property Caption As String
        Public Property Description As String
        Public ReadOnly Property Commands As New List(Of FlyoutCommand)
    End Class

End Namespace

Namespace DevExpress.XtraBars.Docking2010.Customization

    Public Enum FlyoutStyle
        Popup = 0
        MessageBox = 1
    End Enum

    Public Class FlyoutProperties
        ''' <summary>
        ''' FlyoutDialog never reads Style, so Popup and MessageBox look the same here, unlike
        ''' DevExpress, where MessageBox style lays the flyout out as a strip across the owner.
        ''' </summary>
        Public Property Style As FlyoutStyle = FlyoutStyle.Popup
        Public Property ButtonSize As Size
        ''' <summary>
        ''' Neither appearance is applied: the caption and description labels keep their fixed fonts
        ''' here, while DevExpress formats them with these objects.
        ''' </summary>
        Public ReadOnly Property AppearanceCaption As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property AppearanceDescription As New DevExpress.Utils.AppearanceObject
    End Class

    ''' <summary>
    ''' A modal form over the owner (or the primary screen) showing the action's caption and
    ''' description, the control (whose Parent is this form) and one button per command. A button
    ''' or the control sets DialogResult; the predicate may keep the form open.
    ''' </summary>
    Public Class FlyoutDialog
        Inherits Form
        Private ReadOnly predicate As Predicate(Of DialogResult)
        Private ReadOnly icerik As Control
        Private ReadOnly lblBaslik As New Label With {.AutoSize = True, .Font = New Font(Control.DefaultFont.FontFamily, 14)}
        Private ReadOnly lblAciklama As New Label With {.AutoSize = True}
        Private ReadOnly dugmeler As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}

        Private Sub New(owner As Form, control As Control, action As Views.WindowsUI.FlyoutAction, properties As FlyoutProperties, predicate As Predicate(Of DialogResult))
            Me.predicate = predicate
            icerik = control
            FormBorderStyle = FormBorderStyle.None
            ShowInTaskbar = False
            StartPosition = FormStartPosition.Manual
            Bounds = If(owner IsNot Nothing, owner.Bounds, Screen.PrimaryScreen.Bounds)
            KeyPreview = True
            If action IsNot Nothing Then
                lblBaslik.Text = action.Caption
                lblAciklama.Text = action.Description
                For Each cmd In action.Commands
                    Dim c = cmd
                    Dim btn As New Button With {.Text = c.Text, .UseVisualStyleBackColor = True}
                    If properties IsNot Nothing AndAlso Not properties.ButtonSize.IsEmpty Then btn.Size = properties.ButtonSize Else btn.AutoSize = True
                    AddHandler btn.Click, Sub() DialogResult = c.Result
                    dugmeler.Controls.Add(btn)
                Next
            End If
            Text = lblBaslik.Text
            lblBaslik.Visible = Not String.IsNullOrEmpty(lblBaslik.Text)
            lblAciklama.Visible = Not String.IsNullOrEmpty(lblAciklama.Text)
            Controls.AddRange(New Control() {lblBaslik, lblAciklama, dugmeler})
            If control IsNot Nothing Then
                control.Location = New Point((ClientSize.Width - control.Width) \ 2, (ClientSize.Height - control.Height) \ 2)
                Controls.Add(control)
                AddHandler control.LocationChanged, Sub() Yerlestir()
                AddHandler control.SizeChanged, Sub() Yerlestir()
            End If
            Yerlestir()
        End Sub

        Private Sub Yerlestir()
            Dim ortaX = ClientSize.Width \ 2
            If icerik IsNot Nothing Then
                lblBaslik.Location = New Point(icerik.Left, icerik.Top - lblBaslik.Height - 5)
                lblAciklama.Location = New Point(icerik.Left, icerik.Bottom + 5)
                dugmeler.Location = New Point(ortaX - dugmeler.Width \ 2, If(lblAciklama.Visible, lblAciklama.Bottom, icerik.Bottom) + 5)
            Else
                Dim y = ClientSize.Height \ 2 - (lblBaslik.Height + lblAciklama.Height + dugmeler.Height) \ 2
                lblBaslik.Location = New Point(ortaX - lblBaslik.Width \ 2, y)
                lblAciklama.Location = New Point(ortaX - lblAciklama.Width \ 2, lblBaslik.Bottom + 10)
                dugmeler.Location = New Point(ortaX - dugmeler.Width \ 2, lblAciklama.Bottom + 10)
            End If
        End Sub

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            If predicate IsNot Nothing AndAlso Not predicate(DialogResult) Then
                e.Cancel = True
                DialogResult = DialogResult.None
            End If
            MyBase.OnFormClosing(e)
        End Sub

        Public Overloads Shared Function Show(owner As Form, action As Views.WindowsUI.FlyoutAction, properties As FlyoutProperties, predicate As Predicate(Of DialogResult)) As DialogResult
            Return Show(owner, Nothing, action, properties, predicate)
        End Function
        Public Overloads Shared Function Show(owner As Form, control As Control, action As Views.WindowsUI.FlyoutAction, properties As FlyoutProperties, predicate As Predicate(Of DialogResult)) As DialogResult
            Using f As New FlyoutDialog(owner, control, action, properties, predicate)
                Dim sonuc = If(owner IsNot Nothing AndAlso owner.Visible, f.ShowDialog(owner), f.ShowDialog())
                If control IsNot Nothing Then f.Controls.Remove(control)
                Return sonuc
            End Using
        End Function
    End Class

End Namespace

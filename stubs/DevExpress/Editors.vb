' Stand-in for DevExpress.XtraEditors: forms, user controls, labels and editors, each on the Windows Forms control it resembles.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors

    Public Class XtraForm
        Inherits Form
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.Helpers.FormUserLookAndFeel
    End Class

    Public Class XtraUserControl
        Inherits UserControl
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
    End Class

    Public Class XtraScrollableControl
        Inherits ScrollableControl
        Public Sub New()
            AutoScroll = True
        End Sub
    End Class

    Public Enum LabelAutoSizeMode
        [Default] = 0
        None = 1
        Horizontal = 2
        Vertical = 3
    End Enum

    ''' <summary>A Label; Appearance font/colours/alignment apply to it; LineVisible draws a line.</summary>
    Public Class LabelControl
        Inherits Label
        Private _mode As LabelAutoSizeMode = LabelAutoSizeMode.Default
        Public Sub New()
            AutoSize = True
            AddHandler Appearance.Changed, Sub() AppearanceUygula()
        End Sub
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Property AllowHtmlString As Boolean
        Public Property ShowToolTips As Boolean = True
        Public Property LineVisible As Boolean
        Public Shadows Property BorderStyle As BorderStyles = BorderStyles.Default
        Public Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return _mode
            End Get
            Set(value As LabelAutoSizeMode)
                _mode = value
                AutoSize = (value = LabelAutoSizeMode.Default OrElse value = LabelAutoSizeMode.Horizontal)
            End Set
        End Property
        Private Sub AppearanceUygula()
            If Appearance.FontSet IsNot Nothing Then Font = Appearance.FontSet
            If Not Appearance.ForeColor.IsEmpty Then ForeColor = Appearance.ForeColor
            If Not Appearance.BackColor.IsEmpty Then BackColor = Appearance.BackColor
            Dim h = Appearance.TextOptions.HAlignment, v = Appearance.TextOptions.VAlignment
            Dim col = If(h = HorzAlignment.Center, 1, If(h = HorzAlignment.Far, 2, 0))
            Dim row = If(v = VertAlignment.Center, 1, If(v = VertAlignment.Bottom, 2, 0))
            TextAlign = CType(CInt(Math.Pow(2, row * 4 + col)), ContentAlignment)
        End Sub
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If LineVisible Then
                Dim y = Height \ 2
                e.Graphics.DrawLine(SystemPens.ControlDark, Padding.Left, y, Width - Padding.Right, y)
            End If
        End Sub
    End Class

    ''' <summary>Settings of an editor (Properties); ReadOnly is the control's.</summary>
    Public Class EditProperties
        Implements ISupportInitialize
        Private ReadOnly sahip As Control
        Public Sub New(owner As Control)
            sahip = owner
        End Sub
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearanceReadOnly As New AppearanceObject
        Public ReadOnly Property AppearanceDisabled As New AppearanceObject
        Public ReadOnly Property AppearanceFocused As New AppearanceObject
        Public Property BorderStyle As BorderStyles = BorderStyles.Default
        Public Property NullText As String = String.Empty
        Public Property AllowFocused As Boolean = True
        Public Property Padding As Padding
        Public Property EditValueChangedFiringMode As EditValueChangedFiringMode
        Public Property EditValueChangedDelay As Integer
        Public Property Caption As String
            Get
                Return sahip.Text
            End Get
            Set(value As String)
                sahip.Text = value
            End Set
        End Property
        Public Property [ReadOnly] As Boolean
            Get
                Dim tb = TryCast(sahip, TextBoxBase)
                If tb IsNot Nothing Then Return tb.ReadOnly
                Return _ro
            End Get
            Set(value As Boolean)
                Dim tb = TryCast(sahip, TextBoxBase)
                If tb IsNot Nothing Then tb.ReadOnly = value Else _ro = value
                If TypeOf sahip Is ComboBox OrElse TypeOf sahip Is CheckBox Then sahip.Enabled = Not value
            End Set
        End Property
        Private _ro As Boolean
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Base of the text editors: a TextBox whose EditValue keeps the object it was given.</summary>
    Public Class BaseEdit
        Inherits TextBox
        Private _deger As Object, _degerMetni As String
        Public Event EditValueChanged As EventHandler
        Public Sub New()
            _props = CreateProperties()
        End Sub
        Protected Overridable Function CreateProperties() As EditProperties
            Return New EditProperties(Me)
        End Function
        Private ReadOnly _props As EditProperties
        Public ReadOnly Property Properties As EditProperties
            Get
                Return _props
            End Get
        End Property
        Public Property StyleController As Object
        Public Property AllowHtmlTextInToolTip As DefaultBoolean = DefaultBoolean.Default
        Public Shadows Property BorderStyle As BorderStyles
            Get
                Return Properties.BorderStyle
            End Get
            Set(value As BorderStyles)
                Properties.BorderStyle = value
                MyBase.BorderStyle = If(value = BorderStyles.NoBorder, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.Fixed3D)
            End Set
        End Property
        Public Property EditValue As Object
            Get
                If _degerMetni IsNot Nothing AndAlso Text = _degerMetni Then Return _deger
                Return Text
            End Get
            Set(value As Object)
                _deger = value
                _degerMetni = If(value Is Nothing OrElse IsDBNull(value), String.Empty, value.ToString())
                If Text = _degerMetni Then OnEditValueChanged() Else Text = _degerMetni
            End Set
        End Property
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            OnEditValueChanged()
        End Sub
        Protected Overridable Sub OnEditValueChanged()
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class TextEdit
        Inherits BaseEdit
    End Class

    Public Class MemoEdit
        Inherits TextEdit
        Public Sub New()
            Multiline = True
            ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            WordWrap = True
        End Sub
    End Class

    Public Class ButtonEditProperties
        Inherits EditProperties
        Public Sub New(owner As Control)
            MyBase.New(owner)
            Buttons.Add(New EditorButton())
        End Sub
        Public ReadOnly Property Buttons As New EditorButtonCollection
        Public Property TextEditStyle As TextEditStyles = TextEditStyles.Standard
    End Class

    ''' <summary>A TextBox with editor buttons; a button's Shortcut key (or PerformClick) raises ButtonClick.</summary>
    Public Class ButtonEdit
        Inherits TextEdit
        Public Event ButtonClick As ButtonPressedEventHandler
        Protected Overrides Function CreateProperties() As EditProperties
            Return New ButtonEditProperties(Me)
        End Function
        Public Shadows ReadOnly Property Properties As ButtonEditProperties
            Get
                Return CType(MyBase.Properties, ButtonEditProperties)
            End Get
        End Property
        Public Sub PerformClick(button As EditorButton)
            If button IsNot Nothing AndAlso button.Enabled AndAlso button.Visible Then RaiseEvent ButtonClick(Me, New ButtonPressedEventArgs(button))
        End Sub
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            For Each b As EditorButton In Properties.Buttons
                If b.Shortcut IsNot Nothing AndAlso b.Shortcut.Key = e.KeyData Then PerformClick(b) : e.Handled = True : Return
            Next
            MyBase.OnKeyDown(e)
        End Sub
    End Class

    Public Class ComboBoxProperties
        Inherits EditProperties
        Public Sub New(owner As ComboBox)
            MyBase.New(owner)
            Items = owner.Items
        End Sub
        Public ReadOnly Property Items As ComboBox.ObjectCollection
        Public Property TextEditStyle As TextEditStyles = TextEditStyles.Standard
    End Class

    ''' <summary>A ComboBox; EditValue is the selected item (or the typed text), DBNull/Nothing clears.</summary>
    Public Class ComboBoxEdit
        Inherits ComboBox
        Public Event EditValueChanged As EventHandler
        Public Sub New()
            Properties = New ComboBoxProperties(Me)
        End Sub
        Public ReadOnly Property Properties As ComboBoxProperties
        Public Property StyleController As Object
        Public Property EditValue As Object
            Get
                If SelectedIndex >= 0 Then Return SelectedItem
                If String.IsNullOrEmpty(Text) Then Return Nothing
                Return Text
            End Get
            Set(value As Object)
                If value Is Nothing OrElse IsDBNull(value) Then
                    SelectedIndex = -1 : Text = String.Empty
                ElseIf Items.Contains(value) Then
                    SelectedItem = value
                Else
                    SelectedIndex = -1 : Text = value.ToString()
                End If
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property
        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class PictureProperties
        Inherits EditProperties
        Public Sub New(owner As PictureEdit)
            MyBase.New(owner)
            pe = owner
        End Sub
        Private ReadOnly pe As PictureEdit
        Public Property AllowScrollOnMouseWheel As DefaultBoolean
        Public Property AllowZoomOnMouseWheel As DefaultBoolean
        Public Property ShowZoomSubMenu As DefaultBoolean
        Public Property ShowMenu As Boolean = True
        Public Property PictureAlignment As ContentAlignment = ContentAlignment.MiddleCenter
        Public Property SizeMode As PictureSizeMode
            Get
                Return _sm
            End Get
            Set(value As PictureSizeMode)
                _sm = value
                pe.SizeMode = If(value = PictureSizeMode.Zoom OrElse value = PictureSizeMode.Squeeze, PictureBoxSizeMode.Zoom, If(value = PictureSizeMode.Stretch, PictureBoxSizeMode.StretchImage, PictureBoxSizeMode.Normal))
            End Set
        End Property
        Private _sm As PictureSizeMode
    End Class

    ''' <summary>A PictureBox; EditValue is an Image or image bytes.</summary>
    Public Class PictureEdit
        Inherits PictureBox
        Public Event EditValueChanged As EventHandler
        Public Sub New()
            Properties = New PictureProperties(Me)
        End Sub
        Public ReadOnly Property Properties As PictureProperties
        Public Property SvgImage As DevExpress.Utils.Svg.SvgImage
        Public Property SvgImageSize As Size
        Public Shadows Property BorderStyle As BorderStyles
            Get
                Return Properties.BorderStyle
            End Get
            Set(value As BorderStyles)
                Properties.BorderStyle = value
                MyBase.BorderStyle = If(value = BorderStyles.NoBorder OrElse value = BorderStyles.Default, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property
        Public Property EditValue As Object
            Get
                Return _deger
            End Get
            Set(value As Object)
                _deger = value
                If TypeOf value Is Byte() Then
                    Image = Image.FromStream(New IO.MemoryStream(CType(value, Byte())))
                Else
                    Image = TryCast(value, Image)
                End If
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property
        Private _deger As Object
    End Class

    Public Class SimpleButton
        Inherits Button
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property ImageOptions As New DevExpress.Utils.ImageOptions
    End Class

    Public Class CheckEdit
        Inherits CheckBox
        Public Event EditValueChanged As EventHandler
        Public Sub New()
            Properties = New EditProperties(Me)
        End Sub
        Public ReadOnly Property Properties As EditProperties
        Public Property StyleController As Object
        Public Property EditValue As Object
            Get
                Return Checked
            End Get
            Set(value As Object)
                Checked = value IsNot Nothing AndAlso Not IsDBNull(value) AndAlso CBool(value)
            End Set
        End Property
        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            MyBase.OnCheckedChanged(e)
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class PanelControl
        Inherits Panel
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Shadows Property BorderStyle As BorderStyles = BorderStyles.Default
    End Class

    Public Class GroupControl
        Inherits GroupBox
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearanceCaption As New AppearanceObject
    End Class

    ''' <summary>A control that draws a horizontal line.</summary>
    Public Class SeparatorControl
        Inherits Control
        Public Property LineColor As Color = SystemColors.ControlDark
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Using p As New Pen(LineColor)
                e.Graphics.DrawLine(p, Padding.Left, Height \ 2, Width - Padding.Right, Height \ 2)
            End Using
        End Sub
    End Class

    Public NotInheritable Class XtraMessageBox
        Public Shared Function Show(text As String) As DialogResult
            Return MessageBox.Show(text)
        End Function
        Public Shared Function Show(text As String, caption As String) As DialogResult
            Return MessageBox.Show(text, caption)
        End Function
        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon)
        End Function
        Public Shared Function Show(owner As IWin32Window, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(owner, text, caption, buttons, icon)
        End Function
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum BorderStyles
        [Default] = 0
        NoBorder = 1
        Simple = 2
        Flat = 3
        HotFlat = 4
        UltraFlat = 5
        Style3D = 6
        Office2003 = 7
    End Enum

    Public Enum PictureSizeMode
        Clip = 0
        Stretch = 1
        Zoom = 2
        StretchHorizontal = 3
        StretchVertical = 4
        Squeeze = 5
    End Enum

    Public Enum EditValueChangedFiringMode
        [Default] = 0
        Buffered = 1
    End Enum

    Public Enum TextEditStyles
        Standard = 0
        DisableTextEditor = 1
        HideTextEditor = 2
    End Enum

    Public Enum ButtonPredefines
        Ellipsis = 0
        Glyph = 1
        Close = 2
        Right = 3
        Left = 4
        Up = 5
        Down = 6
        OK = 7
        Plus = 8
        Minus = 9
        Combo = 10
        Delete = 11
        Search = 12
    End Enum

    Public Class EditorButton
        Public Sub New()
        End Sub
        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub
        Public Property Kind As ButtonPredefines = ButtonPredefines.Ellipsis
        Public Property Caption As String = String.Empty
        Public Property ToolTip As String = String.Empty
        Public Property Shortcut As KeyShortcut
        Public Property Tag As Object
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public ReadOnly Property ImageOptions As New DevExpress.Utils.ImageOptions
    End Class

    Public Class EditorButtonCollection
        Inherits System.Collections.ObjectModel.Collection(Of EditorButton)
        Public Sub AddRange(buttons As EditorButton())
            For Each b In buttons : Add(b) : Next
        End Sub
    End Class

    Public Class ButtonPressedEventArgs
        Inherits EventArgs
        Public Sub New(button As EditorButton)
            Me.Button = button
        End Sub
        Public ReadOnly Property Button As EditorButton
    End Class
    Public Delegate Sub ButtonPressedEventHandler(sender As Object, e As ButtonPressedEventArgs)

End Namespace

Namespace DevExpress.XtraEditors.DXErrorProvider
    Public Enum ErrorType
        None = 0
        [Default] = 1
        Information = 2
        Warning = 3
        Critical = 4
        User1 = 5
    End Enum

    Public Class DXErrorProvider
        Inherits ErrorProvider
        Public Overloads Sub SetError(control As Control, text As String, type As ErrorType)
            MyBase.SetError(control, text)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.ViewInfo
    ''' <summary>What an editor shows in a cell: value, bounds and error icon.</summary>
    Public Class BaseEditViewInfo
        Public Sub New()
        End Sub
        Public Sub New(item As Object)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As Object
        Public Property EditValue As Object
        Public Property Bounds As Rectangle
        Public Property ErrorIcon As Image
        Public Property ErrorIconText As String
        Public Property ShowErrorIcon As Boolean
        Public Property ErrorIconBounds As Rectangle
        Public Property ErrorIconAlignment As ErrorIconAlignment = ErrorIconAlignment.MiddleRight
        Public Overridable Sub CalcViewInfo(g As Graphics)
        End Sub
    End Class

    Public Class CheckEditViewInfo
        Inherits BaseEditViewInfo
        Public Sub New()
        End Sub
        Public Sub New(item As Object)
            MyBase.New(item)
        End Sub
        Public ReadOnly Property CheckState As CheckState
            Get
                If EditValue Is Nothing OrElse IsDBNull(EditValue) Then Return CheckState.Indeterminate
                Return If(CBool(EditValue), CheckState.Checked, CheckState.Unchecked)
            End Get
        End Property
    End Class
End Namespace

' (ControlGraphicsInfoArgs and the painters live in DevExpress.Utils.Drawing here: a namespace
' DevExpress.XtraEditors.Drawing would hide System.Drawing from files importing DevExpress.XtraEditors.)
Namespace DevExpress.Utils.Drawing
    Public Class ControlGraphicsInfoArgs
        Public Sub New(viewInfo As DevExpress.XtraEditors.ViewInfo.BaseEditViewInfo, cache As GraphicsCache, bounds As Rectangle)
            Me.ViewInfo = viewInfo : Me.Cache = cache : Me.Bounds = bounds
        End Sub
        Public ReadOnly Property ViewInfo As DevExpress.XtraEditors.ViewInfo.BaseEditViewInfo
        Public ReadOnly Property Cache As GraphicsCache
        Public ReadOnly Property Bounds As Rectangle
        Public ReadOnly Property Graphics As Graphics
            Get
                Return Cache.Graphics
            End Get
        End Property
    End Class

    Public Class BaseEditPainter
        Public Overridable Sub Draw(info As ControlGraphicsInfoArgs)
        End Sub
    End Class

    ''' <summary>Draws a check box for a CheckEditViewInfo.</summary>
    Public Class CheckEditPainter
        Inherits BaseEditPainter
        Public Overrides Sub Draw(info As ControlGraphicsInfoArgs)
            Dim vi = TryCast(info.ViewInfo, DevExpress.XtraEditors.ViewInfo.CheckEditViewInfo)
            Dim st = If(vi Is Nothing, CheckState.Unchecked, vi.CheckState)
            Dim kenar = Math.Min(Math.Min(info.Bounds.Width, info.Bounds.Height), 13)
            If kenar <= 0 Then Return
            Dim r As New Rectangle(info.Bounds.X + (info.Bounds.Width - kenar) \ 2, info.Bounds.Y + (info.Bounds.Height - kenar) \ 2, kenar, kenar)
            ControlPaint.DrawCheckBox(info.Graphics, r, If(st = CheckState.Checked, ButtonState.Checked, If(st = CheckState.Indeterminate, ButtonState.Inactive, ButtonState.Normal)))
        End Sub
    End Class
End Namespace

' Stand-in for DevExpress.XtraEditors: forms, user controls, labels and editors, each on the Windows Forms control it resembles.

Namespace DevExpress.XtraEditors

    Public Class XtraForm
        Inherits Form
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.Helpers.FormUserLookAndFeel
    End Class

    Public Class XtraUserControl
        Inherits UserControl
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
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
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject
        Public Property AllowHtmlString As Boolean
        Public Property ShowToolTips As Boolean = True
        Public Property LineVisible As Boolean
        Public Shadows Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles = DevExpress.XtraEditors.Controls.BorderStyles.Default
        Public Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return _mode
            End Get
            Set(value As LabelAutoSizeMode)
                _mode = value
                ' Vertical turns AutoSize off, so the height stays fixed. In DevExpress, Vertical
                ' keeps the width, wraps the text and grows the height to fit.
                AutoSize = (value = LabelAutoSizeMode.Default OrElse value = LabelAutoSizeMode.Horizontal)
            End Set
        End Property
        Private Sub AppearanceUygula()
            If Appearance.FontSet IsNot Nothing Then Font = Appearance.FontSet
            If Not Appearance.ForeColor.IsEmpty Then ForeColor = Appearance.ForeColor
            If Not Appearance.BackColor.IsEmpty Then BackColor = Appearance.BackColor
            Dim h = Appearance.TextOptions.HAlignment, v = Appearance.TextOptions.VAlignment
            Dim col = If(h = DevExpress.Utils.HorzAlignment.Center, 1, If(h = DevExpress.Utils.HorzAlignment.Far, 2, 0))
            Dim row = If(v = DevExpress.Utils.VertAlignment.Center, 1, If(v = DevExpress.Utils.VertAlignment.Bottom, 2, 0))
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
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property AppearanceReadOnly As New DevExpress.Utils.AppearanceObject
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles = DevExpress.XtraEditors.Controls.BorderStyles.Default
        ''' <summary>
        ''' NullText is only stored. DevExpress shows it as a prompt when EditValue is Nothing or
        ''' DBNull, but this TextBox shows an empty string.
        ''' </summary>
        Public Property NullText As String = String.Empty
        Public Property AllowFocused As Boolean = True
        Public Property Padding As Padding
        Public Property EditValueChangedFiringMode As DevExpress.XtraEditors.Controls.EditValueChangedFiringMode
        Public Property EditValueChangedDelay As Integer
        Public Property [ReadOnly] As Boolean
            Get
                Dim tb = TryCast(sahip, TextBoxBase)
                If tb IsNot Nothing Then Return tb.ReadOnly
                Return _ro
            End Get
            Set(value As Boolean)
                Dim tb = TryCast(sahip, TextBoxBase)
                If tb IsNot Nothing Then tb.ReadOnly = value Else _ro = value
                ' A read-only combo box is disabled here, so it greys out and cannot take focus. A
                ' DevExpress read-only editor stays enabled and only blocks edits.
                If TypeOf sahip Is ComboBox Then sahip.Enabled = Not value
            End Set
        End Property
        Private _ro As Boolean
        ''' <summary>
        ''' These do nothing here, so each setter takes effect at once. DevExpress defers property
        ''' updates between BeginInit and EndInit.
        ''' </summary>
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
            Properties = New EditProperties(Me)
        End Sub
        Public ReadOnly Property Properties As EditProperties
        Public Property StyleController As Object
        Public Property AllowHtmlTextInToolTip As DevExpress.Utils.DefaultBoolean = DevExpress.Utils.DefaultBoolean.Default
        Public Shadows Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
            Get
                Return Properties.BorderStyle
            End Get
            Set(value As DevExpress.XtraEditors.Controls.BorderStyles)
                Properties.BorderStyle = value
                MyBase.BorderStyle = If(value = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.Fixed3D)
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
                ' If the text does not change, the event is still raised, even for the same value.
                ' DevExpress raises EditValueChanged only when the value actually changes.
                If Text = _degerMetni Then OnEditValueChanged() Else Text = _degerMetni
            End Set
        End Property
        ''' <summary>Default raises EditValueChanged at once; Buffered when typing pauses for EditValueChangedDelay ms.</summary>
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            If Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Default Then
                OnEditValueChanged()
                Return
            End If
            If _bekleme Is Nothing Then
                _bekleme = New Timer
                AddHandler _bekleme.Tick, Sub()
                                              _bekleme.Stop()
                                              OnEditValueChanged()
                                          End Sub
            End If
            _bekleme.Stop()
            _bekleme.Interval = Math.Max(1, Properties.EditValueChangedDelay)
            _bekleme.Start()
        End Sub
        Private _bekleme As Timer
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso _bekleme IsNot Nothing Then _bekleme.Dispose()
            MyBase.Dispose(disposing)
        End Sub
        Private Sub OnEditValueChanged()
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

    Public Class ComboBoxProperties
        Inherits EditProperties
        Public Sub New(owner As ComboBox)
            MyBase.New(owner)
            Items = owner.Items
        End Sub
        Public ReadOnly Property Items As ComboBox.ObjectCollection
    End Class

    ''' <summary>A ComboBox; EditValue is the selected item (or the typed text), DBNull/Nothing clears.</summary>
    Public Class ComboBoxEdit
        Inherits ComboBox
        Public Event EditValueChanged As EventHandler
        Public Sub New()
            Properties = New ComboBoxProperties(Me)
        End Sub
        Public ReadOnly Property Properties As ComboBoxProperties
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
                ' This fires on every assignment, and selecting an item fires it again from
                ' OnSelectedIndexChanged, so one assignment can raise it twice. Typed text without
                ' a selection raises nothing, since OnTextChanged is not overridden. DevExpress
                ' raises it once per real change, typed text included.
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
        Public Property AllowScrollOnMouseWheel As DevExpress.Utils.DefaultBoolean
        Public Property AllowZoomOnMouseWheel As DevExpress.Utils.DefaultBoolean
        Public Property ShowZoomSubMenu As DevExpress.Utils.DefaultBoolean
        Public Property ShowMenu As Boolean = True
        Public Property PictureAlignment As ContentAlignment = ContentAlignment.MiddleCenter
        Public Property SizeMode As DevExpress.XtraEditors.Controls.PictureSizeMode
            Get
                Return _sm
            End Get
            Set(value As DevExpress.XtraEditors.Controls.PictureSizeMode)
                _sm = value
                ' StretchHorizontal and StretchVertical map to Normal, so they never stretch in
                ' one direction. Squeeze maps to Zoom, which also enlarges small images, whereas
                ' DevExpress Squeeze shows a fitting image at its own size.
                pe.SizeMode = If(value = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom OrElse value = DevExpress.XtraEditors.Controls.PictureSizeMode.Squeeze, PictureBoxSizeMode.Zoom, If(value = DevExpress.XtraEditors.Controls.PictureSizeMode.Stretch, PictureBoxSizeMode.StretchImage, PictureBoxSizeMode.Normal))
            End Set
        End Property
        Private _sm As DevExpress.XtraEditors.Controls.PictureSizeMode
    End Class

    ''' <summary>A PictureBox; EditValue is an Image or image bytes.</summary>
    Public Class PictureEdit
        Inherits PictureBox
        Public Event EditValueChanged As EventHandler
        Public Sub New()
            Properties = New PictureProperties(Me)
        End Sub
        Public ReadOnly Property Properties As PictureProperties
        ''' <summary>
        ''' SvgImage and SvgImageSize are only stored: the PictureBox draws just Image, while
        ''' DevExpress draws the SVG.
        ''' </summary>
        Public Property SvgImage As DevExpress.Utils.Svg.SvgImage
        Public Property SvgImageSize As Size
        Public Shadows Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
            Get
                Return Properties.BorderStyle
            End Get
            Set(value As DevExpress.XtraEditors.Controls.BorderStyles)
                Properties.BorderStyle = value
                MyBase.BorderStyle = If(value = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder OrElse value = DevExpress.XtraEditors.Controls.BorderStyles.Default, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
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

    Public Class EditorButton
        Public Property ToolTip As String = String.Empty
        Public Property Shortcut As DevExpress.Utils.KeyShortcut
    End Class

    Public Class EditorButtonCollection
        Inherits System.Collections.ObjectModel.Collection(Of EditorButton)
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

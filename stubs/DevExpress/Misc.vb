' Stand-in for DevExpress.LookAndFeel, Skins, XtraLayout, XtraWaitForm (ProgressPanel), XtraSplashScreen, XtraTab and Accessibility: plain values on Windows Forms.

Namespace DevExpress.LookAndFeel

    ''' <summary>Skin name and touch mode (no skins are drawn).</summary>
    Public Class UserLookAndFeel
        Public Shared ReadOnly Property [Default] As New UserLookAndFeel
        Private _skin As String = "DevExpress Style"
        Public Property TouchUIMode As DevExpress.Utils.DefaultBoolean = DevExpress.Utils.DefaultBoolean.Default
        Public ReadOnly Property ActiveSkinName As String
            Get
                ' Any instance but Default reports Default's skin name, so a name given to another
                ' instance by SetSkinStyle is stored but never returned; in DevExpress such a look
                ' and feel keeps its own skin.
                Return If(Me Is [Default], _skin, [Default].ActiveSkinName)
            End Get
        End Property
        Public Sub SetSkinStyle(skinName As String)
            _skin = skinName
        End Sub
    End Class

End Namespace

Namespace DevExpress.LookAndFeel.Helpers
    Public Class FormUserLookAndFeel
        Inherits DevExpress.LookAndFeel.UserLookAndFeel
    End Class
End Namespace

Namespace DevExpress.Skins
    Public Class Skin
        Public Function TranslateColor(color As Color) As Color
            ' The color comes back unchanged in this stub, while a DevExpress skin maps it through
            ' its palette.
            Return color
        End Function
    End Class

    Public NotInheritable Class CommonSkins
        Public Shared Function GetSkin(provider As Object) As Skin
            ' Each call makes a new, empty Skin and ignores the provider, while DevExpress returns
            ' the skin of that provider's active look and feel.
            Return New Skin
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraLayout

    Public Class BaseLayoutItem
        Inherits Component
        Implements ISupportInitialize
        Public Property Name As String
        Public Property Text As String = String.Empty
        Public Property TextVisible As Boolean = True
        Public Property Location As Point
        Public Property Size As Size
        Public Property TextSize As Size
        Public ReadOnly Property AppearanceItemCaption As New DevExpress.Utils.AppearanceObject
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class LayoutControlItem
        Inherits BaseLayoutItem
        Public Property Control As Control
    End Class

    Public Class LayoutItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of BaseLayoutItem)
        Public Sub AddRange(items As BaseLayoutItem())
            For Each i In items : Add(i) : Next
        End Sub
    End Class

    Public Class LayoutControlGroup
        Inherits BaseLayoutItem
        Public ReadOnly Property Items As New LayoutItemCollection
        Public Property EnableIndentsWithoutBorders As DevExpress.Utils.DefaultBoolean
        Public Property GroupBordersVisible As Boolean = True
    End Class

    Public Class OptionsView
        Public Property UseDefaultDragAndDropRendering As Boolean = True
    End Class

    ''' <summary>A panel holding the controls where the designer put them; EndInit adds each item's caption left of its control.</summary>
    Public Class LayoutControl
        Inherits Panel
        Implements ISupportInitialize
        Public Property Root As LayoutControlGroup
        Public Property AllowCustomization As Boolean = True
        Public ReadOnly Property OptionsView As New OptionsView
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        ''' <summary>
        ''' Items are neither placed nor sized here, unlike DevExpress; only a caption label is
        ''' added for each item that has a control and a visible, non-empty text.
        ''' </summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If Root Is Nothing Then Return
            For Each item In Root.Items.OfType(Of LayoutControlItem)()
                If item.Control Is Nothing OrElse Not item.TextVisible OrElse String.IsNullOrEmpty(item.Text) Then Continue For
                ' A TextSize width of 0 falls back to 60; for a control at Left 100 that puts the
                ' label at x 36 (100 − 60 − 4, never below 0) and 3 pixels below the control's
                ' top.
                Dim w = If(item.TextSize.Width > 0, item.TextSize.Width, 60)
                Controls.Add(New Label With {.Text = item.Text, .AutoSize = False, .Size = New Size(w, 16),
                                             .Location = New Point(Math.Max(0, item.Control.Left - w - 4), item.Control.Top + 3)})
            Next
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraWaitForm

    ''' <summary>A control that shows its caption and description (the wait animation is not drawn).</summary>
    Public Class ProgressPanel
        Inherits Control
        Private _caption As String = String.Empty, _description As String = String.Empty
        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
        End Sub
        Public Property ShowCaption As Boolean = True
        Public Property ShowDescription As Boolean = True
        Public Property ContentAlignment As ContentAlignment = ContentAlignment.MiddleLeft
        Public Property WaitAnimationType As DevExpress.Utils.Animation.WaitingAnimatorType
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value : Invalidate()
            End Set
        End Property
        Public Property Description As String
            Get
                Return _description
            End Get
            Set(value As String)
                _description = value : Invalidate()
            End Set
        End Property
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim metin = String.Join(vbLf, {If(ShowCaption, _caption, Nothing), If(ShowDescription, _description, Nothing)}.Where(Function(s) Not String.IsNullOrEmpty(s)))
            TextRenderer.DrawText(e.Graphics, metin, Font, ClientRectangle, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraSplashScreen
    Public Class SplashScreen
        Inherits DevExpress.XtraEditors.XtraForm
    End Class
End Namespace

Namespace DevExpress.XtraTab
    Public Class TabPageChangingEventArgs
        Inherits CancelEventArgs
        Public Sub New(page As Object)
            Me.Page = page
        End Sub
        Public ReadOnly Property Page As Object
    End Class
End Namespace

Namespace DevExpress.Accessibility
    Public Class AccLocalizer
    End Class
End Namespace

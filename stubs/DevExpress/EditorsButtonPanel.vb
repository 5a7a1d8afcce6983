' Stand-in for DevExpress.XtraEditors.ButtonPanel (IBaseButton, BaseButton): the buttons a WindowsUIButtonPanel shows.

Namespace DevExpress.XtraEditors.ButtonPanel

    Public Interface IBaseButton
        ReadOnly Property Properties As ButtonProperties
    End Interface

    ''' <summary>Properties of a button: the very state of the button itself (Visible/Enabled are one state).</summary>
    Public Class ButtonProperties
        Private ReadOnly b As BaseButton
        Friend Sub New(button As BaseButton)
            b = button
        End Sub
        Public Property Caption As String
            Get
                Return b.Caption
            End Get
            Set(value As String)
                b.Caption = value
            End Set
        End Property
        Public Property Image As Image
            Get
                Return b.Image
            End Get
            Set(value As Image)
                b.Image = value
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return b.Visible
            End Get
            Set(value As Boolean)
                b.Visible = value
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return b.Enabled
            End Get
            Set(value As Boolean)
                b.Enabled = value
            End Set
        End Property
        Public Property Checked As Boolean
            Get
                Return b.Checked
            End Get
            Set(value As Boolean)
                b.Checked = value
            End Set
        End Property
        Public Property Tag As Object
            Get
                Return b.Tag
            End Get
            Set(value As Object)
                b.Tag = value
            End Set
        End Property
    End Class

    ''' <summary>A button's state; every change is reported to the panel that shows it.</summary>
    Public Class BaseButton
        Implements DevExpress.XtraBars.Docking2010.IButton
        Friend Event Degisti(b As BaseButton)
        Private _caption As String = String.Empty, _useCaption As Boolean = True, _toolTip As String = String.Empty
        Private _visible As Boolean = True, _enabled As Boolean = True, _checked As Boolean, _useImage As Boolean = True
        Protected Friend ImageOptionsCore As DevExpress.Utils.ImageOptions = New DevExpress.Utils.ImageOptions()
        Public Sub New()
            Properties = New ButtonProperties(Me)
            AddHandler Appearance.Changed, Sub() Bildir()
        End Sub
        Public ReadOnly Property Properties As ButtonProperties Implements IBaseButton.Properties
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject
        Public Property Tag As Object
        ''' <summary>
        ''' Setting Tag, VisibleIndex or Style raises no Degisti, unlike Caption or Visible, so a
        ''' panel showing the button is not told of it; in DevExpress a new VisibleIndex reorders
        ''' the panel's buttons.
        ''' </summary>
        Public Property VisibleIndex As Integer = -1
        Public Property Style As DevExpress.XtraBars.Docking2010.ButtonStyle
        Protected Friend Sub Bildir()
            RaiseEvent Degisti(Me)
        End Sub
        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value : Bildir()
            End Set
        End Property
        Public Property UseCaption As Boolean
            Get
                Return _useCaption
            End Get
            Set(value As Boolean)
                _useCaption = value : Bildir()
            End Set
        End Property
        Public Property UseImage As Boolean
            Get
                Return _useImage
            End Get
            Set(value As Boolean)
                _useImage = value : Bildir()
            End Set
        End Property
        Public Property ToolTip As String
            Get
                Return _toolTip
            End Get
            Set(value As String)
                _toolTip = value : Bildir()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value : Bildir()
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value : Bildir()
            End Set
        End Property
        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                _checked = value : Bildir()
            End Set
        End Property
        Public Property Image As Image
            Get
                Return ImageOptionsCore.Image
            End Get
            Set(value As Image)
                ImageOptionsCore.Image = value : Bildir()
            End Set
        End Property
    End Class

End Namespace

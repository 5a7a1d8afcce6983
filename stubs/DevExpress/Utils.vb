' Stand-in for DevExpress.Utils (enums, appearance, image options, SVG images, KeyShortcut, mouse args): plain values on System.Drawing / Windows Forms.

Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [True] = 0
        [False] = 1
        [Default] = 2
    End Enum

    Public Enum HorzAlignment
        [Default] = 0
        Near = 1
        Center = 2
        Far = 3
    End Enum

    Public Enum VertAlignment
        [Default] = 0
        Top = 1
        Center = 2
        Bottom = 3
    End Enum

    Public Enum WordWrap
        [Default] = 0
        Wrap = 1
        NoWrap = 2
    End Enum

    Public Enum Trimming
        [Default] = 0
        None = 1
        Character = 2
        Word = 3
        EllipsisCharacter = 4
        EllipsisWord = 5
        EllipsisPath = 6
    End Enum

    Public Enum EditorShowMode
        [Default] = 0
        MouseDown = 1
        MouseUp = 2
        Click = 3
        MouseDownFocused = 4
    End Enum

    Public Class KeyShortcut
        Public Sub New(key As Keys)
            Me.Key = key
        End Sub
        Public ReadOnly Property Key As Keys
    End Class

    Public Class AppearanceOptions
        Public Property UseFont As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseBackColor As Boolean
        Public Property UseTextOptions As Boolean
    End Class

    Public Class TextOptions
        Friend Degisti As Action
        Private _h As HorzAlignment, _v As VertAlignment
        ''' <summary>
        ''' Only HAlignment and VAlignment call Degisti and so raise the owner's Changed event;
        ''' setting WordWrap or Trimming here notifies nobody, unlike DevExpress, where any text
        ''' option change updates the appearance.
        ''' </summary>
        Public Property WordWrap As WordWrap
        Public Property Trimming As Trimming
        Public Property HAlignment As HorzAlignment
            Get
                Return _h
            End Get
            Set(value As HorzAlignment)
                _h = value : Degisti?.Invoke()
            End Set
        End Property
        Public Property VAlignment As VertAlignment
            Get
                Return _v
            End Get
            Set(value As VertAlignment)
                _v = value : Degisti?.Invoke()
            End Set
        End Property
    End Class

    ''' <summary>Colours, font and text options; Changed tells the owning control to apply them.</summary>
    Public Class AppearanceObject
        Private _font As Font, _fore As Color, _back As Color
        Public Shared ReadOnly Property DefaultFont As Font = Control.DefaultFont
        Public Event Changed As EventHandler
        Public Property Options As New AppearanceOptions
        Public ReadOnly Property TextOptions As New TextOptions With {.Degisti = Sub() RaiseEvent Changed(Me, EventArgs.Empty)}
        Public Property Font As Font
            Get
                Return If(_font, DefaultFont)
            End Get
            Set(value As Font)
                _font = value : Options.UseFont = value IsNot Nothing : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property ForeColor As Color
            Get
                Return _fore
            End Get
            Set(value As Color)
                _fore = value : Options.UseForeColor = Not value.IsEmpty : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property BackColor As Color
            Get
                Return _back
            End Get
            Set(value As Color)
                _back = value : Options.UseBackColor = Not value.IsEmpty : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Friend ReadOnly Property FontSet As Font
            Get
                Return _font
            End Get
        End Property
        Public Sub Reset()
            _font = Nothing : _fore = Color.Empty : _back = Color.Empty
            Options = New AppearanceOptions : TextOptions.HAlignment = HorzAlignment.Default : TextOptions.VAlignment = VertAlignment.Default
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>Image, SVG image and its size of a button or item.</summary>
    Public Class ImageOptions
        Public Property Image As Image
        Public Property SvgImage As Svg.SvgImage
        Public Property SvgImageSize As Size
    End Class

    ''' <summary>SVG images by name (the URIs of DevExpress' own gallery give blank images).</summary>
    Public Class SvgImageCollection
        Inherits Component
        ''' <summary>
        ''' Added images are only stored here: this stub has no indexer or lookup to read them back,
        ''' unlike the DevExpress collection.
        ''' </summary>
        Private ReadOnly items As New List(Of KeyValuePair(Of String, Svg.SvgImage))
        Public Property ImageSize As Size = New Size(16, 16)
        Public Sub Add(name As String, image As Svg.SvgImage)
            items.Add(New KeyValuePair(Of String, Svg.SvgImage)(name, image))
        End Sub
        ''' <summary>
        ''' The uri is never read, so every name added this way gets the blank 16×16 image whatever
        ''' the URI is, while DevExpress loads the image the URI names.
        ''' </summary>
        Public Sub Add(name As String, uri As String)
            Add(name, Svg.SvgImage.Blank())
        End Sub
        Public Sub Clear()
            items.Clear()
        End Sub
    End Class

    Public Class DXMouseEventArgs
        Inherits MouseEventArgs
        Public Sub New(e As MouseEventArgs)
            MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
        End Sub
        Public Property Handled As Boolean
        Public Shared Function GetMouseArgs(e As MouseEventArgs) As DXMouseEventArgs
            Dim dx = TryCast(e, DXMouseEventArgs)
            Return If(dx, New DXMouseEventArgs(e))
        End Function
    End Class

End Namespace

Namespace DevExpress.Utils.Svg

    ''' <summary>An SVG document kept as bytes; made from a stream (how the resources create it).</summary>
    Public Class SvgImage
        Public Sub New(stream As System.IO.Stream)
            Using ms As New System.IO.MemoryStream()
                stream.CopyTo(ms)
                Data = ms.ToArray()
            End Using
        End Sub
        Public ReadOnly Property Data As Byte()
        Friend Shared Function Blank() As SvgImage
            Return New SvgImage(New System.IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes("<svg xmlns=""http://www.w3.org/2000/svg"" width=""16"" height=""16""/>")))
        End Function
    End Class

End Namespace

Namespace DevExpress.Utils.Animation
    Public Enum WaitingAnimatorType
        [Default] = 0
        Ring = 1
        Line = 2
        Bar = 3
    End Enum
End Namespace

Namespace DevExpress.Utils.Drawing
    ''' <summary>Wraps the Graphics a painter draws on.</summary>
    Public Class GraphicsCache
        Implements IDisposable
        Public Sub New(g As Graphics)
            Graphics = g
        End Sub
        Public ReadOnly Property Graphics As Graphics
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace

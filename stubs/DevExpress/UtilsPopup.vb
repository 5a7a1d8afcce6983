' Stand-in for DevExpress.Utils.ToolTipController (ShowHint/HideHint show a small window) and DevExpress.Utils.FlyoutPanel (ShowPopup/HidePopup a panel over its owner).
Namespace DevExpress.Utils

    Public Enum ToolTipStyle
        [Default] = 0
        Windows7 = 1
    End Enum

    Public Enum ToolTipType
        [Default] = 0
        Standard = 1
        SuperTip = 2
        Flyout = 3
    End Enum

    Public Enum ToolTipLocation
        [Default] = 0
        BottomLeft = 1
        BottomRight = 2
        BottomCenter = 3
        TopLeft = 4
        TopRight = 5
        TopCenter = 6
        LeftTop = 7
        LeftBottom = 8
        LeftCenter = 9
        RightTop = 10
        RightBottom = 11
        RightCenter = 12
    End Enum

    ''' <summary>A borderless topmost window that does not take the focus.</summary>
    Friend Class IpucuFormu
        Inherits Form
        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            ShowInTaskbar = False
            TopMost = True
            StartPosition = FormStartPosition.Manual
            BackColor = SystemColors.Info
            ForeColor = SystemColors.InfoText
            Padding = New Padding(6)
        End Sub
        Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    ''' <summary>ShowHint shows title, text and the ImageList image at ImageIndex near a point; it hides after AutoPopDelay ms or on HideHint.</summary>
    Public Class ToolTipController
        Inherits Component
        Private pencere As Form
        Private zaman As Timer
        ''' <summary>
        ''' ToolTipStyle and ToolTipType are stored but never read by ShowHint, so every hint gets
        ''' the same plain look whatever style or type is set.
        ''' </summary>
        Public Property ToolTipStyle As ToolTipStyle
        Public Property ToolTipType As ToolTipType
        Public Property AutoPopDelay As Integer = 5000
        Public Property ImageList As Object
        Public Property ImageIndex As Integer = -1

        Public Sub ShowHint(toolTip As String, title As String, toolTipLocation As ToolTipLocation, cursorPosition As Point)
            HideHint()
            Dim f As New IpucuFormu With {.Text = title}
            Dim baslik As New Label With {.Text = title, .AutoSize = True, .Font = New Font(f.Font, FontStyle.Bold), .Location = New Point(6, 6)}
            Dim metin As New Label With {.Text = toolTip, .AutoSize = True}
            Dim x = 6
            Dim il = TryCast(ImageList, ImageList)
            If il IsNot Nothing AndAlso ImageIndex >= 0 AndAlso ImageIndex < il.Images.Count Then
                Dim pb As New PictureBox With {.Image = il.Images(ImageIndex), .SizeMode = PictureBoxSizeMode.AutoSize, .Location = New Point(6, 6)}
                f.Controls.Add(pb)
                x = pb.Right + 6
            End If
            baslik.Left = x
            f.Controls.Add(baslik)
            metin.Location = New Point(x, If(String.IsNullOrEmpty(title), 6, baslik.Bottom + 4))
            f.Controls.Add(metin)
            f.ClientSize = New Size(Math.Max(baslik.Right, metin.Right) + 8, metin.Bottom + 8)
            ' Only the five Top values put the window above the point; every other value,
            ' including the Left and Right ones, puts it below, and its left edge is always the
            ' cursor's X. DevExpress places the hint on the side the location names.
            Select Case toolTipLocation
                Case ToolTipLocation.TopRight, ToolTipLocation.TopCenter, ToolTipLocation.TopLeft, ToolTipLocation.RightTop, ToolTipLocation.LeftTop
                    f.Location = New Point(cursorPosition.X, cursorPosition.Y - f.Height - 4)
                Case Else
                    f.Location = New Point(cursorPosition.X, cursorPosition.Y + 18)
            End Select
            pencere = f
            f.Show()
            If AutoPopDelay > 0 Then
                zaman = New Timer With {.Interval = AutoPopDelay}
                AddHandler zaman.Tick, Sub() HideHint()
                zaman.Start()
            End If
        End Sub

        Public Sub HideHint()
            If zaman IsNot Nothing Then zaman.Dispose() : zaman = Nothing
            If pencere IsNot Nothing Then
                Dim f = pencere
                pencere = Nothing
                f.Close()
                f.Dispose()
            End If
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then HideHint()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A panel shown over its OwnerControl (or in its own window without one) by ShowPopup, hidden by HidePopup.</summary>
    Public Class FlyoutPanel
        Inherits Panel
        Private pencere As Form
        Public Sub New()
            Visible = False
        End Sub
        Public Property OwnerControl As Control
        Public Sub ShowPopup()
            Dim kap As Control = OwnerControl
            If kap IsNot Nothing AndAlso Not (TypeOf kap Is ContainerControl OrElse TypeOf kap Is Panel) AndAlso kap.Parent IsNot Nothing Then kap = kap.Parent
            If kap Is Nothing Then
                If pencere Is Nothing Then
                    pencere = New IpucuFormu With {.ClientSize = Size, .Padding = Padding.Empty}
                    pencere.Location = New Point((Screen.PrimaryScreen.WorkingArea.Width - pencere.Width) \ 2, (Screen.PrimaryScreen.WorkingArea.Height - pencere.Height) \ 2)
                    pencere.Controls.Add(Me)
                    Location = Point.Empty
                End If
                Visible = True
                pencere.Show()
            Else
                If Parent IsNot kap Then kap.Controls.Add(Me)
                Location = New Point(Math.Max(0, (kap.ClientSize.Width - Width) \ 2), 0)
                Visible = True
                BringToFront()
            End If
        End Sub
        Public Sub HidePopup()
            Visible = False
            If pencere IsNot Nothing Then pencere.Hide()
        End Sub
    End Class

    Public Class FlyoutPanelControl
        Inherits Panel
        Public Property FlyoutPanel As FlyoutPanel
    End Class

End Namespace

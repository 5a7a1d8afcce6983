' Shows modal DevExpress flyout dialogs, either as a message box with a preset set of buttons or
' wrapped around a user control, and builds flyout panels that host a user control. The public
' NfBoxUI and UcUI overloads only fill in defaults (Popup style, no predicate, an empty message or
' no control) and forward to GenelUI. GenelUI calls SplashScreen.Gizle, picks an owner form,
' builds the buttons from the ETip value, sets the flyout properties, calls FlyoutDialog.Show and
' returns its DialogResult. FlyOutPanel works separately and only assembles a panel attached to
' the given owner control.
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Docking2010.Views.WindowsUI
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports DevExpress.XtraSplashScreen
Imports DevExpress.XtraBars.Docking2010.Customization
Imports DevExpress.Data.Helpers

Public Class DevexUI

    ''' <summary>
    ''' Passes Nothing as the control, so GenelUI takes the plain message path with the Popup style
    ''' and no predicate.
    ''' </summary>
    Public Shared Function NfBoxUI(ByVal Owner As Form, ByVal Baslik As String, ByVal Mesaj As String,
            ByVal Tur As ETip) As DialogResult
        Return GenelUI(Owner, Baslik, Mesaj, Tur, Nothing, FlyoutStyle.Popup, Nothing)
    End Function

    Public Shared Function NfBoxUI(ByVal Owner As Form, ByVal Baslik As String, ByVal Mesaj As String,
            ByVal Tur As ETip, ByVal Style As FlyoutStyle) As DialogResult
        Return GenelUI(Owner, Baslik, Mesaj, Tur, Nothing, Style, Nothing)
    End Function

    Public Shared Function NfBoxUI(ByVal Owner As Form, ByVal Baslik As String, ByVal Mesaj As String,
            ByVal Tur As ETip, ByVal Predicate As Predicate(Of DialogResult)) As DialogResult
        Return GenelUI(Owner, Baslik, Mesaj, Tur, Nothing, FlyoutStyle.Popup, Predicate)
    End Function

    Public Shared Function NfBoxUI(ByVal Owner As Form, ByVal Baslik As String, ByVal Mesaj As String,
           ByVal Tur As ETip, ByVal Style As FlyoutStyle, ByVal Predicate As Predicate(Of DialogResult)) As DialogResult
        Return GenelUI(Owner, Baslik, Mesaj, Tur, Nothing, Style, Predicate)
    End Function

    ''' <summary>
    ''' Passes String.Empty as the message, so the flyout shows only the caption, the buttons chosen
    ''' by Tur and the control.
    ''' </summary>
    Public Shared Function UcUI(ByVal Owner As Form, ByVal Baslik As String,
            ByVal Tur As ETip, ByRef Uc As XtraUserControl) As DialogResult
        Return GenelUI(Owner, Baslik, String.Empty, Tur, Uc, FlyoutStyle.Popup, Nothing)
    End Function

    Public Shared Function UcUI(ByVal Owner As Form, ByVal Baslik As String,
            ByVal Tur As ETip, ByRef Uc As XtraUserControl, ByVal Style As FlyoutStyle) As DialogResult
        Return GenelUI(Owner, Baslik, String.Empty, Tur, Uc, Style, Nothing)
    End Function

    Public Shared Function UcUI(ByVal Owner As Form, ByVal Baslik As String,
            ByVal Tur As ETip, ByRef Uc As XtraUserControl, ByVal Predicate As Predicate(Of DialogResult)) As DialogResult
        Return GenelUI(Owner, Baslik, String.Empty, Tur, Uc, FlyoutStyle.Popup, Predicate)
    End Function

    Public Shared Function UcUI(ByVal Owner As Form, ByVal Baslik As String,
            ByVal Tur As ETip, ByRef Uc As XtraUserControl, ByVal Style As FlyoutStyle, ByVal Predicate As Predicate(Of DialogResult)) As DialogResult
        Return GenelUI(Owner, Baslik, String.Empty, Tur, Uc, Style, Predicate)
    End Function

    ''' <summary>
    ''' Every public overload ends here, and the result is whatever FlyoutDialog.Show returns for
    ''' the pressed command or the predicate.
    ''' </summary>
    Private Shared Function GenelUI(ByVal Owner As Form, ByVal Baslik As String, ByVal Mesaj As String, ByVal Tur As ETip, ByRef Uc As XtraUserControl, ByVal Style As FlyoutStyle, ByVal Predicate As Predicate(Of DialogResult)) As DialogResult
        Dim lOwner As Form = Owner
        Dim lTur As ETip = Tur

        SplashScreen.Gizle()

        ' With no owner given, the active form is used if there is one; TypeOf on Nothing is
        ' False, so a missing active form falls through to Genel.AnaForm, and only while that form
        ' is visible. Otherwise the owner stays Nothing.
        If lOwner Is Nothing Then
            If TypeOf Form.ActiveForm Is Form OrElse TypeOf Form.ActiveForm Is XtraForm Then 'SplashScreen ve diğerleri
                lOwner = Form.ActiveForm
            ElseIf Genel.AnaForm IsNot Nothing AndAlso CBool(Genel.AnaForm.Visible) Then
                lOwner = DirectCast(Genel.AnaForm, Form)
            End If
        End If
        ' A splash screen must not own the dialog, so a splash-screen owner is dropped and the
        ' flyout is shown without an owner.
        If lOwner IsNot Nothing AndAlso TypeOf lOwner Is DevExpress.XtraSplashScreen.SplashScreen Then
            lOwner = Nothing
        End If

        Dim fao As New FlyoutAction

        With fao
            .Caption = Baslik
            .Description = Mesaj
        End With

        ' Each ETip value maps to fixed commands: Tamam gives OK; TamamVazgec gives OK and Cancel;
        ' EvetHayir gives Yes and No; EvetHayirIptal gives Yes, No and Cancel. Yok matches no
        ' branch and adds no buttons.
        If lTur = ETip.Tamam Then
            Dim cmdi As New FlyoutCommand()
            cmdi.Text = "Tamam"
            cmdi.Result = DialogResult.OK
            fao.Commands.Add(cmdi)
        ElseIf lTur = ETip.TamamVazgec Then
            Dim cmdi1 As New FlyoutCommand()
            cmdi1.Text = "Tamam"
            cmdi1.Result = DialogResult.OK
            fao.Commands.Add(cmdi1)

            Dim cmdi As New FlyoutCommand()
            cmdi.Text = "Vazgeç"
            cmdi.Result = DialogResult.Cancel
            fao.Commands.Add(cmdi)
        ElseIf lTur = ETip.EvetHayir Then
            Dim cmdi As New FlyoutCommand()
            cmdi.Text = "Evet"
            cmdi.Result = DialogResult.Yes
            fao.Commands.Add(cmdi)

            Dim cmdi1 As New FlyoutCommand()
            cmdi1.Text = "Hayır"
            cmdi1.Result = DialogResult.No
            fao.Commands.Add(cmdi1)
        ElseIf lTur = ETip.EvetHayirIptal Then
            Dim cmdi As New FlyoutCommand()
            cmdi.Text = "Evet"
            cmdi.Result = DialogResult.Yes
            fao.Commands.Add(cmdi)

            Dim cmdi1 As New FlyoutCommand()
            cmdi1.Text = "Hayır"
            cmdi1.Result = DialogResult.No
            fao.Commands.Add(cmdi1)

            Dim cmdi2 As New FlyoutCommand()
            cmdi2.Text = "Vazgeç"
            cmdi2.Result = DialogResult.Cancel
            fao.Commands.Add(cmdi2)
        End If

        Dim fpo As New FlyoutProperties

        With fpo
            ' Buttons are fixed at 100 by 40 pixels. NoWrap keeps the caption and the description
            ' on single lines.
            .ButtonSize = New Size(100, 40)
            .Style = Style
            .AppearanceCaption.TextOptions.WordWrap = WordWrap.NoWrap
            .AppearanceDescription.TextOptions.WordWrap = WordWrap.NoWrap
        End With

        Dim ret As DialogResult

        ' Without a control, the message overload of Show is used. With a control, the control is
        ' shown as the flyout content.
        If Uc Is Nothing Then
            ret = FlyoutDialog.Show(lOwner, fao, fpo, Predicate)
        Else
            Dim scr As Screen

            ' The screen is captured once, before showing, from the owner or else the primary
            ' screen.
            If lOwner Is Nothing Then
                scr = Screen.PrimaryScreen
            Else
                scr = Screen.FromControl(lOwner)
            End If

            Dim lUc As XtraUserControl = Uc

            Dim relocation As System.Action = Sub()
                                                  ' Centers the control against the owner's size when
                                                  ' there is an owner, or the screen's size when there
                                                  ' is none, so coordinates come from sizes rather
                                                  ' than positions. For example, an owner 500 wide and
                                                  ' a control 301 wide give 250 - 150.5 = 99.5, which
                                                  ' CInt rounds to the even value 100.
                                                  Dim x As Integer = CInt(scr.Bounds.Width / 2 - lUc.Width / 2)
                                                  Dim y As Integer = CInt(scr.Bounds.Height / 2 - lUc.Height / 2)

                                                  If lOwner Is Nothing Then
                                                      x = CInt(scr.Bounds.Width / 2 - lUc.Width / 2)
                                                      y = CInt(scr.Bounds.Height / 2 - lUc.Height / 2)
                                                  Else
                                                      x = CInt(lOwner.Width / 2 - lUc.Width / 2)
                                                      y = CInt(lOwner.Height / 2 - lUc.Height / 2)
                                                  End If

                                                  ' With a caption but no buttons (Yok), the control
                                                  ' moves down 20 pixels. With buttons but no caption,
                                                  ' it moves up 25. Any other combination leaves the
                                                  ' centered point unchanged.
                                                  If Not String.IsNullOrEmpty(fao.Caption) Then
                                                      If lTur = ETip.Yok Then
                                                          y += 20
                                                      End If
                                                  Else
                                                      If lTur <> ETip.Yok Then
                                                          y -= 25
                                                      End If
                                                  End If

                                                  Dim npnt As New System.Drawing.Point(x, y)

                                                  If lUc.Location <> npnt Then
                                                      lUc.Location = npnt
                                                  End If
                                              End Sub

            ' Re-centering is wired only for the Popup style: once when the control loads and
            ' again on every resize.
            If fpo.Style = FlyoutStyle.Popup Then
                AddHandler Uc.SizeChanged, Sub()
                                               relocation.Invoke()
                                           End Sub
                AddHandler Uc.Load, Sub()
                                        relocation.Invoke()
                                    End Sub
            End If

            ' When focus leaves the control, this handler selects and focuses the control again,
            ' so keyboard input stays inside the flyout.
            AddHandler Uc.Leave, Sub()
                                     lUc.Select()
                                     lUc.Focus()
                                 End Sub
            ' TryCast passes the control as a Control to the overload that hosts it as content.
            ret = FlyoutDialog.Show(lOwner, TryCast(Uc, Control), fao, fpo, Predicate)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Links a new FlyoutPanelControl to a borderless panel. The panel takes the user control's
    ''' size and holds the control as a child. A Nothing control leaves the panel empty at its
    ''' default size. CType throws if Owner is not a Control. The panel is returned without being
    ''' shown.
    ''' </summary>
    Public Shared Function FlyOutPanel(ByVal Owner As Object, ByVal UserControl As XtraUserControl) As FlyoutPanel
        Dim fpc As New FlyoutPanelControl

        fpc.TabStop = False

        Dim fp1 As New FlyoutPanel With {.TabStop = False}

        fpc.FlyoutPanel = fp1

        With fp1
            If UserControl IsNot Nothing Then .Size = UserControl.Size
            .BorderStyle = BorderStyle.None

            If UserControl IsNot Nothing Then
                .Controls.Add(UserControl)
            End If

            .OwnerControl = CType(Owner, Control)
        End With

        Return fp1
    End Function

#Region "Enumlar"

    ''' <summary>
    ''' Yok is -1 and means no buttons. The other values count up from 0 and choose the button sets
    ''' built in GenelUI.
    ''' </summary>
    Public Enum ETip
        Yok = -1
        Tamam
        TamamVazgec
        EvetHayir
        EvetHayirIptal
    End Enum

#End Region

End Class

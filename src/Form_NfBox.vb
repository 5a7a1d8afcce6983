''' <summary>
''' A message box hosted as a control inside a dialog. The constructors choose the title, icon and
''' visible buttons, and DevexUI.UcUI shows the control through ShowDialog. Each click or shortcut
''' key runs through WUP_ButtonClick, which sets the host's DialogResult; SonucVer turns that result
''' into a Sonuc. seciliButon and seciliIndex track the highlighted button by its position in
''' WUP.Buttons. The Load, Resize and ParentChanged handlers size and centre the control inside its
''' parent form.
''' </summary>
Public Class Form_NfBox
#Region "Public Variables"
    Public Enum Tur
        Tamam = 0
        EvetHayir = 1
        EvetHayirIptal = 2
    End Enum
    Public Enum Tip
        Sor = 0
        Uyari = 1
        Okey = 2
        Bilgi = 3
        Hata = 4
    End Enum
    Public Enum Sonuc
        Iptal = 0
        Evet = 1
        Hayir = 2
        Tamam = 3
    End Enum
    ''' <summary>
    ''' Load shows the detail button only when DevExpressFonksiyonlari.GridDegerBosMu reports this
    ''' text as not empty. Clicking that button puts the text into a Form_NfBoxDetay.
    ''' </summary>
    Public Property DetayMesaji As String = String.Empty
#End Region

#Region "Private Variables"
    ''' <summary>
    ''' The highlighted button. It stays Nothing until Load picks Tamam or Evet, and Enter, Space
    ''' and the arrow keys do nothing while it is Nothing.
    ''' </summary>
    Private seciliButon As DevExpress.XtraBars.Docking2010.WindowsUIButton = Nothing
    ''' <summary>
    ''' Position of seciliButon in WUP.Buttons, kept in step with it. The arrow-key walks start from
    ''' here.
    ''' </summary>
    Private seciliIndex As Integer = -1
#End Region

#Region "Constructor & Destructor"
    Public Sub New()
        SplashScreen.Gizle()
        Genel.CursorGosterDefault(True)

        ' This call is required by the designer.
        InitializeComponent()

        ' Runs only on screens TamEkranMi treats as small but that exceed 300 on both sides. For
        ' example, 480x800 qualifies because 480 is at most 600. There the captions are replaced
        ' by large images.
        If Form_NfBox.TamEkranMi AndAlso EkranGenisligi() > 300 AndAlso EkranYuksekligi() > 300 Then
            btnTamam.Image = My.Resources.T_80_V_S
            btnTamam.UseCaption = False

            btnEvet.Image = My.Resources.E_80_V_S
            btnEvet.UseCaption = False

            btnHayir.Image = My.Resources.H_80_V_S
            btnHayir.UseCaption = False

            btnDetay.Image = My.Resources.V_Detay_80_S
            btnDetay.UseCaption = False

            btnIptal.Image = My.Resources.Iptal_80_V_S
            btnIptal.UseCaption = False
        End If
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub New(ByVal Owner As Form, ByVal Mesaj As String, ByVal Tur As Tur, ByVal Tip As Tip)
        Me.New()
        ' Tip's integer value indexes both the title and icon arrays, so their order must match
        ' the enum (Sor=0 through Hata=4). A value outside 0–4 throws.
        LBL_BASLIK.Text = {"Soru", "Uyarı", "Tamam", "Bilgi", "Hata"}(Tip)
        LBL_MESAJ.Text = Mesaj
        PE_ICON.Image = {My.Resources.Sor_42_V_R, My.Resources.Unlem_42_V_R, My.Resources.Tamam_42_V_R, My.Resources.Bilgi_42_V_R, My.Resources.Hata_42_V_R}(Tip)
        ' Tamam shows only the OK button, EvetHayir shows Yes and No, and EvetHayirIptal adds
        ' Cancel. The detail button's visibility is decided later, on Load.
        btnTamam.Visible = (Tur = Form_NfBox.Tur.Tamam)
        btnEvet.Visible = (Tur <> Form_NfBox.Tur.Tamam)
        btnHayir.Visible = (Tur <> Form_NfBox.Tur.Tamam)
        btnIptal.Visible = (Tur = Form_NfBox.Tur.EvetHayirIptal)
    End Sub

    Public Sub New(ByVal Owner As Form, ByVal Mesaj As String, ByVal Detay As String)
        ' Always builds an OK-only error box. The detail text is stored after the chained
        ' constructor, and Load reads it afterwards.
        Me.New(Owner, Mesaj, Form_NfBox.Tur.Tamam, Form_NfBox.Tip.Hata)
        DetayMesaji = Detay
    End Sub

    ''' <summary>
    ''' Kontrolü DevexUI.UcUI ile bir diyalogda gösterir; butonlar diyaloğun DialogResult değerini verir.
    ''' </summary>
    Public Function ShowDialog(ByVal Owner As Form) As DialogResult
        Return DevexUI.UcUI(Owner, Nothing, DevexUI.ETip.Yok, Me)
    End Function

    ''' <summary>
    ''' OK, Yes and No map directly. Cancel, None and any other result all become Iptal.
    ''' </summary>
    Public Shared Function SonucVer(ByVal Sonuc As DialogResult) As Sonuc
        Select Case Sonuc
            Case DialogResult.OK : Return Form_NfBox.Sonuc.Tamam
            Case DialogResult.Yes : Return Form_NfBox.Sonuc.Evet
            Case DialogResult.No : Return Form_NfBox.Sonuc.Hayir
            Case Else : Return Form_NfBox.Sonuc.Iptal
        End Select
    End Function
#End Region

#Region "Public Functions"
    Public Sub SetScale()
        ' Everything scales from the screen width against a 240-pixel base. A 720-wide screen
        ' gives factor 3, so the title font is 30 and the message font 24. Fonts are not capped,
        ' but left paddings grow by at most 3 times.
        If EkranGenisligi() > 300 AndAlso EkranYuksekligi() > 300 Then
            Dim baseDeger As Integer = 240
            Dim scaleOrani As Double = (EkranGenisligi() / baseDeger)

            LBL_BASLIK.Font = New Font(LBL_BASLIK.Font.Name, CInt(10 * scaleOrani), LBL_BASLIK.Font.Style)
            LBL_BASLIK.Padding = New Padding(LBL_BASLIK.Padding.Left * IIf(scaleOrani > 3, 3, scaleOrani), LBL_BASLIK.Padding.Top, LBL_BASLIK.Padding.Right, LBL_BASLIK.Padding.Bottom)
            Using g As Graphics = LBL_BASLIK.CreateGraphics
                ' The title height is re-measured so the enlarged font is not clipped.
                LBL_BASLIK.Height = g.MeasureString(LBL_BASLIK.Text, LBL_BASLIK.Font).Height
            End Using

            LBL_MESAJ.Font = New Font(LBL_MESAJ.Font.Name, CInt(8 * scaleOrani), LBL_MESAJ.Font.Style)
            LBL_MESAJ.Padding = New Padding(LBL_MESAJ.Padding.Left * IIf(scaleOrani > 3, 3, scaleOrani), LBL_MESAJ.Padding.Top, LBL_MESAJ.Padding.Right, LBL_MESAJ.Padding.Bottom)

            ' The icon takes 10% of the screen width and the button panel 10% of the screen
            ' height. Both values feed the image sizing below.
            PE_ICON.Width = EkranGenisligi() * 0.1
            PE_ICON.Properties.Padding = New Padding(PE_ICON.Properties.Padding.Left * IIf(scaleOrani > 3, 3, scaleOrani), PE_ICON.Properties.Padding.Top, PE_ICON.Properties.Padding.Right, PE_ICON.Properties.Padding.Bottom)

            WUP.Height = EkranYuksekligi() * 0.1
            WUP.UseButtonBackgroundImages = False
            WUP.ButtonInterval = 20 * scaleOrani

            Dim buyukImage As Image = Nothing
            For i As Integer = 0 To WUP.Buttons.Count - 1
                If WUP.Buttons(i).Properties.Image IsNot Nothing Then
                    buyukImage = WUP.Buttons(i).Properties.Image

                    Dim genislikEklenecek As Integer = 0
                    If buyukImage.Width > buyukImage.Height Then
                        genislikEklenecek = buyukImage.Width - buyukImage.Height
                    End If
                    ' Images become 75% of the panel's inner height, and wider images keep their
                    ' extra width. With a panel height of 100 and padding 10+10, the inner height
                    ' is 80, giving a height of 60. A 90x80 image then gets width 60+10=70.
                    WUP.Buttons(i).Properties.Image = Genel.ResizeImage(buyukImage, ((WUP.Height - (WUP.Padding.Top + WUP.Padding.Bottom)) * 0.75) + genislikEklenecek, (WUP.Height - (WUP.Padding.Top + WUP.Padding.Bottom)) * 0.75)
                End If
            Next
        End If
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Letter shortcuts fire only for visible buttons, but Escape always reports Cancel even
        ' when Iptal is hidden. In every case the key is still passed on to the base
        ' ProcessCmdKey.
        If (keyData = Keys.T AndAlso btnTamam.Visible = True) Then
            WUP_ButtonClick(WUP, New DevExpress.XtraBars.Docking2010.ButtonEventArgs(btnTamam))
        ElseIf (keyData = Keys.E AndAlso btnEvet.Visible = True) Then
            WUP_ButtonClick(WUP, New DevExpress.XtraBars.Docking2010.ButtonEventArgs(btnEvet))
        ElseIf (keyData = Keys.H AndAlso btnHayir.Visible = True) Then
            WUP_ButtonClick(WUP, New DevExpress.XtraBars.Docking2010.ButtonEventArgs(btnHayir))
        ElseIf (keyData = Keys.D AndAlso btnDetay.Visible = True) Then
            WUP_ButtonClick(WUP, New DevExpress.XtraBars.Docking2010.ButtonEventArgs(btnDetay))
        ElseIf (keyData = Keys.Escape) Then
            WUP_ButtonClick(WUP, New DevExpress.XtraBars.Docking2010.ButtonEventArgs(btnIptal))
        ElseIf (keyData = Keys.Enter Or keyData = Keys.Space) Then
            If seciliButon IsNot Nothing Then
                WUP_ButtonClick(WUP, New DevExpress.XtraBars.Docking2010.ButtonEventArgs(seciliButon))
            End If
        ElseIf (keyData = Keys.Left) Then
            solButonSec()
        ElseIf (keyData = Keys.Right) Then
            sagButonSec()
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
#End Region

#Region "Private Functions"
    Private Sub Uc_NfBox_Load(sender As Object, e As EventArgs) Handles Me.Load
        btnDetay.Visible = Not DevExpressFonksiyonlari.GridDegerBosMu(DetayMesaji)

        ' The initial highlight is Tamam at position 0 when it is visible, otherwise Evet at
        ' position 1. These indices must equal the buttons' positions in WUP.Buttons.
        If btnTamam.Visible Then
            Me.seciliButon = btnTamam
            Me.seciliIndex = 0
        ElseIf btnEvet.Visible Then
            Me.seciliButon = btnEvet
            Me.seciliIndex = 1
        End If

        butonAyarla()
    End Sub

    Private Sub butonAyarla()
        ' Highlighting is applied only when a selection exists and the detail button is hidden. A
        ' lone visible button is never bolded, and every other button has its appearance reset.
        If seciliButon IsNot Nothing AndAlso btnDetay.Visible = False Then
            Dim gorunurButonSayisi As Integer = 0
            For Each buton As DevExpress.XtraBars.Docking2010.WindowsUIButton In WUP.Buttons
                If buton.Visible Then
                    gorunurButonSayisi += 1
                End If
            Next

            For Each buton As DevExpress.XtraBars.Docking2010.WindowsUIButton In WUP.Buttons
                If buton Is seciliButon AndAlso gorunurButonSayisi > 1 Then
                    buton.Appearance.Font = New Font(WUP.Font.Name, WUP.Font.Size + 2, FontStyle.Bold)
                Else
                    buton.Appearance.Reset()
                End If
            Next
        End If
    End Sub

    Private Sub solButonSec()
        If seciliButon IsNot Nothing AndAlso seciliIndex > 0 Then
            ' Walks leftward to the nearest visible button. If none is found, the selection stays
            ' where it was; for example, Evet stays selected when Tamam is hidden.
            For i As Integer = seciliIndex - 1 To 0 Step -1
                If WUP.Buttons(i).Properties.Visible Then
                    seciliButon = CType(WUP.Buttons(i), DevExpress.XtraBars.Docking2010.WindowsUIButton)
                    seciliIndex = i
                    Exit For
                End If
            Next

            butonAyarla()
        End If
    End Sub

    Private Sub sagButonSec()
        If seciliButon IsNot Nothing AndAlso seciliIndex < WUP.Buttons.Count - 1 Then
            ' Walks rightward to the nearest visible button. In a Yes/No box, Hayir at position 2
            ' has only hidden buttons after it, so pressing Right there changes nothing.
            For i As Integer = seciliIndex + 1 To WUP.Buttons.Count - 1
                If WUP.Buttons(i).Properties.Visible Then
                    seciliButon = CType(WUP.Buttons(i), DevExpress.XtraBars.Docking2010.WindowsUIButton)
                    seciliIndex = i
                    Exit For
                End If
            Next

            butonAyarla()
        End If
    End Sub

    Private Function btnTamam() As DevExpress.XtraBars.Docking2010.WindowsUIButton
        ' The five buttons are identified purely by their designer order, 0 to 4. Reordering
        ' WUP.Buttons breaks every lookup here, along with seciliIndex.
        Return CType(WUP.Buttons(0), DevExpress.XtraBars.Docking2010.WindowsUIButton)
    End Function

    Private Function btnEvet() As DevExpress.XtraBars.Docking2010.WindowsUIButton
        Return CType(WUP.Buttons(1), DevExpress.XtraBars.Docking2010.WindowsUIButton)
    End Function

    Private Function btnHayir() As DevExpress.XtraBars.Docking2010.WindowsUIButton
        Return CType(WUP.Buttons(2), DevExpress.XtraBars.Docking2010.WindowsUIButton)
    End Function

    Private Function btnDetay() As DevExpress.XtraBars.Docking2010.WindowsUIButton
        Return CType(WUP.Buttons(3), DevExpress.XtraBars.Docking2010.WindowsUIButton)
    End Function

    Private Function btnIptal() As DevExpress.XtraBars.Docking2010.WindowsUIButton
        Return CType(WUP.Buttons(4), DevExpress.XtraBars.Docking2010.WindowsUIButton)
    End Function

    Public Shared Function TamEkranMi() As Boolean
        ' Only the primary screen is checked. Either side being 600 or less switches to
        ' full-screen mode.
        Return EkranGenisligi() <= 600 OrElse EkranYuksekligi() <= 600
    End Function

    Private Shared Function EkranGenisligi() As Integer
        Return Screen.PrimaryScreen.Bounds.Width
    End Function

    Private Shared Function EkranYuksekligi() As Integer
        Return Screen.PrimaryScreen.Bounds.Height
    End Function

    Private Sub WUP_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.Docking2010.ButtonEventArgs) Handles WUP.ButtonClick
        ' The result is written through late binding onto Parent, so the hosting container must
        ' expose a settable DialogResult property.
        If e.Button Is btnTamam() Then
            CObj(Parent).DialogResult = Windows.Forms.DialogResult.OK
        ElseIf e.Button Is btnEvet() Then
            CObj(Parent).DialogResult = Windows.Forms.DialogResult.Yes
        ElseIf e.Button Is btnHayir() Then
            CObj(Parent).DialogResult = Windows.Forms.DialogResult.No
        ElseIf e.Button Is btnDetay() Then
            Dim frmDetay As New Form_NfBoxDetay
            frmDetay.TXT_MESAJ.EditValue = DetayMesaji

            ' The detail view does not set a DialogResult, so the message box stays open
            ' afterwards. In full-screen mode the view fills a borderless maximized form that is
            ' shown modally and then disposed.
            If TamEkranMi() Then
                Dim formEkran As New DevExpress.XtraEditors.XtraForm
                formEkran.WindowState = FormWindowState.Maximized
                formEkran.FormBorderStyle = Windows.Forms.FormBorderStyle.None

                frmDetay.Dock = DockStyle.Fill
                formEkran.Controls.Add(frmDetay)
                formEkran.ShowDialog()
                frmDetay.Dispose()
                frmDetay = Nothing
                formEkran.Dispose()
            Else
                DevexUI.UcUI(Nothing, "Hata Detayı", DevexUI.ETip.Yok, frmDetay)
            End If
        ElseIf e.Button Is btnIptal() Then
            CObj(Parent).DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Private Sub LBL_MESAJ_TextChanged(sender As Object, e As EventArgs) Handles Me.Resize, LBL_MESAJ.TextChanged, Me.Load, LBL_MESAJ.SizeChanged
        ' Recomputes height only outside full-screen mode. The height is the title height plus its
        ' paddings, the message measured at the label's inner width plus its paddings, the panel,
        ' the line and the control's own paddings. For example, 30+10+40+20+50+2+10 gives 162. The
        ' result is capped at the parent's height minus 10.
        If TamEkranMi() = False Then
            Dim g As Graphics = LBL_MESAJ.CreateGraphics
            Dim yukseklik As Integer = 0

            yukseklik += LBL_BASLIK.Height + LBL_BASLIK.Padding.Top + LBL_BASLIK.Padding.Bottom

            yukseklik += g.MeasureString(LBL_MESAJ.Text, LBL_MESAJ.Font, (LBL_MESAJ.Width - (LBL_MESAJ.Padding.Left + LBL_MESAJ.Padding.Right))).Height + LBL_MESAJ.Padding.Top + LBL_MESAJ.Padding.Bottom
            g.Dispose()

            yukseklik += WUP.Height + LBL_CIZGI.Height + Me.Padding.Top + Me.Padding.Bottom

            If Me.ParentForm IsNot Nothing AndAlso yukseklik > Me.ParentForm.Height - 10 Then
                yukseklik = Me.ParentForm.Height - 10
            End If

            If Me.Height <> yukseklik Then
                Me.Height = yukseklik
            End If
        End If
    End Sub

    Private Sub GenislikAyarla() Handles Me.Load, Me.ParentChanged
        If Me.ParentForm IsNot Nothing Then
            Dim widthForm As Integer = Me.ParentForm.Width
            Dim widthKontrol As Integer

            ' A parent wider than 400 gives the control 80% of its width, capped at 400. A
            ' 450-wide parent gives 360, and an 800-wide parent gives 640, capped to 400. Narrower
            ' parents are matched exactly.
            If widthForm > 400 Then
                widthKontrol = Me.ParentForm.Width * 0.8
                If widthKontrol > 400 Then
                    widthKontrol = 400
                End If
            Else
                widthKontrol = widthForm
            End If

            If Me.Width <> widthKontrol Then
                Me.Width = widthKontrol
            End If

            If Me.Height > Me.ParentForm.Height - 10 Then
                Me.Height = Me.ParentForm.Height - 10
            End If

            Dim locationKontrol As Point
            ' Centres the control in the parent. An 800-wide parent with a 400-wide control puts
            ' it at x=200.
            locationKontrol = New Point((widthForm / 2) - (widthKontrol / 2), (Me.ParentForm.Height / 2) - (Me.Height / 2))

            If Me.Location <> locationKontrol Then
                Me.Location = locationKontrol
            End If
        End If
    End Sub
#End Region
End Class

''' <summary>
''' Shows a message in TXT_MESAJ with three WUP buttons: copy it to the clipboard, open a mail
''' message to the support address with the text as body, or close by setting the parent's
''' DialogResult to Cancel. The K, E and Escape keys run the same handler as these buttons. On load
''' and on each parent change the panel sizes and positions itself within the parent form.
''' </summary>
Public Class Form_NfBoxDetay
    Public Sub New()
        InitializeComponent()

        TXT_MESAJ.BackColor = Me.BackColor
        TXT_MESAJ.Properties.Appearance.BackColor = Me.BackColor
        TXT_MESAJ.Properties.AppearanceReadOnly.BackColor = Me.BackColor

        ' The mail button is shown only when Form_NfBox.TamEkranMi() returns False.
        Me.WUP.Buttons(1).Properties.Visible = Not Form_NfBox.TamEkranMi()
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = Keys.K AndAlso WUP.Buttons(0).Properties.Visible = True Then
            WUP_ButtonClick(WUP, New DevExpress.XtraBars.Docking2010.ButtonEventArgs(WUP.Buttons(0)))
        ElseIf keyData = Keys.E AndAlso WUP.Buttons(1).Properties.Visible = True Then
            WUP_ButtonClick(WUP, New DevExpress.XtraBars.Docking2010.ButtonEventArgs(WUP.Buttons(1)))
        ElseIf keyData = Keys.Escape Then
            WUP_ButtonClick(WUP, New DevExpress.XtraBars.Docking2010.ButtonEventArgs(WUP.Buttons(2)))
        End If
        ' Shortcut keys still go on to the base method, so its result is returned for every key.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub WUP_ButtonClick(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs) Handles WUP.ButtonClick
        If e.Button Is WUP.Buttons(0) Then
            If Not String.IsNullOrEmpty(TXT_MESAJ.Text) Then Clipboard.SetText(TXT_MESAJ.Text)
        ElseIf e.Button Is WUP.Buttons(1) Then
            Try
                ' If starting the mail client fails, the error is ignored. Subject and body are
                ' URL-encoded as in Form_HataGoster, with spaces put back.
                Process.Start("mailto:" & AyarlarModulu.Ayarlar.NFDestekMail & "?subject=" & Net.WebUtility.UrlEncode(AyarlarModulu.Ayarlar.ProgramAdi & " - Hata İletisi").Replace("+", " ") & "&body=" & Net.WebUtility.UrlEncode(Replace(TXT_MESAJ.Text, vbCrLf, vbLf)).Replace("+", " "))
            Catch ex As Exception
            End Try
        Else
            ' Parent is late-bound, so it must expose a DialogResult property at run time.
            CObj(Parent).DialogResult = DialogResult.Cancel

        End If
    End Sub

#Region "Genişlik/Yükseklik Ayarlama"
    Private Sub GenislikAyarla() Handles MyClass.Load, Me.ParentChanged
        If Me.ParentForm IsNot Nothing Then
            Dim FW As Integer = Me.ParentForm.Width
            Dim UW As Integer
            If FW > 400 Then
                ' Example: a 600-wide parent gives 480, capped to 400; a 450-wide parent gives
                ' 360.
                UW = Me.ParentForm.Width * 0.8
                If UW > 400 Then UW = 400
            Else
                UW = FW
            End If

            If Me.Width <> UW Then Me.Width = UW

            If Me.Height > Me.ParentForm.Height - 10 Then
                Me.Height = Me.ParentForm.Height - 10
            End If

            ' Horizontally centered; vertically 20 pixels below center, since the offset is
            ' Height/2 - 20.
            Dim konum As New Point(FW / 2 - UW / 2, Me.ParentForm.Height / 2 - (Me.Height / 2 - 20))
            If Me.Location <> konum Then Me.Location = konum
        End If
    End Sub
#End Region
End Class

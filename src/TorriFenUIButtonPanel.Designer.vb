Partial Class TorriFenUIButtonPanel

    Private Sub InitializeComponent()
        Dim ButtonImageOptions2 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim ButtonImageOptions5 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim ButtonImageOptions6 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim ButtonImageOptions4 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim ButtonImageOptions3 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim ButtonImageOptions7 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim ButtonImageOptions8 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim ButtonImageOptions9 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim ButtonImageOptions10 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim ButtonImageOptions1 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()

        Me.SuspendLayout()
        '
        'WindowsUIButtonPanel
        '
        ButtonImageOptions2.SvgImage = My.Resources.Resources.actions_add
        ButtonImageOptions2.SvgImageSize = New System.Drawing.Size(24, 24)
        ButtonImageOptions5.SvgImage = My.Resources.Resources.save
        ButtonImageOptions5.SvgImageSize = New System.Drawing.Size(24, 24)
        ButtonImageOptions6.SvgImage = My.Resources.Resources.actions_remove
        ButtonImageOptions6.SvgImageSize = New System.Drawing.Size(24, 24)
        ButtonImageOptions4.SvgImage = My.Resources.Resources.electronics_keyboard
        ButtonImageOptions4.SvgImageSize = New System.Drawing.Size(24, 24)
        ButtonImageOptions3.SvgImage = My.Resources.Resources.actions_delete
        ButtonImageOptions3.SvgImageSize = New System.Drawing.Size(24, 24)
        ButtonImageOptions7.SvgImage = My.Resources.Resources.actions_check
        ButtonImageOptions7.SvgImageSize = New System.Drawing.Size(24, 24)
        ButtonImageOptions8.SvgImage = My.Resources.Resources.print2
        ButtonImageOptions8.SvgImageSize = New System.Drawing.Size(24, 24)
        ButtonImageOptions9.SvgImageSize = New System.Drawing.Size(24, 24)
        ButtonImageOptions10.SvgImageSize = New System.Drawing.Size(24, 24)
        ButtonImageOptions1.SvgImageSize = New System.Drawing.Size(24, 24)
        Me.Buttons.AddRange(New DevExpress.XtraEditors.ButtonPanel.IBaseButton() {New DevExpress.XtraBars.Docking2010.WindowsUIButton("Yeni Kayıt", False, ButtonImageOptions2, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "Yeni Kayıt (F4)", 0, True, Nothing, True, False, True, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Kaydet", False, ButtonImageOptions5, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "Kaydet (F5)", 1, True, Nothing, True, False, True, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Sil", False, ButtonImageOptions6, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "Sil (F7)", 3, False, Nothing, True, False, True, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Klavye", False, ButtonImageOptions4, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "Klavye", 5, True, Nothing, True, False, True, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Çıkış", False, ButtonImageOptions3, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "Çıkış (Esc)", 6, True, Nothing, True, False, True, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Tamam", False, ButtonImageOptions7, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "Tamam", 2, True, Nothing, True, False, False, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Yazdır", False, ButtonImageOptions8, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "Yazdır", 4, True, Nothing, True, False, False, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Yedek 1", False, ButtonImageOptions9, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "", 7, True, Nothing, True, False, False, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Yedek 2", False, ButtonImageOptions10, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "", 8, True, Nothing, True, False, False, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Yedek 3", False, ButtonImageOptions1, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "", 9, True, Nothing, True, False, False, Nothing, -1, False)})
        Me.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TabStop = False
        Me.Text = "TorriFen İşlemler Menüsü"
        Me.ResumeLayout(False)

    End Sub

End Class

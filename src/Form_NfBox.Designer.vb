<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_NfBox
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim WindowsUIButtonImageOptions1 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim WindowsUIButtonImageOptions2 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim WindowsUIButtonImageOptions3 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim WindowsUIButtonImageOptions4 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim WindowsUIButtonImageOptions5 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Me.LBL_MESAJ = New DevExpress.XtraEditors.LabelControl()
        Me.LBL_BASLIK = New DevExpress.XtraEditors.LabelControl()
        Me.WUP = New DevExpress.XtraBars.Docking2010.WindowsUIButtonPanel()
        Me.LBL_CIZGI = New DevExpress.XtraEditors.LabelControl()
        Me.PE_ICON = New DevExpress.XtraEditors.PictureEdit()
        CType(Me.PE_ICON.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LBL_MESAJ
        '
        Me.LBL_MESAJ.AllowHtmlString = True
        Me.LBL_MESAJ.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.LBL_MESAJ.Appearance.Options.UseFont = True
        Me.LBL_MESAJ.Appearance.Options.UseTextOptions = True
        Me.LBL_MESAJ.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.LBL_MESAJ.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.LBL_MESAJ.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LBL_MESAJ.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.LBL_MESAJ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LBL_MESAJ.Location = New System.Drawing.Point(47, 38)
        Me.LBL_MESAJ.Name = "LBL_MESAJ"
        Me.LBL_MESAJ.Padding = New System.Windows.Forms.Padding(10, 5, 0, 0)
        Me.LBL_MESAJ.Size = New System.Drawing.Size(330, 59)
        Me.LBL_MESAJ.TabIndex = 13
        Me.LBL_MESAJ.Text = "Mesaj as das d ds ASD ASD A SDASDSADASDASDSAD  ASD a sads ad sads ad sa sad sa as " &
    "sad asd asdasdasdsadsad sadasd!"
        '
        'LBL_BASLIK
        '
        Me.LBL_BASLIK.AllowHtmlString = True
        Me.LBL_BASLIK.Appearance.Font = New System.Drawing.Font("Tahoma", 14.0!)
        Me.LBL_BASLIK.Appearance.Options.UseFont = True
        Me.LBL_BASLIK.Appearance.Options.UseTextOptions = True
        Me.LBL_BASLIK.Appearance.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        Me.LBL_BASLIK.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.LBL_BASLIK.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.LBL_BASLIK.AutoEllipsis = True
        Me.LBL_BASLIK.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LBL_BASLIK.Dock = System.Windows.Forms.DockStyle.Top
        Me.LBL_BASLIK.Location = New System.Drawing.Point(47, 15)
        Me.LBL_BASLIK.Name = "LBL_BASLIK"
        Me.LBL_BASLIK.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.LBL_BASLIK.ShowToolTips = False
        Me.LBL_BASLIK.Size = New System.Drawing.Size(330, 23)
        Me.LBL_BASLIK.TabIndex = 12
        Me.LBL_BASLIK.Text = "Onay"
        '
        'WUP
        '
        Me.WUP.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.WUP.ButtonInterval = 20
        WindowsUIButtonImageOptions1.Image = My.Resources.Resources.T_16_V_S
        WindowsUIButtonImageOptions2.Image = My.Resources.Resources.E_16_V_S
        WindowsUIButtonImageOptions3.Image = My.Resources.Resources.H_16_V_S
        WindowsUIButtonImageOptions4.Image = My.Resources.Resources.V_Detay_16_S
        WindowsUIButtonImageOptions5.Image = My.Resources.Resources.V_Kapat_16_S
        Me.WUP.Buttons.AddRange(New DevExpress.XtraEditors.ButtonPanel.IBaseButton() {New DevExpress.XtraBars.Docking2010.WindowsUIButton("Tamam", True, WindowsUIButtonImageOptions1, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "", -1, True, Nothing, True, False, True, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Evet", True, WindowsUIButtonImageOptions2, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "", -1, True, Nothing, True, False, True, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Hayır", True, WindowsUIButtonImageOptions3, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "", -1, True, Nothing, True, False, True, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Detay", True, WindowsUIButtonImageOptions4, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "", -1, True, Nothing, True, False, True, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("İptal", True, WindowsUIButtonImageOptions5, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "", -1, True, Nothing, True, False, True, Nothing, -1, False)})
        Me.WUP.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.WUP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(74, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.WUP.Location = New System.Drawing.Point(0, 110)
        Me.WUP.Name = "WUP"
        Me.WUP.Size = New System.Drawing.Size(377, 66)
        Me.WUP.TabIndex = 6
        '
        'LBL_CIZGI
        '
        Me.LBL_CIZGI.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LBL_CIZGI.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LBL_CIZGI.LineVisible = True
        Me.LBL_CIZGI.Location = New System.Drawing.Point(0, 97)
        Me.LBL_CIZGI.Name = "LBL_CIZGI"
        Me.LBL_CIZGI.Size = New System.Drawing.Size(377, 13)
        Me.LBL_CIZGI.TabIndex = 14
        '
        'PE_ICON
        '
        Me.PE_ICON.Dock = System.Windows.Forms.DockStyle.Left
        Me.PE_ICON.EditValue = My.Resources.Resources.Bilgi_42_V_R
        Me.PE_ICON.Location = New System.Drawing.Point(0, 15)
        Me.PE_ICON.Name = "PE_ICON"
        Me.PE_ICON.Properties.AllowFocused = False
        Me.PE_ICON.Properties.AllowScrollOnMouseWheel = DevExpress.Utils.DefaultBoolean.[False]
        Me.PE_ICON.Properties.AllowZoomOnMouseWheel = DevExpress.Utils.DefaultBoolean.[False]
        Me.PE_ICON.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.PE_ICON.Properties.Appearance.Options.UseBackColor = True
        Me.PE_ICON.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PE_ICON.Properties.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.PE_ICON.Properties.PictureAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.PE_ICON.Properties.ShowMenu = False
        Me.PE_ICON.Properties.ShowZoomSubMenu = DevExpress.Utils.DefaultBoolean.[False]
        Me.PE_ICON.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PE_ICON.Size = New System.Drawing.Size(47, 82)
        Me.PE_ICON.TabIndex = 9
        '
        'Form_NfBox
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.LBL_MESAJ)
        Me.Controls.Add(Me.LBL_BASLIK)
        Me.Controls.Add(Me.PE_ICON)
        Me.Controls.Add(Me.LBL_CIZGI)
        Me.Controls.Add(Me.WUP)
        Me.Name = "Form_NfBox"
        Me.Padding = New System.Windows.Forms.Padding(0, 15, 0, 7)
        Me.Size = New System.Drawing.Size(377, 183)
        CType(Me.PE_ICON.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WUP As DevExpress.XtraBars.Docking2010.WindowsUIButtonPanel
    Friend WithEvents PE_ICON As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents LBL_BASLIK As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LBL_MESAJ As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LBL_CIZGI As DevExpress.XtraEditors.LabelControl

End Class

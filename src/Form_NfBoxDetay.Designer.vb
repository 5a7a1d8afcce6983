<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_NfBoxDetay
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl, bileşen listesini temizlemek için işlem Dispose seçeneğini geçersiz kılar.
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

    'Windows Form Tasarımcısı gerekli
    Private components As System.ComponentModel.IContainer

    'NOT: Aşağıdaki yordam Windows Form Tasarımcısı için gereklidir.
    'Windows Form Tasarımcısı kullanılarak değiştirilebilir.  
    'Kod düzenleyici kullanılarak değiştirmeyin.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim WindowsUIButtonImageOptions1 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_NfBoxDetay))
        Dim WindowsUIButtonImageOptions2 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Dim WindowsUIButtonImageOptions3 As DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions = New DevExpress.XtraBars.Docking2010.WindowsUIButtonImageOptions()
        Me.WUP = New DevExpress.XtraBars.Docking2010.WindowsUIButtonPanel()
        Me.TXT_MESAJ = New DevExpress.XtraEditors.MemoEdit()
        CType(Me.TXT_MESAJ.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WUP
        '
        Me.WUP.ButtonInterval = 20
        WindowsUIButtonImageOptions1.Image = CType(resources.GetObject("WindowsUIButtonImageOptions1.Image"), System.Drawing.Image)
        WindowsUIButtonImageOptions2.Image = CType(resources.GetObject("WindowsUIButtonImageOptions2.Image"), System.Drawing.Image)
        WindowsUIButtonImageOptions3.Image = My.Resources.Resources.V_Kapat_16_S
        Me.WUP.Buttons.AddRange(New DevExpress.XtraEditors.ButtonPanel.IBaseButton() {New DevExpress.XtraBars.Docking2010.WindowsUIButton("Kopyala", True, WindowsUIButtonImageOptions1, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "", -1, True, Nothing, True, False, True, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("E-Mail", True, WindowsUIButtonImageOptions2, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "", -1, True, Nothing, True, False, True, Nothing, -1, False), New DevExpress.XtraBars.Docking2010.WindowsUIButton("Kapat", True, WindowsUIButtonImageOptions3, DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "", -1, True, Nothing, True, False, True, Nothing, -1, False)})
        Me.WUP.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.WUP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(74, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.WUP.Location = New System.Drawing.Point(5, 252)
        Me.WUP.Name = "WUP"
        Me.WUP.Size = New System.Drawing.Size(422, 66)
        Me.WUP.TabIndex = 7
        '
        'TXT_MESAJ
        '
        Me.TXT_MESAJ.AllowHtmlTextInToolTip = DevExpress.Utils.DefaultBoolean.[False]
        Me.TXT_MESAJ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TXT_MESAJ.EditValue = "55"
        Me.TXT_MESAJ.Location = New System.Drawing.Point(5, 10)
        Me.TXT_MESAJ.Name = "TXT_MESAJ"
        Me.TXT_MESAJ.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.TXT_MESAJ.Properties.Appearance.Options.UseFont = True
        Me.TXT_MESAJ.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.TXT_MESAJ.Properties.ReadOnly = True
        Me.TXT_MESAJ.Size = New System.Drawing.Size(422, 242)
        Me.TXT_MESAJ.TabIndex = 8
        '
        'Form_NfBoxDetay
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.TXT_MESAJ)
        Me.Controls.Add(Me.WUP)
        Me.Name = "Form_NfBoxDetay"
        Me.Padding = New System.Windows.Forms.Padding(5, 10, 0, 0)
        Me.Size = New System.Drawing.Size(427, 318)
        CType(Me.TXT_MESAJ.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents WUP As DevExpress.XtraBars.Docking2010.WindowsUIButtonPanel
    Friend WithEvents TXT_MESAJ As DevExpress.XtraEditors.MemoEdit
End Class

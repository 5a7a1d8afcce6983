<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormGenelAyar
    Inherits DevExpress.XtraEditors.XtraForm

    'Form, bileşen listesini temizlemek için işlem Dispose seçeneğini geçersiz kılar.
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
        Me.LBL_AYARADI = New DevExpress.XtraEditors.LabelControl()
        Me.TXT_AYARADI = New DevExpress.XtraEditors.TextEdit()
        Me.CHK_VARSAYILAN = New System.Windows.Forms.CheckBox()
        Me.BTN_TAMAM = New System.Windows.Forms.Button()
        Me.BTN_IPTAL = New System.Windows.Forms.Button()
        CType(Me.TXT_AYARADI.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LBL_AYARADI
        '
        Me.LBL_AYARADI.Location = New System.Drawing.Point(12, 15)
        Me.LBL_AYARADI.Name = "LBL_AYARADI"
        Me.LBL_AYARADI.Size = New System.Drawing.Size(60, 13)
        Me.LBL_AYARADI.TabIndex = 0
        Me.LBL_AYARADI.Text = "Ayar Adı"
        '
        'TXT_AYARADI
        '
        Me.TXT_AYARADI.Location = New System.Drawing.Point(78, 12)
        Me.TXT_AYARADI.Name = "TXT_AYARADI"
        Me.TXT_AYARADI.Size = New System.Drawing.Size(214, 20)
        Me.TXT_AYARADI.TabIndex = 1
        '
        'CHK_VARSAYILAN
        '
        Me.CHK_VARSAYILAN.Location = New System.Drawing.Point(78, 40)
        Me.CHK_VARSAYILAN.Name = "CHK_VARSAYILAN"
        Me.CHK_VARSAYILAN.Size = New System.Drawing.Size(214, 20)
        Me.CHK_VARSAYILAN.TabIndex = 2
        Me.CHK_VARSAYILAN.Text = "Varsayılan ayar"
        '
        'BTN_TAMAM
        '
        Me.BTN_TAMAM.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BTN_TAMAM.Location = New System.Drawing.Point(114, 70)
        Me.BTN_TAMAM.Name = "BTN_TAMAM"
        Me.BTN_TAMAM.Size = New System.Drawing.Size(85, 25)
        Me.BTN_TAMAM.TabIndex = 3
        Me.BTN_TAMAM.Text = "Tamam"
        '
        'BTN_IPTAL
        '
        Me.BTN_IPTAL.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BTN_IPTAL.Location = New System.Drawing.Point(207, 70)
        Me.BTN_IPTAL.Name = "BTN_IPTAL"
        Me.BTN_IPTAL.Size = New System.Drawing.Size(85, 25)
        Me.BTN_IPTAL.TabIndex = 4
        Me.BTN_IPTAL.Text = "Vazgeç"
        '
        'FormGenelAyar
        '
        Me.AcceptButton = Me.BTN_TAMAM
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.BTN_IPTAL
        Me.ClientSize = New System.Drawing.Size(304, 107)
        Me.Controls.Add(Me.BTN_IPTAL)
        Me.Controls.Add(Me.BTN_TAMAM)
        Me.Controls.Add(Me.CHK_VARSAYILAN)
        Me.Controls.Add(Me.TXT_AYARADI)
        Me.Controls.Add(Me.LBL_AYARADI)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormGenelAyar"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Ayar Kaydet"
        CType(Me.TXT_AYARADI.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LBL_AYARADI As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TXT_AYARADI As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CHK_VARSAYILAN As System.Windows.Forms.CheckBox
    Friend WithEvents BTN_TAMAM As System.Windows.Forms.Button
    Friend WithEvents BTN_IPTAL As System.Windows.Forms.Button
End Class

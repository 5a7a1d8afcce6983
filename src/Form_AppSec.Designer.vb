<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_AppSec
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
        Me.LBL_UYGULAMA = New DevExpress.XtraEditors.LabelControl()
        Me.CMB_UYGULAMA = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.BTN_TAMAM = New System.Windows.Forms.Button()
        Me.BTN_IPTAL = New System.Windows.Forms.Button()
        CType(Me.CMB_UYGULAMA.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LBL_UYGULAMA
        '
        Me.LBL_UYGULAMA.Location = New System.Drawing.Point(12, 15)
        Me.LBL_UYGULAMA.Name = "LBL_UYGULAMA"
        Me.LBL_UYGULAMA.Size = New System.Drawing.Size(60, 13)
        Me.LBL_UYGULAMA.TabIndex = 0
        Me.LBL_UYGULAMA.Text = "Uygulama"
        '
        'CMB_UYGULAMA
        '
        Me.CMB_UYGULAMA.Location = New System.Drawing.Point(78, 12)
        Me.CMB_UYGULAMA.Name = "CMB_UYGULAMA"
        Me.CMB_UYGULAMA.Size = New System.Drawing.Size(214, 20)
        Me.CMB_UYGULAMA.TabIndex = 1
        '
        'BTN_TAMAM
        '
        Me.BTN_TAMAM.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BTN_TAMAM.Location = New System.Drawing.Point(114, 46)
        Me.BTN_TAMAM.Name = "BTN_TAMAM"
        Me.BTN_TAMAM.Size = New System.Drawing.Size(85, 25)
        Me.BTN_TAMAM.TabIndex = 2
        Me.BTN_TAMAM.Text = "Tamam"
        '
        'BTN_IPTAL
        '
        Me.BTN_IPTAL.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BTN_IPTAL.Location = New System.Drawing.Point(207, 46)
        Me.BTN_IPTAL.Name = "BTN_IPTAL"
        Me.BTN_IPTAL.Size = New System.Drawing.Size(85, 25)
        Me.BTN_IPTAL.TabIndex = 3
        Me.BTN_IPTAL.Text = "Vazgeç"
        '
        'Form_AppSec
        '
        Me.AcceptButton = Me.BTN_TAMAM
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.BTN_IPTAL
        Me.ClientSize = New System.Drawing.Size(304, 83)
        Me.Controls.Add(Me.BTN_IPTAL)
        Me.Controls.Add(Me.BTN_TAMAM)
        Me.Controls.Add(Me.CMB_UYGULAMA)
        Me.Controls.Add(Me.LBL_UYGULAMA)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_AppSec"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Uygulama Seçimi"
        CType(Me.CMB_UYGULAMA.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LBL_UYGULAMA As DevExpress.XtraEditors.LabelControl
    Friend WithEvents CMB_UYGULAMA As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents BTN_TAMAM As System.Windows.Forms.Button
    Friend WithEvents BTN_IPTAL As System.Windows.Forms.Button
End Class

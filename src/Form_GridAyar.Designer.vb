<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_GridAyar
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
        Me.LST_AYARLAR = New System.Windows.Forms.CheckedListBox()
        Me.BTN_TAMAM = New System.Windows.Forms.Button()
        Me.BTN_IPTAL = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LST_AYARLAR
        '
        Me.LST_AYARLAR.CheckOnClick = True
        Me.LST_AYARLAR.Location = New System.Drawing.Point(12, 12)
        Me.LST_AYARLAR.Name = "LST_AYARLAR"
        Me.LST_AYARLAR.Size = New System.Drawing.Size(260, 124)
        Me.LST_AYARLAR.TabIndex = 0
        '
        'BTN_TAMAM
        '
        Me.BTN_TAMAM.Location = New System.Drawing.Point(94, 146)
        Me.BTN_TAMAM.Name = "BTN_TAMAM"
        Me.BTN_TAMAM.Size = New System.Drawing.Size(85, 25)
        Me.BTN_TAMAM.TabIndex = 1
        Me.BTN_TAMAM.Text = "Tamam"
        '
        'BTN_IPTAL
        '
        Me.BTN_IPTAL.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BTN_IPTAL.Location = New System.Drawing.Point(187, 146)
        Me.BTN_IPTAL.Name = "BTN_IPTAL"
        Me.BTN_IPTAL.Size = New System.Drawing.Size(85, 25)
        Me.BTN_IPTAL.TabIndex = 2
        Me.BTN_IPTAL.Text = "Vazgeç"
        '
        'Form_GridAyar
        '
        Me.AcceptButton = Me.BTN_TAMAM
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.BTN_IPTAL
        Me.ClientSize = New System.Drawing.Size(284, 181)
        Me.Controls.Add(Me.BTN_IPTAL)
        Me.Controls.Add(Me.BTN_TAMAM)
        Me.Controls.Add(Me.LST_AYARLAR)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_GridAyar"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Grid Ayarları"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LST_AYARLAR As System.Windows.Forms.CheckedListBox
    Friend WithEvents BTN_TAMAM As System.Windows.Forms.Button
    Friend WithEvents BTN_IPTAL As System.Windows.Forms.Button
End Class

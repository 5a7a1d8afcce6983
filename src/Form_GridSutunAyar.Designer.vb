<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_GridSutunAyar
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
        Me.LBL_SUTUN = New System.Windows.Forms.Label()
        Me.CMB_SUTUN = New System.Windows.Forms.ComboBox()
        Me.LBL_BASLIK = New System.Windows.Forms.Label()
        Me.TXT_BASLIK = New System.Windows.Forms.TextBox()
        Me.LBL_GENISLIK = New System.Windows.Forms.Label()
        Me.NUM_GENISLIK = New System.Windows.Forms.NumericUpDown()
        Me.CHK_GORUNUR = New System.Windows.Forms.CheckBox()
        Me.BTN_TAMAM = New System.Windows.Forms.Button()
        Me.BTN_IPTAL = New System.Windows.Forms.Button()
        CType(Me.NUM_GENISLIK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LBL_SUTUN
        '
        Me.LBL_SUTUN.Location = New System.Drawing.Point(12, 15)
        Me.LBL_SUTUN.Name = "LBL_SUTUN"
        Me.LBL_SUTUN.Size = New System.Drawing.Size(70, 20)
        Me.LBL_SUTUN.Text = "Sütun"
        '
        'CMB_SUTUN
        '
        Me.CMB_SUTUN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CMB_SUTUN.Location = New System.Drawing.Point(88, 12)
        Me.CMB_SUTUN.Name = "CMB_SUTUN"
        Me.CMB_SUTUN.Size = New System.Drawing.Size(184, 21)
        Me.CMB_SUTUN.TabIndex = 0
        '
        'LBL_BASLIK
        '
        Me.LBL_BASLIK.Location = New System.Drawing.Point(12, 44)
        Me.LBL_BASLIK.Name = "LBL_BASLIK"
        Me.LBL_BASLIK.Size = New System.Drawing.Size(70, 20)
        Me.LBL_BASLIK.Text = "Başlık"
        '
        'TXT_BASLIK
        '
        Me.TXT_BASLIK.Location = New System.Drawing.Point(88, 41)
        Me.TXT_BASLIK.Name = "TXT_BASLIK"
        Me.TXT_BASLIK.Size = New System.Drawing.Size(184, 20)
        Me.TXT_BASLIK.TabIndex = 1
        '
        'LBL_GENISLIK
        '
        Me.LBL_GENISLIK.Location = New System.Drawing.Point(12, 73)
        Me.LBL_GENISLIK.Name = "LBL_GENISLIK"
        Me.LBL_GENISLIK.Size = New System.Drawing.Size(70, 20)
        Me.LBL_GENISLIK.Text = "Genişlik"
        '
        'NUM_GENISLIK
        '
        Me.NUM_GENISLIK.Location = New System.Drawing.Point(88, 70)
        Me.NUM_GENISLIK.Maximum = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.NUM_GENISLIK.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NUM_GENISLIK.Name = "NUM_GENISLIK"
        Me.NUM_GENISLIK.Size = New System.Drawing.Size(90, 20)
        Me.NUM_GENISLIK.TabIndex = 2
        Me.NUM_GENISLIK.Value = New Decimal(New Integer() {75, 0, 0, 0})
        '
        'CHK_GORUNUR
        '
        Me.CHK_GORUNUR.Location = New System.Drawing.Point(88, 98)
        Me.CHK_GORUNUR.Name = "CHK_GORUNUR"
        Me.CHK_GORUNUR.Size = New System.Drawing.Size(184, 20)
        Me.CHK_GORUNUR.TabIndex = 3
        Me.CHK_GORUNUR.Text = "Görünür"
        '
        'BTN_TAMAM
        '
        Me.BTN_TAMAM.Location = New System.Drawing.Point(94, 130)
        Me.BTN_TAMAM.Name = "BTN_TAMAM"
        Me.BTN_TAMAM.Size = New System.Drawing.Size(85, 25)
        Me.BTN_TAMAM.TabIndex = 4
        Me.BTN_TAMAM.Text = "Tamam"
        '
        'BTN_IPTAL
        '
        Me.BTN_IPTAL.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BTN_IPTAL.Location = New System.Drawing.Point(187, 130)
        Me.BTN_IPTAL.Name = "BTN_IPTAL"
        Me.BTN_IPTAL.Size = New System.Drawing.Size(85, 25)
        Me.BTN_IPTAL.TabIndex = 5
        Me.BTN_IPTAL.Text = "Vazgeç"
        '
        'Form_GridSutunAyar
        '
        Me.AcceptButton = Me.BTN_TAMAM
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.BTN_IPTAL
        Me.ClientSize = New System.Drawing.Size(284, 165)
        Me.Controls.Add(Me.BTN_IPTAL)
        Me.Controls.Add(Me.BTN_TAMAM)
        Me.Controls.Add(Me.CHK_GORUNUR)
        Me.Controls.Add(Me.NUM_GENISLIK)
        Me.Controls.Add(Me.LBL_GENISLIK)
        Me.Controls.Add(Me.TXT_BASLIK)
        Me.Controls.Add(Me.LBL_BASLIK)
        Me.Controls.Add(Me.CMB_SUTUN)
        Me.Controls.Add(Me.LBL_SUTUN)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_GridSutunAyar"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sütun Ayarları"
        CType(Me.NUM_GENISLIK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LBL_SUTUN As System.Windows.Forms.Label
    Friend WithEvents CMB_SUTUN As System.Windows.Forms.ComboBox
    Friend WithEvents LBL_BASLIK As System.Windows.Forms.Label
    Friend WithEvents TXT_BASLIK As System.Windows.Forms.TextBox
    Friend WithEvents LBL_GENISLIK As System.Windows.Forms.Label
    Friend WithEvents NUM_GENISLIK As System.Windows.Forms.NumericUpDown
    Friend WithEvents CHK_GORUNUR As System.Windows.Forms.CheckBox
    Friend WithEvents BTN_TAMAM As System.Windows.Forms.Button
    Friend WithEvents BTN_IPTAL As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Uc_KayitBilgisi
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
        Me.LBL_KAYITYAPAN = New DevExpress.XtraEditors.LabelControl()
        Me.LBL_KAYITYAPAN_DEGER = New DevExpress.XtraEditors.LabelControl()
        Me.LBL_KAYITTARIHI = New DevExpress.XtraEditors.LabelControl()
        Me.LBL_KAYITTARIHI_DEGER = New DevExpress.XtraEditors.LabelControl()
        Me.LBL_DUZELTMEYAPAN = New DevExpress.XtraEditors.LabelControl()
        Me.LBL_DUZELTMEYAPAN_DEGER = New DevExpress.XtraEditors.LabelControl()
        Me.LBL_DUZELTMETARIHI = New DevExpress.XtraEditors.LabelControl()
        Me.LBL_DUZELTMETARIHI_DEGER = New DevExpress.XtraEditors.LabelControl()
        Me.SuspendLayout()
        '
        'LBL_KAYITYAPAN
        '
        Me.LBL_KAYITYAPAN.Location = New System.Drawing.Point(15, 15)
        Me.LBL_KAYITYAPAN.Name = "LBL_KAYITYAPAN"
        Me.LBL_KAYITYAPAN.Size = New System.Drawing.Size(110, 16)
        Me.LBL_KAYITYAPAN.TabIndex = 0
        Me.LBL_KAYITYAPAN.Text = "Kayıt Yapan"
        '
        'LBL_KAYITYAPAN_DEGER
        '
        Me.LBL_KAYITYAPAN_DEGER.Location = New System.Drawing.Point(130, 15)
        Me.LBL_KAYITYAPAN_DEGER.Name = "LBL_KAYITYAPAN_DEGER"
        Me.LBL_KAYITYAPAN_DEGER.Size = New System.Drawing.Size(220, 16)
        Me.LBL_KAYITYAPAN_DEGER.TabIndex = 1
        '
        'LBL_KAYITTARIHI
        '
        Me.LBL_KAYITTARIHI.Location = New System.Drawing.Point(15, 43)
        Me.LBL_KAYITTARIHI.Name = "LBL_KAYITTARIHI"
        Me.LBL_KAYITTARIHI.Size = New System.Drawing.Size(110, 16)
        Me.LBL_KAYITTARIHI.TabIndex = 2
        Me.LBL_KAYITTARIHI.Text = "Kayıt Tarihi"
        '
        'LBL_KAYITTARIHI_DEGER
        '
        Me.LBL_KAYITTARIHI_DEGER.Location = New System.Drawing.Point(130, 43)
        Me.LBL_KAYITTARIHI_DEGER.Name = "LBL_KAYITTARIHI_DEGER"
        Me.LBL_KAYITTARIHI_DEGER.Size = New System.Drawing.Size(220, 16)
        Me.LBL_KAYITTARIHI_DEGER.TabIndex = 3
        '
        'LBL_DUZELTMEYAPAN
        '
        Me.LBL_DUZELTMEYAPAN.Location = New System.Drawing.Point(15, 71)
        Me.LBL_DUZELTMEYAPAN.Name = "LBL_DUZELTMEYAPAN"
        Me.LBL_DUZELTMEYAPAN.Size = New System.Drawing.Size(110, 16)
        Me.LBL_DUZELTMEYAPAN.TabIndex = 4
        Me.LBL_DUZELTMEYAPAN.Text = "Düzeltme Yapan"
        '
        'LBL_DUZELTMEYAPAN_DEGER
        '
        Me.LBL_DUZELTMEYAPAN_DEGER.Location = New System.Drawing.Point(130, 71)
        Me.LBL_DUZELTMEYAPAN_DEGER.Name = "LBL_DUZELTMEYAPAN_DEGER"
        Me.LBL_DUZELTMEYAPAN_DEGER.Size = New System.Drawing.Size(220, 16)
        Me.LBL_DUZELTMEYAPAN_DEGER.TabIndex = 5
        '
        'LBL_DUZELTMETARIHI
        '
        Me.LBL_DUZELTMETARIHI.Location = New System.Drawing.Point(15, 99)
        Me.LBL_DUZELTMETARIHI.Name = "LBL_DUZELTMETARIHI"
        Me.LBL_DUZELTMETARIHI.Size = New System.Drawing.Size(110, 16)
        Me.LBL_DUZELTMETARIHI.TabIndex = 6
        Me.LBL_DUZELTMETARIHI.Text = "Düzeltme Tarihi"
        '
        'LBL_DUZELTMETARIHI_DEGER
        '
        Me.LBL_DUZELTMETARIHI_DEGER.Location = New System.Drawing.Point(130, 99)
        Me.LBL_DUZELTMETARIHI_DEGER.Name = "LBL_DUZELTMETARIHI_DEGER"
        Me.LBL_DUZELTMETARIHI_DEGER.Size = New System.Drawing.Size(220, 16)
        Me.LBL_DUZELTMETARIHI_DEGER.TabIndex = 7
        '
        'Uc_KayitBilgisi
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.LBL_KAYITYAPAN)
        Me.Controls.Add(Me.LBL_KAYITYAPAN_DEGER)
        Me.Controls.Add(Me.LBL_KAYITTARIHI)
        Me.Controls.Add(Me.LBL_KAYITTARIHI_DEGER)
        Me.Controls.Add(Me.LBL_DUZELTMEYAPAN)
        Me.Controls.Add(Me.LBL_DUZELTMEYAPAN_DEGER)
        Me.Controls.Add(Me.LBL_DUZELTMETARIHI)
        Me.Controls.Add(Me.LBL_DUZELTMETARIHI_DEGER)
        Me.Name = "Uc_KayitBilgisi"
        Me.Size = New System.Drawing.Size(365, 125)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LBL_KAYITYAPAN As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LBL_KAYITYAPAN_DEGER As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LBL_KAYITTARIHI As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LBL_KAYITTARIHI_DEGER As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LBL_DUZELTMEYAPAN As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LBL_DUZELTMEYAPAN_DEGER As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LBL_DUZELTMETARIHI As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LBL_DUZELTMETARIHI_DEGER As DevExpress.XtraEditors.LabelControl
End Class

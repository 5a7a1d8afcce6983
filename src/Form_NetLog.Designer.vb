<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_NetLog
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
        Me.PNL_UST = New System.Windows.Forms.FlowLayoutPanel()
        Me.CHK_SUREKLI = New System.Windows.Forms.CheckBox()
        Me.CHK_USTTE = New System.Windows.Forms.CheckBox()
        Me.CHK_NOTEPAD = New System.Windows.Forms.CheckBox()
        Me.BTN_TEMIZLE = New System.Windows.Forms.Button()
        Me.GC_LOG = New DevExpress.XtraGrid.GridControl()
        Me.DGV_LOG = New DevExpress.XtraGrid.Views.Grid.GridView()
        CType(Me.GC_LOG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_LOG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PNL_UST.SuspendLayout()
        Me.SuspendLayout()
        '
        'PNL_UST
        '
        Me.PNL_UST.Controls.Add(Me.CHK_SUREKLI)
        Me.PNL_UST.Controls.Add(Me.CHK_USTTE)
        Me.PNL_UST.Controls.Add(Me.CHK_NOTEPAD)
        Me.PNL_UST.Controls.Add(Me.BTN_TEMIZLE)
        Me.PNL_UST.Dock = System.Windows.Forms.DockStyle.Top
        Me.PNL_UST.Location = New System.Drawing.Point(0, 0)
        Me.PNL_UST.Name = "PNL_UST"
        Me.PNL_UST.Size = New System.Drawing.Size(784, 32)
        Me.PNL_UST.TabIndex = 0
        '
        'CHK_SUREKLI
        '
        Me.CHK_SUREKLI.AutoSize = True
        Me.CHK_SUREKLI.Name = "CHK_SUREKLI"
        Me.CHK_SUREKLI.TabIndex = 0
        Me.CHK_SUREKLI.Text = "Sürekli Log"
        '
        'CHK_USTTE
        '
        Me.CHK_USTTE.AutoSize = True
        Me.CHK_USTTE.Name = "CHK_USTTE"
        Me.CHK_USTTE.TabIndex = 1
        Me.CHK_USTTE.Text = "Her Zaman Üstte"
        '
        'CHK_NOTEPAD
        '
        Me.CHK_NOTEPAD.AutoSize = True
        Me.CHK_NOTEPAD.Name = "CHK_NOTEPAD"
        Me.CHK_NOTEPAD.TabIndex = 2
        Me.CHK_NOTEPAD.Text = "Dosyaya Yaz"
        '
        'BTN_TEMIZLE
        '
        Me.BTN_TEMIZLE.Name = "BTN_TEMIZLE"
        Me.BTN_TEMIZLE.Size = New System.Drawing.Size(85, 25)
        Me.BTN_TEMIZLE.TabIndex = 3
        Me.BTN_TEMIZLE.Text = "Temizle"
        '
        'GC_LOG
        '
        Me.GC_LOG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GC_LOG.Location = New System.Drawing.Point(0, 32)
        Me.GC_LOG.MainView = Me.DGV_LOG
        Me.GC_LOG.Name = "GC_LOG"
        Me.GC_LOG.Size = New System.Drawing.Size(784, 429)
        Me.GC_LOG.TabIndex = 1
        Me.GC_LOG.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.DGV_LOG})
        '
        'DGV_LOG
        '
        Me.DGV_LOG.GridControl = Me.GC_LOG
        Me.DGV_LOG.Name = "DGV_LOG"
        Me.DGV_LOG.OptionsBehavior.Editable = False
        Me.DGV_LOG.OptionsView.ShowGroupPanel = False
        '
        'Form_NetLog
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(784, 461)
        Me.Controls.Add(Me.GC_LOG)
        Me.Controls.Add(Me.PNL_UST)
        Me.Name = "Form_NetLog"
        Me.Text = "NetLog"
        CType(Me.GC_LOG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_LOG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PNL_UST.ResumeLayout(False)
        Me.PNL_UST.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PNL_UST As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents CHK_SUREKLI As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_USTTE As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_NOTEPAD As System.Windows.Forms.CheckBox
    Friend WithEvents BTN_TEMIZLE As System.Windows.Forms.Button
    Friend WithEvents GC_LOG As DevExpress.XtraGrid.GridControl
    Friend WithEvents DGV_LOG As DevExpress.XtraGrid.Views.Grid.GridView
End Class

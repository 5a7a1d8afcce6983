<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Rehber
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
        Me.TXT_ARA = New DevExpress.XtraEditors.TextEdit()
        Me.GC_REHBER = New DevExpress.XtraGrid.GridControl()
        Me.DGV_REHBER = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.PNL_ALT = New System.Windows.Forms.Panel()
        Me.BTN_TAMAM = New System.Windows.Forms.Button()
        Me.BTN_IPTAL = New System.Windows.Forms.Button()
        CType(Me.TXT_ARA.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GC_REHBER, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_REHBER, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PNL_ALT.SuspendLayout()
        Me.SuspendLayout()
        '
        'TXT_ARA
        '
        Me.TXT_ARA.Dock = System.Windows.Forms.DockStyle.Top
        Me.TXT_ARA.Location = New System.Drawing.Point(0, 0)
        Me.TXT_ARA.Name = "TXT_ARA"
        Me.TXT_ARA.Size = New System.Drawing.Size(584, 20)
        Me.TXT_ARA.TabIndex = 0
        '
        'GC_REHBER
        '
        Me.GC_REHBER.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GC_REHBER.Location = New System.Drawing.Point(0, 20)
        Me.GC_REHBER.MainView = Me.DGV_REHBER
        Me.GC_REHBER.Name = "GC_REHBER"
        Me.GC_REHBER.Size = New System.Drawing.Size(584, 381)
        Me.GC_REHBER.TabIndex = 1
        Me.GC_REHBER.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.DGV_REHBER})
        '
        'DGV_REHBER
        '
        Me.DGV_REHBER.GridControl = Me.GC_REHBER
        Me.DGV_REHBER.Name = "DGV_REHBER"
        Me.DGV_REHBER.OptionsBehavior.Editable = False
        Me.DGV_REHBER.OptionsView.ShowGroupPanel = False
        '
        'PNL_ALT
        '
        Me.PNL_ALT.Controls.Add(Me.BTN_TAMAM)
        Me.PNL_ALT.Controls.Add(Me.BTN_IPTAL)
        Me.PNL_ALT.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PNL_ALT.Location = New System.Drawing.Point(0, 401)
        Me.PNL_ALT.Name = "PNL_ALT"
        Me.PNL_ALT.Size = New System.Drawing.Size(584, 40)
        Me.PNL_ALT.TabIndex = 2
        '
        'BTN_TAMAM
        '
        Me.BTN_TAMAM.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BTN_TAMAM.Location = New System.Drawing.Point(396, 8)
        Me.BTN_TAMAM.Name = "BTN_TAMAM"
        Me.BTN_TAMAM.Size = New System.Drawing.Size(85, 25)
        Me.BTN_TAMAM.TabIndex = 0
        Me.BTN_TAMAM.Text = "Tamam"
        '
        'BTN_IPTAL
        '
        Me.BTN_IPTAL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BTN_IPTAL.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BTN_IPTAL.Location = New System.Drawing.Point(489, 8)
        Me.BTN_IPTAL.Name = "BTN_IPTAL"
        Me.BTN_IPTAL.Size = New System.Drawing.Size(85, 25)
        Me.BTN_IPTAL.TabIndex = 1
        Me.BTN_IPTAL.Text = "Vazgeç"
        '
        'Form_Rehber
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.BTN_IPTAL
        Me.ClientSize = New System.Drawing.Size(584, 441)
        Me.Controls.Add(Me.GC_REHBER)
        Me.Controls.Add(Me.PNL_ALT)
        Me.Controls.Add(Me.TXT_ARA)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "Form_Rehber"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Rehber"
        CType(Me.TXT_ARA.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GC_REHBER, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_REHBER, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PNL_ALT.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TXT_ARA As DevExpress.XtraEditors.TextEdit
    Friend WithEvents GC_REHBER As DevExpress.XtraGrid.GridControl
    Friend WithEvents DGV_REHBER As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents PNL_ALT As System.Windows.Forms.Panel
    Friend WithEvents BTN_TAMAM As System.Windows.Forms.Button
    Friend WithEvents BTN_IPTAL As System.Windows.Forms.Button
End Class

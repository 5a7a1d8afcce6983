Imports DevExpress.XtraBars.Docking2010

Partial Class NFWUP
    Inherits WindowsUIButtonPanel

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'NFWUP
        '
        Me.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TabStop = False
        Me.Text = "TorriFen İşlemler Menüsü"
        Me.ResumeLayout(False)
    End Sub
End Class

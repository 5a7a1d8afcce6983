<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplashScreen
    Inherits System.Windows.Forms.Form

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
        Me.LBL_BASLIK = New System.Windows.Forms.Label()
        Me.LBL_METIN = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LBL_BASLIK
        '
        Me.LBL_BASLIK.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.LBL_BASLIK.Location = New System.Drawing.Point(15, 12)
        Me.LBL_BASLIK.Name = "LBL_BASLIK"
        Me.LBL_BASLIK.Size = New System.Drawing.Size(330, 22)
        Me.LBL_BASLIK.TabIndex = 0
        '
        'LBL_METIN
        '
        Me.LBL_METIN.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.LBL_METIN.Location = New System.Drawing.Point(15, 40)
        Me.LBL_METIN.Name = "LBL_METIN"
        Me.LBL_METIN.Size = New System.Drawing.Size(330, 34)
        Me.LBL_METIN.TabIndex = 1
        '
        'SplashScreen
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(360, 86)
        Me.Controls.Add(Me.LBL_METIN)
        Me.Controls.Add(Me.LBL_BASLIK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.ControlBox = False
        Me.Name = "SplashScreen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LBL_BASLIK As System.Windows.Forms.Label
    Friend WithEvents LBL_METIN As System.Windows.Forms.Label
End Class

''' <summary>
''' Asks the name of a saved layout and whether it is the default one. OK is possible only with
''' a name.
''' </summary>
Public Class FormGenelAyar
    Public Sub New(ByVal AyarAdi As String, ByVal Varsayilan As Boolean)
        ' Bu çağrı Windows Form Tasarımcısı için gereklidir.
        InitializeComponent()

        TXT_AYARADI.Text = AyarAdi
        CHK_VARSAYILAN.Checked = Varsayilan
        BTN_TAMAM.Enabled = Not String.IsNullOrEmpty(Trim(AyarAdi))
    End Sub

    Private Sub TXT_AYARADI_TextChanged(sender As Object, e As EventArgs) Handles TXT_AYARADI.TextChanged
        BTN_TAMAM.Enabled = Not String.IsNullOrEmpty(Trim(TXT_AYARADI.Text))
    End Sub
End Class

''' <summary>
''' Grid settings: the OptionsView switches of a GridView or a PivotGridControl as a checked list.
''' OK writes them back to the grid, Cancel leaves it as it was.
''' </summary>
Public Class Form_GridAyar
    Private ReadOnly Nesne As Object
    ''' <summary>
    ''' Caption and OptionsView property name of each switch, in list order.
    ''' </summary>
    Private ReadOnly Ayarlar As New List(Of KeyValuePair(Of String, String))

    Public Sub New(ByVal Grid As DevExpress.XtraGrid.Views.Grid.GridView)
        Me.New(CObj(Grid), {"Otomatik Filtre Satırı", "ShowAutoFilterRow", "Grup Paneli", "ShowGroupPanel", "Alt Toplam Satırı", "ShowFooter", "Satır Göstergesi", "ShowIndicator"})
    End Sub

    Public Sub New(ByVal Pivot As DevExpress.XtraPivotGrid.PivotGridControl)
        Me.New(CObj(Pivot), {"Sütun Genel Toplamları", "ShowColumnGrandTotals", "Satır Genel Toplamları", "ShowRowGrandTotals", "Sütun Toplamları", "ShowColumnTotals", "Satır Toplamları", "ShowRowTotals", "Filtre Başlıkları", "ShowFilterHeaders"})
    End Sub

    Private Sub New(ByVal _Nesne As Object, ByVal Liste As String())
        ' Bu çağrı Windows Form Tasarımcısı için gereklidir.
        InitializeComponent()

        Nesne = _Nesne
        For I As Integer = 0 To Liste.Length - 1 Step 2
            Ayarlar.Add(New KeyValuePair(Of String, String)(Liste(I), Liste(I + 1)))
            LST_AYARLAR.Items.Add(Liste(I), CBool(CallByName(Nesne.OptionsView, Liste(I + 1), CallType.Get)))
        Next
    End Sub

    Private Sub BTN_TAMAM_Click(sender As Object, e As EventArgs) Handles BTN_TAMAM.Click
        For I As Integer = 0 To Ayarlar.Count - 1
            CallByName(Nesne.OptionsView, Ayarlar(I).Value, CallType.Let, LST_AYARLAR.GetItemChecked(I))
        Next
        DialogResult = DialogResult.OK
    End Sub
End Class

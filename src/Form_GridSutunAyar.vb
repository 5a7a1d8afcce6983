''' <summary>
''' Column settings: caption, visibility and width of one column of a GridView (its GridColumns)
''' or of a PivotGridControl (its PivotGridFields). The grid's focused column, or the first one,
''' is shown first; FocusedCol picks another. OK writes the chosen column's values back, Cancel
''' leaves it as it was.
''' </summary>
Public Class Form_GridSutunAyar
    Private ReadOnly Sutunlar As New List(Of Object)

    Public Sub New(ByVal Grid As DevExpress.XtraGrid.Views.Grid.GridView)
        ' Bu çağrı Windows Form Tasarımcısı için gereklidir.
        InitializeComponent()
        For Each Sutun As DevExpress.XtraGrid.Columns.GridColumn In Grid.Columns
            Sutunlar.Add(Sutun)
        Next
        Doldur(Grid.FocusedColumn)
    End Sub

    Public Sub New(ByVal Pivot As DevExpress.XtraPivotGrid.PivotGridControl)
        ' Bu çağrı Windows Form Tasarımcısı için gereklidir.
        InitializeComponent()
        For Each Alan As DevExpress.XtraPivotGrid.PivotGridField In Pivot.Fields
            Sutunlar.Add(Alan)
        Next
        Doldur(Nothing)
    End Sub

    Private Sub Doldur(ByVal Ilk As Object)
        For Each Sutun As Object In Sutunlar
            CMB_SUTUN.Items.Add(If(String.IsNullOrEmpty(Sutun.Caption), Sutun.FieldName, Sutun.Caption))
        Next
        BTN_TAMAM.Enabled = Sutunlar.Count > 0
        If Sutunlar.Count > 0 Then CMB_SUTUN.SelectedIndex = Math.Max(0, Sutunlar.IndexOf(Ilk))
    End Sub

    ''' <summary>
    ''' The column being edited. Nothing, or a column of another grid, changes nothing.
    ''' </summary>
    Public Property FocusedCol As Object
        Get
            If CMB_SUTUN.SelectedIndex < 0 Then Return Nothing
            Return Sutunlar(CMB_SUTUN.SelectedIndex)
        End Get
        Set(value As Object)
            If value IsNot Nothing AndAlso Sutunlar.Contains(value) Then CMB_SUTUN.SelectedIndex = Sutunlar.IndexOf(value)
        End Set
    End Property

    Private Sub CMB_SUTUN_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CMB_SUTUN.SelectedIndexChanged
        Dim Sutun As Object = FocusedCol
        If Sutun Is Nothing Then Exit Sub
        TXT_BASLIK.Text = Sutun.Caption
        CHK_GORUNUR.Checked = Sutun.Visible
        NUM_GENISLIK.Value = Math.Max(NUM_GENISLIK.Minimum, Math.Min(NUM_GENISLIK.Maximum, CDec(Sutun.Width)))
    End Sub

    Private Sub BTN_TAMAM_Click(sender As Object, e As EventArgs) Handles BTN_TAMAM.Click
        Dim Sutun As Object = FocusedCol
        If Sutun Is Nothing Then Exit Sub
        Sutun.Caption = TXT_BASLIK.Text
        Sutun.Visible = CHK_GORUNUR.Checked
        Sutun.Width = CInt(NUM_GENISLIK.Value)
        DialogResult = DialogResult.OK
    End Sub
End Class

''' <summary>
''' Lookup picker. Lists the rows of Sq (run through the library's SQL helpers, on the
''' OpsiyonelSirket database when given) or else of DataTable. Double click or Enter takes the
''' focused row, Escape cancels. The chosen row's DonenDegerSira-th value goes to DonenDeger and
''' its DonenTextSira-th value to DonenText: a control gets it in EditValue (DevExpress editors)
''' or Text, a GridColumn or field name gets it in the focused row of Grid. Column positions start
''' at 0; DonenTextSira 0 means the column after DonenDegerSira. The search box filters on the
''' SelectedTextIndex-th column. MaxSatirSayisi above 0 lists only that many rows.
''' Size and place are kept in RegeditIslemleri.Gorunum.RehberSize/RehberLocation.
''' </summary>
Public Class Form_Rehber
    Public Property Sq As String = String.Empty
    Public Property DataTable As System.Data.DataTable = Nothing
    Public Property OpsiyonelSirket As String = String.Empty
    Public Property DonenDeger As Object = Nothing
    Public Property DonenText As Object = Nothing
    Public Property DonenDegerSira As Byte = 0
    Public Property DonenTextSira As Byte = 0
    Public Property SelectedTextIndex As Byte = 0
    Public Property Grid As DevExpress.XtraGrid.Views.Grid.GridView = Nothing
    Public Property MaxSatirSayisi As Integer = 0

    Private Dv As System.Data.DataView = Nothing

    Public Sub New()
        ' Bu çağrı Windows Form Tasarımcısı için gereklidir.
        InitializeComponent()
    End Sub

    Public Property Baslik As String
        Get
            Return Text
        End Get
        Set(value As String)
            Text = value
        End Set
    End Property

    Public ReadOnly Property VeriTuru As RehberDataTuru
        Get
            Return If(String.IsNullOrEmpty(Sq), RehberDataTuru.Datatable, RehberDataTuru.Sql)
        End Get
    End Property

    ''' <summary>
    ''' Loads the rows first; when there is no table (a failed query) the form is not shown, the
    ''' cursor lock is released and Cancel is returned.
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        If Not Listele() Then
            Genel.CursorGosterDefault(True)
            Return DialogResult.Cancel
        End If
        Return MyBase.ShowDialog()
    End Function

    Private Function Listele() As Boolean
        Dim Dt As System.Data.DataTable = Nothing
        Select Case VeriTuru
            Case RehberDataTuru.Sql
                If String.IsNullOrEmpty(OpsiyonelSirket) Then
                    Dt = Sql.Sql_Tablo(Sq)
                Else
                    Dim Baglanti As New Sql.SqlIslemleri(Nothing, OpsiyonelSirket)
                    Try
                        Dt = Baglanti.Sql_Tablo(Sq)
                    Finally
                        Baglanti.Dispose()
                    End Try
                End If
            Case Else
                Dt = DataTable
        End Select
        If Dt Is Nothing Then Return False

        If MaxSatirSayisi > 0 AndAlso Dt.Rows.Count > MaxSatirSayisi Then
            Dim Kisa As System.Data.DataTable = Dt.Clone
            For I As Integer = 0 To MaxSatirSayisi - 1
                Kisa.ImportRow(Dt.Rows(I))
            Next
            Dt = Kisa
        End If

        TXT_ARA.Text = String.Empty
        Dv = New System.Data.DataView(Dt)
        GC_REHBER.DataSource = Dv
        If DGV_REHBER.Columns.Count > SelectedTextIndex Then DGV_REHBER.FocusedColumn = DGV_REHBER.Columns(CInt(SelectedTextIndex))
        If DGV_REHBER.RowCount > 0 Then DGV_REHBER.FocusedRowHandle = 0
        Return True
    End Function

    Private Sub TXT_ARA_TextChanged(sender As Object, e As EventArgs) Handles TXT_ARA.TextChanged
        If Dv Is Nothing OrElse Dv.Table.Columns.Count <= SelectedTextIndex Then Exit Sub
        Dim Aranan As String = TXT_ARA.Text
        If String.IsNullOrEmpty(Aranan) Then
            Dv.RowFilter = String.Empty
        Else
            ' LIKE wildcards and brackets are put in brackets so they match themselves.
            Aranan = Aranan.Replace("[", "[[]").Replace("]", "[]]").Replace("*", "[*]").Replace("%", "[%]").Replace("'", "''")
            Dim Sutun As String = Dv.Table.Columns(CInt(SelectedTextIndex)).ColumnName.Replace("]", "\]")
            Dv.RowFilter = "CONVERT([" & Sutun & "], 'System.String') LIKE '%" & Aranan & "%'"
        End If
        DGV_REHBER.RefreshData()
        If DGV_REHBER.RowCount > 0 Then DGV_REHBER.FocusedRowHandle = 0
    End Sub

    ''' <summary>
    ''' Writes the focused row into the targets and closes with OK. Without a focused row nothing
    ''' happens.
    ''' </summary>
    Private Sub Sec()
        Dim Satir As System.Data.DataRow = DGV_REHBER.GetDataRow(DGV_REHBER.FocusedRowHandle)
        If Satir Is Nothing Then Exit Sub

        Dim SutunSayisi As Integer = Satir.Table.Columns.Count
        Dim DegerSira As Integer = Math.Min(CInt(DonenDegerSira), SutunSayisi - 1)
        Dim TextSira As Integer = If(DonenTextSira > 0, CInt(DonenTextSira), DegerSira + 1)
        TextSira = Math.Min(TextSira, SutunSayisi - 1)

        DegerYaz(DonenDeger, Satir(DegerSira))
        DegerYaz(DonenText, Satir(TextSira))

        DialogResult = DialogResult.OK
    End Sub

    Private Sub DegerYaz(ByVal Hedef As Object, ByVal Deger As Object)
        If Hedef Is Nothing Then Exit Sub
        If TypeOf Hedef Is DevExpress.XtraGrid.Columns.GridColumn Then
            If Grid IsNot Nothing Then Grid.SetRowCellValue(Grid.FocusedRowHandle, DirectCast(Hedef, DevExpress.XtraGrid.Columns.GridColumn), Deger)
        ElseIf TypeOf Hedef Is String Then
            If Grid IsNot Nothing Then Grid.SetRowCellValue(Grid.FocusedRowHandle, CStr(Hedef), Deger)
        ElseIf Hedef.GetType.GetProperty("EditValue") IsNot Nothing Then
            Hedef.EditValue = Deger
        Else
            Hedef.Text = If(Deger Is Nothing OrElse IsDBNull(Deger), String.Empty, Deger.ToString)
        End If
    End Sub

    Private Sub DGV_REHBER_DoubleClick(sender As Object, e As EventArgs) Handles DGV_REHBER.DoubleClick
        Sec()
    End Sub

    Private Sub BTN_TAMAM_Click(sender As Object, e As EventArgs) Handles BTN_TAMAM.Click
        Sec()
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Enter
                Sec()
                Return True
            Case Keys.Escape
                DialogResult = DialogResult.Cancel
                Return True
            Case Keys.Down, Keys.Up
                ' From the search box the arrows move the grid's focused row.
                If TXT_ARA.ContainsFocus AndAlso DGV_REHBER.RowCount > 0 Then
                    Dim Yeni As Integer = DGV_REHBER.FocusedRowHandle + If(keyData = Keys.Down, 1, -1)
                    If Yeni >= 0 AndAlso Yeni < DGV_REHBER.RowCount Then DGV_REHBER.FocusedRowHandle = Yeni
                    Return True
                End If
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Dim Boyut As Size = RegeditIslemleri.Gorunum.RehberSize
            Dim Yer As Point = RegeditIslemleri.Gorunum.RehberLocation
            ' A place no screen shows any more (a removed monitor) is not taken.
            If Screen.AllScreens.Any(Function(s) s.WorkingArea.IntersectsWith(New Rectangle(Yer, Boyut))) Then
                StartPosition = FormStartPosition.Manual
                Location = Yer
            End If
            Size = Boyut
        Catch ex As Exception
        End Try
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        TXT_ARA.Focus()
    End Sub

    Private Sub Me_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If WindowState <> FormWindowState.Normal Then Exit Sub
        Try
            RegeditIslemleri.Gorunum.RehberSize = Size
            RegeditIslemleri.Gorunum.RehberLocation = Location
        Catch ex As Exception
        End Try
    End Sub
End Class

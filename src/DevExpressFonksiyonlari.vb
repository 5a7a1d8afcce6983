' Helpers for DevExpress WinForms controls: emptiness checks, saving and restoring layouts through
' in-memory streams, clipboard shortcuts, export and printing, and the DxGrid wrapper around a
' GridView with its nested helpers. Layout persistence runs through GridDizaynEvent and its pivot
' twin. At form load the current layout is snapshotted into a shared ListeGridSonXML list, then a
' saved layout is read from the TBLAYAR table or the registry and applied. At form closing the
' snapshot is removed and the layout is written back with a version prefix, and the reset menu
' items look up that snapshot by control name and handle. DevNesnePrintable and DevexpressRapor
' wrap printing-system links and report files for export, preview and printing.
Imports DevExpress.Utils
Imports DevExpress.Utils.Drawing
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors.Drawing
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Menu
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraPrinting

Public Module DevExpressFonksiyonlari

    ''' <summary>
    ''' Returns True for Nothing, DBNull and the empty string. Any other value counts as filled,
    ''' including a whitespace string, zero or False. AyarlarModulu.Ayarlar.AyarKontrol runs before
    ''' the check, as it does in several other entry points here.
    ''' </summary>
    Public Function degerBosMu(ByVal value As Object) As Boolean
        AyarlarModulu.Ayarlar.AyarKontrol()

        If IsNothing(value) OrElse IsDBNull(value) Then
            Return True
        ElseIf TypeOf value Is String Then
            Return String.IsNullOrEmpty(CStr(value))
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Unlike degerBosMu, every non-null value goes through CStr. A number such as 0 becomes "0"
    ''' and counts as filled, and a value CStr cannot convert raises InvalidCastException.
    ''' HitInfoInRow calls this inside a Try and turns such an exception into False.
    ''' </summary>
    Public Function GridDegerBosMu(ByVal Value As Object) As Boolean
        AyarlarModulu.Ayarlar.AyarKontrol()
        Return IsNothing(Value) OrElse IsDBNull(Value) OrElse String.IsNullOrEmpty(CStr(Value))
    End Function

    ''' <summary>
    ''' Restores a control's layout from a string made by DevexpressGorunumXML. Nesne is late bound,
    ''' so any object with RestoreLayoutFromStream works and anything else fails at run time. An
    ''' empty or Nothing Data leaves the layout untouched; the version check in GridDizaynEvent
    ''' relies on this when it blanks a mismatched layout.
    ''' </summary>
    Public Sub DevexpressGorunumYukle(ByVal Nesne As Object, ByVal Data As String)
        AyarlarModulu.Ayarlar.AyarKontrol()

        If Not String.IsNullOrEmpty(Data) Then
            Dim Ms As New System.IO.MemoryStream
            Dim Sw As New System.IO.StreamWriter(Ms)
            ' WriteLine appends a line break after the text. DevexpressGorunumXML trims its
            ' output, so a save-and-reload round trip does not grow the string. Flush is needed
            ' because StreamWriter buffers. The seek returns to offset 0 because writing left the
            ' position at the end, where the restore would find nothing to read.
            Sw.WriteLine(Data)
            Sw.Flush()
            Ms.Seek(0, System.IO.SeekOrigin.Begin)

            Nesne.RestoreLayoutFromStream(Ms)

            Ms.Close()
            Ms.Dispose()
            Sw.Close()
            Sw.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Produces the layout as text for storage in ListeGridSonXML, the TBLAYAR table or the
    ''' registry. The late-bound SaveLayoutToStream writes into a memory stream, which is rewound
    ''' before StreamReader reads all of it. The result is trimmed, so leading and trailing
    ''' whitespace never reaches the stored value.
    ''' </summary>
    Public Function DevexpressGorunumXML(ByVal Nesne As Object) As String
        AyarlarModulu.Ayarlar.AyarKontrol()

        Dim Sonuc As String
        Dim Ms As New System.IO.MemoryStream

        Nesne.SaveLayoutToStream(Ms)
        Ms.Seek(0, System.IO.SeekOrigin.Begin)

        Dim Sr As New System.IO.StreamReader(Ms)
        Sonuc = Sr.ReadToEnd()

        Ms.Close()
        Ms.Dispose()
        Sr.Close()
        Sr.Dispose()

        Return Sonuc.Trim()
    End Function

    Public Function DevexpressFormMu(ByVal Form As Object) As Boolean
        Try
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Exports a grid or other printable control through DevNesnePrintable with the wait splash
    ''' enabled. A GridView is swapped for the GridControl that hosts it, because the printable link
    ''' is given the control as its component. Any exception from the dialog or the export is shown
    ''' with NfBox instead of propagating.
    ''' </summary>
    Public Sub DevNesneDisaAktar(ByVal Nesne As Object, ByVal Nereye As Enums.Aktar)
        AyarlarModulu.Ayarlar.AyarKontrol()

        Try
            If TypeOf Nesne Is GridView Then
                Nesne = CType(Nesne, GridView).GridControl
            End If

            Dim Printable As New DevNesnePrintable(Nesne, Nereye) With {.SSGoster = True}
            Printable.Aktar()
            Printable.Dispose()
        Catch ex As Exception
            NfBox("Aktarım sırasında bir hata oluştu!", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' KeyDown handler for a TreeList. Ctrl+C puts the focused node's value in the focused column
    ''' on the clipboard as text. Handled stops the key from reaching the control's own handling.
    ''' Other senders and other keys pass through untouched.
    ''' </summary>
    Public Sub DxTreeCopy(ByVal sender As Object, ByVal e As KeyEventArgs)
        If TypeOf sender Is DevExpress.XtraTreeList.TreeList AndAlso e.Control AndAlso e.KeyCode = Keys.C Then
            Dim Tree As DevExpress.XtraTreeList.TreeList = CType(sender, DevExpress.XtraTreeList.TreeList)
            Clipboard.SetText(CStr(Tree.FocusedNode(Tree.FocusedColumn)))
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Translates SystemColors.Control through the common skin of the given look-and-feel. This
    ''' gives the background colour the active skin paints, instead of the Windows system colour.
    ''' </summary>
    Public Function devExpressAktifArkaPlan(ByVal lookAndFeel As DevExpress.LookAndFeel.Helpers.FormUserLookAndFeel) As Color
        Return DevExpress.Skins.CommonSkins.GetSkin(lookAndFeel).TranslateColor(SystemColors.Control)
    End Function

    ''' <summary>
    ''' Instance members act on the GridView held in Grid, which the constructor sets; shared
    ''' members take the view as an argument. The shared ListeGridSonXML list and the
    ''' saklaDatabase/saklaRegedit entry points give a grid a default-layout snapshot and a
    ''' persisted layout. The reset menu items read that snapshot back.
    ''' </summary>
    Public Class DxGrid
        Private _Grid As GridView

        ''' <summary>
        ''' Holds default layouts captured at form load by defaultLayoutSakla. Entries are built
        ''' from the grid name and its layout string, with O1 set to the GridControl handle. Lookups
        ''' match both name and handle, so two grids with the same name on different open forms keep
        ''' separate entries. The list is shared by all DxGrid instances.
        ''' </summary>
        Friend Shared ListeGridSonXML As List(Of ComboBoxKodTanimClassStr) = New List(Of ComboBoxKodTanimClassStr)

        Public Sub New(ByVal Gr As GridView)
            AyarlarModulu.Ayarlar.AyarKontrol()
            Grid = Gr
        End Sub

#Region "Grid Kısayol Kopyala"
        ''' <summary>
        ''' KeyDown handler for a GridControl. On Ctrl+C it copies the display text of the focused
        ''' cell of the focused view and marks the key handled. KopyalaKisayol does the same but
        ''' skips empty cells.
        ''' </summary>
        Public Shared Sub DxGridCopy(ByVal sender As Object, ByVal e As KeyEventArgs)
            If TypeOf sender Is DevExpress.XtraGrid.GridControl AndAlso e.Control AndAlso e.KeyCode = Keys.C Then
                Clipboard.SetText(TryCast(sender.FocusedView, GridView).GetFocusedDisplayText())
                e.Handled = True
            End If
        End Sub
#End Region

        Public Property Grid() As GridView
            Get
                Return _Grid
            End Get
            Set(ByVal value As GridView)
                _Grid = value
            End Set
        End Property

        ''' <summary>
        ''' Argument bundle for Genel.RehberAc. Rehber builds one instance and stores it both in the
        ''' column's Tag and in its button editor's Tag. The F3 handler and GridEdit_ButtonClick
        ''' read it back from ColumnEdit.Tag, and GridRehberSq edits Sq on that same object. The
        ''' index fields are Byte, so only 0 to 255 fit.
        ''' </summary>
        Public Class ColumnButtonClickDeger
            Public Baslik As String
            Public Sq As String
            Public Kod As GridColumn
            Public KodIndex As Byte
            Public Deger As GridColumn
            Public DegerIndex As Byte
            Public SelectedIndex As Byte
            Public GirisDegeri As String
        End Class

#Region "ColumsBestFit"
        ''' <summary>
        ''' Sizes every column of the view to its content; the overload below sizes one column by
        ''' index.
        ''' </summary>
        Public Sub ColumsBestFit()
            For I As Integer = 0 To (Grid.Columns.Count - 1)
                Grid.Columns(I).BestFit()
            Next
        End Sub
        Public Sub ColumsBestFit(ByVal Index As Integer)
            Grid.Columns(Index).BestFit()
        End Sub
#End Region

#Region "DataSource"
        Public Property DataSource() As DataTable
            Get
                ' Returns Nothing when the view or its control is missing. The bound source must
                ' be a DataTable, a DataView (as DataSourceYukle binds; its table is returned) or
                ' Nothing, to be read here.
                If Grid Is Nothing Then Return Nothing
                If Grid.GridControl Is Nothing Then Return Nothing
                If TypeOf Grid.GridControl.DataSource Is DataView Then Return CType(Grid.GridControl.DataSource, DataView).Table

                Return Grid.GridControl.DataSource
            End Get
            Set(ByVal value As DataTable)
                Dim Dt As New DataTable

                For I As Integer = 0 To value.Columns.Count - 1
                    If Grid.Columns.Count - 1 >= I Then
                        Grid.Columns(I).FieldName = value.Columns(I).ColumnName
                    End If
                    Dt.Columns.Add(value.Columns(I).ColumnName, value.Columns(I).DataType)
                Next

                For I As Integer = 0 To value.Rows.Count - 1
                    Dt.Rows.Add()
                    For J As Integer = 0 To value.Columns.Count - 1
                        Dt.Rows(I)(J) = value.Rows(I)(J)
                    Next
                Next

                Grid.GridControl.DataSource = Dt
            End Set
        End Property
#End Region

#Region "DataSourceSutunlu"
        ''' <summary>
        ''' Copies by position only. The new table's columns are named by index ("0", "1", ...) with
        ''' the default String type, which matches the field names GridSutunEslestir assigns. Source
        ''' column names and types are dropped, and the getter returns the same table as DataSource.
        ''' </summary>
        Public Property DataSourceSutunlu() As DataTable
            Get
                Return DataSource
            End Get
            Set(ByVal value As DataTable)
                Dim Dt As New DataTable

                For I As Integer = 0 To value.Columns.Count - 1
                    Dt.Columns.Add(I)
                Next

                For I As Integer = 0 To value.Rows.Count - 1
                    Dt.Rows.Add()
                    For J As Integer = 0 To value.Columns.Count - 1
                        Dt.Rows(I)(J) = value.Rows(I)(J)
                    Next
                Next

                Grid.GridControl.DataSource = Dt
            End Set
        End Property
#End Region

#Region "Menu"

        ''' <summary>
        ''' Used while a context menu opens. When the right click lands on a data cell, that row
        ''' gets focus and True is returned. Otherwise the answer is whether the already focused
        ''' cell holds a non-empty value. A value GridDegerBosMu cannot convert, or any other
        ''' exception, gives False.
        ''' </summary>
        Public Function HitInfoInRow(ByVal e As DevExpress.XtraGrid.Views.Grid.PopupMenuShowingEventArgs) As Boolean
            'Menu açılırken, sağ tıklanan kayıt üzerine focus ediliyor?

            Dim info As GridHitInfo = Grid.CalcHitInfo(e.Point)

            If info IsNot Nothing AndAlso info.InRow AndAlso info.InRowCell AndAlso info.RowHandle >= 0 Then
                Grid.FocusedRowHandle = info.RowHandle

                Return True
            End If

            Try
                If GridDegerBosMu(Grid.GetFocusedValue) Then
                    Return False
                End If

                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

#Region "Grid Keydown Rehber Aç"
        ''' <summary>
        ''' Hooks F3 on the grid control to open the lookup described by the focused column's
        ''' ColumnButtonClickDeger. Each call adds another handler, so calling it twice for one grid
        ''' opens the lookup twice per key press. Columns without an editor, or whose editor has no
        ''' such tag, are ignored.
        ''' </summary>
        Public Sub GridKeydownRehberAcEventEkle()
            AddHandler Grid.GridControl.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                                     If e.KeyCode <> Keys.F3 OrElse Grid.FocusedColumn Is Nothing OrElse Grid.FocusedColumn.ColumnEdit Is Nothing OrElse _
                                                     Grid.FocusedColumn.ColumnEdit.Tag Is Nothing Then Exit Sub

                                                     If Not TypeOf Grid.FocusedColumn.ColumnEdit.Tag Is ColumnButtonClickDeger Then Exit Sub
                                                     Dim Tag As DxGrid.ColumnButtonClickDeger = Grid.FocusedColumn.ColumnEdit.Tag

                                                     ' On the new-item row, a lookup that does not return
                                                     ' OK deletes the selected rows, which discards a row
                                                     ' started only to pick a value. On existing rows the
                                                     ' dialog result is ignored.
                                                     If Grid.FocusedRowHandle = GridControl.NewItemRowHandle Then
                                                         If Genel.RehberAc(Tag.Baslik, Tag.Sq, Tag.Kod, Tag.Deger, Tag.KodIndex, Tag.DegerIndex, Tag.SelectedIndex, Grid, Nothing) <> DialogResult.OK Then
                                                             Grid.DeleteSelectedRows()
                                                         End If
                                                     Else
                                                         Genel.RehberAc(Tag.Baslik, Tag.Sq, Tag.Kod, Tag.Deger, Tag.KodIndex, Tag.DegerIndex, Tag.SelectedIndex, Grid, Nothing)
                                                     End If
                                                 End Sub
        End Sub
#End Region

#Region "GridEdit_ButtonClick"
        ''' <summary>
        ''' Button click of the editor created by Rehber. The tag is read from the focused column's
        ''' editor rather than from sender, so the clicked editor must belong to the focused column.
        ''' </summary>
        Private Sub GridEdit_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
            Grid.Focus()

            Dim Tag As ColumnButtonClickDeger = Grid.FocusedColumn.ColumnEdit.Tag
            If Grid.GetFocusedRowCellValue(Grid.Columns(0)) Is Nothing And Grid.OptionsView.NewItemRowPosition <> NewItemRowPosition.None Then
                Genel.RehberAc(Tag.Baslik, Tag.Sq, Tag.Kod, Tag.Deger, Tag.KodIndex, Tag.DegerIndex, Tag.SelectedIndex, Grid, Nothing)
            Else
                Genel.RehberAc(Tag.Baslik, Tag.Sq, Tag.Kod, Tag.Deger, Tag.KodIndex, Tag.DegerIndex, Tag.SelectedIndex, Grid, Nothing)
            End If
        End Sub
#End Region


#End Region

#Region "DataTable"
        ''' <summary>
        ''' The getter reads the view back into a new table. Its columns are named after each grid
        ''' column's Name (not its FieldName) and take the default String type. Rows are read by
        ''' handle 0 to DataRowCount-1, so they follow the view's current sorting and grouping
        ''' order.
        ''' </summary>
        Public Property DataTableYukle() As DataTable
            Get
                Dim Dt As New DataTable

                For c As Integer = 0 To Grid.Columns.Count - 1
                    Dt.Columns.Add(Grid.Columns(c).Name)
                Next

                For r As Integer = 0 To (Grid.DataRowCount - 1)
                    Dt.Rows.Add()
                    For c As Integer = 0 To Grid.Columns.Count - 1
                        Dt.Rows(r)(Grid.Columns(c).Name) = Grid.GetRowCellValue(r, Grid.Columns(c))
                    Next
                Next

                Return Dt
            End Get
            Set(ByVal value As DataTable)
                ' The loop below writes row r by handle r, so sorting and grouping are cleared
                ' first to keep handle r pointing at the r-th added row. Rows are then deleted one
                ' at a time from handle 0 until none remain.
                Grid.ClearGrouping()
                Grid.ClearSelection()
                Grid.ClearSorting()

                While Grid.RowCount > 0
                    Grid.DeleteRow(0)
                End While

                ' Field names are rebound by position, so the grid needs at least as many columns
                ' as value. Extra grid columns keep their old field names.
                For c As Integer = 0 To value.Columns.Count - 1
                    Grid.Columns(c).FieldName = value.Columns(c).ColumnName
                Next

                ' Every value is written as text via ToString. DBNull becomes an empty string, and
                ' numbers and dates arrive in their current-culture string form.
                For r As Integer = 0 To (value.Rows.Count - 1)
                    Grid.AddNewRow()
                    Grid.UpdateCurrentRow()
                    For c As Integer = 0 To value.Columns.Count - 1
                        Grid.SetRowCellValue(r, value.Columns(c).ColumnName, value.Rows(r)(c).ToString)
                    Next
                Next

            End Set
        End Property
#End Region

#Region "GridSutunEslestir"
        ''' <summary>
        ''' Gives each grid column the field name of its position ("0", "1", ...). It then binds an
        ''' empty table with matching columns through the DataSource setter, so the grid has an
        ''' empty source that lines up with DataSourceSutunlu.
        ''' </summary>
        Public Sub GridSutunEslestir()
            Dim Dt As New DataTable

            For c As Integer = 0 To Grid.Columns.Count - 1
                Grid.Columns(c).FieldName = c
                Dt.Columns.Add(c)
            Next

            DataSource = Dt
        End Sub

        ''' <summary>
        ''' With no table, this does what the parameterless overload does. With a table, it only
        ''' renames the grid columns' field names after that table's columns by position and binds
        ''' nothing. The table needs at least as many columns as the grid.
        ''' </summary>
        Public Sub GridSutunEslestir(Optional ByVal DataTable As DataTable = Nothing)
            If DataTable Is Nothing Then
                Dim Dt As New DataTable

                For c As Integer = 0 To Grid.Columns.Count - 1
                    Grid.Columns(c).FieldName = c
                    Dt.Columns.Add(c)
                Next

                DataSource = Dt
            Else
                For c As Integer = 0 To Grid.Columns.Count - 1
                    Grid.Columns(c).FieldName = DataTable.Columns(c).ColumnName
                Next
            End If

        End Sub
#End Region

#Region "Rehber"
        ''' <summary>
        ''' Turns a column into a lookup column. A new button editor is created for it, its first
        ''' button gets the F3 hint and shortcut, and clicking it runs GridEdit_ButtonClick.
        ''' Optional Byte arguments that are left out arrive as 0. The same ColumnButtonClickDeger
        ''' object goes into Column.Tag and Edit.Tag, which GridRehberSq and the F3 handler later
        ''' look for.
        ''' </summary>
        Public Sub Rehber(ByVal Baslik As String, ByVal Sq As String, ByVal Column As GridColumn, Optional ByVal KodIndex As Byte = Nothing, Optional ByVal ColumnDeger As GridColumn = Nothing, Optional ByVal DegerIndex As Byte = Nothing, Optional ByVal SelectArama As Byte = Nothing)
            Dim B As New DxGrid.ColumnButtonClickDeger

            B.Baslik = Baslik
            B.Sq = Sq
            B.Kod = Column
            B.KodIndex = KodIndex
            B.Deger = ColumnDeger
            B.DegerIndex = DegerIndex
            B.SelectedIndex = SelectArama
            Column.Tag = B

            Dim Edit As New RepositoryItemButtonEdit

            AddHandler Edit.ButtonClick, AddressOf GridEdit_ButtonClick
            Column.ColumnEdit = Edit
            Edit.Tag = B
            Edit.Buttons(0).ToolTip = "Rehber (F3)"
            Edit.Buttons(0).Shortcut = New DevExpress.Utils.KeyShortcut(Keys.F3)
        End Sub
#End Region

#Region "GridRehberSq"
        ''' <summary>
        ''' Replaces the query text of an existing lookup column. Rehber put one shared object in
        ''' both tags, so changing Sq here is seen by the F3 handler and by the button click.
        ''' Columns not set up by Rehber are left alone.
        ''' </summary>
        Public Sub GridRehberSq(ByVal Col As GridColumn, ByVal SQ As String)
            If Col Is Nothing OrElse Col.Tag Is Nothing OrElse Not TypeOf Col.ColumnEdit.Tag Is DxGrid.ColumnButtonClickDeger Then Exit Sub
            Dim Tag As ColumnButtonClickDeger = Col.ColumnEdit.Tag
            Tag.Sq = SQ
        End Sub
#End Region

#Region "Export"
        ''' <summary>
        ''' In Visual Basic an empty string equals Nothing, so an omitted Adres and an empty one
        ''' both bring up the save dialog. Cancelling the dialog exports nothing. The two methods
        ''' below follow the same pattern for .xlsx and .pdf.
        ''' </summary>
        Public Sub ToXls(Optional ByVal Adres As String = Nothing)
            If Adres = Nothing Then
                Dim Dialog As New SaveFileDialog
                Dialog.Filter = "Office 2007 (.xls)|*.xls"
                Dialog.Title = "Kayıt Yolu..."
                If Dialog.ShowDialog <> DialogResult.OK Then Exit Sub
                Adres = Dialog.FileName
            End If

            Grid.ExportToXls(Adres)
        End Sub
        Public Sub ToXlsx(Optional ByVal Adres As String = Nothing)
            If Adres = Nothing Then
                Dim Dialog As New SaveFileDialog
                Dialog.Filter = "Office 2010 (.xlsx)|*.xlsx"
                Dialog.Title = "Kayıt Yolu..."
                If Dialog.ShowDialog <> DialogResult.OK Then Exit Sub
                Adres = Dialog.FileName
            End If

            Grid.ExportToXlsx(Adres)
        End Sub
        Public Sub ToPdf(Optional ByVal Adres As String = Nothing)
            If Adres = Nothing Then
                Dim Dialog As New SaveFileDialog
                Dialog.Filter = "Pdf (.pdf)|*.pdf"
                Dialog.Title = "Kayıt Yolu..."
                If Dialog.ShowDialog <> DialogResult.OK Then Exit Sub
                Adres = Dialog.FileName
            End If

            Grid.ExportToPdf(Adres)
        End Sub
#End Region

#Region "SutunHataKontrol"
        ''' <summary>
        ''' Walks every data row and returns False at the first cell that carries a column error,
        ''' leaving that row and column focused. True means no error was found, and focus is left on
        ''' the new-item row. With SadeceKritikler set, only errors of type Critical stop the walk.
        ''' </summary>
        Public Function SutunHataKontrol(Optional ByVal SadeceKritikler As Boolean = False) As Boolean
            Grid.RefreshRow(Grid.FocusedRowHandle)
            Grid.RefreshData()

            Grid.FocusedRowHandle = GridControl.NewItemRowHandle

            For r As Integer = 0 To Grid.DataRowCount - 1
                ' GetColumnError reports errors for the focused row, which is why each row is
                ' focused in turn before its columns are checked.
                Grid.FocusedRowHandle = r

                For sut As Integer = 0 To Grid.Columns.Count - 1
                    If Not String.IsNullOrEmpty((Grid.GetColumnError(Grid.Columns(sut)).ToString)) Then
                        If Grid.GetColumnErrorType(Grid.Columns(sut)) = ErrorType.Critical Or Not SadeceKritikler Then
                            Grid.FocusedColumn = Grid.Columns(sut)
                            Grid.Focus()
                            Return False
                        End If
                    End If
                Next
            Next

            Grid.FocusedRowHandle = GridControl.NewItemRowHandle
            Return True
        End Function
#End Region

#Region "Sütun Hatası"
        ''' <summary>
        ''' Snapshot of one cell's error icon as SutunHataListeVer found it, with the row handle in
        ''' Satir and the column in Sutun.
        ''' </summary>
        Public Class SutunHataClass
            Public Property ErrorIcon As Image
            Public Property ErrorIconAlignment As System.Windows.Forms.ErrorIconAlignment
            Public Property ErrorIconBounds As Rectangle
            Public Property ErrorIconText As String
            Public Property ShowErrorIcon As Boolean
            Public Property Satir As Integer
            Public Property Sutun As GridColumn
        End Class

        Public Function GridCellInfo(ByVal Satir As Integer, ByVal Sutun As GridColumn) As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo
            Return CType(_Grid.GetViewInfo(), GridViewInfo).GetGridCellInfo(Satir, Sutun)
        End Function

        ''' <summary>
        ''' Collects every cell whose editor shows an error icon with text, by focusing each cell,
        ''' refreshing it and reading its cell view info. The focus rectangle is hidden during the
        ''' walk and its style restored afterwards. Focus ends on the first error when
        ''' IlkHucreyeFocuslan is set and an error was found; otherwise it returns to the previous
        ''' cell.
        ''' </summary>
        Public Function SutunHataListeVer(Optional ByVal IlkHucreyeFocuslan As Boolean = False) As List(Of SutunHataClass)
            Dim ESKI_FOCUSRECTSTYLE As DrawFocusRectStyle = _Grid.FocusRectStyle

            _Grid.FocusRectStyle = DrawFocusRectStyle.None

            Dim ListeSutunHata As New List(Of SutunHataClass)
            Dim SatirEski As Integer = _Grid.FocusedRowHandle
            Dim Sutun As GridColumn = _Grid.FocusedColumn
            Dim VI As GridViewInfo = CType(_Grid.GetViewInfo(), GridViewInfo)

            For R As Integer = 0 To _Grid.DataRowCount - 1
                _Grid.FocusedRowHandle = R
                For S As Integer = 0 To _Grid.Columns.Count - 1
                    _Grid.FocusedColumn = _Grid.Columns(S)

                    ' The cell is refreshed and AppDoEvents runs before its view info is read.
                    ' Cells with no view info, or with no visible icon, are skipped.
                    _Grid.RefreshRowCell(R, _Grid.Columns(S))
                    AppDoEvents()

                    Dim GCI As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo = VI.GetGridCellInfo(R, _Grid.Columns(S))

                    If GCI IsNot Nothing AndAlso GCI.ViewInfo IsNot Nothing Then
                        If Not String.IsNullOrEmpty(GCI.ViewInfo.ErrorIconText) AndAlso GCI.ViewInfo.ShowErrorIcon Then
                            ListeSutunHata.Add(New SutunHataClass With {.ErrorIcon = GCI.ViewInfo.ErrorIcon, .ErrorIconAlignment = GCI.ViewInfo.ErrorIconAlignment, .ErrorIconBounds = GCI.ViewInfo.ErrorIconBounds, .ErrorIconText = GCI.ViewInfo.ErrorIconText, .ShowErrorIcon = GCI.ViewInfo.ShowErrorIcon, .Satir = R, .Sutun = _Grid.Columns(S)})
                        End If
                    End If
                Next
            Next

            If IlkHucreyeFocuslan AndAlso ListeSutunHata.Count > 0 Then
                _Grid.FocusedRowHandle = ListeSutunHata(0).Satir
                _Grid.FocusedColumn = ListeSutunHata(0).Sutun
            Else
                ' A negative previous handle is kept only when the view has no new-item row;
                ' otherwise focus goes to the new-item row. For example, a previously focused
                ' group row in a view with a new-item row ends with focus on the new-item row.
                If SatirEski >= 0 Then
                    _Grid.FocusedRowHandle = SatirEski
                ElseIf _Grid.OptionsView.NewItemRowPosition = NewItemRowPosition.None Then
                    _Grid.FocusedRowHandle = SatirEski
                Else
                    _Grid.FocusedRowHandle = GridControl.NewItemRowHandle
                End If
                _Grid.FocusedColumn = Sutun
            End If

            _Grid.FocusRectStyle = ESKI_FOCUSRECTSTYLE

            Return ListeSutunHata
        End Function
#End Region

#Region "Satırları Temizle"
        ''' <summary>
        ''' Empties the bound table itself, then rebinds it through the DataSource setter, which
        ''' hands the grid a fresh empty copy with the same columns. Column errors, filters,
        ''' grouping and sorting are then cleared. Nothing happens when the view has no data source.
        ''' </summary>
        Public Sub SatirlariTemizle()
            If Grid.DataSource IsNot Nothing Then
                Dim DT As DataTable = DataSource

                If DT IsNot Nothing Then
                    DT.Rows.Clear()
                    DataSource = DT

                    If Grid.RowCount > 0 Then Grid.FocusedRowHandle = 0
                    Grid.ClearColumnErrors()
                    Grid.ClearColumnsFilter()
                    Grid.ClearGrouping()
                    Grid.ClearSorting()
                End If
            End If
        End Sub
#End Region

#Region "Focuslan"
        ''' <summary>
        ''' Instance shortcut for SatirFocus on this grid. The argument order differs: value first,
        ''' column second.
        ''' </summary>
        Public Sub Focuslan(ByVal Deger As String, ByVal Column As GridColumn)
            SatirFocus(Grid, Column, Deger)
        End Sub
#End Region

#Region "Grid_Set_Focus_to_Cell"
        ''' <summary>
        ''' Clears focus and selection before searching, so a failed search leaves no row focused.
        ''' Nothing, DBNull and empty strings return False at once. Strings match case-insensitively
        ''' in the current culture. Other values match on Equals or the late-bound =, so an Integer
        ''' cell of 5 matches a Long 5 through = even though Equals is False. The first match is
        ''' focused and selected.
        ''' </summary>
        Public Shared Function SatirFocus(ByVal Dgv As GridView, ByVal Column As GridColumn, ByVal Deger As Object) As Boolean
            Dgv.FocusedRowHandle = -1
            Dgv.ClearSelection()

            If IsNothing(Deger) OrElse IsDBNull(Deger) Then
                Return False
            Else
                If Deger.GetType Is GetType(String) Then
                    If String.IsNullOrEmpty(Deger) Then
                        Return False
                    End If
                End If
            End If

            Dim Durum As Boolean = False
            Dim HucreDegeri As Object

            For R As Integer = 0 To Dgv.RowCount - 1
                HucreDegeri = Dgv.GetRowCellValue(R, Column)
                If IsNothing(HucreDegeri) OrElse IsDBNull(HucreDegeri) Then Continue For

                If Deger.GetType Is GetType(String) Then
                    If CStr(HucreDegeri).Equals(CStr(Deger), StringComparison.CurrentCultureIgnoreCase) Then Durum = True
                Else
                    If HucreDegeri.Equals(Deger) OrElse HucreDegeri = Deger Then Durum = True
                End If

                If Durum Then
                    Dgv.FocusedRowHandle = R
                    Exit For
                End If
            Next

            If Durum Then
                Dgv.SelectRow(Dgv.FocusedRowHandle)
            End If

            Return Durum
        End Function

        ''' <summary>
        ''' Deletes every row whose cell in Column matches Deger and reports whether any row was
        ''' deleted. Handles are walked from the last data row down to 0, so a deletion never shifts
        ''' a row still to be checked. Strings compare case-insensitively with Convert.ToString of
        ''' the cell. Other values use Deger.Equals only, so an Integer 5 does not match a Long 5
        ''' here, unlike in SatirFocus.
        ''' </summary>
        Public Shared Function SatirSil(ByVal Dgv As GridView, ByVal Column As GridColumn, ByVal Deger As Object) As Boolean
            If IsNothing(Deger) OrElse IsDBNull(Deger) Then
                Return False
            Else
                If Deger.GetType Is GetType(String) Then
                    If String.IsNullOrEmpty(Deger) Then
                        Return False
                    End If
                End If
            End If

            Dim Durum As Boolean = False

            For R As Integer = Dgv.DataRowCount - 1 To 0 Step -1
                If Deger.GetType Is GetType(String) Then
                    If CStr(Deger).Equals(Convert.ToString(Dgv.GetRowCellValue(R, Column)), StringComparison.CurrentCultureIgnoreCase) Then
                        Dgv.DeleteRow(R)
                        Durum = True
                    End If
                Else
                    If Deger.Equals(Dgv.GetRowCellValue(R, Column)) Then
                        Dgv.DeleteRow(R)
                        Durum = True
                    End If
                End If
            Next

            Return Durum
        End Function
#End Region

#Region "DataSourceYukle"
        ''' <summary>
        ''' Instance form of the shared loader below, for this wrapper's grid.
        ''' </summary>
        Private Sub DataSourceYukle(ByVal Dt As DataTable)
            DataSourceYukle(Grid, Dt)
        End Sub

        ''' <summary>
        ''' Binds the table's DefaultView directly, unlike the DataSource setter. Grid edits
        ''' therefore land in Dt, and the view's sort and filter apply. A Nothing or row-less table
        ''' unbinds the grid. The previous focused row handle and top row index are restored inside
        ''' BeginUpdate/EndUpdate, so a reload keeps the user's position.
        ''' </summary>
        Public Shared Sub DataSourceYukle(ByVal Dgv As GridView, ByVal Dt As DataTable)
            If Dt Is Nothing OrElse Dt.Rows.Count = 0 Then
                Dgv.GridControl.DataSource = Nothing
            Else
                Dim ESKI_UST_SATIR As Integer = Dgv.TopRowIndex
                Dim ESKI_FOCUS As Integer = Dgv.FocusedRowHandle

                Dgv.GridControl.BeginUpdate()

                Dgv.GridControl.DataSource = Dt.DefaultView
                Dgv.FocusedRowHandle = ESKI_FOCUS
                Dgv.TopRowIndex = ESKI_UST_SATIR

                Dgv.GridControl.EndUpdate()
            End If
        End Sub
#End Region

#Region "Menu"
        ''' <summary>
        ''' Adds an item with an SVG image to a grid menu. When the caller passes Nothing, a menu is
        ''' created first, and because Menu is ByRef the caller's variable receives it. BeginGroup
        ''' is applied only when the menu already has items, so the first item never starts a group.
        ''' Act, when given, runs on Click.
        ''' </summary>
        Public Function Menu_Item(ByRef Menu As GridViewMenu, ByVal Caption As String, ByVal Image As DevExpress.Utils.Svg.SvgImage, ByVal BeginGroup As Boolean, ByVal Act As Action) As DXMenuItem
            If Menu Is Nothing Then
                Menu = New GridViewMenu(Grid)
            End If

            Dim DXM As New DXMenuItem
            DXM.Caption = Caption

            If Image IsNot Nothing Then
                DXM.ImageOptions.SvgImage = Image
            End If

            If Menu.Items.Count > 0 Then
                If BeginGroup = True Then DXM.BeginGroup = True
            End If

            If Act IsNot Nothing Then
                AddHandler DXM.Click, Sub() Act.Invoke()
            End If

            Menu.Items.Add(DXM)
            Return DXM
        End Function

        ''' <summary>
        ''' Builds a standalone item without adding it to a menu. BeginGroup is applied
        ''' unconditionally here, since there is no menu to inspect. The caller places the item, for
        ''' example inside a submenu from Menu_ItemSub.
        ''' </summary>
        Public Function Menu_Item(ByVal Caption As String, ByVal Image As DevExpress.Utils.Svg.SvgImage, ByVal BeginGroup As Boolean, ByVal Act As Action) As DXMenuItem
            Dim DXM As New DXMenuItem
            DXM.Caption = Caption

            DXM.BeginGroup = BeginGroup

            If Image IsNot Nothing Then
                DXM.ImageOptions.SvgImage = Image
            End If

            If Act IsNot Nothing Then
                AddHandler DXM.Click, Sub() Act.Invoke()
            End If

            Return DXM
        End Function

        ''' <summary>
        ''' Same as the standalone item, but returns a DXSubMenuItem whose Items collection can hold
        ''' further entries, as Menu_Dizayn uses it.
        ''' </summary>
        Public Function Menu_ItemSub(ByVal Caption As String, ByVal Image As DevExpress.Utils.Svg.SvgImage, ByVal BeginGroup As Boolean, ByVal Act As Action) As DXSubMenuItem
            Dim DXM As New DXSubMenuItem

            DXM.Caption = Caption

            DXM.BeginGroup = BeginGroup

            If Image IsNot Nothing Then
                DXM.ImageOptions.SvgImage = Image
            End If

            If Act IsNot Nothing Then
                AddHandler DXM.Click, Sub() Act.Invoke()
            End If

            Return DXM
        End Function

        ''' <summary>
        ''' Bitmap variant of the menu-adding overload. Image and LargeImage are each set only when
        ''' given. The menu-creation and BeginGroup rules match the SVG variant.
        ''' </summary>
        Public Function Menu_Item(ByRef Menu As GridViewMenu, ByVal Caption As String, ByVal Image As Image, ByVal LargeImage As Image, ByVal BeginGroup As Boolean, ByVal Act As Action) As DXMenuItem
            If Menu Is Nothing Then
                Menu = New GridViewMenu(Grid)
            End If

            Dim DXM As New DXMenuItem
            DXM.Caption = Caption

            If Image IsNot Nothing Then
                DXM.Image = Image
            End If

            If LargeImage IsNot Nothing Then
                DXM.LargeImage = LargeImage
            End If

            If Menu.Items.Count > 0 Then
                If BeginGroup = True Then DXM.BeginGroup = True
            End If

            If Act IsNot Nothing Then
                AddHandler DXM.Click, Sub() Act.Invoke()
            End If

            Menu.Items.Add(DXM)
            Return DXM
        End Function

        ''' <summary>
        ''' Bitmap variant of the standalone item; the submenu version follows it.
        ''' </summary>
        Public Function Menu_Item(ByVal Caption As String, ByVal Image As Image, ByVal LargeImage As Image, ByVal BeginGroup As Boolean, ByVal Act As Action) As DXMenuItem
            Dim DXM As New DXMenuItem
            DXM.Caption = Caption

            DXM.BeginGroup = BeginGroup

            If Image IsNot Nothing Then
                DXM.Image = Image
            End If

            If LargeImage IsNot Nothing Then
                DXM.LargeImage = LargeImage
            End If

            If Act IsNot Nothing Then
                AddHandler DXM.Click, Sub() Act.Invoke()
            End If

            Return DXM
        End Function

        Public Function Menu_ItemSub(ByVal Caption As String, ByVal Image As Image, ByVal LargeImage As Image, ByVal BeginGroup As Boolean, ByVal Act As Action) As DXSubMenuItem
            Dim DXM As New DXSubMenuItem

            DXM.Caption = Caption

            DXM.BeginGroup = BeginGroup

            If Image IsNot Nothing Then
                DXM.Image = Image
            End If

            If LargeImage IsNot Nothing Then
                DXM.LargeImage = LargeImage
            End If

            If Act IsNot Nothing Then
                AddHandler DXM.Click, Sub() Act.Invoke()
            End If

            Return DXM
        End Function


        ''' <summary>
        ''' Shorthand overloads that add an item without an image. Nothing is cast to SvgImage so
        ''' that the SVG overload is the one called.
        ''' </summary>
        Public Function Menu_Item(ByRef Menu As GridViewMenu, ByVal Caption As String) As DXMenuItem
            Return Menu_Item(Menu, Caption, CType(Nothing, DevExpress.Utils.Svg.SvgImage), False, Nothing)
        End Function
        Public Function Menu_Item(ByRef Menu As GridViewMenu, ByVal Caption As String, ByVal Act As Action) As DXMenuItem
            Return Menu_Item(Menu, Caption, CType(Nothing, DevExpress.Utils.Svg.SvgImage), False, Act)
        End Function
        Public Function Menu_Item(ByRef Menu As GridViewMenu, ByVal Caption As String, ByVal BeginGroup As Boolean) As DXMenuItem
            Return Menu_Item(Menu, Caption, CType(Nothing, DevExpress.Utils.Svg.SvgImage), BeginGroup, Nothing)
        End Function
        Public Function Menu_Item(ByRef Menu As GridViewMenu, ByVal Caption As String, ByVal BeginGroup As Boolean, ByVal Act As Action) As DXMenuItem
            Return Menu_Item(Menu, Caption, CType(Nothing, DevExpress.Utils.Svg.SvgImage), BeginGroup, Act)
        End Function

#Region "Grid Menu Yeni Kayıt, Düzenle, Sil ..."

        ''' <summary>
        ''' Stock items with fixed captions and resource images. Only the new-record item asks for a
        ''' group start, which takes effect only when the menu already has items.
        ''' </summary>
        Public Function Menu_YeniKayit(ByRef Menu As GridViewMenu) As DXMenuItem
            Return Menu_Item(Menu, "Yeni Kayıt", My.Resources.actions_add, True, Nothing)
        End Function
        Public Function Menu_YeniKayit(ByRef Menu As GridViewMenu, ByVal Act As Action) As DXMenuItem
            Return Menu_Item(Menu, "Yeni Kayıt", My.Resources.actions_add, True, Act)
        End Function

        Public Function Menu_Duzenle(ByRef Menu As GridViewMenu) As DXMenuItem
            Return Menu_Item(Menu, "Düzenle", My.Resources.actions_edit, False, Nothing)
        End Function
        Public Function Menu_Duzenle(ByRef Menu As GridViewMenu, ByVal Act As Action) As DXMenuItem
            Return Menu_Item(Menu, "Düzenle", My.Resources.actions_edit, False, Act)
        End Function

        Public Function Menu_Sil(ByRef Menu As GridViewMenu) As DXMenuItem
            Return Menu_Item(Menu, "Sil", My.Resources.actions_remove, False, Nothing)
        End Function

        Public Function Menu_Sil(ByRef Menu As GridViewMenu, ByVal Act As Action) As DXMenuItem
            Return Menu_Item(Menu, "Sil", My.Resources.actions_remove, False, Act)
        End Function

        Public Function Menu_Yazdir(ByRef Menu As GridViewMenu) As DXMenuItem
            Return Menu_Item(Menu, "Yazdır", My.Resources.print, False, Nothing)
        End Function

        Public Function Menu_Yazdir(ByRef Menu As GridViewMenu, ByVal Act As Action) As DXMenuItem
            Return Menu_Item(Menu, "Yazdır", My.Resources.print, False, Act)
        End Function
#End Region

        ''' <summary>
        ''' Opens Form_GridAyar modally for this grid and disposes it after it closes.
        ''' </summary>
        Public Function Menu_GridAyar(ByRef Menu As GridViewMenu) As DXMenuItem
            Return Menu_Item(Menu, "Grid Ayarları", My.Resources.actions_options, True, _
                             Sub()
                                 Dim Frm As New Form_GridAyar(Grid)
                                 Frm.ShowDialog()
                                 Frm.Dispose()
                             End Sub)
        End Function

        ''' <summary>
        ''' The hit test runs while the menu is being built, at the current mouse position converted
        ''' to grid client coordinates. This captures the column header under the right click before
        ''' the menu shows. The column, or Nothing when the click was not on a header, is handed to
        ''' the dialog as FocusedCol.
        ''' </summary>
        Public Function Menu_GridAyarSutun(ByRef Menu As GridViewMenu) As DXMenuItem
            Dim Info As GridHitInfo = Grid.CalcHitInfo(Grid.GridControl.PointToClient(System.Windows.Forms.Control.MousePosition))
            Dim Curs As Object = Nothing

            If Info IsNot Nothing AndAlso Info.InColumn AndAlso Info.Column IsNot Nothing Then
                Curs = Info.Column
            End If

            Return Menu_Item(Menu, "Sütun Ayarları", My.Resources.manual, False, _
                             Sub()
                                 Dim Frm As New Form_GridSutunAyar(Me.Grid)
                                 Frm.FocusedCol = Curs
                                 Frm.ShowDialog()
                                 Frm.Dispose()
                             End Sub)
        End Function

        ''' <summary>
        ''' Offers a working reset only when a default layout was snapshotted for this grid's name
        ''' and control handle. Otherwise the item is added with no action, so clicking it does
        ''' nothing.
        ''' </summary>
        Public Function Menu_GorunumuSifirla(ByRef Menu As GridViewMenu) As DXMenuItem
            If ListeGridSonXML.FindAll(Function(item As ComboBoxKodTanimClassStr)
                                           If Grid.Name = item.Kod Then Return Grid.GridControl.Handle = CType(item.O1, IntPtr)
                                           Return False
                                       End Function).Count > 0 Then
                Return menu_GorunumSifirlaLocal(Menu)
            Else
                Return Menu_Item(Menu, "Görünümü Sıfırla", My.Resources.resetlayoutoptions, False, Nothing)
            End If
        End Function
        ''' <summary>
        ''' The click handler looks up the snapshot again at click time, matching name and handle
        ''' and requiring O1 to be an IntPtr. It asks for confirmation, then reapplies the stored
        ''' layout. saklaDatabase and saklaRegedit add this item directly; when no snapshot exists,
        ''' the click finds nothing and changes nothing.
        ''' </summary>
        Friend Function menu_GorunumSifirlaLocal(ByRef Menu As GridViewMenu) As DXMenuItem
            Return Menu_Item(Menu, "Görünümü Sıfırla", My.Resources.resetlayoutoptions, False,
                             Sub()
                                 Dim BelirliBir As ComboBoxKodTanimClassStr = ListeGridSonXML.Find(Function(item As ComboBoxKodTanimClassStr)
                                                                                                  If item.Kod = Grid.Name AndAlso Not IsNothing(item.O1) AndAlso Not IsDBNull(item.O1) AndAlso
                                                                                                      TypeOf item.O1 Is IntPtr Then
                                                                                                      Return CType(item.O1, IntPtr).Equals(Grid.GridControl.Handle)
                                                                                                  End If
                                                                                                  Return False
                                                                                              End Function)

                                 If BelirliBir IsNot Nothing AndAlso TorriFenSor("Görünümü sıfırlamak istediğinize emin misiniz ?") = Form_NfBox.Sonuc.Evet Then
                                     DevexpressGorunumYukle(Grid, BelirliBir.Tanim)
                                 End If
                             End Sub)
        End Function

        ''' <summary>
        ''' Builds a settings submenu that holds a load submenu plus save, edit, delete and save-as
        ''' items. None of them has a click action; the caller wires them through the returned
        ''' ClsDxAyarKaydet and adds MenuAyarlar to a menu. The function name serves as the return
        ''' variable.
        ''' </summary>
        Public Function Menu_Dizayn() As ClsDxAyarKaydet
            Menu_Dizayn = New ClsDxAyarKaydet
            Menu_Dizayn.MenuAyarlar = Menu_ItemSub("Ayarlar", My.Resources.actions_options, True, Nothing)
            Menu_Dizayn.MenuYukle = Menu_ItemSub("&Yükle", My.Resources.lowimportance, False, Nothing)
            Menu_Dizayn.MenuKaydet = Menu_Item("&Kaydet", My.Resources.Kaydet, True, Nothing)
            Menu_Dizayn.MenuDuzenle = Menu_Item("&Düzenle", My.Resources.actions_edit, False, Nothing)
            Menu_Dizayn.MenuSil = Menu_Item("&Sil", My.Resources.actions_remove, False, Nothing)
            Menu_Dizayn.MenuFarkliKaydet = Menu_Item("&Farklı Kaydet", My.Resources.saveas, True, Nothing)

            Menu_Dizayn.MenuAyarlar.Items.Add(Menu_Dizayn.MenuYukle)
            Menu_Dizayn.MenuAyarlar.Items.Add(Menu_Dizayn.MenuKaydet)
            Menu_Dizayn.MenuAyarlar.Items.Add(Menu_Dizayn.MenuDuzenle)
            Menu_Dizayn.MenuAyarlar.Items.Add(Menu_Dizayn.MenuSil)
            Menu_Dizayn.MenuAyarlar.Items.Add(Menu_Dizayn.MenuFarkliKaydet)
        End Function
#End Region

#Region "Focuslan"
        ''' <summary>
        ''' Unlike SatirFocus, this does not stop at a match: the last matching row gets focus.
        ''' Nothing changes when no row matches. The comparison is the late-bound = against a
        ''' String; empty (Nothing or DBNull) cells are skipped.
        ''' </summary>
        Public Shared Sub Focuslan(ByVal Grid As GridView, ByVal Deger As String, ByVal Column As GridColumn)
            For I As Integer = 0 To Grid.RowCount - 1
                If Grid.GetRowCellValue(I, Column) Is Nothing OrElse IsDBNull(Grid.GetRowCellValue(I, Column)) Then Continue For
                If Grid.GetRowCellValue(I, Column) = Deger Then
                    Grid.FocusedRowHandle = I
                End If
            Next
        End Sub
#End Region

#Region "Aktar"
        ''' <summary>
        ''' Exports the whole GridControl to a file chosen in a dialog, with Excel preselected as
        ''' filter 2. The filter and then the extension decide the format. Under the Word filter
        ''' only an exact ".docx" gives DOCX and anything else is written as RTF. Under the Excel
        ''' filter only ".xlsx" gives XLSX and the rest XLS; the third filter gives PDF.
        ''' </summary>
        Public Sub Aktar()
            Dim Dialog As New SaveFileDialog
            Dialog.Title = "Kayıt Yolu..."
            Dialog.Filter = ("Word Dosyası|*.doc;*.docx|Excel Dosyası|*.xls;*.xlsx|Pdf (*.pdf)|*.pdf")
            Dialog.FilterIndex = 2

            If Dialog.ShowDialog = DialogResult.OK Then
                If Dialog.FilterIndex = 1 Then
                    If New System.IO.FileInfo(Dialog.FileName).Extension = ".docx" Then
                        Grid.GridControl.ExportToDocx(Dialog.FileName)
                    Else
                        Grid.GridControl.ExportToRtf(Dialog.FileName)
                    End If
                ElseIf Dialog.FilterIndex = 2 Then
                    If New System.IO.FileInfo(Dialog.FileName).Extension = ".xlsx" Then
                        Grid.GridControl.ExportToXlsx(Dialog.FileName)
                    Else
                        Grid.GridControl.ExportToXls(Dialog.FileName)
                    End If
                Else
                    Grid.GridControl.ExportToPdf(Dialog.FileName)
                End If
            End If
        End Sub
#End Region

#Region "SutunüDataType"
        ''' <summary>
        ''' Changes a column's type in the bound table, then rebinds it through the DataSource
        ''' setter, which copies it with the new type. ADO.NET rejects a DataType change on a column
        ''' that already holds data, so this suits tables without rows.
        ''' </summary>
        Public Sub SutunDataType(ByVal ColmunName As String, ByVal Typ As Type)
            Dim DT As DataTable = DataSource
            DT.Columns(ColmunName).DataType = Typ
            DataSource = DT
        End Sub
#End Region

#Region "Grid Panel Kısayol Kopyala"
        ''' <summary>
        ''' Ctrl+C for a GridControl that copies the focused cell's display text only when it is not
        ''' Nothing, DBNull or empty; VB treats "" as equal to Nothing. Clipboard.SetText refuses an
        ''' empty string. For an empty cell, e.Handled stays unset, so the control's own handling
        ''' runs.
        ''' </summary>
        Public Shared Sub KopyalaKisayol(ByVal sender As Object, ByVal e As KeyEventArgs)
            If TypeOf sender Is GridControl AndAlso e.Control AndAlso e.KeyCode = Keys.C Then
                Dim view As GridView = TryCast(sender.FocusedView, GridView)
                If view.GetFocusedDisplayText() IsNot Nothing AndAlso CObj(view.GetFocusedDisplayText()) IsNot DBNull.Value AndAlso view.GetFocusedDisplayText() <> Nothing Then
                    Clipboard.SetText(view.GetFocusedDisplayText())
                    e.Handled = True
                End If
            End If
        End Sub
#End Region

#Region "Grid Dizayn"
        ''' <summary>
        ''' Persists this grid's layout per user in the TBLAYAR table. It can also add settings,
        ''' column-settings and reset items to the row context menu. The storage key joins the
        ''' calling assembly name, form name and grid name with underscores: App, FrmStok and
        ''' gridView1 give App_FrmStok_gridView1. Loading and saving are wired in GridDizaynEvent.
        ''' </summary>
        Public Shared Sub saklaDatabase(ByVal Grid As GridView, ByVal Form As Form, ByVal GridAyarMenuEkle As Boolean, ByVal GridSutunAyarMenuEkle As Boolean, ByVal GorunumuSifirlaMenuEkle As Boolean, Optional ByVal Versiyon As String = "")
            Dim Key As String = System.Reflection.Assembly.GetCallingAssembly.GetName.Name & "_" & Form.Name & "_" & Grid.Name

            GridDizaynEvent(Grid, Form, Key, Versiyon, True)

            If GridAyarMenuEkle OrElse GridSutunAyarMenuEkle OrElse GorunumuSifirlaMenuEkle Then
                ' Items are added only to row menus, and a fresh DxGrid wraps the view on each
                ' popup. GrupBasladi makes the first added item start a group and the later ones
                ' not, overriding what Menu_Item set. Only the first of the enabled items
                ' therefore opens a group.
                AddHandler Grid.PopupMenuShowing, Sub(sender As Object, e As DevExpress.XtraGrid.Views.Grid.PopupMenuShowingEventArgs)
                                                      If e.MenuType <> GridMenuType.Row Then Exit Sub

                                                      Dim DxG As New DxGrid(Grid)

                                                      Dim GrupBasladi As Boolean = False
                                                      If GridAyarMenuEkle Then
                                                          With DxG.Menu_GridAyar(e.Menu)
                                                              If Not GrupBasladi Then
                                                                  .BeginGroup = True
                                                                  GrupBasladi = True
                                                              Else
                                                                  .BeginGroup = False
                                                              End If
                                                          End With
                                                      End If

                                                      If GridSutunAyarMenuEkle Then
                                                          With DxG.Menu_GridAyarSutun(e.Menu)
                                                              If Not GrupBasladi Then
                                                                  .BeginGroup = True
                                                                  GrupBasladi = True
                                                              Else
                                                                  .BeginGroup = False
                                                              End If
                                                          End With
                                                      End If

                                                      If GorunumuSifirlaMenuEkle Then
                                                          With DxG.menu_GorunumSifirlaLocal(e.Menu)
                                                              If Not GrupBasladi Then
                                                                  .BeginGroup = True
                                                                  GrupBasladi = True
                                                              Else
                                                                  .BeginGroup = False
                                                              End If
                                                          End With
                                                      End If
                                                  End Sub
            End If
        End Sub

        ''' <summary>
        ''' Layout persistence in TBLAYAR without any menu items.
        ''' </summary>
        Public Shared Sub saklaDatabase(ByVal Grid As GridView, ByVal Form As Form, Optional ByVal Versiyon As String = "")
            Dim Key As String = System.Reflection.Assembly.GetCallingAssembly.GetName.Name & "_" & Form.Name & "_" & Grid.Name
            GridDizaynEvent(Grid, Form, Key, Versiyon, True)
        End Sub


        ''' <summary>
        ''' Same as saklaDatabase, but the layout is kept in the registry through RegeditIslemleri
        ''' under the same kind of key, with the same optional row-menu items.
        ''' </summary>
        Public Shared Sub saklaRegedit(ByVal Grid As GridView, ByVal Form As Form, ByVal GridAyarMenuEkle As Boolean, ByVal GridSutunAyarMenuEkle As Boolean, ByVal GorunumuSifirlaMenuEkle As Boolean, Optional ByVal Versiyon As String = "")
            Dim Key As String = System.Reflection.Assembly.GetCallingAssembly.GetName.Name & "_" & Form.Name & "_" & Grid.Name
            GridDizaynEvent(Grid, Form, Key, Versiyon, False)

            If GridAyarMenuEkle OrElse GridSutunAyarMenuEkle OrElse GorunumuSifirlaMenuEkle Then
                AddHandler Grid.PopupMenuShowing, Sub(sender As Object, e As DevExpress.XtraGrid.Views.Grid.PopupMenuShowingEventArgs)
                                                      If e.MenuType <> GridMenuType.Row Then Exit Sub

                                                      Dim DxG As New DxGrid(Grid)

                                                      Dim GrupBasladi As Boolean = False
                                                      If GridAyarMenuEkle Then
                                                          With DxG.Menu_GridAyar(e.Menu)
                                                              If Not GrupBasladi Then
                                                                  .BeginGroup = True
                                                                  GrupBasladi = True
                                                              Else
                                                                  .BeginGroup = False
                                                              End If
                                                          End With
                                                      End If

                                                      If GridSutunAyarMenuEkle Then
                                                          With DxG.Menu_GridAyarSutun(e.Menu)
                                                              If Not GrupBasladi Then
                                                                  .BeginGroup = True
                                                                  GrupBasladi = True
                                                              Else
                                                                  .BeginGroup = False
                                                              End If
                                                          End With
                                                      End If

                                                      If GorunumuSifirlaMenuEkle Then
                                                          With DxG.menu_GorunumSifirlaLocal(e.Menu)
                                                              If Not GrupBasladi Then
                                                                  .BeginGroup = True
                                                                  GrupBasladi = True
                                                              Else
                                                                  .BeginGroup = False
                                                              End If
                                                          End With
                                                      End If
                                                  End Sub
            End If
        End Sub

        ''' <summary>
        ''' Registry persistence without menu items.
        ''' </summary>
        Public Shared Sub saklaRegedit(ByVal Grid As GridView, ByVal Form As Form, Optional ByVal Versiyon As String = "")
            Dim Key As String = System.Reflection.Assembly.GetCallingAssembly.GetName.Name & "_" & Form.Name & "_" & Grid.Name
            GridDizaynEvent(Grid, Form, Key, Versiyon, False)
        End Sub

        ''' <summary>
        ''' Forwards to saklaRegedit with the same arguments. The Obsolete attribute warns callers
        ''' at compile time.
        ''' </summary>
        <Obsolete("Bu fonksiyon yerine saklaRegedit yada saklaDatabase fonksiyonlarından birini kullanın.")>
        Public Shared Sub GridDizayn(ByVal Grid As GridView, ByVal Form As Form, ByVal GridAyarMenuEkle As Boolean, ByVal GridSutunAyarMenuEkle As Boolean, ByVal GorunumuSifirlaMenuEkle As Boolean, Optional ByVal Versiyon As String = "")
            saklaRegedit(Grid, Form, GridAyarMenuEkle, GridSutunAyarMenuEkle, GorunumuSifirlaMenuEkle, Versiyon)
        End Sub

        <Obsolete("Bu fonksiyon yerine saklaRegedit yada saklaDatabase fonksiyonlarından birini kullanın.")>
        Public Shared Sub GridDizayn(ByVal Grid As GridView, ByVal Form As Form, Optional ByVal Versiyon As String = "")
            saklaRegedit(Grid, Form, Versiyon)
        End Sub

        ''' <summary>
        ''' Replaces this grid's entry in ListeGridSonXML with its current layout and control
        ''' handle. GridDizaynEvent calls this at load, before any saved layout is applied, so the
        ''' snapshot is the designed layout that the reset item returns to.
        ''' </summary>
        Public Shared Sub defaultLayoutSakla(ByVal grid As GridView)
            defaultLayoutKaldir(grid)
            ListeGridSonXML.Add(New ComboBoxKodTanimClassStr(grid.Name, DevexpressGorunumXML(grid)) With {.O1 = grid.GridControl.Handle})
        End Sub

        ''' <summary>
        ''' Removes entries that match both the grid name and the control handle. For a name match,
        ''' O1 is cast to IntPtr, so entries with that name must hold a handle.
        ''' </summary>
        Private Shared Sub defaultLayoutKaldir(ByVal grid As GridView)
            ListeGridSonXML.RemoveAll(Function(item As ComboBoxKodTanimClassStr)
                                          If grid.Name = item.Kod Then Return grid.GridControl.Handle = CType(item.O1, IntPtr)
                                          Return False
                                      End Function)
        End Sub

        ''' <summary>
        ''' Wires loading and saving of one grid's layout. At load it snapshots the default, reads
        ''' the saved text from TBLAYAR (the first row for this assembly, key and user) or from the
        ''' registry, checks the version prefix and applies the result. At closing it drops the
        ''' snapshot and writes Versiyon followed by the current layout back to the same store.
        ''' </summary>
        Friend Shared Sub GridDizaynEvent(ByVal Grid As GridView, ByVal Form As Form, ByVal Key As String, ByVal Versiyon As String, ByVal veriTabaniMi As Boolean)
            Dim Load_ = Sub()
                            defaultLayoutSakla(Grid)

                            Dim Xml As String = String.Empty

                            If veriTabaniMi Then
                                Dim SQ As String = String.Empty
                                SQ &= "SELECT RAPOR, CLASS, KUL_ID, AYAR_ADI, XML, VARSAYILAN" & vbCrLf
                                SQ &= "FROM TBLAYAR" & vbCrLf
                                SQ &= "WHERE RAPOR = " & SqlGuvenlikStr(Form.GetType.Assembly.GetName.Name) & " AND CLASS = " & SqlGuvenlikStr(Key) & " AND KUL_ID = " & AyarlarModulu.Ayarlar.KullaniciKodu

                                Dim Dt As DataTable = Nothing

                                ' Error reporting is switched off for this query (no exception, no
                                ' NfBox, no log). If nothing comes back, the Nothing and row-count
                                ' checks below keep the designed layout.
                                Dim Sql As New SqlIslemleri(Nothing, Nothing, Nothing, Nothing, True) With {.ExceptionHata = False, .NfBoxHata = False, .NetLogKullan = False}
                                Dt = Sql.Sql_Tablo(SQ)
                                Sql.Dispose()

                                If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                                    Xml = NULA(Dt, 0, "XML")
                                End If
                            Else
                                Xml = RegeditIslemleri.OpsiyonelStrOrtak(Key, "Gorunum", String.Empty)
                            End If

                            If Not String.IsNullOrEmpty(Xml) Then
                                ' The save path writes Versiyon in front of the layout. Here the
                                ' value KarakterAl returns for Versiyon.Length is compared with
                                ' Versiyon. On a match, KarakterSil's result is applied; otherwise
                                ' Xml is emptied and DevexpressGorunumYukle leaves the designed
                                ' layout in place. When Versiyon is empty, or the stored text is
                                ' not longer than Versiyon, the text is applied unchanged.
                                If Not String.IsNullOrEmpty(Versiyon) AndAlso Xml.Length > Versiyon.Length Then
                                    If KarakterAl(Xml, Versiyon.Length, Enums.KarakterAlSil.Bastan) = Versiyon Then
                                        Xml = KarakterSil(Xml, Versiyon.Length, Enums.KarakterAlSil.Bastan)
                                    Else
                                        Xml = String.Empty
                                    End If
                                End If
                                DevexpressGorunumYukle(Grid, Xml)
                            End If
                        End Sub

            ' A form that is already created will not raise Load again, so in that case the layout
            ' is applied immediately; otherwise loading waits for Load.
            If Form.Created Then
                Load_.Invoke()
            Else
                AddHandler Form.Load, Sub() Load_.Invoke()
            End If

            ' At closing, the snapshot is removed first and then the layout is saved with its
            ' version prefix. The database path runs through threadIslem. It builds an
            ' InsertUpdateSorgu with the three key fields passed with True, and runs the statement
            ' from ISUP.Exists inside a transaction with error reporting off. The registry path
            ' assigns the OpsiyonelStrOrtak property directly.
            AddHandler Form.FormClosing, Sub()
                                             defaultLayoutKaldir(Grid)

                                             If veriTabaniMi Then
                                                 threadIslem(Sub()
                                                                 Dim ISUP As New InsertUpdateSorgu("TBLAYAR")
                                                                 ISUP.AlanEkle("RAPOR", SqlGuvenlikStr(Form.GetType.Assembly.GetName.Name), True)
                                                                 ISUP.AlanEkle("CLASS", SqlGuvenlikStr(Key), True)
                                                                 ISUP.AlanEkle("KUL_ID", AyarlarModulu.Ayarlar.KullaniciKodu, True)
                                                                 ISUP.AlanEkle("XML", SqlGuvenlikStr(Versiyon & DevexpressGorunumXML(Grid)))

                                                                 Dim Sql As New SqlIslemleri(Nothing, Nothing, Nothing, Nothing, True) With {.ExceptionHata = False, .NfBoxHata = False, .NetLogKullan = False}
                                                                 Sql.TransactionBaslat()
                                                                 Sql.Sql_Kos(ISUP.Exists(""))
                                                                 Sql.TransactionBitir()
                                                                 Sql.Dispose()
                                                             End Sub, 0, True)
                                             Else
                                                 RegeditIslemleri.OpsiyonelStrOrtak(Key, "Gorunum", String.Empty) = Versiyon & DevexpressGorunumXML(Grid)
                                             End If
                                         End Sub
        End Sub
#End Region

        ''' <summary>
        ''' Loads a table into a grid from another thread. GridYukle is marshalled onto the form's
        ''' UI thread with Form.Invoke, which blocks the caller until the load finishes. The form
        ''' must already have a window handle for Invoke to work.
        ''' </summary>
        Public Class DataSourceInvoke
            Private Form As Form
            Private Dt As DataTable
            Private Dgv As GridView

            Public Sub New(ByVal Frm As Form, ByVal Datat As DataTable, ByVal Grid As GridView)
                Dt = Datat
                Form = Frm
                Dgv = Grid
            End Sub

            Public Sub Yukle()
                Dim Deger As New Invokee(AddressOf GridYukle)
                Form.Invoke(Deger)
            End Sub


            ''' <summary>
            ''' Performs the same copy as the DxGrid.DataSource setter. Matching grid columns are
            ''' renamed by position, and the grid is bound to a new table with the source's column
            ''' names, types and values, so Dt itself is not bound.
            ''' </summary>
            Private Sub GridYukle()
                Dim DTInvoke As New DataTable

                For I As Integer = 0 To Dt.Columns.Count - 1
                    If I < Dgv.Columns.Count Then
                        Dgv.Columns(I).FieldName = Dt.Columns(I).ColumnName
                    End If
                    DTInvoke.Columns.Add(Dt.Columns(I).ColumnName, Dt.Columns(I).DataType)
                Next

                For I As Integer = 0 To Dt.Rows.Count - 1
                    DTInvoke.Rows.Add()
                    For J As Integer = 0 To Dt.Columns.Count - 1
                        DTInvoke.Rows(I)(J) = Dt.Rows(I)(J)
                    Next
                Next

                Dgv.GridControl.DataSource = DTInvoke
            End Sub

            Private Delegate Sub Invokee()
        End Class

        ''' <summary>
        ''' Holder for the items Menu_Dizayn builds, so the caller can attach Click handlers and add
        ''' MenuAyarlar to its menu.
        ''' </summary>
        Public Class ClsDxAyarKaydet
            Public Property MenuAyarlar As DXSubMenuItem = Nothing
            Public Property MenuYukle As DXSubMenuItem = Nothing
            Public Property MenuKaydet As DXMenuItem = Nothing
            Public Property MenuDuzenle As DXMenuItem = Nothing
            Public Property MenuSil As DXMenuItem = Nothing
            Public Property MenuFarkliKaydet As DXMenuItem = Nothing
        End Class

        ''' <summary>
        ''' Adds a check-box column that keeps a multi-row selection separate from the view's own
        ''' selection. Selected rows are stored as row objects from GetRow in Secimler, and the
        ''' unbound column reads and writes that list. The header check box selects or clears all
        ''' rows, a group row's check box covers its children, and double-click toggles a row.
        ''' SecimDegisti is raised after changes.
        ''' </summary>
        Public Class SutunBaslikCheckBox
            Protected _GridView As GridView
            Protected Secimler As ArrayList
            Private _Sutun As GridColumn = Nothing
            Private CheckEdit As RepositoryItemCheckEdit
            Public Event SecimDegisti()

            ''' <summary>
            ''' Ignored unless the view is editable and the event is a single left click. A click on
            ''' the check-box column header toggles between all rows and none. A click on a group
            ''' row, away from its expand button, toggles every row under it.
            ''' </summary>
            Private Sub GridView_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
                If Not _GridView.OptionsBehavior.Editable Then Return
                If e.Clicks <> 1 Then Return

                If e.Button <> MouseButtons.Left Then Return

                Dim hitPoint As Point = _GridView.GridControl.PointToClient(System.Windows.Forms.Control.MousePosition)
                Dim info As GridHitInfo = _GridView.CalcHitInfo(hitPoint)
                If info.InRow AndAlso info.Column IsNot Sutun Then
                    If Not _GridView.IsDataRow(info.RowHandle) Then
                    End If
                End If
                If info.InColumn AndAlso info.Column Is Sutun Then
                    ' All rows count as selected when the list size equals DataRowCount. With 0
                    ' rows and an empty list this also holds, so the click clears instead of
                    ' selecting.
                    If SelectedCount = _GridView.DataRowCount Then
                        ClearSelection()
                    Else
                        SelectAll()
                    End If
                End If
                If info.InRow AndAlso _GridView.IsGroupRow(info.RowHandle) AndAlso info.HitTest <> GridHitTest.RowGroupButton Then
                    Dim selected As Boolean = IsGroupRowSelected(info.RowHandle)
                    SelectGroup(info.RowHandle, Not selected)
                End If
            End Sub

            ''' <summary>
            ''' Double-clicking a data row outside the check-box column flips that row's selection.
            ''' The check-box column itself is left to its editor.
            ''' </summary>
            Private Sub GridView_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
                If Not _GridView.OptionsBehavior.Editable Then
                    Return
                End If
                Dim hitPoint As Point = _GridView.GridControl.PointToClient(System.Windows.Forms.Control.MousePosition)
                Dim info As GridHitInfo = _GridView.CalcHitInfo(hitPoint)
                If info IsNot Nothing Then
                    If info.InRow AndAlso info.Column IsNot Sutun AndAlso _GridView.IsDataRow(info.RowHandle) Then
                        SelectRow(info.RowHandle, Not IsRowSelected(info.RowHandle))
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Replaces the header of the check-box column. Inner elements such as the caption and
            ''' sort glyph are removed, the empty header is painted, and a check box is drawn,
            ''' ticked when every data row is selected. Handled stops the default header painting.
            ''' </summary>
            Private Sub GridView_CustomDrawColumnHeader(ByVal sender As Object, ByVal e As ColumnHeaderCustomDrawEventArgs)
                If e.Column IsNot Sutun Then Return

                e.Info.InnerElements.Clear()
                e.Painter.DrawObject(e.Info)

                DrawCheckBox(e.Graphics, e.Bounds, SelectedCount = _GridView.DataRowCount)
                e.Handled = True
            End Sub

            ''' <summary>
            ''' Pads the group text with nine spaces to free room, paints the row, then draws a
            ''' check box two button widths to the right of the expand button. For example, a button
            ''' at X 10 with width 12 puts the box at X 34. The box is ticked when every descendant
            ''' data row is selected.
            ''' </summary>
            Private Sub GridView_CustomDrawGroupRow(ByVal sender As Object, ByVal e As RowObjectCustomDrawEventArgs)
                Dim info As GridGroupRowInfo = TryCast(e.Info, GridGroupRowInfo)

                info.GroupText = "         " & info.GroupText.TrimStart()
                e.Info.Paint.FillRectangle(e.Graphics, e.Appearance.GetBackBrush(e.Cache), e.Bounds)
                e.Painter.DrawObject(e.Info)

                Dim r As Rectangle = info.ButtonBounds
                r.Offset(r.Width * 2, 0)

                DrawCheckBox(e.Graphics, r, IsGroupRowSelected(e.RowHandle))
                e.Handled = True
            End Sub

            Private Sub GridView_RowStyle(ByVal sender As Object, ByVal e As RowStyleEventArgs)
            End Sub

            ''' <summary>
            ''' The unbound column stores no values of its own. Reads return whether the row is in
            ''' Secimler; writes posted from the check editor add or remove it. The list-source
            ''' index is converted to a row handle first, because the selection helpers work with
            ''' handles.
            ''' </summary>
            Private Sub GridView_CustomUnboundColumnData(ByVal sender As Object, ByVal e As CustomColumnDataEventArgs)
                If e.Column IsNot Sutun Then Return
                If e.IsGetData Then
                    e.Value = IsRowSelected(GridView.GetRowHandle(e.ListSourceRowIndex))
                Else
                    SelectRow(GridView.GetRowHandle(e.ListSourceRowIndex), CBool(e.Value))
                End If
            End Sub

            Public Sub New()
                Secimler = New ArrayList
            End Sub

            ''' <summary>
            ''' The column is stored before GridView is assigned, so that Attach uses it instead of
            ''' adding a new one.
            ''' </summary>
            Public Sub New(ByVal view As GridView, Optional ByVal __Sutun As GridColumn = Nothing)
                Me.New()
                _Sutun = __Sutun
                Me.GridView = view
            End Sub

            ReadOnly Property SecimSayisi As Integer
                Get
                    Return Secimler.Count
                End Get
            End Property

            ''' <summary>
            ''' Registers a check editor with the control and creates the column when none was
            ''' given. The column becomes an unbound Boolean column with field name SECIM, at the
            ''' first visible position, 35 pixels wide, without caption or sorting. The six handlers
            ''' wired here are removed again in Detach. A Nothing view is ignored.
            ''' </summary>
            Protected Overridable Sub Attach(ByVal Grid As GridView)
                If Grid Is Nothing Then Return
                Secimler.Clear()

                _GridView = Grid
                CheckEdit = TryCast(Grid.GridControl.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
                AddHandler CheckEdit.EditValueChanged, AddressOf edit_EditValueChanged

                If Sutun Is Nothing Then _Sutun = Grid.Columns.Add

                Sutun.OptionsColumn.AllowSort = DefaultBoolean.False
                Sutun.VisibleIndex = Integer.MaxValue
                Sutun.FieldName = "SECIM"
                Sutun.Caption = "Çoklu Seçim"
                Sutun.VisibleIndex = 0
                Sutun.OptionsColumn.ShowCaption = False
                Sutun.UnboundType = DevExpress.Data.UnboundColumnType.Boolean
                Sutun.ColumnEdit = CheckEdit

                Sutun.OptionsColumn.AllowEdit = True
                Sutun.Visible = True
                Sutun.Width = 35

                AddHandler Grid.CustomDrawColumnHeader, AddressOf GridView_CustomDrawColumnHeader
                AddHandler Grid.CustomDrawGroupRow, AddressOf GridView_CustomDrawGroupRow
                AddHandler Grid.CustomUnboundColumnData, AddressOf GridView_CustomUnboundColumnData
                AddHandler Grid.RowStyle, AddressOf GridView_RowStyle
                AddHandler Grid.MouseDown, AddressOf GridView_MouseDown
                AddHandler Grid.DoubleClick, AddressOf GridView_DoubleClick
            End Sub

            ''' <summary>
            ''' Undoes Attach. It disposes the column and the check editor, removes the editor from
            ''' the repository, unhooks all handlers and forgets the view.
            ''' </summary>
            Protected Overridable Sub Detach()
                If _GridView Is Nothing Then Return
                If Sutun IsNot Nothing Then
                    Sutun.Dispose()
                End If
                If CheckEdit IsNot Nothing Then
                    _GridView.GridControl.RepositoryItems.Remove(CheckEdit)
                    CheckEdit.Dispose()
                End If

                RemoveHandler _GridView.CustomDrawColumnHeader, AddressOf GridView_CustomDrawColumnHeader
                RemoveHandler _GridView.CustomDrawGroupRow, AddressOf GridView_CustomDrawGroupRow
                RemoveHandler _GridView.CustomUnboundColumnData, AddressOf GridView_CustomUnboundColumnData
                RemoveHandler _GridView.RowStyle, AddressOf GridView_RowStyle
                RemoveHandler _GridView.MouseDown, AddressOf GridView_MouseDown
                RemoveHandler _GridView.DoubleClick, AddressOf GridView_DoubleClick

                _GridView = Nothing
            End Sub

            ''' <summary>
            ''' Paints a check box with the same editor the column uses, so header and group boxes
            ''' match the cells. A view info is given the state and bounds, calculated against g and
            ''' drawn by the editor's painter. The graphics cache made for the call is disposed
            ''' right after.
            ''' </summary>
            Protected Sub DrawCheckBox(ByVal g As Graphics, ByVal r As Rectangle, ByVal Checked As Boolean)
                Dim info As CheckEditViewInfo = TryCast(CheckEdit.CreateViewInfo(), CheckEditViewInfo)
                Dim painter As CheckEditPainter = TryCast(CheckEdit.CreatePainter(), CheckEditPainter)

                info.EditValue = Checked
                info.Bounds = r
                info.CalcViewInfo(g)
                Dim args As New ControlGraphicsInfoArgs(info, New GraphicsCache(g), r)
                painter.Draw(args)
                args.Cache.Dispose()
            End Sub

            ''' <summary>
            ''' Assigning a different view detaches from the old one and attaches to the new one;
            ''' assigning the same view does nothing. Assigning Nothing only detaches.
            ''' </summary>
            Public Property GridView() As GridView
                Get
                    Return _GridView
                End Get

                Set(ByVal value As GridView)
                    If _GridView IsNot value Then
                        Detach()
                        Attach(value)
                    End If
                End Set
            End Property

            ReadOnly Property Sutun() As GridColumn
                Get
                    Return _Sutun
                End Get
            End Property

            ''' <summary>
            ''' Returns the same count as SecimSayisi.
            ''' </summary>
            ReadOnly Property SelectedCount() As Integer
                Get
                    Return Secimler.Count
                End Get
            End Property

            Function GetSelectedRow(ByVal index As Integer) As Object
                Return Secimler(index)
            End Function

            Function GetSelectedIndex(ByVal row As Object) As Integer
                Return Secimler.IndexOf(row)
            End Function

            Sub ClearSelection()
                Secimler.Clear()
                Invalidate()
            End Sub

            ''' <summary>
            ''' Closes the active editor and runs an empty BeginUpdate/EndUpdate pair so the check
            ''' boxes are redrawn with the new selection. Then it raises SecimDegisti.
            ''' </summary>
            Private Sub Invalidate()
                _GridView.CloseEditor()
                _GridView.BeginUpdate()
                _GridView.EndUpdate()
                RaiseEvent SecimDegisti()
            End Sub

            ''' <summary>
            ''' When the data source is a collection with exactly DataRowCount items, its items are
            ''' added directly. Otherwise each row from handle 0 to DataRowCount-1 is added through
            ''' GetRow. In both cases the previous selection is discarded first.
            ''' </summary>
            Sub SelectAll()
                Secimler.Clear()
                Dim src As ICollection = TryCast(_GridView.DataSource, ICollection)
                If src IsNot Nothing AndAlso src.Count = _GridView.DataRowCount Then
                    Secimler.AddRange(src)
                Else
                    For i As Integer = 0 To _GridView.DataRowCount - 1
                        Secimler.Add(_GridView.GetRow(i))
                    Next
                End If
                Invalidate()
            End Sub

            ''' <summary>
            ''' Does nothing when the group is already fully selected and select is requested.
            ''' Otherwise the children are visited recursively. Data rows change without their own
            ''' repaint, and each group level invalidates once when it is done.
            ''' </summary>
            Sub SelectGroup(ByVal rowHandle As Integer, ByVal [select] As Boolean)
                If IsGroupRowSelected(rowHandle) AndAlso [select] Then
                    Return
                End If
                For i As Integer = 0 To _GridView.GetChildRowCount(rowHandle) - 1
                    Dim childHandle As Integer = _GridView.GetChildRowHandle(rowHandle, i)
                    If _GridView.IsGroupRow(childHandle) Then
                        SelectGroup(childHandle, [select])
                    Else
                        SelectRow(childHandle, [select], False)
                    End If
                Next
                Invalidate()
            End Sub

            Sub SelectRow(ByVal rowHandle As Integer, ByVal [select] As Boolean)
                SelectRow(rowHandle, [select], True)
            End Sub

            ''' <summary>
            ''' Acts only when the state actually changes, so a row is never added to Secimler
            ''' twice, and an absent row is never removed. Passing invalidate_ as False lets
            ''' SelectGroup batch many rows into one repaint.
            ''' </summary>
            Private Sub SelectRow(ByVal rowHandle As Integer, ByVal [select] As Boolean, ByVal invalidate_ As Boolean)
                If IsRowSelected(rowHandle) <> [select] Then
                    Dim row As Object = _GridView.GetRow(rowHandle)
                    If [select] Then
                        Secimler.Add(row)
                    Else
                        Secimler.Remove(row)
                    End If

                    If invalidate_ Then
                        Invalidate()
                    End If
                End If
            End Sub

            ''' <summary>
            ''' A group counts as selected only when every descendant data row is selected, with
            ''' nested groups checked recursively. A group with no children counts as selected,
            ''' because the loop never runs.
            ''' </summary>
            Function IsGroupRowSelected(ByVal rowHandle As Integer) As Boolean
                For i As Integer = 0 To _GridView.GetChildRowCount(rowHandle) - 1
                    Dim childHandle As Integer = _GridView.GetChildRowHandle(rowHandle, i)
                    If _GridView.IsGroupRow(childHandle) Then
                        If IsGroupRowSelected(childHandle) Then
                            Continue For
                        End If
                        Return False
                    End If
                    If Not IsRowSelected(childHandle) Then
                        Return False
                    End If
                Next
                Return True
            End Function

            ''' <summary>
            ''' Group handles defer to IsGroupRowSelected. Data rows are looked up by their row
            ''' object with IndexOf, which compares with Equals.
            ''' </summary>
            Function IsRowSelected(ByVal rowHandle As Integer) As Boolean
                If _GridView.IsGroupRow(rowHandle) Then
                    Return IsGroupRowSelected(rowHandle)
                End If
                Dim row As Object = _GridView.GetRow(rowHandle)
                Return GetSelectedIndex(row) <> -1
            End Function

            ''' <summary>
            ''' Posting the editor value at once pushes the new check state into the unbound column.
            ''' Its CustomUnboundColumnData handler then updates Secimler, so the selection changes
            ''' on the click rather than when the cell is left.
            ''' </summary>
            Private Sub edit_EditValueChanged(ByVal sender As Object, ByVal e As EventArgs)
                _GridView.PostEditor()
                RaiseEvent SecimDegisti()
            End Sub
        End Class

        ''' <summary>
        ''' Lets the user reorder grid rows by dragging. A left press on a data row is recorded, and
        ''' moving past the system drag size starts a drag. DragOver tracks the target row, draws a
        ''' marker line and auto-scrolls near the edges. The drop moves the focused row's values to
        ''' the target position by shifting cell values, then raises TasimaTamamlandi.
        ''' </summary>
        Public Class GridDrag
            Public Event TasimaTamamlandi()

            Public Property GC As GridControl = Nothing
            Public Property Dgv As GridView = Nothing

            Private GridHitInfo As GridHitInfo = Nothing
            Public Property ScInfo As ScrollInfo = Nothing

            Public Sub New(ByVal _Dgv As GridView)
                Me.GC = _Dgv.GridControl
                Me.Dgv = _Dgv

                AddHandler GC.DragDrop, AddressOf GC_DragDrop
                AddHandler GC.DragLeave, AddressOf GC_DragLeave
                AddHandler GC.DragOver, AddressOf GC_DragOver
                AddHandler GC.Paint, AddressOf GC_Paint

                AddHandler Dgv.MouseMove, AddressOf DGV_MouseMove
                AddHandler Dgv.MouseDown, AddressOf DGV_MouseDown
            End Sub

#Region "Property Tanımlamaları"
            Private _Surukleniyor As Boolean = False
            Private _SatirIndex As Integer = -1
            Public Property CizgiKalemi As Pen = Pens.Blue
            ''' <summary>
            ''' Setting this to False ends a drag. The target index is reset, which repaints without
            ''' the marker, and the scroll helper's timer is stopped and released.
            ''' </summary>
            Private Property Surukleniyor As Boolean
                Get
                    Return _Surukleniyor
                End Get
                Set(ByVal value As Boolean)
                    _Surukleniyor = value
                    If value = False Then
                        SatirIndex = -1
                        If ScInfo IsNot Nothing Then
                            ScInfo.TimerDurdur()
                            ScInfo = Nothing
                        End If
                    End If
                End Set
            End Property
            ''' <summary>
            ''' Every change repaints the control, so GC_Paint moves or removes the drop marker.
            ''' </summary>
            Private Property SatirIndex As Integer
                Get
                    Return _SatirIndex
                End Get
                Set(ByVal value As Integer)
                    _SatirIndex = value
                    GC.Invalidate()
                End Set
            End Property
#End Region

            ''' <summary>
            ''' A drop on the new-item row is treated as a drop on the last data row. Values move,
            ''' not rows. The source row's values are saved in a one-row table keyed by field name,
            ''' the rows in between shift by one, and the saved values land on the target. Example:
            ''' source 1 and target 3 give rows 1 and 2 the values of rows 2 and 3, and row 3 the
            ''' old row 1.
            ''' </summary>
            Private Sub GC_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs)
                If SatirIndex = GridControl.NewItemRowHandle Then SatirIndex = Dgv.DataRowCount - 1

                If SatirIndex < 0 OrElse SatirIndex = Dgv.FocusedRowHandle Then
                    Surukleniyor = False
                    Return
                End If
                Surukleniyor = True

                Dim Dt As New DataTable

                For I As Integer = 0 To Dgv.Columns.Count - 1
                    Dt.Columns.Add(Dgv.Columns(I).FieldName, Dgv.Columns(I).ColumnType)
                Next

                Dt.Rows.Add()
                If SatirIndex > Dgv.FocusedRowHandle Then
                    For I As Integer = 0 To Dgv.Columns.Count - 1
                        Dt.Rows(0)(I) = Dgv.GetFocusedRowCellValue(Dgv.Columns(I))
                    Next

                    For I As Integer = Dgv.FocusedRowHandle To SatirIndex - 1
                        For J As Integer = 0 To Dgv.Columns.Count - 1
                            Dgv.SetRowCellValue(I, Dgv.Columns(J), Dgv.GetRowCellValue(I + 1, Dgv.Columns(J)))
                        Next
                    Next

                    ' Dt.Columns(I).Caption equals the column name given at creation, which is the
                    ' grid column's FieldName, so each saved value goes back to its own field.
                    For I As Integer = 0 To Dt.Columns.Count - 1
                        Dgv.SetRowCellValue(SatirIndex, Dt.Columns(I).Caption, Dt.Rows(0)(I))
                    Next
                Else
                    ' Moving upward mirrors the case above. Rows from the source down to target+1
                    ' take the values of the row above them, then the target gets the saved
                    ' values. Example: source 4 and target 2 fill row 4 from row 3 and row 3 from
                    ' row 2, then row 2 from the old row 4.
                    For I As Integer = 0 To Dgv.Columns.Count - 1
                        Dt.Rows(0)(I) = Dgv.GetRowCellValue(Dgv.FocusedRowHandle, Dgv.Columns(I))
                    Next

                    For I As Integer = Dgv.FocusedRowHandle To SatirIndex + 1 Step -1
                        For J As Integer = 0 To Dgv.Columns.Count - 1
                            Dgv.SetRowCellValue(I, Dgv.Columns(J), Dgv.GetRowCellValue(I - 1, Dgv.Columns(J)))
                        Next
                    Next

                    For I As Integer = 0 To Dt.Columns.Count - 1
                        Dgv.SetRowCellValue(SatirIndex, Dt.Columns(I).Caption, Dt.Rows(0)(I))
                    Next
                End If

                Dgv.RefreshData()
                RaiseEvent TasimaTamamlandi()
                Surukleniyor = False
            End Sub
            Private Sub GC_DragLeave(ByVal sender As Object, ByVal e As EventArgs)
                SatirIndex = -1
            End Sub
            ''' <summary>
            ''' The drop point arrives in screen coordinates and is converted to client coordinates
            ''' before the hit test. Only data rows, with handle 0 or more, accept a move. The
            ''' scroll helper is created on the first DragOver of a drag and checks the edges on
            ''' every call.
            ''' </summary>
            Private Sub GC_DragOver(ByVal sender As Object, ByVal e As DragEventArgs)
                If ScInfo Is Nothing Then ScInfo = New ScrollInfo(Me)

                Dim Nokta As New Point(e.X, e.Y)
                Nokta = GC.PointToClient(Nokta)

                SatirIndex = Dgv.CalcHitInfo(Nokta).RowHandle
                If Dgv.CalcHitInfo(Nokta).RowHandle < 0 Then
                    e.Effect = DragDropEffects.None
                Else
                    e.Effect = DragDropEffects.Move
                End If
                ScInfo.ScrollIfNeeded()
            End Sub
            ''' <summary>
            ''' A drag starts only once the pointer leaves a rectangle of SystemInformation.DragSize
            ''' centred on the press point. Example: a 4 by 4 drag size and a press at (100, 50)
            ''' give a box from (98, 48); moving to (103, 50) starts the drag. The dragged payload
            ''' is the DataRow of the pressed row.
            ''' </summary>
            Private Sub DGV_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
                If e.Button = MouseButtons.Left AndAlso GridHitInfo IsNot Nothing Then
                    Dim dragSize As Size = SystemInformation.DragSize
                    Dim dragRect As New Rectangle(New Point(CInt(GridHitInfo.HitPoint.X - dragSize.Width / 2), CInt(GridHitInfo.HitPoint.Y - dragSize.Height / 2)), dragSize)
                    If Not dragRect.Contains(New Point(e.X, e.Y)) Then
                        ' DoDragDrop returns only when the drop or cancel has finished. After that
                        ' the stored hit is cleared, so the next move does not start another drag,
                        ' and the mouse event is marked handled.
                        GC.DoDragDrop(Dgv.GetDataRow(GridHitInfo.RowHandle), DragDropEffects.Move)
                        GridHitInfo = Nothing
                        DXMouseEventArgs.GetMouseArgs(e).Handled = True
                    End If
                End If
            End Sub
            ''' <summary>
            ''' Only a plain left press on a data row arms a drag. Presses with Ctrl or Shift held,
            ''' and presses elsewhere, clear the stored hit, so those clicks never turn into drags.
            ''' </summary>
            Private Sub DGV_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
                If e.Button = MouseButtons.Left AndAlso System.Windows.Forms.Control.ModifierKeys = Keys.None Then
                    GridHitInfo = Dgv.CalcHitInfo(New Point(e.X, e.Y))
                    If (GridHitInfo.RowHandle < 0) Then
                        GridHitInfo = Nothing
                    End If
                Else
                    GridHitInfo = Nothing
                End If
            End Sub
            ''' <summary>
            ''' Draws the drop marker below the target when dragging down and above it when dragging
            ''' up. Example: with focused row 2 and target 5, Satir is 6, so row info 6-1=5 is used
            ''' and the line runs along its bottom edge. Target 1 uses row 1 and its top edge. The
            ''' index is capped at DataRowCount before the subtraction.
            ''' </summary>
            Private Sub GC_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
                If SatirIndex < 0 OrElse SatirIndex = Dgv.FocusedRowHandle Then Exit Sub

                Dim vi As GridViewInfo = TryCast(Dgv.GetViewInfo(), GridViewInfo)
                Dim Satir As Integer = CInt(IIf(SatirIndex >= Dgv.FocusedRowHandle, SatirIndex + 1, SatirIndex))
                Dim ix As GridRowInfo = vi.GetGridRowInfo(CInt(IIf(Satir > Dgv.DataRowCount, Dgv.DataRowCount, Satir) - IIf(SatirIndex >= Dgv.FocusedRowHandle, 1, 0)))

                If ix IsNot Nothing Then
                    If SatirIndex >= Dgv.FocusedRowHandle Then
                        e.Graphics.DrawLine(CizgiKalemi, ix.Bounds.X, ix.Bounds.Y + ix.Bounds.Height, ix.Bounds.Right, ix.Bounds.Y + ix.Bounds.Height)
                    Else
                        e.Graphics.DrawLine(CizgiKalemi, ix.Bounds.X, ix.Bounds.Y, ix.Bounds.Right, ix.Bounds.Y)
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Auto-scroll during a drag. Near an edge of the view, the timer scrolls one row per
            ''' tick vertically or HorizontalScrollStep pixels horizontally, every 100 ms by
            ''' default, until the left button is released.
            ''' </summary>
            Public Class ScrollInfo
                Friend WithEvents Timer As System.Windows.Forms.Timer = Nothing
                Private Cls As GridDrag = Nothing

                Private Left As Boolean
                Private Right As Boolean
                Private Up As Boolean
                Private Down As Boolean

                Public ThresholdInner As Integer = 20
                Public ThresholdOutter As Integer = 100
                Public HorizontalScrollStep As Integer = 10

                Public Sub New(ByVal Cls As GridDrag)
                    Me.Cls = Cls
                    Me.Timer = New System.Windows.Forms.Timer
                    Me.Timer.Interval = 100
                End Sub

                Public Property ScrollTimerInterval As Integer
                    Get
                        Return Timer.Interval
                    End Get
                    Set(ByVal value As Integer)
                        Timer.Interval = value
                    End Set
                End Property

                ''' <summary>
                ''' Each direction is active inside a band running from ThresholdOutter outside the
                ''' view edge to ThresholdInner inside it. Example: with the view's left edge at 0,
                ''' X from -99 to 19 scrolls left, and X = 20 does not.
                ''' </summary>
                Public Sub ScrollIfNeeded()
                    Dim pt As Point = Cls.GC.PointToClient(System.Windows.Forms.Control.MousePosition)
                    Dim bounds As Rectangle = Cls.Dgv.ViewRect
                    GoLeft = (pt.X > bounds.Left - ThresholdOutter) AndAlso (pt.X < bounds.Left + ThresholdInner)
                    GoRight = (pt.X > bounds.Right - ThresholdInner) AndAlso (pt.X < bounds.Right + ThresholdOutter)
                    GoUp = (pt.Y < bounds.Top + ThresholdInner) AndAlso (pt.Y > bounds.Top - ThresholdOutter)
                    GoDown = (pt.Y > bounds.Bottom - ThresholdInner) AndAlso (pt.Y < bounds.Bottom + ThresholdOutter)
                End Sub

                Public Sub TimerDurdur()
                    If Timer IsNot Nothing Then Timer.Stop()
                    Timer = Nothing
                End Sub

                ''' <summary>
                ''' The four direction setters call CalcInfo only when the value actually changes.
                ''' </summary>
                Public Property GoLeft As Boolean
                    Get
                        Return Left
                    End Get
                    Set(ByVal value As Boolean)
                        If Left <> value Then
                            Left = value
                            CalcInfo()
                        End If
                    End Set
                End Property
                Public Property GoRight As Boolean
                    Get
                        Return Right
                    End Get
                    Set(ByVal value As Boolean)
                        If Right <> value Then
                            Right = value
                            CalcInfo()
                        End If
                    End Set
                End Property
                Public Property GoUp As Boolean
                    Get
                        Return Up
                    End Get
                    Set(ByVal value As Boolean)
                        If Up <> value Then
                            Up = value
                            CalcInfo()
                        End If
                    End Set
                End Property
                Public Property GoDown As Boolean
                    Get
                        Return Down
                    End Get
                    Set(ByVal value As Boolean)
                        If Down <> value Then
                            Down = value
                            CalcInfo()
                        End If
                    End Set
                End Property

                ''' <summary>
                ''' Re-reads the pointer on each tick, so scrolling stops once the pointer leaves
                ''' the edge band. The timer stops when the left button is no longer held.
                ''' </summary>
                Private Sub Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer.Tick
                    ScrollIfNeeded()
                    If (GoDown) Then
                        Cls.Dgv.TopRowIndex += 1
                    End If
                    If (GoUp) Then
                        Cls.Dgv.TopRowIndex -= 1
                    End If
                    If (GoLeft) Then
                        Cls.Dgv.LeftCoord -= HorizontalScrollStep
                    End If
                    If (GoRight) Then
                        Cls.Dgv.LeftCoord += HorizontalScrollStep
                    End If

                    If (System.Windows.Forms.Control.MouseButtons And MouseButtons.Left) = 0 Then Timer.Stop()
                End Sub

                ''' <summary>
                ''' The first line stops the timer unless all four directions are active, and the
                ''' second starts it when any direction is. The net effect is that the timer runs
                ''' exactly while at least one direction is active.
                ''' </summary>
                Private Sub CalcInfo()
                    If (Not GoDown OrElse Not GoLeft OrElse Not GoRight OrElse Not GoUp) Then Timer.Stop()
                    If (GoDown OrElse GoLeft OrElse GoRight OrElse GoUp) Then Timer.Start()
                End Sub
            End Class
        End Class
    End Class

    ''' <summary>
    ''' Counterpart of DxGrid for a PivotGridControl: menu item builders, settings and
    ''' column-settings dialogs, a layout reset, and registry-based layout persistence keyed like
    ''' DxGrid's. It keeps its own ListeGridSonXML, matched by pivot name and the pivot control's
    ''' own handle.
    ''' </summary>
    Public Class DxPGrid
        Private Pivot As DevExpress.XtraPivotGrid.PivotGridControl

        Friend Shared ListeGridSonXML As List(Of ComboBoxKodTanimClassStr) = New List(Of ComboBoxKodTanimClassStr)

        Public Sub New(ByVal Pivot As DevExpress.XtraPivotGrid.PivotGridControl)
            AyarlarModulu.Ayarlar.AyarKontrol()
            Me.Pivot = Pivot
        End Sub

#Region "Menu"
        ''' <summary>
        ''' Works like the grid version. A Nothing menu is replaced by a new PivotGridMenu handed
        ''' back through ByRef, BeginGroup counts only when items already exist, and Act runs on
        ''' Click.
        ''' </summary>
        Public Function Menu_Item(ByRef Menu As DevExpress.XtraPivotGrid.PivotGridMenu, ByVal Caption As String, ByVal Image As Image, ByVal LargeImage As Image, ByVal BeginGroup As Boolean, ByVal Act As Action) As DXMenuItem
            If Menu Is Nothing Then
                Menu = New DevExpress.XtraPivotGrid.PivotGridMenu
            End If

            Dim DXM As New DXMenuItem
            DXM.Caption = Caption

            If Image IsNot Nothing Then
                DXM.Image = Image
            End If

            If LargeImage IsNot Nothing Then
                DXM.LargeImage = LargeImage
            End If

            If Menu.Items.Count > 0 Then
                If BeginGroup = True Then DXM.BeginGroup = True
            End If

            If Act IsNot Nothing Then
                AddHandler DXM.Click, Sub() Act.Invoke()
            End If

            Menu.Items.Add(DXM)
            Return DXM
        End Function

        Public Function Menu_Item(ByVal Caption As String, ByVal Image As Image, ByVal LargeImage As Image, ByVal BeginGroup As Boolean, ByVal Act As Action) As DXMenuItem
            Dim DXM As New DXMenuItem
            DXM.Caption = Caption

            DXM.BeginGroup = BeginGroup

            If Image IsNot Nothing Then
                DXM.Image = Image
            End If

            If LargeImage IsNot Nothing Then
                DXM.LargeImage = LargeImage
            End If

            If Act IsNot Nothing Then
                AddHandler DXM.Click, Sub() Act.Invoke()
            End If

            Return DXM
        End Function

        Public Function Menu_ItemSub(ByVal Caption As String, ByVal Image As Image, ByVal LargeImage As Image, ByVal BeginGroup As Boolean, ByVal Act As Action) As DXSubMenuItem
            Dim DXM As New DXSubMenuItem

            DXM.Caption = Caption

            DXM.BeginGroup = BeginGroup

            If Image IsNot Nothing Then
                DXM.Image = Image
            End If

            If LargeImage IsNot Nothing Then
                DXM.LargeImage = LargeImage
            End If

            If Act IsNot Nothing Then
                AddHandler DXM.Click, Sub() Act.Invoke()
            End If

            Return DXM
        End Function

        ''' <summary>
        ''' Shorthand overloads that add items without images.
        ''' </summary>
        Public Function Menu_Item(ByRef Menu As DevExpress.XtraPivotGrid.PivotGridMenu, ByVal Caption As String) As DXMenuItem
            Return Menu_Item(Menu, Caption, Nothing, Nothing, False, Nothing)
        End Function
        Public Function Menu_Item(ByRef Menu As DevExpress.XtraPivotGrid.PivotGridMenu, ByVal Caption As String, ByVal Act As Action) As DXMenuItem
            Return Menu_Item(Menu, Caption, Nothing, Nothing, False, Act)
        End Function
        Public Function Menu_Item(ByRef Menu As DevExpress.XtraPivotGrid.PivotGridMenu, ByVal Caption As String, ByVal BeginGroup As Boolean) As DXMenuItem
            Return Menu_Item(Menu, Caption, Nothing, Nothing, BeginGroup, Nothing)
        End Function
        Public Function Menu_Item(ByRef Menu As DevExpress.XtraPivotGrid.PivotGridMenu, ByVal Caption As String, ByVal BeginGroup As Boolean, ByVal Act As Action) As DXMenuItem
            Return Menu_Item(Menu, Caption, Nothing, Nothing, BeginGroup, Act)
        End Function

        Public Function Menu_GridAyar(ByRef Menu As DevExpress.XtraPivotGrid.PivotGridMenu) As DXMenuItem
            Return Menu_Item(Menu, "Grid Ayarları", My.Resources.grid_ayar_16, My.Resources.grid_ayar_32, True, _
                             Sub()
                                 Dim Frm As New Form_GridAyar(Pivot)
                                 Frm.ShowDialog()
                                 Frm.Dispose()
                             End Sub)
        End Function

        ''' <summary>
        ''' Captures the field header under the mouse while the menu is built, and passes it (or
        ''' Nothing) to the column-settings dialog.
        ''' </summary>
        Public Function Menu_GridAyarSutun(ByRef Menu As DevExpress.XtraPivotGrid.PivotGridMenu) As DXMenuItem
            Dim Info As DevExpress.XtraPivotGrid.PivotGridHitInfo = Pivot.CalcHitInfo(Pivot.PointToClient(System.Windows.Forms.Control.MousePosition))
            Dim Curs As Object = Nothing

            If Info IsNot Nothing AndAlso Info.HeaderField IsNot Nothing Then
                Curs = Info.HeaderField
            End If

            Return Menu_Item(Menu, "Sütun Ayarları", My.Resources.grid_sutun_ayar_16, My.Resources.grid_sutun_ayar_32, False, _
                             Sub()
                                 Dim Frm As New Form_GridSutunAyar(Pivot)
                                 Frm.FocusedCol = Curs
                                 Frm.ShowDialog()
                                 Frm.Dispose()
                             End Sub)
        End Function

        ''' <summary>
        ''' Private here and always given an action. On click it finds the snapshot for this pivot
        ''' by name and handle, asks for confirmation, and reapplies the stored layout.
        ''' </summary>
        Private Function Menu_GorunumuSifirla(ByRef Menu As DevExpress.XtraPivotGrid.PivotGridMenu) As DXMenuItem
            Return Menu_Item(Menu, "Görünümü Sıfırla", Nothing, Nothing, False,
                             Sub()
                                 Dim BelirliBir As ComboBoxKodTanimClassStr = ListeGridSonXML.Find(Function(item As ComboBoxKodTanimClassStr)
                                                                                                      If item.Kod = Pivot.Name AndAlso Not IsNothing(item.O1) AndAlso Not IsDBNull(item.O1) AndAlso TypeOf item.O1 Is IntPtr Then
                                                                                                          Return CType(item.O1, IntPtr).Equals(Pivot.Handle)
                                                                                                      End If
                                                                                                      Return False
                                                                                                  End Function)

                                 If BelirliBir IsNot Nothing AndAlso TorriFenSor("Görünümü sıfırlamak istediğinize emin misiniz ?") = Form_NfBox.Sonuc.Evet Then
                                     DevexpressGorunumYukle(Pivot, BelirliBir.Tanim)
                                 End If
                             End Sub)
        End Function

        ''' <summary>
        ''' Same submenu as DxGrid.Menu_Dizayn, but with 16- and 32-pixel bitmaps; the items carry
        ''' no actions.
        ''' </summary>
        Public Function Menu_Dizayn() As ClsDxAyarKaydet
            Menu_Dizayn = New ClsDxAyarKaydet
            Menu_Dizayn.MenuAyarlar = Menu_ItemSub("Ayarlar", My.Resources.ayarlar_16, My.Resources.Ayarlar_32, True, Nothing)
            Menu_Dizayn.MenuYukle = Menu_ItemSub("&Yükle", My.Resources.import_xml_16, My.Resources.import_xml_32, False, Nothing)
            Menu_Dizayn.MenuKaydet = Menu_Item("&Kaydet", My.Resources.Kaydet_16, My.Resources.Kaydet_32, True, Nothing)
            Menu_Dizayn.MenuDuzenle = Menu_Item("&Düzenle", My.Resources.Duzelt_Form_16, My.Resources.Duzelt_Form_32, False, Nothing)
            Menu_Dizayn.MenuSil = Menu_Item("&Sil", My.Resources.Sil_16, My.Resources.Sil_32, False, Nothing)
            Menu_Dizayn.MenuFarkliKaydet = Menu_Item("&Farklı Kaydet", My.Resources.Farkli_Kaydet_16, My.Resources.Farkli_Kaydet_32, True, Nothing)

            Menu_Dizayn.MenuAyarlar.Items.Add(Menu_Dizayn.MenuYukle)
            Menu_Dizayn.MenuAyarlar.Items.Add(Menu_Dizayn.MenuKaydet)
            Menu_Dizayn.MenuAyarlar.Items.Add(Menu_Dizayn.MenuDuzenle)
            Menu_Dizayn.MenuAyarlar.Items.Add(Menu_Dizayn.MenuSil)
            Menu_Dizayn.MenuAyarlar.Items.Add(Menu_Dizayn.MenuFarkliKaydet)
        End Function
#End Region

        ''' <summary>
        ''' Registry persistence for a pivot. The optional menu items appear only on header and
        ''' header-area menus, and the key is built from the calling assembly, form and control
        ''' names as in DxGrid.
        ''' </summary>
        Public Shared Sub GridDizayn(ByVal Grid As DevExpress.XtraPivotGrid.PivotGridControl, ByVal Form As Form, ByVal GridAyarMenuEkle As Boolean, ByVal GridSutunAyarMenuEkle As Boolean, ByVal GorunumuSifirlaMenuEkle As Boolean, Optional ByVal Versiyon As String = "")
            Dim Key As String = System.Reflection.Assembly.GetCallingAssembly.GetName.Name & "_" & Form.Name & "_" & Grid.Name
            GridDizaynEvent(Grid, Form, Key, Versiyon)

            If GridAyarMenuEkle OrElse GridSutunAyarMenuEkle OrElse GorunumuSifirlaMenuEkle Then
                AddHandler Grid.PopupMenuShowing, Sub(sender As Object, e As DevExpress.XtraPivotGrid.PopupMenuShowingEventArgs)
                                                      If Not {DevExpress.XtraPivotGrid.PivotGridMenuType.Header, DevExpress.XtraPivotGrid.PivotGridMenuType.HeaderArea}.Contains(e.MenuType) Then Exit Sub

                                                      Dim DxG As New DxPGrid(Grid)

                                                      Dim GrupBasladi As Boolean = False
                                                      If GridAyarMenuEkle Then
                                                          With DxG.Menu_GridAyar(e.Menu)
                                                              If Not GrupBasladi Then
                                                                  .BeginGroup = True
                                                                  GrupBasladi = True
                                                              Else
                                                                  .BeginGroup = False
                                                              End If
                                                          End With
                                                      End If

                                                      If GridSutunAyarMenuEkle Then
                                                          With DxG.Menu_GridAyarSutun(e.Menu)
                                                              If Not GrupBasladi Then
                                                                  .BeginGroup = True
                                                                  GrupBasladi = True
                                                              Else
                                                                  .BeginGroup = False
                                                              End If
                                                          End With
                                                      End If

                                                      If GorunumuSifirlaMenuEkle Then
                                                          With DxG.Menu_GorunumuSifirla(e.Menu)
                                                              If Not GrupBasladi Then
                                                                  .BeginGroup = True
                                                                  GrupBasladi = True
                                                              Else
                                                                  .BeginGroup = False
                                                              End If
                                                          End With
                                                      End If
                                                  End Sub
            End If
        End Sub

        Public Shared Sub GridDizayn(ByVal Grid As DevExpress.XtraPivotGrid.PivotGridControl, ByVal Form As Form, Optional ByVal Versiyon As String = "")
            Dim Key As String = System.Reflection.Assembly.GetCallingAssembly.GetName.Name & "_" & Form.Name & "_" & Grid.Name
            GridDizaynEvent(Grid, Form, Key, Versiyon)
        End Sub

        ''' <summary>
        ''' At Load, the current layout is snapshotted and a registry layout is applied after the
        ''' same version-prefix check as in DxGrid. This version always waits for Load, and adds its
        ''' snapshot without removing an earlier one. At FormClosing the first matching snapshot is
        ''' removed, and Versiyon followed by the layout is written back.
        ''' </summary>
        Private Shared Sub GridDizaynEvent(ByVal Grid As DevExpress.XtraPivotGrid.PivotGridControl, ByVal Form As Form, ByVal Key As String, ByVal Versiyon As String)
            AddHandler Form.Load, Sub(s As Object, e As EventArgs)
                                      ListeGridSonXML.Add(New ComboBoxKodTanimClassStr(Grid.Name, DevexpressGorunumXML(Grid)) With {.O1 = Grid.Handle})

                                      Dim Xml As String = RegeditIslemleri.OpsiyonelStrOrtak(Key, "Gorunum", String.Empty)

                                      If Not String.IsNullOrEmpty(Xml) Then
                                          If Not String.IsNullOrEmpty(Versiyon) AndAlso Xml.Length > Versiyon.Length Then
                                              If KarakterAl(Xml, Versiyon.Length, Enums.KarakterAlSil.Bastan) = Versiyon Then
                                                  Xml = KarakterSil(Xml, Versiyon.Length, Enums.KarakterAlSil.Bastan)
                                              Else
                                                  Xml = String.Empty
                                              End If
                                          End If
                                          DevexpressGorunumYukle(Grid, Xml)
                                      End If
                                  End Sub

            AddHandler Form.FormClosing, Sub(sender As Object, e As FormClosingEventArgs)
                                             ' Matches the snapshot by pivot name and handle,
                                             ' requiring O1 to be an IntPtr; only the first match
                                             ' is removed.
                                             Dim ind As Integer = ListeGridSonXML.FindIndex(Function(item As ComboBoxKodTanimClassStr)
                                                                                                If item.Kod = Grid.Name AndAlso item.O1 IsNot Nothing AndAlso TypeOf item.O1 Is IntPtr AndAlso DirectCast(item.O1, IntPtr).Equals(Grid.Handle) Then
                                                                                                    Return True
                                                                                                End If
                                                                                                Return False
                                                                                            End Function)

                                             If ind >= 0 Then
                                                 ListeGridSonXML.Remove(ListeGridSonXML(ind))
                                             End If

                                             RegeditIslemleri.OpsiyonelStrOrtak(Key, "Gorunum", String.Empty) = Versiyon & DevexpressGorunumXML(Grid)
                                         End Sub
        End Sub

        Public Class ClsDxAyarKaydet
            Public Property MenuAyarlar As DXSubMenuItem = Nothing
            Public Property MenuYukle As DXSubMenuItem = Nothing
            Public Property MenuKaydet As DXMenuItem = Nothing
            Public Property MenuDuzenle As DXMenuItem = Nothing
            Public Property MenuSil As DXMenuItem = Nothing
            Public Property MenuFarkliKaydet As DXMenuItem = Nothing
        End Class
    End Class

    ''' <summary>
    ''' Wraps a printable component in a PrintingSystem link for export, preview and printing.
    ''' Exporting, previewing and printing each call DokumanOlustur first. It creates a new
    ''' PrintingSystem, uses the link from YeniKagitAyari when one was made or else an A4 link with
    ''' 30-unit margins, and builds the document. Metin, when set, is drawn as a centred header;
    ''' export options are created lazily per format.
    ''' </summary>
    Public Class DevNesnePrintable
        Implements IDisposable

        Private WithEvents PS As PrintingSystem
        Private WithEvents PSLINK As PrintableComponentLink
        Private WithEvents ManuelPSLINK As PrintableComponentLink = Nothing

        Public Property Nesne As Object
        Public Property Nereye As Enums.Aktar
        Public Property Metin As String = Nothing
        Public Property SSGoster As Boolean = False
        Public Property DosyayiAcSor As Boolean = True

        ''' <summary>
        ''' One holder for the five format option objects. It is created on first access and dropped
        ''' by ExportOptionsKontrol when all five are Nothing.
        ''' </summary>
        Private ExportOptions As ClsExportOptions = Nothing

        Private disposedValue As Boolean

        Private Class ClsExportOptions
            Public Property Xls As XlsExportOptions = Nothing
            Public Property Xlsx As XlsxExportOptions = Nothing
            Public Property Rtf As RtfExportOptions = Nothing
            Public Property Docx As DocxExportOptions = Nothing
            Public Property Pdf As PdfExportOptions = Nothing
        End Class

        ''' <summary>
        ''' Sets PDF as the default target.
        ''' </summary>
        Public Sub New(ByVal _Nesne As Object)
            AyarlarModulu.Ayarlar.AyarKontrol()
            Nesne = _Nesne
            Nereye = Enums.Aktar.Pdf
        End Sub
        Public Sub New(ByVal _Nesne As Object, ByVal _Nereye As Enums.Aktar)
            AyarlarModulu.Ayarlar.AyarKontrol()
            Nesne = _Nesne
            Nereye = _Nereye
        End Sub

        ''' <summary>
        ''' Lets the caller prepare the link (paper, margins, other settings) before export.
        ''' DokumanOlustur then uses this link instead of building its default one, so this must be
        ''' called before the export or print method.
        ''' </summary>
        Public Function YeniKagitAyari() As PrintableComponentLink
            ManuelPSLINK = New PrintableComponentLink With {.Component = Nesne, .PaperKind = System.Drawing.Printing.PaperKind.A4, .Margins = New System.Drawing.Printing.Margins(30, 30, 30, 30), .PrintingSystem = PS}
            ManuelPSLINK.PrintingSystemBase = PS
            Return ManuelPSLINK
        End Function

        Public Sub DokumanOlustur()
            PS = New PrintingSystem

            If ManuelPSLINK Is Nothing Then
                PSLINK = New PrintableComponentLink With {.Component = Nesne, .PaperKind = System.Drawing.Printing.PaperKind.A4, .Margins = New System.Drawing.Printing.Margins(30, 30, 30, 30), .PrintingSystem = PS}
                PSLINK.PrintingSystemBase = PS
            Else
                PSLINK = ManuelPSLINK
            End If

            PS.Links.AddRange(New Object() {PSLINK})
            PSLINK.CreateDocument()
        End Sub

        ''' <summary>
        ''' Builds the document, then shows a save dialog filtered for the target format. For Excel,
        ''' filter 1 writes XLS and filter 2 XLSX. For Word, filter 3 writes DOCX, while filters 1
        ''' (RTF) and 2 (DOC) are both written as RTF. The dialog result is returned; it stays None
        ''' when Nereye is not Excel, Pdf or Word. The document is built even when the dialog is
        ''' cancelled.
        ''' </summary>
        Public Function Aktar() As DialogResult
            Dim Result As DialogResult = DialogResult.None
            DokumanOlustur()

            If Nereye = Enums.Aktar.Excel Then
                Dim Dialog As New SaveFileDialog
                Dialog.Filter = "Excel 97-2003 (*.xls)|*.xls|Excel 2007-2010 (*.xlsx)|*.xlsx"

                Result = Dialog.ShowDialog
                If Result = DialogResult.OK Then
                    If SSGoster Then SplashScreen.Goster("Lütfen Bekleyin", "Aktarma işlemi devam ediyor...")
                    If Dialog.FilterIndex = 1 Then
                        PSLINK.ExportToXls(Dialog.FileName, ExportOptionsXls)
                    Else
                        PSLINK.ExportToXlsx(Dialog.FileName, ExportOptionsXlsx)
                    End If

                    If SSGoster Then SplashScreen.Gizle()
                    If DosyayiAcSor Then DosyayiAc(Dialog.FileName)
                End If
            ElseIf Nereye = Enums.Aktar.Pdf Then
                Dim Dialog As New SaveFileDialog
                Dialog.Filter = "Pdf (*.pdf)|*.pdf"

                Result = Dialog.ShowDialog
                If Result = DialogResult.OK Then
                    If SSGoster Then SplashScreen.Goster("Lütfen Bekleyin", "Aktarma işlemi devam ediyor...")
                    PSLINK.ExportToPdf(Dialog.FileName, ExportOptionsPdf)
                    If SSGoster Then SplashScreen.Gizle()
                    If DosyayiAcSor Then DosyayiAc(Dialog.FileName)
                End If
            ElseIf Nereye = Enums.Aktar.Word Then
                Dim Dialog As New SaveFileDialog
                Dialog.Filter = "Rtf (*.rtf)|*.rtf|Word 97-2003 (*.doc)|*.doc|Word 2007-2010 (*.docx)|*.docx"

                Result = Dialog.ShowDialog
                If Result = DialogResult.OK Then
                    If SSGoster Then SplashScreen.Goster("Lütfen Bekleyin", "Aktarma işlemi devam ediyor...")
                    If Dialog.FilterIndex = 3 Then
                        PSLINK.ExportToDocx(Dialog.FileName, ExportOptionsDocx)
                    Else
                        PSLINK.ExportToRtf(Dialog.FileName, ExportOptionsRtf)
                    End If

                    If SSGoster Then SplashScreen.Gizle()
                    If DosyayiAcSor Then DosyayiAc(Dialog.FileName)
                End If
            End If

            Return Result
        End Function

        ''' <summary>
        ''' Exports straight to FileName with no dialog, and the extension picks the format. Only an
        ''' exact ".xlsx" or ".docx" selects the newer format; anything else gives XLS or RTF.
        ''' </summary>
        Public Sub DirekAktar(ByVal FileName As String)
            DokumanOlustur()
            If SSGoster Then SplashScreen.Goster("Lütfen Bekleyin", "Aktarma işlemi devam ediyor...")

            If Nereye = Enums.Aktar.Excel Then
                If New System.IO.FileInfo(FileName).Extension = ".xlsx" Then
                    PSLINK.ExportToXlsx(FileName, ExportOptionsXlsx)
                Else
                    PSLINK.ExportToXls(FileName, ExportOptionsXls)
                End If
                If DosyayiAcSor Then DosyayiAc(FileName)
            ElseIf Nereye = Enums.Aktar.Pdf Then
                PSLINK.ExportToPdf(FileName, ExportOptionsPdf)
                If DosyayiAcSor Then DosyayiAc(FileName)
            ElseIf Nereye = Enums.Aktar.Word Then
                If New System.IO.FileInfo(FileName).Extension = ".docx" Then
                    PSLINK.ExportToDocx(FileName, ExportOptionsDocx)
                Else
                    PSLINK.ExportToRtf(FileName, ExportOptionsRtf)
                End If
                If DosyayiAcSor Then DosyayiAc(FileName)
            End If

            If SSGoster Then SplashScreen.Gizle()
        End Sub
        ''' <summary>
        ''' Asks before opening, then opens the file with Process.Start. Any error is shown through
        ''' NetLog.HataGoster rather than thrown.
        ''' </summary>
        Public Sub DosyayiAc(ByVal DosyaYolu As String)
            Try
                If NfBoxSor("Dosyayı açmak istiyor musunuz ?") <> Form_NfBox.Sonuc.Evet Then Exit Sub
                Process.Start(DosyaYolu)
            Catch ex As Exception
                NetLog.HataGoster(ex)
            End Try
        End Sub

        ''' <summary>
        ''' When Dialog is True, the ribbon preview is shown modally; when False, it is shown
        ''' without blocking.
        ''' </summary>
        Public Sub Yazdir(Optional ByVal Dialog As Boolean = True)
            DokumanOlustur()

            If Dialog Then
                PSLINK.ShowRibbonPreviewDialog(Nothing)
            Else
                PSLINK.ShowRibbonPreview(Nothing)
            End If
        End Sub
        Public Sub DirekYazdir()
            DokumanOlustur()
            PSLINK.PrintDlg()
        End Sub

        ''' <summary>
        ''' PSLINK is declared WithEvents, so this runs for whichever link DokumanOlustur assigned,
        ''' the default one or the one from YeniKagitAyari. Metin is drawn centred, in bold 10-point
        ''' Tahoma, across the page width in a band 50 units high. With no Metin the report header
        ''' stays empty.
        ''' </summary>
        Private Sub PSLINK_CreateReportHeaderArea(ByVal sender As Object, ByVal e As CreateAreaEventArgs) Handles PSLINK.CreateReportHeaderArea
            If Not String.IsNullOrEmpty(Metin) Then
                e.Graph.StringFormat = New BrickStringFormat(StringAlignment.Center)
                e.Graph.Font = New Font("Tahoma", 10, FontStyle.Bold)
                Dim r As New RectangleF(0, 0, e.Graph.ClientPageSize.Width, 50)
                e.Graph.DrawString(Metin, Color.Black, r, BorderSide.None)
            End If
        End Sub

#Region "XlsExportOptionsXls"
        ''' <summary>
        ''' Getters never return Nothing: the holder and the option object are created on first
        ''' read, so export calls always receive an options object. Setting the property replaces
        ''' the object, and setting it to Nothing drops it; the holder goes too once all five are
        ''' Nothing. The four properties below work the same way.
        ''' </summary>
        Public Property ExportOptionsXls As XlsExportOptions
            Get
                If ExportOptions Is Nothing Then ExportOptions = New ClsExportOptions
                If ExportOptions.Xls Is Nothing Then ExportOptions.Xls = New XlsExportOptions
                Return ExportOptions.Xls
            End Get
            Set(ByVal value As XlsExportOptions)
                If ExportOptions Is Nothing Then ExportOptions = New ClsExportOptions
                ExportOptions.Xls = value
                ExportOptionsKontrol()
            End Set
        End Property
#End Region

#Region "XlsExportOptionsXlsx"
        Public Property ExportOptionsXlsx As XlsxExportOptions
            Get
                If ExportOptions Is Nothing Then ExportOptions = New ClsExportOptions
                If ExportOptions.Xlsx Is Nothing Then ExportOptions.Xlsx = New XlsxExportOptions
                Return ExportOptions.Xlsx
            End Get
            Set(ByVal value As XlsxExportOptions)
                If ExportOptions Is Nothing Then ExportOptions = New ClsExportOptions
                ExportOptions.Xlsx = value
                ExportOptionsKontrol()
            End Set
        End Property
#End Region

#Region "XlsExportOptionsRtf"
        Public Property ExportOptionsRtf As RtfExportOptions
            Get
                If ExportOptions Is Nothing Then ExportOptions = New ClsExportOptions
                If ExportOptions.Rtf Is Nothing Then ExportOptions.Rtf = New RtfExportOptions
                Return ExportOptions.Rtf
            End Get
            Set(ByVal value As RtfExportOptions)
                If ExportOptions Is Nothing Then ExportOptions = New ClsExportOptions
                ExportOptions.Rtf = value
                ExportOptionsKontrol()
            End Set
        End Property
#End Region

#Region "XlsExportOptionsDocx"
        Public Property ExportOptionsDocx As DocxExportOptions
            Get
                If ExportOptions Is Nothing Then ExportOptions = New ClsExportOptions
                If ExportOptions.Docx Is Nothing Then ExportOptions.Docx = New DocxExportOptions
                Return ExportOptions.Docx
            End Get
            Set(ByVal value As DocxExportOptions)
                If ExportOptions Is Nothing Then ExportOptions = New ClsExportOptions
                ExportOptions.Docx = value
                ExportOptionsKontrol()
            End Set
        End Property
#End Region

#Region "XlsExportOptionsPdf"
        Public Property ExportOptionsPdf As PdfExportOptions
            Get
                If ExportOptions Is Nothing Then ExportOptions = New ClsExportOptions
                If ExportOptions.Pdf Is Nothing Then ExportOptions.Pdf = New PdfExportOptions
                Return ExportOptions.Pdf
            End Get
            Set(ByVal value As PdfExportOptions)
                If ExportOptions Is Nothing Then ExportOptions = New ClsExportOptions
                ExportOptions.Pdf = value
                ExportOptionsKontrol()
            End Set
        End Property

        Private Sub ExportOptionsKontrol()
            If ExportOptions.Xls Is Nothing AndAlso ExportOptions.Xlsx Is Nothing AndAlso ExportOptions.Rtf Is Nothing AndAlso ExportOptions.Docx Is Nothing AndAlso ExportOptions.Pdf Is Nothing Then
                ExportOptions = Nothing
            End If
        End Sub
#End Region

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class

    ''' <summary>
    ''' Loads a report layout file into an XtraReport for preview, printing and parameter setting.
    ''' Loading happens in the constructor, so the preview, print and parameter methods check
    ''' RaporYuklendimi first and do nothing when the file or the report is missing.
    ''' </summary>
    Public Class DevexpressRapor
        Public Property RaporYolu As String = String.Empty
        Public Property HataVer As Boolean = True
        Public Property YaziciAdi As String = String.Empty
        Public Property ParametreDegistirilsin As Boolean = False
        Public Property Report As DevExpress.XtraReports.UI.XtraReport = Nothing

        Private _OnizleForm As DevExpress.XtraReports.UI.ReportPrintTool = Nothing
        ''' <summary>
        ''' Created on first read from the current Report, so it reflects the report loaded at that
        ''' time. A different tool can be assigned.
        ''' </summary>
        Public Property OnizleForm As DevExpress.XtraReports.UI.ReportPrintTool
            Get
                If _OnizleForm Is Nothing Then _OnizleForm = New DevExpress.XtraReports.UI.ReportPrintTool(Report)
                Return _OnizleForm
            End Get
            Set(ByVal value As DevExpress.XtraReports.UI.ReportPrintTool)
                _OnizleForm = value
            End Set
        End Property

        ''' <summary>
        ''' Properties set with an object initializer take effect only after this constructor runs.
        ''' HataVer is therefore still True here, so load errors are always shown, and
        ''' RequestParameters is always set to False. Onizle applies ParametreDegistirilsin to the
        ''' preview later.
        ''' </summary>
        Public Sub New(ByVal _RaporYolu As String)
            AyarlarModulu.Ayarlar.AyarKontrol()
            RaporYolu = _RaporYolu

            If String.IsNullOrEmpty(RaporYolu) OrElse Not System.IO.File.Exists(RaporYolu) Then
                If HataVer Then
                    NfBox("Rapor dosyası bulunamadı!", Form_NfBox.Tur.Tamam, Form_NfBox.Tip.Uyari)
                End If
            Else
                Try
                    Report = DevExpress.XtraReports.UI.XtraReport.FromFile(RaporYolu, True)
                    Report.RequestParameters = ParametreDegistirilsin
                Catch ex As Exception
                    If HataVer Then NfBox("Rapor yüklenirken bir hata oluştu!", ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Shows the parameters panel only when ParametreDegistirilsin is True. Otherwise the
        ''' Parameters command is also hidden, so the user cannot change the parameters from the
        ''' preview.
        ''' </summary>
        Public Sub Onizle(Optional ByVal Dialog As Boolean = True)
            AyarlarModulu.Ayarlar.AyarKontrol()
            If Not RaporYuklendimi() Then Exit Sub

            OnizleForm.AutoShowParametersPanel = ParametreDegistirilsin
            If Not ParametreDegistirilsin Then
                OnizleForm.PrintingSystem.SetCommandVisibility(PrintingSystemCommand.Parameters, CommandVisibility.None)
            End If

            If Dialog Then
                OnizleForm.ShowRibbonPreviewDialog()
            Else
                OnizleForm.ShowRibbonPreview()
            End If
        End Sub

        ''' <summary>
        ''' Prints with a fresh tool on each call and disposes it at the end. With no YaziciAdi the
        ''' default printer is used. Errors from a named printer are shown when HataVer is set,
        ''' while errors on the default-printer path propagate.
        ''' </summary>
        Public Sub Yazdir()
            AyarlarModulu.Ayarlar.AyarKontrol()
            If Not RaporYuklendimi() Then Exit Sub

            Using Tool As New DevExpress.XtraReports.UI.ReportPrintTool(Report)
                If String.IsNullOrEmpty(YaziciAdi) Then
                    Tool.Print()
                Else
                    Try
                        Tool.Print(YaziciAdi)
                    Catch ex As Exception
                        If HataVer Then NfBox("Rapor yazdırılırken bir hata oluştu!", ex.Message)
                    End Try
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Sets the value of an existing parameter. A name that yields Nothing is ignored, as is
        ''' any call when the report is not loaded.
        ''' </summary>
        Public Sub ParametreEkle(ByVal ParametreAdi As String, ByVal Deger As Object)
            AyarlarModulu.Ayarlar.AyarKontrol()
            If RaporYuklendimi() AndAlso Report.Parameters(ParametreAdi) IsNot Nothing Then
                Report.Parameters(ParametreAdi).Value = Deger
            End If
        End Sub

        ''' <summary>
        ''' The file is checked again on each call, so deleting it after loading makes the report
        ''' count as not loaded.
        ''' </summary>
        Public Function RaporYuklendimi() As Boolean
            AyarlarModulu.Ayarlar.AyarKontrol()
            Return System.IO.File.Exists(RaporYolu) AndAlso Report IsNot Nothing
        End Function
    End Class
End Module

' Supplies a DevExpress grid control whose default view is NFGridView, made available by name
' through a private registrator. The view changes the auto-filter row for string columns filtered
' with Like. On data sources with 2500 or more cells, or ones that are not a DataTable, the filter
' editor reports value changes only after a typing pause. Text typed into the filter cell becomes
' a Like pattern where words separated by spaces must appear in order. The filter cell then
' displays that pattern with its percent signs shown as spaces.
Imports DevExpress.XtraGrid, DevExpress.XtraGrid.Registrator, DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.Data.Filtering
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid

Public Class NFCustomGridControl

	Inherits DevExpress.XtraGrid.GridControl
	Protected Overloads Overrides Function CreateDefaultView() As DevExpress.XtraGrid.Views.Base.BaseView
		' CreateView finds the view by name, which works only because RegisterAvailableViewsCore
		' registers the same "NFGridView" name; the strings in the registrator and the view must
		' stay identical.
		Return CreateView("NFGridView")
	End Function
	Protected Overloads Overrides Sub RegisterAvailableViewsCore(ByVal collection As DevExpress.XtraGrid.Registrator.InfoCollection)
		MyBase.RegisterAvailableViewsCore(collection)
		' Base registrations are kept so the standard views remain available beside this one.
		collection.Add(New MyGridViewInfoRegistrator())
	End Sub


	Private Class MyGridViewInfoRegistrator
		Inherits DevExpress.XtraGrid.Registrator.GridInfoRegistrator

		Public Overrides ReadOnly Property ViewName() As String
			Get
				Return "NFGridView"
			End Get
		End Property
		Public Overrides Function CreateView(ByVal grid As DevExpress.XtraGrid.GridControl) As DevExpress.XtraGrid.Views.Base.BaseView
			Return New NFGridView(grid)
		End Function
	End Class

	Public Class NFGridView
		Inherits DevExpress.XtraGrid.Views.Grid.GridView

		Sub New()
			' Chains to the grid constructor with no grid so the default delay is set in one
			' place.
			MyClass.New(Nothing)
		End Sub
		Public Sub New(ByVal grid As DevExpress.XtraGrid.GridControl)
			MyBase.New(grid)
            ' Default buffering delay in milliseconds used by the filter-row editor.
            EditValueChDelay = 1000
        End Sub

        Private _EditValueChDelay As Integer
        Public Property EditValueChDelay As Integer
            Set(value As Integer)
                _EditValueChDelay = value
            End Set
            Get
                Return _EditValueChDelay
            End Get
        End Property
        Protected Overrides ReadOnly Property ViewName As String
            Get
                Return "NFGridView"
            End Get
        End Property

        ''' <summary>
        ''' Runs each time a cell editor opens and acts only for the filter row of a string column
        ''' whose auto-filter condition is Like.
        ''' </summary>
        Private Sub NFGridView_ShownEditor(sender As Object, e As EventArgs) Handles MyBase.ShownEditor
            With Me.FocusedColumn
                If .ColumnType Is GetType(String) AndAlso .OptionsFilter.AutoFilterCondition = AutoFilterCondition.Like Then
                    Dim DT As DataTable
                    Try
                        ' DirectCast throws when the source is some other type, such as a list;
                        ' the catch turns that into Nothing, which is then treated like a large
                        ' table.
                        DT = DirectCast(MyBase.GridControl.DataSource, DataTable)
                    Catch ex As Exception
                        DT = Nothing
                    End Try

                    ' Threshold on cell count: 100 rows × 25 columns = 2500 enables buffering,
                    ' while 100 × 24 = 2400 filters on every keystroke.
                    If DT Is Nothing OrElse DT.Rows.Count * DT.Columns.Count >= 2500 Then
                        ' 2500 den yüksek tablolarda yazdığına göre filtre yapsın
                        If MyBase.IsFilterRow(MyBase.FocusedRowHandle) Then
                            ' Buffered mode raises EditValueChanged only after input pauses for
                            ' EditValueChDelay, so the filter is not rebuilt per character.
                            Me.ActiveEditor.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Buffered
                            Me.ActiveEditor.Properties.EditValueChangedDelay = EditValueChDelay
                        End If
                    End If
                End If
            End With
        End Sub

        Protected Overrides Function CreateAutoFilterCriterion(ByVal column As GridColumn, ByVal condition As AutoFilterCondition, ByVal _value As Object, ByVal strVal As String) As CriteriaOperator
            ' Custom handling applies only to non-empty text without a typed %, so users who write
            ' their own wildcards get the base behaviour.
            If column.ColumnType Is GetType(String) AndAlso column.OptionsFilter.AutoFilterCondition = AutoFilterCondition.Like AndAlso (Not strVal Is Nothing AndAlso strVal.Length > 0) AndAlso strVal.IndexOf("%") < 0 Then
				strVal = Trim(strVal) ' bastan ve soondan bosluk varsa kaldir
				' Splitting on single spaces leaves empty pieces wherever spaces repeat.
				Dim Parcalar() As String = strVal.Split(" ")
				' parçalar olacak şekilde kulandıkca arasına %
				If Parcalar.Length > 0 Then
					strVal = String.Empty
					For i As Integer = 0 To Parcalar.Length - 1
						' An empty piece adds a literal space instead of a wildcard, so "ab  cd"
						' gives "%ab %cd%".
						If String.IsNullOrEmpty(Parcalar(i)) Then
							strVal = strVal & " "
						Else
							' A wildcard goes between words, so "red apple" becomes "%red%apple%"
							' and matches any text containing both words in that order.
							If Not String.IsNullOrEmpty(strVal) Then strVal = strVal & "%"
							strVal = strVal & Parcalar(i)
						End If
					Next
                    strVal = "%" & strVal & "%"
                    ' The Like operator is returned directly, bypassing the base criterion for
                    ' this case.
                    Return New FunctionOperator("Like", New OperandProperty(column.FieldName), New OperandValue(strVal))
                End If
            End If
            ' Reached only for other columns or conditions, empty text, or text with a typed %,
            ' with strVal unchanged.
            Return MyBase.CreateAutoFilterCriterion(column, condition, _value, strVal)
        End Function

        Private Sub NFGridView_CustomDrawCell(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles MyBase.CustomDrawCell
            ' Applies to the auto-filter row cell when GridDegerBosMu does not flag its value.
            If e.RowHandle = DevExpress.XtraGrid.GridControl.AutoFilterRowHandle AndAlso Not DevExpressFonksiyonlari.GridDegerBosMu(e.CellValue) Then
                ' Every % is shown as a space, so the stored "%red%apple%" appears as " red apple
                ' ".
                e.DisplayText = Replace(e.CellValue, "%", " ")
                If Not String.IsNullOrEmpty(e.DisplayText) Then
                    If Genel.KarakterAl(e.DisplayText, 1, Enums.KarakterAlSil.Sondan) = "%" Then
                        e.DisplayText = Genel.KarakterSil(e.DisplayText, 1, Enums.KarakterAlSil.Sondan)
                    End If
                    If Genel.KarakterAl(e.DisplayText, 1, Enums.KarakterAlSil.Bastan) = "%" Then
                        e.DisplayText = Genel.KarakterSil(e.DisplayText, 1, Enums.KarakterAlSil.Bastan)
                    End If
                End If
            End If
        End Sub
    End Class

End Class

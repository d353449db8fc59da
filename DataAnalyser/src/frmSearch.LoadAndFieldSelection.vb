' Sets up the search form and drives the field-selection grid where the user picks which
' dictionary fields to query, filter, aggregate and sort. On load it fills the caption-driven
' combos and the sort table, and BuildDictionary later loads one row per visible field of the
' chosen source into flexSelect. The grid's BeforeEdit handler decides, per field data type and
' column, which operators or values a cell may take. GetComboList and the multi-select dialog
' supply value lists. AfterEdit, KeyUp and ClearSelection keep sort order numbers and cell
' contents consistent as the user edits.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Imports RentaRio
Imports System.Data.SqlClient


Partial Public Class frmSearch
	Inherits System.Windows.Forms.Form

	''...Form level variables for General use...''

	Private Sub frmSearch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

		' Any exception skips the rest of the setup below and is only logged, so the form still
		' opens with whatever was filled before the failure.
		Try

			'...initialises the class and populates the myCaptions
			InitialiseClass()

			'...Specific form set-ups
			FormatGrid(flexSelect, True, False, True)
			' InitialiseClass must run before everything below, because each combo item takes its
			' text from myCaptions.
			FormatGrid(flexResults, False, False, True)

			' Filling the source combo before picking index 0 means an empty source table leaves
			' the combo unselected instead of raising an out-of-range error.
			FillSourceCombo()

			'...specific combo initialisation
			If cboSource.Items.Count > 0 Then cboSource.SelectedIndex = 0

			With cboChartType

				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(36, False), "", "", "", 0))				'...bar chart
				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(37, False), "", "", "", 0))				'...pie_chart
				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(38, False), "", "", "", 0))				'...table
				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(42, False), "", "", "", 0))				'...bar and table   <2.0.013>
				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(43, False), "", "", "", 0))				'...pie and table   <2.0.013>

			End With

			' This second chart combo has four entries against five above, so the same index
			' points to different chart kinds in the two combos.
			With cboChartType2
				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(36, False), "", "", "", 0))				'...bar chart
				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(38, False), "", "", "", 0))				'...table		<2.0.017>
				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(42, False), "", "", "", 0))				'...bar and table   <2.0.013>
				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(43, False), "", "", "", 0))				'...pie and table   <2.0.013>
			End With

			' Index 2 is the third item added above, the table entry.
			cboChartType.SelectedIndex = 2																'...default to table

			With cboGroupType
				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(58, False), "", "", "", 0))				'...none
				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(59, False), "", "", "", 0))				'...monthly
				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(60, False), "", "", "", 0))				'...quarterly
				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(61, False), "", "", "", 0))				'...six monthly
				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(62, False), "", "", "", 0))				'...twelve monthly
				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(63, False), "", "", "", 0))				'...eighteen monthly
				' Index 5 is the sixth and last item in this list.
				.SelectedIndex = 5																	'...set default to eighteen monthly
			End With

			'...set the command timeout
			If mySettings("CommandTimeout") = vbNullString Then
				' An empty saved setting falls back to 100; otherwise the stored value is shown
				' unchanged.
				Me.txtTimeout.Text = 100
			Else
				Me.txtTimeout.Text = mySettings("CommandTimeout")
			End If

			'...initialise the chart
			chartResults.Reset()

			FillLoadSearchCombo()



			' <2.0.008>
			dtSort = New DataTable("SortFields")
			' Sort choices are held in this three-column table of field name, sort type and
			' numeric order.
			dtSort.Columns.Add("FieldName", GetType(String))
			dtSort.Columns.Add("SortType", GetType(String))
			dtSort.Columns.Add("SortOrder", GetType(Integer))

			With cboPrintMode
				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption("PM_01", False), "", "", "", 0))
				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption("PM_02", False), "", "", "", 0))
				.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption("PM_03", False), "", "", "", 0))
				.SelectedIndex = 0
			End With

		Catch ex As Exception
			WriteToErrLog(ex, "DataAnalyser frmSearch Form_Load")
		End Try

	End Sub

	''' <summary>
	''' Each item keeps the DictionarySourceID as its numeric value and the caption named by the row
	''' as its text, in PositionInList order.
	''' </summary>
	Private Sub FillSourceCombo()
		Dim myCMD As SqlCommand
		Dim myRS As SqlDataReader = Nothing
		Dim cboItem As FlatComboBoxItem

		' normally not accessed until after the user has logged on to a database
		If cboSource.Items.Count > 0 Then Exit Sub

		' The early exit above makes repeated calls harmless, since a filled combo is never loaded
		' twice.
		Try
			SQL = "SELECT * FROM APP_DictionarySource ORDER BY PositionInList"

			myCMD = New SqlCommand(SQL, cnn)

			myRS = myCMD.ExecuteReader()

			With cboSource
				If myRS.HasRows Then
					Do While myRS.Read()
						cboItem = New FlatComboBoxItem(myDBCaptions.ReadCaption(myRS("CaptionName"), False), "", "", "", CInt(myRS("DictionarySourceID")))
						.Items.Add(cboItem)
					Loop
				End If
			End With

			myRS.Close()

		Catch SqlExcep As SqlException
			WriteToErrLog(SqlExcep, "frmSearch FillSourceCombo SqlException")
		Catch ex As Exception
			WriteToErrLog(ex, "frmSearch FillSourceCombo")
		Finally
			' The reader is still open here only when an exception came before the explicit Close.
			If Not myRS Is Nothing Then
				If myRS.IsClosed Then
				Else
					myRS.Close()
				End If
			End If
		End Try

	End Sub

	''' <summary>
	''' Rebuilds flexSelect from the dictionary items of the source in iSource, keeping only rows
	''' with Show = 1. It also sets sFrom, the FROM clause used for the query.
	''' </summary>
	Private Sub BuildDictionary()
		Dim dSQL As String
		Dim myCMD As SqlCommand
		Dim myRS As SqlDataReader = Nothing

		Hourglass(True)

		Try
			SQL = "SELECT APP_DictionaryItems.*, APP_DictionarySource.FunctionName " & _
					"FROM APP_DictionaryItems INNER JOIN APP_DictionarySource ON APP_DictionaryItems.SourceID = APP_DictionarySource.DictionarySourceID " & _
					"WHERE (APP_DictionarySource.DictionarySourceID = @SourceID) AND (Show = 1) " & _
					"ORDER BY APP_DictionaryItems.PositionInList"

			myCMD = New SqlCommand(SQL, cnn)
			myCMD.Parameters.AddWithValue("@SourceID", iSource)

			myRS = myCMD.ExecuteReader()

			With flexSelect

				.BeginUpdate()

				' Clearing all rows also removes the old header, so the heading line is re-added
				' next and then marked as the single fixed row.
				.Rows.Count = 0
				.Cols.Count = 11					' <2.0.007>

				' Set up the headings..
				dSQL = myCaptions.ReadCaption(26, False) & vbTab & "Select1" & vbTab & "QueryField" & vbTab & myCaptions.ReadCaption(28, False) & vbTab & myCaptions.ReadCaption(29, False) & vbTab & "DataType" & vbTab & "ListType" & vbTab & "SQL" & vbTab & myCaptions.ReadCaption(32, False) & vbTab & myCaptions.ReadCaption(75, False) & vbTab & myCaptions.ReadCaption(76, False)

				.AddItem(dSQL)

				.Rows.Fixed = 1

				Do While myRS.Read()

					' Every row shares the same source, so the JOIN gives the same FunctionName
					' each time and sFrom ends up identical whichever row is read last.
					sFrom = "FROM " & myRS("FunctionName") & "(" & gUserID & ") Search"

					' Tab-separated values fill the columns left to right: the field caption, a 0
					' so the row starts unticked, the field name, two blanks, then the data type,
					' list type and list SQL. The remaining columns stay empty for the user.
					dSQL = (myDBCaptions.ReadCaption(myRS("FieldName"), True) & vbTab & 0 & vbTab) & myRS("FieldName") & vbTab & vbTab & vbTab & myRS("DataType") & vbTab & myRS("DropDownType") & vbTab & myRS("DropDownSQL")	'<1.1.001>

					'   'FieldToQuery' added to Dictionary at position Column 2..			<1.1.001>

					.AddItem(dSQL)

					' Major fields get the MajorRow style on their name cell to set them apart.
					If myRS("Major") = True Then
						.SetCellStyle(.Rows.Count - 1, SelectOption.FieldName, Me.flexSelect.Styles("MajorRow"))
					End If

				Loop

				' Hide unwanted columns...

				.Cols(SelectOption.TableFieldName).Visible = False		'<1.1.001> hide it
				.Cols(SelectOption.FieldDataType).Visible = False		' <2.0.009>
				.Cols(SelectOption.ListType).Visible = False		' <2.0.010>
				.Cols(SelectOption.ListSQL).Visible = False		' <2.0.010>

				.Cols.Fixed = 1
				.Cols(SelectOption.Include).DataType = GetType(Boolean)

				.Cols(SelectOption.Include).Caption = myCaptions.ReadCaption(27, False)

				'... < 2.0.006>
				.Cols(SelectOption.SortType).ComboList = myCaptions.ReadCaption(77, False) & "|" & myCaptions.ReadCaption(78, False)

				' Capping each column at half the grid width keeps the AutoSizeCols call below
				' from letting one long column push the others out of view.
				.Cols.MaxSize = CInt(.Width / 2)

				.Row = 0
				.TopRow = 0

				.AutoSizeCols(0, .Cols.Count - 1, 2)

			End With

		Catch SqlExcep As SqlException
			WriteToErrLog(SqlExcep, "frmSearch BuildDictionary SqlException")
		Catch FormatExcep As FormatException
			WriteToErrLog(FormatExcep, "frmSearch BuildDictionary FormatException")
		Catch ex As Exception
			WriteToErrLog(ex, "frmSearch BuildDictionary")
		Finally
			If Not myRS Is Nothing Then
				If myRS.IsClosed Then
				Else
					myRS.Close()
				End If
			End If
			' EndUpdate sits in Finally so the grid is repainted even when loading fails partway.
			flexSelect.EndUpdate()
			Hourglass(False)
		End Try

	End Sub


	''' <summary>
	''' Limits what each editable cell can hold by setting ComboList or EditMask from the row's data
	''' type and the column being edited, and resets both first so nothing carries over from the
	''' last cell.
	''' </summary>
	Private Sub flexSelect_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexSelect.BeforeEdit

		'...sets the appropriate comboList on the clicked cell

		Dim iDataType As Integer
		Dim sNumberComboList As String


		With Me.flexSelect

			' The header row is never edited.
			If .Row = 0 Then Exit Sub

			If e.Col = SelectOption.Include Then

				' While Freeze is ticked the Include column cannot change: the edit is cancelled
				' and the cursor moves to column 2.
				If Me.chkFreeze.Checked Then
					MsgBox(myCaptions.ReadCaption(57, False), MsgBoxStyle.Information, MyApp)
					e.Cancel = True
					.Col = 2
					Exit Sub
				End If

			End If

			Hourglass(True)

			.ComboList = ""
			.EditMask = ""

			iDataType = CInt(.GetData(.Row, SelectOption.FieldDataType))

			sNumberComboList = "Count|Sum|Avg|Min|Max"	'... <2.0.006>

			' set the combolists required for each column

			Select Case iDataType

				Case ClassGlobals.cData.xList, ClassGlobals.cData.xCalculation

					Select Case .Col

						Case SelectOption.Criteria
							' The "= {..OR..}" choice is offered only for fields that have list
							' SQL, since the multi-value picker needs it.
							If .GetData(.Row, SelectOption.ListSQL) <> "" Then
								.ComboList = "=|<>|Like|Not Like|= {..OR..}|Is Null|Is Not Null|"
							Else
								.ComboList = "=|<>|Like|Not Like|Is Null|Is Not Null"
							End If

						Case SelectOption.Filter
							If .GetData(.Row, SelectOption.ListType) <> "" Then
								' With list type 1, an OR criteria gives the "..." button, which
								' raises CellButtonClick for multi-selection; any other criteria
								' gives a drop-down filled by running the stored SQL.
								If .GetData(.Row, SelectOption.ListType) = 1 Then
									If .GetData(.Row, SelectOption.Criteria) = "= {..OR..}" Then
										.ComboList = "..."
									Else
										.ComboList = GetComboList(.GetData(.Row, SelectOption.ListSQL))		'...drop down list from the stored sql
									End If
								End If
							End If

					End Select

				Case ClassGlobals.cData.xBoolean

					Select Case .Col

						Case SelectOption.Criteria
							.ComboList = "="									'...show only operator available
						Case SelectOption.Filter
							.ComboList = "|Yes|No"
					End Select

				Case ClassGlobals.cData.xInteger, ClassGlobals.cData.xDouble, ClassGlobals.cData.xCurrency				'... Numeric

					Select Case .Col

						Case SelectOption.Criteria
							.ComboList = "<|>|<=|>=|=|<>"			'...show comparison operators
						Case SelectOption.AggregateType
							' An aggregate is offered only for fields already ticked for
							' inclusion.
							If .GetData(.Row, SelectOption.Include) = True Then .ComboList = sNumberComboList ' <2.0.006>

					End Select

				Case ClassGlobals.cData.xDate				'... Date

					Select Case .Col

						Case SelectOption.Criteria
							.ComboList = "<|>|<=|>=|=|<>|Between|Is Null|Is Not Null"
							'...show all operators

						Case SelectOption.Filter
							If .GetData(.Row, SelectOption.Criteria) = "Between" Then
								' A Between filter takes two dates; the backslash keeps the A
								' literal, so the mask reads date AND date.
								.EditMask = DateMask() & " \AND " & DateMask()
							Else
								.EditMask = DateMask()
							End If

						Case SelectOption.AggregateType
							If .GetData(.Row, SelectOption.Include) = True Then
								sNumberComboList = "Min|Max"
								.ComboList = sNumberComboList '... <2.0.006>
							End If

					End Select
				Case Else
					Select Case .Col
						Case SelectOption.Criteria
							.ComboList = "<|>|<=|>=|=|<>|Like|Not Like"
							'...show all operators
					End Select
			End Select

			'... <2.0.006>
			If .Col = SelectOption.AggregateType Then
				' No list set here means the field is not included or its type allows no
				' aggregate, so the edit is refused rather than allowing free text.
				If .ComboList = "" Then
					e.Cancel = True
				End If
			End If

			Hourglass(False)

		End With

	End Sub

	''' <summary>
	''' Runs the stored SQL and joins its first column into a pipe-led list, so rows "A" and "B"
	''' give "|A|B". The leading pipe makes the grid treat the list as an editable combo. No rows or
	''' any error gives an empty string.
	''' </summary>
	Private Function GetComboList(ByVal DropDownSQL As String) As String
		'...used by the mixed drop down lists
		'...empty string is returned if there is an error with the sql string or no items found
		'...else the results are delimited with pipes

		Dim myRS As SqlDataReader = Nothing
		Dim sList As String = ""

		Try

			Hourglass(True)

			Dim mySqlC As New SqlCommand(DropDownSQL, SystemGlobals.cnn)

			myRS = mySqlC.ExecuteReader()

			Do While myRS.Read			'... get the results
				sList = sList & "|" & myRS(0)		'... just the dropdown field
			Loop

		Catch ex As Exception

			WriteToErrLog(ex, "frmSearch GetComboList")

		Finally

			If Not myRS Is Nothing Then
				If myRS.IsClosed Then
				Else
					myRS.Close()
				End If
			End If

			Hourglass(False)

		End Try

		Return sList

	End Function

	''' <summary>
	''' After an edit the column is resized to fit. Choosing a sort type gives that row the next
	''' sort order number.
	''' </summary>
	Private Sub flexSelect_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexSelect.AfterEdit

		' <2.02>
		'...sets the autosize of the column
		Dim index As Integer
		Dim sRow As Row
		Dim Highest As Integer

		With Me.flexSelect

			.AutoSizeCol(.Col, 2)

			Select Case e.Col
				Case SelectOption.SortType
					Highest = 0
					' Check what order is currently highest..
					For index = 1 To .Rows.Count - 1
						sRow = .Rows(index)
						If IsNumeric(sRow(SelectOption.SortOrder)) Then
							If sRow(SelectOption.SortOrder) > Highest Then
								Highest = CInt(sRow(SelectOption.SortOrder))
							End If
						End If
					Next
					.SetData(e.Row, SelectOption.SortOrder, Highest + 1)
			End Select

		End With

	End Sub

	Private Sub flexSelect_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexSelect.KeyUp

		' Delete empties the current cell. Include is set to 0 instead of Nothing because that
		' column holds Booleans.
		If e.KeyCode = Keys.Delete Then		' clear a cells contents on DEL
			With Me.flexSelect
				Select Case .Col

					Case SelectOption.Include

						.SetData(.Row, .Col, 0, True)

					Case Else

						.SetData(.Row, .Col, Nothing, True)
						' Clearing a sort type also clears the column just to its right so no
						' order number is left without a type.
						If .Col = SelectOption.SortType Then
							.SetData(.Row, .Col + 1, Nothing, True)
						End If

				End Select
			End With
		End If

	End Sub

	''' <summary>
	''' Only the include, criteria, filter and aggregate cells are reset; sort type and order stay
	''' as they were.
	''' </summary>
	Private Sub ClearSelection()
		' set flexSelect back to defaults

		With Me.flexSelect
			If .Rows.Count > 1 Then
				For i As Integer = 1 To .Rows.Count - 1
					.SetData(i, SelectOption.Include, 0, True)
					.SetData(i, SelectOption.Criteria, Nothing, True)
					.SetData(i, SelectOption.Filter, Nothing, True)
					.SetData(i, SelectOption.AggregateType, Nothing, True)
				Next
			End If
			.TopRow = 0
		End With

		' A zero SearchID plus the save-new option means the next save creates a new search
		' instead of overwriting the loaded one.
		SearchID = 0
		txtSaveName.Text = ""
		radSaveNew.Checked = True

	End Sub

	Private Sub flexSelect_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexSelect.CellButtonClick
		' Handles frmMultiSelect for manual input
		With Me.flexSelect
			Select Case .Col

				Case SelectOption.Filter

					' The dialog gets the row's list SQL and the current cell text as the existing
					' selection, and its result replaces the cell.
					gMultiSelect.SelectSQL = .GetData(e.Row, SelectOption.ListSQL)
					gMultiSelect.SelectList = .GetData(e.Row, e.Col)				' pass on the existing selection
					.SetData(e.Row, e.Col, gMultiSelect.GetSelection())
					.AutoSizeCol(e.Col)
			End Select
		End With
	End Sub

End Class

' Adds results-grid features to the search form: exporting the grid to a new Excel workbook with
' an optional chart, locking column dragging, merging cells, grouping rows into subtotals,
' deleting rows with the Delete key, and resetting the form after a search. Excel is reached
' through CreateObject, so each Excel call is resolved at run time. Export charting and grouping
' both find their columns by matching combo box text against the values in grid row 0.
Imports C1.Win.C1FlexGrid

Partial Public Class frmSearch
	Inherits System.Windows.Forms.Form

#Region " Variable declarations "

#End Region

#Region " Create Excel workbook "
	''' <summary>
	''' Writes the grid to a new "Results" sheet, optionally adds a chart from two chosen columns,
	''' removes the default sheets, then asks the user where to save and shows Excel.
	''' </summary>
	Private Sub CreateExcelWorkbook()

		Dim oBook, oChart As Object
		Dim objExcel As Object
		Dim x As Integer
		Dim y As Integer
		Dim col As Integer
		Dim thecategory As Integer
		Dim theseries As Integer
		Dim xlsheet As Object
		Dim strSeriesRange As String

		Try
			' If Excel cannot be started, the method returns before the hourglass is set, so there
			' is nothing to undo.
			objExcel = CreateObject("Excel.Application")
		Catch ex As Exception
			MsgBox("Unable to create Excel workbook! Please check that Excel is installed on your system.", MsgBoxStyle.Critical, MyApp)
			WriteToErrLog(ex, "frmSearch CreateExcelWorkbook 1")
			Return
		End Try

		Try
			Hourglass(True)


			'set all the references
			oBook = objExcel.Workbooks.Add
			' The new sheet goes after the last existing sheet, so the default sheets stay in
			' place until the "Sheet*" cleanup further down.
			xlsheet = oBook.Worksheets.Add(, oBook.Sheets(oBook.Sheets.Count))
			xlsheet.Name = "Results"
			xlsheet.Activate()

			' first write out the column headers
			For x = 1 To flexResults.Cols.Count
				xlsheet.Cells(1, x).Value = flexResults.Cols(x - 1).Caption
			Next
			'first, set the Range
			xlsheet.Range("A1", GetExcelColName(flexResults.Cols.Count) & "1").Font.Bold = True

			' now write the data and populate the chart values if necessary
			For y = 2 To flexResults.Rows.Count
				For x = 1 To flexResults.Cols.Count
					' Grid row y-1 goes to Excel row y. Grid row 0 is therefore not copied here,
					' and Excel row 1 keeps the captions written above.
					xlsheet.Cells(y, x).Value = flexResults.GetData(y - 1, x - 1)
				Next
			Next

			'Font Style
			xlsheet.Cells.Font.Name = "Verdana"

			xlsheet.Columns("A:" & GetExcelColName(flexResults.Cols.Count)).EntireColumn.AutoFit()

			' set the values here for the chart
			If cboChartCaptions.SelectedIndex = -1 Then GoTo SaveBook
			If cboChartValues.SelectedIndex = -1 Then GoTo SaveBook
			If cboChartType.SelectedIndex = -1 Then GoTo SaveBook
			' If no column matches, thecategory or theseries stays 0 (the first column). If
			' several columns match, the last one wins.
			For col = 0 To flexResults.Cols.Count - 1
				If flexResults.GetData(0, col) = cboChartCaptions.Text Then
					thecategory = col
				End If
				If flexResults.GetData(0, col) = cboChartValues.Text Then
					theseries = col
				End If
			Next
			' For example, with category column 0, series column 2 and 10 grid rows, this builds
			' "A1:A10,C1:C10": the header row plus the nine data rows.
			strSeriesRange = GetExcelColName(thecategory + 1) & "1:" & GetExcelColName(thecategory + 1) & flexResults.Rows.Count & "," & GetExcelColName(theseries + 1) & "1:" & GetExcelColName(theseries + 1) & flexResults.Rows.Count
			'set the chart object
			oChart = oBook.Charts.Add(, xlsheet)
			Select Case cboChartType.SelectedIndex
				Case 0
					'Pie
					oChart.ChartType = 65
					oChart.HasLegend = False
				Case 1
					'Bar
					oChart.ChartType = 5
					oChart.HasLegend = True
					oChart.Legend.Position = -4131
				Case 2
					'Line
					oChart.ChartType = 51
					oChart.HasLegend = False
				Case 3
					'Area
					oChart.ChartType = 1
					oChart.HasLegend = False
				Case 4
					'Scatter
					oChart.ChartType = -4151
					oChart.HasLegend = False
			End Select
			oChart.SetSourceData(Source:=xlsheet.Range(strSeriesRange), PlotBy:=2)
			oChart.Location(Where:=1, Name:="Chart")

			' delete the default worksheets
SaveBook:
			' Alerts are switched off so that deleting sheets does not stop for a confirmation
			' prompt.
			objExcel.DisplayAlerts = False
			For Each xlsheet In oBook.Worksheets
				If xlsheet.Name Like "Sheet*" Then
					xlsheet.Delete()
				End If
			Next
			objExcel.DisplayAlerts = True

			oBook.Sheets(1).Select()
			'Prompt the user for the file name
			Dim strFilename As String
			strFilename = objExcel.GetSaveAsFilename("CropWalker DMS Export", "Excel file,*.xls", 1, "Save workbook", "Save it!")
			' GetSaveAsFilename returns False when the user cancels, so that text signals no save.
			If Not UCase(strFilename) Like "FALSE*" Then
				oBook.Sheets(1).Select()
				oBook.SaveAs(strFilename)
			End If
			' Excel is made visible whether or not the user saved the workbook.
			objExcel.Visible = True
		Catch ex As Exception
			WriteToErrLog(ex, "frmSearch CreateExcelWorkbook 2")
		Finally
			Hourglass(False)
		End Try

	End Sub
#End Region

#Region " Freeze Combo "
	Private Sub chkFreeze_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFreeze.CheckedChanged

		If chkFreeze.Checked Then
			cboSource.Enabled = False
			flexResults.AllowDragging = AllowDraggingEnum.None
		Else
			cboSource.Enabled = True
			flexResults.AllowDragging = AllowDraggingEnum.Columns

		End If

	End Sub
#End Region

#Region " Merge Cells "
	''' <summary>
	''' Does nothing on an empty grid. Otherwise it sets merging at grid level and on every column
	''' to match blnAllow.
	''' </summary>
	Private Sub MergeCells(Optional ByVal blnAllow As Boolean = True)
		Dim i As Integer
		With flexResults
			If .Rows.Count > 0 Then
				If blnAllow Then
					.AllowMerging = AllowMergingEnum.RestrictAll
				Else
					.AllowMerging = AllowMergingEnum.None
				End If
				For i = 0 To .Cols.Count - 1
					.Cols(i).AllowMerging = blnAllow
				Next
			End If
		End With

	End Sub

	Private Sub chkMerge_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMerge.CheckedChanged
		' this is just a test, but it makes the contents of the grid merge but it's unsortable with all the type changes from sourcing the grid into a dataset
		'http://www.limnor.com/support/forums/topic.htm?id=136
		MergeCells(chkMerge.Checked)

	End Sub
#End Region

#Region " Subtotal routines "
	Private Sub chkGroupData_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGroupData.CheckedChanged
		grpGroupData.Visible = chkGroupData.Checked
		' Unchecking grouping removes any subtotal rows that are already in the grid.
		If Not chkGroupData.Checked Then flexResults.Subtotal(AggregateEnum.Clear)
	End Sub
	Private Sub btnGroupGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGroupGrid.Click
		'too many variables to clean up but I want to do this directly
		' if you don't do this here, then it gives the subtotal to the wrong groups.
		Try
			With flexResults
				' BeginUpdate is paired with EndUpdate in the Finally block, so redraw resumes
				' even when grouping fails.
				.BeginUpdate()
				.Tree.Column = 0
				.Tree.Style = TreeStyleFlags.Symbols Or TreeStyleFlags.Lines
				' Existing subtotals are cleared first, so repeated clicks do not stack subtotal
				' rows.
				.Subtotal(AggregateEnum.Clear)
				.SubtotalPosition = SubtotalPositionEnum.AboveData
				Dim x As Integer
				Dim iField As Integer
				Dim iChange As Integer
				' iField and iChange stay 0 when no column text matches the combos.
				For x = 0 To .Cols.Count - 1
					If flexResults.GetData(0, x) = cboGroupField.Text Then iField = x
					If flexResults.GetData(0, x) = cboGroupChange.Text Then iChange = x
				Next
				' If no aggregate type is selected, no case matches and the grid is left with the
				' tree but without subtotals.
				Select Case cboGroupType.SelectedIndex
					Case 0
						.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Average, 0, iChange, iField, "{0}")
					Case 1
						.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Count, 0, iChange, iField, "{0}")
					Case 2
						.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Max, 0, iChange, iField, "{0}")
					Case 3
						.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Min, 0, iChange, iField, "{0}")
					Case 4
						.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Percent, 0, iChange, iField, "{0}")
					Case 5
						.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, iChange, iField, "{0}")
				End Select
				' check field collapse
				For x = 1 To .Rows.Count - 1
					If .Rows(x).IsNode Then .Rows(x).Node.Collapsed = chkCollapseSummary.Checked
				Next
				.AutoSizeCol(0)
			End With
		Catch ex As Exception
			WriteToErrLog(ex, "frmSearch btnGroupGrid_ClickEvent")
		Finally
			flexResults.EndUpdate()
			tabSearch.SelectedTab = tpgResults

		End Try
	End Sub
#End Region

#Region " Source dropdown keep value "
	Private Sub cboSource_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSource.SelectedIndexChanged
		If cboSource.SelectedIndex <> -1 Then
			' BuildDictionary runs only when a source is selected; clearing the selection resets
			' iSource to 0 instead.
			iSource = cboSource.SelectedItem.ID
			' 20080226 changed to build dictionary depending on fieldlist or table
			' 20080307 changed to build dictionary only once, source by data tier
			BuildDictionary()
		Else
			iSource = 0
		End If

	End Sub
#End Region

#Region " Delete results from grid "
	Private Sub flexResults_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles flexResults.KeyUp
		' The Row > 0 check stops the header row from being deleted and ignores the key when no
		' row is selected.
		If e.KeyCode = System.Windows.Forms.Keys.Delete And flexResults.Row > 0 Then flexResults.RemoveItem(flexResults.Row)
	End Sub
#End Region

#Region " Clean Up Search "
	Private Sub CleanUpSearch()
		' Errors are ignored so that each later reset step still runs, and tbtnGetData is
		' re-enabled even if an earlier step fails.
		On Error Resume Next
		flexResults.EndUpdate()
		tabSearch.SelectedTab = tpgResults
		chartResults.Reset()
		tbtnGetData.Enabled = True
		Hourglass(False)
	End Sub
#End Region

End Class

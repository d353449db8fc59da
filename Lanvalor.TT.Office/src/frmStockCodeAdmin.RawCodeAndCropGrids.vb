#Region "Imports"

Imports System
Imports System.Collections.Specialized
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common

#End Region

Partial Public Class frmStockCodeAdmin
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region "Form Variable Declarations"

#End Region

#Region "Stock Raw Code Functions & Procedures"

	Private Sub FillRawGrid()

        ' Purpose   :   Fill Raw grid with data in the Unit codes combobox.
        ' Inputs    :   None
        ' Returns   :   Nothing.

        ' Fill combos for drop downs
        Call FillStockCodeUnitCombo()

        ' Local Variable Declarations.

        Dim cboMasks As ListDictionary = New ListDictionary
        ' Starts as Nothing so the Finally block can tell whether ExecuteReader got as far as
        ' returning a reader.
        Dim mySqlReader As SqlDataReader = Nothing
        Dim mySqlCommand As SqlCommand
        Dim intCount As Integer
        Dim myRow As Row
        Dim mySqlEx As SqlException
        Dim myEx As Exception

	Try

            Hourglass(True)

            ' Set up the mask to decide how to format the code.

            cboMasks = PMdb.FillGridCombo("SELECT StockCodeMaskID, MaskName FROM APP_StockCodeMask WHERE (MaskType = 1) " & "ORDER BY MaskName", 0)

			' Column order in this SELECT is relied on elsewhere. Index 0 is the hidden key, 1 and
			' 2 are the two fields a new row needs before it is inserted, 3 is the group column
			' that refreshes its dropdown after edits, and the last column is hidden.
			SQL = "SELECT StockCodeID, StockCode, Description, StockCodeGroup, StockCodeSubGroup,StockCodeArea, Organic, " & _
				  "DefaultUnitID, DefaultUseBy, DefaultWeight, Transplanted, Perennial, QAStatusID, AssessmentMask, " & _
				  "UnitStockCodeID, QuantityPerUnit, PalletQuantity, Packout, ERPCode, " & _
				  "ShowInProcurement, ShowInProduction, ShowInSales, Hide,RecordStatus " & _
				  "FROM PM_StockCode " & _
                  "WHERE (RecordStatus < 201 AND StockTypeID = 1) " & _
                  "ORDER BY Description"

			' Create the command object and data reader.

			mySqlCommand = New SqlCommand(SQL, PMdb.cnn)
			mySqlReader = mySqlCommand.ExecuteReader()

			' Set up the grid.

			With flexRaw
				' Redraw is turned back on in the Finally block, so a failed load does not leave
				' the grid frozen.
				.Redraw = False
				.Clear()
				.Rows.Count = 0
				.Cols.Count = mySqlReader.FieldCount
				' Add the header row.
				myRow = .Rows.Add
				For intCount = 0 To mySqlReader.FieldCount - 1
					myRow.Item(intCount) = myCaptions.ReadDBCaption(mySqlReader.GetName(intCount))
					.Cols(intCount).Name = mySqlReader.GetName(intCount)
					' UserData holds the database column name. AfterEdit uses it as the field to
					' write, and the delete uses column 0's UserData as the key column.
					.Cols(intCount).UserData = mySqlReader.GetName(intCount)

					' Format columns.

					Select Case .Cols(intCount).UserData.ToString
						Case "Organic", "Transplanted", "Perennial", "Hide", "ShowInProcurement", "ShowInProduction", "ShowInSales"
                            .Cols(intCount).DataType = GetType(Boolean)
                        Case "DefaultUnitID"
                            .Cols(intCount).DataMap = cboCropUnit
                        Case "DefaultUseBy"
                            .Cols(intCount).DataType = GetType(Integer)
                        Case "PalletQuantity", "Packout", "QuantityPerUnit"
                            .Cols(intCount).DataType = GetType(Single)
                        Case "AssessmentMask"
                            .Cols(intCount).DataMap = cboMasks
                        Case "QAStatusID"
                            .Cols(intCount).DataMap = cboQAStatus
                        Case "UnitStockCodeID"
                            .Cols(intCount).DataMap = cboUnitStockCode
                    End Select

                Next intCount

                ' Set grid properties.

                .Rows.Fixed = 1
                .Cols(0).Visible = False
                ' The last column is RecordStatus, which stays hidden.
                .Cols(.Cols.Count - 1).Visible = False
                ' Freezes every column up to and including Description. With Description at index
                ' 2, columns 0 to 2 stay put when scrolling, and column 0 is hidden.
                .Cols.Frozen = .Cols("Description").Index + 1

				' Add data.

				If mySqlReader.HasRows Then
					While mySqlReader.Read
						myRow = .Rows.Add
						For intCount = 0 To mySqlReader.FieldCount - 1
							myRow.Item(intCount) = mySqlReader(intCount)
						Next intCount
					End While
				End If

				' If an addition is allowed, add a blank row at the end of the grid

				If blnScreenAdd Then myRow = .Rows.Add

				' Fit all of the columns in the grid.

                .AutoSizeCols()

			End With

		Catch mySqlEx
			' Errors are logged and not rethrown. The grid may be left partly filled, and the
			' Finally block still runs.
			ErrLog.WriteToErrLog(mySqlEx, "frmStockCodeAdmin FillRawGrid SqlException", eErrorLevel.normal, "", False)

		Catch myEx
			ErrLog.WriteToErrLog(myEx, "frmStockCodeAdmin FillRawGrid", eErrorLevel.normal, "", False)

		Finally

            ' Close the reader.

            If mySqlReader IsNot Nothing Then
                If mySqlReader.IsClosed = False Then
                    mySqlReader.Close()
                End If
            End If

            ' Set combo lists.

            flexRaw.Cols("StockCodeGroup").ComboList = GetStockGroupCombo(1)

            ' Finally release the mouse pointer.

            flexRaw.Redraw = True
            Hourglass(False)

		End Try

	End Sub

	Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

		' Purpose   :   Closes the form.
		' Inputs    :   Any event.
		' Returns   :   Nothing.

		Lanvalor.TT.Common.SystemGlobals.Forms.Remove(Me)

	End Sub

    ''' <summary>
    ''' Every finished cell edit is written to the database at once. A row whose hidden ID is above
    ''' zero gets a one-field UPDATE. Any other row is inserted only when both StockCode and
    ''' Description are filled. Until then its edits exist only in the grid.
    ''' </summary>
    Private Sub flexRaw_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexRaw.AfterEdit

        ' Purpose   :   Called when a cell edit is completed.
        '               Update or insert the record to the database.
        ' Inputs    :   Any grid event.
        ' Returns   :   Nothing.

        ' Local Variable Declarations.

        Dim cmdInsert As SqlCommand
        Dim clsInsert As clsColumnList
        Dim myGrid As C1FlexGrid

        Try

            myGrid = flexRaw

            ' Fit the column cell to suit.

            myGrid.AutoSizeCol(e.Col, 2)

            ' Remove blank values which the SystemFunctions.IsNull(value) function cannot see.

            If SystemFunctions.NullToZero(myGrid(e.Row, "DefaultUnitID"), 0) = 0 Then
                ' A value of zero means no unit was picked. It is turned into DBNull so the update
                ' stores NULL rather than 0.
                myGrid(e.Row, "DefaultUnitID") = DBNull.Value
            End If

            If SystemFunctions.NullToZero(myGrid(e.Row, "UnitStockCodeID"), 0) = 0 Then
                myGrid(e.Row, "UnitStockCodeID") = DBNull.Value
            End If

            clsInsert = New clsColumnList("PM_StockCode")

            ' If there is nothing in the ID field then this will be an insert of a header record. Otherwise it will be an update.
            ' The only mandatory info required is the Unit Code and the Stock code. Note that validaton is not done at the column
            ' level which makes it much easier for the record to be inserted and edited via the grid.

            If SystemFunctions.NullToZero(myGrid(e.Row, 0), 0) > 0 Then

                ' Update the record.

                clsInsert.AddFieldValue(CStr(myGrid.Cols(e.Col).UserData), myGrid(e.Row, e.Col), False)
                SQL = clsInsert.BuildUpdateCommand("StockCodeID = " & myGrid(e.Row, 0), True)
                cmdInsert = New SqlCommand(SQL, PMdb.cnn)
                cmdInsert.ExecuteNonQuery()

                ' Refresh the group list if there has been a change to the Stock Code Group.

                If e.Col = 3 Then
                    ' The dropdown is rebuilt from the table, so a newly typed group is offered on
                    ' later rows.
                    flexRaw.Cols("StockCodeGroup").ComboList = GetStockGroupCombo(1)
                End If

            Else

                ' Check that we have something in the first two columns.

                If SystemFunctions.IsNull(myGrid(e.Row, 1)) = False And SystemFunctions.IsNull(myGrid(e.Row, 2)) = False Then

                    ' First add the Stock Codes info.

                    clsInsert.AddFieldValue("StockTypeID", 1, False)
                    ' StockTypeID 1 matches the filter in FillRawGrid, so the new record is listed
                    ' again when the grid reloads.
                    clsInsert.AddFieldValue("StockCode", myGrid(e.Row, 1), False)
                    clsInsert.AddFieldValue("Description", myGrid(e.Row, 2), False)

                    ' Do not do this on any Auto added column.

                    If e.Col > 2 Then
                        ' Columns 1 and 2 are already in the insert list, so adding them again
                        ' here would name the same field twice.
                        clsInsert.AddFieldValue(CStr(myGrid.Cols(e.Col).UserData), myGrid(e.Row, e.Col), False)
                    End If

                    ' Carry any other columns already filled in on this row.

                    For intCol As Integer = 3 To myGrid.Cols.Count - 1
                        If intCol <> e.Col AndAlso SystemFunctions.IsNull(myGrid(e.Row, intCol)) = False Then
                            clsInsert.AddFieldValue(CStr(myGrid.Cols(intCol).UserData), myGrid(e.Row, intCol), False)
                        End If
                    Next intCol

                    ' Save the ID of the row into the hidden first column of the grid.

                    myGrid(e.Row, 0) = clsInsert.ExecuteAppend(PMdb.cnn, "StockCodeID")

                    ' Set some default values.

                    If SystemFunctions.IsNull(myGrid(e.Row, "QAStatusID")) Then myGrid(e.Row, "QAStatusID") = 1 ' Green.
                    ' These defaults are written into grid cells only, and only into cells the row left
                    ' empty. The insert above carried StockTypeID, StockCode, Description and the row's
                    ' other filled columns, so a value already chosen stays as saved.
                    If SystemFunctions.IsNull(myGrid(e.Row, "ShowInProcurement")) Then myGrid(e.Row, "ShowInProcurement") = True
                    If SystemFunctions.IsNull(myGrid(e.Row, "ShowInProduction")) Then myGrid(e.Row, "ShowInProduction") = True
                    If SystemFunctions.IsNull(myGrid(e.Row, "ShowInSales")) Then myGrid(e.Row, "ShowInSales") = True

                    ' Add another row.
                    myGrid.Rows.Add()

                End If

            End If

            myGrid = Nothing

        Catch myEx As Exception
            ' On failure the user is told, and the grid is filled again from the table so the
            ' edited cell shows what is stored, not the value that was not saved.
            ErrLog.WriteToErrLog(myEx, "frmStockCodeAdmin flexRaw_AfterEdit", eErrorLevel.High, "", False)
            FillRawGrid()

        End Try

    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        ' Purpose   :   Delete any field in the flexCurrent grid.
        '               The value here is that we may not be deleting from the same grid which is on current display
        '               on the screen. All grids have delete buttons on the screen, but only one of them has visibility.
        '               This therefore becomes a common button for all of them.
        ' Inputs    :   Any button event.
        ' Returns   :   Nothing.

        ' Local Variable Declarations.

        Dim cmdCheck As SqlCommand
        Dim clsDelete As clsColumnList
        Dim intCount As Integer
        Dim strSQL As String
        Dim myGrid As C1FlexGrid

        ' First of all check that there is a grid selected, that it is a live row and not the 
        ' top of the selected page and that the current row is not the Add another row row.

        If flexCurrent Is Nothing Then Exit Sub

        myGrid = flexCurrent

        ' Row 0 is the header. An ID of zero also rules out unsaved rows and the blank add row.
        If myGrid.Row > 0 AndAlso SystemFunctions.NullToZero(myGrid(myGrid.Row, 0), 0) > 0 Then

            ' Confirm before deleting.

            If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), SystemGlobals.MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
            MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                ' First check whether there are Stock Batches assigned to this Unit Code and if so do not delete it.

                strSQL = "SELECT COUNT(*) AS StockCount " & _
                         "FROM PM_StockBatch INNER JOIN PM_StockBatchItems ON PM_StockBatch.StockBatchID = PM_StockBatchItems.StockBatchID " & _
                         "WHERE (PM_StockBatch.Closed = 0) AND (PM_StockBatch.RecordStatus < 201) " & _
                         "AND (PM_StockBatchItems.StockCodeID = @StockCodeID) AND (PM_StockBatchItems.RecordStatus < 201)"
                cmdCheck = New SqlCommand(strSQL, PMdb.cnn)
                ' The ID is passed as a parameter rather than joined into the SQL text.
                cmdCheck.Parameters.AddWithValue("@StockCodeID", myGrid(myGrid.Row, 0))
                ' COUNT(*) returns 0 when no rows match, so only a count above zero blocks the
                ' delete.
                intCount = SystemFunctions.NullToZero(cmdCheck.ExecuteScalar, 0)
                ' The delete is refused if the code appears on any batch item where both the batch
                ' and the item are live and the batch is not closed. Closed batches do not block
                ' it.
                If intCount > 0 Then
                    MessageBox.Show(myCaptions.ReadCaption("MSG_0126"), SystemGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' Set the Record Status to 201.

                clsDelete = New clsColumnList(CStr(flexCurrent.Tag))
                ' Every query on this screen excludes RecordStatus 201 and above, so the record
                ' drops out of the lists without being removed from the table.
                clsDelete.AddFieldValue("RecordStatus", 201, False)
                ' The table name comes from the current grid's Tag and the key column from its
                ' column 0 UserData. Every grid this button serves needs both set. For flexRaw the
                ' filter reads like "StockCodeID = 42".
                clsDelete.ExecuteUpdate(PMdb.cnn, CStr(myGrid.Cols(0).UserData & " = " & myGrid(myGrid.Row, 0)), True)
                ' The grid row is removed only after the update call has returned.
                myGrid.Rows.Remove(myGrid.Row)

            End If

        End If

        myGrid = Nothing

    End Sub

    ' Sizing events.

	Private Sub splRaw_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splRaw.SplitterMoved
		' The crops grid fills the space from below the splitter to the bottom of the tab. With a
		' 400-high tab and a splitter at Top 300, Height 3, it gets Top 303 and Height 97.
		flexCrops.Top = (splRaw.Top + splRaw.Height)
		flexCrops.Height = tabRaw.Height - flexCrops.Top
	End Sub

	Private Sub tabRaw_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabRaw.Resize
        ' The stock grid takes three quarters of the tab, e.g. 300 of 400.
        flexRaw.Height = CInt(tabRaw.Height * 0.75)
        flexCrops.Top = (splRaw.Top + splRaw.Height)
		flexCrops.Height = tabRaw.Height - flexCrops.Top
        flexCrops.Width = tabRaw.Width
    End Sub

#End Region

#Region "PM Crop Admin Functions & Procedures"

    ''' <summary>
    ''' FillRawGrid reads cboCropUnit and cboQAStatus when it assigns column DataMaps, so this must
    ''' have run first for those columns to show names.
    ''' </summary>
    Private Sub FillCropUnitCombo()

        ' Purpose   :   Fill combobox with data in the Crop Unit Codes table.
        ' Inputs    :   None
        ' Returns   :   Nothing.

        Try

            Hourglass(True)

            ' Local Variable Declarations.

            Dim strSQL As String            ' SQL String

            ' Fill combo.

            strSQL = "SELECT UnitID, UnitName FROM APP_Unit " & _
                     "WHERE (UnitType = 3) ORDER BY UnitName"
            cboCropUnit = PMdb.FillGridCombo(strSQL, 23)

            ' Fill combo for Variety Unit.

            strSQL = "SELECT UnitID, UnitName FROM APP_Unit " & _
                     "WHERE (UnitType = 7) ORDER BY UnitName"
            cboVarietyUnit = PMdb.FillGridCombo(strSQL, 23)

            ' QA Status combo.

            strSQL = "SELECT QAStatusID, QAStatus FROM APP_QAStatus " & _
                     "WHERE (QAStatusID <=2)"
            ' Only statuses 1 and 2 are offered. The default of 1 set on new rows falls in this
            ' range.
            cboQAStatus = PMdb.FillGridCombo(strSQL, 0)

        Catch mySqlEx As SqlException
            ErrLog.WriteToErrLog(mySqlEx, "frmStockCodeAdmin FillCropUnitCombo SqlException", eErrorLevel.normal, "", False)

        Catch myEx As Exception
            ErrLog.WriteToErrLog(myEx, "frmStockCodeAdmin FillCropUnitCombo", eErrorLevel.normal, "", False)

        Finally

            Hourglass(False)

        End Try

    End Sub

    ''' <summary>
    ''' Returns the distinct groups as a pipe list with a leading pipe, e.g. groups A and B give
    ''' "|A|B". In a C1FlexGrid ComboList the leading pipe lets the user type a value that is not in
    ''' the list. With no groups the result is "", which gives a plain text editor.
    ''' </summary>
    Private Function GetStockGroupCombo(ByVal lngStockTypeID As Long) As String

        ' Purpose   :   Build a combo list for the stock group.
        ' Inputs    :   Stock Type ID.
        ' Returns   :   String.

        ' Local Variable Declarations.

        Dim strGroups As String = ""
        Dim cmdGroups As SqlCommand
        Dim mySqlReader As SqlDataReader

        Try

            Hourglass(True)

            ' Retrieve from the database the list of codes.

            SQL = "SELECT DISTINCT StockCodeGroup FROM PM_StockCode " & _
                  "WHERE (StockTypeID = " & lngStockTypeID & " AND StockCodeGroup IS NOT NULL) ORDER BY StockCodeGroup"
            cmdGroups = New SqlCommand(SQL, PMdb.cnn)
            mySqlReader = cmdGroups.ExecuteReader

            While mySqlReader.Read
                strGroups = strGroups & "|" & mySqlReader("StockCodeGroup")
            End While
            mySqlReader.Close()

            ' Release hourglass.

			Hourglass(False)

		Catch mySqlEx As SqlException
			Hourglass(False)
			ErrLog.WriteToErrLog(mySqlEx, "frmStockCodeAdmin GetStockGroupCombo SqlException", eErrorLevel.normal, "", False)

		Catch myEx As Exception
			Hourglass(False)
			ErrLog.WriteToErrLog(myEx, "frmStockCodeAdmin GetStockGroupCombo", eErrorLevel.normal, "", False)

		End Try

        Return strGroups

    End Function

    ''' <summary>
    ''' If lngRMID is zero, the grid is cleared and left with no rows. The query still runs but
    ''' nothing is added.
    ''' </summary>
    Private Sub FillRawCropGrid()

        ' Purpose   :   Fill Stock Crop grid with the information for the current stock code.
        ' Inputs    :   None
        ' Returns   :   Nothing.

        ' Local Variable Declarations.

        Dim mySqlReader As SqlDataReader = Nothing
        Dim mySqlCommand As SqlCommand
        Dim intCount As Integer
        Dim myRow As Row
        Dim mySqlEx As SqlException
        Dim myEx As Exception

        Try

            Hourglass(True)

            ' Formulate the SQL statement for the Crops grid.

            SQL = "SELECT StockCodeCropID, CropCode, VarietyID, DefaultCrop, QAGreenGuidance, QAAmberGuidance, " & _
                  "QARedGuidance, Hide " & _
                  "FROM PM_StockCodeCrops " & _
                  "WHERE (RecordStatus < 201 AND StockCodeID = " & lngRMID & ")"

            ' Create the command object and data reader.

            mySqlCommand = New SqlCommand(SQL, PMdb.cnn)
            mySqlReader = mySqlCommand.ExecuteReader()

            ' Set up the grid.

            With flexCrops

                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = mySqlReader.FieldCount

                ' First only if the Stock code has been saved do we add anything.

                If lngRMID > 0 Then
                    ' Add the header row.
                    myRow = .Rows.Add
                    For intCount = 0 To mySqlReader.FieldCount - 1
                        myRow.Item(intCount) = myCaptions.ReadDBCaption(mySqlReader.GetName(intCount))
                        .Cols(intCount).Name = mySqlReader.GetName(intCount)
                        .Cols(intCount).UserData = mySqlReader.GetName(intCount)

                        ' Format columns.

                        Select Case .Cols(intCount).UserData.ToString
                            Case "CropCode"
                                .Cols(intCount).DataMap = cboCrop
                            Case "VarietyID"
                                .Cols(intCount).DataMap = cboVariety
                            Case "DefaultCrop", "Hide"
                                .Cols(intCount).DataType = GetType(Boolean)
                        End Select

                    Next intCount

                    ' Set grid properties.

                    .Rows.Fixed = 1
                    .Cols(0).Visible = False

                    ' Add data.

                    If mySqlReader.HasRows Then
                        While mySqlReader.Read
                            myRow = .Rows.Add
                            For intCount = 0 To mySqlReader.FieldCount - 1
                                myRow.Item(intCount) = mySqlReader(intCount)
                            Next intCount
                        End While
                    End If

                    ' If an addition is allowed, add a blank row at the end of the grid

                    If blnScreenAdd Then myRow = .Rows.Add

                    ' Fit all of the columns in the grid.

                    .AutoSizeCols()

                End If

            End With

        Catch mySqlEx
            ErrLog.WriteToErrLog(mySqlEx, "frmStockCodeAdmin FillRawCropGrid SqlException", eErrorLevel.warning, "", False)

        Catch myEx
            ErrLog.WriteToErrLog(myEx, "frmStockCodeAdmin FillRawCropGrid", eErrorLevel.normal, "", False)

        Finally

            If mySqlReader IsNot Nothing Then
                If mySqlReader.IsClosed = False Then
                    mySqlReader.Close()
                End If
            End If

            ' Finally release the mouse pointer.
            flexCrops.Redraw = True
            Hourglass(False)

        End Try

    End Sub

    ''' <summary>
    ''' Row 0 is the header. Selecting the blank add row gives an ID of zero, which empties the
    ''' crops grid.
    ''' </summary>
    Private Sub flexRaw_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexRaw.SelChange

        ' Purpose   :   Refill the grids to display information as a result of the row selected.
        ' Inputs    :   Containing form.
        ' Returns   :   Nothing.

        If flexRaw.Row > 0 And flexRaw.Col > 0 Then
            ' Select the individually appropriate data here.
            lngRMID = CLng(SystemFunctions.NullToZero(flexRaw(flexRaw.Row, 0), 0))
            FillRawCropGrid()

        End If

    End Sub

#End Region

End Class

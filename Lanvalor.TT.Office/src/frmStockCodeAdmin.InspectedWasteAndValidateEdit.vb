' Handles edits in the inspected and waste stock code grids, plus validation shared by several
' stock code grids and the crop list. Each AfterEdit handler writes to PM_StockCode at once. A row
' whose column 0 holds a positive StockCodeID gets a one-column update. A row without one is
' inserted once its required cells are filled, and a blank row is then added for the next entry.
' FillWasteGrid sets each column's UserData to its database field name, which AfterEdit uses as
' the field to write, while the ValidateEdit handlers run first and cancel edits that fail their
' checks.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemClasses
Imports C1.Win.C1FlexGrid

Partial Public Class frmStockCodeAdmin
    Inherits System.Windows.Forms.Form


#Region " Inspected Grid Events "

    Private Sub flexInspected_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexInspected.AfterEdit

        Try

            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = flexInspected

            ' Resizes the edited column so the new value fits.
            flex.AutoSizeCol(e.Col)

            ' A zero lookup id is stored as DBNull, so the update or insert built below writes
            ' NULL rather than 0.
            If NullToZero(flex.Item(e.Row, "ParentStockCodeID"), 0) = 0 Then flex.Item(e.Row, "ParentStockCodeID") = DBNull.Value
            If NullToZero(flex.Item(e.Row, "DefaultUnitID"), 0) = 0 Then flex.Item(e.Row, "DefaultUnitID") = DBNull.Value
            If NullToZero(flex.Item(e.Row, "UnitStockCodeID"), 0) = 0 Then flex.Item(e.Row, "UnitStockCodeID") = DBNull.Value

            Dim cols As New clsColumnList("PM_StockCode")

            ' Column 0 is StockCodeID; a positive value means the row already exists in the table.
            If NullToZero(flex.Item(e.Row, 0), 0) > 0 Then

                ' Only the edited cell is written, under the field name held in the column's
                ' UserData.
                cols.AddFieldValue(flex.Cols(e.Col).UserData, flex.Item(e.Row, e.Col), False)
                SQL = cols.BuildUpdateCommand("StockCodeID = " & flex.Item(e.Row, 0), True)

                Dim cmdUpdate As New SqlClient.SqlCommand(SQL, PMdb.cnn)
                cmdUpdate.ExecuteNonQuery()

                ' After column 4 is saved, the StockCodeGroup list for stock type 2 is rebuilt so
                ' it reflects the saved value.
                If e.Col = 4 Then
                    flex.Cols("StockCodeGroup").ComboList = GetStockGroupCombo(2)
                End If

            Else

                ' Parent, stock code and description (columns 1 to 3) must all be filled before
                ' the row is inserted; until then edits stay in the grid only.
                If Not IsNull(flex.Item(e.Row, 1)) And Not IsNull(flex.Item(e.Row, 2)) And Not IsNull(flex.Item(e.Row, 3)) Then

                    ' Rows in this grid are always inserted with StockTypeID 2.
                    cols.AddFieldValue("StockTypeID", 2, False)
                    cols.AddFieldValue("ParentStockCodeID", flex.Item(e.Row, 1), False)
                    cols.AddFieldValue("StockCode", flex.Item(e.Row, 2), False)
                    cols.AddFieldValue("Description", flex.Item(e.Row, 3), False)

                    ' Every optional column that holds a value on the unsaved row, including
                    ' values typed earlier, is added to the insert.
                    For intCol As Integer = 4 To flex.Cols.Count - 1
                        If Not IsNull(flex.Item(e.Row, intCol)) Then
                            cols.AddFieldValue(flex.Cols(intCol).UserData, flex.Item(e.Row, intCol), False)
                        End If
                    Next

                    ' Storing the new id in column 0 sends later edits on this row down the update
                    ' branch.
                    flex.Item(e.Row, 0) = cols.ExecuteAppend(PMdb.cnn, "StockCodeID")
                    ' These defaults are set in the grid after the insert and are not part of it.
                    flex.Item(e.Row, "QAStatusID") = 1
                    flex.Item(e.Row, "ShowInProcurement") = True
                    flex.Item(e.Row, "ShowInProduction") = True
                    flex.Item(e.Row, "ShowInSales") = True
                    ' Adds a fresh blank row for the next new entry.
                    flex.Rows.Add()

                End If

            End If

        Catch ex As Exception
            ' The user is told, and the grid is filled again from the table so it does not show
            ' a value that was not saved.
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin flexInspected_AfterEdit", eErrorLevel.High, "", False)
            FillInspectedGrid()
        End Try

    End Sub

    ''' <summary>
    ''' Records this grid in flexCurrent, which the form shares between its grids.
    ''' </summary>
    Private Sub flexInspected_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexInspected.GotFocus

        flexCurrent = flexInspected

    End Sub

#End Region

#Region " Waste Grid Events "

    ''' <summary>
    ''' Rebuilds the waste grid from PM_StockCode rows with StockTypeID 99 and RecordStatus below
    ''' 201, with one header row of captions and the grid's columns taken from the reader.
    ''' </summary>
    Private Sub FillWasteGrid()

        Dim dr As SqlClient.SqlDataReader = Nothing

        Try

            Hourglass(True)

            SQL = "SELECT StockCodeID, StockCode, Description, StockCodeGroup, StockCodeSubGroup, StockCodeArea," & _
                    "DefaultUnitID, NonStock, Hide, RecordStatus FROM PM_StockCode WHERE (RecordStatus < 201 AND StockTypeID = 99) ORDER BY Description"
            Dim cmd As New SqlClient.SqlCommand(SQL, PMdb.cnn)
            dr = cmd.ExecuteReader

            With Me.flexWaste
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' Grid columns follow the SELECT order, which flexWaste_AfterEdit relies on: 1 is
                ' StockCode, 2 is Description, 3 is StockCodeGroup.
                .Cols.Count = dr.FieldCount
                Dim fRow As C1.Win.C1FlexGrid.Row = .Rows.Add
                For intCol As Integer = 0 To dr.FieldCount - 1
                    ' The first row holds each field's caption and becomes the fixed header below.
                    fRow(intCol) = myCaptions.ReadDBCaption(dr.GetName(intCol))
                    .Cols(intCol).Name = dr.GetName(intCol)
                    ' UserData carries the field name that the AfterEdit handler writes to.
                    .Cols(intCol).UserData = dr.GetName(intCol)
                    Select Case .Cols(intCol).UserData.ToString
                        Case "Hide" : .Cols(intCol).DataType = GetType(Boolean)
                        Case "NonStock" : .Cols(intCol).DataType = GetType(Boolean)
                        ' DefaultUnitID cells show their values through the cboCropUnit map.
                        Case "DefaultUnitID" : .Cols(intCol).DataMap = cboCropUnit
                    End Select
                Next

                .Rows.Fixed = 1
                .Cols(0).Visible = False
                ' The last column is RecordStatus, loaded but hidden.
                .Cols(.Cols.Count - 1).Visible = False
                ' Description is index 2, so Frozen becomes 3 and the code and description stay in
                ' view while scrolling.
                .Cols.Frozen = .Cols("Description").Index + 1

                If dr.HasRows Then
                    While dr.Read
                        fRow = .Rows.Add
                        For intCol As Integer = 0 To dr.FieldCount - 1
                            fRow.Item(intCol) = dr(intCol)
                        Next
                    End While
                End If

                ' The trailing blank row for new entries is added only when
                ' UserGlobals.blnScreenAdd is set.
                If UserGlobals.blnScreenAdd Then fRow = .Rows.Add()

                .AutoSizeCols()

            End With

        Catch ex As SqlClient.SqlException
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillWasteGrid SqlException", eErrorLevel.High, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillWasteGrid", eErrorLevel.High, "", False)
        Finally
            ' Finally runs after an error too, so the reader is closed and drawing and the cursor
            ' are restored in every case.
            If Not dr Is Nothing Then If Not dr.IsClosed Then dr.Close()
            flexWaste.Cols("StockCodeGroup").ComboList = GetStockGroupCombo(99)
            flexWaste.Redraw = True
            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Works like flexInspected_AfterEdit, but for waste rows with StockTypeID 99 and only
    ''' StockCode and Description required.
    ''' </summary>
    Private Sub flexWaste_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexWaste.AfterEdit

        Try

            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = flexWaste

            flex.AutoSizeCol(e.Col)

            ' DefaultUnitID is a lookup column. Zero is stored as
            ' NULL.
            If NullToZero(flex.Item(e.Row, "DefaultUnitID"), 0) = 0 Then flex.Item(e.Row, "DefaultUnitID") = DBNull.Value

            Dim cols As New clsColumnList("PM_StockCode")

            If NullToZero(flex.Item(e.Row, 0), 0) > 0 Then

                cols.AddFieldValue(flex.Cols(e.Col).UserData, flex.Item(e.Row, e.Col), False)
                SQL = cols.BuildUpdateCommand("StockCodeID = " & flex.Item(e.Row, 0), True)

                Dim cmdUpdate As New SqlClient.SqlCommand(SQL, PMdb.cnn)
                cmdUpdate.ExecuteNonQuery()

                ' Column 3 is StockCodeGroup, so its list is rebuilt after a group is saved.
                If e.Col = 3 Then
                    flex.Cols(e.Col).ComboList = GetStockGroupCombo(99)
                End If

            Else

                If Not IsNull(flex.Item(e.Row, 1)) And Not IsNull(flex.Item(e.Row, 2)) Then

                    cols.AddFieldValue("StockTypeID", 99, False)
                    cols.AddFieldValue("StockCode", flex.Item(e.Row, 1), False)
                    cols.AddFieldValue("Description", flex.Item(e.Row, 2), False)
                    ' NonStock is always inserted as True for waste rows.
                    cols.AddFieldValue("NonStock", True, False)

                    ' The edited cell is added first when it is not one of the required columns.
                    If e.Col > 2 Then
                        cols.AddFieldValue(flex.Cols(e.Col).UserData, flex.Item(e.Row, e.Col), False)
                    End If

                    ' Other columns already filled in on this row go into the insert too.
                    For intCol As Integer = 3 To flex.Cols.Count - 1
                        ' The edited column and NonStock are skipped because both were already
                        ' added above, so no field appears twice.
                        If intCol <> e.Col AndAlso flex.Cols(intCol).Name <> "NonStock" AndAlso Not IsNull(flex.Item(e.Row, intCol)) Then
                            cols.AddFieldValue(flex.Cols(intCol).UserData, flex.Item(e.Row, intCol), False)
                        End If
                    Next

                    ' The new id in column 0 makes later edits on this row updates.
                    flex.Item(e.Row, 0) = cols.ExecuteAppend(PMdb.cnn, "StockCodeID")
                    flex.Rows.Add()

                End If

            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin flexWaste_AfterEdit", eErrorLevel.High, "", False)
            ' Reloading drops any grid value that failed to save.
            FillWasteGrid()
        End Try

    End Sub

    Private Sub flexWaste_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexWaste.GotFocus

        flexCurrent = flexWaste

    End Sub

#End Region

#Region " Shared Grid Events "

    ''' <summary>
    ''' Runs before an edit is accepted in five stock code grids, not the waste grid; setting
    ''' e.Cancel keeps the editor open with the value rejected.
    ''' </summary>
    Private Sub flex_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexInspected.ValidateEdit, flexPackaging.ValidateEdit, flexRaw.ValidateEdit, flexVariety.ValidateEdit, flexFinal.ValidateEdit

        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = DirectCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        ' Holds the row's current stock code, or an empty string when the cell is Nothing.
        Dim StockCode As String = CType(IIf(flex.Item(flex.Row, "Stockcode") Is Nothing, "", flex.Item(flex.Row, "Stockcode")), String)
        Dim cmd As SqlClient.SqlCommand
        Dim Count As Integer
        Dim SQLString As String

        Select Case flex.Cols(e.Col).Name
            Case "StockCode", "Description"

                ' A blank or all-space code or description is rejected.
                If flex.Editor.Text.Trim = "" Then
                    MessageBox.Show(myCaptions.ReadCaption("MSG_0100"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    e.Cancel = True
                Else

                    ' The trimmed text is what the grid keeps.
                    flex.Editor.Text = flex.Editor.Text.Trim

                    If flex.Cols(e.Col).Name = "StockCode" Then
                        ' The new code replaces the old one so the final check below tests the
                        ' value being entered.
                        StockCode = flex.Editor.Text
                        SQLString = "SELECT StockCodeID FROM PM_StockCode WHERE (RecordStatus < 201)" & _
                            " AND (StockCode = @StockCode) AND (StockCodeID <> @StockCodeID)"
                    Else
                        SQLString = "SELECT StockCodeID FROM PM_StockCode WHERE (RecordStatus < 201)" & _
                        " AND (Description = @Description) AND (StockCodeID <> @StockCodeID)"
                    End If

                    cmd = New SqlClient.SqlCommand(SQLString, PMdb.cnn)
                    cmd.Parameters.AddWithValue("@" + flex.Cols(e.Col).Name, flex.Editor.Text)
                    ' An unsaved row passes 0, so a match on any other row counts as a duplicate.
                    cmd.Parameters.AddWithValue("@StockCodeID", NullToZero(flex.Item(flex.Row, 0), 0))
                    ' ExecuteScalar returns the first matching StockCodeID or nothing, so Count
                    ' holds an id, not a tally; any value above 0 means a clash.
                    Count = NullToZero(cmd.ExecuteScalar, 0)


                    If Count > 0 Then
                        MessageBox.Show(myCaptions.ReadCaption("MSG_0127"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        e.Cancel = True
                    End If

                End If

            Case "Hide"

                ' Only checking Hide is tested; clearing it is always allowed.
                If e.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Checked Then

                    ' Counts items of this stock code in batches that are still open, where both
                    ' batch and item have RecordStatus below 201.
                    SQLString = "SELECT COUNT(*) AS StockCount FROM PM_StockBatch INNER JOIN PM_StockBatchItems" & _
                        " ON PM_StockBatch.StockBatchID = PM_StockBatchItems.StockBatchID WHERE (PM_StockBatch.Closed = 0)" & _
                        " AND (PM_StockBatch.RecordStatus < 201) AND (PM_StockBatchItems.StockCodeID = @StockCodeID)" & _
                        " AND (PM_StockBatchItems.RecordStatus < 201)"

                    cmd = New SqlClient.SqlCommand(SQLString, PMdb.cnn)
                    cmd.Parameters.AddWithValue("@StockCodeID", NullToZero(flex.Item(flex.Row, 0), 0))
                    Dim intCount As Integer = NullToZero(cmd.ExecuteScalar, 0)

                    If intCount > 0 Then
                        MessageBox.Show(myCaptions.ReadCaption("MSG_0126"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        e.Cancel = True
                    End If

                End If

        End Select

        ' After any edit that passed, the row's stock code is checked for duplicates once more.
        ' For example, editing Description on a row whose code "A1" also belongs to another row
        ' cancels that edit.
        If Not e.Cancel And StockCode <> "" Then

            SQLString = "SELECT StockCodeID FROM PM_StockCode WHERE (RecordStatus < 201)" & _
                " AND (StockCode = @StockCode) AND (StockCodeID <> @StockCodeID)"
            cmd = New SqlClient.SqlCommand(SQLString, PMdb.cnn)
            cmd.Parameters.AddWithValue("@StockCode", StockCode)
            cmd.Parameters.AddWithValue("@StockCodeID", NullToZero(flex.Item(flex.Row, "StockCodeID"), 0))
            Count = NullToZero(cmd.ExecuteScalar, 0)

            If Count > 0 Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0127"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = True
            End If

        End If

    End Sub

#End Region

#Region " Crop List Events "

    ''' <summary>
    ''' For the VarietyID column, stores the id of the chosen combo item in the cell's UserData.
    ''' </summary>
    Private Sub flexCrops_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexCrops.ValidateEdit

        With flexCrops
            Select Case e.Col
                Case .Cols("VarietyID").Index
                    ' UserData is cleared first, so an editor with no selection leaves no stale id
                    ' behind.
                    .SetUserData(e.Row, e.Col, Nothing)
                    If TypeOf .Editor Is ComboBox Then
                        Dim cbo As ComboBox = DirectCast(.Editor, ComboBox)
                        If cbo.SelectedIndex <> -1 Then
                            Dim item As ComboBoxItem = DirectCast(cbo.SelectedItem, ComboBoxItem)
                            .SetUserData(e.Row, e.Col, item.ID)
                        End If
                    End If
            End Select
        End With

    End Sub

#End Region

End Class

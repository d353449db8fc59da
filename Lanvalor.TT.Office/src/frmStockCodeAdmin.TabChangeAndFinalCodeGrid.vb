' Loads lookup lists and editable C1FlexGrid grids for the tab that becomes selected on the stock
' code admin form, and writes grid edits straight back to the database. Each grid edit becomes a
' single-column UPDATE when column 0 holds a positive ID. Otherwise it becomes an INSERT once the
' key columns are filled, and the new ID is stored in column 0. The final stock code grid depends
' on its lookup dictionaries being filled before it is built, because they are attached as column
' DataMaps at that point. Selecting a final row passes its ID through lngFinalID to the mix grid
' below it.
Imports System.Collections.Specialized
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common

Partial Public Class frmStockCodeAdmin
    Inherits System.Windows.Forms.Form

#Region "Private Variables"

#End Region

#Region "Form Handling Code"

    Private Sub tbcStockCodes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbcStockCodes.SelectedIndexChanged
        ' The Case strings must match the designer tab names exactly; any other tab loads nothing.
        Select Case tbcStockCodes.SelectedTab.Name
            Case "tabVarieties"
                FillVarietyGrid()
            Case "tabInspected"
                FillInspectedGrid()
            Case "tabFinal"
                ' The combos are filled before FillFinalGrid because that method attaches them to
                ' columns as DataMaps while it builds the grid.
                FillCustomerCombo()
                FillFinalUnitCombo()
                FillStockCodeCombo()
                FillFinalGrid()
            Case "tabPackaging"
                FillPackTypeCombo()
                FillPackGrid()
            Case "tabWaste"
                FillWasteGrid()
        End Select

    End Sub

#End Region

#Region "Fill Combo Code"

    Private Sub FillCropCombo()
        Dim strSQL As String

        SystemFunctions.Hourglass(True)
        Try
            ' Without the CropWatch module the crop grid is hidden and no lookups are loaded; Exit
            ' Try still reaches the Hourglass reset after the block.
            If Not myModules.ModuleInstalled(eModule.CropWatch) Then
                flexCrops.Visible = False
                Exit Try
            End If
            strSQL = "SELECT CropCode, Crop FROM VW_CW_Crop WHERE (Hide=0) ORDER BY Crop"
            cboCrop = PMdb.FillGridCombo(strSQL, 0)

            strSQL = "SELECT VarietyID, Variety FROM VW_CW_Variety ORDER BY Variety"
            cboVariety = PMdb.FillGridCombo(strSQL, 0)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillCropCombo", eErrorLevel.ExceptionError)
        End Try
        SystemFunctions.Hourglass(False)
    End Sub

    Private Sub FillStockCodeUnitCombo()
        Dim strSQL As String
        Try
            ' Only stock type 10 rows are offered, showing DisplayText against StockCodeID.
            strSQL = "SELECT StockCodeID, DisplayText FROM VW_StockCode WHERE (StockTypeID = 10) ORDER BY Description, StockCode"
            cboUnitStockCode = PMdb.FillGridCombo(strSQL, 0)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillStockCodeUnitCombo", eErrorLevel.ExceptionError)
        End Try

    End Sub

#End Region

#Region "Variety Grid Code"

    Private Sub flexCrops_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexCrops.AfterEdit
        Dim cols As clsColumnList
        Dim cmd As SqlClient.SqlCommand

        Try
            With flexCrops
                .AutoSizeCol(e.Col, 2)
                cols = New clsColumnList("PM_StockCodeCrops")

                ' For the variety column, the cell keeps the ID from the cell's user data when it
                ' is numeric, otherwise it is cleared, so the ID rather than the shown text is
                ' saved.
                If e.Col = .Cols("VarietyID").Index Then
                    If IsNumeric(.GetUserData(e.Row, e.Col)) Then
                        .Item(e.Row, e.Col) = .GetUserData(e.Row, e.Col)
                    Else
                        .Item(e.Row, e.Col) = Nothing
                    End If
                End If

                ' Column 0 holds StockCodeCropID. A positive value updates only the edited field,
                ' named by the column's UserData. A new row is inserted only once column 1 has a
                ' crop code, and it is tied to lngRMID.
                If NullToZero(.Item(e.Row, 0), CSng(0)) > CSng(0) Then
                    cols.AddFieldValue(CStr(.Cols(e.Col).UserData), .Item(e.Row, e.Col))
                    SQL = cols.BuildUpdateCommand("StockCodeCropID = " & .Item(e.Row, 0), True)
                    cmd = New SqlClient.SqlCommand(SQL, PMdb.cnn)
                    cmd.ExecuteNonQuery()
                Else
                    If Not IsNull(.Item(e.Row, 1)) Then
                        cols.AddFieldValue("StockCodeID", lngRMID)
                        cols.AddFieldValue("CropCode", .Item(e.Row, 1))
                        ' The guard stops column 1 from being added twice when the crop code
                        ' itself is the edit that triggers the insert.
                        If e.Col > 1 Then cols.AddFieldValue(CStr(.Cols(e.Col).UserData), .Item(e.Row, e.Col))
                        ' Storing the returned ID in column 0 turns later edits on this row into
                        ' updates; the extra blank row is for the next entry.
                        .Item(e.Row, 0) = cols.ExecuteAppend(PMdb.cnn, "StockCodeCropID")
                        .Rows.Add()
                    End If
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin flexCrops_AfterEdit", eErrorLevel.High)
            ' Reloading after a failure makes the grid show what is actually stored.
            FillRawCropGrid()
        End Try
    End Sub

#End Region

#Region "Final Stock Code Grid"

    Private Sub splFinal_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splFinal.SplitterMoved
        ' Keeps the mix grid directly under the splitter and stretches it to the bottom of the
        ' tab.
        flexFinalMix.Top = splFinal.Top + splFinal.Height
        flexFinalMix.Height = tabFinal.Height - flexFinalMix.Top
    End Sub

    Private Sub tabFinal_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabFinal.Resize
        ' The top grid takes three quarters of the tab; for example, a 400 pixel tab gives it 300
        ' pixels.
        flexFinal.Height = CInt(tabFinal.Height * CDbl(0.75))
        flexFinalMix.Top = splFinal.Top + splFinal.Height
        flexFinalMix.Height = tabFinal.Height - flexFinalMix.Top
        flexFinalMix.Width = tabFinal.Width
    End Sub

    Private Sub FillFinalUnitCombo()
        Dim cmd As SqlClient.SqlCommand
        Dim rdr As SqlClient.SqlDataReader = Nothing
        Dim cbo As ListDictionary

        Try
            SystemFunctions.Hourglass(True)
            SQL = "SELECT * FROM APP_Unit WHERE (UnitType = 5) ORDER BY UnitName"
            cmd = New SqlClient.SqlCommand(SQL, PMdb.cnn)
            rdr = cmd.ExecuteReader
            ' cbo refers to the same dictionary as cboFinalUnit, so clearing and refilling it
            ' updates any DataMap already pointing at it.
            cbo = cboFinalUnit
            cbo.Clear()
            ' Key 0 is the default entry; flexFinal_AfterEdit turns a 0 in DefaultUnitID into
            ' DBNull before saving.
            cbo.Add(0, myCaptions.ReadCaption(CStr(eCaptionList.Default)))
            Do While rdr.Read
                cbo.Add(rdr("UnitID"), rdr("UnitName"))
            Loop
        Catch ex As SqlClient.SqlException
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillFinalUnitCombo SqlException", eErrorLevel.ExceptionError)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillFinalUnitCombo", eErrorLevel.ExceptionError)
        Finally
            If Not rdr Is Nothing Then
                ' The reader is closed in Finally because the shared PMdb.cnn connection cannot
                ' run later commands while it stays open, unless multiple active result sets are
                ' allowed.
                If Not rdr.IsClosed Then rdr.Close()
            End If
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

    Private Sub FillFinalGrid()
        Dim rdr As SqlClient.SqlDataReader = Nothing
        Dim cmd As SqlClient.SqlCommand
        Dim cIndex As Integer
        Dim row As Row

        ' This runs first because it assigns cboUnitStockCode, which is attached to the
        ' UnitStockCodeID column below.
        FillStockCodeUnitCombo()

        Try
            SystemFunctions.Hourglass(True)
            ' The field order is relied on elsewhere: 0 is the hidden StockCodeID key, 1
            ' StockCode, 2 Description, 3 StockCodeGroup, and the last field, RecordStatus, is
            ' hidden. Only type 3 rows with RecordStatus below 201 are listed.
            SQL = "SELECT StockCodeID, StockCode, Description, StockCodeGroup, StockCodeSubGroup,StockCodeArea, CustomerID, Organic, DefaultUnitID, DefaultUseBy, " _
             & "DefaultWeight, UnitStockCodeID, QuantityPerUnit, QAStatusID, PackTime, Packout, PalletQuantity, ERPCode, ShowInProcurement, ShowInProduction, " _
             & "ShowInSales, Hide, RecordStatus FROM PM_StockCode " _
             & "WHERE (RecordStatus < 201 AND StockTypeID = 3) ORDER BY Description"
            cmd = New SqlClient.SqlCommand(SQL, PMdb.cnn)
            rdr = cmd.ExecuteReader
            With flexFinal
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = rdr.FieldCount
                ' The first row gets captions derived from the column names and becomes the single
                ' fixed header row further down.
                row = .Rows.Add()
                For cIndex = 0 To rdr.FieldCount - 1
                    row(cIndex) = myCaptions.ReadDBCaption(rdr.GetName(cIndex))
                    .Cols(cIndex).Name = rdr.GetName(cIndex)
                    ' UserData keeps the database field name, which the AfterEdit handlers use as
                    ' the column to write.
                    .Cols(cIndex).UserData = rdr.GetName(cIndex)
                    Select Case .Cols(cIndex).UserData.ToString()
                        Case "CustomerID"
                            .Cols(cIndex).DataMap = cboCustomer
                        Case "Organic", "Hide", "ShowInProcurement", "ShowInProduction", "ShowInSales"
                            .Cols(cIndex).DataType = GetType(Boolean)
                        Case "DefaultWeight", "PackTime", "PalletQuantity", "Packout", "UnitQuantity"
                            .Cols(cIndex).DataType = GetType(Single)
                        Case "DefaultUnitID"
                            .Cols(cIndex).DataMap = cboFinalUnit
                        Case "UnitStockCodeID"
                            .Cols(cIndex).DataMap = cboUnitStockCode
                        Case "QAStatusID"
                            .Cols(cIndex).DataMap = cboQAStatus
                    End Select
                Next
                .Rows.Fixed = 1
                .Cols(0).Visible = False
                .Cols(.Cols.Count - 1).Visible = False
                ' Freezes every column up to and including Description; with Description at index
                ' 2, Frozen is 3.
                .Cols.Frozen = .Cols("Description").Index + 1
                If rdr.HasRows Then
                    Do While rdr.Read
                        row = .Rows.Add()
                        For cIndex = 0 To rdr.FieldCount - 1
                            row(cIndex) = rdr(cIndex)
                        Next cIndex
                    Loop
                End If
                ' An empty row for a new entry is added only when the user may add records.
                If UserGlobals.blnScreenAdd Then row = .Rows.Add()
                .AutoSizeCols()
            End With
        Catch ex As SqlClient.SqlException
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillFinalGrid SqlException", eErrorLevel.Warning)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillFinalGrid", eErrorLevel.ExceptionError)
        Finally
            If Not rdr Is Nothing Then
                If Not rdr.IsClosed Then rdr.Close()
            End If
            With flexFinal
                .Redraw = True
                ' The group list is set only when the grid has more than two columns, so it is
                ' skipped when the grid was not built out.
                If .Cols.Count > 2 Then .Cols("StockCodeGroup").ComboList = GetStockGroupCombo(3)
            End With
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

    Private Sub flexFinal_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexFinal.SelChange
        ' This skips the header row and the hidden ID column; a new blank row yields lngFinalID 0.
        If flexFinal.Row > 0 And flexFinal.Col > 0 Then
            lngFinalID = NullToZero(flexFinal.Item(flexFinal.Row, 0), CSng(0))
            FillFinalMixGrid()
        End If
    End Sub

    Private Sub flexFinal_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexFinal.AfterEdit
        Dim cols As clsColumnList
        Dim cmd As SqlClient.SqlCommand

        Try
            With flexFinal
                .AutoSizeCol(e.Col, 2)
                ' A 0 from a lookup, such as the default unit entry, is stored as DBNull so these
                ' ID fields are saved as null rather than 0.
                If NullToZero(.Item(e.Row, "CustomerID"), CSng(0)) = CSng(0) Then .Item(e.Row, "CustomerID") = System.DBNull.Value
                If NullToZero(.Item(e.Row, "DefaultUnitID"), CSng(0)) = CSng(0) Then .Item(e.Row, "DefaultUnitID") = System.DBNull.Value
                If NullToZero(.Item(e.Row, "UnitStockCodeID"), CSng(0)) = CSng(0) Then .Item(e.Row, "UnitStockCodeID") = System.DBNull.Value
                cols = New clsColumnList("PM_StockCode")
                If NullToZero(.Item(e.Row, 0), CSng(0)) > CSng(0) Then
                    cols.AddFieldValue(CStr(.Cols(e.Col).UserData), .Item(e.Row, e.Col))
                    SQL = cols.BuildUpdateCommand("StockCodeID = " & .Item(e.Row, 0), True)
                    cmd = New SqlClient.SqlCommand(SQL, PMdb.cnn)
                    cmd.ExecuteNonQuery()
                    ' After StockCodeGroup (column 3) changes, its list is rebuilt so a newly
                    ' typed group appears as a choice.
                    If e.Col = 3 Then .Cols(3).ComboList = GetStockGroupCombo(3)
                Else
                    ' A row is inserted only when both StockCode and Description are present. For
                    ' example, typing a description first saves nothing until a stock code is
                    ' entered. StockTypeID 3 matches the filter used by FillFinalGrid.
                    If Not IsNull(.Item(e.Row, 1)) And Not IsNull(.Item(e.Row, 2)) Then
                        cols.AddFieldValue("StockTypeID", 3)
                        cols.AddFieldValue("StockCode", .Item(e.Row, 1))
                        cols.AddFieldValue("Description", .Item(e.Row, 2))
                        ' Columns 1 and 2 are already added above, so the edited column is added
                        ' only when it lies beyond them.
                        If e.Col > 2 Then cols.AddFieldValue(CStr(.Cols(e.Col).UserData), .Item(e.Row, e.Col))
                        ' Other columns already filled in on this row go into the insert too.
                        For intCol As Integer = 3 To .Cols.Count - 1
                            If intCol <> e.Col AndAlso Not IsNull(.Item(e.Row, intCol)) Then cols.AddFieldValue(CStr(.Cols(intCol).UserData), .Item(e.Row, intCol))
                        Next
                        ' The new StockCodeID goes into column 0, so later edits on this row
                        ' become updates.
                        .Item(e.Row, 0) = cols.ExecuteAppend(PMdb.cnn, "StockCodeID")
                        .Item(e.Row, "ShowInProcurement") = True
                        .Item(e.Row, "ShowInProduction") = True
                        .Item(e.Row, "ShowInSales") = True
                        .Rows.Add()
                    End If
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin flexFinal_AfterEdit", eErrorLevel.High)
            ' On any failure the grid is rebuilt from the database, discarding values that were
            ' not saved.
            FillFinalGrid()
        End Try
    End Sub

#End Region

End Class

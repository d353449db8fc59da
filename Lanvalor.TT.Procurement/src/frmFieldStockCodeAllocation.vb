' Lets the user pick a crop, and optionally a supplier and variety, then tick field croppings in a
' grid and assign the chosen stock code to them. Choosing a crop refills the variety and stock
' code lists and then the grid. Changing the supplier or variety refills only the grid, and all
' three paths go through FillSelectCropsGrid. Allocation first writes the ticked rows into
' TEMP_Selected under the current user. It then runs a stored procedure with the stock code and
' user, and reloads the grid to show the result.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.clsColumnList

Public Class frmFieldStockCodeAllocation
    ''' <summary>
    ''' Set while the crop handler refills the variety and stock code lists, so the variety change
    ''' event does not query the grid part-way through; the grid is filled once at the end.
    ''' </summary>
    Private blnRefilling As Boolean = False

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Form Events "

    Private Sub frmFieldStockCodeAllocation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            InitialiseModule()

            FillSupplierCombo(cboSupplier, True, 1)

            Dim strSQL As String = "SELECT DISTINCT CropCode, Crop FROM VW_StockCodeCrops ORDER BY Crop"
            FillComboSQL(cboCrop, strSQL, False, 0)

            FormatGrid(flexSelect, False, False, True)
            flexSelect.AllowEditing = True
            ' Allocation is only possible when blnScreenEdit is set; the grid ticks stay editable
            ' either way.
            btnAllocate.Enabled = blnScreenEdit

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmFieldStockCodeAllocation_Load", eErrorLevel.ErrMessage, "", False)
        End Try
    End Sub

#End Region

#Region "Button events"
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub cboCrop_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboCrop.SelectedIndexChanged
        Try
            ' Must be set before the variety list refills, because that refill raises
            ' cboVariety_SelectedIndexChanged.
            blnRefilling = True
            Dim strSQL As String = "SELECT DISTINCT Variety FROM VW_CW_FieldCropping WHERE (CropCode = " & cboCrop.ID & ") ORDER BY Variety"
            FillComboSQL(cboVariety, strSQL, True, 0)

            strSQL = "SELECT DISTINCT StockCodeID, DisplayText FROM VW_StockCodeCrops WHERE (CropCode = " & cboCrop.ID & ") ORDER BY DisplayText"
            FillComboSQL(cboStockCode, strSQL, False, 0)

            ' With only one stock code for the crop, it is selected for the user.
            If cboStockCode.Items.Count = 1 Then cboStockCode.SelectedIndex = 0
            blnRefilling = False

            FillSelectCropsGrid()

        Catch ex As Exception
            ' Cleared here too, otherwise one failed refill would stop every later grid reload.
            blnRefilling = False
            ErrLog.WriteToErrLog(ex, "frmFieldStockCodeAllocation cboCrop_SelectedIndexChanged", eErrorLevel.ErrMessage, "", False)
        End Try
    End Sub

    Private Sub FillSelectCropsGrid()
        ' Skips the query while the combos are still being refilled.
        If blnRefilling Then Exit Sub
        Dim dr As SqlClient.SqlDataReader = Nothing
        Try

            Hourglass(True)

            ' The RIGHT OUTER JOIN keeps every field cropping, even one with no harvest
            ' assessment; such rows get null StockCode and Quantity. A cropping with several
            ' assessments appears once per distinct assessment row.
            Dim strSQL As String = "SELECT DISTINCT VW_CW_FieldCropping.PMFieldCroppingID, VW_CW_FarmInfo.SupplierName, VW_CW_Field.FieldName, VW_CW_FieldCropping.Crop" & _
                                ", VW_CW_FieldCropping.Split, VW_CW_FieldCropping.Variety, VW_CW_FieldCropping.CropBlock, VW_CW_FieldCropping.DrillDate" & _
                                ", VW_CW_FieldCropping.HarvestDate, VW_StockCode.DisplayText AS StockCode " & _
                                ", convert(decimal(18,2),VW_FieldHarvestAssessment.Quantity) AS Quantity " & _
                                "FROM VW_StockCode INNER JOIN VW_FieldHarvestAssessment ON VW_StockCode.StockCodeID = VW_FieldHarvestAssessment.StockCodeID RIGHT OUTER JOIN VW_CW_FarmInfo INNER JOIN VW_CW_Field ON VW_CW_FarmInfo.PMFarmerID = VW_CW_Field.PMFarmerID INNER JOIN VW_CW_FieldCropping ON VW_CW_Field.PMFieldID = VW_CW_FieldCropping.PMFieldID ON VW_FieldHarvestAssessment.PMFieldCroppingGUID = VW_CW_FieldCropping.PMFieldCroppingGUID"

            Dim strOrderBy As String = " ORDER BY VW_CW_FarmInfo.SupplierName, VW_CW_Field.FieldName, VW_CW_FieldCropping.HarvestDate DESC"
            Dim strWhere As String = ""
            ' Supplier index 0 means no supplier filter, while the crop filter is always applied.
            ' For example, with no supplier and a variety at index 2, this gives WHERE ((CropCode
            ' = n) AND (Variety = N'...') AND (harvest date test)).
            If cboSupplier.SelectedIndex > 0 Then strWhere = "(SupplierID = " & cboSupplier.ID & ")"
            If strWhere <> "" Then strWhere &= " AND "
            strWhere &= "(VW_CW_FieldCropping.CropCode = " & cboCrop.ID & ")"
            ' Single quotes in the variety text are doubled so they stay inside the SQL string
            ' literal.
            If cboVariety.SelectedIndex > 0 Then strWhere &= " AND (VW_CW_FieldCropping.Variety = N'" & Replace(cboVariety.Text, "'", "''") & "')"
            ' Keeps only croppings harvested within the last two months or with no harvest date
            ' yet.
            strWhere = " WHERE (" & strWhere & " AND (VW_CW_FieldCropping.HarvestDate > DATEADD(m,-2,GETDATE()) OR VW_CW_FieldCropping.HarvestDate IS NULL))"

            strSQL &= strWhere & strOrderBy

            dr = PMdb.OpenDataReader(strSQL)

            With Me.flexSelect
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' One extra column at index 0 holds the tick box; query column x is shown in grid
                ' column x + 1.
                .Cols.Count = dr.FieldCount + 1

                ' The first row holds the captions and becomes the fixed header row further down.
                Dim grdRow As C1.Win.C1FlexGrid.Row = .Rows.Add
                grdRow.Item(0) = myCaptions.ReadCaption(141)

                .Cols(0).DataType = GetType(Boolean)

                For x As Integer = 0 To dr.FieldCount - 1
                    Dim intCol As Integer = x + 1
                    .Cols(intCol).Name = dr.GetName(x)
                    grdRow.Item(intCol) = myCaptions.ReadDBCaption(dr.GetName(x))
                    ' The ID column is hidden but still read by name when allocating. Supplier and
                    ' variety are hidden when a single one is chosen, because every row would show
                    ' the same value.
                    Select Case dr.GetName(x)
                        Case "PMFieldCroppingID"
                            .Cols(intCol).Visible = False
                        Case "SupplierName"
                            If cboSupplier.SelectedIndex > 0 Then
                                .Cols(intCol).Visible = False
                            Else
                                .Cols(intCol).Visible = True
                            End If
                        Case "Variety"
                            If cboVariety.SelectedIndex > 0 Then
                                .Cols(intCol).Visible = False
                            Else
                                .Cols(intCol).Visible = True
                            End If
                    End Select
                Next

                .Rows.Fixed = 1
                If dr.HasRows Then
                    Do While dr.Read
                        grdRow = .Rows.Add
                        ' Each data row starts unticked.
                        grdRow.Item(0) = False
                        For intCol As Integer = 0 To dr.FieldCount - 1
                            grdRow.Item(intCol + 1) = dr.Item(intCol)
                        Next
                    Loop
                End If
                .AutoSizeCols()
                .TopRow = 1
            End With
            dr.Close()
        Catch ex As SqlClient.SqlException
            ErrLog.WriteToErrLog(ex, "frmFieldStockCodeAllocation FillSelectCropsGrid SqlException", eErrorLevel.ErrMessage, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmFieldStockCodeAllocation FillSelectCropsGrid", eErrorLevel.ErrMessage, "", False)
        Finally
            ' Closes the reader if an exception came before the normal close, and always restores
            ' drawing and the cursor.
            If Not dr Is Nothing AndAlso Not dr.IsClosed Then dr.Close()
            flexSelect.Redraw = True
            Hourglass(False)
        End Try

    End Sub

    Private Sub cboVariety_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboVariety.SelectedIndexChanged
        FillSelectCropsGrid()
    End Sub

    Private Sub cboSupplier_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboSupplier.SelectedIndexChanged
        FillSelectCropsGrid()
    End Sub

    Private Sub flexSelect_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexSelect.BeforeEdit
        ' Only the tick column can be edited; all data columns are read-only.
        If e.Col <> 0 Then
            e.Cancel = True
        Else
            e.Cancel = False
        End If

    End Sub

    Private Sub btnAllocate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAllocate.Click
        Try
            ' A stock code must be chosen before anything is written.
            If cboStockCode.ID <= 0 Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0022"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                cboStockCode.Focus()
                Exit Sub
            End If

            Dim blnSome As Boolean = False
            ' Removes this user's earlier selection, so the procedure sees only the rows ticked
            ' now.
            Dim strSQL As String = "DELETE FROM TEMP_Selected WHERE (UserID = " & gUserID & ")"
            Dim cmdSQL As New SqlClient.SqlCommand(strSQL, PMdb.cnn)
            cmdSQL.ExecuteNonQuery()

            For Each objRow As C1.Win.C1FlexGrid.Row In flexSelect.Rows
                ' Row 0 is the caption row.
                If objRow.Index = 0 Then Continue For
                If objRow.Item(0) = True Then
                    Dim clsColumns As New Lanvalor.TT.Common.clsColumnList("TEMP_Selected")
                    clsColumns.AddFieldValue("UserID", gUserID, False)
                    ' Reads the hidden cropping ID column and the Split column by name, so both
                    ' must stay in the grid query.
                    clsColumns.AddFieldValue("SelectedID", objRow.Item("PMFieldCroppingID"), False)
                    clsColumns.AddFieldValue("SelectedText", objRow.Item("Split"), False)
                    ' blnSome is set only when an append reports more than zero.
                    If clsColumns.ExecuteAppend(PMdb.cnn, "SelectedID") > 0 Then blnSome = True
                End If
            Next

            If blnSome Then

                cmdSQL = New SqlClient.SqlCommand
                With cmdSQL
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    ' Works on the TEMP_Selected rows for @UserID with the chosen @StockCodeID.
                    .CommandText = "UP_AllocateFieldStockCodes"
                    .Parameters.AddWithValue("@StockCodeID", cboStockCode.ID)
                    .Parameters.AddWithValue("@UserID", gUserID)
                    .ExecuteNonQuery()
                End With
                ' Reloading shows the new stock codes and clears all ticks.
                FillSelectCropsGrid()

            Else
                ' Shown when no row was ticked or no append succeeded.
                MessageBox.Show(myCaptions.ReadCaption("MSG_0024"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmFieldStockCodeAllocation btnAllocate_Click", eErrorLevel.ErrMessage, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves three buttons, chosen by the sender's Name; btnClearAll falls to Case
    ''' Else and clears every tick.
    ''' </summary>
    Private Sub btnClearSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClearAll.Click, btnSelectAll.Click, btnSelectUnallocated.Click
        Try
            With flexSelect
                For Each objRow As C1.Win.C1FlexGrid.Row In .Rows
                    If objRow.Index > 0 Then
                        Select Case sender.name
                            Case "btnSelectAll"
                                objRow.Item(0) = True
                            Case "btnSelectUnallocated"
                                ' Ticks only rows whose StockCode is null, meaning the outer join
                                ' found no harvest assessment for them.
                                objRow.Item(0) = IsNull(objRow.Item("StockCode"))
                            Case Else
                                objRow.Item(0) = False
                        End Select
                    End If
                Next
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmFieldStockCodeAllocation btnClearSelect_Click", eErrorLevel.ErrMessage, "", False)
        End Try
    End Sub

#End Region
    

End Class

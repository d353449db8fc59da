' Records packaging stock issued out of a batch to a production job, supplier, customer or harvest
' crew, and lists recent outgoing packaging movements in a grid. The Load handler fills the
' location and stock code combos and the grid. Picking a stock code refills the batch combo, and
' checking a destination radio button refills the shared cboRadio with matching destinations.
' Accepting validates the inputs, writes a negative-quantity movement against the stock item for
' the chosen stock code and batch, and closes the batch once its summed quantity reaches zero or
' below. It then refreshes the grid, which is filtered by the dtpFrom to dtpTo range and lets the
' Delete key mark a movement as deleted.
Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common


''' <summary>
''' cboRadio is shared by all four destination types and holds whichever list the radio handler last
''' loaded, so its ID means a job, supplier, customer or crew depending on the checked button.
''' </summary>
Public Class frmPackagingIssued

    ''' <summary>
    ''' Restores the entry defaults: the location from the IntakeLocationID option, quantity "0",
    ''' production job as destination and today's date. Errors are shown in a message box rather
    ''' than raised.
    ''' </summary>
    Private Sub ClearAll()
        On Error GoTo ERROR_HANDLER

        SelectComboItem(cboLocation, mySettings.OptionValue("IntakeLocationID"), True)
        ' Clearing the stock code selection can raise cboStockCode_SelectedIndexChanged, which
        ' reloads the batch combo for the now empty selection.
        cboRadio.SelectedIndex = -1
        cboStockCode.SelectedIndex = -1
        cboBatch.SelectedIndex = -1
        txtQuantity.Text = "0"
        ' Raises rdo_CheckedChanged only when the button changes state, and that handler is what
        ' reloads cboRadio with production jobs.
        rdoProductionJob.Checked = True
        dtpIssueDate.Value = Date.Today()
        txtComments.Text = ""
        txtMovementRef.Text = ""

        Exit Sub


ERROR_HANDLER:
        MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' Validate data as appropriate and then Issue a package using the input values
    ''' </summary>
    ''' <remarks></remarks>

    Private Sub AcceptPackage()

        Dim myStock As clsStockItem
        Dim counter As Integer
        Dim myBatch As clsStockBatch
        Dim myBatchP As clsStockBatch
        Dim myBatchS As clsStockBatch
        Dim updCmd As SqlCommand

        Try

            ' ValidateData shows its own message, so the method returns without saying more.
            If ValidateData() = False Then Exit Sub

            ' The four branches differ only in the movement source passed to AddMovement, and the
            ' harvest crew branch alone prints no label. When the Stock Control module is missing,
            ' nothing is written, but the close-off check and success message below still run.
            If rdoProductionJob.Checked Then

                If myModules.ModuleInstalled(eModule.Stock_Control) Then

                    myBatchP = New clsStockBatch

                    ' The batch is looked up by the combo's text. When no batch matches it, no
                    ' movement is written, yet the label is still printed and the success message
                    ' still shown.
                    If myBatchP.BatchExists(cboBatch.Text) Then

                        ' An existing stock item for this code and batch is reused through the
                        ' view lookup. Otherwise a new one is built for the batch and code with a
                        ' starting quantity of 0.
                        If myBatchP.ItemExists(cboStockCode.ID) Then
                            myStock = New clsStockItem(PMdb.DLookup("StockItemID", "VW_StockItems", "StockCodeID = " & cboStockCode.ID & " AND StockBatchID = " & myBatchP.StockBatchID))
                        Else
                            myStock = New clsStockItem(myBatchP.StockBatchID, cboStockCode.ID, 0)
                        End If

                        ' The issue is stored as a negative quantity by negating the entered
                        ' value, so "25" becomes "-25". The quantity has already
                        ' passed ValidateData, so it is never 0 here.
                        myStock.Quantity = (-Val(txtQuantity.Text)).ToString()
                        ' The movement links to the destination ID from cboRadio and carries the
                        ' free-text reference and comments with the chosen issue date.
                        myStock.AddMovement(eMovementSource.ToProductionJob, cboRadio.ID, dtpIssueDate.Value, txtMovementRef.Text, txtComments.Text)

                    End If

                    ' Printed once the branch is taken, whether or not the batch was found.
                    myBatchP.PrintLabel(0, True)

                End If

            ElseIf rdoSupplier.Checked Then

                If myModules.ModuleInstalled(eModule.Stock_Control) Then

                    myBatchS = New clsStockBatch

                    If myBatchS.BatchExists(cboBatch.Text) Then

                        If myBatchS.ItemExists(cboStockCode.ID) Then
                            myStock = New clsStockItem(PMdb.DLookup("StockItemID", "VW_StockItems", "StockCodeID = " & cboStockCode.ID & " AND StockBatchID = " & myBatchS.StockBatchID))
                        Else
                            myStock = New clsStockItem(myBatchS.StockBatchID, cboStockCode.ID, 0)
                        End If

                        myStock.Quantity = (-Val(txtQuantity.Text)).ToString()
                        myStock.AddMovement(eMovementSource.ToSupplier, cboRadio.ID, dtpIssueDate.Value, txtMovementRef.Text, txtComments.Text)

                    End If

                    myBatchS.PrintLabel(0, True)

                End If

            ElseIf rdoCustomer.Checked Then

                If myModules.ModuleInstalled(eModule.Stock_Control) Then

                    Dim myBatchC As New clsStockBatch

                    If myBatchC.BatchExists(cboBatch.Text) Then
                        If myBatchC.ItemExists(cboStockCode.ID) Then
                            myStock = New clsStockItem(PMdb.DLookup("StockItemID", "VW_StockItems", "StockCodeID = " & cboStockCode.ID & " AND StockBatchID = " & myBatchC.StockBatchID))
                        Else
                            myStock = New clsStockItem(myBatchC.StockBatchID, cboStockCode.ID, 0)
                        End If

                        myStock.Quantity = (-Val(txtQuantity.Text)).ToString()
                        myStock.AddMovement(eMovementSource.ToCustomer, cboRadio.ID, dtpIssueDate.Value, txtMovementRef.Text, txtComments.Text)
                    End If

                    myBatchC.PrintLabel(0, True)

                End If

            ElseIf rdoHarvestCrew.Checked Then

                If myModules.ModuleInstalled(eModule.Stock_Control) Then

                    myBatch = New clsStockBatch

                    If myBatch.BatchExists(cboBatch.Text) Then

                        If myBatch.ItemExists(cboStockCode.ID) Then
                            myStock = New clsStockItem(PMdb.DLookup("StockItemID", "VW_StockItems", "StockCodeID = " & cboStockCode.ID & " AND StockBatchID = " & myBatch.StockBatchID))
                        Else
                            myStock = New clsStockItem(myBatch.StockBatchID, cboStockCode.ID, 0)
                        End If

                        myStock.Quantity = (-Val(txtQuantity.Text)).ToString()
                        myStock.AddMovement(eMovementSource.ToHarvestCrew, cboRadio.ID, dtpIssueDate.Value, txtMovementRef.Text, txtComments.Text)

                    End If
                End If
            End If

            ' Close Off Batch If Appropriate

            counter = Integer.Parse(PMdb.DLookup("sum(quantity)", "VW_PackagingStockView", "StockItemID IN (SELECT StockItemID FROM VW_StockItems WHERE StockBatchID = " & cboBatch.ID & ")"))

            ' The sum covers every movement of every stock item in the selected batch.
            ' Issues are stored as negatives, so receiving 100 and then issuing 60 and 40 gives 0.
            ' At 0 or below the batch counts as empty and is closed, stamped with the server's
            ' date.
            If counter <= 0 Then

                Dim myBatchCheck As New clsStockBatch

                ' Closes the batch by the ID from cboBatch on the shared PMdb connection, while
                ' the movement above located its batch by the combo's text. The command is
                ' disposed straight after running.
                updCmd = New SqlCommand("UPDATE PM_StockBatch SET Closed = 1, DateClosed = Getdate() WHERE StockBatchID = " & cboBatch.ID, PMdb.cnn)
                updCmd.ExecuteNonQuery()
                updCmd.Dispose()

            End If

            ' Only quantity and comments are cleared, so the destination, stock code and batch
            ' stay selected for repeated issues. The grid is then reloaded to show the new
            ' movement.
            MessageBox.Show(myCaptions.ReadCaption("MSG_0085"), "Lanvalor T&T", MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtQuantity.Text = "0"
            txtComments.Text = ""

            FillFlexGrid()

        Catch ex As Exception

            ' Any failure in the lookups, the movement or the close-off lands here. Steps that ran
            ' before the failure are not undone by this method.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Lanvalor T&T")

        End Try

    End Sub

    ''' <summary>
    ''' Lists visible, non-deleted locations by name and then preselects the intake location. Errors
    ''' are ignored, which leaves the combo as it was.
    ''' </summary>
    Private Sub FillLocation()

        Try

            FillComboSQL(cboLocation, "SELECT LocationID, LocationName FROM PM_Location WHERE Hide = 0 AND RecordStatus <> " & CInt(eRecordStatus.Deleted) & " ORDER BY LocationName", False, 0)
            SelectComboItem(cboLocation, mySettings.OptionValue("IntakeLocationID"), True)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Fill the Stock Code combo with Components
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillStockCode()

        ' The batch combo depends on this selection through cboStockCode_SelectedIndexChanged.
        FillComboSQL(cboStockCode, "SELECT StockCodeID, DisplayText FROM VW_StockCode WHERE (StockTypeID = 10 OR StockTypeID = 11 OR StockTypeID = 12) ORDER BY DisplayText", False, 0)

    End Sub

    ''' <summary>
    ''' Each destination fill clears cboRadio first, because all four destination types share that
    ''' combo.
    ''' </summary>
    Private Sub FillSupplier()
        cboRadio.Items.Clear()

        FillSupplierCombo(cboRadio, False, 1)
    End Sub

    Private Sub FillCustomer()
        cboRadio.Items.Clear()

        FillCustomerCombo(cboRadio, False, False)
    End Sub

    Private Sub FillHarvestCrew()
        cboRadio.Items.Clear()

        ' Leaves out crews whose RecordStatus is 201, the value flexItems_KeyUp writes on delete.
        ' Only groups with GroupTypeID 1 are listed, each shown as its name followed by its code
        ' in brackets.
        FillComboSQL(cboRadio, "SELECT UserGroupID, (GroupName + ' (' + GroupCode + ')') AS GroupName FROM PM_UserGroup WHERE RecordStatus <> 201 AND GroupTypeID = 1 ORDER BY GroupName", False, 0)
    End Sub

    Private Sub FillProductionJob()
        cboRadio.Items.Clear()

        ' Production jobs are listed unfiltered and in the view's own order, each shown as JobRef
        ' followed by ProductionNo in brackets.
        FillComboSQL(cboRadio, "SELECT ProductionJobID, (JobRef + ' (' + ProductionNo + ')') AS JobRef FROM VW_ProductionJob", False, 0)
    End Sub

    Private Sub FillBatch()
        Dim strSQL As String

        ' DISTINCT keeps one entry per batch when the view returns several rows for the same batch
        ' and stock code.
        strSQL = "SELECT DISTINCT StockBatchID, Barcode FROM VW_StockItems WHERE BatchType = 2 AND StockCodeID = " & cboStockCode.ID

        FillComboSQL(cboBatch, strSQL, False, 0)

        ' A lone matching batch is picked automatically. With none or several, the selection stays
        ' empty and ValidateData flags it while the combo is enabled.
        If cboBatch.Items.Count = 1 Then cboBatch.SelectedIndex = 0

    End Sub

#Region " Form Events "

    ''' <summary>
    ''' The location and stock code lists are filled before ClearAll, so that ClearAll can select
    ''' the intake location.
    ''' </summary>
    Private Sub frmPackagingIssued_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillLocation()
        FillStockCode()
        ClearAll()

        FillFlexGrid()
        FormatGrid(flexItems, False, False, True)

        FillFlexGrid()

        ' Whether new issues can be accepted follows blnScreenAdd.
        btnAccept.Enabled = blnScreenAdd
        ' Sets the grid window to the last seven days up to today. Each assignment can raise its
        ' ValueChanged handler, which reloads the grid.
        dtpFrom.Value = Date.Today().AddDays(-7)
        dtpTo.Value = Date.Today()

        dtpIssueDate.Value = Date.Today()

    End Sub

    ''' <summary>
    ''' Validate all data fields in the current screen as appropriate
    ''' </summary>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Private Function ValidateData() As Boolean

        ' Runs every check instead of stopping at the first failure, so one message covers all
        ' problems. Focus ends on the last failing field, for example on the quantity when both
        ' the batch and the quantity fail.
        Dim errFound As Boolean = False

        If cboLocation.SelectedIndex < 0 Then
            errFound = True
            cboLocation.Focus()
        End If

        If cboRadio.SelectedIndex < 0 Then
            errFound = True
            cboRadio.Focus()
        End If

        If cboStockCode.SelectedIndex < 0 Then
            errFound = True
            cboStockCode.Focus()
        End If

        ' The batch is required only while its combo is enabled.
        If cboBatch.SelectedIndex < 0 And cboBatch.Enabled = True Then
            errFound = True
            cboBatch.Focus()
        End If

        ' Val reads only the leading number, so "abc" gives 0 and fails, while "12kg" gives 12 and
        ' passes.
        If Val(txtQuantity.Text) = 0 Then

            txtQuantity.Focus()
            errFound = True

        End If

        Try

        Catch ex As Exception

            MsgBox(myCaptions.ReadCaption("MSG_0083"), MsgBoxStyle.Exclamation, "Lanvalor T&T")
            errFound = True
            Exit Function

        End Try

        If errFound = True Then MsgBox(myCaptions.ReadCaption("MSG_0083"), MsgBoxStyle.Exclamation, "Lanvalor T&T")

        ' True means every check passed.
        Return Not (errFound)

    End Function

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click

        Me.AcceptPackage()

    End Sub

    ''' <summary>
    ''' A blank entry becomes "0", and anything Integer.Parse rejects, such as "2.5" or "abc", is
    ''' reset to "0", which ValidateData then refuses.
    ''' </summary>
    Private Sub txtQuantity_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtQuantity.Leave
        Dim myValue As Integer

        If txtQuantity.Text = "" Then txtQuantity.Text = "0"

        Try
            myValue = Integer.Parse(txtQuantity.Text)
        Catch ex As Exception
            txtQuantity.Text = "0"
        End Try

    End Sub

    ''' <summary>
    ''' Change control backcolor to indicate it has the focus
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ctrl_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboRadio.GotFocus, cboBatch.GotFocus, txtMovementRef.Enter, txtComments.Enter, txtQuantity.Enter, cboBatch.GotFocus, cboStockCode.GotFocus, cboLocation.GotFocus
        ' sender is used late-bound, so every control wired to this handler must expose BackColor.
        sender.BackColor = Color.Yellow
    End Sub

    ''' <summary>
    ''' Change control backcolor to indicate it lost the focus
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ctrl_Lost(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboRadio.LostFocus, cboBatch.LostFocus, txtMovementRef.LostFocus, txtComments.LostFocus, txtQuantity.Leave, cboBatch.LostFocus, cboStockCode.LostFocus, cboLocation.LostFocus
        sender.BackColor = Color.White
    End Sub

    Private Sub cboStockCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStockCode.SelectedIndexChanged
        Me.FillBatch()
    End Sub

    ''' <summary>
    ''' The destination list is chosen from the current Checked states rather than from sender, so
    ''' it matches whichever button is checked when the handler runs.
    ''' </summary>
    Private Sub rdo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoProductionJob.CheckedChanged, rdoSupplier.CheckedChanged, rdoHarvestCrew.CheckedChanged, rdoCustomer.CheckedChanged

        ' A reference typed for one destination type is dropped when the type changes.
        txtMovementRef.Text = ""

        rdoCustomer.ForeColor = Color.Black
        rdoHarvestCrew.ForeColor = Color.Black
        rdoSupplier.ForeColor = Color.Black
        rdoProductionJob.ForeColor = Color.Black
        sender.ForeColor = Color.Red

        If rdoCustomer.Checked = True Then
            Me.FillCustomer()
        ElseIf rdoSupplier.Checked = True Then
            Me.FillSupplier()
        ElseIf rdoProductionJob.Checked = True Then
            Me.FillProductionJob()
        ElseIf rdoHarvestCrew.Checked = True Then
            Me.FillHarvestCrew()
        End If

    End Sub

    ''' <summary>
    ''' Shows only outgoing movements whose barcode starts with PKC, newest first. EndOfDate makes
    ''' the range include the whole of the To day. abs() shows a stored issue of -25 as 25.
    ''' </summary>
    Private Sub FillFlexGrid()
        Dim cmd As SqlCommand
        Dim adp As SqlDataAdapter
        Dim strSQL As String
        Dim dt As DataTable

        strSQL = "SELECT " & _
        "StockMovementID, MovementDate AS [Issued Date], Barcode, " & _
        "DisplayText AS [Stock Code], " & _
        "abs(Quantity) AS Quantity, MovementText as Destination, MovementRef as Ref " & _
        "FROM VW_PackagingStockView " & _
        "WHERE MovementGroup = 'Out' AND Barcode LIKE 'PKC%' AND MovementDate BETWEEN  " & SQLDate(dtpFrom.Value, True) & " " & _
        " AND " & SQLDate(EndOfDate(dtpTo.Value), True) & " " & _
        " ORDER BY MovementDate DESC"

        cmd = New SqlCommand(strSQL, PMdb.cnn)
        cmd.CommandType = CommandType.Text

        adp = New SqlDataAdapter(cmd)
        dt = New DataTable

        adp.Fill(dt)

        flexItems.DataSource = dt
        ' Hidden rather than left out, because flexItems_KeyUp reads this ID from the selected
        ' row.
        flexItems.Cols("StockMovementID").Visible = False
        flexItems.Cols("Issued Date").Format = "dd-MM-yyyy hh:mm:ss"
        flexItems.Rows.Fixed = 1

    End Sub

    ''' <summary>
    ''' Mark the selected stock movement as deleted
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub flexItems_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexItems.KeyUp

        ' Only the Delete key acts, and only for users holding delete permission.
        If e.KeyCode <> Keys.Delete Then Exit Sub
        If HasPermission(ePermissionType.Delete, True) = False Then Exit Sub

        If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), "Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            Dim cmd As SqlCommand

            Try
                ' Soft-deletes the movement of the selected row by setting its RecordStatus to
                ' 201. The batch's closed state is not revisited afterwards.
                cmd = New SqlCommand("UPDATE PM_StockBatchMovements SET RecordStatus = 201 WHERE StockMovementId = " & flexItems.Rows(flexItems.RowSel)("StockMovementID").ToString, PMdb.cnn)
                cmd.CommandType = CommandType.Text
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Lanvalor T&T")
            End Try
        End If
        ' The grid reloads whether or not the user confirmed.
        Me.FillFlexGrid()

    End Sub

    ''' <summary>
    ''' Changing the start date refilters the grid straight away.
    ''' </summary>
    Private Sub dtpFrom_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFrom.ValueChanged
        FillFlexGrid()
    End Sub

    ''' <summary>
    ''' Changing the end date refilters the grid straight away.
    ''' </summary>
    Private Sub dtpTo_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpTo.ValueChanged
        FillFlexGrid()
    End Sub

    Private Sub cboRadio_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboRadio.SelectedIndexChanged

        ' A new destination invalidates any reference typed for the previous one.
        txtMovementRef.Text = ""

    End Sub

#End Region

End Class

' Lets the user browse completed dispatches by customer, view the items of one in a grid, print
' its dispatch note, or reopen it. Picking a customer refills the dispatch combo, and picking a
' dispatch rebuilds the grid from a stored procedure. Printing writes the chosen dispatch into a
' per-user temporary table, which both report procedures then read by user ID. Reopening clears
' the dispatch's Complete flag and re-runs the customer handler so the list is refreshed. All
' queries share the connection PMdb.cnn, and gUserID keys the temporary rows.
Imports Lanvalor.TT.Common
Imports System.Data.SqlClient

Public Class frmViewDispatch

    Private Sub frmViewDispatch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Hourglass(True)
            InitialiseModule()
            FormatGrid(flexDispatch, False, False, True)
            FillCustomerCombo(cboCustomer, False, False)
            ' The reopen button is enabled only when blnScreenEdit is true at the point it is
            ' read, after InitialiseModule has run.
            btnReOpen.Enabled = blnScreenEdit
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewDispatch_Load", eErrorLevel.Medium)
        Finally
            Hourglass(False)
        End Try
    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Together with the LostFocus handler, this paints the focused combo yellow and returns it to
    ''' the window colour when focus leaves.
    ''' </summary>
    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDispatch.GotFocus, cboCustomer.GotFocus
        Dim ctrl As Control = CType(sender, Control)
        ctrl.BackColor = Color.Yellow
    End Sub
    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDispatch.LostFocus, cboCustomer.LostFocus
        Dim ctrl As Control = CType(sender, Control)
        ctrl.BackColor = System.Drawing.SystemColors.Window
    End Sub
    Private Sub cboCustomer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCustomer.SelectedIndexChanged
        Try
            Dim sSQL As String
            Dim cmd As SqlClient.SqlCommand

            ' AND binds tighter than OR, so rows must be complete and match either CustomerID or
            ' DepotID. The one selected ID is compared against both columns, and the newest
            ' dispatches come first.
            sSQL = "SELECT DispatchID, DisplayAs FROM VW_Dispatch WHERE (Complete = 1) AND (CustomerID = @CustomerID) OR (Complete = 1) AND (DepotID = @CustomerID) ORDER BY DispatchDate DESC"
            cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
            cmd.Parameters.AddWithValue("@CustomerID", cboCustomer.ID)
            FillComboCmd(cboDispatch, cmd, False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewDispatch cboCustomer_SelectedIndexChanged", eErrorLevel.High)
        End Try
    End Sub
    Private Sub cboDispatch_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDispatch.SelectedIndexChanged
        ' When no dispatch is selected (an ID of zero or less), rows are cut back to one, keeping
        ' only the caption row.
        If cboDispatch.ID <= 0 Then
            If flexDispatch.Rows.Count > 1 Then
                flexDispatch.Rows.Count = 1
            End If
        Else
            Dim sdtr As SqlDataReader = Nothing
            Try
                Hourglass(True)

                Dim cmd As New SqlCommand
                With cmd
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "QRY_DispatchItems"
                    .Parameters.AddWithValue("@DispatchID", cboDispatch.ID)
                    ' The reader stays open while the grid is filled and is closed in Finally, so
                    ' the shared connection is free for later commands even if filling fails.
                    sdtr = .ExecuteReader
                End With

                With flexDispatch
                    ' Drawing is suspended during the rebuild, and Finally turns it back on
                    ' whether or not the rebuild succeeds.
                    .Redraw = False
                    .Clear()
                    ' The grid is reshaped to the result set, with one column per field, so a
                    ' procedure that returns different fields changes the layout without other
                    ' code changes.
                    .Rows.Count = 0
                    .Cols.Count = sdtr.FieldCount

                    Dim r As C1.Win.C1FlexGrid.Row
                    Dim iCol As Integer

                    ' Row 0 holds captions looked up from the field names. Naming each column
                    ' after its field lets the columns be addressed by field name.
                    r = .Rows.Add
                    For iCol = 0 To sdtr.FieldCount - 1
                        'Column captions:
                        r.Item(iCol) = myCaptions.ReadDBCaption(sdtr.GetName(iCol))
                        'Bind columns to recordset:
                        .Cols(iCol).Name = sdtr.GetName(iCol)
                    Next

                    .Rows.Fixed = 1

                    ' The first field returned by the procedure is loaded but not shown.
                    .Cols(0).Visible = False

                    If sdtr.HasRows Then
                        While sdtr.Read
                            r = .Rows.Add
                            For iCol = 0 To sdtr.FieldCount - 1
                                'Populate cells with values:
                                r.Item(iCol) = sdtr.Item(iCol)
                            Next
                        End While
                    End If

                    ' Every column is sized to fit its content, including the caption row, plus 2
                    ' extra.
                    .AutoSizeCols(0, .Cols.Count - 1, 2)
                End With

            Catch oSQLex As SqlClient.SqlException
                ErrLog.WriteToErrLog(oSQLex, "frmViewDispatch cboDispatch_SelectedIndexChanged SqlException", eErrorLevel.High)
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmViewDispatch cboDispatch_SelectedIndexChanged", eErrorLevel.Medium)
            Finally
                If Not sdtr Is Nothing Then
                    If Not sdtr.IsClosed Then sdtr.Close()
                End If
                flexDispatch.Redraw = True
                Hourglass(False)
            End Try
        End If
    End Sub
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            ' Printing needs a selected dispatch. Otherwise the user is warned and focus moves
            ' back to the dispatch combo.
            If cboDispatch.ID <= 0 Then
                MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, MyApp)
                cboDispatch.Focus()
                Exit Sub
            End If

            Dim cmdDelete As SqlCommand
            Dim sSQL As String

            ' The user's earlier rows are cleared first, so the report procedures, filtered only
            ' by user, see just this one dispatch.
            sSQL = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
            cmdDelete = New SqlCommand(sSQL, PMdb.cnn)
            cmdDelete.Parameters.AddWithValue("@UserID", gUserID)
            cmdDelete.ExecuteNonQuery()

            sSQL = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) " _
                   & "SELECT @SelectedID AS ID, @SelectedText AS Text, @UserID AS UserID"
            ' The command is reused, so @UserID stays bound from the delete, and only the two new
            ' parameters are added.
            cmdDelete.CommandText = sSQL
            cmdDelete.Parameters.AddWithValue("@SelectedID", cboDispatch.ID())
            ' An empty string is used when the combo's Text is Nothing.
            cmdDelete.Parameters.AddWithValue("@SelectedText", If(cboDispatch.Text, ""))
            cmdDelete.ExecuteNonQuery()

            Dim cmd As New SqlClient.SqlCommand
            With cmd
                .Connection = Lanvalor.TT.Common.SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_Dispatch"
                .Parameters.AddWithValue("@UserID", gUserID)
            End With

            ' The sub-report procedure is also keyed only by user, so it reads the same single
            ' temporary row as the main report.
            Dim cmdSub As New SqlClient.SqlCommand
            With cmdSub
                .Connection = Lanvalor.TT.Common.SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_Dispatch_Packaging"
                .Parameters.AddWithValue("@UserID", gUserID)
            End With

            Dim rpt As New Lanvalor.TT.Common.clsReports
            With rpt
                ' The definitions for the main report and its sub-report are loaded before
                ' viewing.
                .LoadReportFile("Lanvalor.TT.StockControl", "StockReports.xml")
                .ViewReport(cmd, "rptDispatchNote", Me, , "rptDispatchNoteSub", cmdSub)
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewDispatch btnPrint_Click", eErrorLevel.High)
        End Try
    End Sub
    Private Sub btnReOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReOpen.Click
        Try
            If cboDispatch.ID <= 0 Then
                MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, MyApp)
                cboDispatch.Focus()
                Exit Sub
            End If

            ' With Complete at 0, the dispatch no longer passes the Complete = 1 filter used to
            ' fill the dispatch combo.
            Dim sSQL As String = "UPDATE PM_Dispatch SET Complete = 0 WHERE (DispatchID = @DispatchID)"
            Dim cmd As New SqlCommand(sSQL, PMdb.cnn)
            cmd.Parameters.AddWithValue("@DispatchID", cboDispatch.ID)
            cmd.ExecuteNonQuery()

            MessageBox.Show(myCaptions.ReadCaption("MSG_0019"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)

            ' Calling the customer handler directly reloads the dispatch list for the same
            ' customer, so the reopened dispatch drops out of it.
            cboCustomer_SelectedIndexChanged(sender, e)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewDispatch btnReOpen_Click", eErrorLevel.High)
        End Try
    End Sub

End Class

' Lets the user pick a customer, then a depot, then a completed dispatch, and preview one of three
' dispatch reports for it. Choosing a customer fills the depot combo, and choosing a depot fills
' the dispatch combo, so the selections cascade through the two SelectedIndexChanged handlers.
' When the caller sets DispatchID above zero, each step of that cascade looks up and preselects
' the matching customer, depot and dispatch. Printing stores the chosen dispatch in TEMP_Selected
' for the current user, builds a stored-procedure command for the checked report type, and passes
' it to clsReports for display.
Imports Lanvalor.TT.Common
Imports RentaRio
Imports System.Data.SqlClient

Public Class frmPrintDispatch
    ''' <summary>
    ''' Must be set before the form loads to have any effect; zero leaves the combos unselected,
    ''' while a positive value drives preselection in Load and in both combo handlers.
    ''' </summary>
    Public DispatchID As Integer

    Private Sub frmPrintDispatch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            InitialiseModule()
            SystemFunctions.FillCustomerCombo(cboCustomer, True, False)

            If DispatchID > 0 Then
                ' Selecting the dispatch's own customer starts the cascade, so the customer
                ' handler can then preselect the dispatch's depot.
                Dim CustomerID As Integer = PMdb.DLookup("CustomerID", "VW_Dispatch", "DispatchID=" & DispatchID)
                SystemFunctions.SelectComboItem(cboCustomer, CustomerID, True)
            End If

            ' The QA report option appears only when the module is installed and the
            ' RPT_DispatchQA setting is not "0"; the print code reuses the same setting.
            If SystemGlobals.myModules.ModuleInstalled(eModule.QualityAssurance) = True Then
                If AppGlobals.myConfig.GetSetting(Common.clsConfig.eOptionID.RPT_DispatchQA) <> "0" Then
                    radDispatchQA.Visible = True
                End If
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "Dispatch.frmPrintDispatch_Load. DispatchID: " & DispatchID, Common.eErrorLevel.High, "", False)
        End Try


    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            ' Without a dispatch there is nothing to print, so this returns before TEMP_Selected
            ' is touched.
            If cboDispatch.SelectedIndex = -1 Then
                MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, MyApp)
                cboDispatch.Focus()
                Exit Sub
            End If

            ' setup temp data 
            Dim sql As String = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
            ' Removes this user's earlier selections, so only the single row inserted next is
            ' keyed to @UserID; RPT_Dispatch and RPT_Dispatch_Packaging receive only @UserID, not
            ' the dispatch ID.
            Dim cmd As New SqlCommand(sql, PMdb.cnn)
            cmd.Parameters.AddWithValue("@UserID", gUserID)
            cmd.ExecuteNonQuery()

            sql = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) " & _
            "SELECT @SelectedID AS ID, @SelectedText AS Text, @UserID AS UserID"
            ' The command is reused, so @UserID is still in its parameter collection and only the
            ' two new parameters are added.
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@SelectedID", cboDispatch.ID())
            cmd.Parameters.AddWithValue("@SelectedText", cboDispatch.Text)
            cmd.ExecuteNonQuery()

            ' This default is overwritten in the QA and load plan branches; it is used only to
            ' name the debug schema file.
            Dim ReportName As String = "DispatchNoteReport"

            ' Use a command to generate the main data
            cmd = New SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                If radDispatchNote.Checked = True Then
                    .CommandText = "RPT_Dispatch"
                    .Parameters.AddWithValue("@UserID", gUserID)
                ElseIf radDispatchQA.Checked = True Then
                    ' A setting other than "0" is used directly as the procedure name; a setting
                    ' of "0" falls back to RPT_DispatchQASummary. Both receive @DispatchID.
                    If AppGlobals.myConfig.GetSetting(Common.clsConfig.eOptionID.RPT_DispatchQA) <> "0" Then
                        .CommandText = AppGlobals.myConfig.GetSetting(Common.clsConfig.eOptionID.RPT_DispatchQA)
                    Else
                        .CommandText = "RPT_DispatchQASummary"
                    End If
                    .Parameters.AddWithValue("@DispatchID", cboDispatch.ID())
                    ReportName = "DispatchQAReport"
                ElseIf radLoadPlan.Checked = True Then
                    .CommandText = "RPT_Dispatch_LoadPlan"
                    .Parameters.AddWithValue("@DispatchID", cboDispatch.ID())
                    ReportName = "DispatchLoadPlan"
                End If
            End With

            ' In debug mode the command runs once just to write its result schema to an .xsd named
            ' after ReportName; any failure is swallowed so the preview below still runs.
            If SystemGlobals.blnDebug = True Then
                Try
                    Dim dt As DataTable = SystemFunctions.OpenDataTable(cmd)
                    dt.WriteXmlSchema("C:\Development\LanvalorTT\ProduceManager\ProduceManagerKiosk\Dispatch\Reports\" & ReportName & ".xsd")
                    dt.Dispose()
                Catch ex As Exception
                End Try
            End If

            ' Use the reporting class for the Preview and Printing function
            Dim rpt As New Common.clsReports

            With rpt
                ' Each branch loads the report definition file for its assembly, then shows the
                ' report by name using the command built above.
                If Me.radDispatchNote.Checked = True Then
                    ' Load the report definitions
                    .LoadReportFile("Lanvalor.TT.StockControl", "StockReports.xml")

                    ' Report Specific Command - additional data not on the main command
                    Dim cmd2 As New SqlCommand
                    ' Packaging rows come from a second command passed as the subreport source,
                    ' keyed on @UserID like the main dispatch note command.
                    With cmd2
                        .Connection = PMdb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "RPT_Dispatch_Packaging"
                        .Parameters.AddWithValue("@UserID", gUserID)
                    End With

                    ' Details Report
                    .ViewReport(cmd, "rptDispatchNote", Me, False, "rptDispatchNoteSub", cmd2, Nothing, Nothing)
                ElseIf Me.radDispatchQA.Checked = True Then
                    .LoadReportFile("Lanvalor.TT.Dispatch", "DispatchReports.xml")
                    .ViewReport(cmd, "rptDispatchQASummary", Me, False, Nothing, Nothing, Nothing, Nothing)
                ElseIf Me.radLoadPlan.Checked = True Then
                    .LoadReportFile("Lanvalor.TT.Dispatch", "DispatchReports.xml")
                    .ViewReport(cmd, "rptDispatchLoadPlan", Me, False, Nothing, Nothing, Nothing, Nothing)
                End If
            End With

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "Dispatch.frmPrintDispatch btnPrint_Click", Common.eErrorLevel.High, "", False)
        End Try
    End Sub

    Private Sub cbo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDispatch.GotFocus, cboCustomer.GotFocus, cboDepot.GotFocus
        Dim ctl As Control = DirectCast(sender, Control)
        ' Highlights whichever of the three combos has focus; cbo_LostFocus restores the window
        ' colour.
        ctl.BackColor = Color.Yellow ' Ergonomic

    End Sub

    Private Sub cbo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDispatch.LostFocus, cboCustomer.LostFocus, cboDepot.LostFocus
        Dim ctl As Control = DirectCast(sender, Control)
        ctl.BackColor = System.Drawing.SystemColors.Window

    End Sub

    Private Sub cboCustomer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCustomer.SelectedIndexChanged
        Try
            ' An ID of zero or less means no customer is chosen, so the depot list is emptied
            ' instead of queried.
            If cboCustomer.ID() <= 0 Then
                SystemFunctions.ClearCombo(cboDepot, True)
            Else
                Dim DepotID As Integer = 0
                If DispatchID > 0 Then
                    ' The dispatch's own depot ID is handed to FillComboCmd for preselection; it
                    ' stays 0 when the form was opened without a dispatch.
                    DepotID = PMdb.DLookup("DepotID", "VW_Dispatch", "DispatchID=" & DispatchID)
                End If

                ' Lists the chosen customer itself plus every customer whose ParentCustomerID
                ' points to it.
                Dim sql As String = "SELECT CustomerID, DisplayText FROM VW_Customer " & _
                "WHERE (ParentCustomerID = @CustomerID) OR (CustomerID = @CustomerID) " & _
                "ORDER BY CustomerName"
                Dim cmd As New SqlCommand(sql, PMdb.cnn)
                cmd.Parameters.AddWithValue("@CustomerID", cboCustomer.ID)
                SystemFunctions.FillComboCmd(cboDepot, cmd, False, DepotID)
                ' A single depot is selected automatically, which raises
                ' cboDepot_SelectedIndexChanged and loads its dispatches without a further click.
                If cboDepot.Items.Count = 1 Then
                    cboDepot.SelectedIndex = 0
                End If
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "cboCustomer_SelectedIndexChanged", Common.eErrorLevel.High, "", False)
        End Try
    End Sub

    Private Sub cboDepot_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDepot.SelectedIndexChanged
        Dim rdr As SqlDataReader = Nothing
        Try
            If cboDepot.ID() <= 0 Then
                SystemFunctions.ClearCombo(cboDispatch, True)
            Else
                ' The items are cleared directly because the list is rebuilt item by item from the
                ' reader below.
                cboDispatch.Items.Clear()

                ' Only completed dispatches are offered, newest DispatchDate first.
                Dim sql As String = "SELECT DisplayAs,DispatchID FROM VW_Dispatch " & _
                "WHERE (Complete = 1) AND (DepotID = @DepotID) " & _
                "ORDER BY DispatchDate DESC"
                Dim cmd As New SqlCommand(sql, PMdb.cnn)

                cmd.Parameters.AddWithValue("@DepotID", cboDepot.ID())
                rdr = cmd.ExecuteReader
                If rdr.HasRows Then
                    Dim itm As FlatComboBoxItem
                    Dim sel As FlatComboBoxItem = Nothing

                    Do While rdr.Read
                        ' Each item carries DisplayAs as its text and DispatchID as the ID that is
                        ' compared below and later read by cboDispatch.ID().
                        itm = New FlatComboBoxItem(rdr("DisplayAs"), "", "", "", rdr("DispatchID"))
                        cboDispatch.Items.Add(itm)

                        ' to set the selected item... test if this is the one ?
                        If itm.ID = DispatchID Then
                            sel = itm
                        End If
                    Loop

                    ' Nothing is selected when DispatchID is 0 or is not among this depot's
                    ' completed dispatches.
                    If Not sel Is Nothing Then
                        ' if we have found a preselected 
                        ' (when the form was called with an ID)
                        ' then set the combo
                        cboDispatch.SelectedItem = sel
                    End If
                End If
                rdr.Close()
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "cboDepot_SelectedIndexChanged", Common.eErrorLevel.High, "", False)
        Finally
            ' Closes the reader if an exception skipped the Close above; an open reader on the
            ' shared PMdb.cnn would block later commands on that connection.
            If Not rdr Is Nothing Then
                If Not rdr.IsClosed Then
                    rdr.Close()
                End If
            End If
        End Try
    End Sub


End Class

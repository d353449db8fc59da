' Builds a dispatch-note report for the dispatches of customers the user ticks within a date
' range. On load the form lists every customer and defaults the range to the past seven days.
' Preview stages the selection in two per-user work tables: first the ticked customer IDs, then
' the matching dispatches. It then builds three stored-procedure commands that take only the user
' ID and hands them to the report viewer. The staging deletes and inserts must run in that order,
' because each query reads rows the step before it wrote.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.clsReports
Imports System.Data.SqlClient

Public Class frmPrintDispatch

#Region "Form Handling"

    Private Sub frmPrintDispatch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' *********************************************************************
        '   Form Initialisation
        ' *********************************************************************

        InitialiseModule()

        ' The default range runs from seven days back to today, so the form opens showing the last
        ' week of dispatches.
        dtpFrom.Value = Date.Today.AddDays(-7)

        dtpTo.Value = Date.Today

        ' Filled after the dates are set; the list does not depend on them, and every customer is
        ' added unticked.
        FillList()

    End Sub

    ''' <summary>
    ''' Reloads the customer list from the view, sorted by name. Each entry keeps the customer ID
    ''' beside its display text, so Preview can read IDs back from the ticked entries.
    ''' </summary>
    Private Sub FillList()

        Dim rdr As SqlDataReader = Nothing

        Try

            SystemFunctions.Hourglass(True)

            Dim SQLCmd As New SqlCommand("SELECT CustomerID as ID, CustomerName as Text  FROM VW_Customer ORDER BY CustomerName", SystemGlobals.PMdb.cnn)

            rdr = SQLCmd.ExecuteReader

            Dim itm As Common.SystemClasses.ListViewItemID

            With lstCustomers

                .Items.Clear()

                If rdr.HasRows Then

                    ' Suspends redrawing while rows are added, so a long customer list paints once
                    ' at EndUpdate rather than once per row.
                    .BeginUpdate()

                    Do While rdr.Read

                        itm = New Common.SystemClasses.ListViewItemID
                        itm.Text = CStr(rdr("Text"))
                        itm.ID = CInt(rdr("ID"))

                        ' The second argument adds each customer unticked; any earlier ticks are
                        ' lost because the list is cleared first.
                        .Items.Add(itm, False)

                    Loop

                    .EndUpdate()

                End If

            End With

            rdr.Close()

        Catch

        Finally
            ' A row that fails to read skips the Close above and would leave the shared connection busy.
            If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then rdr.Close()
            SystemFunctions.Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds this user's staged selection, then previews the report. SQL and other errors are
    ''' logged, and the report is not shown.
    ''' </summary>
    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click

        ' *********************************************************************
        '   Print button has been clicked. Show the report
        ' *********************************************************************

        SystemFunctions.Hourglass(True)

        Try

            'Clear temp table
            Dim SQLText As String = "DELETE FROM TEMP_General WHERE (UserID = @UserID)"
            Dim SQLCmd As New SqlCommand(SQLText, SystemGlobals.PMdb.cnn)
            SQLCmd.Parameters.AddWithValue("@UserID", UserGlobals.gUserID)
            SQLCmd.ExecuteNonQuery()

            'Insert all checked entries into the temp table
            SQLText = "INSERT INTO TEMP_General (ID1, UserID) VALUES (@SelectedID,@UserID)"

            Dim itm As Common.SystemClasses.ListViewItemID

            ' With nothing ticked, TEMP_General stays empty for this user, so the later dispatch
            ' query matches nothing.
            For Each itm In lstCustomers.CheckedItems

                SQLCmd = New SqlCommand(SQLText, SystemGlobals.PMdb.cnn)

                With SQLCmd

                    .Parameters.AddWithValue("@SelectedID", itm.ID)
                    .Parameters.AddWithValue("@UserID", UserGlobals.gUserID)

                    .ExecuteNonQuery()

                End With

            Next

            ' Delete/Insert details into temporary selection table.
            SQLText = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"

            SQLCmd = New SqlCommand(SQLText, SystemGlobals.PMdb.cnn)
            SQLCmd.Parameters.AddWithValue("@UserID", UserGlobals.gUserID)
            SQLCmd.ExecuteNonQuery()

            ' Keeps completed dispatches in the date range whose customer, or whose top customer,
            ' was ticked. For example, ticking a parent customer also picks up dispatches of
            ' customers whose TopCustomerID is that parent. DISTINCT stops a dispatch that matches
            ' both ways from being inserted twice.
            SQLText = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) " & _
            "SELECT DISTINCT PM_Dispatch.DispatchID, PM_Dispatch.GDN, @UserID AS UserID " & _
            "FROM PM_Dispatch INNER JOIN dbo.FNC_GetTopCustomerID() AS FNC_GetTopCustomerID_1 ON PM_Dispatch.CustomerID = FNC_GetTopCustomerID_1.CustomerID " & _
                "WHERE PM_Dispatch.Complete=1 AND ((PM_Dispatch.DispatchDate BETWEEN @DateFrom AND @DateTo) AND (FNC_GetTopCustomerID_1.CustomerID IN " & _
                    "(select ID1 FROM TEMP_General WHERE UserID =@Userid )) " & _
                "OR (PM_Dispatch.DispatchDate BETWEEN @DateFrom AND @DateTo) AND (FNC_GetTopCustomerID_1.TopCustomerID IN " & _
                    "(select ID1 FROM TEMP_General WHERE UserID =@Userid )))"
            SQLCmd = New SqlCommand(SQLText, SystemGlobals.PMdb.cnn)

            With SQLCmd

                .Parameters.AddWithValue("@UserID", UserGlobals.gUserID)
                .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                ' The end date goes through EndOfDate, not the raw picker value, before it is used
                ' as the BETWEEN upper bound.
                .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(dtpTo.Value))

                .ExecuteNonQuery()

            End With

            SQLCmd = New SqlCommand
            With SQLCmd

                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure

                ' A PrintDN setting other than "0" is read as the name of a replacement procedure.
                ' For example, a setting of "0" selects RPT_Dispatch, and any other value is used
                ' as the procedure name as it stands.
                If AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.PrintDN) <> "0" Then
                    .CommandText = CStr(AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.PrintDN))
                Else
                    .CommandText = "RPT_Dispatch"
                End If

                .Parameters.AddWithValue("@UserID", UserGlobals.gUserID)

            End With

            Dim SQLCmd3 As New SqlCommand

            With SQLCmd3

                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure

                ' Same override rule for the packaging sub-report, with PrintDNp and
                ' RPT_Dispatch_Packaging.
                If AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.PrintDNp) <> "0" Then
                    .CommandText = CStr(AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.PrintDNp))
                Else
                    .CommandText = "RPT_Dispatch_Packaging"
                End If

                .Parameters.AddWithValue("@UserID", UserGlobals.gUserID)

            End With

            ' The customer packaging sub-report has no config override; its procedure name is
            ' fixed.
            Dim SQLCmd2 As New SqlCommand

            With SQLCmd2

                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_Dispatch_Packaging_Customer"
                .Parameters.AddWithValue("@UserID", UserGlobals.gUserID)

            End With

            ' In debug mode, each of the three report commands is run once and its result schema
            ' is written to a fixed path.
            If SystemGlobals.blnDebug Then

                Dim dtDebug As DataTable

                dtDebug = SystemFunctions.OpenDataTable(SQLCmd)
                dtDebug.WriteXmlSchema("C:\Work Files\Development\OBRIRIX\Addins\CalvoVik\Reports\DispatchNoteReport.xsd")

                dtDebug = SystemFunctions.OpenDataTable(SQLCmd3)
                dtDebug.WriteXmlSchema("C:\Work Files\Development\OBRIRIX\Addins\CalvoVik\Reports\DispatchNoteReportSub.xsd")

                dtDebug = SystemFunctions.OpenDataTable(SQLCmd2)
                dtDebug.WriteXmlSchema("C:\Work Files\Development\OBRIRIX\Addins\CalvoVik\Reports\DispatchNoteReportSub_Cust.xsd")

                dtDebug.Dispose()

            End If

            With New clsReports

                'load report config file
                .LoadReportFile("Lanvalor.TT.StockControl", "StockReports.xml")
                ' The main command goes with rptDispatchNote, SQLCmd3 with rptDispatchNoteSub and
                ' SQLCmd2 with rptDispatchNoteSubCust; keep each command paired with its report
                ' name.
                .ViewReport(SQLCmd, "rptDispatchNote", Me, False, "rptDispatchNoteSub", SQLCmd3, "rptDispatchNoteSubCust", SQLCmd2)

            End With

        Catch ex As SqlClient.SqlException

            SystemGlobals.ErrLog.WriteToErrLog(ex, "StockControl.frmPrintDispatch btnPreview_Click SqlException", Common.eErrorLevel.FatalError, "", False)

        Catch ex As Exception

            SystemGlobals.ErrLog.WriteToErrLog(ex, "StockControl.frmPrintDispatch btnPreview_Click", Common.eErrorLevel.FatalError, "", False)

        End Try

        SystemFunctions.Hourglass(False)

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' *********************************************************************
        '   Close button has been clicked. Close the form
        ' *********************************************************************

        Close()

    End Sub

    ''' <summary>
    ''' Handles both Select All and Clear All. The button's name decides whether every entry is
    ''' ticked or unticked.
    ''' </summary>
    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click, btnSelectAll.Click
        ' *********************************************************************
        '   Clear All or Select All
        ' *********************************************************************

        For idx As Integer = 0 To lstCustomers.Items.Count - 1

            ' Name is read through late binding on the Object sender; any sender not named
            ' btnSelectAll clears the ticks.
            If sender.name = "btnSelectAll" Then
                lstCustomers.SetItemChecked(idx, True)
            Else
                lstCustomers.SetItemChecked(idx, False)
            End If

        Next

    End Sub

#End Region

End Class

' A form that previews a sales order report for one customer or for all of them. On load it
' selects customer grouping and a date range from two days ago to today. Changing between customer
' and depot grouping refills the customer combo. Preview first replaces this user's rows in
' TEMP_Selected. It then builds a call to the RPT_SalesOrders stored procedure with the user,
' grouping, order status and dates, and passes that command to clsReports to show one of two
' report layouts. If the selection step fails, the method logs the error and exits before any
' report is built.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.CommonFunctions
Imports Lanvalor.TT.Common.AppGlobals
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common.SystemConstants
Imports Lanvalor.TT.Common.SystemFunctions

Public Class frmPrintSalesOrders

    Private Sub frmPrintSalesOrders_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' InitialiseModule Included to load Debug constant
        AppGlobals.InitialiseModule()

        ' If radCustomer was unchecked, checking it raises CheckedChanged, and that handler fills
        ' cboCustomer.
        radCustomer.Checked = True
        ' The From date is today minus two days, so on the 10th it starts on the 8th.
        dtpFrom.Value = Today.AddDays(-2)

        dtpTo.Value = Today

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click

        Dim cmd As SqlCommand
        Dim strSQL As String
        Dim strErrMess As String

        SystemFunctions.Hourglass(True)

        Try

            ' Copy criteria to temp tables

            'Clear previous selections for report
            strSQL = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
            ' This command is reused for the insert below, so its @UserID parameter is still
            ' attached when the insert runs.
            cmd = New SqlCommand(strSQL, PMdb.cnn)
            cmd.Parameters.AddWithValue("@UserID", gUserID)
            cmd.ExecuteNonQuery()

            ' Index 0, or -1 when nothing is selected, is treated as all customers. Only customers
            ' with RecordStatus below 180 and Hide = 0 are copied in that case.
            If cboCustomer.SelectedIndex <= 0 Then

                ' All customers
                strSQL = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) " & _
                "SELECT CustomerID, CustomerName, @UserID AS UserID " & _
                "FROM PM_Customer " & _
                "WHERE (RecordStatus < 180) AND (Hide = 0)"

            Else

                ' Only the chosen entry is inserted, using the values from the combo. The column
                ' aliases have no effect, because INSERT ... SELECT maps columns by position.
                strSQL = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) " & _
                          "SELECT @SelectedID AS SupplierID, @SelectedText AS SupplierName, @UserID AS UserID"
                cmd.Parameters.AddWithValue("@SelectedID", cboCustomer.ID())
                cmd.Parameters.AddWithValue("@SelectedText", cboCustomer.Text)
            End If

            cmd.CommandText = strSQL
            cmd.ExecuteNonQuery()

        Catch SQLexc As SqlException

            ' The hourglass is reset before exiting here, because the reset at the end of the
            ' method is never reached.
            SystemGlobals.ErrLog.WriteToErrLog(SQLexc, "frmPrintSalesOrders btnPreview_Click SelectData SqlException", eErrorLevel.ErrorLevel_Error, "", False)
            SystemFunctions.Hourglass(False)
            Exit Sub

        Catch exc As Exception
            SystemGlobals.ErrLog.WriteToErrLog(exc, "frmPrintSalesOrders btnPreview_Click SelectData", eErrorLevel.ErrorLevel_Error, "", False)
            SystemFunctions.Hourglass(False)
            Exit Sub
        End Try

        Try

            Dim cmdReport As SqlCommand = New SqlCommand()
            With cmdReport
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_SalesOrders"

                .Parameters.Add(New SqlParameter("@UserID", gUserID))

                ' GroupBy 1 means customer grouping and 2 means the other option, radDepot, which
                ' shares the change handler.
                If radCustomer.Checked Then
                    .Parameters.Add(New SqlParameter("@GroupBy", 1))
                Else
                    .Parameters.Add(New SqlParameter("@GroupBy", 2))
                End If

                ' If none of the three status radios is checked, @OrderStatus is not added at all.
                If rdoConfirmed.Checked Then
                    .Parameters.AddWithValue("@OrderStatus", 2)
                ElseIf rdoProvisional.Checked Then
                    .Parameters.AddWithValue("@OrderStatus", 1)
                ElseIf rdoAll.Checked Then
                    .Parameters.AddWithValue("@OrderStatus", 0)
                End If

                .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                ' Only the To date goes through EndOfDate. The From date keeps the value from its
                ' picker.
                .Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))

            End With
            Dim rpt As clsReports = New clsReports

            With rpt
                ' This debug-only branch writes the result schema and loads the report XML from a
                ' fixed path. Any error is swallowed, so ReportXml stays Nothing and the check
                ' below still loads the packaged file.
                If blnDebug Then
                    Try
                        ' This is here for diagnostics only 
                        Dim dt As DataTable = SystemFunctions.OpenDataTable(cmdReport)

                        ' If this next line is hanging, you have the wrong column definition!!!!! 

                        dt.WriteXmlSchema(SystemGlobals.AppPath & "SalesOrderReport.xsd")
                        dt.Dispose()

                        Dim xml As New Xml.XmlDocument

                        xml.Load("C:\Development\Produce Manager\SalesOrders\Reports\SalesOrderReports.xml")
                        rpt.ReportXml = xml
                        rpt.ReportSize = New clsCustomReportSize()
                    Catch

                    End Try
                End If
                ' The packaged report definition is used unless the debug branch already set
                ' ReportXml.
                If rpt.ReportXml Is Nothing Then
                    .LoadReportFile("Lanvalor.TT.SalesOrders", "SalesOrderReports.xml")
                End If

                ' The same command feeds both layouts, and the checkbox only selects which report
                ' name is shown.
                If chkGroupByLoadCode.Checked Then
                    .ViewReport(cmdReport, "rptSalesOrders_ItemRefGrp", Me, False, Nothing, Nothing, Nothing, Nothing)
                Else
                    .ViewReport(cmdReport, "rptSalesOrders", Me, False, Nothing, Nothing, Nothing, Nothing)
                End If
            End With


        Catch SQLexc As SqlException

            SystemGlobals.ErrLog.WriteToErrLog(SQLexc, "frmPrintSalesOrders btnPreview_Click SqlException", eErrorLevel.ErrorLevel_Error, "", False)

        Catch exc As Exception
            SystemGlobals.ErrLog.WriteToErrLog(exc, "frmPrintSalesOrders btnPreview_Click", eErrorLevel.ErrorLevel_Error, "", False)
        End Try

        ' This runs after a report is shown or after an error in the report step has been logged.
        SystemFunctions.Hourglass(False)

    End Sub


    ''' <summary>
    ''' This handler is bound to both radios, so it can run for the radio being unchecked as well as
    ''' the one being checked. After refilling, it selects the first item, which resets the
    ''' selection to all customers.
    ''' </summary>
    Private Sub radCustomer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radDepot.CheckedChanged, radCustomer.CheckedChanged
        If radCustomer.Checked Then
            SystemFunctions.FillCustomerCombo(cboCustomer, True, True)
        Else
            SystemFunctions.FillCustomerCombo(cboCustomer, False, True)
        End If

        If cboCustomer.Items.Count > 0 Then
            cboCustomer.SelectedIndex = 0
        End If
    End Sub

    Private Sub radCustomer_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radCustomer.CheckedChanged

    End Sub
End Class

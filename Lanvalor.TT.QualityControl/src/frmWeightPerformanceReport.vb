' Lets the user pick a date range, a grouping option and an optional filter, then runs the
' RPT_WeightPerformance stored procedure and shows its result as a report. Each radio option
' refills cboSelect with suppliers, regions, stock codes or GRNs. btnPreview_Click reads the
' checked option and the combo's selection to build the command parameters. The option also sets
' the @Type value sent, from 0 for the overall summary to 4 for GRN.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports System.Data.SqlClient
Imports System

Public Class frmWeightPerformanceReport

    Private Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AppGlobals.InitialiseModule()
        ' The default range is the previous seven days through today.
        dtpFrom.Value = Date.Today.AddDays(-7)
        dtpTo.Value = Date.Today

        ' Checking this raises rad_CheckedChanged if the state changes, which clears and disables
        ' the filter combo.
        radOverallSummary.Checked = True
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        Hourglass(True)
        Try
            Dim cmd As New SqlCommand
            ' The shared PMdb connection is opened only when it is closed, and this method does
            ' not close it.
            If PMdb.cnn.State = ConnectionState.Closed Then PMdb.cnn.Open()
            cmd.Connection = PMdb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "RPT_WeightPerformance"
            ' A new SqlCommand starts at the 30-second default, so this raises the timeout to 600
            ' seconds, and the check keeps any larger value.
            If cmd.CommandTimeout < 600 Then cmd.CommandTimeout = 600
            Dim lngType As Integer
            If radOverallSummary.Checked Then
                lngType = 0
            ElseIf radSupplier.Checked Then
                lngType = 1
                ' An ID of 0 means nothing is selected and is sent as DBNull.
                cmd.Parameters.AddWithValue("@SupplierID", IIf(cboSelect.ID() = 0, DBNull.Value, cboSelect.ID))
            ElseIf radRegion.Checked Then
                lngType = 2
                cmd.Parameters.AddWithValue("@RegionID", IIf(cboSelect.ID() = 0, DBNull.Value, cboSelect.ID))
            ElseIf radStockCode.Checked Then
                lngType = 3
                cmd.Parameters.AddWithValue("@StockCodeID", IIf(cboSelect.ID() = 0, DBNull.Value, cboSelect.ID))
            ElseIf radByGRN.Checked Then
                lngType = 4
                ' The GRN list uses the GRN for both its ID and display columns, and the displayed
                ' text is what gets passed.
                cmd.Parameters.AddWithValue("@GRN", IIf(cboSelect.ID() = 0, DBNull.Value, cboSelect.Text))
            End If
            cmd.Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
            cmd.Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
            cmd.Parameters.AddWithValue("@OnlyShowExported", chkOnlyShowExported.Checked)
            ' @Type values: 0 summary, 1 supplier, 2 region, 3 stock code, 4 GRN. The summary
            ' option sends no filter parameter.
            cmd.Parameters.AddWithValue("@Type", lngType)

            With New clsReports
                ' In debug mode the query runs once to write its schema, and the layout is read
                ' from a local file, so ViewReport runs the command a second time. Errors here are
                ' logged and go no further.
                If blnDebug Then
                    Dim dt As DataTable = OpenDataTable(cmd)
                    Try
                        dt.WriteXmlSchema("C:\Development\LanvalorTT\ProduceManager\ProduceManagerKiosk\QualityControl\Reports\WeightPerformance.xsd")
                        dt.Dispose()
                        Dim doc As New Xml.XmlDocument
                        doc.Load("C:\Development\LanvalorTT\ProduceManager\ProduceManagerKiosk\QualityControl\Reports\rptWeightPerformance.xml")
                        .ReportXml = doc
                        .ReportSize = New clsCustomReportSize
                        .ViewReport(cmd, "rptWeightPerformance", Me)
                    Catch ex As Exception
                        ErrLog.WriteToErrLog(ex, "frmWeightPerformance btnPreview_Click Debug")
                    End Try
                Else
                    ' The normal path loads the layout by assembly and file name, then views it
                    ' with the same command.
                    .LoadReportFile("Lanvalor.TT.QualityControl", "rptWeightPerformance.xml")
                    .ViewReport(cmd, "rptWeightPerformance", Me)
                End If
            End With

        Catch exSQL As SqlException
            ErrLog.WriteToErrLog(exSQL, "frmWeightPerformance btnPreview_Click SqlException")
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmWeightPerformance btnPreview_Click")
        End Try
        ' Reached after either catch as well, because both catches log the exception and swallow
        ' it.
        Hourglass(False)
    End Sub

    ''' <summary>
    ''' Also fires for the option being unchecked, so each switch runs this twice. Each run refills
    ''' the combo for whichever option is checked at that moment.
    ''' </summary>
    Private Sub rad_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radOverallSummary.CheckedChanged, radSupplier.CheckedChanged, radRegion.CheckedChanged, radStockCode.CheckedChanged, radByGRN.CheckedChanged
        ClearCombo(Me.cboSelect, True)
        If radOverallSummary.Checked Then
            Me.cboSelect.Enabled = False
            Exit Sub
        ElseIf radSupplier.Checked Then
            Me.cboSelect.Enabled = True
            Dim strSql As String = "SELECT SupplierID, DisplayText FROM VW_Supplier " _
             & " WHERE Hide = 0" _
             & " ORDER BY DisplayText"
            FillComboSQL(Me.cboSelect, strSql, True)
        ElseIf radRegion.Checked Then
            Me.cboSelect.Enabled = True
            Dim strSql As String = "SELECT RegionID, RegionName FROM PM_Region" _
             & " WHERE (Hide = 0 AND RecordStatus < 201)" _
             & " ORDER BY RegionName"
            FillComboSQL(Me.cboSelect, strSql, True)
        ElseIf radStockCode.Checked Then
            Me.cboSelect.Enabled = True
            Dim strSql As String = "SELECT StockCodeID, DisplayText FROM VW_StockCode" _
             & " WHERE (Hide = 0 AND RecordStatus < 201)" _
             & " AND StockTypeID in (1)" _
             & " ORDER BY DisplayText"
            FillComboSQL(Me.cboSelect, strSql, True)
        ElseIf radStockCode.Checked Then
            Me.cboSelect.Enabled = True
            Dim strSql As String = "SELECT StockCodeID, DisplayText FROM VW_StockCode" _
             & " WHERE (Hide = 0 AND RecordStatus < 201)" _
             & " AND StockTypeID in (1)" _
             & " ORDER BY DisplayText"
            FillComboSQL(Me.cboSelect, strSql, True)
        ElseIf radByGRN.Checked Then
            Me.cboSelect.Enabled = True
            ' Lists one entry per GRN dispatched within the dates set when this option is chosen.
            Dim strSql As String = "SELECT DISTINCT GRN as GRNID, GRN as DisplayText FROM PM_Delivery" _
             & " WHERE (RecordStatus < 201)" _
             & " and DispatchDate BETWEEN " & SQLDate(dtpFrom.Value, True) _
             & " AND " & SQLDate(EndOfDate(dtpTo.Value), True) _
             & " ORDER BY GRN"
            FillComboSQL(Me.cboSelect, strSql, True)
        End If
    End Sub

End Class

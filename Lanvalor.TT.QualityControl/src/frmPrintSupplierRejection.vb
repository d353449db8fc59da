' Lets the user choose one supplier or all of them, a date range and a set of QC actions, then
' previews a supplier rejection report. On load the supplier combo, default dates and the QA
' actions flagged for this report are filled in. Preview first writes the choices into
' TEMP_Selected and TEMP_SelectedNodes under gUserID, then runs RPT_SupplierRejection with only
' the user ID and dates. Those rows must therefore be written before the procedure runs. Errors
' are passed to ErrLog.WriteToErrLog instead of being raised.
Imports Lanvalor.TT.Common.ErrHandler
Imports System.Windows.Forms
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.CaptionGlobals
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.ReportGlobals
Imports Lanvalor.TT.Common.SecurityGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports System.Drawing.Printing
Imports RentaRio.RentaRio
Imports Lanvalor.TT.Common.SystemClasses
Public Class frmPrintSupplierRejection

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmPrintSupplierRejection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rdrQA As SqlClient.SqlDataReader = Nothing

        Try
            Call InitialiseModule()

            Call FillSupplierCombo(cboSupplier, True, 1)
            ' Index 0 is the entry that btnPreview_Click treats as every supplier, since it tests
            ' SelectedIndex <= 0.
            cboSupplier.SelectedIndex = 0
            ' Defaults to a three-day window; if today is the 10th, From is the 8th and To is the
            ' 10th.
            dtpFrom.Value = Date.Today.AddDays(-2)
            dtpTo.Value = Date.Today

            '** Populate the list of QC Actions, and set them all as checked by default
            Dim cmdQA As SqlClient.SqlCommand
            Dim strQA As String
            Dim ch As ListViewItemID

            ' Only actions with SupplierRejectionReport = 1 appear in the list.
            strQA = "SELECT * FROM APP_QAAction WHERE SupplierRejectionReport = 1"
            cmdQA = New SqlClient.SqlCommand(strQA, PMdb.cnn)
            rdrQA = cmdQA.ExecuteReader
            If rdrQA.HasRows Then
                Do While rdrQA.Read
                    ch = New ListViewItemID
                    ch.Text = myCaptions.ReadCaption(rdrQA("ResourceID"))
                    ch.ID = rdrQA("QAActionID")
                    ' Items start checked, and the QAActionID kept in ID is what preview writes to
                    ' TEMP_SelectedNodes.
                    lstActions.Items.Add(ch, True)
                Loop
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmPrintSupplierRejection_Load", Common.eErrorLevel.Warning)
        Finally
            ' The reader is closed in Finally because it holds the shared PMdb.cnn connection,
            ' which later commands on this form also use.
            If Not rdrQA Is Nothing AndAlso Not rdrQA.IsClosed Then rdrQA.Close()
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        Dim cmd As SqlClient.SqlCommand
        Dim dt As DataTable

        Hourglass(True)

        'Clean up the table before re-populating it
        Try
            Dim strSQL As String
            ' Clears only this user's earlier selections, so other users' rows in the shared temp
            ' table are untouched.
            strSQL = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
            cmd = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
            cmd.Parameters.AddWithValue("@UserID", gUserID)
            cmd.ExecuteNonQuery()

            ' A non-positive index inserts every supplier with RecordStatus below 180 and Hide =
            ' 0; otherwise a single row is built from the combo's ID and text.
            If cboSupplier.SelectedIndex <= 0 Then
                strSQL = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) " & _
                    "SELECT SupplierID, SupplierName, @UserID AS UserID FROM PM_Supplier " & _
                    "WHERE (RecordStatus < 180) AND (Hide = 0)"
            Else
                strSQL = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) " & _
                    "SELECT @SupplierID AS SupplierID, @SupplierName AS SupplierName, @UserID AS UserID"
                ' The same cmd is reused, so the @UserID parameter added for the DELETE still
                ' serves this INSERT.
                cmd.Parameters.AddWithValue("@SupplierID", cboSupplier.ID)
                cmd.Parameters.AddWithValue("@SupplierName", cboSupplier.Text)
            End If
            cmd.CommandText = strSQL
            cmd.ExecuteNonQuery()

            strSQL = "DELETE FROM TEMP_SelectedNodes WHERE (UserID = @UserID)"
            cmd = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
            cmd.Parameters.AddWithValue("@UserID", gUserID)
            cmd.ExecuteNonQuery()
            ' One row is inserted per checked action; with none checked, this user has no rows in
            ' TEMP_SelectedNodes.
            For Each li As ListViewItemID In lstActions.CheckedItems
                strSQL = "INSERT INTO TEMP_SelectedNodes (SelectedID, UserID) VALUES (@SelectedID, @UserID)"
                cmd = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
                cmd.Parameters.AddWithValue("@SelectedID", li.ID)
                cmd.Parameters.AddWithValue("@UserID", gUserID)
                cmd.ExecuteNonQuery()
            Next

        Catch ex As SqlClient.SqlException
            ErrLog.WriteToErrLog(ex, "frmPrintSupplierRejection btnPreview_Click SelectData SqlException", Common.eErrorLevel.Warning)
            Hourglass(False)
            ' Returning here keeps the report from running against partly written selections, and
            ' the hourglass is reset first.
            Exit Sub
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmPrintSupplierRejection btnPreview_Click SelectData", Common.eErrorLevel.Warning)
            Hourglass(False)
            Exit Sub
        End Try

        Try
            cmd = New SqlClient.SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                ' Raises the timeout to at least 120 seconds and keeps any longer value already
                ' set.
                If .CommandTimeout < 120 Then .CommandTimeout = 120
                .CommandText = "RPT_SupplierRejection"
                .Parameters.AddWithValue("@UserID", gUserID)
                .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                .Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
            End With

            Try
                ' When blnDebug is set, the result's schema is written to a fixed .xsd path.
                ' Failures are logged at Debug level only, so the preview still runs.
                If blnDebug = True Then
                    dt = OpenDataTable(cmd)
                    dt.WriteXmlSchema("C:\Development\Produce Manager\ProduceManagerKiosk\QualityControl\Reports\SupplierRejection.xsd")
                    dt.Dispose()
                End If
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmPrintSupplierRejection btnPreview_Click Debug", Common.eErrorLevel.Debug, , True)
            End Try

            Dim rpt As New Common.clsReports
            With rpt
                .LoadReportFile("Lanvalor.TT.QualityControl", "QualityControlReports.xml")
                ' The prepared stored-procedure command, not a filled table, is handed to the
                ' report viewer with this form as owner.
                .ViewReport(cmd, "rptSupplierRejection", Me, False, Nothing, Nothing, Nothing, Nothing)
            End With
        Catch ex As SqlClient.SqlException
            ErrLog.WriteToErrLog(ex, "frmPrintSupplierRejection btnPreview_Click SqlException", Common.eErrorLevel.Warning)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmPrintSupplierRejection btnPreview_Click", Common.eErrorLevel.Warning)
        End Try

        ' Reached after success and after either caught error in the report block, so the
        ' hourglass is always cleared there.
        Hourglass(False)
    End Sub

End Class

Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.LocalizationFunctions

''' <summary>
''' The production output report that frmProductionJobs' Print button opens
''' (Forms.Show("frmPrintProductionOutput")): the output booked (PM_ProductionJobOutput) between two
''' dates, for the job open on the planner (gProductionID) or, when no job is open, for every job.
''' Runs RPT_ProductionOutput into rptProductionOutput (ProductionReports.xml).
''' </summary>
Public Class frmPrintProductionOutput
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblJob As New Label
    Friend WithEvents dtpFrom As New DateTimePicker
    Friend WithEvents dtpTo As New DateTimePicker
    Friend WithEvents btnPreview As New Button
    Friend WithEvents btnClose As New Button

    Public Sub New()
        ' Makes sure MyApp and myConfig are set before this form uses them. Repeat calls do
        ' nothing.
        AppGlobals.InitialiseModule()
        Text = "Production output"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ClientSize = New Size(360, 126)
        lblJob.SetBounds(12, 12, 336, 20)
        Dim lblFrom As New Label With {.Text = "From", .AutoSize = True, .Location = New Point(12, 44)}
        Dim lblTo As New Label With {.Text = "To", .AutoSize = True, .Location = New Point(188, 44)}
        dtpFrom.SetBounds(52, 40, 120, 20)
        dtpTo.SetBounds(220, 40, 128, 20)
        dtpFrom.Format = DateTimePickerFormat.Short
        dtpTo.Format = DateTimePickerFormat.Short
        btnPreview.SetBounds(192, 88, 75, 26)
        btnPreview.Text = "Preview"
        btnClose.SetBounds(273, 88, 75, 26)
        btnClose.Text = "Close"
        ' Esc clicks btnClose, and btnClose_Click closes the form.
        CancelButton = btnClose
        Name = "frmPrintProductionOutput"
        lblJob.Name = "lblJob"
        dtpFrom.Name = "dtpFrom"
        dtpTo.Name = "dtpTo"
        btnPreview.Name = "btnPreview"
        btnClose.Name = "btnClose"
        Controls.AddRange(New Control() {lblJob, lblFrom, dtpFrom, lblTo, dtpTo, btnPreview, btnClose})
    End Sub

    ''' <summary>
    ''' The job open on the planner, its dates as the range; with none, the last seven days.
    ''' </summary>
    Private Sub frmPrintProductionOutput_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' These defaults are set first, so they stand when no job is open or a lookup throws.
            ' With a job open, only From is moved; To stays today.
            dtpFrom.Value = Date.Today.AddDays(-7)
            dtpTo.Value = Date.Today
            If gProductionID > 0 Then
                ' The ID is padded to six digits, so job 42 shows "000042" followed by its JobRef.
                lblJob.Text = Strings.Format(gProductionID, "000000") & " " & PMdb.DLookup("JobRef", "PM_ProductionJob", "ProductionJobID = " & gProductionID)
                ' This is the earliest StartTime over the job's live lines. If the returned text
                ' is not a date, From keeps its seven-day default.
                Dim strStart As String = PMdb.DLookup("MIN(StartTime)", "PM_ProductionJobLine", "RecordStatus < 201 AND ProductionJobID = " & gProductionID)
                ' Dropping the time puts the whole first day in range.
                If IsDate(strStart) Then dtpFrom.Value = CDate(strStart).Date
            Else
                lblJob.Text = myCaptions.ReadCaption("C_0031")
            End If
        Catch ex As Exception
            ' Values already set before an error stay on screen. The error is logged and no
            ' message is shown.
            ErrLog.WriteToErrLog(ex, "frmPrintProductionOutput_Load", eErrorLevel.Medium, "", False)
        End Try
    End Sub

    Private Sub btnPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        Try
            Dim cmd As New SqlClient.SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_ProductionOutput"
                ' gProductionID is read at click time, not at Load. If the planner's job changes
                ' while this form is open, the report follows the new job while lblJob still shows
                ' the old one.
                .Parameters.AddWithValue("@ProductionJobID", gProductionID)
                .Parameters.AddWithValue("@DateFrom", dtpFrom.Value.Date)
                ' From is cut to midnight, and To goes through EndOfDate, so the time part of
                ' either picker does not narrow the range.
                .Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
            End With
            Dim rpt As New clsReports
            ' The report definitions must be loaded from this file before ViewReport can find
            ' rptProductionOutput in them.
            rpt.LoadReportFile("Lanvalor.TT.Production", "ProductionReports.xml")
            rpt.ViewReport(cmd, "rptProductionOutput", Me, False, Nothing, Nothing, Nothing, Nothing)
        Catch ex As Exception
            ' A failed preview is only logged. The form stays open, so the user can change the
            ' dates and try again.
            ErrLog.WriteToErrLog(ex, "frmPrintProductionOutput btnPreview_Click", eErrorLevel.Medium, "", False)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class

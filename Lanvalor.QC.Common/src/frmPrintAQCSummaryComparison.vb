' Shows the supplier locations recorded for a chosen assessment within a date range, and builds a
' comparison report from one to four ticked locations. Load formats the form, fills the assessment
' combo and sets its first entry and the dates. Each of those changes raises a ValueChanged
' handler that reloads the grid through FillGrid. Clicking a Select cell flips its tick and
' commits it to the bound DataTable. Preview counts the ticked rows and passes their location and
' supplier IDs to the report.
Imports C1.C1Excel
Imports C1.C1Zip
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports RentaRio.Lanvalor.QC.Infrastructure
Imports RentaRio.Lanvalor.QC.Reporting
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

Public Class frmPrintAQCSummaryComparison

    Dim Response As New clsResponse
    Dim Lookup As New clsDataLookup

    Private Sub frmPrintAQCSummaryComparison_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The hourglass is switched off in FillGrid's Finally, which the selection and date
        ' changes below trigger, or in the Catch below if loading fails.
        SystemGlobals.Hourglass(True)
        ' Set before the combo's command is requested from this same Response object.
        Response.AssessmentTypeID = 16

        Try
            SystemGlobals.FormatControls(Me)

            Dim f As New Font("Verdana", CSng(SystemGlobals.QMSSettings("FontSize")))
            Me.Font = f

            WinGridSettings.FormatWinGrid(gridSupplierLocations, False, False)
            gridSupplierLocations.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True
            SystemGlobals.FillUltraComboCmd(cboProduct, Response.GetActiveAssessmentCommand_NoTarget(), "", Nothing)
            cboProduct.SelectedIndex = 0

            ' The default window runs from seven days before today to seven days after, and each
            ' assignment reloads the grid.
            dtpFrom.Value = Date.Today.AddDays(-7)
            dtpTo.Value = Date.Today.AddDays(7)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPrintAQCSummaryComparison Load", eErrorLevel.Medium, "", False, 0)
            SystemGlobals.Hourglass(False)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub cboProduct_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboProduct.ValueChanged
        FillGrid()
    End Sub

    Private Sub FillGrid()
        Try
            SystemGlobals.Hourglass(True)

            ' An empty combo value becomes 0. The To date goes through EndOfDate while From is
            ' passed unchanged.
            Dim dtLocations As DataTable = DataFunctions.OpenDataTable(Lookup.GetAQCSupplierLocationCommand(CInt(SystemGlobals.NullToZero(cboProduct.Value)), dtpFrom.Value, LocalizationFunctions.EndOfDate(dtpTo.Value)))

            WinGridSettings.FillGridFromTable(gridSupplierLocations, dtLocations)

            Dim band As UltraGridBand = gridSupplierLocations.DisplayLayout.Bands(0)

            ' The ID columns stay in the table, though hidden, because Preview reads LocationID
            ' and SupplierID from the rows.
            band.Columns("LocationID").Hidden = True
            band.Columns("SupplierID").Hidden = True

            gridSupplierLocations.DisplayLayout.PerformAutoResizeColumns(False, PerformAutoSizeType.VisibleRows)


        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPrintResponses FillGrid", eErrorLevel.Medium, "", False, 0)
        Finally
            SystemGlobals.Hourglass(False)
        End Try
    End Sub

    Private Sub gridSupplierLocations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridSupplierLocations.Click
        ' Clicks outside any cell, such as on headers or empty space, leave no active cell and are
        ' ignored.
        If gridSupplierLocations.ActiveCell Is Nothing Then Exit Sub
        Select Case gridSupplierLocations.ActiveCell.Column.Key
            Case "Select"
                If gridSupplierLocations.ActiveCell.Value = True Then
                    gridSupplierLocations.ActiveCell.Value = False
                Else
                    gridSupplierLocations.ActiveCell.Value = True
                End If
                ' Commits the toggled value to the bound DataTable so that Preview's row("Select")
                ' checks see it straight away.
                gridSupplierLocations.ActiveRow.Update()
        End Select
    End Sub

    Private Sub btnPreview_Click(sender As Object, e As EventArgs) Handles btnPreview.Click
        Try

            Dim type As Integer = 0
            ' Relies on FillGridFromTable having bound a DataTable as the grid's data source.
            Dim dtLocations As DataTable = gridSupplierLocations.DataSource
            For Each row As DataRow In dtLocations.Rows
                If row("Select") = True Then
                    type += 1
                End If
            Next

            ' For example, five ticked rows, or none, show the message and produce no report.
            If type < 1 Or type > 4 Then
                MessageBox.Show(SystemGlobals.myResources.LookupResource("MSG_LocationSelectNumber"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            Dim report As New clsAQCSummaryComparisonReport
            With report
                .DateFrom = dtpFrom.Value
                .DateTo = dtpTo.Value
                .AssessmentId = CInt(cboProduct.Value)
                .UserId = SystemGlobals.myUser.UserID

                ' The filter picks only ticked rows, and they are added to the report sorted by
                ' SupplierName.
                For Each row As DataRow In dtLocations.Select("Select = 1", "SupplierName")
                    .AddSupplierLocationPair(CInt(row("LocationID")), CInt(row("SupplierID")))
                Next

                ' Only runs after every report property and location pair has been set above.
                .ViewReport(Me)
            End With


        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPrintAQCSummaryComparison btnPreview_Click", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    Private Sub dtpToFrom_ValueChanged(sender As Object, e As EventArgs) Handles dtpTo.ValueChanged, dtpFrom.ValueChanged
        FillGrid()
    End Sub
End Class

' Collects the options for a product profile report and passes them to clsProductProfileReport for
' preview. Load fills the report-on combo, and that combo's ValueChanged handler refills
' cboProduct from a lookup command for the chosen category. When report-by-period is enabled in
' config and ticked, the period combos copy their dates into the date pickers, and the report
' always takes its range from those pickers. Preview first runs ValidateData and builds the report
' only when both required combos have a selection.
Imports System.Data.SqlClient
Imports Infragistics.Win.UltraWinGrid
Public Class frmPrintProductProfile
    ''' <summary>
    ''' Shared by Load and the period handlers; it supplies the period list, the current period
    ''' start and each period's end date.
    ''' </summary>
    Private ReportPeriod As New clsReportPeriod
    ''' <summary>
    ''' Supplies the report-on list and the per-category lookup command, and decides whether a
    ''' category's lookup values carry IDs.
    ''' </summary>
    Private Filter As New clsReportFilter

    Private Sub frmPrintProductProfile_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Removes this form from the global open-forms collection so it is no longer tracked after
        ' closing.
        SystemGlobals.myForms.Remove(Me, False)
    End Sub

    Private Sub frmPrintProductProfile_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        SystemGlobals.Hourglass(True)
        ' An exception anywhere below skips the rest of the setup and is logged, but the hourglass
        ' is still reset because that call sits after End Try.
        Try
            ' Set up the form
            SystemGlobals.FormatControls(Me)

            Dim fnt As Font
            fnt = New Font("Verdana", CSng(SystemGlobals.QMSSettings("FontSize")))
            Me.Font = fnt

            Dim cnfg As New clsConfig
            ' The period controls appear only when the setting equals 1; any other value leaves
            ' them hidden and their combos unfilled.
            If SystemGlobals.NullToZero(cnfg.GetSetting(clsConfig.eOptionID.EnableReportByPeriod)) = 1 Then
                Me.chkUsePeriod.Visible = True
                Me.lblPeriodFrom.Visible = True
                Me.lblPeriodTo.Visible = True
                Me.cboPeriodFrom.Visible = True
                Me.cboPeriodTo.Visible = True
                SystemGlobals.FillUltraComboCmd(Me.cboPeriodFrom, ReportPeriod.GetReportPeriodCommand, "", Nothing)
                SystemGlobals.FillUltraComboCmd(Me.cboPeriodTo, ReportPeriod.GetReportPeriodCommand, "", Nothing)
            End If

            Me.dtpFrom.Value = Date.Today
            Me.dtpTo.Value = Date.Today

            With cboReportOn
                .LimitToList = True
                .Items.Clear()
                SystemGlobals.FillUltraComboCmd(cboReportOn, Filter.GetStockCodeFilterCommand, "", Nothing)
                .AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend
                ' Selecting the first category changes the combo's value, which
                ' cboReportOn_ValueChanged reacts to by loading cboProduct; an empty list makes
                ' this throw, so the filter type below would not be set.
                .SelectedIndex = 0
            End With

            uxReportFilter.ReportFilterType = ReportFilterType.Response

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPrintProductProfile Load", eErrorLevel.Medium, "", False, 0)
        End Try
        SystemGlobals.Hourglass(False)
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub cbo_ItemNotInList(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.ValidationErrorEventArgs) Handles cboReportOn.ItemNotInList, cboProduct.ItemNotInList, cboPeriodFrom.ItemNotInList, cboPeriodTo.ItemNotInList
        ' With LimitToList on, unmatched text keeps focus; an empty entry (Nothing and "" compare
        ' equal here) lets the user leave the combo blank.
        If e.InvalidText = Nothing Then
            e.RetainFocus = False
        End If
    End Sub

    Private Sub chkUsePeriod_CheckedChanged(sender As Object, e As EventArgs) Handles chkUsePeriod.CheckedChanged
        Try
            Me.cboPeriodFrom.Enabled = Me.chkUsePeriod.Checked
            Me.cboPeriodTo.Enabled = Me.chkUsePeriod.Checked
            ' Unticking resets both pickers to today; ticking puts the current period start into
            ' both combos, and their ValueChanged handlers then set From to that start and To to
            ' that period's end.
            If Me.chkUsePeriod.Checked = False Then
                Me.dtpFrom.Value = Date.Today
                Me.dtpTo.Value = Date.Today
            Else
                Me.cboPeriodFrom.Value = ReportPeriod.GetCurrentPeriodStartDate
                Me.cboPeriodTo.Value = ReportPeriod.GetCurrentPeriodStartDate
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPrintProductProfile chkUsePeriod_CheckedChanged", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub

    Private Sub cboPeriodFrom_ValueChanged(sender As Object, e As EventArgs) Handles cboPeriodFrom.ValueChanged
        Try
            ' The checkbox test stops the combo from overwriting the picker while periods are not
            ' in use.
            If Not SystemGlobals.IsNull(Me.cboPeriodFrom.Value) And Me.chkUsePeriod.Checked = True Then
                Me.dtpFrom.Value = CDate(Me.cboPeriodFrom.Value)
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPrintProductProfile cboPeriodFrom_ValueChanged", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub

    Private Sub cboPeriodTo_ValueChanged(sender As Object, e As EventArgs) Handles cboPeriodTo.ValueChanged
        Try
            If Not SystemGlobals.IsNull(Me.cboPeriodTo.Value) And Me.chkUsePeriod.Checked = True Then
                ' Unlike From, which takes the period start directly, To receives the end date of
                ' the selected period, so one period selected in both combos spans that whole
                ' period.
                Me.dtpTo.Value = ReportPeriod.GetPeriodEndDate(CDate(Me.cboPeriodTo.Value))
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPrintProductProfile cboPeriodTo_ValueChanged", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub

    Private Sub cboReportOn_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboReportOn.ValueChanged
        Try
            SystemGlobals.Hourglass(True)

            ' A null category becomes 0 before conversion, so the lookup is requested with ID 0
            ' rather than failing in CInt.
            Dim cmd As SqlCommand = Me.Filter.GetFilterLookupCommand(CInt(SystemGlobals.NullToZero(Me.cboReportOn.Value)))

            SystemGlobals.FillUltraComboCmd(Me.cboProduct, cmd, "", Nothing)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPrintProductProfile cboReportOn_ValueChanged", eErrorLevel.Medium, "", False, 0)
        Finally
            SystemGlobals.Hourglass(False)
        End Try
    End Sub

    Private Function ValidateData() As Boolean
        Dim rtnVal As Boolean = False
        Try
            ' Each failed check shows the same warning, focuses the offending combo and leaves via
            ' Exit Try with rtnVal still False.
            If Me.cboReportOn.SelectedIndex = -1 Then
                MessageBox.Show(myResources.LookupResource("MSG_SelectComboItem"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.cboReportOn.Focus()
                Exit Try
            End If

            If Me.cboProduct.SelectedIndex = -1 Then
                MessageBox.Show(myResources.LookupResource("MSG_SelectComboItem"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.cboProduct.Focus()
                Exit Try
            End If

            rtnVal = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPrintProductProfile ValidateData", eErrorLevel.Low, "", False, 0)
        End Try
        Return rtnVal
    End Function

    Private Sub btnPreview_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPreview.Click
        If ValidateData() = True Then
            Try
                Dim r As New clsProductProfileReport

                r.UserID = SystemGlobals.myUser.UserID
                r.DateFrom = dtpFrom.Value
                ' EndOfDate is applied to the To date here and again for the filter content, so
                ' both carry the same upper bound.
                r.DateTo = LocalizationFunctions.EndOfDate(dtpTo.Value)
                r.ReportOn = CType(CInt(Me.cboReportOn.Value), clsProductProfileReport.eReportOn)
                ' The assessment type IDs become a comma-separated string, e.g. 3 and 7 give
                ' "3,7"; an empty list gives an empty string.
                r.AssessmentTypeIdList = String.Join(",", uxAssessmentTypes.AssessmentTypeIDs.ConvertAll(Of String)(Function(int) CStr(int)).ToArray())

                ' Categories whose lookup has IDs send the selected ID plus its display text; for
                ' other categories the ID is 0 and the combo value itself is sent as the text.
                If Filter.LookupHasId(CInt(SystemGlobals.NullToZero(Me.cboReportOn.Value))) = True Then
                    r.ProductID = CInt(cboProduct.Value)
                    r.ProductText = cboProduct.Text
                Else
                    r.ProductID = 0
                    r.ProductText = CStr(Me.cboProduct.Value)
                End If

                r.NumberOfRejections = CInt(Me.numRejections.Value)

                ' Tier filter settings are copied only when a filter is specified; otherwise the
                ' report keeps its own values for them.
                If Me.uxReportFilter.IsFilterSpecified = True Then
                    r.IsFilterApplied = uxReportFilter.IsFilterSpecified
                    r.ReportFilterID_FilterBy = uxReportFilter.ReportFilterForTier(1)
                    r.ReportFiltersText = uxReportFilter.TextForSelectedItemsInTier(1)

                    r.ReportFilterID2_FilterBy = uxReportFilter.ReportFilterForTier(2)
                    r.ReportFilters2Text = uxReportFilter.TextForSelectedItemsInTier(2)
                End If
                ' Unlike the tier settings, the filter content is set on every preview, using the
                ' same date range and assessment types as the report.
                r.ReportFilterContent = uxReportFilter.ReportFilterContent.SetProperties(dtpFrom.Value, LocalizationFunctions.EndOfDate(dtpTo.Value), uxAssessmentTypes.AssessmentTypeIDs)

                r.ViewReport(Me)
            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPrintProductProfile btnPreview_Click", eErrorLevel.High, "", False, 0)
            End Try
        End If
    End Sub

End Class

''' <summary>
''' Lets the user choose a supplier, a date range, a rejection count and optionally assessment
''' types, then builds a clsSupplierProfileReport from them and shows it. Load sets the default
''' dates, fills the supplier list, hides the assessment and filter controls when sync is enabled,
''' and applies localized captions. Preview calls ValidateData first and builds the report only when
''' it returns True. Each handler writes its errors to the shared error log instead of letting them
''' propagate. Closing the form removes it from SystemGlobals.myForms.
''' </summary>
Public Class frmPrintSupplierProfile

    ''' <summary>
    ''' Supplies the SupplierProfileDays setting that sets the default start date.
    ''' </summary>
    Private myConfig As New clsConfig
    Private Lookup As New clsDataLookup

#Region "Event Procedures"

    Private Sub frmPrintSupplierProfile_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SystemGlobals.myForms.Remove(Me, False)
    End Sub

    Private Sub frmPrintSupplierProfile_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The hourglass is turned off after the Try block, so it is reset even when a step inside
        ' fails and is logged.
        SystemGlobals.Hourglass(True)

        Try
            SystemGlobals.FormatControls(Me)

            Font = New Font("Verdana", CSng(SystemGlobals.QMSSettings("FontSize")))

            ' default the date period
            Dim default_period As Integer = CInt(SystemGlobals.NullToZero(myConfig.GetSetting(clsConfig.eOptionID.SupplierProfileDays)))

            ' NullToZero turns a missing setting into 0, and zero or a negative value falls back
            ' to one month back. A setting of 30, for example, puts From 30 days before today.
            If default_period > 0 Then

                dtpFrom.Value = Date.Today.AddDays(-default_period)

            Else

                dtpFrom.Value = Date.Today.AddMonths(-1)

            End If

            dtpTo.Value = Date.Today

            'populate combos
            SystemGlobals.FillUltraComboCmd(cboSupplier, Lookup.GetSupplierCommand(), "", Nothing)

            ' when sync is enabled the assessment type and report filter are not displayed as
            ' it defaults to Reporting type
            Dim sync_enabled As Boolean = False
            ' Sync is checked only when AppID is 2. For any other AppID the assessment and filter
            ' controls stay visible.
            If SystemGlobals.myForms.AppID = 2 Then
                sync_enabled = SystemGlobals.SyncEnabled()
            End If

            If sync_enabled Then
                Me.lblAssessmentType.Visible = False
                Me.uxAssessmentTypes.Visible = False
                Me.uxReportFilter.Visible = False
            End If

            ' This is set even when the filter is hidden, because Preview still reads its
            ' ReportFilterContent.
            uxReportFilter.ReportFilterType = ReportFilterType.Response

            SetCaptions()


        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPrintSupplierProfile Load", eErrorLevel.Medium, "", False, 0)

        End Try

        SystemGlobals.Hourglass(False)

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Function ValidateData() As Boolean

        Dim ret_val As Boolean = False

        Try

            ' Exit Try skips the assignment to ret_val, so each failed check shows its message and
            ' the function returns False.
            If cboSupplier.SelectedIndex = -1 Then
                MessageBox.Show(SystemGlobals.myResources.LookupResource("MSG_SelectComboItem"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cboSupplier.Focus()
                Exit Try
            End If

            ' Assessment types are required only while the control is visible, so a sync-enabled
            ' form skips this check.
            If uxAssessmentTypes.Visible AndAlso uxAssessmentTypes.AssessmentTypeIDs.Count = 0 Then
                MessageBox.Show(SystemGlobals.myResources.LookupResource("MSG_NoDataSelected"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Try
            End If


            ret_val = True

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPrintSupplierProfile ValidateData", eErrorLevel.Low, "", False, 0)

        End Try

        Return ret_val

    End Function

#End Region

#Region "Report Handling"

    Private Sub btnPreview_Click(sender As Object, e As EventArgs) Handles btnPreview.Click
        If ValidateData() Then

            Try

                Dim dateFrom As Date = dtpFrom.Value
                ' Only the filter content gets the EndOfDate value. The report's own DateFrom and
                ' DateTo take the raw picker values.
                Dim dateTo As Date = LocalizationFunctions.EndOfDate(dtpTo.Value)

                Dim rpt As New clsSupplierProfileReport With {
                    .UserID = SystemGlobals.myUser.UserID,
                    .SupplierId = CInt(cboSupplier.Value),
                    .DateFrom = dtpFrom.Value,
                    .DateTo = dtpTo.Value,
                    .ReportFilterContent = uxReportFilter.ReportFilterContent.SetProperties(dateFrom, dateTo, uxAssessmentTypes.AssessmentTypeIDs),
                    .NumberOfRejections = Convert.ToInt32(numRejections.Value)
                }

                rpt.ViewReport(Me)

            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPrintSupplierProfile btnPreview_Click", eErrorLevel.High, "", False, 0)

            End Try

        End If

    End Sub

#End Region

#Region "Combo Handling"

    Private Sub cbo_ItemNotInList(sender As Object, e As Infragistics.Win.UltraWinEditors.ValidationErrorEventArgs) Handles cboSupplier.ItemNotInList
        'stop not in list text being entered into combobox

        If e.InvalidText = vbNullString Then
            ' Setting RetainFocus to False for empty text lets the user leave an empty combo. Any
            ' other unmatched text keeps the control's default handling.
            e.RetainFocus = False ' no text entered in combo so no error
        End If

    End Sub

#End Region

#Region "Set Captions"

    ''' <summary>
    ''' Load calls this last, after FormatControls, so these resource strings are the captions the
    ''' user finally sees.
    ''' </summary>
    Private Sub SetCaptions()

        Me.Text = SystemGlobals.myResources.LookupResource("CAP_SupplierProfileReport")
        lblNumRejections.Text = SystemGlobals.myResources.LookupResource("CAP_NoOfRejections")
        lblDateFrom.Text = SystemGlobals.myResources.LookupResource("CAP_DateFrom")
        btnPreview.Text = SystemGlobals.myResources.LookupResource("CAP_Preview")
        btnClose.Text = SystemGlobals.myResources.LookupResource("CAP_Close")

        lblSupplier.Text = SystemGlobals.myResources.LookupResource("CAP_Supplier")
        lblDateTo.Text = SystemGlobals.myResources.LookupResource("CAP_DateTo")

        lblAssessmentType.Text = SystemGlobals.myResources.LookupResource("CAP_Assessmenttypes")

    End Sub

#End Region


End Class

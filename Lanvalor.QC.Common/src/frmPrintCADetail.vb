''' <summary>
''' Builds a corrective action detail report from a date range, a filter kind (user, group or
''' supplier) and one item picked in cboSelect. On load the range defaults to the last seven days,
''' and comma-separated "FilterBy=" and "Days=" entries in myForms.CustomAction choose the starting
''' radio button and range start. Checking a radio button refills cboSelect with the matching list,
''' so the combo follows the chosen kind. Preview runs only after ValidateData confirms that an item
''' is selected. Closing the form removes it from myForms.
''' </summary>
Public Class frmPrintCADetail

#Region "Form Events"

    Private Sub frmPrintCADetail_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        myForms.Remove(Me, False)
    End Sub

    Private Sub frmPrintCADetail_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Hourglass(True)
        Try
            FormatControls(Me)
            Dim lFont As New Font("Verdana", CSng(QMSSettings("FontSize")))
            Font = lFont

            ' The default range is seven days back through today; a positive Days= value later
            ' replaces only the start date.
            dtpFrom.Value = Date.Today.AddDays(-7)
            dtpTo.Value = Date.Today

            ' 1 means user. Any other value, including 0 from an empty entry, selects group, so
            ' supplier is never chosen at load.
            Dim lFilterBy As Integer = 1
            Dim lParamArray As String() = myForms.CustomAction.ToString().Split(","c)
            If lParamArray.Length > 0 Then
                For i As Integer = 0 To lParamArray.Length - 1
                    If lParamArray(i).StartsWith("FilterBy=") Then
                        ' Substring(9) skips the "FilterBy=" prefix, so "FilterBy=2" yields 2 and
                        ' selects group.
                        lFilterBy = CInt(NullToZero(lParamArray(i).Substring(9)))
                    End If
                    If lParamArray(i).StartsWith("Days=") Then
                        Dim lDaysPast As Integer = CInt(NullToZero(lParamArray(i).Substring(5)))
                        ' Zero or negative values keep the seven-day default. For example,
                        ' "Days=30" moves the start to 30 days before today.
                        If lDaysPast > 0 Then
                            dtpFrom.Value = Date.Today.AddDays(-lDaysPast)
                        End If
                    End If
                Next
            End If

            ' Setting Checked raises CheckedChanged, which fills cboSelect before the form is
            ' shown.
            If lFilterBy = 1 Then
                radUser.Checked = True
            Else
                radGroup.Checked = True
            End If

            SetCaptions()
        Catch lEx As Exception
            ErrLog.WriteToErrLog(lEx, "frmPrintCADetail Load", eErrorLevel.Medium, "", False, 0)
        End Try
        Hourglass(False)
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
#End Region

#Region "Radio Buttons"
    ''' <summary>
    ''' Runs both for the button being unchecked and for the one being checked, but the list always
    ''' follows whichever button is now checked. The user list preselects the current user's ID.
    ''' </summary>
    Private Sub rad_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radGroup.CheckedChanged, radUser.CheckedChanged, radSupplier.CheckedChanged
        Try
            Dim lLookup As New clsDataLookup
            If radGroup.Checked Then
                FillUltraComboCmd(cboSelect, lLookup.GetNotificationGroupsCommand(), "", Nothing)
            ElseIf radUser.Checked Then
                FillUltraComboCmd(cboSelect, lLookup.GetUsersCommand(False, ""), "", myUser.UserID)
            ElseIf radSupplier.Checked Then
                FillUltraComboCmd(cboSelect, lLookup.GetSupplierCommand(), "", Nothing)
            End If
        Catch lEx As Exception
            ErrLog.WriteToErrLog(lEx, "frmPrintCADetail rad_CheckedChanged", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    Private Sub cboSelect_ItemNotInList(sender As System.Object, e As Infragistics.Win.UltraWinEditors.ValidationErrorEventArgs) Handles cboSelect.ItemNotInList
        ' Blank text lets focus leave the combo; unmatched non-empty text keeps the event's
        ' default focus handling.
        If e.InvalidText = Nothing Then
            e.RetainFocus = False
        End If
    End Sub

#End Region

#Region "Preview"
    Private Function ValidateData() As Boolean
        Dim lValid As Boolean = False
        Try
            ' SelectedIndex -1 means nothing is chosen, so the function returns False and the
            ' preview is skipped.
            If cboSelect.SelectedIndex = -1 Then
                MessageBox.Show(myResources.LookupResource("MSG_SelectComboItem"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cboSelect.Focus()
                Exit Function
            End If
            lValid = True
        Catch lEx As Exception
            ErrLog.WriteToErrLog(lEx, "frmPrintCADetail ValidateData", eErrorLevel.Low, "", False, 0)
        End Try
        Return lValid
    End Function

    Private Sub btnPreview_Click(sender As System.Object, e As System.EventArgs) Handles btnPreview.Click

        If ValidateData() Then
            Try
                Dim lReport As New clsCorrectiveActionDetailReport
                lReport.UserID = myUser.UserID
                lReport.DateFrom = dtpFrom.Value
                lReport.DateTo = dtpTo.Value
                If radUser.Checked Then
                    lReport.FilterBy = clsCorrectiveActionDetailReport.eFilterBy.User
                ElseIf radGroup.Checked Then
                    lReport.FilterBy = clsCorrectiveActionDetailReport.eFilterBy.Group
                ElseIf radSupplier.Checked Then
                    lReport.FilterBy = clsCorrectiveActionDetailReport.eFilterBy.Supplier
                End If

                ' A null combo value becomes 0 through NullToZero before the integer conversion.
                lReport.FilterId = CInt(NullToZero(cboSelect.Value))
                lReport.ShowOsOnly = chkOutstandingOnly.Checked
                ' The report receives this form as its owner, and any failure is logged at high
                ' level instead of being raised.
                lReport.ViewReport(Me)
            Catch lEx As Exception
                ErrLog.WriteToErrLog(lEx, "frmPrintCADetail btnPreview_Click", eErrorLevel.High, "", False, 0)
            End Try
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Every caption comes from a resource lookup, so the text follows the loaded resource set
    ''' rather than the designer values.
    ''' </summary>
    Private Sub SetCaptions()

        Me.Text = myResources.LookupResource("CAP_CorrectiveActionReport")
        lblFilter.Text = myResources.LookupResource("CAP_Filter")
        lblDateFrom.Text = myResources.LookupResource("CAP_DateFrom")
        btnPreview.Text = myResources.LookupResource("CAP_Preview")
        btnClose.Text = myResources.LookupResource("CAP_Close")
        lblDateTo.Text = myResources.LookupResource("CAP_DateTo")
        radGroup.Text = myResources.LookupResource("CAP_Group")
        radUser.Text = myResources.LookupResource("CAP_User")
        chkOutstandingOnly.Text = myResources.LookupResource("CAP_ShowOutstandingOnly")
        radSupplier.Text = myResources.LookupResource("CAP_Supplier")
        lblSelect.Text = myResources.LookupResource("CAP_Select")

    End Sub

End Class

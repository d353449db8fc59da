' Lists completed assessment responses for an assessment type, a date range and an optional QA
' flag, and lets the user record a QA action against the selected response with a flag, reason,
' comments, quantities and notification choices. Load fills the lookup combos while blnLoading
' stops FillGrid, then fills the grid once in Finally; date, filter and refresh events re-run
' FillGrid, which always ends by clearing the selection. Selecting a row sets CurrentResponseID,
' reloads the shared Response object, sets quantity limits and builds the footer grid, whose rows
' get editors by data type and can feed each other's lookup parameters. Most panel visibility
' cascades through VisibleChanged handlers driven by cboAction and numQuantityAccepted.
' btnUpdate_Click validates, saves the action and footer, then either handles action 9 or saves
' quantities, and reloads the list.
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid

Public Class frmResponseAction

    ''' <summary>
    ''' Starts True so ValueChanged events raised while controls are first set up (dates, combos) do
    ''' not run FillGrid before the lookups are filled.
    ''' </summary>
    Private blnLoading As Boolean = True
    Private Lookup As New clsDataLookup
    ''' <summary>
    ''' 0 means no response is selected; FillGrid and ResetQAAction set it back to 0 and
    ''' ValidateData refuses to save while it is 0.
    ''' </summary>
    Private CurrentResponseID As Integer
    ''' <summary>
    ''' Shared by row selection, FillFooterGrid and RefreshLookup; replaced with a new instance on
    ''' each selection so the footer and its lookup parameters follow the selected response.
    ''' </summary>
    Private Response As New clsResponse
    Private myConfig As New clsConfig
    ''' <summary>
    ''' Cached result of DoesSupplierExistInHeader for the selected row; ResetNotificationOptions
    ''' and the selection handler read it so the supplier checkbox can only appear when a supplier
    ''' is recorded.
    ''' </summary>
    Private Property DoesSupplierExistForCurrentResponse As Boolean = False

#Region " Form Handling "

    Private Sub frmResponseAction_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Unregisters this form from the shared form collection once it has closed.
        SystemGlobals.myForms.Remove(Me, False)
    End Sub
#End Region
    Private Sub frmResponseAction_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Set again so the combo fills and date changes below raise events that FillGrid
            ' ignores; the single real fill happens in Finally.
            blnLoading = True
            SetCaptions()
            ' The font size comes from shared settings; if CSng cannot convert it, the Catch logs
            ' the error and Finally still loads the grid.
            Dim fntNormal As New Drawing.Font("Verdana", CSng(SystemGlobals.QMSSettings("FontSize")))
            tlpResponses.Font = fntNormal

            WinGridSettings.FormatWinGrid(gridResponses, False, False)
            SystemGlobals.FillUltraComboCmd(cboAssessmentType, Lookup.GetAssessmentTypeReportingCommand, "", Nothing)
            ' The From date is today minus the configured number of days, e.g. a setting of 7 on
            ' the 10th gives the 3rd; To is today.
            dtpFrom.Value = Date.Today.AddDays(-myConfig.GetSetting(clsConfig.eOptionID.ReportPreviousDays))

            dtpTo.Value = Date.Today
            WinGridSettings.FormatWinGrid(gridFooter, True, True)
            ' The action list is loaded with argument 0 here and reloaded the same way whenever
            ' the assessment type or flag filter changes.
            SystemGlobals.FillUltraComboCmd(cboAction, Lookup.GetQAActionCommand(0), "", Nothing)
            SystemGlobals.FillUltraComboCmd(cboReason, Lookup.GetQAActionReasonCommand, "", Nothing)
            ' The filter combo gets an "All" entry with value 0, which FillGrid treats as no flag
            ' filter; the editing flag combo instead gets a "(No)" entry.
            SystemGlobals.FillUltraComboCmd(cboFilterQAFlag, Lookup.GetQAFlagCommand, SystemGlobals.myResources.LookupResource("CAP_All"), 0)
            SystemGlobals.FillUltraComboCmd(cboQAFlag, Lookup.GetQAFlagCommand, "(" & SystemGlobals.myResources.LookupResource("CAP_No") & ")", Nothing)
            SystemGlobals.FillUltraComboCmd(cboGroup, Lookup.GetNotificationGroupsCommand, "(" & SystemGlobals.myResources.LookupResource("MSG_PleaseSelect") & ")", Nothing)
            ' Type 2 is preselected only when the list holds more than one entry and the shared
            ' form collection reports AppID 2.
            If cboAssessmentType.Items.Count > 1 And SystemGlobals.myForms.AppID = 2 Then
                cboAssessmentType.Value = 2
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmResponseAction_Load", eErrorLevel.Medium, "", False, 0)
        Finally
            ' Clearing the flag before FillGrid lets the grid load even when a lookup fill above
            ' threw.
            blnLoading = False
            FillGrid()
        End Try
    End Sub
    Private Sub tbtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnClose.Click
        Me.Close()
    End Sub
    Private Sub cbo_ItemNotInList(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.ValidationErrorEventArgs) Handles cboAssessmentType.ItemNotInList, cboFilterQAFlag.ItemNotInList, cboAction.ItemNotInList, cboReason.ItemNotInList, cboQAFlag.ItemNotInList

        ' Empty text is accepted and focus is released so the user can leave the combo blank;
        ' other unlisted text keeps the control's default handling.
        If e.InvalidText = Nothing Then
            e.RetainFocus = False
            Exit Sub
        End If
    End Sub
    Private Sub cbo_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAssessmentType.ValueChanged, cboFilterQAFlag.ValueChanged
        Try

            ' The action list is reloaded before FillGrid, whose ResetQAAction then clears and
            ' hides it until a row is picked.
            SystemGlobals.FillUltraComboCmd(cboAction, Lookup.GetQAActionCommand(0), "", Nothing)
            FillGrid()
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "cbo_ValueChanged", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub


#Region " Fill Grids "
    Private Sub FillGrid()
        ' Skipped while loading; the Load handler's Finally makes the first call.
        If Not blnLoading Then
            Try
                SystemGlobals.Hourglass(True)
                ' Clearing the ID and data source first means a failed query leaves no stale
                ' response selected.
                CurrentResponseID = 0 'clear during refresh
                gridResponses.DataSource = Nothing

                ' EndOfDate stretches the To date to the end of that day so responses on the last
                ' day are included; an unset assessment type is passed as 0.
                Dim sqlCmd As SqlClient.SqlCommand = Lookup.GetPreviousAssessmentCommand(SystemGlobals.NullToZero(cboAssessmentType.Value), dtpFrom.Value, _
                                                                                         LocalizationFunctions.EndOfDate(dtpTo.Value), _
                                                                                         Nothing, Nothing, 3)
                If Not (sqlCmd Is Nothing) Then

                    Dim dtTemp As DataTable = DataFunctions.OpenDataTable(sqlCmd)

                    'create filtered table from full range of checks
                    Dim dtFiltered As DataTable = (New DataView(dtTemp) With {.RowFilter = "Actual_QAFlagID = " & cboFilterQAFlag.Value}).ToTable

                    'optional filter by QA flag
                    If cboFilterQAFlag.Value > 0 Then
                        ' Only a positive flag value shows the filtered copy; "All" (0) shows
                        ' every row of the query.
                        WinGridSettings.FillGridFromTable(gridResponses, dtFiltered)
                    Else
                        WinGridSettings.FillGridFromTable(gridResponses, dtTemp) 'standard - no filter
                    End If

                    ' Runs after every fill: listed ID columns and any Lookup_ column are hidden,
                    ' start and end dates get the localized format, and every column is
                    ' ActivateOnly so cells can be selected but not edited.
                    With gridResponses.DisplayLayout.Bands(0)
                        For iColumn As Integer = 0 To .Columns.Count - 1
                            Select Case .Columns(iColumn).Key
                                Case "Actual_QAFlagID", "Override_QAFlagID", "NumAttachments", "IsWebCheck" 'don't need these
                                    .Columns(iColumn).Hidden = True
                                Case "StartDate", "EndDate"
                                    .Columns(iColumn).Format = LocalizationFunctions.DateTimeFormat()
                                Case Else
                                    If .Columns(iColumn).Key.StartsWith("Lookup_") Then
                                        .Columns(iColumn).Hidden = True
                                    End If
                            End Select
                            .Columns(iColumn).CellActivation = Activation.ActivateOnly
                        Next iColumn
                    End With
                    ' Column widths are fitted to the visible rows only, which keeps the resize
                    ' cheap on long result sets.
                    gridResponses.DisplayLayout.PerformAutoResizeColumns(False, PerformAutoSizeType.VisibleRows)
                    ' Clearing the active row and then calling ResetQAAction leaves nothing
                    ' selected after a refresh, so the action panel stays hidden until the user
                    ' picks a row.
                    gridResponses.ActiveRow = Nothing
                    ResetQAAction()

                End If 'sqlCmd nothing
            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "frmResponseAction FillGrid", eErrorLevel.Medium, "", False, 0)
            Finally
                SystemGlobals.Hourglass(False)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Returns the action panel to its empty state; hiding cboAction and numQuantityAccepted fires
    ''' their VisibleChanged handlers, which hide the labels, flag combo, comments, Update button
    ''' and quantity editors with them.
    ''' </summary>
    Private Sub ResetQAAction()
        CurrentResponseID = 0
        DoesSupplierExistForCurrentResponse = False
        gridFooter.Visible = False
        cboAction.Visible = False
        SystemGlobals.ClearUltraCombo(cboAction, False)
        SystemGlobals.ClearUltraCombo(cboReason, False)
        SystemGlobals.ClearUltraCombo(cboQAFlag, False)
        numQuantityAccepted.Visible = False
        ' Each Value is zeroed before its Maximum so the value is never above the new limit when
        ' the maximum drops to 0.
        numQuantityAccepted.Value = 0
        numQuantityAccepted.Maximum = 0
        numQuantityRejected.Value = 0
        numQuantityRejected.Maximum = 0
        numQuantityReplaced.Value = 0
        numQuantityReplaced.Maximum = 0
        txtComments.Text = ""
        chkNotifySupplier.Checked = False
        chkNotifySupplier.Visible = False
        chkNotifyGroup.Checked = False
        chkNotifyGroup.Visible = False
        cboGroup.Visible = False
        chkNotifyAssessor.Checked = False
        chkNotifyAssessor.Visible = False
    End Sub
#End Region

    Private Sub tbtnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnRefresh.Click
        FillGrid()
    End Sub

    Private Sub dtp_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFrom.ValueChanged, dtpTo.ValueChanged
        FillGrid()
    End Sub
    ''' <summary>
    ''' cboAction's visibility drives the rest of the panel; cboGroup shows only when group
    ''' notification is both visible and ticked, and cboReason only when it has items.
    ''' </summary>
    Private Sub cboAction_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAction.VisibleChanged
        Dim blnShow As Boolean = cboAction.Visible
        lblAction.Visible = blnShow
        lblQAFlag.Visible = blnShow
        cboQAFlag.Visible = blnShow
        lblComments.Visible = blnShow
        txtComments.Visible = blnShow
        btnUpdate.Visible = blnShow
        chkNotifySupplier.Visible = blnShow
        chkNotifyGroup.Visible = blnShow
        cboGroup.Visible = (chkNotifyGroup.Visible And chkNotifyGroup.Checked)
        chkNotifyAssessor.Visible = blnShow
        ' An empty reason list keeps cboReason hidden, and its VisibleChanged handler hides the
        ' label too.
        If cboReason.Items.Count > 0 Then
            cboReason.Visible = blnShow
        Else
            cboReason.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' The quantity editors are hidden first so they come back only if the newly selected response
    ''' has a positive received quantity.
    ''' </summary>
    Private Sub gridResponses_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles gridResponses.AfterSelectChange
        numQuantityAccepted.Visible = False

        ' No active row, as after FillGrid sets it to Nothing, clears the panel instead of loading
        ' a response.
        If gridResponses.ActiveRow Is Nothing Then
            ResetQAAction()
            Exit Sub
        End If

        ' Showing cboAction runs cboAction_VisibleChanged, which makes chkNotifyGroup visible; the
        ' show flag read below depends on that having happened first.
        cboAction.Visible = True
        ' The query must return a ResponseID column; its value is converted to Integer here.
        CurrentResponseID = gridResponses.ActiveRow.Cells("ResponseID").Value

        'Figure out if this assessment has a supplier assigned
        DoesSupplierExistForCurrentResponse = DoesSupplierExistInHeader(CurrentResponseID)

        ' The supplier checkbox follows the group checkbox's visibility, but only when the header
        ' has a supplier.
        Dim blnShow As Boolean = chkNotifyGroup.Visible
        If DoesSupplierExistForCurrentResponse Then
            chkNotifySupplier.Visible = blnShow
        Else
            chkNotifySupplier.Visible = False
        End If

        'quantities

        Try
            ' A fresh object per selection keeps no state from the previous response;
            ' FillFooterGrid and RefreshLookup later read this same instance.
            Response = New clsResponse
            Response.AssessmentTypeID = SystemGlobals.NullToZero(cboAssessmentType.Value)
            Response.ResponseID = CurrentResponseID
            Dim rowTemp As DataRow = Response.GetResponseDataRow(0)
            ' A received quantity of 0 or less leaves the quantity editors hidden, so ValidateData
            ' skips the quantity checks and btnUpdate_Click does not save quantities.
            If Response.QuantityReceived > 0 Then
                ' Each editor is capped at QuantityReceived and a stored value above it is
                ' clamped; e.g. received 10 with stored accepted 12 shows 10, stored rejected 3
                ' shows 3, and a null stored value shows 0.
                numQuantityAccepted.Maximum = CDec(Response.QuantityReceived)
                If SystemGlobals.NullToZero(rowTemp("QuantityAccepted")) > CSng(numQuantityAccepted.Maximum) Then
                    numQuantityAccepted.Value = CDec(numQuantityAccepted.Maximum)
                Else
                    numQuantityAccepted.Value = SystemGlobals.NullToZero(rowTemp("QuantityAccepted"))
                End If

                numQuantityRejected.Maximum = CDec(Response.QuantityReceived)
                If SystemGlobals.NullToZero(rowTemp("QuantityRejected")) > CSng(numQuantityRejected.Maximum) Then
                    numQuantityRejected.Value = CDec(numQuantityRejected.Maximum)
                Else
                    numQuantityRejected.Value = SystemGlobals.NullToZero(rowTemp("QuantityRejected"))
                End If

                numQuantityReplaced.Maximum = CDec(Response.QuantityReceived)
                If SystemGlobals.NullToZero(rowTemp("QuantityReplaced")) > CSng(numQuantityReplaced.Maximum) Then
                    numQuantityReplaced.Value = CDec(numQuantityReplaced.Maximum)
                Else
                    numQuantityReplaced.Value = SystemGlobals.NullToZero(rowTemp("QuantityReplaced"))
                End If
                numQuantityAccepted.Visible = True
            End If
        Catch ex As Exception
            ' A failure here is logged at low level and the footer grid is still built below.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmResponseAction gridResponses_AfterSelectChange", eErrorLevel.Low, "", False, 0)
        End Try

        ' The footer is built from the Response object loaded above for the current assessment
        ' type and response.
        FillFooterGrid()
    End Sub

    ''' <summary>
    ''' Reads the response header through lookup 1 and returns True only when Header_SourceID
    ''' converts to a non-zero integer; no table, no rows or a value ConvInteger turns into 0 give
    ''' False, and a missing column is logged and gives False.
    ''' </summary>
    Private Function DoesSupplierExistInHeader(ByVal ResponseID As Integer) As Boolean
        Dim dt As DataTable
        dt = Response.GetResponseHeaderDataLookup(1, ResponseID)
        If dt Is Nothing Then
            DoesSupplierExistInHeader = False
            Exit Function
        End If

        If dt.Rows.Count = 0 Then
            DoesSupplierExistInHeader = False
            Exit Function
        End If

        Dim rowHeader As DataRow = dt.Rows(0)

        If dt.Columns.Contains("Header_SourceID") Then
            DoesSupplierExistInHeader = (SystemGlobals.ConvInteger(rowHeader("Header_SourceID"), 0) <> 0)
        Else
            SystemGlobals.ErrLog.WriteToErrLog(Nothing, "frmResponseAction ExtractSupplierExistsFromHeader Missing Header_SourceID column from Response.GetResponseHeaderDataLookup", eErrorLevel.Medium, "", False, 0)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Applies the selected action's defaults (QA flag and the three notification checkboxes), then
    ''' sets which quantity and notification controls are shown for that action.
    ''' </summary>
    Private Sub cboAction_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAction.ValueChanged
        Dim i As Integer
        Try
            ' SelectedIndex is -1 after ResetQAAction clears the combo, so no defaults are looked
            ' up when no action is chosen.
            If cboAction.SelectedIndex = -1 Then Exit Sub 'cannot filter
            Dim clsLookup As New clsDataLookup
            i = clsLookup.GetQAAction_DefaultQAFlag(cboAction.Value)
            cboQAFlag.Value = i

            Dim SupplierCheck As Boolean
            Dim AssessorCheck As Boolean
            Dim GroupCheck As Boolean
            ' The three flags start False and are read back after this call, then copied to the
            ' checkboxes.
            clsLookup.GetQAAction_DefaultNotify(cboAction.Value, _
                                                SupplierCheck, _
                                                AssessorCheck, _
                                                GroupCheck)

            chkNotifySupplier.Checked = SupplierCheck
            chkNotifyAssessor.Checked = AssessorCheck
            ' Setting chkNotifyGroup raises CheckedChanged, which shows cboGroup when the checkbox
            ' is visible and ticked.
            chkNotifyGroup.Checked = GroupCheck

            Select Case cboAction.Value
                Case 9
                    'only show if not offline
                    If Not SystemGlobals.SyncEnabled Then
                        ' The shared Response already holds the selected row's data; the ID is set
                        ' again before the row is read.
                        Response.ResponseID = CurrentResponseID
                        Dim RowResponse As DataRow = Response.GetResponseDataRow(0)
                        If RowResponse("NotificationSent") = False Then
                            ResetNotificationOptions(True)
                        Else
                            ResetNotificationOptions(False)
                        End If
                    Else
                        ' With sync on, a response found among the unsynchronised checks sets
                        ' ShowSupplierOption False, which passes True and shows the options; any
                        ' other response hides them.
                        Dim ShowSupplierOption As Boolean = True
                        Dim clsTaskview As New clsTaskView
                        Dim dt As DataTable = clsTaskview.GetUnsynchronisedChecks
                        If Not (dt Is Nothing) Then
                            If dt.Select("ResponseID=" & CurrentResponseID).Length > 0 Then
                                ShowSupplierOption = False
                            End If
                        End If
                        ResetNotificationOptions(Not ShowSupplierOption)
                    End If
                Case 10
                    ' The replaced editor is shown only alongside the accepted and rejected
                    ' editors, so it never appears for a response with no received quantity.
                    lblQuantityReplaced.Visible = lblQuantityAccepted.Visible
                    numQuantityReplaced.Visible = numQuantityAccepted.Visible 'same column
                    ResetNotificationOptions(True)

                Case Else
                    ' Hiding the replaced editor for other actions also makes ValidateData skip
                    ' the replaced-versus-rejected check.
                    lblQuantityReplaced.Visible = False
                    numQuantityReplaced.Visible = False
                    ResetNotificationOptions(True)
            End Select

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmResponseAction cboAction_ValueChanged", eErrorLevel.Medium, "", False, 0)
        End Try

    End Sub

    Private Sub ResetNotificationOptions(ByVal blnShow As Boolean)
        Try
            ' Hidden group notification is unticked so ValidateData does not demand a group and
            ' btnUpdate_Click does not send one; unticking raises CheckedChanged, which hides
            ' cboGroup.
            If blnShow = False Then
                chkNotifyGroup.Checked = False
            End If
            chkNotifyGroup.Visible = blnShow
            chkNotifyAssessor.Visible = blnShow
            ' cboGroup is only ever shown here, never hidden; hiding is left to the checkbox's
            ' CheckedChanged handler.
            If chkNotifyGroup.Visible And chkNotifyGroup.Checked Then
                cboGroup.Visible = True
            End If
            ' The supplier checkbox needs both blnShow and a supplier in the response header.
            If DoesSupplierExistForCurrentResponse Then
                chkNotifySupplier.Visible = blnShow
            Else
                chkNotifySupplier.Visible = False
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmResponseAction ResetNotificationOptions", eErrorLevel.Low, "", False, 0)
        End Try

    End Sub

#Region " Update Record "
    ''' <summary>
    ''' Checks run in order and the first failure shows a message, focuses the offending control and
    ''' returns False; an exception is logged and also yields False because Return True is never
    ''' reached.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Try

            ValidateData = False
            If CurrentResponseID = 0 Then SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_SelectComboItem"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0) : gridResponses.Focus() : Exit Function
            If cboAction.SelectedIndex = -1 Then SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_SelectComboItem"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0) : cboAction.Focus() : Exit Function
            If cboQAFlag.SelectedIndex = -1 Then SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_SelectComboItem"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0) : cboQAFlag.Focus() : Exit Function
            If txtComments.Text.Trim.Length = 0 Then SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_TextBlank"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0) : txtComments.Focus() : Exit Function
            If numQuantityAccepted.Visible Then
                ' Accepted plus rejected must equal the received quantity held in Maximum; with 10
                ' received, 6+5=11 gives the exceeded message, 6+3=9 gives the not-met message
                ' with 9 and 10 substituted, and 7+3 passes.
                If numQuantityAccepted.Value + numQuantityRejected.Value > numQuantityAccepted.Maximum Then
                    SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_QuantityReceivedExceeded").Replace( _
                                                   "{QTYRECORDED}", CStr(numQuantityAccepted.Value + numQuantityRejected.Value)).Replace("{QTYRECEIVED}", CStr(numQuantityAccepted.Maximum)), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0) : numQuantityAccepted.Focus() : Exit Function
                ElseIf numQuantityAccepted.Value + numQuantityRejected.Value < numQuantityAccepted.Maximum Then
                    SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_QuantityReceivedNoMet").Replace( _
                                                   "{QTYRECORDED}", CStr(numQuantityAccepted.Value + numQuantityRejected.Value)).Replace("{QTYRECEIVED}", CStr(numQuantityAccepted.Maximum)), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0) : numQuantityAccepted.Focus() : Exit Function
                End If
                ' When shown, replaced may not exceed rejected; with 3 rejected, 4 replaced fails
                ' and 3 passes.
                If numQuantityReplaced.Visible Then
                    If numQuantityReplaced.Value > numQuantityRejected.Value Then
                        SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_QuantityRejectedExceeded"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0) : numQuantityReplaced.Focus() : Exit Function
                    End If
                End If
            End If
            If chkNotifyGroup.Checked Then
                ' A ticked group notification needs a real group; the "(Please select)" entry or a
                ' value of 0 counts as no choice.
                If cboGroup.SelectedIndex = -1 Or cboGroup.Value = 0 Then SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_SelectComboItem"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0) : cboGroup.Focus() : Exit Function
            End If
            Return True

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmResponseAction ValidateData", eErrorLevel.Medium, "", False, 0)
        End Try
    End Function

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        If ValidateData() Then
            Try
                ' A new response object is used for saving, separate from the shared Response used
                ' for display.
                Dim myResponse As New clsResponse
                myResponse.AssessmentTypeID = SystemGlobals.NullToZero(cboAssessmentType.Value)
                myResponse.ResponseID = CurrentResponseID

                ' The group ID is set only when group notification is ticked; the supplier and
                ' assessor flags are always copied.
                If chkNotifyGroup.Checked Then myResponse.NotificationGroupID = SystemGlobals.NullToZero(cboGroup.Value)
                myResponse.NotifySupplier = chkNotifySupplier.Checked
                myResponse.NotifyAssessor = chkNotifyAssessor.Checked

                ' Everything below runs only when the action save succeeds; otherwise the panel is
                ' left as it is and the list is not reloaded.
                If myResponse.SaveResponseAction(cboAction.Value, txtComments.Text.Trim, cboQAFlag.Value, cboReason.Value) Then 'async warn to original user
                    If gridFooter.Visible Then

                        'save any footer changes down
                        If Not (gridFooter.ActiveCell Is Nothing) Then
                            If gridFooter.ActiveCell.IsInEditMode Then
                                gridFooter.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode)
                            End If
                        End If
                        ' The bound table is the one FillFooterGrid loaded and accepted, so only
                        ' edits made since then show as changes.
                        myResponse.SaveResponseFooter(gridFooter.DataSource, myResponse.GetResponseFooterMultiple)
                    End If
                    ' For action 9 the user answers the MSG_VoidCheck question: Yes calls
                    ' UpdateResponseOpen, No calls UpdateResponseHide; quantities are not saved on
                    ' this path.
                    If cboAction.Value = 9 Then
                        Dim strMsg As String = SystemGlobals.myResources.LookupResource("MSG_VoidCheck")
                        If SystemGlobals.CustomMessageBox(strMsg, SystemGlobals.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, 0, 0) = DialogResult.Yes Then
                            If myResponse.UpdateResponseOpen Then
                                'TEST online samples can be done from the same form so treat like offline sameples                           
                                If SystemGlobals.myForms.AppID = 2 Then
                                    ' The action string takes the form
                                    ' "AssessmentTypeID=2,ResponseID=57" and is read by
                                    ' frmAssessment, opened in the separate mobile executable;
                                    ' Exit Sub then skips the post-save step, message and refresh.
                                    SystemGlobals.myForms.CustomAction = "AssessmentTypeID=" & _
                                       myResponse.GetAssessmentTypeID().ToString & _
                                       ",ResponseID=" & myResponse.ResponseID
                                    SystemGlobals.myForms.Show("Lanvalor.QC.Mobile.exe", "frmAssessment", True)
                                    Exit Sub
                                End If
                            End If
                        Else
                            ' Only the call matters here; its return value does not change what
                            ' follows.
                            If myResponse.UpdateResponseHide Then
                            End If
                        End If

                    ElseIf numQuantityAccepted.Visible Then
                        Dim rowCurrent As DataRow = myResponse.GetResponseDataRow(0)
                        ' Quantities are saved only for actions other than 9 and only while the
                        ' editors are visible; the replaced value is sent even when its editor is
                        ' hidden, holding whatever was loaded on selection.
                        myResponse.UpdateResponseQuantities(numQuantityAccepted.Value, numQuantityRejected.Value, numQuantityReplaced.Value)
                    End If

                    ' Argument 2 is passed as is; CompleteSuppressMsg, read afterwards, decides
                    ' whether the save message appears.
                    myResponse.PostSaveCompleteAction(2)
                    If Not (myResponse.CompleteSuppressMsg) Then
                        SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_SaveComplete"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 0, 0)
                    End If
                    ' Reloading the list also clears the selection and hides the panel through
                    ' ResetQAAction.
                    FillGrid()

                End If

            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "frmResponseAction btnUpdate_Click", eErrorLevel.Medium, "", False, 0)
            End Try
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Colours each response row by its actual QA flag; a null flag keeps the default appearance,
    ''' and any failure is logged at low level without stopping the grid load.
    ''' </summary>
    Private Sub gridResponses_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles gridResponses.InitializeRow
        Try

            Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow = e.Row
            If Not SystemGlobals.IsNull(row.Cells("Actual_QAFlagID").Value) Then

                row.Appearance.BackColor = SystemGlobals.QAFlagColour(row.Cells("Actual_QAFlagID").Value)
                Select Case row.Cells("Actual_QAFlagID").Value 'set dark colours white text for contrast
                    Case 1, 3
                        row.Appearance.ForeColor = Color.White
                End Select

            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmResponseAction gridResponses_InitializeRow", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub
    Private Sub numQuantityAccepted_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numQuantityAccepted.VisibleChanged
        ' The accepted editor drives the rejected editor and both labels; the replaced editor is
        ' shown only by action 10 but is always hidden here with the others.
        lblQuantityAccepted.Visible = numQuantityAccepted.Visible
        lblQuantityRejected.Visible = numQuantityAccepted.Visible
        numQuantityRejected.Visible = numQuantityAccepted.Visible
        If Not numQuantityAccepted.Visible Then 'always hide these
            lblQuantityReplaced.Visible = False
            numQuantityReplaced.Visible = False
        End If
    End Sub
    Private Sub chkNotifyGroup_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNotifyGroup.CheckedChanged
        ' cboGroup shows only when the group checkbox is both visible and ticked.
        cboGroup.Visible = (chkNotifyGroup.Visible And chkNotifyGroup.Checked)
    End Sub
    Private Sub cboReason_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboReason.VisibleChanged
        ' Keeps the reason label in step with the reason combo.
        lblReason.Visible = cboReason.Visible
    End Sub


#Region "FooterGrid"

    ''' <summary>
    ''' Loads the footer questions for the shared Response, hides internal columns, gives each row's
    ''' Response cell an editor that fits its data type or lookup, marks required rows red, and
    ''' accepts changes so only later user edits count as changes.
    ''' </summary>
    Private Sub FillFooterGrid()
        Try

            Dim dtFooter As DataTable = Nothing
            dtFooter = Response.GetAssessmentFooter()
            WinGridSettings.FillGridFromTable(gridFooter, dtFooter)
            ' With no footer table the method stops here; otherwise every column key used below
            ' must be present or the Catch logs the failure.
            If dtFooter Is Nothing Then Exit Sub

            With gridFooter.DisplayLayout.Bands(0)
                .Columns("AssessmentFooterID").Hidden = True
                .Columns("FooterText").CellActivation = Activation.ActivateOnly
                .Columns("DataTypeID").Hidden = True
                .Columns("DataLookupID").Hidden = True
                .Columns("SourceObjectColumn").Hidden = True
                .Columns("CustomLookupID").Hidden = True
                .Columns("ResponseRequired").Hidden = True
                .Columns("ResponseFooterID").Hidden = True
                .Columns("Lookup_DataTypeID").Hidden = True
                .Columns("ClearForNewCheck").Hidden = True
                .Columns("IsCombo").Hidden = True
                .Columns("AllowMultiSelect").Hidden = True

                Dim row As UltraWinGrid.UltraGridRow

                For Each row In gridFooter.Rows
                    ' iLookupID starts as the row's DataTypeID and may be replaced by
                    ' Lookup_DataTypeID for lookup rows below.
                    Dim iLookupID As Integer = row.Cells("DataTypeID").Value

                    Select Case row.Cells("DataTypeID").Value
                        Case Enumerators.DataType.SystemLookup, Enumerators.DataType.CustomLookup

                            Dim iDataLookupID As Integer = SystemGlobals.NullToZero(row.Cells("DataLookupID").Value)

                            Dim sqlCmd As SqlClient.SqlCommand = Nothing

                            If row.Cells("DataTypeID").Value = Enumerators.DataType.SystemLookup Then
                                ' System lookups get their combo from RefreshLookup, which fills
                                ' procedure parameters from other rows' answers; sqlCmd stays
                                ' Nothing on this path.
                                iDataLookupID = SystemGlobals.NullToZero(row.Cells("DataLookupID").Value)
                                If iDataLookupID > 0 Then
                                    RefreshLookup(row)
                                End If
                            Else
                                ' Custom lookups take their ID from CustomLookupID, default
                                ' IsCombo to True when null, and get a DropDownValidate combo
                                ' filled by the lookup command.
                                iDataLookupID = SystemGlobals.NullToZero(row.Cells("CustomLookupID").Value)

                                If SystemGlobals.IsNull(row.Cells("IsCombo").Value) Then row.Cells("IsCombo").Value = True

                                If iDataLookupID > 0 Then
                                    sqlCmd = Lookup.GetLookupCommand(row.Cells("DataTypeID").Value, iDataLookupID)
                                    Dim clsCombo As New Infragistics.Win.UltraWinEditors.UltraComboEditor
                                    SystemGlobals.FillUltraComboCmd(clsCombo, sqlCmd, "", Nothing)
                                    row.Cells("Response").EditorComponent = clsCombo
                                    row.Cells("Response").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate
                                End If

                            End If
                            If Not SystemGlobals.IsNull(row.Cells("Lookup_DataTypeID").Value) Then
                                ' Lookup_DataTypeID overrides the editor type when no command was
                                ' built here (every system lookup) or the row is not a combo; e.g.
                                ' a system lookup row with Lookup_DataTypeID 3 gets a date style.
                                If sqlCmd Is Nothing Or row.Cells("IsCombo").Value = False Then 'data type may have changed?
                                    iLookupID = row.Cells("Lookup_DataTypeID").Value
                                End If
                            End If
                    End Select

                    'now we have the list/lookup create the correct editor, 

                    Select Case iLookupID
                        Case 2 'boolean
                            Dim vlBools As New Infragistics.Win.ValueList
                            ' Stored values 1 and 0 are shown as localized Yes and No.
                            vlBools.ValueListItems.Add(1, SystemGlobals.myResources.LookupResource("CAP_Yes"))
                            vlBools.ValueListItems.Add(0, SystemGlobals.myResources.LookupResource("CAP_No"))
                            row.Cells("Response").ValueList = vlBools
                            row.Cells("Response").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList

                        Case 3 'date
                            row.Cells("Response").Style = UltraWinGrid.ColumnStyle.Date

                        Case 4
                            row.Cells("Response").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DateTime

                        Case 5 'time
                            row.Cells("Response").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Time

                        Case 6 'text
                            Dim clsTextEditor As New Infragistics.Win.EditorWithText
                            ' Text answers allow up to 255 characters, against 50 for unlisted
                            ' types in Case Else.
                            clsTextEditor.TextBox.MaxLength = 255
                            row.Cells("Response").Editor = clsTextEditor
                        Case 7, 8 'int, decimal
                            Dim clsNumEditor As New Infragistics.Win.UltraWinEditors.UltraNumericEditor
                            clsNumEditor.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals
                            If iLookupID = 7 Then
                                clsNumEditor.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Integer
                                ' The mask allows a sign and up to five digits, e.g. -12345.
                                clsNumEditor.MaskInput = "-nnnnn"
                            Else
                                clsNumEditor.NumericType = Infragistics.Win.UltraWinEditors.NumericType.[Double]
                                clsNumEditor.MaskInput = SystemGlobals.NumberDecimalFormat(2)
                            End If
                            clsNumEditor.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnMouseEnter
                            row.Cells("Response").EditorComponent = clsNumEditor

                        Case 9, 10 'MULTI?
                            ' A stored value of -1 is replaced by the row's ResponseText before
                            ' the combo check.
                            If SystemGlobals.NullToZero(row.Cells("Response").Value) = -1 Then
                                row.Cells("Response").Value = row.Cells("ResponseText").Value
                            End If

                            If row.Cells("IsCombo").Value = True Then
                                ' CType yields Nothing when no editor component was set, which the
                                ' next check guards; an editor of another type throws and is
                                ' logged by the Catch.
                                Dim cbo As UltraWinEditors.UltraComboEditor = CType(row.Cells("Response").EditorComponent, UltraWinEditors.UltraComboEditor)
                                ' A combo with exactly one item has that item preselected.
                                If cbo IsNot Nothing AndAlso cbo.Items.Count = 1 Then
                                    row.Cells("Response").Value = cbo.Items.Item(0).DataValue
                                End If
                            End If

                        Case Else
                            Dim clsTextEditor As New Infragistics.Win.EditorWithText
                            clsTextEditor.TextBox.MaxLength = 50
                            row.Cells("Response").Editor = clsTextEditor
                    End Select

                    ' Required rows are shown in red; Update commits the row's changes to the
                    ' bound table.
                    If row.Cells("ResponseRequired").Value = True Then
                        row.Appearance.ForeColor = Color.Red
                    End If
                    row.Update()
                Next row

                .Columns("FooterText").MinWidth = lblAction.Width '::we can drop down by remembering locn on mousedown and clickcell event
                .Columns("Response").AutoSizeEdit = DefaultableBoolean.True
                .Columns("Response").AutoSizeMode = UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
                ' The Response column is kept at least half the grid width so answers stay
                ' readable.
                .Columns("Response").MinWidth = CInt(gridFooter.Width / 2)
                .Columns("ResponseText").Hidden = True


                'TEST
                If gridFooter.Rows.Count > 0 Then
                    ' A non-empty footer is shown at 20% of the form height, e.g. 120 for a
                    ' 600-high form, with the first row active.
                    gridFooter.Visible = True
                    gridFooter.Height = CInt(Me.Height * 0.2)
                    gridFooter.ActiveRow = gridFooter.Rows(0)
                Else
                    gridFooter.Visible = False
                End If

            End With 'gridhead

            'commit to footer table
            gridFooter.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode) 'close current line

            ' AcceptChanges marks the values set during setup, such as IsCombo defaults and
            ' single-item preselects, as unchanged before the user edits.
            dtFooter = gridFooter.DataSource
            dtFooter.AcceptChanges()
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmResponseAction FillFooterGrid", eErrorLevel.Medium, "", False, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the lookup combo for a system lookup row; the procedure's parameters are derived from
    ''' the server, so each call costs a database round trip, and a null DataLookupID or Nothing
    ''' command leaves the cell's editor as it was.
    ''' </summary>
    Private Sub RefreshLookup(ByVal row As Infragistics.Win.UltraWinGrid.UltraGridRow)

        Try
            If SystemGlobals.IsNull(row.Cells("DataLookupID").Value) Then Exit Sub

            Dim sqlCmd As SqlClient.SqlCommand = Lookup.GetLookupCommand(row.Cells("DataTypeID").Value, row.Cells("DataLookupID").Value)
            If sqlCmd Is Nothing Then Exit Sub

            System.Data.SqlClient.SqlCommandBuilder.DeriveParameters(sqlCmd)
            Dim i As Integer

            For i = 0 To sqlCmd.Parameters.Count - 1

                ' Each input parameter is matched by name without "@" to the first footer row
                ' whose SourceObjectColumn equals it; that row's answer is used only when it is
                ' not null and the row is not the one being built.
                If sqlCmd.Parameters(i).Direction = ParameterDirection.Input Then

                    Dim strParameter As String = sqlCmd.Parameters(i).ParameterName.Replace("@", "")
                    'find out latest answer

                    Dim rowPar As UltraWinGrid.UltraGridRow
                    For Each rowPar In gridFooter.Rows
                        If rowPar.Cells("SourceObjectColumn").Value.ToString = strParameter Then

                            'always pick up the latest answer from another row

                            If Not SystemGlobals.IsNull(rowPar.Cells("Response").Value) And rowPar.Index <> row.Index Then

                                Select Case sqlCmd.Parameters(i).DbType
                                    Case DbType.DateTime
                                        ' DateTime parameters get the answer converted with CDate;
                                        ' other types take it unchanged.
                                        sqlCmd.Parameters(i).Value = CDate(rowPar.Cells("Response").Value)
                                    Case Else
                                        sqlCmd.Parameters(i).Value = rowPar.Cells("Response").Value
                                End Select
                            End If
                            ' The search stops at the first matching row even when its answer was
                            ' null, leaving the fallbacks below to fill the value.
                            Exit For
                        End If
                    Next

                    'See if there is still no value (it may not have been filled above, but still valid for other datetypes

                    If SystemGlobals.IsNull(sqlCmd.Parameters(i).Value) Then

                        ' Parameters still null fall back by name to the response's assessment
                        ' type, the current user or this row's custom lookup ID; any other name
                        ' stays null.
                        Select Case sqlCmd.Parameters(i).ParameterName
                            Case "@AssessmentTypeID"
                                sqlCmd.Parameters(i).Value = Response.AssessmentTypeID
                            Case "@UserID"
                                sqlCmd.Parameters(i).Value = SystemGlobals.myUser.UserID
                            Case "@CustomLookupID"
                                sqlCmd.Parameters(i).Value = SystemGlobals.NullToZero(row.Cells("CustomLookupID").Value)
                        End Select
                    End If
                End If
            Next

            'Handle the special case where if the data is SystemLookup with ID=1 (SuppliersAndDestinations) and the main config preference SupplierProfileDays 
            'is set then it allows editing of the supplier profile. In this case instead of a static combo, the combo column has an edit button added :

            If row.Cells("IsCombo").Value = True Then
                ' The combo is filled with the parameterised command, so its items depend on
                ' answers already given in other footer rows.
                Dim clsCombo As New Infragistics.Win.UltraWinEditors.UltraComboEditor
                SystemGlobals.FillUltraComboCmd(clsCombo, sqlCmd, "", Nothing)

                Dim clsConfig As New clsConfig
                ' The SupplierProfile button is added only for the suppliers-and-destinations
                ' system lookup when SupplierProfileDays is above 0; And evaluates all three
                ' tests, so the config setting is read for every combo row.
                If row.Cells("DataTypeID").Value = Enumerators.DataType.SystemLookup _
                    And SystemGlobals.NullToZero(row.Cells("DataLookupID").Value) = Enumerators.SystemLookup.SuppliersAndDestinations _
                    And SystemGlobals.NullToZero(clsConfig.GetSetting(clsConfig.eOptionID.SupplierProfileDays)) > 0 Then
                    ' SupplierProfilesDays set in config

                    'Add the button
                    Dim btn As New Infragistics.Win.UltraWinEditors.EditorButton
                    btn.Appearance.Image = SystemGlobals.myImages.LoadImage("preview_16")
                    ' The key names this button among the combo's right-hand buttons.
                    btn.Key = "SupplierProfile"

                    clsCombo.ButtonsRight.Add(btn)
                End If
                'End Button code

                row.Cells("Response").EditorComponent = clsCombo
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmResponseAction RefreshLookup", eErrorLevel.Medium, "", False, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors each Response edit into the hidden ResponseText column; Lookup_DataTypeID takes
    ''' priority and DataTypeID is used when it is 0 or null.
    ''' </summary>
    Private Sub gridFooter_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles gridFooter.AfterCellUpdate

        Try


            Dim iLookupID As Integer = SystemGlobals.NullToZero(e.Cell.Row.Cells("Lookup_DataTypeID").Value)
            If iLookupID = 0 Then iLookupID = SystemGlobals.NullToZero(e.Cell.Row.Cells("DataTypeID").Value)

            Dim objResponseText As Object

            Select Case iLookupID
                Case 3 'date
                    'format date type as string
                    If IsDate(e.Cell.Row.Cells("Response").Value) Then
                        ' Dates are stored as short date text, e.g. a chosen date stores its
                        ' ToShortDateString form; a value that is not a date stores DBNull.
                        objResponseText = CDate(e.Cell.Row.Cells("Response").Value).ToShortDateString 'store as text only - edit as date
                    Else
                        objResponseText = DBNull.Value
                    End If
                Case 4, 5, 7, 8
                    ' Date-time, time and numeric types keep the raw cell value.
                    objResponseText = e.Cell.Row.Cells("Response").Value
                Case Else
                    ' Other types store the displayed text, so combo rows save the shown item text
                    ' rather than its value.
                    objResponseText = e.Cell.Row.Cells("Response").Text
            End Select

            e.Cell.Row.Cells("ResponseText").Value = objResponseText
            ' Update commits the row so the saved footer table holds the new ResponseText.
            e.Cell.Row.Update()

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmResponseAction gridFooter_AfterCellUpdate", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Fills the form title, labels, buttons and checkboxes from the resource table; Load calls it
    ''' before anything else so captions are set before the lists are filled.
    ''' </summary>
    Private Sub SetCaptions()

        Text = SystemGlobals.myResources.LookupResource("CAP_QCOverrides")
        lblQuantityReplaced.Text = SystemGlobals.myResources.LookupResource("CAP_UpdateQuantityReplaced")
        lblQuantityRejected.Text = SystemGlobals.myResources.LookupResource("CAP_UpdateQuantityRejected")
        lblQuantityAccepted.Text = SystemGlobals.myResources.LookupResource("CAP_UpdateQuantityAccepted")
        lblComments.Text = SystemGlobals.myResources.LookupResource("CAP_Comments")
        lblQAFlag.Text = SystemGlobals.myResources.LookupResource("CAP_UpdateQAFlag")
        lblAction.Text = SystemGlobals.myResources.LookupResource("CAP_Action")
        lblDateTo.Text = SystemGlobals.myResources.LookupResource("CAP_DateTo")
        lblDateFrom.Text = SystemGlobals.myResources.LookupResource("CAP_DateFrom")
        btnUpdate.Text = SystemGlobals.myResources.LookupResource("CAP_Update")
        chkNotifyGroup.Text = SystemGlobals.myResources.LookupResource("CAP_NotifyGroup")
        chkNotifySupplier.Text = SystemGlobals.myResources.LookupResource("CAP_NotifySupplier")
        chkNotifyAssessor.Text = SystemGlobals.myResources.LookupResource("CAP_NotifyAssessor")
        lblReason.Text = SystemGlobals.myResources.LookupResource("CAP_Reason")
        tbtnRefresh.Text = SystemGlobals.myResources.LookupResource("CAP_andRefresh")
        tbtnClose.Text = SystemGlobals.myResources.LookupResource("CAP_andClose")

    End Sub

End Class

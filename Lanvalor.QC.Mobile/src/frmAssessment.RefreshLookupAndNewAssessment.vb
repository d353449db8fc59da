' Builds and refreshes lookup editors for assessment grid rows, and resets the form for a new
' assessment. RefreshLookup gets a lookup command for one row, fills its parameters from other
' header answers, then writes a single value or attaches a combo editor. The find screen and
' NewAssessment feed header answers into the grid. GetAvailableAssessments then validates the
' header, saves it as a temporary response and fills the assessment combo. The _isBinding flag
' stops RefreshLookup from overwriting responses while rows are being bound.
Imports System.ComponentModel
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Common.SystemGlobals
Imports Lanvalor.QC.Common.WinGridSettings
Imports Lanvalor.QC.Common.DataFunctions
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports Enumerators = Lanvalor.QC.Common.Enumerators

Partial Public Class frmAssessment
    Inherits Form

#Region "Member Variables"

#End Region

    ''' <summary>
    ''' Refreshes one row's lookup, either as a scalar answer or as a combo editor on its Response
    ''' cell; rows without a DataLookupID are left untouched, and any exception is logged rather
    ''' than raised to the grid event.
    ''' </summary>
    Private Sub RefreshLookup(ByVal row As UltraGridRow, ByVal grid As UltraGrid)
        Try

            If SystemGlobals.IsNull(row.Cells("DataLookupID").Value) Then
                Exit Sub
            Else
                Dim blnHasFullList As Boolean = False
                'RSC 07 - Header triggers
                Dim aCommand As SqlClient.SqlCommand
                ' RSC and Assessment rows of data type 9 use the system lookup command as
                ' returned, so none of the parameter-filling below runs for them.
                If (_assessmentFormat = SystemGlobals.eAssessmentFormat.RSC Or _assessmentFormat = SystemGlobals.eAssessmentFormat.Assessment) And row.Cells("DataTypeID").Value = 9 Then
                    aCommand = _lookup.GetAQCSystemLookup(row.Cells("DataLookupID").Value)
                Else
                    aCommand = _lookup.GetLookupCommand(row.Cells("DataTypeID").Value, row.Cells("DataLookupID").Value)
                    ' A missing command leaves the row unchanged, because there is nothing to run.
                    If aCommand Is Nothing Then
                        Exit Sub
                    End If
                    ' -- Select query default value
                    Dim j As Integer
                    ' DeriveParameters asks the server for the stored procedure's parameter list,
                    ' so the loop below sees every parameter the procedure declares, each
                    ' initially without a value.
                    SqlClient.SqlCommandBuilder.DeriveParameters(aCommand)

                    For j = 0 To aCommand.Parameters.Count - 1
                        If aCommand.Parameters(j).Direction = ParameterDirection.Input Then
                            ' Each input parameter is matched to a header row by name without the
                            ' "@": for example "@SupplierID" looks for the row whose
                            ' SourceObjectColumn is "SupplierID".
                            Dim sourceCol As String = aCommand.Parameters(j).ParameterName.Replace("@", "")
                            For Each aRow As UltraGridRow In grid.Rows
                                If aRow.Cells("SourceObjectColumn").Value.ToString = sourceCol Then
                                    ' The matching row's answer is used only when its column and
                                    ' lookup id form a registered trigger key, such as
                                    ' "SupplierID|5", the row has a response, and it is not the
                                    ' row being refreshed.
                                    If AssessmentHeaderSourceTriggers.ContainsKey(sourceCol & "|" & SystemGlobals.ConvString(aRow.Cells("DataLookupID").Value)) _
                                        AndAlso (Not SystemGlobals.IsNull(aRow.Cells("Response").Value) And aRow.Index <> row.Index) Then
                                        Select Case aCommand.Parameters(j).DbType
                                            Case DbType.DateTime
                                                aCommand.Parameters(j).Value = CDate(aRow.Cells("Response").Value)
                                            Case Else
                                                aCommand.Parameters(j).Value = aRow.Cells("Response").Value
                                        End Select
                                    End If
                                    ' Only the first row with a matching SourceObjectColumn is
                                    ' considered, whether or not its value was taken.
                                    Exit For
                                End If
                            Next
                            ' Parameters still without a value after the grid scan fall back to
                            ' form-level values; any other name stays empty and is passed as such.
                            If SystemGlobals.IsNull(aCommand.Parameters(j).Value) Then
                                Select Case aCommand.Parameters(j).ParameterName
                                    Case "@AssessmentTypeID"
                                        aCommand.Parameters(j).Value = _response.AssessmentTypeID
                                    Case "@UserID"
                                        aCommand.Parameters(j).Value = SystemGlobals.myUser.UserID
                                    Case "@CustomLookupID"
                                        aCommand.Parameters(j).Value = SystemGlobals.NullToZero(row.Cells("CustomLookupID").Value)
                                    ' The @FullList parameter does not get a value here; it only
                                    ' decides whether the combo later gets the "..." full list
                                    ' button.
                                    Case "@FullList"
                                        If aCommand.Parameters(j).Value = False Then blnHasFullList = True
                                End Select
                            End If
                        End If
                    Next j
                End If
                ' Non-combo rows store the command's single result as both value and display text;
                ' during binding the saved answer is kept instead.
                If row.Cells("IsCombo").Value = False Then
                    If Not _isBinding Then
                        Dim commandResult As Object = ResultOfCommand(aCommand, True)
                        row.Cells("Response").Value = commandResult
                        row.Cells("ResponseText").Value = commandResult
                        ' Update commits the cell changes to the underlying data row right away.
                        row.Update()
                    End If
                Else
                    ' create combo
                    Dim cbo = CreateUltraComboEditor()
                    ' The combo's items come from the full result table of the same parameterised
                    ' command.
                    SystemGlobals.FillUltraComboCmd(cbo, ResultOfCommandDT(aCommand))

                    'Add supplier profile button if lookup is of supplier type
                    If row.Cells("DataTypeID").Value = Enumerators.DataType.Supplier _
                        And SystemGlobals.NullToZero(row.Cells("DataLookupID").Value) = SystemGlobals.eSupplierLookup.Supplier _
                        And SystemGlobals.NullToZero(_config.GetSetting(clsConfig.eOptionID.SupplierList)) > 0 Then
                        ' The supplier profile button is only added for supplier-type supplier
                        ' lookups when the SupplierList setting is greater than zero.
                        Dim aButton = New EditorButton
                        aButton.Appearance.Image = SystemGlobals.myImages.LoadImage("icon_reports_16")
                        aButton.Key = "SupplierProfile"
                        cbo.ButtonsRight.Add(aButton)
                    End If

                    'Add product profile button if lookup is of product type
                    AddProductProfileButtonToRowWithCombo(row, cbo)

                    'Add full list button if needed
                    If blnHasFullList Then
                        Dim aButton As New EditorButton
                        aButton.Text = "..."
                        aButton.Key = "ComboFullList"
                        aButton.ButtonStyle = UIElementButtonStyle.VisualStudio2005Button
                        aButton.Appearance = _buttonAppearance
                        cbo.ButtonsRight.Add(aButton)
                    End If

                    'Always add the popup button on combos
                    Dim aButtonX = New EditorButton
                    aButtonX.Appearance.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
                    aButtonX.Appearance.BackColor = _lanvalorGreen
                    aButtonX.Appearance.Image = SystemGlobals.myImages.LoadImage("inline_lookup")
                    aButtonX.ButtonStyle = UIElementButtonStyle.VisualStudio2005Button
                    aButtonX.Key = "ComboPopup"
                    cbo.ButtonsRight.Add(aButtonX)

                    ' Header and footer grids route button clicks to different handlers, so the
                    ' grid passed in decides which one the new combo gets.
                    If grid Is gridHeader Then
                        AddHandler cbo.EditorButtonClick, AddressOf ComboButtonAction_Header
                    Else
                        AddHandler cbo.EditorButtonClick, AddressOf ComboButtonAction_Footer
                    End If
                    ' The combo is attached as the cell's editor before any value is set, so the
                    ' Response text below is resolved through the combo's items.
                    SetEditorComponent(row.Cells("Response"), cbo)
                    'assign combo editor as grid's edit control
                    If _isBinding Then
                        ' While binding, the combo is attached but the saved response is kept, so
                        ' stored answers are not replaced with defaults.
                        Exit Sub
                    Else
                        ' A combo with exactly one item is auto-answered with that item; zero or
                        ' several items clear the response so the user must choose.
                        If cbo.Items.Count = 1 Then
                            row.Cells("Response").Value = cbo.Items(0).DataValue ' = assign only single list item to response value
                            Dim dtLookupID As Integer = SystemGlobals.NullToZero(row.Cells("DataLookupID").Value)
                            Select Case _assessmentFormat
                                Case SystemGlobals.eAssessmentFormat.RSC
                                    'Do nothing when rsc always take first response

                                Case Else
                                    ' Outside RSC, auto-selecting the only item also fires that
                                    ' lookup's triggers, so rows that depend on it are refreshed
                                    ' as if the user had picked it.
                                    TriggerLookup(dtLookupID, cbo.Items(0).DataValue, False, grid)

                            End Select

                        Else
                            row.Cells("Response").Value = DBNull.Value
                        End If
                        ' ResponseText takes the combo's display text for the chosen value, or is
                        ' emptied along with a cleared response.
                        row.Cells("ResponseText").Value = row.Cells("Response").Text
                        row.Update()

                    End If

                End If

            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment RefreshLookup")
        End Try
    End Sub
    ''' <summary>
    ''' Opens the header search dialog and, on OK, copies the chosen record's lookup columns into
    ''' the header grid, then refreshes the available assessments without messages.
    ''' </summary>
    Private Sub LaunchFindScreen()
        Dim frm As frmHeaderLookup = Nothing
        Try

            'Launch the find screen
            frm = New frmHeaderLookup
            frm.AssessmentTypeID = _response.AssessmentTypeID

            If frm.ShowDialog(SystemGlobals.myForms.AppMDIForm) = Windows.Forms.DialogResult.OK Then

                SystemGlobals.Hourglass(True)

                'Update the header grid based on selected criteria
                For Each aCell As UltraGridCell In frm.SelectedRow.Cells
                    ' The "Lookup_Multi_" test must come before the "Lookup_" test, because multi
                    ' columns also start with "Lookup_" and would otherwise be taken as single
                    ' values.
                    If aCell.Column.Key.StartsWith("Lookup_Multi_") Then
                        Dim lookupSourceObjectValue As String = aCell.Column.Key.Substring("Lookup_Multi_".Length)
                        'Lookup the assessmentheaderId
                        Dim AssessmentHeaderId As Integer
                        ' The last header row whose SourceObjectColumn matches supplies the id;
                        ' with no match the id stays 0.
                        For Each aRow As UltraGridRow In gridHeader.Rows
                            If aRow.Cells("SourceObjectColumn").Text = lookupSourceObjectValue Then
                                AssessmentHeaderId = aRow.Cells("AssessmentHeaderID").Value
                            End If
                        Next
                        ' Multi values arrive as comma-separated "text=id" pairs: "Red=3" gives
                        ' index 3, Multi_Text "Red" and Multi_SourceID "3". An item with no "="
                        ' makes Substring throw, and the Catch below logs it.
                        For Each aItem As String In aCell.Value.Split(","c)
                            Dim myindex As Integer = aItem.IndexOf("="c)
                            Dim aDataRow As DataRow = _headerMultiple.NewRow
                            aDataRow("AssessmentHeaderID") = AssessmentHeaderId
                            aDataRow("Multi_SourceID") = aItem.Substring(myindex + 1)
                            aDataRow("Multi_Text") = aItem.Substring(0, myindex)
                            _headerMultiple.Rows.Add(aDataRow)
                        Next

                    ElseIf aCell.Column.Key.StartsWith("Lookup_") Then
                        Dim lookupSourceObjectValue As String = aCell.Column.Key.Substring("Lookup_".Length)
                        For Each aRow As UltraGridRow In gridHeader.Rows
                            If aRow.Cells("SourceObjectColumn").Text = lookupSourceObjectValue Then
                                ' A single lookup value is copied into the Response of every
                                ' header row with that SourceObjectColumn.
                                aRow.Cells("Response").Value = aCell.Value
                            End If
                        Next
                    End If
                Next

                'Now redo the availability logic
                GetAvailableAssessments(False)

            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment tbtnFind_Click")
        Finally
            ' The Finally resets the cursor and disposes the dialog on OK, cancel or error alike.
            SystemGlobals.Hourglass(False)
            If frm IsNot Nothing Then frm.Dispose()
        End Try
    End Sub
    Private Sub tbtnFind_Click(sender As Object, e As EventArgs) Handles tbtnFind.Click
        LaunchFindScreen()
    End Sub

    Private Sub tbtnNew_Click(sender As Object, e As EventArgs) Handles tbtnNew.Click
        NewAssessment()
        ' The copy button is shown only for non-WEB formats that allow copying header questions;
        ' it is not hidden again here.
        If _response.GetAssessmentFormat <> SystemGlobals.eAssessmentFormat.WEB And _response.HeaderQuestionsCopy Then
            tbtnCopy.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Resets every tab of the form to a blank response, offering to save unsaved changes first
    ''' when dataWarning is True.
    ''' </summary>
    Private Sub NewAssessment(Optional ByVal dataWarning As Boolean = True)

        Try
            'Reset all variables to initial state
            _qaFlagId = 0
            _currentCheckSuffix = 1

            'Check for data loss
            If dataWarning AndAlso (IsGridModified(gridHeader) Or IsGridModified(gridAssessment) _
           Or IsDataTableModified(_assessmentSamples) Or IsDataTableModified(_assessmentCas) _
           Or IsGridModified(gridLabelCheck) _
           Or IsGridModified(gridShelfLife)) _
           AndAlso CustomMessageBox(myResources.LookupResource("MSG_SaveChanges"), ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                If Not SaveAssessment(False) Then
                    Exit Sub
                End If
            End If

            SetAssessmentTabText(myResources.LookupResource("CAP_Assessment"))

            ' The new response's start time is taken when the form is reset, not when the
            ' assessment is started.
            _response.StartTime = Now

            'Start a new response
            _response.ResponseID = 0
            _response.ResponseStatus = 0


            'Get active assessments now that header fields are set
            ClearUltraCombo(cboAssessment, True)
            If cboAssessmentTop.Visible Then
                ' The top assessment combo is filled only once, with the command that ignores the
                ' header target, and is reused on later resets.
                If cboAssessmentTop.Items.Count = 0 Then
                    FillUltraComboCmd(cboAssessmentTop, _response.GetActiveAssessmentCommand_NoTarget)
                End If
            End If

            'Clear RESPONSE variables
            _repeatCheck = False

            'Clear ASSESSMENT fields
            tvQuestions.Nodes.Clear()
            splAssessment.Panel1Collapsed = True
            gridAssessment.DataSource = Nothing
            txtComments.Text = ""
            txtQuestionGuidance.Visible = False
            btnQuestionGuidance.Visible = False


            radQARed.Checked = False
            radQAAmber.Checked = False
            radQAGreen.Checked = False
            txtQAScore.Text = "" 'D1471
            _response.QuantityChecked = 0
            _response.QuantityReceived = 0
            numQuantityAccepted.Value = 0
            ' Maximums are zeroed along with values so no quantity can be entered until a new
            ' assessment sets the received amount.
            numQuantityAccepted.Maximum = 0
            numQuantityRejected.Value = 0
            numQuantityRejected.Maximum = 0
            numQuantityAccepted.Visible = False
            lblQAFlag_Status.BackColor = Color.Gray
            lblQAFlag_Status.Text = QAFlagText(SystemGlobals.eQAFlag.NotEntered)

            'Clear LABEL CHECK fields
            gridLabelCheck.DataSource = Nothing
            txtLabelCheckComments.Text = ""
            txtLabelCheckGuidance.Visible = False
            btnLabelCheckGuidance.Visible = False
            lblLabelCheckStatus.Tag = 0

            'Clear SHELF LIFE fields
            ClearUltraCombo(cboShelfLifeDay, True)
            gridShelfLife.DataSource = Nothing
            txtShelfLifeComments.Text = ""
            txtShelfLifeGuidance.Visible = False
            btnShelfLifeGuidance.Visible = False
            radShelfLifeRed.Checked = False
            radShelfLifeAmber.Checked = False
            radShelfLifeGreen.Checked = False
            'Multicheck

            txtMultiCheckGuidance.Visible = False
            btnMultiCheckGuidance.Visible = False

            gridMultiCheck.DataSource = Nothing
            FillFooterGrid()
            'Clear OVERALL fields
            txtComments_Overall.Text = ""
            radGreen_Overall.Checked = False
            radAmber_Overall.Checked = False
            radRed_Overall.Checked = False
            txtScore_Overall.Text = ""
            numQtyAccepted_Overall.Value = 0
            numQtyAccepted_Overall.Maximum = 0
            numQtyRejected_Overall.Value = 0
            numQtyRejected_Overall.Maximum = 0
            numQtyReplaced_Overall.Value = 0
            numQtyReplaced_Overall.Maximum = 0
            numQtyAccepted_Overall.Visible = False
            cboAction.SelectedItem = Nothing

            ' Navigating to about:blank clears any specification page left from the previous
            ' assessment.
            webSpec.Navigate("about:blank")

            'Clear database tables
            _response.AssessmentID = 0
            FillHeaderGrid(False)
            btnStartAssessmentTop.Enabled = True
            btnStartAssessment.Enabled = True

            'CAS and attachments
            _assessmentCas = _correctiveAction.GetCorrectiveActions_ByResponse(0)
            _assessmentAttachments = _attachment.GetAttachments(SystemGlobals.eAttachmentSource.eAssessment, 0)
            _correctiveActionAttachments = _attachment.GetAttachments(SystemGlobals.eAttachmentSource.eCorrectiveAction, 0)

            'Turn off focus to allow call to SelectNextGridRow to set the grid focus (otherwise first cell in the row is selected not first row)
            tbcAssessment.SelectedTab = tabHeader
            SelectNextGridRow(gridHeader)
            tbtnAttachment.ForeColor = Color.Black
            _response.CompleteSuppressMsg = False
            _packsAreEntered = False
            ' Some assessment types start with the header search, so the find screen opens as soon
            ' as the form is reset.
            If _lookup.GetAssessmentTypeStartAction(_response.AssessmentTypeID) = clsDataLookup.AssessmentTypeStartAction.LaunchHeaderSearch Then
                LaunchFindScreen()
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment NewAssessment")
        End Try

    End Sub

    Private Sub btnGetAssessments_Click(sender As Object, e As EventArgs) Handles btnGetAssessments.Click
        GetAvailableAssessments(True)
    End Sub
    ''' <summary>
    ''' Validates every header row, saves the header as a temporary response, then fills
    ''' cboAssessment with the assessments that header allows; blnShowMessage controls validation
    ''' and "none available" messages.
    ''' </summary>
    Private Sub GetAvailableAssessments(ByVal blnShowMessage As Boolean)
        Try

            ' The combo is emptied first, so a failed validation or save leaves no stale choices.
            ClearUltraCombo(cboAssessment, True)

            'Validate current grid row
            If gridHeader.ActiveCell IsNot Nothing AndAlso gridHeader.ActiveCell.IsInEditMode Then
                ' Leaving edit mode commits the value being typed, so the validation below sees
                ' it.
                gridHeader.PerformAction(UltraGridAction.ExitEditMode)
            End If

            For Each aRow As UltraGridRow In gridHeader.Rows
                ' Validation stops at the first invalid row, leaving the combo empty.
                If Not ValidateGridRow(gridHeader, aRow, blnShowMessage, False) Then Exit Sub
            Next

            SystemGlobals.Hourglass(True)

            ' The active-assessment command runs against this saved temporary header, so the save
            ' must succeed before the combo is filled.
            If Not _response.SaveTempResponseHeader(gridHeader.DataSource, True) Then
                Exit Sub
            End If

            FillUltraComboCmd(cboAssessment, _response.GetActiveAssessmentCommand)

            SystemGlobals.Hourglass(False)

            ' No message is shown when the method runs silently, as after the find screen; a
            ' single result is selected automatically.
            If cboAssessment.Items.Count = 0 And blnShowMessage Then
                CustomMessageBox(myResources.LookupResource("MSG_NoAssessmentsAvailable"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf cboAssessment.Items.Count = 1 Then
                'Auto-select the only available assessment
                cboAssessment.SelectedIndex = 0
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment GetAvailableAssessments", ErrorLevel:=eErrorLevel.Fatal)
        Finally
            ' The Finally also resets the cursor after the early exits above.
            SystemGlobals.Hourglass(False)
        End Try

    End Sub
    ''' <summary>
    ''' Shared by four combos: typed text that matches no item warns and keeps focus, while empty
    ''' text lets focus leave with no selection.
    ''' </summary>
    Private Sub cbo_ItemNotInList(sender As Object, e As ValidationErrorEventArgs) Handles cboAssessment.ItemNotInList, cboShelfLifeDay.ItemNotInList, cboAssessmentTop.ItemNotInList, cboAction.ItemNotInList
        If e.InvalidText = "" Then
            e.RetainFocus = False
        Else
            CustomMessageBox(myResources.LookupResource("MSG_SelectComboItem"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            e.RetainFocus = True
        End If
    End Sub

    ' This function can be used to create an auto-complete answer for a multicheck AQC response
    Private Function CreateDTMultiCheckAQCAutoComplete(ByVal responseGuid As Guid, ByVal flag As SystemGlobals.eQAFlag, ByVal comment As String) As DataTable
        ' Builds auto-complete answers as (DataSource, Sys_Question, Response_1) rows: the target
        ' table, the field and its value.
        Dim mydataTable As New DataTable

        mydataTable.Columns.Add("DataSource", GetType(String))
        mydataTable.Columns.Add("Sys_Question", GetType(String))
        mydataTable.Columns.Add("Response_1", GetType(String))
        ' The flag is stored as its integer, and the string column keeps it as text, such as "2"
        ' for a flag value of 2.
        mydataTable.Rows.Add("QMS_Response", "Actual_QAFlagID", CInt(flag))
        mydataTable.Rows.Add("QMS_Response", "Comments", comment)
        Return mydataTable

    End Function
End Class

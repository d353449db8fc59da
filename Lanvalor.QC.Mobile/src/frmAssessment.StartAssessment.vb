Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Common.SystemGlobals

Imports InstrumentHandlers.Pit60TTInstrument

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors

Imports System.Math
Imports System.Text.RegularExpressions

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

    Private Sub btnStartAssessment_Click(sender As Object, e As System.EventArgs) Handles btnStartAssessment.Click
        'Save the header and start the assessment
        Try

            If cboAssessment.Value > 0 Then

                ' Clear any AQC link from an earlier start so it cannot carry over to this
                ' response.
                _response.AQCResponseGUID = Guid.Empty
                _response.AssessmentID = SystemGlobals.NullToZero(cboAssessment.Value)

                'Save the header to temp database and pick it up on complete
                If Not _response.SaveTempResponseHeader(gridHeader.DataSource, False) Then Exit Sub

                Dim assType As clsAssessmentType = clsAssessmentTypeCollection.ByID(myUser.UserID, _response.AssessmentTypeID)

                If assType.CanLinkAQC Then

                    'Prompt the user if there is an accepted AQC response.
                    Dim oTable As DataTable = _response.GetPreviousAQCResponses(0)

                    If oTable.Rows.Count > 0 Then
                        Dim fCheck As New frmPreviousChecks
                        fCheck.PreviousChecksDataTable = oTable
                        Dim dr As DialogResult = fCheck.ShowDialog(myForms.AppMDIForm)
                        Dim gAQCResponseGUID As Guid = fCheck.AQCResponseGUID
                        Dim passFail As eQAFlag = fCheck.QAFlagID

                        ' The GUID and QA flag are read before the dialog is disposed.
                        fCheck.Dispose()
                        If dr = DialogResult.Yes Then
                            Dim comments As String = myResources.LookupResource("MSG_AcceptedAsAQC")
                            _response.AQCResponseGUID = gAQCResponseGUID
                            Me.SetUiQaFlag(passFail)
                            Me.SetUiComments(comments)

                            If assType.IsMultiCheck Then
                                'If we are doing an AQC multi-check assessment
                                'won't be checking the AQC settings 
                                'Create a Multi-Check response object to store the responses
                                _dtMultiCheck = CreateDTMultiCheckAQCAutoComplete(gAQCResponseGUID, passFail, comments)
                            End If

                            ' An accepted AQC completes the response straight away, so no question
                            ' layout is opened.
                            tbtnComplete_Click(Nothing, Nothing)
                            Exit Sub
                        End If

                    End If
                    oTable.Dispose()
                End If

                ' Reached when AQC linking is not allowed, nothing was found, or the user declined
                ' it.
                Dim tbl As DataTable = _response.GetPreviousResponses(0)

                'Check if there are previous responses and prompt how to start assessment
                If tbl.Rows.Count > 0 AndAlso CustomMessageBox(myResources.LookupResource("MSG_PreviousAssessment").Replace("{PREVIOUSCOUNT}", tbl.Rows.Count.ToString), ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, 0, 0) = DialogResult.Yes Then
                    ' Resuming always picks the first returned row.
                    _response.ResponseID = CInt(tbl.Rows(0)("ResponseID"))
                    BindAssessment()
                Else
                    'Check if we are doing a repeat check assessment
                    If NullToZero(_config.GetSetting(clsConfig.eOptionID.RepeatRate)) > 0 Then
                        tbl = _response.GetRepeatCheckResponses(0)
                        ' The repeat-check lookup may return Nothing, so check it before counting
                        ' rows.
                        If Not tbl Is Nothing AndAlso tbl.Rows.Count > 0 Then
                            Dim response As DialogResult = CustomMessageBox(myResources.LookupResource("MSG_RepeatCheck").Replace("{PREVIOUSCOUNT}", tbl.Rows.Count.ToString), ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, 0, 0)
                            If response = DialogResult.Yes Then
                                _repeatCheck = True
                            End If
                        End If
                    End If

                    'Need to reload the assessment each time as previous assessments may need to be loaded for user
                    LoadGuidance(_response.AssessmentID)
                    FillAssessmentGrid()
                End If

                SetAssessmentTabText(cboAssessment.Text)

                Select Case _response.GetAssessmentFormat
                    Case eAssessmentFormat.LabelCheck
                        tbcAssessment.SelectedTab = tabLabelCheck
                    Case eAssessmentFormat.ShelfLife
                        tbcAssessment.SelectedTab = tabShelfLife
                    ' Barcode and Audio share the multi-check tab and its section filter.
                    Case eAssessmentFormat.MultiCheck, eAssessmentFormat.Barcode, eAssessmentFormat.Audio
                        tbcAssessment.SelectedTab = tabMultiCheck

                        'Added to handle Multi-check sections
                        FillUltraComboCmd(cboQuestionSection, _lookup.GetQuestionSectionCommand(_response.AssessmentID), myResources.LookupResource("CAP_All"), Nothing)
                        ' With only one entry there is nothing to choose between, so the selector
                        ' and its label are hidden.
                        If (cboQuestionSection.Items.Count = 1) Then
                            cboQuestionSection.Visible = False
                            Me.lblQuestionSection.Visible = False
                        End If

                    Case Else
                        tbcAssessment.SelectedTab = tabAssessment
                End Select

                ' Disabled so the same header cannot be started twice.
                btnStartAssessment.Enabled = False
            Else
                CustomMessageBox(myResources.LookupResource("MSG_SelectAssessment"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2, 0, 0)
            End If
        Catch ex As Exception
            ' Errors are logged but not rethrown, so the form stays open as it is.
            ErrLog.WriteToErrLog(ex, "frmAssessment btnStartAssessment_Click", eErrorLevel.High, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the main tab title from the chosen assessment name, falling back to "Assessment" when
    ''' the name is empty. Errors are logged at low level and the title is left as it was.
    ''' </summary>
    Private Sub SetAssessmentTabText(ByVal txt As String)
        Try
            'to avoid the right hand side of the tab being other the actual area to click on we do crazy handling of length
            'if the string is too long, find the (vXX...) part at the end and strip out the rest of the string piece by piece until it 'fits'.
            If String.IsNullOrEmpty(txt) Then
                txt = "Assessment"
            End If

            Dim ts As String = txt
            ' Only titles longer than 30 characters are shortened. Shorter ones are used
            ' unchanged.
            If ts.Length > 30 Then
                'Look for a version at the end
                Dim verMatch As Match = Regex.Match(txt, "(.*)(v[0-9\.]*)$")
                If verMatch.Success Then
                    Dim vers As String = verMatch.Groups(2).Value
                    ts = verMatch.Groups(1).Value
                    ' Keeps 29 minus the version length plus one characters, then adds "… " and
                    ' the version, so the title stays near 30 characters. Example: a 40-character
                    ' name ending "v1.2" keeps 24 characters, trims trailing commas, dots and
                    ' spaces, then appends "… v1.2".
                    ts = txt.Substring(0, 29 - (vers.Length + 1)).TrimEnd(","c, "."c, " "c) + "… " + vers
                Else
                    'Just truncate the string
                    ts = txt.Substring(0, 29).TrimEnd(","c, "."c, " "c) + "…"
                End If
            End If
            ' The " {F2}" suffix is added to every title, shortened or not.
            Me.tabAssessment.Text = ts + " {F2}"
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment SetAssessmentTabText", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub

End Class

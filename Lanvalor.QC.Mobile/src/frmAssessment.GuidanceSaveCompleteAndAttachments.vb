' Handles the assessment form's guidance buttons, score validation, Save and Complete toolbar
' actions, and the attachment rule check. The guidance handler takes a URL from the clicked
' button's Tag or from guidance rows fetched through _response. It rewrites server URLs to an
' offline location read from the registry, then opens either a detail dialog for several rows or a
' single guidance viewer. Save and Complete first commit pending gridMultiCheck edits, then call
' SaveAssessment. ValidateAssessmentAttachment maps the assessment type's requirement code to a
' check on _assessmentAttachments, and returns False to block.
Imports System.ComponentModel
Imports System.IO
Imports Lanvalor.QC.Common

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Control Methods"

    ''' <summary>
    ''' One handler serves six buttons. The sender picks which text box supplies the guidance text,
    ''' and for the question and multi-check buttons it picks which grid's active row gives the ID
    ''' used to fetch guidance rows.
    ''' </summary>
    Private Sub btnGuidance_Click(sender As Object, e As EventArgs) Handles btnAssessmentProcedure.Click,
                                                                            btnAssessmentGuidance.Click,
                                                                            btnQuestionGuidance.Click,
                                                                            btnLabelCheckGuidance.Click,
                                                                            btnShelfLifeGuidance.Click,
                                                                            btnMultiCheckGuidance.Click
        Try
            Dim myURL As String
            Dim myString As String
            Dim myButton As Button
            Dim dtGuidance As DataTable = Nothing

            myButton = CType(sender, Button)

            ' The Tag holds the default URL; guidance rows fetched below can replace it.
            myURL = ConvString(myButton.Tag)

            myString = ""

            If sender Is btnLabelCheckGuidance Then
                myString = txtLabelCheckGuidance.Text
            ElseIf sender Is btnQuestionGuidance Then
                myString = txtQuestionGuidance.Text
                dtGuidance = _response.GetAssessmentQuestion_Guidance(CInt(NullToZero(gridAssessment.ActiveRow.Cells("AssessmentQuestionID").Value)))

                ' When _specStorageMode is above zero, the handler switches to the spec tab and
                ' returns before any dialog opens.
                If _specStorageMode > 0 Then
                    'Spec is the assessment view, we don't need to show a popup
                    tbcAssessment.SelectedTab = tabSpec
                    Exit Sub
                End If
            ElseIf sender Is btnShelfLifeGuidance Then
                myString = txtShelfLifeGuidance.Text
            ElseIf sender Is btnMultiCheckGuidance Then
                myString = txtMultiCheckGuidance.Text
                dtGuidance = _response.GetAssessmentQuestion_Guidance(CInt(NullToZero(gridMultiCheck.ActiveRow.Cells("AssessmentSourceID").Value)))
            Else
                myString = txtAssessmentGuidance.Text
            End If

            ' The registry wrapper is created on first use and kept in myReg for later calls.
            If (myReg) Is Nothing Then myReg = New clsRegistry

            Dim ServerURL As String = ConvString(myReg.GetValue("Guidance_ServerURL"))
            Dim OfflineURL As String = ConvString(myReg.GetValue("Guidance_OfflineURL"))

            ' With more than one row, each non-null GuidanceURL is rewritten in place, the whole
            ' table goes to frmViewGuidanceDetail, and the handler ends there. Example: with
            ' ServerURL "srv" and OfflineURL "D:\g", "srv/a%20b.pdf" becomes "D:\g/a%20b.pdf",
            ' then "D:\g\a b.pdf".
            If Not dtGuidance Is Nothing Then
                If dtGuidance.Rows.Count > 1 Then
                    ' The rewrite runs only when both registry values are non-empty; otherwise the
                    ' URLs stay as stored.
                    If ServerURL.Length > 0 And OfflineURL.Length > 0 Then
                        For Each r As DataRow In dtGuidance.Rows
                            If Not IsNull(r("GuidanceURL")) Then
                                myURL = CType(r("GuidanceURL"), String)
                                myURL = myURL.Replace(ServerURL, OfflineURL)
                                If OfflineURL.Contains("\") Then
                                    myURL = myURL.Replace("/", "\")
                                    myURL = myURL.Replace("%20", " ")
                                End If

                                r("GuidanceURL") = myURL
                            End If
                        Next
                    End If

                    Dim f As New frmViewGuidanceDetail

                    f.GuidanceDataTable = dtGuidance
                    f.ShowDialog(myForms.AppMDIForm)
                    Exit Sub
                ElseIf dtGuidance.Rows.Count = 1 And IsNull(myURL) Then
                    Dim r As DataRow = dtGuidance.Rows(0)

                    If Not IsNull(r("AttachmentFileName")) Then
                        Dim path As String

                        path = My.Computer.FileSystem.SpecialDirectories.Temp + "\" + r("AttachmentFileName")

                        Dim bytStream() As Byte = CType(r("Attachment"), Byte())

                        ' Any earlier copy is deleted so the file holds only this attachment's
                        ' bytes.
                        If File.Exists(path) Then File.Delete(path)
                        Dim fsWriter As New FileStream(path, FileMode.Create, FileAccess.Write)
                        fsWriter.Write(bytStream, 0, bytStream.Length)
                        fsWriter.Close()
                        ' myURL takes the path only if the file exists after writing.
                        If File.Exists(path) Then
                            myURL = path
                        End If

                    End If
                End If
            End If

            ' The viewer opens when either a URL or guidance text is present; with neither,
            ' nothing is shown. The single URL gets the same offline rewrite as the multi-row
            ' case.
            If myURL <> "" Or myString <> "" Then
                If ServerURL.Length > 0 And OfflineURL.Length > 0 Then
                    myURL = myURL.Replace(ServerURL, OfflineURL)
                    If OfflineURL.Contains("\") Then
                        myURL = myURL.Replace("/", "\")
                        myURL = myURL.Replace("%20", " ")
                    End If
                End If
                Dim f As New frmViewGuidance

                f.GuidanceURL = myURL
                f.GuidanceString = myString

                f.ShowDialog(myForms.AppMDIForm)
            End If
        Catch ex As Exception
            ' Errors are logged at Medium level and not rethrown. The label names
            ' btnAssessmentGuidance_Click whichever button was pressed.
            ErrLog.WriteToErrLog(ex, "frmAssessment btnAssessmentGuidance_Click", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts empty text or a number from 0 through 100 inclusive. For example, "150" or "abc"
    ''' shows the invalid-number message, and e.Cancel keeps focus in the box.
    ''' </summary>
    Private Sub txtQAScore_Validating(sender As Object, e As CancelEventArgs) Handles txtScore_Overall.Validating, txtQAScore.Validating
        Try

            Dim myScore As TextBox = CType(sender, TextBox)
            If IsNumeric(myScore.Text) Then
                Dim score As Integer = CType(myScore.Text, Integer)

                If score < 0 Or score > 100 Then
                    CustomMessageBox(myResources.LookupResource("MSG_InvalidNumber"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, 0, 0)
                    e.Cancel = True
                End If
            Else
                If myScore.TextLength > 0 Then
                    CustomMessageBox(myResources.LookupResource("MSG_InvalidNumber"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, 0, 0)
                    e.Cancel = True
                End If
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment txtQAScore_Validating", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    Private Sub tbtnSave_Click(sender As Object, e As EventArgs) Handles tbtnSave.Click
        ' Commits any in-progress grid cell edit so that SaveAssessment sees it.
        gridMultiCheck.UpdateData()
        If SaveAssessment(False) Then CustomMessageBox(myResources.LookupResource("MSG_SaveComplete"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 0, 0)
    End Sub

    Private Sub tbtnComplete_Click(sender As Object, e As EventArgs) Handles tbtnComplete.Click
        ' This static flag keeps its value between clicks and blocks a second completion while one
        ' is running. Finally clears it on every exit from the Try, including the early Exit Sub.
        Static myComplete As Boolean

        gridMultiCheck.UpdateData()

        If myComplete <> True Then
            Try
                myComplete = True

                Dim myAllowStartWithNoAssessment As Boolean = _response.GetAllowCompletionWithNoAssessment(_response.AssessmentTypeID)

                ' When the type allows completion with no assessment and AssessmentID is 0, the
                ' user must confirm. Answering No stops before saving.
                If myAllowStartWithNoAssessment = True And _response.AssessmentID = 0 Then
                    If CustomMessageBox(myResources.LookupResource("MSG_CompleteCheckWithStartingAssessment"), ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, 0, 0) = DialogResult.No Then Exit Sub
                End If

                ' Only after a successful save are constraints checked, the confirmation shown
                ' (unless CompleteSuppressMsg is set), and NewAssessment(True) called.
                If SaveAssessment(True) Then
                    CheckAssessmentConstraints(True, gridAssessment)
                    If Not _response.CompleteSuppressMsg Then
                        CustomMessageBox(myResources.LookupResource("MSG_SaveComplete"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 0, 0)
                    End If
                    NewAssessment(True)
                End If

            Catch ex As Exception
                ' Completion failures are logged at High level.
                ErrLog.WriteToErrLog(ex, "frmAssessment tbtnComplete_Click", eErrorLevel.High, "", False, 0)
            Finally
                myComplete = False
            End Try
        End If
    End Sub

#End Region

#Region "Attachments"

    ''' <summary>
    ''' Returns True when the type's attachment rule is met. Code 0 has no rule. Code 1 requires an
    ''' attachment for a Fail. Code 2 asks the user when there are no attachments. Code 3 requires
    ''' an attachment for CAPRequired or Fail. Codes outside 0 to 3 pass.
    ''' </summary>
    Private Function ValidateAssessmentAttachment() As Boolean

        Dim myRequirement As Byte = CType(_response.GetAssessmentTypeValidateAttachment, Byte)

        Select Case myRequirement
            Case 0
                Return True
            Case 1
                If _assessmentFormat = SystemGlobals.eAssessmentFormat.MultiCheck Then
                    Dim rows() As DataRow

                    'Differs from other forms by needing to look for multiple attachments

                    rows = (From dr As DataRow In CType(gridMultiCheck.DataSource, DataTable)
                            Where ConvString(dr("Sys_Question")).Equals("Actual_QAFlagID")).ToArray()

                    ' The upper bound is _totalChildChecks, so indices 1 through N are used and
                    ' index 0 is not. If no row matches, every entry stays 0.
                    Dim myChildResponse(_totalChildChecks) As Integer

                    If rows.Length > 0 Then
                        'Grab the values into an array, if it's a fail check if an attachment exists for that child reference (check PostFix = child reference)

                        For i As Integer = 1 To _totalChildChecks
                            myChildResponse(i) = CInt(NullToZero(rows(0)("Response_" & i)))
                        Next
                    End If

                    For i As Integer = 1 To _totalChildChecks
                        If myChildResponse(i) = SystemGlobals.eQAFlag.Fail Then
                            'Check for attachment
                            Dim myFound As Boolean = False

                            For Each dr As DataRow In _assessmentAttachments.Rows
                                ' An attachment's PostFix ties it to a child check. For example, a
                                ' Fail on check 3 is satisfied by any attachment with PostFix 3.
                                If i = dr("PostFix") Then
                                    myFound = True
                                    Exit For
                                End If
                            Next

                            If myFound = False Then
                                ' Yes accepts the missing attachment and moves to the next check.
                                ' No shows the multi-check tab, activates that check's Response
                                ' cell on the first row, and blocks.
                                If CustomMessageBox(myResources.LookupResource("MSG_NoAttachmentAdvice").Replace("{CHECK}", i.ToString), ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, 0, 0) = DialogResult.No Then
                                    tbcAssessment.SelectedTab = tabMultiCheck

                                    gridMultiCheck.Focus()

                                    For c As Integer = 0 To gridMultiCheck.Rows(0).Cells.Count - 1
                                        If gridMultiCheck.Rows(0).Cells(c).Column.Key = ("Response_" & i) Then
                                            gridMultiCheck.ActiveCell = gridMultiCheck.Rows(0).Cells(c)
                                            Return False
                                        End If
                                    Next

                                    Return False
                                End If
                            End If
                        End If
                    Next
                    'Otherwise allow this in this version of the form
                ElseIf GetUiQaFlag() = SystemGlobals.eQAFlag.Fail Then
                    If _assessmentAttachments.Rows.Count = 0 Then
                        CustomMessageBox(myResources.LookupResource("MSG_NoAttachment"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, 0, 0)
                        Return False
                    End If

                End If

            ' Applies whatever the flag; Yes continues with no attachment.
            Case 2
                If _assessmentAttachments.Rows.Count = 0 Then
                    If CustomMessageBox(myResources.LookupResource("MSG_ContinueWithNoAttachment"), ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, 0, 0) = DialogResult.No Then
                        Return False
                    End If
                End If

            Case 3
                Dim i As SystemGlobals.eQAFlag = GetUiQaFlag()

                If i = SystemGlobals.eQAFlag.CAPRequired Or i = SystemGlobals.eQAFlag.Fail Then
                    ' The colon puts Return False inside the single-line If, so it returns only
                    ' when there are no attachments.
                    If _assessmentAttachments.Rows.Count = 0 Then CustomMessageBox(myResources.LookupResource("MSG_NoAttachment"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, 0, 0) : Return False
                End If

        End Select

        ' Reached when every check for the requirement code has passed or the user accepted
        ' continuing.
        Return True

    End Function

#End Region

End Class

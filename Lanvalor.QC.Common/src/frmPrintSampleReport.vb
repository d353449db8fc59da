' A form for choosing an assessment type, an assessment, a date range and a set of questions, and
' then previewing a sample report built from them. Loading fills the type combo. Changing the type
' refills the assessment combo, and changing the assessment refills the question list from the
' database. Preview first validates, then rewrites the shared temp selection table with the
' checked question IDs, and finally hands the dates, assessment and filter to the report object.
' The temp table is cleared before each fill, so a preview only uses questions checked at that
' moment.
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports System.Data.SqlClient
Imports C1.C1Report

Public Class frmPrintSampleReport

    ''' <summary>
    ''' Shared by the load handler, which uses it for assessment types, and the assessment handler,
    ''' which uses it for questions.
    ''' </summary>
    Private Lookup As New clsDataLookup
    Private Filter As New clsReportFilter
    Private Sub frmPrintSampleReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FormatControls(Me)
        ' set the default font
        Dim NewFont As New Font("Verdana", CSng(QMSSettings("FontSize")))
        Me.Font = NewFont
        Hourglass(True)
        Try
            ' The default range runs from seven days ago to today; for example, a load on the 10th
            ' gives the 3rd to the 10th.
            dtpFrom.Value = Today.AddDays(-7)
            dtpTo.Value = Today

            FillUltraComboCmd(cboType, Lookup.GetAssessmentTypeReportingCommand,, 2)
            SetCaptions()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmPrintSampleReport Load", eErrorLevel.Medium)
        End Try
        Hourglass(False)
    End Sub

    Private Sub cboType_ValueChanged(sender As Object, e As EventArgs) Handles cboType.ValueChanged
        ' populate the assessment combo with assessments of the chosen type
        Try
            ' An empty type combo becomes 0 through NullToZero, and the assessment list is
            ' reloaded on every type change with an extra captioned "All" entry.
            Dim intType As Integer = NullToZero(cboType.Value)
            Dim adm As New clsAssessmentAdmin
            FillUltraComboCmd(cboAssessment, adm.GetAllAssessmentsCommand(intType, False), myResources.LookupResource("CAP_All"))
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmPrintSampleReport cboType_ValueChanged", eErrorLevel.Low)
        End Try

    End Sub

    Private Sub cboAssessment_ValueChanged(sender As Object, e As EventArgs) Handles cboAssessment.ValueChanged
        Dim drd As SqlDataReader = Nothing
        Try
            ' for the selected assessment, get a list of question response sets - i.e. set of responses 
            ' to the question at the start of the assessment and any predefined child questions
            ' only for the selected assessment report, all if the report is for all assessments
            drd = Lookup.GetQuestionsWithSamplesCommand(NullToZero(cboType.Value), NullToZero(cboAssessment.Value)).ExecuteReader
            With clbQuestions
                .BeginUpdate()
                .Items.Clear()
                ' Clearing the selection stops a stale index pointing into the rebuilt list.
                .SelectedIndex = -1
                While drd.Read
                    Dim oItem As New ListViewItemID
                    ' The question ID is kept on the item so that preview can copy it into the
                    ' temp table.
                    oItem.ID = drd("QuestionID")
                    oItem.Text = drd("Question")
                    .Items.Add(oItem)
                End While
                .EndUpdate()
            End With
            drd.Close()
        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmPrintSampleReport cboType_ValueChanged SqlException", eErrorLevel.Low)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmPrintSampleReport cboType_ValueChanged", eErrorLevel.Low)
        Finally
            ' The reader is closed here only if an exception left it open. EndUpdate is repeated
            ' so the list redraws even when the loop failed.
            If drd IsNot Nothing AndAlso Not drd.IsClosed Then
                drd.Close()
            End If
            clbQuestions.EndUpdate()
            Hourglass(False)
        End Try
    End Sub

    Private Sub cboAssessment_ItemNotInList(sender As Object, e As Infragistics.Win.UltraWinEditors.ValidationErrorEventArgs) Handles cboAssessment.ItemNotInList
        ' Blank text is accepted as a valid choice, so focus can leave the combo without picking
        ' an assessment.
        If e.InvalidText = Nothing Then e.RetainFocus = False
    End Sub

    ''' <summary>
    ''' Both buttons share this handler, and the sender decides whether every item is checked or
    ''' unchecked.
    ''' </summary>
    Private Sub btnSelectAll_Click(sender As Object, e As EventArgs) Handles btnSelectAll.Click, btnRemoveAll.Click
        ' select or deselect all the questions
        Try
            With clbQuestions
                If .Items.Count > 0 Then
                    For i As Integer = 0 To .Items.Count - 1
                        If sender Is btnSelectAll Then
                            .SetItemChecked(i, True)
                        Else
                            .SetItemChecked(i, False)
                        End If
                    Next
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmPrintSampleReport btnSelectAll_Click", eErrorLevel.Low)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnPreview_Click(sender As Object, e As EventArgs) Handles btnPreview.Click
        If ValidateData() Then
            Hourglass(True)
            Try

                Dim tmp As New clsTempData
                ' Earlier selections are removed first, otherwise questions from a previous
                ' preview would also appear in this report.
                tmp.ClearTempSelected()
                ' add selected questions to temp table
                Dim i As Integer = 0
                For Each item As ListViewItemID In Me.clbQuestions.CheckedItems
                    ' Checked items are numbered from 1 in list order and stored as text; three
                    ' checked questions get "1", "2" and "3".
                    i += 1
                    tmp.AddTempSelected(item.ID, CStr(i))
                Next
                Dim rep As New clsSampleReport
                rep.UserID = myUser.UserID
                rep.DateFrom = dtpFrom.Value
                rep.DateTo = dtpTo.Value
                ' With no assessment chosen, 0 is sent.
                rep.AssessmentID = NullToZero(cboAssessment.Value)

                ' CInt on the type is reached only after ValidateData has confirmed a type is
                ' selected. The type is passed as a one-element array.
                rep.ReportFilterContent = uxReportFilter.ReportFilterContent.SetProperties(rep.DateFrom, rep.DateTo, {CInt(cboType.Value)})
                rep.ViewReport(Me)
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmSampleReport btnPreview_Click", eErrorLevel.Medium)
            End Try
            ' This runs after the Catch, so the cursor is restored even when building or viewing
            ' the report fails.
            Hourglass(False)
        End If
    End Sub


    Private Function ValidateData() As Boolean
        ' Each failed check leaves through Exit Try with the result still False, and the type is
        ' checked before the questions, so only the first problem is shown.
        Dim IsValid As Boolean = False
        Try
            If cboType.SelectedIndex = -1 Then
                MessageBox.Show(myResources.LookupResource("MSG_SelectComboItem"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cboType.Focus()
                Exit Try
            End If
            If clbQuestions.CheckedItems.Count = 0 Then
                MessageBox.Show(myResources.LookupResource("MSG_NoDataSelected"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                clbQuestions.Focus()
                Exit Try
            End If
            IsValid = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmPrintQuestionResponse ValidateData", eErrorLevel.Low)
        End Try
        Return IsValid
    End Function

    ' << PRIVATE FUNCTIONS >>
    Private Sub SetCaptions()
        ' All captions come from the resource lookup, so the form follows the current language
        ' resources.
        Me.Text = myResources.LookupResource("CAP_SampleReport")
        lblAssessment.Text = myResources.LookupResource("CAP_Assessment")
        lblType.Text = myResources.LookupResource("CAP_AssessmentType")
        lblQuestions.Text = myResources.LookupResource("CAP_Questions")
        lblDateTo.Text = myResources.LookupResource("CAP_DateTo")
        lblDateFrom.Text = myResources.LookupResource("CAP_DateFrom")
        btnPreview.Text = myResources.LookupResource("CAP_Preview")
        btnSelectAll.Text = myResources.LookupResource("CAP_Selectall")
        btnRemoveAll.Text = myResources.LookupResource("CAP_Removeall")
        btnClose.Text = myResources.LookupResource("CAP_Close")
    End Sub

End Class

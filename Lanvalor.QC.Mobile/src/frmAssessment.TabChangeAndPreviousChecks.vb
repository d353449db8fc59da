' Manages tab switching on the assessment form and the grid of previous assessments. When a tab is
' selected, the code sets the corrective-action and attachment toolbar buttons, moves to the first
' unanswered Response cell on the data-entry tabs, refills the previous grid, or loads a
' specification document into the webSpec browser. The spec tab reads form state in a fixed order:
' the location in webSpec.Tag first, then a guidance attachment when _specificationGuidanceId is
' set, then a per-assessment PDF handled by _specStorageMode. The date pickers and the filter
' checkbox also refill the previous grid, unless _isLoading is set. Double-clicking a row in that
' grid loads its root response into the form, after offering to save pending edits.
Imports Lanvalor.QC.Common
Imports Infragistics.Win.UltraWinGrid
Imports System.Data.SqlClient

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

    Private Sub tbcAssessment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbcAssessment.SelectedIndexChanged

        ' Branches on the tab's Name. Case Else covers any other tab and turns both toolbar
        ' buttons back on.
        Select Case tbcAssessment.SelectedTab.Name

            Case tabHeader.Name
                tbtnLogCorrectiveAction.Enabled = True
                tbtnAttachment.Enabled = True
                SelectNextGridRow(gridHeader)

            Case tabAssessment.Name
                ' Blanking the browser means the spec tab's Url check will no longer match the Tag
                ' location. The tagged document is then loaded again on the next visit.
                webSpec.Navigate("about:blank")
                tbtnLogCorrectiveAction.Enabled = True
                tbtnAttachment.Enabled = True
                SelectNextGridRow(gridAssessment)

            Case tabPrevious.Name
                ' The previous-assessments tab is view-only, so corrective actions and attachments
                ' are switched off there.
                FillPreviousGrid()
                tbtnLogCorrectiveAction.Enabled = False
                tbtnAttachment.Enabled = False

            Case tabSpec.Name
                Try

                    ' Hourglass(False) comes after the Try block, so the cursor is reset even when
                    ' an exception is caught and logged.
                    SystemGlobals.Hourglass(True)

                    ' A non-null Tag holds a location set for this spec. Its presence takes
                    ' priority over both the guidance attachment and the per-assessment spec.
                    If Not SystemGlobals.IsNull(webSpec.Tag) Then
                        Dim isEmpty As Boolean = False
                        ' isEmpty is true when nothing is loaded or the loaded page differs from
                        ' the Tag location. Only then is navigation done, so an unchanged page is
                        ' not reloaded.
                        If webSpec.Url Is Nothing Then
                            isEmpty = True
                        Else
                            If SystemGlobals.ConvString(webSpec.Url.AbsoluteUri) <> SystemGlobals.ConvString(webSpec.Tag) Then
                                isEmpty = True
                            End If
                        End If
                        If isEmpty Then
                            ' The registry reader is shared and created on first use.
                            If SystemGlobals.myReg Is Nothing Then SystemGlobals.myReg = New clsRegistry
                            Dim sLoc As String = CType(webSpec.Tag, String)
                            Dim serverUrl As String = SystemGlobals.ConvString(SystemGlobals.myReg.GetValue("Guidance_ServerURL"))
                            Dim offlineUrl As String = SystemGlobals.ConvString(SystemGlobals.myReg.GetValue("Guidance_OfflineURL"))
                            ' Rewriting happens only when both registry values are non-empty. For
                            ' example, a Tag of serverUrl & "/a%20b.pdf" with offlineUrl C:\docs
                            ' becomes C:\docs/a%20b.pdf, and the steps below turn it into
                            ' C:\docs\a b.pdf.
                            If serverUrl.Length > 0 And offlineUrl.Length > 0 Then
                                sLoc = sLoc.Replace(serverUrl, offlineUrl)
                                ' A backslash in offlineUrl is taken to mean a file path. URL
                                ' separators and encoded spaces are converted to match.
                                If offlineUrl.Contains("\") Then
                                    sLoc = sLoc.Replace("/", "\")
                                    sLoc = sLoc.Replace("%20", " ")
                                End If
                                ' The test is on offlineUrl, not on the rewritten sLoc, so a link
                                ' to a PDF under a folder-style offlineUrl gets no bookmark
                                ' fragment.
                                If offlineUrl.EndsWith(".pdf") Then
                                    sLoc &= "#pagemode=bookmarks"
                                End If
                            End If
                            webSpec.Navigate(sLoc)
                            ' Tag is replaced by the rewritten location, and later Url checks
                            ' compare against that.
                            webSpec.Tag = sLoc
                        End If
                    Else
                        If _specificationGuidanceId > 0 Then
                            ' Guard Rail guidance
                            Dim attachmentsTable As DataTable = New clsAttachment().GetAttachments(SystemGlobals.eAttachmentSource.GuardRailGuidance, _specificationGuidanceId)
                            ' Only the first attachment row is shown. When there are no rows, the
                            ' browser is blanked.
                            If attachmentsTable.Rows.Count > 0 Then
                                Dim attachmentRow As DataRow = attachmentsTable.Rows(0)
                                ' The temp file is named after AttachmentFileName alone, so
                                ' attachments with the same file name share one temp file.
                                Dim tempFile As String = My.Computer.FileSystem.SpecialDirectories.Temp + "\" + attachmentRow("AttachmentFileName")
                                If System.IO.File.Exists(tempFile) Then
                                    Dim existingTempFile As System.IO.FileInfo = New System.IO.FileInfo(tempFile)
                                    ' A cached copy is reused on the same day, and one created
                                    ' before today is deleted so it can be rewritten. If the
                                    ' delete fails, only a warning is logged, and the old file
                                    ' stays in use because it still exists at the next check.
                                    If existingTempFile.CreationTime < Date.Today Then
                                        Try
                                            existingTempFile.Delete()
                                        Catch ex As Exception
                                            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment tbcAssessment_SelectedIndexChanged tabSpec DeleteTempFile", eErrorLevel.Warning, "", True, 0)
                                        End Try
                                    End If
                                End If
                                If Not System.IO.File.Exists(tempFile) Then
                                    Dim attachmentData As Byte() = CType(attachmentRow("Attachment"), Byte())
                                    ' FileMode.Create replaces any existing file of that name.
                                    Dim fs As System.IO.FileStream = New System.IO.FileStream(tempFile, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                                    fs.Write(attachmentData, 0, attachmentData.Length)
                                    fs.Close()
                                End If
                                webSpec.Navigate(tempFile)
                            Else
                                webSpec.Navigate("about:blank")
                            End If
                        Else
                            ' NullToZero turns a missing selection into 0, which falls through to
                            ' a blank page.
                            Dim assessmentId As Integer = CInt(SystemGlobals.NullToZero(UiGetSelectedAssessmentId()))
                            If assessmentId > 0 Then
                                Dim specLoc As String = ""
                                ' Mode 0 builds the PDF locally, and modes 1 and 2 use the offline
                                ' spec store. Any other mode leaves specLoc as an empty string,
                                ' which is then passed to Navigate.
                                Select Case _specStorageMode
                                    Case 0
                                        ' _specLocation is used as-is here. Mode 2 below first
                                        ' adds a trailing backslash if one is missing.
                                        specLoc = _specLocation & "\Assessment_" & assessmentId & ".pdf"
                                        If System.IO.File.Exists(specLoc) Then
                                            Dim existingSpecFile As New System.IO.FileInfo(specLoc)
                                            ' Same daily-cache rule as the guidance file: a PDF
                                            ' created before today is rebuilt.
                                            If existingSpecFile.CreationTime < Date.Today Then
                                                Try
                                                    existingSpecFile.Delete()
                                                Catch ex As Exception
                                                    SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment tbcAssessment_SelectedIndexChanged tabSpec DeleteTempFile", eErrorLevel.Warning, "", True, 0)
                                                End Try
                                            End If
                                        End If
                                        If Not System.IO.File.Exists(specLoc) Then
                                            Dim specReport As New clsSpecificationReport With {.AssessmentId = assessmentId}
                                            ' The report is exported only when no same-day file
                                            ' exists. Mode 0 never gets the bookmark fragment,
                                            ' because that step is inside the Case 1, 2 branch.
                                            specReport.ExportToPDF(specLoc)
                                        End If
                                    Case 1, 2
                                        Dim clsSpec As New clsOfflineSpec(SystemGlobals.myUser.UserID)
                                        specLoc = clsSpec.GetOfflineSpec(assessmentId)
                                        Dim requestNewSpec As Boolean = False
                                        If System.IO.File.Exists(specLoc) Then
                                            Dim fileInfo As New System.IO.FileInfo(specLoc)
                                            ' A refresh is wanted only when the file was last
                                            ' written before today and the spec's last update is
                                            ' older than the assessment's. A missing file always
                                            ' triggers a request.
                                            If fileInfo.LastWriteTime < Date.Today AndAlso _
                                                clsSpec.LastSpecUpdate < clsSpec.GetAssessmentLastUpdate Then
                                                ' The spec is more than one day old and there is a new update available
                                                requestNewSpec = True
                                            End If
                                        Else
                                            ' The spec is not present
                                            requestNewSpec = True
                                        End If
                                        If requestNewSpec Then
                                            If _specStorageMode = 1 Then
                                                ' Quietly request a new spec
                                                clsSpec.RequestNewSpec(assessmentId)
                                                ' In mode 1 the user may view the stale file while
                                                ' the new one is requested. Answering No blanks the
                                                ' browser instead.
                                                If System.IO.File.Exists(specLoc) Then
                                                    ' we have an old spec
                                                    If SystemGlobals.CustomMessageBox(SystemGlobals.myResources. _
                                                        LookupResource("MSG_OldOfflineSpec"), _
                                                        SystemGlobals.ApplicationName, System.Windows.Forms.MessageBoxButtons.YesNo, _
                                                        System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, 0, 0) = Windows.Forms.DialogResult.No Then
                                                        ' don't show the old spec
                                                        specLoc = "about:blank"
                                                    End If
                                                Else
                                                    ' we didn't have an old spec 
                                                    SystemGlobals.CustomMessageBox(SystemGlobals.myResources. _
                                                    LookupResource("MSG_OfflineSpecMissing"), _
                                                    SystemGlobals.ApplicationName, System.Windows.Forms.MessageBoxButtons.OK, _
                                                    System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, 0, 0)
                                                    ' The error is logged with no exception object, at
                                                    ' Error level, and includes the missing path.
                                                    SystemGlobals.ErrLog.WriteToErrLog(Nothing, "frmAssessment tbcAssessment_SelectedIndexChanged tabSpec File not found: " & specLoc, eErrorLevel.Error, "", False, 0)
                                                    specLoc = "about:blank"

                                                End If
                                            Else
                                                ' Mode 2 downloads into the existing path or, if
                                                ' there is none, into a built one. For example,
                                                ' _specLocation C:\Specs and id 42 give
                                                ' C:\Specs\Assessment_42.pdf.
                                                If Not System.IO.File.Exists(specLoc) Then
                                                    specLoc = _specLocation
                                                    If Not specLoc.EndsWith("\") Then
                                                        specLoc &= "\"
                                                    End If
                                                    specLoc &= "Assessment_" & assessmentId & ".pdf"
                                                End If
                                                ' A failed download only shows a message. Navigation
                                                ' still goes to specLoc, which may be the old file
                                                ' or a path that does not exist.
                                                If Not clsSpec.DownloadNewSpec(assessmentId, specLoc) Then
                                                    SystemGlobals.CustomMessageBox(SystemGlobals.myResources. _
                                                            LookupResource("MSG_SpecDownloadFailed"), _
                                                            SystemGlobals.ApplicationName, System.Windows.Forms.MessageBoxButtons.OK, _
                                                            System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, 0, 0)
                                                End If
                                            End If
                                        End If
                                        ' ToLower lets .PDF match too, and about:blank is left
                                        ' untouched.
                                        If specLoc.ToLower.EndsWith(".pdf") Then
                                            specLoc &= "#pagemode=bookmarks"
                                        End If
                                End Select
                                webSpec.Navigate(specLoc)
                            Else
                                webSpec.Navigate("about:blank")
                            End If
                        End If

                    End If

                Catch ex As Exception
                    ' Any failure in the spec branch is logged at Error level rather than raised,
                    ' so the tab still opens.
                    SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment tbcAssessment_SelectedIndexChanged tabSpec", eErrorLevel.Error, "", False, 0)
                End Try

                SystemGlobals.Hourglass(False)

            Case Else
                tbtnLogCorrectiveAction.Enabled = True
                tbtnAttachment.Enabled = True

        End Select

    End Sub

    ''' <summary>
    ''' Focuses the first row, in grid order, whose Response cell can be edited and has no value.
    ''' Grids with zero or one row are skipped. If the grid has no Response column, the exception is
    ''' caught and logged as a warning.
    ''' </summary>
    Private Sub SelectNextGridRow(ByVal grid As UltraGrid)

        Try
            If grid.Rows.Count > 1 Then

                For Each r As UltraGridRow In grid.Rows
                    ' The And operator evaluates both conditions for every row.
                    If r.Cells("Response").CanEnterEditMode And SystemGlobals.IsNull(r.Cells("Response").Value) Then
                        grid.ActiveCell = r.Cells("Response")
                        grid.PerformAction(UltraGridAction.EnterEditMode)
                        Exit For
                    End If
                Next

            End If


        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment SelectNextGridRow", eErrorLevel.Warning, "", False, 0)
        End Try


    End Sub

    ''' <summary>
    ''' Changing either date bound refreshes the previous grid at once.
    ''' </summary>
    Private Sub dtp_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        dtpDateFrom.ValueChanged, dtpDateTo.ValueChanged

        FillPreviousGrid()

    End Sub

    ''' <summary>
    ''' Toggling the assessment filter also refreshes the grid.
    ''' </summary>
    Private Sub chkFilterByAssessment_Changed(ByVal sender As System.Windows.Forms.CheckBox, ByVal e As System.EventArgs) Handles chkFilterByAssessment.CheckedChanged
        FillPreviousGrid()
    End Sub

    Private Sub FillPreviousGrid()
        ' _isLoading stops refreshes fired by control events while the form is being populated.
        If Not _isLoading Then
            Try

                SystemGlobals.Hourglass(True)

                ' Approved-only is the default. When outstanding filtering is allowed and its
                ' checkbox is visible, the checkbox value is used instead.
                Dim isApproved? As Boolean = True
                If _canFilterOutstanding And chkShowOutstandingOnly.Visible Then isApproved = chkShowOutstandingOnly.Checked

                Dim filterAssessmentId? As Integer = Nothing
                ' The filter id stays Nothing unless the permission, visibility and checked state
                ' are all true, so the query is normally unfiltered.
                If _canFilterByAssessment And chkFilterByAssessment.Visible And chkFilterByAssessment.Checked Then
                    filterAssessmentId = UiGetSelectedAssessmentId()
                End If

                Dim cmd As SqlCommand = _lookup.GetPreviousAssessmentCommand(_response.AssessmentTypeID, dtpDateFrom.Value, dtpDateTo.Value.EndOfDate(), filterAssessmentId, isApproved, 1)

                ' A Nothing command clears the grid instead of showing old rows.
                If cmd Is Nothing Then
                    gridPrevious.DataSource = Nothing
                Else

                    Dim dtPrevious As DataTable = DataFunctions.OpenDataTable(cmd)
                    WinGridSettings.FillGridFromTable(gridPrevious, dtPrevious)
                    With gridPrevious.DisplayLayout.Bands(0)
                        For i As Integer = 0 To .Columns.Count - 1
                            ' Every column is disabled, so previous results cannot be edited in
                            ' place. Row double-clicks are still handled.
                            .Columns(i).CellActivation = Activation.Disabled

                            Select Case .Columns(i).Key
                                ' Internal flag and count columns are hidden from the user.
                                Case "Actual_QAFlagID", "Override_QAFlagID", "NumAttachments", "IsApproved", _
                                     "MultiCheckLevel", "IsWebCheck"
                                    .Columns(i).Hidden = True
                                Case "StartDate", "EndDate"
                                    .Columns(i).Format = LocalizationFunctions.DateTimeFormat
                                Case "Actual_Score"
                                    ' PrevMaskScore defaults to 0. Only a value of 1 hides the
                                    ' actual score.
                                    If _config.GetIntegerSetting(clsConfig.eOptionID.PrevMaskScore, 0) = 1 Then
                                        .Columns(i).Hidden = True
                                    End If
                            End Select
                        Next
                    End With
                    ' Column widths fit only the rows currently visible, not the whole result set.
                    gridPrevious.DisplayLayout.PerformAutoResizeColumns(False, PerformAutoSizeType.VisibleRows)

                End If
            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment FillPreviousGrid", eErrorLevel.Error, "", False, 0)
            End Try
            SystemGlobals.Hourglass(False)
        End If
    End Sub

    Private Sub gridPrevious_DoubleClickRow(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles gridPrevious.DoubleClickRow
        'Start a new response for the selected parameters
        Try

            ' Pending changes are looked for in four grids and two data tables. Answering No drops
            ' them, because BindAssessment reloads the form.
            If WinGridSettings.IsGridModified(gridHeader) Or _
                WinGridSettings.IsGridModified(gridAssessment) Or _
                DataFunctions.IsDataTableModified(_assessmentSamples) Or _
                DataFunctions.IsDataTableModified(_assessmentCas) Or _
                WinGridSettings.IsGridModified(gridLabelCheck) Or _
                WinGridSettings.IsGridModified(gridShelfLife) Then
                If SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_SaveChanges"), SystemGlobals.ApplicationName, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button1, 0, 0) = Windows.Forms.DialogResult.Yes Then
                    ' A failed save stops the load, so the edits are not lost.
                    If Not SaveAssessment(False) Then Exit Sub
                End If
            End If

            ' A child row loads its parent response, so multi-check results always open from the
            ' root.
            Dim responseId As Integer = GetRootResponseId(CInt(SystemGlobals.NullToZero(e.Row.Cells("ResponseID").Value())))

            _response.ResponseID = responseId
            ' The child-check count is reset to 1 before binding the chosen response.
            _totalChildChecks = 1

            ' make sure no row is in edit mode then populate the grids
            BindAssessment()

            ' If binding leaves a different ResponseID than the one requested, the Previous tab is
            ' reselected so the user stays on the list.
            If _response.ResponseID <> responseId Then
                tbcAssessment.SelectedTab = tabPrevious
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment gridPrevious_DoubleClickRow", eErrorLevel.Error, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up one level only: a positive parent id is returned, otherwise the id itself. For
    ''' example, child 57 with parent 12 returns 12, and root 12 with parent 0 returns 12.
    ''' </summary>
    Private Function GetRootResponseId(ByVal responseId As Integer) As Integer

        Dim parentId As Integer = _response.GetParentID(responseId)

        If parentId > 0 Then
            Return parentId
        Else
            Return responseId
        End If

    End Function

End Class

' Loads a saved response into the assessment form, then builds a question tree that moves around
' in the assessment grid and filters it. BindAssessment reads the first response row and turns
' away a missing or published response by resetting to a new assessment. Otherwise it fills the
' controls for the response's format, the header, assessment and footer grids, corrective actions
' and attachments, and logs timings when a performance logger is present. FillAssessmentTreeView
' builds nodes from the table bound to gridAssessment, so it must run after that grid has data.
' The AfterSelect and DoubleClick handlers then use each node's integer Tag to move the grid's
' active cell or to filter the grid by sort number.
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports System.Drawing.Printing

Imports Lanvalor.QC.Common.SystemGlobals
Imports Lanvalor.QC.Common.DataFunctions
Imports Lanvalor.QC.Common.OfficeFunctions
Imports Lanvalor.QC.Common.IO_Functions

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid

Imports RentaRio.Lanvalor.QC.HelpersAndExtensions.Enumerators

Imports SpellChecker = Infragistics.Win.UltraWinSpellChecker
Imports ValueChangedEventArgs = Infragistics.Win.UltraWinGrid.ValueChangedEventArgs
Imports DataType = Lanvalor.QC.Common.Enumerators.DataType

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

#Region "Form handling"

    Private Sub BindAssessment()
        Try
            ' Resets the per-load state before anything is read. _isBinding stays true until the
            ' load ends and is cleared again on every exit path below.
            _currentCheckSuffix = 1
            _isBinding = True
            _repeatCheck = False

            Dim myRow As DataRow

            ' Reads the association option, defaulting to 0. Below it is used only to choose the
            ' maximum for the replaced quantity.
            Dim myAssociation = _config.GetIntegerSetting(clsConfig.eOptionID.clsResponse_Association_Options, 0)

            If Not myPerformance Is Nothing Then myPerformance.ResetStartTime()

            ' Only the first response row is read. A Nothing result is treated as a failed load.
            myRow = _response.GetResponseDataRow(0)
            If Not myPerformance Is Nothing Then myPerformance.LogEvent("LOAD CHECK: Get Response", False)

            If myRow Is Nothing Then
                CustomMessageBox(myResources.LookupResource("MSG_LoadAssessmentFailed"), _
                                 ApplicationName, _
                                 MessageBoxButtons.OK, _
                                 MessageBoxIcon.Error, _
                                 MessageBoxDefaultButton.Button1, 0, 0)
                ' The early exit leaves the method before the code after End Try, so _isBinding
                ' must be cleared here. Hourglass has not been turned on yet, so it needs no
                ' reset.
                NewAssessment(False)
                _isBinding = False
                Exit Sub
            End If
            ' A published response is refused the same way, by showing a message and falling back
            ' to a new assessment.
            If _response.ResponseStatus = clsResponse.eResponseStatus.Published Then
                CustomMessageBox(myResources.LookupResource("MSG_CannotEditAssessment"), _
                                 ApplicationName, _
                                 MessageBoxButtons.OK, _
                                 MessageBoxIcon.Error, _
                                 MessageBoxDefaultButton.Button1, 0, 0)
                NewAssessment(False)
                _isBinding = False
                Exit Sub
            End If
            Hourglass(True)

            ' The format and _includeCommentSection together decide which set of comment, flag and
            ' quantity controls receives the row's values.
            Select Case _response.GetAssessmentFormat
                Case eAssessmentFormat.ShelfLifeCheck
                    If _includeCommentSection Then
                        txtComments_Overall.Text = myRow.Item("Comments").ToString
                    Else
                        txtShelfLifeComments.Text = myRow.Item("Comments").ToString
                    End If
                    ' The stored flag ID is cast to eQAFlag. For None, all three radios are
                    ' unchecked so that none stays selected from earlier state.
                    Select Case CType(myRow.Item("Actual_QAFlagID"), eQAFlag)
                        Case eQAFlag.Green
                            radShelfLifeGreen.Checked = True
                            Exit Select
                        Case eQAFlag.Amber
                            radShelfLifeAmber.Checked = True
                            Exit Select
                        Case eQAFlag.Red
                            radShelfLifeRed.Checked = True
                            Exit Select
                        Case eQAFlag.None
                            radShelfLifeRed.Checked = False
                            radShelfLifeAmber.Checked = False
                            radShelfLifeGreen.Checked = False
                            Exit Select
                    End Select
                Case eAssessmentFormat.LabelCheck
                    txtLabelCheckComments.Text = myRow.Item("Comments").ToString
                Case Else
                    Dim myQuantityReceived As Integer
                    ' When nothing has been received, the ordered quantity is used as the ceiling.
                    ' For example, received 0 and ordered 50 gives 50.
                    If _response.QuantityReceived > 0 Then
                        myQuantityReceived = _response.QuantityReceived
                    Else
                        myQuantityReceived = _response.QuantityOrdered
                    End If
                    Dim myAvailable As Integer
                    ' The rejected maximum comes from CalculateMaxAllowedToProcess using both
                    ' quantities, not from the received figure.
                    myAvailable = CalculateMaxAllowedToProcess(_response.QuantityOrdered, _response.QuantityReceived)
                    If Not _includeCommentSection Then
                        txtComments.Text = myRow.Item("Comments").ToString
                        txtQAScore.Text = NullToZero(myRow.Item("Actual_Score"))
                        Select Case CType(myRow.Item("Actual_QAFlagID"), eQAFlag)
                            Case eQAFlag.Green : radQAGreen.Checked = True
                            Case eQAFlag.Amber : radQAAmber.Checked = True
                            Case eQAFlag.Red : radQARed.Checked = True
                            Case eQAFlag.None
                                radQARed.Checked = False
                                radQAAmber.Checked = False
                                radQAGreen.Checked = False
                        End Select
                        ' The Maximum is set before the Value, and a stored value above it is
                        ' clamped. For example, a stored accepted quantity of 60 with 50 received
                        ' shows 50.
                        numQuantityAccepted.Maximum = myQuantityReceived
                        If NullToZero(myRow.Item("QuantityAccepted")) > numQuantityAccepted.Maximum Then
                            numQuantityAccepted.Value = numQuantityAccepted.Maximum
                        Else
                            numQuantityAccepted.Value = NullToZero(myRow.Item("QuantityAccepted"))
                        End If
                        ' The rejected quantity is clamped to the available figure in the same
                        ' way, so an out-of-range stored value is never assigned directly.
                        numQuantityRejected.Maximum = myAvailable
                        If NullToZero(myRow.Item("QuantityRejected")) > numQuantityRejected.Maximum Then
                            numQuantityRejected.Value = numQuantityRejected.Maximum
                        Else
                            numQuantityRejected.Value = NullToZero(myRow.Item("QuantityRejected"))
                        End If
                    Else
                        txtComments_Overall.Text = myRow.Item("Comments").ToString
                        txtScore_Overall.Text = NullToZero(myRow.Item("Actual_Score"))
                        Select Case CType(myRow.Item("Actual_QAFlagID"), eQAFlag)
                            Case eQAFlag.Green : radGreen_Overall.Checked = True
                            Case eQAFlag.Amber : radAmber_Overall.Checked = True
                            Case eQAFlag.Red : radRed_Overall.Checked = True
                            Case eQAFlag.None
                                radRed_Overall.Checked = False
                                radAmber_Overall.Checked = False
                                radGreen_Overall.Checked = False
                        End Select
                        numQtyAccepted_Overall.Maximum = myQuantityReceived
                        If NullToZero(myRow.Item("QuantityAccepted")) > numQtyAccepted_Overall.Maximum Then
                            numQtyAccepted_Overall.Value = numQtyAccepted_Overall.Maximum
                        Else
                            numQtyAccepted_Overall.Value = NullToZero(myRow.Item("QuantityAccepted"))
                        End If
                        numQtyRejected_Overall.Maximum = myAvailable
                        If NullToZero(myRow.Item("QuantityRejected")) > numQtyRejected_Overall.Maximum Then
                            numQtyRejected_Overall.Value = numQtyRejected_Overall.Maximum
                        Else
                            numQtyRejected_Overall.Value = NullToZero(myRow.Item("QuantityRejected"))
                        End If

                        'Mar 12, 2013 From TFS:
                        ' 333 Cannot return up to ordered qty, for return qty > 0 
                        ' Use quantity received for return qty

                        If myAssociation = 3 Then
                            ' When the association option equals 3, the replaced maximum is the
                            ' received quantity. Otherwise it is the same available figure used
                            ' for rejected.
                            numQtyReplaced_Overall.Maximum = myQuantityReceived
                        Else
                            numQtyReplaced_Overall.Maximum = myAvailable
                        End If

                        ' The stored replaced quantity is clamped to whichever maximum was chosen
                        ' just above.
                        If NullToZero(myRow.Item("QuantityReplaced")) > numQtyReplaced_Overall.Maximum Then
                            numQtyReplaced_Overall.Value = numQtyReplaced_Overall.Maximum
                        Else
                            numQtyReplaced_Overall.Value = NullToZero(myRow.Item("QuantityReplaced"))
                        End If

                        ' The action combo is touched only when actions are shown. An action ID of
                        ' zero or less clears the selection, so no action is preselected.
                        If _response.ShowAssessmentAction Then
                            If _response.QAActionID > 0 Then
                                cboAction.Value = _response.QAActionID
                            Else
                                cboAction.SelectedItem = Nothing
                            End If
                        End If
                    End If
            End Select
            If Not myPerformance Is Nothing Then myPerformance.LogEvent("LOAD CHECK: Screen formatted", False)


            Select Case _response.GetAssessmentFormat
                ' These three formats use the top combo on the header tab. The combo is filled
                ' before its Value is set, so the saved assessment ID can match an item. The start
                ' button is then disabled because an assessment is already chosen.
                Case eAssessmentFormat.TableCheck, eAssessmentFormat.FullAssessment, eAssessmentFormat.FitCheck
                    tbcAssessment.SelectedTab = tabHeader
                    cboAssessmentTop.Value = Nothing
                    If _response.AssessmentID > 0 Then
                        FillUltraComboCmd(cboAssessmentTop, _response.GetActiveAssessmentCommand_NoTarget, "", Nothing)
                        cboAssessmentTop.Value = _response.AssessmentID
                        FillAssessmentGrid()
                        btnStartAssessmentTop.Enabled = False
                    End If
                Case Else
                    ' All other formats fill the header grid here. Dropdown rows then have their
                    ' lookups re-run with the stored response, except when AssessmentTypeID is 16.
                    FillHeaderGrid(False)
                    If Not myPerformance Is Nothing Then
                        ' The DirectCast assumes gridHeader is bound to a DataTable. A different
                        ' source type would throw and be caught below.
                        Dim dtHeader = DirectCast(gridHeader.DataSource, DataTable)
                        myPerformance.LogEvent("LOAD CHECK: Fill Header grid", _
                                               dtHeader.Rows.Count, _
                                               GetDataTableSize(dtHeader), False)
                    End If

                    For Each myGridRow As UltraGridRow In gridHeader.Rows
                        If myGridRow.Cells("DataTypeID").Value = DataType.DropDown _
                        And Not (_response.AssessmentTypeID = 16) Then
                            TriggerLookup(NullToZero(myGridRow.Cells("DataLookupID").Value), _
                                          myGridRow.Cells("Response").Value, True, gridHeader)
                        End If
                    Next

                    ' The available assessments are loaded before cboAssessment.Value is assigned,
                    ' so the response's assessment ID can be matched in the list.
                    GetAvailableAssessments(False)
                    If _response.AssessmentID > 0 Then
                        LoadGuidance(_response.AssessmentID)
                        cboAssessment.Value = _response.AssessmentID
                        FillAssessmentGrid()
                        btnStartAssessment.Enabled = False
                    End If
            End Select

            ' This block only picks which grid's table to measure for the log. A grid with no data
            ' source is skipped rather than logged.
            If Not myPerformance Is Nothing Then
                Dim myReceipt As DataTable
                Select Case _response.GetAssessmentFormat
                    Case eAssessmentFormat.ShelfLifeCheck
                        myReceipt = DirectCast(gridShelfLife.DataSource, DataTable)
                    Case eAssessmentFormat.LabelCheck
                        myReceipt = DirectCast(gridLabelCheck.DataSource, DataTable)
                    Case Else
                        myReceipt = DirectCast(gridAssessment.DataSource, DataTable)
                End Select
                If myReceipt IsNot Nothing Then myPerformance.LogEvent("LOAD CHECK: Fill Assessment grid", _
                                                                       myReceipt.Rows.Count, _
                                                                       GetDataTableSize(myReceipt), False)
            End If

            ' The footer grid is filled for every format, after the header and assessment grids.
            FillFooterGrid()

            If Not myPerformance Is Nothing Then
                Dim myReceipt = DirectCast(gridFooter.DataSource, DataTable)
                If myReceipt IsNot Nothing Then myPerformance.LogEvent("LOAD CHECK: Fill Footer grid", _
                                                                   myReceipt.Rows.Count, _
                                                                   GetDataTableSize(myReceipt), False)
            End If

            ' Footer dropdown lookups are re-run with stored responses for every format except
            ' FullAssessment.
            For Each myGridRow As UltraGridRow In gridFooter.Rows
                If myGridRow.Cells("DataTypeID").Value = DataType.DropDown _
                And Not (_response.GetAssessmentFormat = eAssessmentFormat.FullAssessment) Then
                    TriggerLookup(NullToZero(myGridRow.Cells("DataLookupID").Value), _
                                  myGridRow.Cells("Response").Value, True, gridFooter)
                End If
            Next

            ' The corrective actions and both attachment tables are kept in form fields, and each
            ' is logged with its row count and size.
            _assessmentCas = _correctiveAction.GetCorrectiveActions_ByResponse(_response.ResponseID)
            If Not myPerformance Is Nothing Then myPerformance.LogEvent("LOAD CHECK: Get corrective actions", _
                                                                    _assessmentCas.Rows.Count, _
                                                                    GetDataTableSize(_assessmentCas), False)

            _assessmentAttachments = _attachment.GetAttachments(eAttachmentSource.ResponseAttachment, _response.ResponseID)
            If Not myPerformance Is Nothing Then myPerformance.LogEvent("LOAD CHECK: Get assessment attachments", _
                                                                    _assessmentAttachments.Rows.Count, _
                                                                    GetDataTableSize(_assessmentAttachments), False)

            _correctiveActionAttachments = _attachment.GetAttachments_ByResponse(_response.ResponseID)
            If Not myPerformance Is Nothing Then myPerformance.LogEvent("LOAD CHECK: Get corrective action atatchments", _
                                                                    _correctiveActionAttachments.Rows.Count, _
                                                                    GetDataTableSize(_correctiveActionAttachments), False)

            ' The header tab is selected again here for all formats. Earlier, only the top-combo
            ' formats selected it.
            tbcAssessment.SelectedTab = tabHeader

            ' The attachment button turns red when the response has at least one attachment, and
            ' black otherwise.
            If _assessmentAttachments.Rows.Count > 0 Then
                tbtnAttachment.ForeColor = Drawing.Color.Red
            Else
                tbtnAttachment.ForeColor = Drawing.Color.Black
            End If

            ' ID 3652, when fit check, show assessment section combo
            Select Case _response.GetAssessmentFormat
                ' The section combo is shown only for these formats and is filled with an "All"
                ' entry ahead of the sections for the assessment.
                Case eAssessmentFormat.BatchCheck, eAssessmentFormat.BatchIDCheck, eAssessmentFormat.FitCheck
                    lblQuestionSection.Visible = True
                    cboQuestionSection.Visible = True
                    ' ID 3652, fill the question section combo
                    FillUltraComboCmd(cboQuestionSection, _lookup.GetQuestionSectionCommand(_response.AssessmentID), myResources.LookupResource("CAP_All"), Nothing)
                Case Else
            End Select

            'if there is 1 or an error, hide
            If cboQuestionSection.Items.Count = 1 Then
                ' A single item, for example only the "All" entry, hides both the combo and its
                ' label. Formats not listed above keep whatever visibility the combo already had
                ' unless this applies.
                cboQuestionSection.Visible = False
                lblQuestionSection.Visible = False
            End If

            If Not myPerformance Is Nothing Then myPerformance.LogEvent("LOAD CHECK: Load check complete", True)
        Catch ex As Exception
            ' The exception is logged and not rethrown. Execution then continues to the resets
            ' below.
            ErrLog.WriteToErrLog(ex, "frmAssessment BindAssessment", eErrorLevel.Severe, "", False, 0)
        End Try

        ' These resets run after a normal finish or a caught exception, but not after the early
        ' exits above.
        _isBinding = False
        Hourglass(False)

    End Sub

    ''' <summary>
    ''' Keeps the assessment selector, the fetch button and the find button enabled together with
    ''' the start button. Disabling start after an assessment loads therefore locks the selection as
    ''' well.
    ''' </summary>
    Private Sub btnStartAssessment_EnabledChanged(sender As Object, e As EventArgs) _
    Handles btnStartAssessment.EnabledChanged

        cboAssessment.Enabled = btnStartAssessment.Enabled
        btnGetAssessments.Enabled = btnStartAssessment.Enabled
        tbtnFind.Enabled = btnStartAssessment.Enabled

    End Sub

#End Region

#Region "Assessment tree view"

    ''' <summary>
    ''' Rebuilds the question tree from the table bound to gridAssessment, under one root node named
    ''' after the selected assessment.
    ''' </summary>
    Private Sub FillAssessmentTreeView()
        Try
            Dim myAssessment = DirectCast(gridAssessment.DataSource, DataTable)

            With tvQuestions
                .BeginUpdate()

                .Nodes.Clear()

                Dim myNode As TreeNode

                ' The root's Tag is 0, so the handlers below always see a numeric Tag.
                myNode = .Nodes.Add("(" & cboAssessment.Text & ")")
                myNode.Tag = 0

                ' Rows are handled in table order. A child is nested only if its parent's node
                ' already exists; otherwise it is added at the top level.
                For Each myRow As DataRow In myAssessment.Rows
                    myNode = Nothing
                    Dim myID As String = myRow.Item("AssessmentQuestionID").ToString
                    Dim myText As String

                    ' For questions containing "<font", the text after the first "</font>" is
                    ' kept. InStr returns a 1-based position p, and p + 6 is the 0-based index
                    ' just after the seven-character tag. For example, "<font>Hi</font>Why?" gives
                    ' p = 9, a start of 15 and a length of 19 - 15 = 4, which yields "Why?". No
                    ' sort number is prefixed in this case.
                    If InStr(CType(myRow.Item("Question"), String), "<font") > 0 Then

                        myText = (myRow.Item("Question").Substring(InStr(CType(myRow.Item("Question"), String), "</font>") + 6, Len(myRow.Item("Question").ToString) - (InStr(CType(myRow.Item("Question"), String), "</font>") + 6)))
                    Else
                        ' Otherwise the label is the sort number, a dot and the question, for
                        ' example "2.1. Is the seal intact?".
                        myText = myRow.Item("SortNumber") + ". " + myRow.Item("Question")
                    End If

                    If IsNull(myRow.Item("ParentQuestionID")) Then
                        ' The node key is the question ID string, so a later Find by
                        ' ParentQuestionID can locate it.
                        myNode = .Nodes.Add(myID, myText)
                    Else
                        Dim myNodes() As TreeNode
                        ' Find searches every level of the tree, so parents nested at any depth
                        ' are found, and the first match is used.
                        myNodes = .Nodes.Find(myRow.Item("ParentQuestionID").ToString, True)
                        ' ID 1532, handle requested element not present
                        If myNodes.Length > 0 Then
                            myNode = myNodes(0).Nodes.Add(myID, myText)
                        Else
                            myNode = .Nodes.Add(myID, myText)
                        End If
                    End If
                    If Not myNode Is Nothing Then
                        ' The Tag holds the integer question ID that the selection handlers
                        ' compare against grid rows.
                        myNode.Tag = CInt(myID)
                    End If
                Next
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment FillAssessmentTreeView", eErrorLevel.Severe, "", False, 0)
        Finally
            ' EndUpdate in Finally pairs with BeginUpdate even when building the nodes fails.
            tvQuestions.EndUpdate()
        End Try

    End Sub

    ''' <summary>
    ''' Moves the grid to the question whose ID matches the selected node's Tag.
    ''' </summary>
    Private Sub tvQuestions_AfterSelect(sender As Object, e As TreeViewEventArgs) _
    Handles tvQuestions.AfterSelect
        Try
            If IsNumeric(e.Node.Tag) Then
                ' All column filters are cleared first, so the matching row is not hidden by an
                ' earlier double-click filter.
                gridAssessment.DisplayLayout.Bands(0).ColumnFilters.ClearAllFilters()
                Dim myID As Integer = CInt(e.Node.Tag)
                For Each myGridRow As UltraGridRow In gridAssessment.Rows
                    ' The first row whose ID equals the Tag wins. A null ID counts as 0 here, the
                    ' same as the root's Tag.
                    If NullToZero(myGridRow.Cells("AssessmentQuestionID").Value) = myID Then
                        ' The Response cell becomes active and the only selected cell.
                        gridAssessment.ActiveCell = myGridRow.Cells("Response")
                        gridAssessment.Selected.Cells.Clear()
                        gridAssessment.Selected.Cells.Add(gridAssessment.ActiveCell)
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment tvQuestions_AfterSelect", eErrorLevel.Severe, "", False, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Filters the grid to the selected question and the questions whose sort numbers start with
    ''' its sort number.
    ''' </summary>
    Private Sub tvQuestions_DoubleClick(sender As Object, e As EventArgs) _
    Handles tvQuestions.DoubleClick

        Try
            Dim mySelectedNode As TreeNode = tvQuestions.SelectedNode

            If Not mySelectedNode Is Nothing Then
                Dim myBand = gridAssessment.DisplayLayout.Bands(0)
                ' The previous SortNumber condition is removed first so that conditions do not
                ' build up. When no row matches the Tag, the column is left unfiltered.
                myBand.ColumnFilters("SortNumber").ClearFilterConditions()
                If IsNumeric(mySelectedNode.Tag) Then
                    ' The lookup uses the DataTable rather than the grid rows, so it finds the
                    ' question even while grid rows are filtered out.
                    Dim myRows() As DataRow = DirectCast(gridAssessment.DataSource, DataTable).Select("AssessmentQuestionID = " & mySelectedNode.Tag)
                    If myRows.Length > 0 Then
                        Dim myFilterCondition As FilterCondition
                        ' With StartsWith, selecting a question numbered "3.2" keeps rows numbered
                        ' "3.2", "3.2.1" and "3.2.2".
                        myFilterCondition = New FilterCondition(FilterComparisionOperator.StartsWith, myRows(0).Item("SortNumber"))
                        myBand.ColumnFilters("SortNumber").FilterConditions.Add(myFilterCondition)
                    End If
                End If
            End If


        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment tvQuestions_DoubleClick", eErrorLevel.Severe, "", False, 0)
        End Try

    End Sub

#End Region

End Class

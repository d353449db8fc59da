' Builds and formats the comment-section footer grid of the assessment form, giving each answer
' cell an editor chosen from the row's data type, and handles the form's copy, delete,
' tab-visibility, overall-comment, header-navigation and guidance-loading events. FillFooterGrid
' either resets an already bound footer for a new check or loads and formats it from scratch, and
' the editor buttons it attaches route back through ComboButtonAction_Footer, ShowFooterTextDialog
' and ShowFooterNumberPad to shared dialog helpers. Copying and deleting both go through the
' shared _response object, whose ResponseID decides which check is loaded, copied or deleted. Each
' of those handlers therefore sets ResponseID first and resets it, or resets the form, afterwards.
' The copy raises _isBinding and _copyingInProgress around the header reload and lowers them in
' Finally.
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinMaskedEdit
Imports Infragistics.Win.UltraWinSpellChecker
Imports Infragistics.Win
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Common.clsResponse
Imports Lanvalor.QC.Common.clsDataLookup
Imports Lanvalor.QC.Common.SystemGlobals
Imports Lanvalor.QC.Common.WinGridSettings
Imports Lanvalor.QC.Common.DataFunctions
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports System.Data.SqlClient
Imports Enumerators = Lanvalor.QC.Common.Enumerators

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

#Region "Footer Grid "
    ''' <summary>
    ''' Fills the footer only for non-supplemental formats that include a comment section. If the
    ''' grid is already bound and the check is new (ResponseID 0), it keeps the existing layout and
    ''' editors and only clears answers. Otherwise it loads the footer rows and attaches a per-row
    ''' editor. Errors are logged at medium level and not rethrown, so a failure can leave the grid
    ''' partly formatted.
    ''' </summary>
    Private Sub FillFooterGrid()
        Try
            Dim assessmentFormat As eAssessmentFormat = _response.GetAssessmentFormat()
            If assessmentFormat = eAssessmentFormat.Supplemental OrElse assessmentFormat = eAssessmentFormat.Supplemental_Extension Then Exit Sub
            If Not _includeCommentSection Then Exit Sub
            Dim dtResult As DataTable = Nothing
            ' A bound grid with ResponseID 0 means the form was reset for a new check, so the
            ' existing rows are reused instead of being reloaded from the database.
            If Not gridFooter.DataSource Is Nothing And _response.ResponseID = 0 Then
                For Each row As UltraGridRow In gridFooter.Rows
                    ' Clearing the footer row IDs on every row makes a later save treat the
                    ' answers as new rows rather than updates of the previous check's rows.
                    row.Cells("ResponseFooterID").Value = DBNull.Value
                    If row.Cells("ClearForNewCheck").Value = True Then
                        row.Cells("Response").Value = DBNull.Value
                        row.Cells("ResponseText").Value = DBNull.Value
                        row.Update()
                    End If
                Next
                ' A second pass re-runs the lookup for each cleared row that has a DataLookupID,
                ' so its list is rebuilt now that the answer is empty.
                For Each myRow As UltraGridRow In gridFooter.Rows
                    If myRow.Cells("ClearForNewCheck").Value = True Then
                        If Not IsNull(myRow.Cells("DataLookupID").Value) Then
                            RefreshLookup(myRow, gridFooter)
                            myRow.Update()
                        End If
                    End If
                Next
                ' Accepting the changes marks the cleared values as the new baseline, so the reset
                ' itself is not seen as unsaved user edits.
                DirectCast(gridFooter.DataSource, DataTable).AcceptChanges()

                _footerMultiple = _response.GetResponseFooterMultiple()
            Else
                dtResult = Nothing
                dtResult = _response.GetAssessmentFooter()
                _footerMultiple = _response.GetResponseFooterMultiple()
                FillGridFromTable(gridFooter, dtResult)
                ' Only the null check guards the formatting below. An empty but non-null table
                ' still gets formatted and then ends up with the grid hidden.
                If dtResult Is Nothing Then Exit Sub

                'format grid
                gridFooter.DisplayLayout.AutoFitStyle = AutoFitStyle.ExtendLastColumn
                With gridFooter.DisplayLayout.Bands(0)
                    .Columns("AssessmentFooterID").Hidden = True
                    .Columns("FooterText").CellActivation = Activation.NoEdit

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
                End With

                For Each row As UltraGridRow In gridFooter.Rows
                    ' dataType starts as the row's own type. For lookup rows it may be replaced
                    ' below by Lookup_DataTypeID, and the second Select Case builds the editor
                    ' from that effective type.
                    Dim dataType As Enumerators.DataType = row.Cells("DataTypeID").Value

                    Select Case row.Cells("DataTypeID").Value
                        Case Enumerators.DataType.Lookup, Enumerators.DataType.CustomLookup
                            Dim DataLookupId As Integer = NullToZero(row.Cells("DataLookupID").Value)
                            Dim lookupSelectCmd As SqlCommand = Nothing
                            ' Standard lookups get their list from RefreshLookup. Custom lookups
                            ' build their own combo from the command that _lookup returns for
                            ' CustomLookupID.
                            If row.Cells("DataTypeID").Value = Enumerators.DataType.Lookup Then
                                DataLookupId = NullToZero(row.Cells("DataLookupID").Value)
                                If DataLookupId > 0 Then
                                    RefreshLookup(row, gridFooter)
                                End If
                            Else
                                DataLookupId = NullToZero(row.Cells("CustomLookupID").Value)
                                ' A custom lookup with no IsCombo value defaults to a combo, so
                                ' the single-item auto-select further down applies to it.
                                If IsNull(row.Cells("IsCombo").Value) Then row.Cells("IsCombo").Value = True
                                If DataLookupId > 0 Then
                                    lookupSelectCmd = _lookup.GetLookupCommand(row.Cells("DataTypeID").Value, DataLookupId)
                                    Dim combo As UltraComboEditor = CreateUltraComboEditor()
                                    FillUltraComboCmd(combo, ResultOfCommandDT(lookupSelectCmd), "", Nothing, Nothing)
                                    Dim comboButton As New EditorButton()
                                    comboButton.Text = "+"
                                    comboButton.Key = "ComboPopup"
                                    comboButton.ButtonStyle = UIElementButtonStyle.Button3D
                                    comboButton.Appearance = _buttonAppearance
                                    combo.ButtonsRight.Add(comboButton)
                                    AddHandler combo.EditorButtonClick, AddressOf Me.ComboButtonAction_Footer
                                    ' The combo's "+" button has the key "ComboPopup", which
                                    ' ComboButtonAction_Footer uses to open the popup for the
                                    ' footer grid. DropDownValidate limits the cell to values from
                                    ' the combo's list.
                                    SetEditorComponent(row.Cells("Response"), combo)
                                    row.Cells("Response").Style = ColumnStyle.DropDownValidate
                                End If
                            End If
                            ' When no custom combo was built (always the case for standard
                            ' lookups, since lookupSelectCmd stays Nothing) or the row is flagged
                            ' as not a combo, the editor follows Lookup_DataTypeID. For example, a
                            ' lookup whose Lookup_DataTypeID is TextBox gets the 255-character
                            ' text editor.
                            If (Not IsNull(row.Cells("Lookup_DataTypeID").Value)) AndAlso (lookupSelectCmd Is Nothing Or row.Cells("IsCombo").Value = False) Then
                                dataType = row.Cells("Lookup_DataTypeID").Value
                            End If
                    End Select

                    Select Case dataType
                        Case Enumerators.DataType.YesNo
                            Dim yesNoList As New ValueList
                            ' The list stores 1 and 0 as the answer values and shows the localized
                            ' captions "Yes" and "No".
                            yesNoList.ValueListItems.Add(1, myResources.LookupResource("CAP_Yes"))
                            yesNoList.ValueListItems.Add(0, myResources.LookupResource("CAP_No"))
                            row.Cells("Response").ValueList = yesNoList
                            row.Cells("Response").Style = ColumnStyle.DropDownList
                        Case Enumerators.DataType.MultiForm
                            row.Cells("Response").Style = ColumnStyle.Date
                        Case Enumerators.DataType.SpinEditor
                            row.Cells("Response").Style = ColumnStyle.DateTime
                        Case Enumerators.DataType.Calendar
                            row.Cells("Response").Style = ColumnStyle.Time
                        Case Enumerators.DataType.TextBox
                            Dim editText As New EditorWithText
                            ' Free-text answers are capped at 255 characters. The "+" button opens
                            ' the larger text dialog on the footer grid's Response column.
                            editText.TextBox.MaxLength = 255
                            Dim btnText As New EditorButton
                            btnText.Text = "+"
                            btnText.ButtonStyle = UIElementButtonStyle.Button3D
                            btnText.Appearance = _buttonAppearance
                            AddHandler btnText.Click, AddressOf ShowFooterTextDialog
                            editText.ButtonsRight.Add(btnText)
                            row.Cells("Response").Editor = editText
                        Case Enumerators.DataType.IntegerNum, Enumerators.DataType.DecimalNum
                            Dim editNum As New UltraNumericEditor
                            editNum.MaskDisplayMode = MaskMode.IncludeLiterals
                            If dataType = Enumerators.DataType.IntegerNum Then
                                editNum.NumericType = NumericType.Integer
                                ' The integer mask allows an optional minus sign and up to five
                                ' digits, so the range is -99999 to 99999.
                                editNum.MaskInput = "-nnnnn"
                            Else
                                editNum.NumericType = NumericType.Double
                                editNum.MaskInput = NumberDecimalFormat(2)
                            End If
                            editNum.SpinButtonDisplayStyle = ButtonDisplayStyle.Always

                            Dim numberPadEditor = New EditorButton

                            numberPadEditor.Appearance.ThemedElementAlpha = Alpha.Transparent
                            numberPadEditor.Appearance.BackColor = _lanvalorGreen
                            numberPadEditor.Appearance.Image = myImages.LoadImage("inline_numberpad")
                            numberPadEditor.ButtonStyle = UIElementButtonStyle.Button3D
                            ' The "NumberPad" key matches the button key used by the catch-all
                            ' text editor below. Both are wired to ShowFooterNumberPad.
                            numberPadEditor.Key = "NumberPad"

                            AddHandler editNum.EditorButtonClick, AddressOf Me.ShowFooterNumberPad
                            editNum.ButtonsRight.Add(numberPadEditor)
                            SetEditorComponent(row.Cells("Response"), editNum)
                        Case Enumerators.DataType.Lookup, Enumerators.DataType.CustomLookup
                            'these have already been set ok earlier, or set by the lookup_DataTypeID
                            If NullToZero(row.Cells("Response").Value) = -1 Then
                                row.Cells("Response").Value = row.Cells("ResponseText").Value
                            End If
                            If row.Cells("IsCombo").Value = True Then
                                ' This treats the cell's editor component as an UltraComboEditor.
                                ' When that combo has exactly one item, the item is chosen
                                ' automatically.
                                With CType(row.Cells("Response").EditorComponent, UltraComboEditor)
                                    If .Items.Count = 1 Then row.Cells("Response").Value = .Items(0).DataValue
                                End With
                            End If
                        Case Else
                            ' Any other type gets a plain text editor limited to 50 characters,
                            ' plus an on-screen number pad button.
                            Dim editText As New EditorWithText
                            editText.TextBox.MaxLength = 50
                            row.Cells("Response").Editor = editText
                            Dim numberPad = New EditorButton
                            numberPad.Key = "NumberPad"
                            numberPad.Appearance.ThemedElementAlpha = Alpha.Transparent
                            numberPad.Appearance.BackColor = _lanvalorGreen
                            numberPad.Appearance.Image = myImages.LoadImage("inline_numberpad")
                            numberPad.ButtonStyle = UIElementButtonStyle.Button3D
                            AddHandler editText.EditorButtonClick, AddressOf Me.ShowFooterNumberPad
                            editText.ButtonsRight.Add(numberPad)
                    End Select

                    If row.Cells("ResponseRequired").Value = True Then
                        ' Required questions get a coloured asterisk in their caption.
                        ' FormattedText style is needed so the added markup is rendered rather
                        ' than shown as raw text.
                        row.Cells("FooterText").Value = AddColouredAsterisk(row.Cells("FooterText").Value)
                        row.Cells("FooterText").Style = ColumnStyle.FormattedText
                    End If
                Next
                With gridFooter.DisplayLayout.Bands(0)
                    ' Widths are relative to the header grid. For example, a 1200-pixel header
                    ' gives the caption column a minimum of 200 and the answer column a minimum of
                    ' 600.
                    .Columns("FooterText").MinWidth = CInt(gridHeader.Width / 6)
                    .Columns("Response").AutoSizeEdit = DefaultableBoolean.True
                    .Columns("Response").AutoSizeMode = ColumnAutoSizeMode.AllRowsInBand
                    .Columns("Response").MinWidth = CInt(gridHeader.Width / 2)
                    .Columns("ResponseText").Hidden = True
                End With
                If gridFooter.Rows.Count > 0 Then
                    gridFooter.Visible = True
                    ' The footer takes 30% of the header tab's height, e.g. 150 pixels for a
                    ' 500-pixel tab.
                    gridFooter.Height = CInt(tabHeader.Height * 0.3)
                    gridFooter.ActiveRow = gridFooter.Rows(0)
                Else
                    gridFooter.Visible = False
                End If

                dtResult = DirectCast(gridFooter.DataSource, DataTable)
                ' Accepting changes here makes the asterisk captions and auto-selected single
                ' items part of the loaded baseline, so they do not register as pending edits.
                dtResult.AcceptChanges()

                _footerMultiple = _response.GetResponseFooterMultiple()
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment FillFooterGrid", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Routes the footer combo's editor buttons by their Key. Buttons with any other key are
    ''' ignored.
    ''' </summary>
    Private Sub ComboButtonAction_Footer(ByVal sender As Object, ByVal e As EditorButtonEventArgs)
        Select Case e.Button.Key
            Case "ComboPopup"
                ShowComboPopup(gridFooter)
            Case "ComboFullList"
                ShowComboFullList(gridFooter)
        End Select
    End Sub
    Private Sub ShowFooterTextDialog(ByVal sender As Object, ByVal e As EditorButtonEventArgs)
        ShowTextDialog(gridFooter, "Response")
    End Sub
    Private Sub ShowFooterNumberPad(ByVal sender As Object, ByVal e As EditorButtonEventArgs)
        ShowNumberPad(gridFooter)
    End Sub
#End Region

    ''' <summary>
    ''' Pressing Delete on a selected previous check runs the same delete path as the toolbar
    ''' button, including its save and confirmation prompts.
    ''' </summary>
    Private Sub gridPrevious_KeyUp(sender As Object, e As KeyEventArgs) Handles gridPrevious.KeyUp
        If e.KeyCode = Keys.Delete And gridPrevious.ActiveRow IsNot Nothing Then
            DeleteAssessment()
        End If
    End Sub

    Private Sub tabHeader_Enter(sender As Object, e As EventArgs) Handles tabHeader.Enter
        ' Copying into the header is offered only for a new, unsaved check whose format is not
        ' Transparency_Soil and whose header questions allow copying.
        If _response.GetAssessmentFormat() <> eAssessmentFormat.Transparency_Soil And _response.ResponseID = 0 And _response.HeaderQuestionsCopy Then
            tbtnCopy.Visible = True
        End If
    End Sub

    Private Sub tabHeader_Leave(sender As Object, e As EventArgs) Handles tabHeader.Leave
        tbtnCopy.Visible = False
    End Sub

    ''' <summary>
    ''' Copies header answers from another check into the current form as a new, unsaved check. On
    ''' the header tab the source is the last response of the current assessment type. On any other
    ''' tab the source is the row selected in the previous-checks grid.
    ''' </summary>
    Private Sub tbtnCopy_Click(sender As Object, e As EventArgs) Handles tbtnCopy.Click
        Try
            ' On the previous-checks tab a copy needs a selected row; without one nothing happens.
            If tbcAssessment.SelectedTab Is tabPrevious And gridPrevious.ActiveRow Is Nothing Then Exit Sub

            If tbcAssessment.SelectedTab Is tabHeader Then
                _response.ResponseID = _response.GetLastResponseID(_response.AssessmentTypeID)
            Else
                Dim sourceId As Integer = CInt(gridPrevious.ActiveRow.GetCellValue("ResponseID"))
                ' A check viewed from this tab is put aside first, so the copy is a new check (not the viewed one's
                ' status, start time and answers under a new ID).
                If _response.ResponseID > 0 Then NewAssessment()
                _response.ResponseID = sourceId ' if you want to copy from a previous response selected in the previous responses grid
            End If

            ' _isBinding and _copyingInProgress stay set while the header grid is refilled and the
            ' lookups are triggered, and Finally clears them even if the copy fails. _repeatCheck
            ' is turned off for the copy.
            _isBinding = True
            _repeatCheck = False
            _copyingInProgress = True

            ' FillHeaderGrid loads the header answers of whatever check ResponseID points to at
            ' this moment, which is the copy source.
            FillHeaderGrid(True)

            For Each row As UltraGridRow In gridHeader.Rows
                If row.Cells("DataTypeID").Value = Enumerators.DataType.Lookup And _response.GetAssessmentFormat <> eAssessmentFormat.Multiform Then
                    ' Lookups are triggered for copied lookup answers so that dependent values
                    ' follow them, except in Multiform assessments.
                    TriggerLookup(NullToZero(row.Cells("DataLookupID").Value), row.Cells("Response").Value, True, gridHeader)
                End If
            Next
            ' ResponseID is reset only after the source's answers are loaded, so saving creates a
            ' new check.
            _response.ResponseID = 0
            Dim dt As DataTable = CType(gridHeader.DataSource, DataTable)

            For Each dr In dt.Rows
                ' Clearing the header row IDs and the multi-answer row IDs makes the copied
                ' answers insert as new rows instead of overwriting the source check's rows.
                dr("ResponseHeaderID") = DBNull.Value
            Next

            For Each dr In _headerMultiple.Rows
                dr("ResponseHeaderMultiID") = DBNull.Value
            Next

            tbcAssessment.SelectedTab = tabHeader
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment tbtnCopy_Click", eErrorLevel.High, "", False, 0)
        Finally

            _isBinding = False
            _copyingInProgress = False
        End Try
    End Sub

    Private Sub tabPrevious_Enter(sender As Object, e As EventArgs) Handles tabPrevious.Enter
        tbtnDelete.Visible = True
        ' Unlike the header tab, no ResponseID 0 condition applies here, because copying from a
        ' selected previous check first sets aside any check that is currently loaded.
        If _response.GetAssessmentFormat() <> eAssessmentFormat.Transparency_Soil And _response.HeaderQuestionsCopy Then
            tbtnCopy.Visible = True
        End If
    End Sub

    Private Sub tabPrevious_Leave(sender As Object, e As EventArgs) Handles tabPrevious.Leave
        tbtnDelete.Visible = False
        tbtnCopy.Visible = False
    End Sub

    Private Sub tbtnDelete_Click(sender As Object, e As EventArgs) Handles tbtnDelete.Click
        If gridPrevious.ActiveRow Is Nothing Then Exit Sub
        DeleteAssessment()
    End Sub

    ''' <summary>
    ''' Deletes the check selected in the previous-checks grid. It first offers to save unsaved
    ''' work, then refuses approved checks, then asks for confirmation.
    ''' </summary>
    Private Sub DeleteAssessment()
        Try
            Dim responseId As Integer

            ' Any unsaved change in the header, assessment, label-check or shelf-life grids, or in
            ' the samples or corrective-action tables, triggers the save prompt. Answering No
            ' continues the delete without saving, and a failed save stops it.
            If IsGridModified(gridHeader) Or IsGridModified(gridAssessment) Or IsDataTableModified(_assessmentSamples) Or IsDataTableModified(_assessmentCas) Or IsGridModified(gridLabelCheck) Or IsGridModified(gridShelfLife) Then
                If CustomMessageBox(myResources.LookupResource("MSG_SaveChanges"), ApplicationName, MessageBoxButtons.YesNo,
                    MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, 0, 0) = System.Windows.Forms.DialogResult.Yes Then
                    If Not SaveAssessment(False) Then Exit Sub
                End If
            End If

            responseId = CInt(NullToZero(gridPrevious.ActiveRow.Cells("ResponseID").Value))
            If responseId = 0 Then
                Exit Sub
            End If

            ' ResponseID is pointed at the selected check so that GetResponseDataRow loads its
            ' status and DeleteResponse acts on it.
            _response.ResponseID = responseId
            _response.GetResponseDataRow(0)
            If _response.ResponseStatus = eResponseStatus.Approved Then
                CustomMessageBox(myResources.LookupResource("MSG_CannotDeleteResponse"), ApplicationName, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 0, 0)
                ' After refusing an approved check, the form is reset and returned to the
                ' previous-checks tab, so that check does not stay loaded as the current one.
                NewAssessment(False)
                tbcAssessment.SelectedTab = tabPrevious
                Exit Sub
            End If

            ' The confirmation text gets the check number in place of {CHECKNUM}. Its default
            ' button is No (Button2), so pressing Enter does not delete.
            If CustomMessageBox(myResources.LookupResource("MSG_ConfirmDeleteCheck").Replace("{CHECKNUM}", responseId.ToString),
                    ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2, 0, 0) = _
                System.Windows.Forms.DialogResult.Yes Then
                If _response.DeleteResponse() Then
                    ' The grid row is removed only after the database delete succeeds. Passing
                    ' False suppresses the grid's own delete prompt, since the user has already
                    ' confirmed.
                    gridPrevious.ActiveRow.Delete(False)
                    NewAssessment(False)
                    tbcAssessment.SelectedTab = tabPrevious
                End If
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "DeleteAssessment", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    Private Sub lblComments_Overall_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblComments_Overall.LinkClicked
        Try
            ' The overall comment is edited in a larger dialog and copied back only on OK, so
            ' cancelling leaves the text unchanged. Using disposes of the dialog afterwards.
            Using frmTextDialog As New frmTextDialog
            frmTextDialog.txt.Text = txtComments_Overall.Text
            If frmTextDialog.ShowDialog(myForms.AppMDIForm) = DialogResult.OK Then
                txtComments_Overall.Text = frmTextDialog.txt.Text
            End If
            End Using
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment lblComments_Overall_LinkClicked", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub
    Private Sub gridHeader_KeyUp(sender As Object, e As KeyEventArgs) Handles gridHeader.KeyUp
        ' Enter or Tab on the header grid's last row rebuilds the assessment list with
        ' GetAvailableAssessments(False). Any earlier selection is restored, and focus moves on to
        ' the next row in edit mode.
        If gridHeader.ActiveRow IsNot Nothing AndAlso gridHeader.ActiveRow.Index = gridHeader.Rows.Count - 1 Then
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    Dim assessmentId As Integer
                    ' assessmentId stays 0 when nothing is selected, so no selection is restored
                    ' after the list is rebuilt.
                    If cboAssessment.SelectedItem IsNot Nothing Then assessmentId = CType(cboAssessment.SelectedItem.DataValue, Integer)
                    GetAvailableAssessments(False)
                    If assessmentId > 0 Then cboAssessment.Value = assessmentId
                    gridHeader.PerformAction(UltraGridAction.NextRowIntoEdit)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Adds the instrument-level and assessment-level guidance for assessmentId to the existing
    ''' guidance. The result is then reduced to distinct rows.
    ''' </summary>
    Private Sub LoadGuidance(assessmentId As Integer)
        Dim instrumentGuidance As DataTable = _lookup.GetGuidanceDataTable(eGuidanceSource.Instrument, assessmentId)
        ' currentGuidance refers to the same table as _guidance, so the imported rows are added to
        ' the existing guidance rather than to a copy.
        Dim currentGuidance As DataTable = _guidance

        If instrumentGuidance IsNot Nothing Then
            For Each dr As DataRow In instrumentGuidance.Rows
                currentGuidance.ImportRow(dr)
            Next
        End If
        Dim assessmentGuidance As DataTable = _lookup.GetGuidanceDataTable(eGuidanceSource.Assessment, assessmentId)
        If assessmentGuidance IsNot Nothing Then
            For Each dr As DataRow In assessmentGuidance.Rows
                currentGuidance.ImportRow(dr)
            Next
        End If
        If currentGuidance IsNot Nothing Then
            ' ToTable(True, ...) keeps one row for each distinct combination of the eight listed
            ' columns. For example, a guidance item that arrives identically from both the
            ' instrument and the assessment appears once. _guidance is replaced by this new table,
            ' and any other columns are dropped.
            _guidance = currentGuidance.DefaultView.ToTable(True, "GuidanceID", "GuidanceDesc", "GuidanceString", "GuidanceURL", "ProcedureURL", "SpecificationURL", "NumAttachments",
                "NumLinkedAttachments")
        End If
    End Sub

End Class

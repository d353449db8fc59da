' Fills the assessment header grid with one row per header field and gives each row's Response
' cell an editor that fits its data type. There are two paths: if a copy is already bound and
' unsaved, the flagged rows are cleared and their lookups refreshed; otherwise a header table is
' loaded and the column layout and editors are built row by row. Both paths end by accepting the
' table's changes and refreshing _headerMultiple. ShowTextDialog edits free text in the header
' grid or another grid. Option Strict Off permits the late-bound cell comparisons such as Value =
' True.
Option Strict Off
Imports System.ComponentModel
Imports Lanvalor.QC.Common
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports InstrumentHandlers
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports Enumerators = Lanvalor.QC.Common.Enumerators

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

#Region "BuildAssessmentGrid"

    ''' <summary>
    ''' blnCopy is only passed through to GetAssessmentHeader. Any exception is logged and
    ''' swallowed, so the grid can be left partly configured.
    ''' </summary>
    Private Sub FillHeaderGrid(ByVal blnCopy As Boolean)
        Try
            'Check if previously assessed and a copy is already selected
            If gridHeader.DataSource IsNot Nothing And _response.ResponseID = 0 And cboAssessmentTop.Visible = False Then

                ' Every row loses its ResponseHeaderID. Only rows flagged ClearForNewCheck lose
                ' their Response and ResponseText.
                For Each row As UltraGridRow In gridHeader.Rows
                    row.Cells("ResponseHeaderID").Value = DBNull.Value
                    If row.Cells("ClearForNewCheck").Value = True Then
                        row.Cells("Response").Value = DBNull.Value
                        row.Cells("ResponseText").Value = DBNull.Value
                        row.Update()
                    End If
                Next


                ' Runs as a second pass, so lookups are refreshed only after all flagged rows have
                ' been cleared. Only rows with a DataLookupID are refreshed.
                For Each row As UltraGridRow In gridHeader.Rows
                    If row.Cells("ClearForNewCheck").Value = True Then
                        If Not IsNull(row.Cells("DataLookupID").Value) Then
                            RefreshLookup(row, gridHeader)
                            row.Update()
                        End If
                    End If
                Next

                ' Makes the cleared values the table's baseline, so the reused copy does not count
                ' as edited.
                CType(gridHeader.DataSource, DataTable).AcceptChanges()
                _headerMultiple = _response.GetResponseHeaderMultiple

            Else
                ' dtHeader stays Nothing when the top combo is visible but its value is not
                ' positive. In that case the grid is still filled, and the method then exits at
                ' the Nothing check below.
                Dim dtHeader As DataTable = Nothing
                If cboAssessmentTop.Visible = False Then
                    ' With the top combo hidden, header id 0 is requested.
                    dtHeader = _response.GetAssessmentHeader(0, blnCopy)
                Else
                    If NullToZero(cboAssessmentTop.Value) > 0 Then
                        dtHeader = _response.GetAssessmentHeader(cboAssessmentTop.Value, blnCopy)
                        ' Falls back to id 0 when the chosen id yields no rows. For example, a
                        ' combo value of 12 with 0 rows reloads using 0.
                        If dtHeader.Rows.Count = 0 Then dtHeader = _response.GetAssessmentHeader(0, blnCopy)
                    End If
                End If

                _headerMultiple = _response.GetResponseHeaderMultiple
                ' The grid is filled before the Nothing check. The layout steps below need a real
                ' table.
                WinGridSettings.FillGridFromTable(gridHeader, dtHeader)

                If dtHeader Is Nothing Then
                    Exit Sub
                End If

                ' These columns are hidden from view but are still read per row below, so they
                ' must exist in every table GetAssessmentHeader returns.
                gridHeader.DisplayLayout.AutoFitStyle = AutoFitStyle.ExtendLastColumn
                Dim band0 As UltraGridBand = gridHeader.DisplayLayout.Bands(0)
                band0.Columns("AssessmentHeaderID").Hidden = True
                band0.Columns("HeaderText").CellActivation = Activation.NoEdit
                band0.Columns("DataTypeID").Hidden = True
                band0.Columns("DataLookupID").Hidden = True
                band0.Columns("SourceObjectColumn").Hidden = True
                band0.Columns("CustomLookupID").Hidden = True
                band0.Columns("ResponseRequired").Hidden = True
                band0.Columns("ResponseHeaderID").Hidden = True
                band0.Columns("Lookup_DataTypeID").Hidden = True
                band0.Columns("ClearForNewCheck").Hidden = True
                band0.Columns("IsCombo").Hidden = True
                band0.Columns("AllowMultiSelect").Hidden = True
                band0.Columns("AllowEdit").Hidden = True
                band0.Columns("VariableItem").Hidden = True
                band0.Columns("AllowCopy").Hidden = True
                band0.Columns("IsMultiCheckUnique").Hidden = True

                ' Each row passes through two Select blocks. The first wires up lookups and may
                ' swap the effective type in intDataType. The second builds the Response editor
                ' from that effective type.
                For Each row As UltraGridRow In gridHeader.Rows

                    ' Starts as the stored type. It is replaced only by a field-bound lookup that
                    ' is not a combo.
                    Dim intDataType As Integer = row.Cells("DataTypeID").Value
                    Select Case row.Cells("DataTypeID").Value

                        Case Enumerators.DataType.Lookup, Enumerators.DataType.TaskResponse

                            Dim intLookupID As Integer
                            ' A DataTypeID of 9 reads DataLookupID. The other type matched by this
                            ' Case reads CustomLookupID.
                            If row.Cells("DataTypeID").Value = 9 Then
                                intLookupID = NullToZero(row.Cells("DataLookupID").Value)
                                If intLookupID > 0 Then RefreshLookup(row, gridHeader)

                                ' A lookup bound to a field is edited as that field's type unless
                                ' it is a combo. For example, Lookup_DataTypeID 7 with IsCombo
                                ' False gets the numeric editor.
                                If Not IsNull(row.Cells("Lookup_DataTypeID").Value) Then  'bound to field data type
                                    If row.Cells("IsCombo").Value = False Then
                                        intDataType = row.Cells("Lookup_DataTypeID").Value
                                    End If
                                End If
                            Else
                                intLookupID = NullToZero(row.Cells("CustomLookupID").Value)
                                ' A null IsCombo defaults to True, so the later IsCombo checks
                                ' treat this row as a combo.
                                If IsNull(row.Cells("IsCombo").Value) Then row.Cells("IsCombo").Value = True
                                If intLookupID > 0 Then
                                    ' The combo is loaded from the lookup command's result and
                                    ' given a "ComboPopup" button handled by
                                    ' ComboButtonAction_Header.
                                    Dim cmd As SqlClient.SqlCommand = _lookup.GetLookupCommand(row.Cells("DataTypeID").Value, intLookupID)
                                    Dim cboLookup As UltraComboEditor = CreateUltraComboEditor()
                                    FillUltraComboCmd(cboLookup, ResultOfCommandDT(cmd))
                                    Dim editButton As New Infragistics.Win.UltraWinEditors.EditorButton
                                    editButton.Appearance.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent 'Turn off the theme image
                                    editButton.Appearance.BackColor = _lanvalorGreen
                                    editButton.Appearance.Image = myImages.LoadImage("inline_lookup")
                                    editButton.ButtonStyle = UIElementButtonStyle.Borderless 'Do not show default button
                                    editButton.Key = "ComboPopup"
                                    cboLookup.ButtonsRight.Add(editButton)
                                    AddHandler cboLookup.EditorButtonClick, AddressOf ComboButtonAction_Header
                                    ' DropDownValidate makes the cell check typed text against the
                                    ' combo's items.
                                    SetEditorComponent(row.Cells("Response"), cboLookup)
                                    row.Cells("Response").Style = ColumnStyle.DropDownValidate
                                    ' Copies the preselected item's display text into
                                    ' ResponseText, if an item is selected.
                                    If Not IsNull(cboLookup.SelectedItem) Then
                                        row.Cells("ResponseText").Value = cboLookup.SelectedItem.DisplayText
                                    End If
                                End If
                            End If

                    End Select

                    '----------------------------------

                    Select Case intDataType
                        ' Stores 1 or 0 behind the localized Yes and No captions. DropDownList
                        ' stops any other value from being typed.
                        Case Enumerators.DataType.CheckBox
                            Dim listboolean As New ValueList
                            listboolean.ValueListItems.Add(1, myResources.LookupResource("CAP_Yes"))
                            listboolean.ValueListItems.Add(0, myResources.LookupResource("CAP_No"))
                            row.Cells("Response").ValueList = listboolean
                            row.Cells("Response").Style = ColumnStyle.DropDownList

                        Case Enumerators.DataType.Date_
                            row.Cells("Response").Style = ColumnStyle.Date

                        Case Enumerators.DataType.Time
                            row.Cells("Response").Style = ColumnStyle.TimeWithSpin

                        Case Enumerators.DataType.DateTime
                            row.Cells("Response").Style = ColumnStyle.DateTime

                        ' Free text is capped at 255 characters. The "+" button opens
                        ' ShowHeaderTextDialog for the active row.
                        Case Enumerators.DataType.String
                            Dim editor = New EditorWithText
                            CType(editor.TextBox, TextBoxBase).MaxLength = 255
                            Dim button As New Infragistics.Win.UltraWinEditors.EditorButton
                            button.Text = "+"
                            button.ButtonStyle = UIElementButtonStyle.Borderless
                            button.Appearance = _buttonAppearance
                            AddHandler button.Click, AddressOf ShowHeaderTextDialog
                            editor.ButtonsRight.Add(button)
                            row.Cells("Response").Editor = editor

                        ' Type 7 uses an integer editor with mask "-nnnnn", which allows a sign
                        ' and up to five digits. Type 8 uses a double editor whose mask comes from
                        ' NumberDecimalFormat(2).
                        Case 7, 8
                            Dim editor As New Infragistics.Win.UltraWinEditors.UltraNumericEditor
                            editor.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals
                            If intDataType = 7 Then
                                editor.NumericType = NumericType.Integer
                                editor.MaskInput = "-nnnnn"
                            Else
                                editor.NumericType = NumericType.Double
                                editor.MaskInput = NumberDecimalFormat(2)
                            End If
                            ' The NumberPad, NumericUp and NumericDown buttons all raise
                            ' EditorButtonClick, handled by ShowHeaderNumberPad. Each button
                            ' carries its own Key.
                            Dim button As New Infragistics.Win.UltraWinEditors.EditorButton
                            button.Key = "NumberPad"
                            button.Appearance.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent 'Turn off the theme image
                            button.Appearance.BackColor = _lanvalorGreen
                            button.Appearance.Image = myImages.LoadImage("inline_numberpad")
                            button.ButtonStyle = UIElementButtonStyle.Borderless 'Do not show default button
                            editor.ButtonsRight.Add(button)

                            Dim buttonUp As New Infragistics.Win.UltraWinEditors.EditorButton
                            buttonUp.Text = "+"
                            buttonUp.Key = "NumericUp"
                            buttonUp.Appearance.TextHAlign = HAlign.Center
                            buttonUp.ButtonStyle = UIElementButtonStyle.Borderless
                            buttonUp.Appearance = _buttonAppearance
                            editor.ButtonsRight.Add(buttonUp)

                            Dim buttonDown As New Infragistics.Win.UltraWinEditors.EditorButton
                            buttonDown.Text = "-"
                            buttonDown.Key = "NumericDown"
                            buttonDown.Appearance.TextHAlign = HAlign.Center
                            buttonDown.ButtonStyle = UIElementButtonStyle.Borderless
                            buttonDown.Appearance = _buttonAppearance
                            editor.ButtonsRight.Add(buttonDown)

                            AddHandler editor.EditorButtonClick, AddressOf ShowHeaderNumberPad

                            SetEditorComponent(row.Cells("Response"), editor)


                        Case 9, 10
                            ' A stored Response of -1 is replaced by ResponseText. For example, -1
                            ' with ResponseText "Lot 4" becomes "Lot 4".
                            If NullToZero(row.Cells("Response").Value) = -1 Then
                                row.Cells("Response").Value = row.Cells("ResponseText").Value
                            End If

                            If row.Cells("IsCombo").Value = True Then
                                ' DirectCast assumes a combo editor component was attached to this
                                ' cell earlier.
                                Dim cboLookup As UltraComboEditor = DirectCast(row.Cells("Response").EditorComponent, UltraComboEditor)
                                ' A combo with exactly one item fills an empty Response with that
                                ' item. It is disabled when AllowEdit is False.
                                If cboLookup.Items.Count = 1 Then
                                    If IsNull(row.Cells("Response").Value) Then
                                        row.Cells("Response").Value = cboLookup.Items(0).DataValue
                                    End If
                                    If row.Cells("AllowEdit").Value = False Then
                                        row.Cells("Response").Activation = Activation.Disabled
                                    End If
                                End If
                            End If

                        ' Any other type gets a 50-character text editor with a number-pad button
                        ' routed to ShowHeaderNumberPad.
                        Case Else

                            Dim editor = New EditorWithText
                            CType(editor.TextBox, TextBoxBase).MaxLength = 50
                            row.Cells("Response").Editor = editor
                            Dim button As New Infragistics.Win.UltraWinEditors.EditorButton
                            button.Key = "NumberPad"
                            button.Appearance.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent 'Turn off the theme image
                            button.Appearance.BackColor = _lanvalorGreen
                            button.Appearance.Image = myImages.LoadImage("inline_numberpad")
                            button.ButtonStyle = UIElementButtonStyle.Borderless 'Do not show default button
                            AddHandler editor.EditorButtonClick, AddressOf ShowHeaderNumberPad
                            editor.ButtonsRight.Add(button)

                    End Select

                    ' Required rows get the red asterisk markup. FormattedText makes the grid
                    ' render that markup instead of showing it as text.
                    If row.Cells("ResponseRequired").Value = True Then
                        row.Cells("HeaderText").Value = AddColouredAsterisk(row.Cells("HeaderText").Value)
                        row.Cells("HeaderText").Style = ColumnStyle.FormattedText
                    End If

                    ' Runs after the type-specific setup, so it decides the final activation. A
                    ' row that disallows edits is locked only once it holds a value; every other
                    ' row is made editable, even one disabled earlier.
                    If row.Cells("AllowEdit").Value = False And Not IsNull(row.Cells("Response").Value) Then
                        row.Cells("Response").Activation = Activation.Disabled
                    Else
                        row.Cells("Response").Activation = Activation.AllowEdit
                    End If

                    ' With the AdaptiveGrid_Notes setting on, rows that are both optional and
                    ' VariableItem are hidden. ConvBoolean is used for the comparisons so that
                    ' null cells can be compared.
                    If _config.GetBooleanSetting(clsConfig.eOptionID.AdaptiveGrid_Notes) = True Then
                        If ConvBoolean(row.Cells("ResponseRequired").Value) = False And ConvBoolean(row.Cells("VariableItem").Value) = True Then
                            row.Hidden = True
                        Else
                            row.Hidden = False
                        End If
                    End If
                Next

                band0.Columns("Response").AutoSizeEdit = Infragistics.Win.DefaultableBoolean.True
                band0.Columns("Response").AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
                ' The Response column is never narrower than half the grid's width.
                band0.Columns("Response").MinWidth = gridHeader.Width / 2
                band0.Columns("ResponseText").Hidden = True
                band0.Columns("HeaderText").PerformAutoResize()
                band0.Columns("HeaderText").CellMultiLine = Infragistics.Win.DefaultableBoolean.True
                ' Setting an active row gives handlers such as ShowTextDialog an ActiveRow to work
                ' on.
                If gridHeader.Rows.Count > 0 Then gridHeader.ActiveRow = gridHeader.Rows(0)

                'Reset the DataTable to unedited. Otherwise it appears as unsaved when navigating away
                dtHeader = CType(gridHeader.DataSource, DataTable)
                dtHeader.AcceptChanges()
                ' Reloaded so it matches the header just bound.
                _headerMultiple = _response.GetResponseHeaderMultiple

            End If


        Catch ex As Exception
            ' Errors are only logged, so callers get no signal that the fill failed.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment FillHeaderGrid")
        End Try
    End Sub

    ' Remove Coloured asterisk from incoming HTML. Returns plain text
    Private Function RemoveColouredAsterisk(ByVal input As String) As String
        ' The marker must match AddColouredAsterisk character for character, or it is not removed.
        ' For example, the marker followed by "A &amp; B" gives "A & B"; any < or > left is then
        ' escaped.
        Return input.Replace("<font face = 'Verdana' size = '3' color = 'red'> *  </font>", "").Replace("&amp;", "&").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    ' Adds Coloured asterisk to incoming string and Converts to HTML. Returns HTML.
    Private Function AddColouredAsterisk(ByVal input As String) As String
        ' An existing "&amp;" is turned back into "&" first, so text passed through twice doesn't
        ' become "&amp;amp;". For example, "A & B" gives the marker followed by "A &amp; B".
        Return "<font face = 'Verdana' size = '3' color = 'red'> *  </font>" & input.Replace("&amp;", "&").Replace("&", "&amp;").Replace("&lt;", "<").Replace("&gt;", ">")
    End Function

    ''' <summary>
    ''' Handler for the "+" button on string responses. It always edits the Response cell of the
    ''' header grid's active row.
    ''' </summary>
    Private Sub ShowHeaderTextDialog(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs)
        ShowTextDialog(gridHeader, "Response")
    End Sub

    ''' <summary>
    ''' Needs an active row on the grid. The dialog starts from the cell's displayed Text, and only
    ''' OK writes the result back to the cell's Value; Cancel leaves the cell unchanged.
    ''' </summary>
    Private Sub ShowTextDialog(ByVal grid As UltraGrid, ByVal colName As String)
        Try

            Dim dlg As New frmTextDialog
            dlg.txt.Text = grid.ActiveRow.Cells(colName).Text

            ' Only gridAssessment's QuestionComment cell offers a lookup in the dialog, and only
            ' when that cell has a combo editor component.
            If grid.Name = "gridAssessment" And colName = "QuestionComment" Then
                If grid.ActiveRow.Cells(colName).EditorComponent IsNot Nothing Then
                    Dim cboLookup As Infragistics.Win.UltraWinEditors.UltraComboEditor = grid.ActiveRow.Cells(colName).EditorComponent
                    ' The ValueList is cloned, so choices made in the dialog don't change the
                    ' cell's own list.
                    dlg.cboLookup.ValueList = cboLookup.ValueList.Clone
                    dlg.cboLookup.Visible = True
                    dlg.lblLookup.Visible = True
                End If
            End If

            ' For the multi-check grid, the dialog title names the current check suffix.
            If grid.Name = gridMultiCheck.Name Then
                dlg.Text = "Check " & _currentCheckSuffix & " Comments"
            End If

            If dlg.ShowDialog(SystemGlobals.myForms.AppMDIForm) = DialogResult.OK Then
                grid.ActiveRow.Cells(colName).Value = dlg.txt.Text
                ' On the multi-check grid, non-empty text shows the comment indicator. Empty text
                ' removes the image from the matching Response_ cell.
                If grid.Name = gridMultiCheck.Name Then
                    If dlg.txt.Text <> "" Then
                        ShowCommentIndicator(grid.ActiveRow, _currentCheckSuffix)
                    Else
                        grid.ActiveRow.Cells("Response_" & _currentCheckSuffix).Appearance.Image = Nothing
                    End If
                End If
            End If

        Catch ex As Exception
            ' Errors are logged and not rethrown, so a failed edit leaves the cell as it was
            ' before the write.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment ShowTextDialog")
        End Try
    End Sub


#End Region

End Class

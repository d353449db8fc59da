' Handles choosing and starting an assessment, resolves formula tokens against grid cells, and
' builds full-list lookup combos. Changing the assessment combo rebuilds or resets the header
' grid, runs lookups for select-type header rows, and then calls AssessmentSelected. The start
' button validates the header rows, saves a temporary header, offers to resume a previous
' response, and shows the tab that matches the format. AddFormulaReference and CalculateFormula
' choose their grid from _assessmentFormat with the same mapping and scan the same [Response(id)],
' [Score(id)] and [Header(id)] tokens. ShowComboFullList fills lookup parameters from sibling rows
' and swaps a combo editor onto the active cell.
Imports System.ComponentModel
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports System.Drawing
Imports System.Windows.Forms
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports Lanvalor.QC.Common
Imports System.Data.SqlClient
Imports Enumerators = Lanvalor.QC.Common.Enumerators

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

#Region "variables and properties"
#End Region
#Region "controls"
#End Region
#Region "events"
    ''' <summary>
    ''' A user change (_isBinding False) starts a new assessment. While binding, only the header
    ''' grid is refilled. In both cases, every select-type header row then reruns its lookup, except
    ''' for the Risks format. Exceptions are logged and swallowed.
    ''' </summary>
    Private Sub cboAssessmentTop_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboAssessmentTop.ValueChanged
        Try
            If Not _isBinding Then
                NewAssessment(True)
            Else
                FillHeaderGrid(False)
            End If
            For Each row As UltraGridRow In gridHeader.Rows
                ' Uses And, not AndAlso, so the format check is evaluated for every row, not just
                ' the select-type ones.
                If row.Cells("DataTypeID").Value = Enumerators.DataType.sel And
                    _response.GetAssessmentFormat <> SystemGlobals.eAssessmentFormat.Risks Then
                    TriggerLookup(SystemGlobals.NullToZero(row.Cells("DataLookupID").Value), row.Cells("Response").Value, True, gridHeader)
                End If
            Next
            ' Runs after the header lookups, so AssessmentSelected sees the header grid in its
            ' refreshed state.
            AssessmentSelected(SystemGlobals.NullToZero(cboAssessmentTop.Value))
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment cboAssessmentTop_ValueChanged", eErrorLevel.Developer, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Requires a positive assessment value; otherwise only a warning is shown. Each step can exit
    ''' early: the first invalid header row, or a failed header save, stops the start before any
    ''' response or tab state changes.
    ''' </summary>
    Private Sub btnStartAssessmentTop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStartAssessmentTop.Click
        Try
            Dim dtRespones As DataTable
            If cboAssessmentTop.Value > 0 Then
                For Each row As UltraGridRow In gridHeader.Rows
                    If Not ValidateGridRow(gridHeader, row, True, False) Then
                        Exit Sub
                    End If
                Next
                ' AssessmentID must be set before the header save and the previous-response query,
                ' because both run through _response.
                _response.AssessmentID = SystemGlobals.NullToZero(cboAssessmentTop.Value)
                If Not _response.SaveTempResponseHeader(gridHeader.DataSource, False) Then
                    Exit Sub
                End If
                dtRespones = _response.GetPreviousResponses(0)
                ' The dialog appears only when previous responses exist, and it defaults to No
                ' (Button2). For example, with 3 rows, {PREVIOUSCOUNT} becomes "3". Yes resumes
                ' the ResponseID of the first returned row through BindAssessment. No, or no
                ' previous rows, loads guidance and a fresh assessment grid.
                If dtRespones.Rows.Count > 0 AndAlso SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_PreviousAssessment").Replace("{PREVIOUSCOUNT}", dtRespones.Rows.Count.ToString), SystemGlobals.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, 0, 0) = DialogResult.Yes Then
                    _response.ResponseID = CInt(dtRespones.Rows(0)("ResponseID"))
                    BindAssessment()
                Else
                    LoadGuidance(_response.AssessmentID)
                    FillAssessmentGrid()
                End If

                ' Only MultiCheck switches to tabMultiCheck and fills the section filter.
                ' MultiVariant and MultiQuestion fall to Case Else here, even though the formula
                ' methods map them to gridMultiCheck.
                Select Case _response.GetAssessmentFormat
                    Case SystemGlobals.eAssessmentFormat.MultiCheck
                        tbcAssessment.SelectedTab = tabMultiCheck
                        SystemGlobals.FillUltraComboCmd(cboQuestionSection, _lookup.GetQuestionSectionCommand(_response.AssessmentID), SystemGlobals.myResources.LookupResource("CAP_All"), Nothing)
                        ' When the filled section combo holds a single item, the filter and its
                        ' label are hidden.
                        If cboQuestionSection.Items.Count = 1 Then
                            cboQuestionSection.Visible = False
                            lblQuestionSection.Visible = False
                        End If
                    Case Else
                        tbcAssessment.SelectedTab = tabAssessment
                End Select

                SetAssessmentTabText(cboAssessmentTop.Text)
                ' Disabled only after a successful start. The early exits above leave it enabled,
                ' so the user can correct the header and retry.
                btnStartAssessmentTop.Enabled = False
            Else
                SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_SelectAssessment"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2, 0, 0)
            End If
        Catch ex As Exception
            ' Logged at Fatal level, unlike the Developer level used by the other handlers here.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment btnStartAssessmentTop_Click", eErrorLevel.Fatal, "", False, 0)
        End Try
    End Sub

#End Region
#Region "methods"
    ''' <summary>
    ''' Records which cells the formula in (rowIndex, columnName) depends on. Each dependency
    ''' becomes one _dtFormulaReference row: the Reference* fields give the source cell, and the
    ''' Update* fields give the cell to recompute. Contains is used, so a token repeated in the
    ''' formula yields one row. For example, "[Response(12)]*[Score(12)]" on row 4, column "Result",
    ''' with question 12 at index 0, adds (gridAssessment,0,Response,4,Result) and
    ''' (gridAssessment,0,Score,4,Result).
    ''' </summary>
    Private Sub AddFormulaReference(rowIndex As Integer, columnName As String, formula As String)
        Try
            Dim grid As UltraGrid
            ' This format-to-grid mapping is duplicated in CalculateFormula, and the two must
            ' match for references and calculation to agree.
            Select Case _assessmentFormat
                Case SystemGlobals.eAssessmentFormat.LabelCheck
                    grid = gridLabelCheck
                Case SystemGlobals.eAssessmentFormat.ShelfLife
                    grid = gridShelfLife
                Case SystemGlobals.eAssessmentFormat.MultiVariant, SystemGlobals.eAssessmentFormat.MultiCheck, SystemGlobals.eAssessmentFormat.MultiQuestion
                    grid = gridMultiCheck
                Case Else
                    grid = gridAssessment
            End Select
            Dim refString As String
            ' Grids are told apart by Name, so each grid needs a distinct name.
            If grid.Name = gridMultiCheck.Name Then
                If grid.Rows.Count > 0 Then
                    For Each row As UltraGridRow In grid.Rows
                        ' In the multi-check grid, rows are keyed by AssessmentSourceID, and
                        ' Header tokens resolve against these rows. gridHeader is not scanned in
                        ' this branch.
                        refString = "[Header(" & row.Cells("AssessmentSourceID").Value & ")]"
                        If formula.Contains(refString) Then
                            Dim drow As DataRow = _dtFormulaReference.NewRow
                            drow("ReferenceGrid") = grid.Name
                            drow("ReferenceRow") = row.Index
                            ' Stored as the bare prefix "Response_", with no check suffix
                            ' appended, unlike CalculateFormula, which appends
                            ' _currentCheckSuffix.
                            drow("ReferenceColumn") = "Response_"
                            drow("UpdateRow") = rowIndex
                            drow("UpdateColumn") = columnName
                            _dtFormulaReference.Rows.Add(drow)
                        End If
                        refString = "[Response(" & row.Cells("AssessmentSourceID").Value & ")]"
                        If formula.Contains(refString) Then
                            Dim drow As DataRow = _dtFormulaReference.NewRow
                            drow("ReferenceGrid") = grid.Name
                            drow("ReferenceRow") = row.Index
                            drow("ReferenceColumn") = "Response_"
                            drow("UpdateRow") = rowIndex
                            drow("UpdateColumn") = columnName
                            _dtFormulaReference.Rows.Add(drow)
                        End If
                        refString = "[Score(" & row.Cells("AssessmentSourceID").Value & ")]"
                        If formula.Contains(refString) Then
                            Dim drow As DataRow = _dtFormulaReference.NewRow
                            drow("ReferenceGrid") = grid.Name
                            drow("ReferenceRow") = row.Index
                            drow("ReferenceColumn") = "Score_"
                            drow("UpdateRow") = rowIndex
                            drow("UpdateColumn") = columnName
                            _dtFormulaReference.Rows.Add(drow)
                        End If
                    Next
                End If
            Else
                If grid.Rows.Count > 0 Then
                    For Each row As UltraGridRow In grid.Rows
                        ' Outside the multi-check grid, rows are keyed by AssessmentQuestionID,
                        ' and the column names carry no suffix.
                        refString = "[Response(" & row.Cells("AssessmentQuestionID").Value & ")]"
                        If formula.Contains(refString) Then
                            Dim drow As DataRow = _dtFormulaReference.NewRow
                            drow("ReferenceGrid") = grid.Name
                            drow("ReferenceRow") = row.Index
                            drow("ReferenceColumn") = "Response"
                            drow("UpdateRow") = rowIndex
                            drow("UpdateColumn") = columnName
                            _dtFormulaReference.Rows.Add(drow)
                        End If
                        refString = "[Score(" & row.Cells("AssessmentQuestionID").Value & ")]"
                        If formula.Contains(refString) Then
                            Dim drow As DataRow = _dtFormulaReference.NewRow
                            drow("ReferenceGrid") = grid.Name
                            drow("ReferenceRow") = row.Index
                            drow("ReferenceColumn") = "Score"
                            drow("UpdateRow") = rowIndex
                            drow("UpdateColumn") = columnName
                            _dtFormulaReference.Rows.Add(drow)
                        End If
                    Next
                End If
                ' Header tokens for these formats come from gridHeader, keyed by
                ' AssessmentHeaderID, and always point at its Response column.
                If gridHeader.Rows.Count > 0 Then
                    For Each row As UltraGridRow In gridHeader.Rows
                        refString = "[Header(" & row.Cells("AssessmentHeaderID").Value & ")]"
                        If formula.Contains(refString) Then
                            Dim drow As DataRow = _dtFormulaReference.NewRow
                            drow("ReferenceGrid") = gridHeader.Name
                            drow("ReferenceRow") = row.Index
                            drow("ReferenceColumn") = "Response"
                            drow("UpdateRow") = rowIndex
                            drow("UpdateColumn") = columnName
                            _dtFormulaReference.Rows.Add(drow)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Rows added before an exception stay in _dtFormulaReference.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment AddFormulaReference", eErrorLevel.Developer, "", False, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Evaluates a formula in three stages. First, clsFormulaBuilder converts header references.
    ''' Next, each token is replaced by SystemGlobals.FormulaReplaceText of its cell, grid rows
    ''' before header rows. Finally, calcFormula evaluates the text. An evaluation error returns
    ''' DBNull.Value; an exception returns Nothing, so callers can tell the two failures apart.
    ''' </summary>
    Private Function CalculateFormula(formula As String) As Object
        Try
            Dim originalFormula As String = formula
            Dim calc As New clsFormulaBuilder(SystemGlobals.myUser.UserID, _response.AssessmentID)
            formula = calc.ConvertFormulaHeaders(originalFormula, _response.AssessmentTypeID)
            Dim grid As UltraGrid
            Select Case _assessmentFormat
                Case SystemGlobals.eAssessmentFormat.LabelCheck
                    grid = gridLabelCheck
                Case SystemGlobals.eAssessmentFormat.ShelfLife
                    grid = gridShelfLife
                Case SystemGlobals.eAssessmentFormat.MultiVariant, SystemGlobals.eAssessmentFormat.MultiCheck, SystemGlobals.eAssessmentFormat.MultiQuestion
                    grid = gridMultiCheck
                Case Else
                    grid = gridAssessment
            End Select
            Dim responseCol As String
            Dim keyCol As String
            Dim scoreCol As String
            If grid.Name = gridMultiCheck.Name Then
                ' Multi-check reads only the current check's columns. For example, a suffix of 2
                ' gives "Response_2" and "Score_2".
                responseCol = "Response_" & _currentCheckSuffix
                keyCol = "AssessmentSourceID"
                scoreCol = "Score_" & _currentCheckSuffix
            Else
                responseCol = "Response"
                keyCol = "AssessmentQuestionID"
                scoreCol = "Score"
            End If
            Dim refString As String
            If grid.Rows.Count > 0 Then
                For Each row As UltraGridRow In grid.Rows
                    If grid.Name = gridMultiCheck.Name Then
                        ' In the multi-check grid, a Header token takes the row's response for the
                        ' current check. Because it is replaced here first, the later gridHeader
                        ' pass no longer finds that token.
                        refString = "[Header(" & row.Cells(keyCol).Value & ")]"
                        If formula.Contains(refString) Then
                            formula = formula.Replace(refString, SystemGlobals.FormulaReplaceText(row.Cells(responseCol).Value))
                        End If
                    End If
                    refString = "[Response(" & row.Cells(keyCol).Value & ")]"
                    If grid.Name = gridMultiCheck.Name Then
                        ' Response and Score tokens are replaced only for rows whose DataSource is
                        ' "QMS_AssessmentQuestion". A token for another source stays in the text,
                        ' since the gridHeader pass handles only Header tokens.
                        If formula.Contains(refString) And (row.Cells("DataSource").Value = "QMS_AssessmentQuestion") Then
                            formula = formula.Replace(refString, SystemGlobals.FormulaReplaceText(row.Cells(responseCol).Value))
                        End If
                        refString = "[Score(" & row.Cells(keyCol).Value & ")]"
                        If formula.Contains(refString) And (row.Cells("DataSource").Value = "QMS_AssessmentQuestion") Then
                            formula = formula.Replace(refString, SystemGlobals.FormulaReplaceText(row.Cells(scoreCol).Value))
                        End If
                    Else
                        If formula.Contains(refString) Then
                            formula = formula.Replace(refString, SystemGlobals.FormulaReplaceText(row.Cells(responseCol).Value))
                        End If
                        refString = "[Score(" & row.Cells(keyCol).Value & ")]"
                        If formula.Contains(refString) Then
                            formula = formula.Replace(refString, SystemGlobals.FormulaReplaceText(row.Cells(scoreCol).Value))
                        End If
                    End If

                Next
            End If
            ' Runs for every format, after the grid pass, and resolves whatever Header tokens
            ' remain from gridHeader's Response column.
            If gridHeader.Rows.Count > 0 Then
                For Each row As UltraGridRow In gridHeader.Rows
                    refString = "[Header(" & row.Cells("AssessmentHeaderID").Value & ")]"
                    If formula.Contains(refString) Then
                        formula = formula.Replace(refString, SystemGlobals.FormulaReplaceText(row.Cells("Response").Value))
                    End If
                Next
            End If
            ' calcFormula is shared form state. The error is logged together with the fully
            ' substituted formula text.
            Dim value = calcFormula.Calculate(formula)
            If value.IsError Then
                SystemGlobals.ErrLog.WriteToErrLog(Nothing, "frmAssessment CalculateFormula IsError=True", eErrorLevel.Developer, formula, True, 0)
                Return DBNull.Value
            Else
                Return value.Value
            End If

        Catch ex As Exception
            ' By this point, formula holds the partly substituted text, not originalFormula.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment CalculateFormula", eErrorLevel.Developer, formula, True, 0)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Acts only when the grid is gridHeader or gridMultiCheck; other grids fall through the Select
    ''' and nothing happens. The lookup command comes from the active row's DataTypeID and
    ''' DataLookupID, and a Nothing command exits quietly.
    ''' </summary>
    Private Sub ShowComboFullList(grid As UltraGrid)
        Try
            Dim responseCol As String
            If grid.Name = gridMultiCheck.Name Then
                responseCol = "Response_" & _currentCheckSuffix
            Else
                responseCol = "Response"
            End If
            Select Case grid.Name
                Case (gridHeader.Name), (gridMultiCheck.Name)
                    Dim cmd = _lookup.GetLookupCommand(grid.ActiveRow.Cells("DataTypeID").Value, grid.ActiveRow.Cells("DataLookupID").Value)
                    If cmd Is Nothing Then Exit Sub
                    ' DeriveParameters replaces the command's parameters with those the stored
                    ' procedure declares, so only input parameters are filled below.
                    SqlCommandBuilder.DeriveParameters(cmd)
                    For i = 0 To cmd.Parameters.Count - 1
                        If cmd.Parameters(i).Direction = ParameterDirection.Input Then
                            ' The parameter name without "@" names a sibling row's
                            ' SourceObjectColumn. A "LIST_" prefix, which is five characters, is
                            ' stripped and marks the parameter as a list. For example,
                            ' "@LIST_SiteID" becomes "SiteID" with isList True.
                            Dim sourceCol = cmd.Parameters(i).ParameterName.Replace("@", "")
                            Dim isList = False
                            If sourceCol.StartsWith("LIST_") Then
                                sourceCol = sourceCol.Substring(5)
                                isList = True
                            End If
                            For Each row As UltraGridRow In grid.Rows
                                ' Only the first row with a matching SourceObjectColumn is used
                                ' (see the Exit For below). If that row is the active row, or its
                                ' response is null, the parameter stays unset.
                                If row.Cells("SourceObjectColumn").Value.ToString = sourceCol Then
                                    If (Not SystemGlobals.IsNull(row.Cells(responseCol).Value)) And row.Index <> grid.ActiveRow.Index Then
                                        Select Case cmd.Parameters(i).DbType
                                            Case DbType.DateTime
                                                cmd.Parameters(i).Value = CDate(row.Cells(responseCol).Value)
                                            Case Else
                                                ' Applies to header multi-select rows with a
                                                ' non-numeric response. A list parameter gets the
                                                ' comma-joined Multi_SourceID values from
                                                ' _headerMultiple, for example rows 4 and 9 give
                                                ' "4,9". A non-list parameter gets -1.
                                                If grid.Name <> gridMultiCheck.Name AndAlso (row.Cells("AllowMultiSelect").Value = True _
                                                    And (Not SystemGlobals.IsNull(row.Cells(responseCol).Value)) And Not IsNumeric(row.Cells(responseCol).Value)) Then
                                                    If isList Then
                                                        Dim multivalues = _headerMultiple.Select("AssessmentHeaderID=" & row.Cells("AssessmentHeaderID").Value)
                                                        ' If no multi-select rows are stored for this
                                                        ' header, nothing is assigned, and the fallbacks
                                                        ' below apply.
                                                        If multivalues.Length > 0 Then
                                                            Dim selected As String = ""
                                                            For v = 0 To multivalues.Length - 1
                                                                If v = 0 Then
                                                                    selected = multivalues(v)("Multi_SourceID")
                                                                Else
                                                                    selected += "," & multivalues(v)("Multi_SourceID")
                                                                End If
                                                            Next
                                                            cmd.Parameters(i).Value = selected
                                                        End If
                                                    Else
                                                        cmd.Parameters(i).Value = -1

                                                    End If
                                                Else
                                                    cmd.Parameters(i).Value = row.Cells(responseCol).Value
                                                End If
                                        End Select
                                    End If
                                    Exit For
                                End If
                            Next
                            ' Fallbacks for parameters that no row supplied. @FullList is set to
                            ' True here. Any other unmatched parameter keeps its null value.
                            If SystemGlobals.IsNull(cmd.Parameters(i).Value) Then
                                Select Case cmd.Parameters(i).ParameterName
                                    Case "@AssessmentTypeID"
                                        cmd.Parameters(i).Value = _response.AssessmentTypeID
                                    Case "@UserID"
                                        cmd.Parameters(i).Value = SystemGlobals.myUser.UserID
                                    Case "@FullList"
                                        cmd.Parameters(i).Value = True
                                End Select
                            End If
                        End If
                    Next
                    ' FillEnvironmentParameters runs after the row-derived values are set and
                    ' before the combo is filled from the command.
                    Dim cbo = CreateUltraComboEditor()
                    FillEnvironmentParameters(cmd)
                    SystemGlobals.FillUltraComboCmd(cbo, cmd, "", Nothing)
                    Dim button As New EditorButton()
                    button.Appearance.ThemedElementAlpha = Alpha.Transparent
                    button.Appearance.BackColor = _lanvalorGreen
                    button.Appearance.Image = SystemGlobals.myImages.LoadImage("inline_lookup")
                    button.ButtonStyle = UIElementButtonStyle.Button3D
                    ' The key lets this button be picked out by name from the editor's buttons.
                    button.Key = "ComboPopup"
                    cbo.ButtonsRight.Add(button)
                    AddHandler cbo.EditorButtonClick, AddressOf ComboButtonAction_Header
                    ' The new combo becomes the editor of the active row's response cell, using
                    ' the suffixed column for multi-check.
                    SetEditorComponent(grid.ActiveRow.Cells(responseCol), cbo)
            End Select
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment ShowComboFullList", eErrorLevel.Developer, "", False, 0)
        End Try
    End Sub

#End Region
End Class

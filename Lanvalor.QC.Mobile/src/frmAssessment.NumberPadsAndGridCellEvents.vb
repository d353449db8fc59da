' Handles editor-button and cell events for the assessment form's header, footer and multi-check
' grids. Spin buttons step the active header row's Response, and any other editor button opens a
' modal number pad whose result goes back into the active row's response cell. Activating a
' multi-check cell records the check-column suffix that the number pad later uses, then rebuilds
' the guidance text and guidance button for that row. Editing a header or footer cell derives a
' response value from the row's data type, may trigger a lookup, validates the row and copies the
' value into ResponseText. For header edits it also recalculates gridAssessment formulas that
' reference the changed cell, guarded by a static re-entry flag.
Imports Lanvalor.QC.Common
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Enumerators = Lanvalor.QC.Common.Enumerators

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

#Region "Grid Code"
    ''' <summary>
    ''' The "NumericUp" and "NumericDown" keys step the active header row's Response by 1 for
    ''' Integer rows and by 0.1 for Decimal rows, and any other key opens the number pad. An empty
    ''' Response starts at plus or minus one step, so an empty decimal row pressed up twice becomes
    ''' 0.1 and then 0.2. Data types other than those listed leave Response unchanged.
    ''' </summary>
    Private Sub ShowHeaderNumberPad(ByVal sender As Object, ByVal e As EditorButtonEventArgs)
        Select Case e.Button.Key
            Case "NumericUp"
                Select Case gridHeader.ActiveRow.Cells("DataTypeID").Value
                    Case Enumerators.DataType.Integer
                        If IsNull(gridHeader.ActiveRow.Cells("Response").Value) Then
                            gridHeader.ActiveRow.Cells("Response").Value = 1
                        Else
                            gridHeader.ActiveRow.Cells("Response").Value = gridHeader.ActiveRow.Cells("Response").Value + 1
                        End If
                    Case Enumerators.DataType.Decimal
                        If IsNull(gridHeader.ActiveRow.Cells("Response").Value) Then
                            gridHeader.ActiveRow.Cells("Response").Value = 0.1
                        Else
                            gridHeader.ActiveRow.Cells("Response").Value = gridHeader.ActiveRow.Cells("Response").Value + 0.1
                        End If

                    ' For data type 9 the step size is chosen from Lookup_DataTypeID instead, with
                    ' the same integer and decimal rules as above.
                    Case 9
                        Select Case gridHeader.ActiveRow.Cells("Lookup_DataTypeID").Value
                            Case Enumerators.DataType.Integer
                                If IsNull(gridHeader.ActiveRow.Cells("Response").Value) Then
                                    gridHeader.ActiveRow.Cells("Response").Value = 1
                                Else
                                    gridHeader.ActiveRow.Cells("Response").Value = gridHeader.ActiveRow.Cells("Response").Value + 1
                                End If
                            Case Enumerators.DataType.Decimal
                                If IsNull(gridHeader.ActiveRow.Cells("Response").Value) Then
                                    gridHeader.ActiveRow.Cells("Response").Value = 0.1
                                Else
                                    gridHeader.ActiveRow.Cells("Response").Value = gridHeader.ActiveRow.Cells("Response").Value + 0.1
                                End If
                        End Select
                End Select
            Case "NumericDown"
                Select Case gridHeader.ActiveRow.Cells("DataTypeID").Value
                    Case Enumerators.DataType.Integer
                        If IsNull(gridHeader.ActiveRow.Cells("Response").Value) Then
                            gridHeader.ActiveRow.Cells("Response").Value = -1
                        Else
                            gridHeader.ActiveRow.Cells("Response").Value = gridHeader.ActiveRow.Cells("Response").Value - 1
                        End If
                    Case Enumerators.DataType.Decimal
                        If IsNull(gridHeader.ActiveRow.Cells("Response").Value) Then
                            gridHeader.ActiveRow.Cells("Response").Value = -0.1
                        Else
                            gridHeader.ActiveRow.Cells("Response").Value = gridHeader.ActiveRow.Cells("Response").Value - 0.1
                        End If
                    Case 9
                        Select Case gridHeader.ActiveRow.Cells("Lookup_DataTypeID").Value
                            Case Enumerators.DataType.Integer
                                If IsNull(gridHeader.ActiveRow.Cells("Response").Value) Then
                                    gridHeader.ActiveRow.Cells("Response").Value = -1
                                Else
                                    gridHeader.ActiveRow.Cells("Response").Value = gridHeader.ActiveRow.Cells("Response").Value - 1
                                End If
                            Case Enumerators.DataType.Decimal
                                If IsNull(gridHeader.ActiveRow.Cells("Response").Value) Then
                                    gridHeader.ActiveRow.Cells("Response").Value = -0.1
                                Else
                                    gridHeader.ActiveRow.Cells("Response").Value = gridHeader.ActiveRow.Cells("Response").Value - 0.1
                                End If
                        End Select
                End Select
            Case Else
                Me.ShowNumberPad(Me.gridHeader)
        End Select
    End Sub

    ''' <summary>
    ''' Returns the row's DataTypeID, except that a CustomLookup row that has a Lookup_DataTypeID
    ''' and IsCombo False returns that lookup type instead. Any exception is logged and the value
    ''' reached so far is returned, which is 0 if DataTypeID itself could not be read.
    ''' </summary>
    Private Function GetRealDataLookupIdFromRow(ByVal row As UltraGridRow) As Integer
        Dim result As Integer = 0
        Try
            result = row.Cells("DataTypeID").Value
            If result = Enumerators.DataType.CustomLookup Then
                If Not IsNull(row.Cells("Lookup_DataTypeID").Value) AndAlso row.Cells("IsCombo").Value = False Then
                    result = row.Cells("Lookup_DataTypeID").Value
                End If
            End If
        Catch ex As Exception
            Call ErrLog.WriteToErrLog(ex, "GetRealDataLookupIDFromRow", eErrorLevel.Critical, "", False, 0)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Opens the number pad configured from the row's effective data type. On OK the typed value is
    ''' written into the active row's response cell. Any other dialog result leaves the cell
    ''' unchanged.
    ''' </summary>
    Private Sub ShowNumberPad(ByVal grid As UltraGrid)
        Try
            Dim fo As New frmNumberPad
            Dim foDataTypeID As Integer

            foDataTypeID = GetRealDataLookupIdFromRow(grid.ActiveRow)
            Dim responseColumn As String

            ' The multi-check grid has one response column per check. The column is chosen by
            ' _currentCheckSuffix, which gridMultiCheck_AfterCellActivate sets, so suffix 3
            ' targets "Response_3". That activation handler must have run for the intended column
            ' before the pad opens.
            If grid.Name = Me.gridMultiCheck.Name Then
                responseColumn = "Response_" & CStr(Me._currentCheckSuffix)
            Else
                responseColumn = "Response"
            End If

            ' Decimals are allowed for every type except Integer. Leading zeroes are allowed only
            ' when the effective type id equals 1.
            fo.AllowDecimal = foDataTypeID <> Enumerators.DataType.Integer
            fo.AllowLeadingZeroes = foDataTypeID = 1
            Dim cl As UltraGridCell = grid.ActiveRow.Cells(responseColumn)
            If fo.AllowDecimal Then
                ' The separator follows the cell's current display text: "3,5" gives a comma,
                ' while "3.5" or an empty cell gives a period.
                If cl.Text.Contains(",") Then
                    fo.DecimalSeparator = ","
                Else
                    fo.DecimalSeparator = "."
                End If
            End If
            fo.txtValue.Text = ConvString(grid.ActiveRow.Cells(responseColumn).Value)
            Dim toReturn As DialogResult = fo.ShowDialog(myForms.AppMDIForm)
            If toReturn = Windows.Forms.DialogResult.OK Then
                ' When leading zeroes are allowed, the raw text is stored so a value such as "007"
                ' keeps its zeroes. Otherwise the text passes through NullToZero before it is
                ' stored.
                If fo.AllowLeadingZeroes Then
                    cl.Value = fo.txtValue.Text
                Else
                    cl.Value = NullToZero(fo.txtValue.Text)
                End If
                ' Reactivating the written cell leaves focus on the response just entered.
                grid.ActiveCell = cl
            End If
        Catch ex As Exception
            Call ErrLog.WriteToErrLog(ex, "frmAssessment ShowNumberPad", eErrorLevel.High, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every cell activation in the multi-check grid, including activations that happen
    ''' during scrolling, so it must stay cheap and must not fail on rows without guidance.
    ''' </summary>
    Private Sub gridMultiCheck_AfterCellActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridMultiCheck.AfterCellActivate
        Try
            Dim cell As UltraGridCell = gridMultiCheck.ActiveCell
            Dim colName As String = cell.Column.Key.ToString
            ' "Response_" is nine characters, so the check number follows it. For example,
            ' "Response_12" sets the suffix to 12. Activating any other column keeps the previous
            ' suffix.
            If InStr(colName, "Response_") > 0 Then
                Me._currentCheckSuffix = CInt(colName.Substring(9))
            End If

            ' QMS_Response and QMS_AssessmentHeader rows stop here after the suffix is recorded.
            ' The guidance panel therefore keeps whatever it showed for the previously activated
            ' row.
            If cell.Row.Cells("DataSource").Value = "QMS_Response" Or cell.Row.Cells("DataSource").Value = "QMS_AssessmentHeader" Then
                Exit Sub
            End If

            Dim Q_DataTypeID As Integer = NullToZero(gridMultiCheck.ActiveRow.Cells("DataTypeID").Value)
            Dim Ckl_DataLookupID As Integer = NullToZero(gridMultiCheck.ActiveRow.Cells("DataLookupID").Value)

            ' Types 9 and 10 choose their lookup id explicitly: type 9 uses DataLookupID and type
            ' 10 uses CustomLookupID. Every other type keeps the DataLookupID read above.
            Select Case Q_DataTypeID
                Case 9, 10
                    If Q_DataTypeID = 9 Then
                        Ckl_DataLookupID = NullToZero(gridMultiCheck.ActiveRow.Cells("DataLookupID").Value)
                    Else
                        Ckl_DataLookupID = NullToZero(gridMultiCheck.ActiveRow.Cells("CustomLookupID").Value)
                    End If
            End Select

            ' The guidance text is rebuilt in a fixed order, separated by new lines: constraint
            ' guidance first, then the row's ShortGuidance, then the GuidanceString from
            ' _guidance.
            Me.txtMultiCheckGuidance.Text = ""
            Dim guidanceAttachmentCount As Integer = 0
            Dim LookupMultiGuidance As String = LookupConstraintGuidance(NullToZero(gridMultiCheck.ActiveRow.Cells("AssessmentSourceID").Value), Q_DataTypeID, Ckl_DataLookupID, guidanceAttachmentCount)
            If LookupMultiGuidance.Length > 0 Then
                If Me.txtMultiCheckGuidance.TextLength > 0 Then
                    Me.txtMultiCheckGuidance.Text = Me.txtMultiCheckGuidance.Text & vbNewLine & LookupMultiGuidance
                Else
                    Me.txtMultiCheckGuidance.Text = LookupMultiGuidance
                End If

            End If

            If Me.txtMultiCheckGuidance.TextLength > 0 Then
                Me.txtMultiCheckGuidance.Text = Me.txtMultiCheckGuidance.Text & vbNewLine & ConvString(gridMultiCheck.ActiveRow.Cells("ShortGuidance").Text)
            Else
                Me.txtMultiCheckGuidance.Text = ConvString(gridMultiCheck.ActiveRow.Cells("ShortGuidance").Text)
            End If

            ' The tag is cleared first so that a URL left from the previously activated row cannot
            ' enable the button for this row.
            Me.btnMultiCheckGuidance.Tag = Nothing
            Dim GuidanceID As Integer = NullToZero(gridMultiCheck.ActiveRow.Cells("GuidanceID").Value)
            Dim guidanceAttachments As Boolean = False

            If GuidanceID > 0 Then
                ' Only the first _guidance row with a matching GuidanceID is used. Its GuidanceURL
                ' goes into the button tag. Attachments count when either NumAttachments or
                ' NumLinkedAttachments is positive.
                Dim dr() As DataRow = _guidance.Select("GuidanceID = " & GuidanceID)
                If dr.Length > 0 Then
                    With dr(0)
                        If Not IsNull(.Item("GuidanceString")) Then
                            If Me.txtMultiCheckGuidance.TextLength > 0 Then
                                Me.txtMultiCheckGuidance.Text = Me.txtMultiCheckGuidance.Text & vbNewLine & .Item("GuidanceString").ToString
                            Else
                                Me.txtMultiCheckGuidance.Text = .Item("GuidanceString").ToString
                            End If

                        End If
                        Me.btnMultiCheckGuidance.Tag = .Item("GuidanceURL").ToString
                        guidanceAttachments = .Item("NumAttachments") > 0
                        If guidanceAttachments = False Then
                            guidanceAttachments = .Item("NumLinkedAttachments") > 0
                        End If
                    End With
                End If
            End If

            ' Attachments counted by the constraint guidance lookup also enable the guidance button.
            If guidanceAttachmentCount > 0 Then
                guidanceAttachments = True
            End If

            With Me.btnMultiCheckGuidance
                ' The button is enabled when it holds a URL tag or when attachments exist from
                ' either source.
                If Not IsNull(.Tag) Or guidanceAttachments = True Then
                    .Enabled = True
                    .Image = myImages.LoadImage("preview_16")
                    .ForeColor = SystemColors.WindowText
                Else
                    .Enabled = False
                    .Image = Nothing
                End If

                ' The panel is shown at a fixed 55-pixel height whenever there is guidance text or
                ' an enabled button.
                If Me.txtMultiCheckGuidance.TextLength > 0 Or .Enabled = True Then
                    .Visible = True

                    Me.txtMultiCheckGuidance.Visible = True

                    Me.txtMultiCheckGuidance.Height = 55

                    ' Text longer than 100 characters turns the button text red and enables the
                    ' button, even when there is no URL and no attachment.
                    If Me.txtMultiCheckGuidance.TextLength > 100 Then
                        .ForeColor = Color.Red
                        .Enabled = True
                    End If

                Else
                    ' With nothing to show, both controls are hidden and the grid is refreshed so
                    ' it can redraw into the freed space.
                    .Visible = False
                    Me.txtMultiCheckGuidance.Visible = False
                    gridMultiCheck.Refresh()
                End If
            End With

            'scroll the row into view, helps with larger row height when guidance is written out in the cell
            Dim all As Infragistics.Win.UltraWinGrid.UltraGridRow = gridMultiCheck.ActiveRow

            'simple way, no column scrolling involved
            gridMultiCheck.ActiveRowScrollRegion.ScrollRowIntoView(all)

            'this scrolls both rows and columns
            gridMultiCheck.ActiveColScrollRegion.ScrollRowIntoView(all, gridMultiCheck.ActiveRowScrollRegion)
        Catch ex As Exception
            Call ErrLog.WriteToErrLog(ex, "frmAssessment gridMultiCheck_AfterCellActivate", eErrorLevel.High, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Applies only when the dropdown closes on the header grid's last row and that row is "Not
    ''' Checked Reason". Both conditions use And, so both cells are always read.
    ''' </summary>
    Private Sub gridHeader_AfterCellListCloseUp(ByVal sender As Object, ByVal e As CellEventArgs) Handles gridHeader.AfterCellListCloseUp
        Try
            'If the last row is "Not Checked Reason" then
            'put the grid into edit mode so the next user click
            'event will allow them to edit the "Not Checked Reason"
            'column
            If gridHeader.ActiveRow.Index = gridHeader.Rows.Count - 1 And _
                gridHeader.ActiveRow.Cells("HeaderText").Value = "Not Checked Reason" Then
                ' The update handler is called directly here with the close-up arguments. The row
                ' is committed only after that handler has copied the value.
                gridHeader.PerformAction(UltraGridAction.EnterEditMode)
                gridHeaderFooter_AfterCellUpdate(sender, e)
                gridHeader.PerformAction(UltraGridAction.CommitRow)
                'This was an awkward solution for now
            End If
        Catch ex As Exception
            Call ErrLog.WriteToErrLog(ex, "frmAssessment gridHeader_AfterCellListCloseUp", eErrorLevel.High, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the header and footer grids. Changes to the HeaderText or FooterText label columns
    ''' are ignored. Any other cell change is normalised and copied into ResponseText after the row
    ''' passes validation.
    ''' </summary>
    Private Sub gridHeaderFooter_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles gridHeader.AfterCellUpdate, gridFooter.AfterCellUpdate
        ' The static flag is shared by both grids. Row.Update and cell writes below can raise
        ' AfterCellUpdate again, and while the flag is set those nested calls skip the validation
        ' block. The formula refresh still runs in nested calls.
        Static reentry As Boolean

        Try
            Select Case e.Cell.Column.Key
                Case "HeaderText", "FooterText"
                    Exit Sub
            End Select

            Dim vals() As DataRow
            Dim gridToUse As UltraGrid = CType(sender, UltraGrid)

            If reentry = False Then
                reentry = True

                Dim dataLookupID As Integer = NullToZero(e.Cell.Row.Cells("DataLookupID").Value)
                Dim dataTypeID As Integer = NullToZero(e.Cell.Row.Cells("Lookup_DataTypeID").Value)
                ' The effective type is Lookup_DataTypeID when that is non-zero, otherwise
                ' DataTypeID. A row with neither set falls to the Case Else branch.
                If dataTypeID = 0 Then dataTypeID = NullToZero(e.Cell.Row.Cells("DataTypeID").Value)

                Dim subResult As Object = Nothing

                Select Case dataTypeID
                    ' Dates are stored as short date strings. A Response that is not a date
                    ' becomes DBNull.
                    Case Enumerators.DataType.Date
                        If IsDate(e.Cell.Row.Cells("Response").Value) Then
                            subResult = CDate(e.Cell.Row.Cells("Response").Value).ToShortDateString
                        Else
                            subResult = System.DBNull.Value
                        End If

                    Case Enumerators.DataType.Integer, _
                        Enumerators.DataType.Decimal, _
                        Enumerators.DataType.Money, _
                        Enumerators.DataType.Percentage

                        subResult = e.Cell.Row.Cells("Response").Value

                    ' While _copyingInProgress is set, the existing ResponseText is kept instead
                    ' of the grid's display text.
                    Case Enumerators.DataType.Text
                        If _copyingInProgress Then
                            subResult = e.Cell.Row.Cells("ResponseText").Value
                        Else
                            subResult = e.Cell.Row.Cells("Response").Text
                        End If
                    Case Else
                        subResult = e.Cell.Row.Cells("Response").Text

                End Select
                ' Lookups are triggered only for edits to the Response column, and only when the
                ' assessment format is not Grid.
                If e.Cell.Column.Key = "Response" And Not _assessmentFormat = eAssessmentFormat.Grid Then
                    Call TriggerLookup(dataLookupID, subResult, _isBinding, gridToUse)
                End If

                ' If validation fails, the flag is reset and the method exits. That path skips
                ' both the ResponseText copy and the formula refresh.
                If ValidateGridRow(gridToUse, e.Cell.Row, False, False) Then
                    ' Text rows always copy non-numeric values. A numeric text value is copied
                    ' only when it differs from the Response value, with null treated as zero. For
                    ' example, text "5" over a Response of 5 is skipped, while "7" is copied.
                    If dataTypeID = Enumerators.DataType.Text And Not IsNumeric(subResult) Then
                        e.Cell.Row.Cells("ResponseText").Value = subResult
                        e.Cell.Row.Update()
                    ElseIf dataTypeID = Enumerators.DataType.Text And IsNumeric(subResult) Then
                        If subResult <> NullToZero(e.Cell.Row.Cells("Response").Value) Then
                            e.Cell.Row.Cells("ResponseText").Value = subResult
                            e.Cell.Row.Update()
                        End If
                    ElseIf dataTypeID <> Enumerators.DataType.Text Then
                        e.Cell.Row.Cells("ResponseText").Value = subResult
                        e.Cell.Row.Update()
                    End If

                    ' Only header rows are locked and trigger a refresh. A row with AllowEdit
                    ' False becomes activate-only once it has a Response. The header is then
                    ' flagged as updated and quantities are recalculated.
                    If gridToUse Is Me.gridHeader Then
                        If e.Cell.Row.Cells("AllowEdit").Value = False And Not IsNull(e.Cell.Row.Cells("Response").Value) Then
                            e.Cell.Row.Cells("Response").Activation = Activation.ActivateOnly
                        Else
                            e.Cell.Row.Cells("Response").Activation = Activation.AllowEdit
                        End If
                        _headerIsUpdated = True
                        RefreshQuantities()
                    End If
                Else
                    reentry = False
                    Exit Sub
                End If
            End If

            ' This block sits outside the re-entry guard. It finds formula references to this
            ' header cell by grid name, row index and column key, so editing Response on header
            ' row 2 matches rows with ReferenceRow '2' and ReferenceColumn 'Response'.
            If Not _dtFormulaReference Is Nothing And gridAssessment.Rows.Count > 0 And gridToUse Is gridHeader Then
                vals = _dtFormulaReference.Select("ReferenceGrid='" & gridHeader.Name & "' AND " & _
                                                  "ReferenceRow='" & e.Cell.Row.Index & "' AND " & _
                                                  "ReferenceColumn='" & e.Cell.Column.Key & "'")
                If vals.Length > 0 Then
                    Dim oRow As UltraGridRow
                    For Each _dr As DataRow In vals
                        ' Each match names a gridAssessment row and column. The formula is read
                        ' from the cell named after that column with "Formula" appended, and its
                        ' result is written back into the column.
                        oRow = gridAssessment.Rows(_dr.Item("UpdateRow"))
                        Dim Formula As String = ConvString(oRow.Cells(_dr.Item("UpdateColumn").ToString & "Formula").Value)
                        If Not IsNull(Formula) Then
                            oRow.Cells(_dr.Item("UpdateColumn")).Value = CalculateFormula(Formula)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            Call ErrLog.WriteToErrLog(ex, "frmAssessment gridHeaderFooter_AfterCellUpdate", eErrorLevel.High, "", False, 0)
        End Try
        ' The flag is reset on both the normal path and after a logged exception, so one failure
        ' cannot block later updates.
        reentry = False
    End Sub

#End Region ' Grid Code

End Class

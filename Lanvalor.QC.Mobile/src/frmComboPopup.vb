' Shows a lookup dialog over a grid and hands the caller's choice back through public fields. It
' works in one of three modes. In sample selection mode, clicked numbers from a generated range
' are gathered into a comma-separated list. In single-select mode, one item from a supplied
' UltraComboEditor is picked by double-click or by closing on the active row. In multi-select
' mode, a checkbox column is shown, and on close the checked set is synchronised into the caller's
' MultiSelectDataTable, with removed items deleted through clsResponseHeaderMulti. The caller sets
' the mode fields before showing the form, because Load reads them once to decide which grid to
' build.
Imports Lanvalor.QC.Common
Imports System.Windows.Forms

Public Class frmComboPopup

    ''' <summary>
    ''' May carry font markup ahead of the plain caption; only the text after the closing font tag
    ''' is used as the caption and the column header.
    ''' </summary>
    Public Title As String
    ''' <summary>
    ''' Source of the rows in single and multi-select modes; each item's DataValue becomes the
    ''' hidden ID and its DisplayText the visible text.
    ''' </summary>
    Public ComboBox As Infragistics.Win.UltraWinEditors.UltraComboEditor
    ''' <summary>
    ''' Results read by the caller after an OK result; in multi-select mode SelectedValue is -1 when
    ''' more than one item is checked.
    ''' </summary>
    Public SelectedValue As Object
    Public SelectedText As String

    Public AllowMultiSelect As Boolean = False
    ''' <summary>
    ''' Caller-owned link table; it needs Multi_SourceID, Multi_Text and the column named by
    ''' IDColumn, plus ResponseHeaderMultiID or ResponseFooterMultiID, which SaveSelected reads.
    ''' </summary>
    Public MultiSelectDataTable As DataTable = Nothing
    Public IDColumn As String
    Public IDValue As Integer = 0

    ''' <summary>
    ''' Inclusive bounds of the values offered when SampleSelection is set.
    ''' </summary>
    Public AcceptableSampleMin As Integer
    Public AcceptableSampleMax As Integer
    Public SampleSelection As Boolean = False
    ''' <summary>
    ''' Filled on close in sample mode by splitting the chosen text on commas.
    ''' </summary>
    Public SelectedSamples() As String
    ''' <summary>
    ''' Index of the visible text column in the lookup table, after ID (0) and Select (1).
    ''' </summary>
    Private Const TextCol As Integer = 2
    ''' <summary>
    ''' When set, sample values step by 0.5 instead of 1.
    ''' </summary>
    Public NumericDecimal As Boolean

#Region " Form Functions "

    Private Sub frmComboPopup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            FormatControls(Me)
            If Owner IsNot Nothing Then
                ' The height is 80% of the owner's height, and Top is 10% of it below the owner's
                ' top. For example, an owner 600 high gives a height of 480 and a Top of 60 below it.
                Me.Height = Owner.Height * 0.8
                Me.Top = Owner.Top + Owner.Height * 0.1
            End If
            If SampleSelection Then
                FormatWinGrid(gridLookup, False, False)
                FillSampleSelectionGrid(AcceptableSampleMin, AcceptableSampleMax)
                With gridLookup.DisplayLayout.Override
                    ' Rows are at least 6% of the grid height, so a grid 500 high gives rows of
                    ' 30.
                    .MinRowHeight = gridLookup.Height * 0.06
                    .CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
                    .RowSelectors = Infragistics.Win.DefaultableBoolean.True
                End With
            Else
                ' InStr is 1-based, so a Substring start of the closing tag's position plus 6
                ' lands just after the seven-character tag; for "<font>*</font>Size" the tag is at
                ' 8, the start is 14 and the length is 18 - 14 = 4, giving "Size".
                If InStr(Title, "<font") > 0 Then
                    Me.Text = Title.Substring(InStr(Title, "</font>") + 6, Len(Title.ToString) - (InStr(Title, "</font>") + 6)) & " Lookup"
                Else
                    Me.Text = Title & " Lookup"
                End If
                txtSelected.Visible = AllowMultiSelect
                FormatWinGrid(gridLookup, False, False)
                FillGridFromCombo()
                With gridLookup.DisplayLayout.Override
                    ' A filter row with Contains as the default operator narrows the list as the
                    ' user types; the numeric CTypes set enum members by their values.
                    .FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow
                    .FilterEvaluationTrigger = Infragistics.Win.UltraWinGrid.FilterEvaluationTrigger.OnCellValueChange
                    .FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.Contains
                    .FilterOperandStyle = CType(4, Infragistics.Win.UltraWinGrid.FilterOperandStyle)
                    .FilterOperatorLocation = CType(3, Infragistics.Win.UltraWinGrid.FilterOperatorLocation)
                    .FilterOperatorDropDownItems = Infragistics.Win.UltraWinGrid.FilterOperatorDropDownItems.All
                    .FilterClearButtonLocation = CType(4, Infragistics.Win.UltraWinGrid.FilterClearButtonLocation)
                    .FilterCellAppearance.BackColor = Color.Yellow
                    .MinRowHeight = gridLookup.Height * 0.06
                    .CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
                    .RowSelectors = Infragistics.Win.DefaultableBoolean.True
                    Dim highlight As New Infragistics.Win.Appearance
                    highlight.BackColor = Color.FromArgb(91, 165, 70)
                    highlight.ForeColor = Color.White
                    highlight.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    .ActiveCellAppearance = highlight
                    .ActiveRowAppearance = highlight
                End With
                With gridLookup
                    ' Puts the first data row's Select cell into edit mode, so the grid has focus
                    ' and an active cell that btnClose can read.
                    If .Rows.Count > 0 Then
                        .ActiveCell = .Rows(0).Cells(1)
                        .PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
                    End If
                End With
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmComboPopup Load", eErrorLevel.medium, "", False, 0)
        End Try
    End Sub

    Private Sub FillGridFromCombo()
        Try
            Dim dt As New DataTable
            dt.Columns.Add("ID")
            dt.Columns.Add("Select", GetType(Boolean))
            ' The third column takes the same markup-stripped caption as the form, so its header
            ' matches the title.
            If InStr(Title, "<font") > 0 Then
                dt.Columns.Add(Title.Substring(InStr(Title, "</font>") + 6, Len(Title.ToString) - (InStr(Title, "</font>") + 6)))
            Else
                dt.Columns.Add(Title)
            End If

            If ComboBox.Items.Count > 0 Then
                Dim dr As DataRow
                Dim valItem As Infragistics.Win.ValueListItem
                Dim enumer As Infragistics.Win.ValueListItemEnumerator = ComboBox.Items.GetEnumerator()
                Do While enumer.MoveNext
                    valItem = enumer.Current
                    dr = dt.NewRow()
                    dr("ID") = valItem.DataValue
                    ' Items without display text show their data value instead.
                    If IsNull(valItem.DisplayText) Then
                        dr(TextCol) = valItem.DataValue
                    Else
                        dr(TextCol) = valItem.DisplayText
                    End If
                    dr("Select") = False
                    If AllowMultiSelect Then
                        ' An item starts checked when the link table already holds a row for this
                        ' source ID under the current IDValue; both values are compared as quoted
                        ' strings.
                        Dim filter As String = CStr("Multi_SourceID = '" & dr("ID") & "' AND " & IDColumn & " = '" & IDValue & "'")
                        If MultiSelectDataTable.Select(filter).Length > 0 Then
                            dr("Select") = True
                        End If
                    End If
                    dt.Rows.Add(dr)
                Loop
            End If
            ' Accepting changes leaves every row Unchanged, so edits made later in the grid are
            ' the only pending ones.
            dt.AcceptChanges()
            FillGridFromTable(gridLookup, dt)
            With gridLookup.DisplayLayout.Bands(0)
                .Columns("ID").Hidden = True
                If Not AllowMultiSelect Then
                    .Columns("Select").Hidden = True
                    ' The text column fills the grid less 20 for the row selectors, and in
                    ' multi-select mode less the Select column too; a grid 400 wide with a Select
                    ' column 60 wide gives 320.
                    .Columns(TextCol).MinWidth = gridLookup.Width - 20
                Else
                    .Columns(TextCol).MinWidth = gridLookup.Width - 20 - .Columns("Select").Width
                End If
            End With
            If AllowMultiSelect Then
                RefreshSelectedItems()
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmComboPopup FillGridFromCombo", eErrorLevel.medium, "", False, 0)
        End Try
    End Sub

    Private Sub gridLookup_AfterRowUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowEventArgs) Handles gridLookup.AfterRowUpdate
        RefreshSelectedItems()
    End Sub

    ''' <summary>
    ''' Rebuilds the summary box from every checked row, joined with " + ", for example "Red +
    ''' Blue"; btnClose reuses this text as SelectedText when several items are checked.
    ''' </summary>
    Private Sub RefreshSelectedItems()
        Try
            txtSelected.Text = ""
            Dim drs() As Data.DataRow = CType(gridLookup.DataSource, Data.DataTable).Select("Select = 1")
            If drs.Length > 0 Then
                For Each dr As DataRow In drs
                    If txtSelected.Text <> "" Then txtSelected.Text += " + "
                    txtSelected.Text += dr(TextCol)
                Next
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmComboPopup RefreshSelectedItems", eErrorLevel.medium, "", False, 0)
        End Try
    End Sub

    Private Sub gridLookup_ClickCell(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ClickCellEventArgs) Handles gridLookup.ClickCell
        If Not e.Cell Is Nothing AndAlso Not e.Cell.IsFilterRowCell Then
            Select Case e.Cell.Column.Key
                Case "Select"
                    ' Toggles the checkbox on a single click, then Row.Update commits it to the
                    ' DataTable, which raises AfterRowUpdate and refreshes the summary text.
                    If e.Cell.Value = True Then
                        e.Cell.Value = False
                    Else
                        e.Cell.Value = True
                    End If
                    e.Cell.Row.Update()
                Case "Select Sample Value"
                    ' In sample mode each click appends the value, so clicking one value twice
                    ' adds it twice.
                    If txtSelected.Text.Length = 0 Then
                        txtSelected.Text += e.Cell.Value
                    Else
                        txtSelected.Text += ", " & e.Cell.Value
                    End If
            End Select
        End If
    End Sub

    Private Sub gridLookup_DoubleClickCell(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickCellEventArgs) Handles gridLookup.DoubleClickCell
        ' Double-click returns the clicked row right away in both single and multi-select modes,
        ' without calling SaveSelected.
        If Not e.Cell.IsFilterRowCell And Not SampleSelection Then
            SelectedValue = e.Cell.Row.Cells("ID").Value
            SelectedText = e.Cell.Row.Cells(TextCol).Value
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the text column's minimum width in step with the grid, using the same sums as
    ''' FillGridFromCombo.
    ''' </summary>
    Private Sub gridLookup_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles gridLookup.Resize
        If gridLookup.DataSource IsNot Nothing Then
            With gridLookup.DisplayLayout.Bands(0)
                If .Columns.Count > 1 Then
                    If Not AllowMultiSelect Then
                        .Columns(TextCol).MinWidth = gridLookup.Width - 20
                    Else
                        .Columns(TextCol).MinWidth = gridLookup.Width - 20 - .Columns("Select").Width
                    End If
                End If
            End With
        End If
    End Sub

    Private Sub btnFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirst.Click
        ' Each navigation button moves the active cell to the text column of the target row and
        ' does nothing at a boundary.
        If Not gridLookup.ActiveCell Is Nothing AndAlso gridLookup.ActiveCell.Row.Index > 0 Then
            gridLookup.ActiveCell = gridLookup.Rows(0).Cells(TextCol)
        End If
    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        If Not gridLookup.ActiveCell Is Nothing AndAlso gridLookup.ActiveCell.Row.Index > 0 Then
            gridLookup.ActiveCell = gridLookup.Rows(gridLookup.ActiveCell.Row.Index - 1).Cells(TextCol)
        End If
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        If Not gridLookup.ActiveCell Is Nothing AndAlso gridLookup.ActiveRow.Index < gridLookup.Rows.Count - 1 Then
            gridLookup.ActiveCell = gridLookup.Rows(gridLookup.ActiveCell.Row.Index + 1).Cells(TextCol)
        End If
    End Sub

    Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLast.Click
        ' The last-row jump needs at least two rows.
        If gridLookup.Rows.Count > 1 Then
            gridLookup.ActiveCell = gridLookup.Rows(gridLookup.Rows.Count - 1).Cells(TextCol)
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            If SampleSelection Then
                ' Splitting on "," keeps the space after each comma, so "1, 2" gives "1" and " 2".
                SelectedSamples = txtSelected.Text.Split(CChar(","))
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                GoTo EndOfRoutine
            End If
            If AllowMultiSelect Then
                SaveSelected()
                ' SaveSelected runs first, so the link table is already updated before the result
                ' is chosen. One checked row returns its own ID and text; several return -1 and
                ' the joined summary; none falls through to the active-cell logic below.
                Dim drs() As Data.DataRow = CType(gridLookup.DataSource, Data.DataTable).Select("Select = 1")
                If drs.Length = 1 Then
                    SelectedValue = drs(0)("ID")
                    SelectedText = drs(0)(TextCol)
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    GoTo EndOfRoutine
                ElseIf drs.Length > 1 Then
                    SelectedValue = -1
                    SelectedText = txtSelected.Text
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    GoTo EndOfRoutine
                End If
            End If
            ' A filter-row cell or row is never returned. When nothing qualifies, the form closes
            ' without DialogResult being set to OK.
            If Not gridLookup.ActiveCell Is Nothing Then
                If Not gridLookup.ActiveCell.IsFilterRowCell Then
                    SelectedValue = gridLookup.ActiveCell.Row.Cells("ID").Value
                    SelectedText = gridLookup.ActiveCell.Row.Cells(TextCol).Value
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                End If
            ElseIf Not gridLookup.ActiveRow Is Nothing Then
                If Not gridLookup.ActiveRow.IsFilterRow Then
                    SelectedValue = gridLookup.ActiveRow.Cells("ID").Value
                    SelectedText = gridLookup.ActiveRow.Cells(TextCol).Value
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmComboPopup btnClose_Click", eErrorLevel.medium, "", False, 0)
        End Try
' Reached by the GoTo exits and also after an exception is logged, so the form closes in every
' case.
EndOfRoutine:
        Me.Close()
    End Sub

    ''' <summary>
    ''' Makes the caller's link table match the checked rows for the current IDValue and returns
    ''' False if an exception is logged.
    ''' </summary>
    Private Function SaveSelected() As Boolean
        Try
            Dim dt As DataTable = CType(gridLookup.DataSource, Data.DataTable)
            Dim hdrs As clsResponseHeaderMulti
            Dim drs() As Data.DataRow = dt.Select("Select = 1")
            ' Adds a link row for each newly checked item; items that already have one are left
            ' unchanged.
            For Each dr As DataRow In drs
                Dim filter As String = CStr("Multi_SourceID = '" & dr("ID") & "' AND " & IDColumn & " = '" & IDValue & "'")
                If MultiSelectDataTable.Select(filter).Length = 0 Then
                    Dim drNew As Data.DataRow = MultiSelectDataTable.NewRow
                    drNew(IDColumn) = IDValue
                    drNew("Multi_SourceID") = dr("ID")
                    drNew("Multi_Text") = dr(TextCol)
                    MultiSelectDataTable.Rows.Add(drNew)
                End If
            Next
            ' Select returns an array, so rows can be deleted inside the loop below without
            ' disturbing the iteration.
            Dim drWrk() As Data.DataRow = MultiSelectDataTable.Select(IDColumn & " = '" & IDValue & "'")
            hdrs = New clsResponseHeaderMulti
            For Each dr As DataRow In drWrk
                Dim filter As String = CStr("ID = '" & dr("Multi_SourceID") & "' AND Select = 1")
                ' A link row whose grid row is not checked is removed, and its stored item is
                ' deleted first when it has a saved ID. The header or footer delete is chosen by
                ' whether IDColumn is "AssessmentHeaderID".
                If dt.Select(filter).Length = 0 Then
                    If IDColumn = "AssessmentHeaderID" Then
                        If Not IsNull(dr("ResponseHeaderMultiID")) Then
                            hdrs.DeleteHeaderItem(CType(dr("ResponseHeaderMultiID"), Integer))
                        End If
                    Else
                        If Not IsNull(dr("ResponseFooterMultiID")) Then
                            hdrs.DeleteFooterItem(CType(dr("ResponseFooterMultiID"), Integer))
                        End If
                    End If
                    ' Delete removes a row added in this session outright and marks an existing
                    ' row Deleted, for the caller to persist.
                    dr.Delete()
                End If
            Next
            Return True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmComboPopup SaveSelected", eErrorLevel.high, "", False, 0)
            Return False
        End Try
    End Function

    Private Sub FillSampleSelectionGrid(ByVal SampleMin As Integer, ByVal SampleMax As Integer)
        Try
            Dim increment As Decimal
            If NumericDecimal Then
                increment = 0.5D
            Else
                increment = 1
            End If
            Dim dt As New DataTable
            dt.Columns.Add("Select Sample Value")
            Dim dr As DataRow
            ' Decimal stepping avoids rounding drift, so 1 to 3 gives 1, 1.5, 2, 2.5, 3 with half
            ' steps, or 1, 2, 3 otherwise. A minimum above the maximum gives no rows.
            For sampleVal As Decimal = SampleMin To SampleMax Step increment
                dr = dt.NewRow()
                dr("Select Sample Value") = sampleVal
                dt.Rows.Add(dr)
            Next
            dt.AcceptChanges()
            FillGridFromTable(gridLookup, dt)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmComboPopup FillSampleSelectionGrid", eErrorLevel.medium, "", False, 0)
        End Try
    End Sub

#End Region

End Class

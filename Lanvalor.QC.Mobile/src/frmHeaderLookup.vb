' A dialog that lets the user find a header-data record for the current assessment type. On load
' it styles the form, fills a combo of lookups for AssessmentTypeID and reselects the lookup saved
' in user settings. Each combo change runs FillGrid, which builds a stored-procedure command,
' supplies its known parameters and shows the results. A double-clicked row comes back through
' SelectedRow with OK, and Close hands back the active row with Cancel. On closing, the chosen
' lookup and, when the grid is unsorted and unfiltered, the active row index are saved for the
' next opening.
Imports System.Math
Imports Lanvalor.QC.Common

Public Class frmHeaderLookup

    Public AssessmentTypeID As Integer

    Public SelectedRow As Infragistics.Win.UltraWinGrid.UltraGridRow

    Private Lookup As New clsDataLookup

    Private Sub frmHeaderLookup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormatControls(Me)

            Dim NewFont As New Font("Verdana", CSng(QMSSettings("FontSize")))
            tlpLookup.Font = NewFont

            FormatWinGrid(gridLookup, False, False)

            Text = SystemGlobals.myResources.LookupResource("CAP_FindHeaderData")
            btnClose.Text = SystemGlobals.myResources.LookupResource("CAP_Close")

            FillUltraComboCmd(cboLookup, Lookup.GetHeaderLookupComboCommand(AssessmentTypeID), "", Nothing)

            If QMSSettings("AdvancedFindFilter") = True Then
                gridLookup.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow
            End If

            ' The saved ID is compared as an Integer against each item's DataValue. The first
            ' match becomes the selection, and the combo's ValueChanged handler fills the grid
            ' when the value changes.
            Dim iLookup As Integer = My.Settings.HeaderLookup_LookupSelectedID
            Dim vItem As Infragistics.Win.ValueListItem
            For Each vItem In cboLookup.Items
                If vItem.DataValue.Equals(iLookup) Then
                    cboLookup.SelectedItem = vItem
                    Exit For
                End If
            Next
            ' If no saved ID matches (for example when the saved value is 0), the first lookup is
            ' selected so the grid is not left empty.
            If cboLookup.SelectedIndex = -1 And cboLookup.Items.Count > 0 Then
                cboLookup.SelectedIndex = 0
            End If

            If Owner IsNot Nothing Then
                ' An owner of 1000x800 gives a 900x720 dialog at (50, 40) from the owner's top-left.
                Me.Width = CInt(Owner.Width * 0.9)
                Me.Left = Owner.Left + CInt(Owner.Width * 0.05)
                Me.Height = CInt(Owner.Height * 0.9)
                Me.Top = Owner.Top + CInt(Owner.Height * 0.05)
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHeaderLookup Load", eErrorLevel.[Error], "", False, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Only band 0 is checked. Any column with at least one filter condition counts as filtered.
    ''' </summary>
    Private Function IsFiltered(grid As Infragistics.Win.UltraWinGrid.UltraGrid) As Boolean
        Dim cf As Infragistics.Win.UltraWinGrid.ColumnFilter
        For Each cf In grid.DisplayLayout.Bands(0).ColumnFilters
            If cf.FilterConditions.Count > 0 Then
                Return True
            End If
        Next
        Return False
    End Function
    Private Function IsSorted(grid As Infragistics.Win.UltraWinGrid.UltraGrid) As Boolean
        Return grid.DisplayLayout.Bands(0).SortedColumns.Count > 0
    End Function
    ''' <summary>
    ''' A row index is kept only when the grid is neither sorted nor filtered, so that it matches
    ''' the row order FillGrid rebuilds from the same query.
    ''' </summary>
    Private Sub frmHeaderLookup_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If cboLookup.SelectedIndex = -1 Then
            My.Settings.HeaderLookup_LookupSelectedID = 0
        Else
            My.Settings.HeaderLookup_LookupSelectedID = CInt(cboLookup.SelectedItem.DataValue)
        End If
        If gridLookup.ActiveRow Is Nothing OrElse IsSorted(gridLookup) OrElse IsFiltered(gridLookup) Then
            My.Settings.HeaderLookup_LastRowSelectedIndex = -1
        Else
            My.Settings.HeaderLookup_LastRowSelectedIndex = gridLookup.ActiveRow.Index
        End If
        My.Settings.Save()
    End Sub

    Private Sub cboLookup_ValueChanged(sender As Object, e As EventArgs) Handles cboLookup.ValueChanged
        FillGrid()
    End Sub

    Private Sub FillGrid()
        Hourglass(True)
        Try
            ' NullToZero turns an empty combo value into 0. When no command comes back, the grid
            ' is cleared and the cursor is reset here, because Exit Sub skips the Hourglass call
            ' at the end.
            Dim cmdData As SqlClient.SqlCommand = Lookup.GetHeaderLookupDataCommand(CInt(NullToZero(cboLookup.Value)))
            If cmdData Is Nothing Then
                gridLookup.DataSource = Nothing
                Hourglass(False)
                Exit Sub
            End If
            ' Timeouts below 60 seconds are raised to 60, and longer ones are kept.
            If cmdData.CommandTimeout < 60 Then
                cmdData.CommandTimeout = 60
            End If
            ' DeriveParameters fills the Parameters collection from the server's definition of the
            ' command. Only input parameters named @AssessmentTypeID or @UserID are given values
            ' below.
            SqlClient.SqlCommandBuilder.DeriveParameters(cmdData)
            Dim iParam As Integer
            For iParam = 0 To cmdData.Parameters.Count - 1
                If cmdData.Parameters(iParam).Direction = ParameterDirection.Input Then
                    Select Case cmdData.Parameters(iParam).ParameterName
                        Case "@AssessmentTypeID"
                            cmdData.Parameters(iParam).Value = AssessmentTypeID
                        Case "@UserID"
                            cmdData.Parameters(iParam).Value = myUser.UserID
                    End Select
                End If
            Next
            Dim dt As DataTable = DataFunctions.OpenDataTable(cmdData)
            FillGridFromTable(gridLookup, dt)
            ' Columns prefixed Lookup_ (such as the colour columns) carry data for InitializeRow
            ' and are hidden. All other columns are shown read-only.
            With gridLookup.DisplayLayout.Bands(0)
                For iParam = 0 To .Columns.Count - 1
                    If .Columns(iParam).Key.StartsWith("Lookup_") Then
                        .Columns(iParam).Hidden = True
                    Else
                        .Columns(iParam).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
                    End If
                Next
            End With
            ' The saved row is applied only if it lies within the new row count. It is then reset
            ' to -1 so that later combo changes don't reapply it.
            Dim iLast As Integer = My.Settings.HeaderLookup_LastRowSelectedIndex
            If iLast > -1 AndAlso iLast < gridLookup.Rows.Count Then
                gridLookup.ActiveRow = gridLookup.Rows(iLast)
                My.Settings.HeaderLookup_LastRowSelectedIndex = -1
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHeaderLookup FillGrid", eErrorLevel.[Error], "", False, 0)
        End Try
        Hourglass(False)
    End Sub


    ''' <summary>
    ''' Double-clicking returns the clicked row with DialogResult OK.
    ''' </summary>
    Private Sub gridLookup_DoubleClickRow(sender As Object, e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles gridLookup.DoubleClickRow
        SelectedRow = e.Row
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' With an active row, that row is still handed back in SelectedRow, but DialogResult is Cancel
    ''' so the caller can tell it from a double-click.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        If gridLookup.ActiveRow IsNot Nothing Then
            SelectedRow = gridLookup.ActiveRow
            DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' A column keyed Lookup_Colour_Row colours the whole row, and one keyed Lookup_Colour_Status
    ''' colours the Status cell. Substring(14) strips the 14-character prefix, and null values are
    ''' skipped. Errors are logged as warnings, so one bad value does not stop the grid from
    ''' loading.
    ''' </summary>
    Private Sub gridLookup_InitializeRow(sender As Object, e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles gridLookup.InitializeRow
        Try
            Dim ugRow As Infragistics.Win.UltraWinGrid.UltraGridRow = e.Row
            Dim iCol As Integer
            For iCol = 0 To ugRow.Cells.Count - 1
                Dim sKey As String = ugRow.Cells(iCol).Column.Key
                If sKey.StartsWith("Lookup_Colour_") Then
                    Dim sCol As String = sKey.Substring(14)
                    If Not IsNull(ugRow.Cells(iCol).Value) Then
                        Dim cc As ColourCoding = ColourCoding.FromString(CStr(ugRow.Cells(iCol).Value))
                        If sCol = "Row" Then
                            ugRow.Appearance.BackColor = cc.BackgroundColour
                            ugRow.Appearance.ForeColor = cc.ForegroundColour
                        Else
                            ugRow.Cells(sCol).Appearance.BackColor = cc.BackgroundColour
                            ugRow.Cells(sCol).Appearance.ForeColor = cc.ForegroundColour
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment gridPrevious_InitializeRow", eErrorLevel.Warning, "", False, 0)
        End Try
    End Sub
End Class

Imports Lanvalor.QC.Common

''' <summary>
''' Logic to allow operators to select multiple records in a given work type and click a button to create checks. For instance, 
''' an operator might receive a hundred messages with headers that are known to fail. The operator can then multi-select the 
''' headers to fail and click a button to create the checks. This can also work if the operator is checking for missing 
''' headers or even the presence of a formatted message in a header. This would work from the header level but can it work at a lower 
''' level such as the receipt of an Ack on an Admin?
''' </summary>
''' <remarks></remarks>
Public Class frmBatchCheck

#Region "Form Load, Activate, Dispose"

    Private Sub frmBatchCheck_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            SystemGlobals.FormatControls(Me)
            ' A FontSize setting that is not numeric makes CSng throw. The error is logged and the
            ' grid is never filled.
            Dim fnt As New Font("Verdana", CSng(SystemGlobals.QMSSettings("FontSize")))
            tlpLookup.Font = fnt
            WinGridSettings.FormatWinGrid(gridDisplay, False, False)
            ' AllowUpdate lets the Select tick boxes be edited. SetupGridColumns then locks every
            ' other column to NoEdit.
            gridDisplay.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True
            Dim opts As New clsConfig
            ' This defaults to 0 when the option is not set. Every check in a batch uses this one
            ' value.
            AssessmentTypeId = opts.GetIntegerSetting(clsConfig.eOptionID.BatchCheckAssessmentType, 0)
            SetCaptions()
            FillGrid()
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmBatchCheck Load", eErrorLevel.Error, "", False, 0)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Try
            SystemGlobals.myForms.Remove(Me, True)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmBatchCheck btnClose_Click", eErrorLevel.Error, "", False, 0)
        End Try
    End Sub

    Private Sub SetupGridColumns()
        Dim band = gridDisplay.DisplayLayout.Bands(0)
        For i = 0 To band.Columns.Count - 1
            ' Lookup_ columns are hidden from the operator but remain in the DataRow that
            ' SetHeadersByDataRow reads. This test runs first, so a Lookup_ column is never made
            ' editable.
            If band.Columns(i).Key.StartsWith("Lookup_") Then
                band.Columns(i).Hidden = True
            ElseIf band.Columns(i).Key.StartsWith("Select") Then
                band.Columns(i).CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
                band.Columns(i).CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
            Else
                band.Columns(i).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
            End If
        Next
    End Sub

    Private Sub FillGrid()
        Dim dt As DataTable
        Dim aSQL As SqlClient.SqlCommand

        SystemGlobals.Hourglass(True)
        Try
            aSQL = BatchCheckResponse.GetBatchCheckSqlCommand(AssessmentTypeId)
            If aSQL Is Nothing Then
                SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_BatchChecksNotConfigured"), SystemGlobals.myResources.LookupResource("CAP_BatchChecksNotConfigured"), MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, 0, 0)
                gridDisplay.DataSource = Nothing
                Exit Sub
            End If

            ' Any environment variables the query needs are checked before it runs. Each missing
            ' name is listed on its own line in the message.
            Dim missing = BatchCheckResponse.MissingEnvironmentVariables(aSQL)
            If missing.Count > 0 Then
                Dim csvList = missing.ToCSV(Environment.NewLine)
                SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_BatchChecksMissingEnv").Replace("{ENV}", csvList), SystemGlobals.myResources.LookupResource("CAP_BatchChecksMissingEnv"), MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, 0, 0)
                gridDisplay.DataSource = Nothing
                Exit Sub
            End If

            dt = DataFunctions.OpenDataTable(aSQL)

            WinGridSettings.FillGridFromTable(gridDisplay, dt)
            ' Column settings can only be applied once the table is bound and the columns exist,
            ' so this must follow the fill.
            SetupGridColumns()
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmHeaderLookup FillGrid", eErrorLevel.Error, "", False, 0)
        Finally
            SystemGlobals.Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Gets all of the checked rows from the grid. Only the visible rows will return results
    ''' </summary>
    ''' <returns></returns>
    Private Function GetVisibleSelectedRows() As List(Of Infragistics.Win.UltraWinGrid.UltraGridRow)
        Dim returnVal As New List(Of Infragistics.Win.UltraWinGrid.UltraGridRow)
        For Each row In GetVisibleRows(gridDisplay.Rows)
            If row.Cells("Select").Value = True Then returnVal.Add(row)
        Next
        Return returnVal
    End Function

    ''' <summary>
    ''' Returns all of the currently visible row provided by the parameter
    ''' </summary>
    ''' <returns></returns>
    Private Function GetVisibleRows(ByRef allRows As Infragistics.Win.UltraWinGrid.RowsCollection) As List(Of Infragistics.Win.UltraWinGrid.UltraGridRow)
        Dim returnVal As New List(Of Infragistics.Win.UltraWinGrid.UltraGridRow)
        For Each row In allRows
            If row.IsFilteredOut = False Then
                returnVal.Add(row)
            End If
        Next
        Return returnVal
    End Function

    ''' <summary>
    ''' Checks the "Select" column on all visible rows
    ''' </summary>
    ''' <param name="visibleRows"></param>
    ''' <remarks></remarks>
    Private Sub SelectVisible(ByRef visibleRows As List(Of Infragistics.Win.UltraWinGrid.UltraGridRow))
        For Each row In visibleRows
            row.Cells("Select").Value = True
            ' Update commits the cell value to the underlying row, so later reads of the Select
            ' value see the change.
            row.Update()
        Next
    End Sub

    ''' <summary>
    ''' Unchecks the select column on all visible rows
    ''' </summary>
    ''' <param name="visibleRows"></param>
    ''' <remarks></remarks>
    Private Sub DeselectVisible(ByRef visibleRows As List(Of Infragistics.Win.UltraWinGrid.UltraGridRow))
        For Each row In visibleRows
            row.Cells("Select").Value = False
            row.Update()
        Next
    End Sub

#End Region

#Region "Select / Deselect"
    Private Sub btnSelectAll_Click(sender As Object, e As EventArgs) Handles btnSelectAll.Click
        Try
            Dim visibleRows = GetVisibleRows(gridDisplay.Rows)
            SelectVisible(visibleRows)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmBatchCheck btnSelectAll_Click", eErrorLevel.Error, "", False, 0)
        End Try
    End Sub

    Private Sub btnDeselectAll_Click(sender As Object, e As EventArgs) Handles btnDeselectAll.Click
        Try
            Dim visibleRows = GetVisibleRows(gridDisplay.Rows)
            DeselectVisible(visibleRows)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmBatchCheck btnDeselectAll_Click", eErrorLevel.Error, "", False, 0)
        End Try
    End Sub
#End Region

#Region "Submit / Start Batch Check"
    Private Sub btnSubmit_Click(sender As Object, e As EventArgs) Handles btnSubmit.Click
        Try
            ' Checks are created only when at least one visible row is ticked and the operator
            ' confirms with OK.
            If HasRowsToBeUpdated() Then
                SaveChecks()
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmBatchCheck btnSubmit_Click", eErrorLevel.Error, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Tests to see if there are any records that have been selected. Will fire a message box if 
    ''' no records have been requested and will also offer confirmation prior to creating checks
    ''' </summary>
    ''' <returns></returns>
    Private Function HasRowsToBeUpdated()
        Dim countOfSelectedRows As Integer = 0
        countOfSelectedRows = GetVisibleSelectedRows().Count
        If countOfSelectedRows = 0 Then
            SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("CAP_NoBatchChecksSelected"), SystemGlobals.myResources.LookupResource("MNU_BatchChecks"), MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, 0, 0)
            Return False
        ElseIf countOfSelectedRows = 1 Then
            ' The count is prefixed to the caption, e.g. "1 " plus the singular text or "5 " plus
            ' the plural text.
            If ShowOkCancelMessageBox(countOfSelectedRows, SystemGlobals.myResources.LookupResource("CAP_CreateBatchCheck")) = True Then
                Return True
            End If
        ElseIf countOfSelectedRows > 1 Then
            If ShowOkCancelMessageBox(countOfSelectedRows, SystemGlobals.myResources.LookupResource("CAP_CreateBatchChecks")) = True Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Fires a message box with OK and Cancel as options. In a perfect world, other forms could user this object to ask similar questions
    ''' </summary>
    ''' <param name="countOfSelectedRows"></param>
    ''' <param name="messageBoxText"></param>
    ''' <returns></returns>
    Private Function ShowOkCancelMessageBox(countOfSelectedRows As Integer, ByVal messageBoxText As String)
        Dim response = SystemGlobals.CustomMessageBox(countOfSelectedRows.ToString() + " " + messageBoxText, SystemGlobals.myResources.LookupResource("MNU_BatchChecks"), MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, 0, 0)
        If response = DialogResult.OK Then
            Return True
        End If
        Return False
    End Function

    Private Sub SetCaptions()
        btnClose.Text = SystemGlobals.myResources.LookupResource("CAP_andClose")
        btnSelectAll.Text = SystemGlobals.myResources.LookupResource("CAP_Selectall")
        btnDeselectAll.Text = SystemGlobals.myResources.LookupResource("CAP_DeselectAll")
        btnSubmit.Text = SystemGlobals.myResources.LookupResource("CAP_StartBatchCheck")
    End Sub

#End Region

#Region "Save to DB and Alert User"
    Private Sub SaveChecks()
        Dim configuredAssessmentTypeId As Integer
        Dim checksToBeCreated As New List(Of BatchCheckResponse.Result)

        configuredAssessmentTypeId = AssessmentTypeId 'Get the assessmentTypeId from the configuration tables

        ' Only ticked rows that are not filtered out get a check. A row ticked and then hidden by
        ' a filter is skipped.
        For Each row In GetVisibleSelectedRows()
            ' Each row gets its own Try, so one bad record is logged and counted as a failure and
            ' the rest of the batch still runs.
            Try
                ' This assumes the grid is bound to a DataTable, so ListObject is a DataRowView.
                ' If not, the cast throws and the row is counted as failed.
                Dim queryResult As DataRow = DirectCast(row.ListObject, DataRowView).Row
                Dim aBatchCheck As New BatchCheckResponse(configuredAssessmentTypeId)
                aBatchCheck.SetHeadersByDataRow(queryResult)
                Dim aCheckResponse = aBatchCheck.CreateResponse(SystemGlobals.eQAFlag.ErrorType, 100)
                checksToBeCreated.Add(aCheckResponse)
            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "frmHeaderLookup SaveChecks", eErrorLevel.Error, "", False, 0)
                ' A placeholder result keeps one entry per attempted row, so successes plus fails
                ' always equals the number of rows selected.
                checksToBeCreated.Add(New BatchCheckResponse.Result(False, "Unable to add check"))
            End Try

        Next

        Dim successes = checksToBeCreated.Where(Function(r) r.Success)
        Dim fails = checksToBeCreated.Where(Function(r) r.Success = False)

        ' Refresh only after every selected row has been turned into a check, because each row's
        ' ListObject belongs to the table that FillGrid replaces. The tallies below read the local
        ' result list, which the refresh does not touch.
        FillGrid()
        Dim SuccessString As String
        Dim failString As String
        ' The singular caption is used only for exactly one. Zero uses the plural caption.
        If successes.Count = 1 Then
            SuccessString = $"{successes.Count.ToString} {SystemGlobals.myResources.LookupResource("CAP_CheckCreated")}"
        Else
            SuccessString = $"{successes.Count.ToString} {SystemGlobals.myResources.LookupResource("CAP_ChecksCreated")}"
        End If
        ' The failure part is always appended, even when nothing failed, e.g. 3 created and 0
        ' failed gives "3 ... and 0 ...".
        failString = $" {SystemGlobals.myResources.LookupResource("CAP_And")} {fails.Count.ToString} {SystemGlobals.myResources.LookupResource("CAP_FailedToCreate")}"
        SystemGlobals.CustomMessageBox(SuccessString & failString, SystemGlobals.myResources.LookupResource("MNU_BatchChecks"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, 0, 0)
    End Sub

#End Region

#Region "Properties"
    Private Property AssessmentTypeId As Integer

#End Region


End Class

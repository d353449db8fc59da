' Lets the user choose which business groups, stock code sub-groups or single stock codes have
' their specifications kept offline, and shows a status grid of those specifications. On load it
' reads the spec-storage sync setting; when that is off it hides the tab control, otherwise it
' creates the clsOfflineSpec object and fills the level combo. Selecting a level rebuilds the tree
' from the stock code table that spec returns. Checking or unchecking nodes edits that table, and
' Save sends the table back through spec and then rebuilds the tree.
Imports Lanvalor.QC.Common.SystemClasses
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid

Public Class frmSyncStockCodeSpecs

    ''' <summary>
    ''' Created only when storage mode is enabled; the tree, save and grid code all use it without a
    ''' null check.
    ''' </summary>
    Dim spec As clsOfflineSpec
    ''' <summary>
    ''' True while FillTreeView builds nodes, so the checks it sets in code are not handled by
    ''' tvStockCode_AfterCheck as user edits.
    ''' </summary>
    Dim blnIsBinding As Boolean
    ''' <summary>
    ''' Rows for the current level; AfterCheck rewrites their OfflineSpecStockCodeID values and
    ''' SaveStockCodes passes the table to spec as a whole.
    ''' </summary>
    Dim dtStockCode As DataTable

    Private Sub frmSyncStockCodeSpecs_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        myForms.Remove(Me, False)
    End Sub

    Private Sub frmSync_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Try

            FormatControls(Me)
            Dim font As System.Drawing.Font
            font = New System.Drawing.Font("Verdana", CSng(QMSSettings("FontSize")))
            Me.Font = font

            Dim SyncConfig As New clsSyncConfig
            ' A null setting becomes 0 and so counts as disabled.
            Dim iSpecStorage As Integer = NullToZero(SyncConfig.GetConfigSetting("Sync_SpecStorage"))

            ' A disabled sync overrides whatever the stored setting holds.
            If Not (SyncEnabled()) Then iSpecStorage = 0

            If iSpecStorage = 0 Then
                CustomMessageBox("Offline specification storage mode is not enabled!", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                tbcOfflineSpec.Visible = False
            Else
                spec = New clsOfflineSpec

                FillStockCodeLevel()
            End If

            WinGridSettings.FormatWinGrid(gridStatus, False, False)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSyncStockCodeSpecs Load", eErrorLevel.High, "", False, 0)
        End Try

    End Sub

    Private Sub FillStockCodeLevel()

        Try
            With cboStockCodeLevel
                .Items.Clear()
                .Items.Add(myResources.LookupResource("CAP_BusinessGroup"))
                .Items.Add(myResources.LookupResource("CAP_StockCodeSubGroup"))
                .Items.Add(myResources.LookupResource("CAP_StockCode"))
                ' Index 0 is business group, 1 is sub-group and 2 is stock code. Setting the index
                ' raises SelectedIndexChanged, which builds the tree. Once spec reports a level of
                ' 0 or more, the combo is locked so that level cannot be changed; -1 leaves it
                ' open.
                .SelectedIndex = spec.GetSelectedStockCodeLevel()
                If .SelectedIndex >= 0 Then .Enabled = False
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSyncStockCodeSpecs FillStockCodeLevel", eErrorLevel.Medium, "", False, 0)
        End Try

    End Sub

    Private Sub tbtnClose_Click(sender As System.Object, e As System.EventArgs) Handles tbtnClose.Click
        Me.Close()
    End Sub

    Private Sub tbcOfflineSpec_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles tbcOfflineSpec.SelectedIndexChanged

        ' Save is offered only on the selection tab, where dtStockCode is edited; the other tab
        ' reloads the status grid each time it is shown.
        If tbcOfflineSpec.SelectedTab.Name = tabSelect.Name Then
            tbtnSave.Enabled = True
            Return
        Else
            tbtnSave.Enabled = False
            FillGrid()
        End If

    End Sub

    Private Sub cboStockCodeLevel_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboStockCodeLevel.SelectedIndexChanged
        FillTreeView()
    End Sub

    ''' <summary>
    ''' Builds the tree by comparing each row with the last node made, so rows must arrive grouped
    ''' by business group and then sub-group. For example, rows A/X, A/Y, B/X give business nodes A
    ''' and B, and sub-groups X and Y under A and X under B.
    ''' </summary>
    Private Sub FillTreeView()

        Dim iStockCodeLevel As Integer
        Dim nodGroup As TreeNodeID
        Dim nodBusinessGroup As TreeNodeID
        Dim nodStockCode As TreeNodeID
        Dim rw As DataRow

        Try

            SystemGlobals.Hourglass(True)
            blnIsBinding = True
            With tvStockCode
                .BeginUpdate()
                .Nodes.Clear()

                ' Returning here still runs Finally, which ends the update and clears
                ' blnIsBinding.
                If cboStockCodeLevel.SelectedIndex = -1 Then Return
                iStockCodeLevel = cboStockCodeLevel.SelectedIndex

                If iStockCodeLevel = 0 Then
                    .ShowRootLines = False
                Else
                    .ShowRootLines = True
                End If

                dtStockCode = spec.GetOfflineSpecStockCodes(iStockCodeLevel)

                ' Blank placeholder nodes, so that the first row's comparison creates the first
                ' real nodes.
                nodBusinessGroup = New TreeNodeID
                nodGroup = New TreeNodeID
                nodStockCode = New TreeNodeID

                For Each rw In dtStockCode.Rows

                    If rw("BusinessGroup") <> nodBusinessGroup.Text Then
                        nodBusinessGroup = New TreeNodeID
                        nodBusinessGroup.Tag = "B_" & rw("BusinessGroup")
                        nodBusinessGroup.Text = CStr(rw("BusinessGroup"))

                        If iStockCodeLevel = 0 Then
                            ' Only nodes at the chosen level carry the row's ID.
                            nodBusinessGroup.ID = NullToZero(rw("OfflineSpecStockCodeID"))
                        End If

                        .Nodes.Add(nodBusinessGroup)
                    End If

                    ' A parent is shown checked and red once any row beneath it has an ID, and it
                    ' stays checked for the rest of the loop.
                    If Not (nodBusinessGroup.Checked = True) Then

                        If Not IsNull(rw("OfflineSpecStockCodeID")) Then
                            nodBusinessGroup.Checked = True
                            nodBusinessGroup.ForeColor = Color.Red
                        End If

                    End If

                    If iStockCodeLevel > 0 Then

                        ' The Parent test starts a new sub-group node when the same sub-group name
                        ' appears under a different business group.
                        If rw("StockCodeSubGroup") <> nodGroup.Text OrElse nodGroup.Parent IsNot nodBusinessGroup Then
                            nodGroup = New TreeNodeID
                            nodGroup.Tag = "G_" & rw("StockCodeSubGroup")
                            nodGroup.Text = CStr(rw("StockCodeSubGroup"))

                            If iStockCodeLevel = 1 Then
                                nodGroup.ID = NullToZero(rw("OfflineSpecStockCodeID"))
                            End If

                            nodBusinessGroup.Nodes.Add(nodGroup)
                        End If

                        If Not (nodGroup.Checked = True) Then

                            If Not IsNull(rw("OfflineSpecStockCodeID")) Then
                                nodGroup.Checked = True
                                nodGroup.ForeColor = Color.Red
                            End If

                        End If

                    End If

                    If iStockCodeLevel > 1 Then

                        ' At stock code level, every row adds its own leaf node.
                        nodStockCode = New TreeNodeID
                        nodStockCode.Tag = "S_" & rw("StockCodeID")
                        nodStockCode.Text = CStr(rw("StockCodeText"))
                        nodStockCode.ID = NullToZero(rw("OfflineSpecStockCodeID"))

                        If Not IsNull(rw("OfflineSpecStockCodeID")) Then
                            nodStockCode.Checked = True
                            nodStockCode.ForeColor = Color.Red
                        End If

                        nodGroup.Nodes.Add(nodStockCode)

                    End If

                Next
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSyncStockCodeSpecs FillTreeView", eErrorLevel.High, "", False, 0)
        Finally
            blnIsBinding = False
            tvStockCode.EndUpdate()
            SystemGlobals.Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' First maps a check on a node at the chosen level to its table row, then cascades the check
    ''' through the tree. Static bRunning stops the cascade from recursing: nested AfterCheck calls
    ''' still update rows but do not cascade again.
    ''' </summary>
    Private Sub tvStockCode_AfterCheck(sender As System.Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tvStockCode.AfterCheck
        Static bRunning As Boolean
        If blnIsBinding Then Return

        Dim nodSource As TreeNodeID = CType(e.Node, TreeNodeID)

        Try

            Dim iStockCodeLevel As Integer = cboStockCodeLevel.SelectedIndex
            Dim blnNodeMatchesLevel As Boolean = False
            Dim strSearchCol As String = ""

            ' Tags are a one-letter prefix and an underscore (for example "S_123"); Substring(2)
            ' below strips both.
            Select Case CStr(nodSource.Tag.ToString.Substring(0, 1))

                Case "B"
                    If iStockCodeLevel = 0 Then
                        blnNodeMatchesLevel = True
                    End If

                    strSearchCol = "BusinessGroup"

                Case "G"
                    If iStockCodeLevel = 1 Then
                        blnNodeMatchesLevel = True
                    End If

                    strSearchCol = "StockCodeSubGroup"

                Case "S"
                    If iStockCodeLevel = 2 Then
                        blnNodeMatchesLevel = True
                    End If

                    strSearchCol = "StockCodeID"

            End Select

            ' Nodes above the chosen level have no row of their own and only cascade.
            If blnNodeMatchesLevel Then

                Dim strID As String = nodSource.Tag.ToString.Substring(2)
                ' Single quotes are doubled so that the value is valid inside the Select filter;
                ' only the first matching row is changed.
                Dim aRows() As DataRow = dtStockCode.Select(strSearchCol & "='" & strID.Replace("'", "''") & "'")

                If aRows.Length > 0 Then
                    Dim rw As DataRow = aRows(0)
                    If nodSource.Checked Then

                        ' On check, a row whose ID is null, 0 or negative becomes -1; a positive
                        ' ID is kept. So a row at -2 that is checked again becomes -1, not its old
                        ' ID.
                        If NullToZero(rw("OfflineSpecStockCodeID")) <= 0 Then
                            rw("OfflineSpecStockCodeID") = -1
                        End If

                    Else

                        Dim iIDNow As Single = NullToZero(rw("OfflineSpecStockCodeID"))

                        ' On uncheck, a positive ID or -1 becomes -2; a row at 0 or null stays as
                        ' it is.
                        If iIDNow > 0 Or iIDNow = -1 Then
                            rw("OfflineSpecStockCodeID") = -2
                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSyncStockCodeSpecs tvStockCode_AfterCheck 1", eErrorLevel.Medium, "", False, 0)
        End Try

        If bRunning = False Then
            bRunning = True

            Try

                ' Unchecking clears all child nodes. Checking marks all ancestors, and marks
                ' children only when the node is collapsed, so an expanded node's children can
                ' still be picked one by one.
                If Not nodSource.Checked Then
                    nodSource.CheckChildNodes(False)
                Else
                    nodSource.CheckParentNodes(True)
                    If nodSource.IsExpanded = False Then
                        nodSource.CheckChildNodes(True)
                    End If
                End If

            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmSyncStockCodeSpecs tvStockCode_AfterCheck 2", eErrorLevel.Low, "", True, 0)
            End Try

            bRunning = False
        End If

    End Sub

    Private Sub tbtnSave_Click(sender As System.Object, e As System.EventArgs) Handles tbtnSave.Click

        If SaveStockCodes() Then
            CustomMessageBox(myResources.LookupResource("MSG_SaveComplete"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 0, 0)
            ' The tree is rebuilt so that nodes show the state after saving.
            FillTreeView()
        End If

    End Sub

    Private Function ValidateData() As Boolean

        Dim blnValidated As Boolean = False

        Try

            ' dtStockCode stays Nothing until a tree has been built at least once.
            If cboStockCodeLevel.SelectedIndex = -1 Or dtStockCode Is Nothing Then
                CustomMessageBox(myResources.LookupResource("MSG_SelectComboItem"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                cboStockCodeLevel.Focus()
                ' Jumps over the line that sets the result to True, so the function returns False.
                GoTo Exit_Function
            End If

            blnValidated = True

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSyncStockCodeSpecs ValidateData", eErrorLevel.Low, "", False, 0)
        End Try

Exit_Function:
        Return blnValidated

    End Function

    Private Function SaveStockCodes() As Boolean

        Dim blnSaved As Boolean = False
        If ValidateData() Then
            ' The result is whatever spec reports; a failed validation returns False without
            ' calling spec.
            blnSaved = spec.SaveOfflineSpecStockCodes(cboStockCodeLevel.SelectedIndex, dtStockCode)
        End If

        Return blnSaved

    End Function


#Region "Spec Status Grid"

    Private Sub FillGrid()
        Try

            SystemGlobals.Hourglass(True)
            gridStatus.DataSource = Nothing
            Dim cmdSQL As SqlClient.SqlCommand = spec.GetSpecStockCodeStatusCommand()
            ' The grid stays empty; Finally still clears the hourglass.
            If cmdSQL Is Nothing Then Return

            Dim dt As DataTable = DataFunctions.OpenDataTable(cmdSQL)

            WinGridSettings.FillGridFromTable(gridStatus, dt)

            With gridStatus.DisplayLayout.Bands(0)

                For x As Integer = 0 To .Columns.Count - 1

                    Select Case .Columns(x).Key

                        ' These are hidden from view but stay in the row, because InitializeRow
                        ' reads Status for colouring.
                        Case "Status", "AssessmentGUID"
                            .Columns(x).Hidden = True

                        Case "Updated"
                            .Columns(x).Format = LocalizationFunctions.DateTimeFormat()
                    End Select
                    ' Every column is made read-only.
                    .Columns(x).CellActivation = Activation.NoEdit
                Next
            End With
            gridStatus.DisplayLayout.PerformAutoResizeColumns(False, PerformAutoSizeType.VisibleRows)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSyncStockCodeSpecs FillGrid", eErrorLevel.Medium, "", False, 0)
        Finally
            SystemGlobals.Hourglass(False)
        End Try

    End Sub

    Private Sub gridStatus_InitializeRow(sender As System.Object, e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles gridStatus.InitializeRow

        Try
            Dim grdRow As UltraGridRow
            grdRow = e.Row

            ' A null Status gives a red row, a value of 30 gives green, and any other value gives
            ' amber.
            If Not IsNull(grdRow.Cells("Status").Value) Then
                If grdRow.Cells("Status").Value = 30 Then
                    grdRow.Appearance.BackColor = QAFlagColour(eQAFlag.Green)
                    grdRow.Appearance.ForeColor = Color.White
                Else
                    grdRow.Appearance.BackColor = QAFlagColour(eQAFlag.Amber)
                    grdRow.Appearance.ForeColor = Color.Black
                End If
            Else
                grdRow.Appearance.BackColor = QAFlagColour(eQAFlag.Red)
                grdRow.Appearance.ForeColor = Color.White
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSyncStockCodeSpecs gridStatus_InitializeRow", eErrorLevel.Low, "", False, 0)
        End Try

    End Sub

#End Region


End Class

' Maintains supply forecast setup rows in PM_SupplySetup, one per region, stock code and drill
' week, plus the harvest day-range split rows in PM_SupplySetupHarvest that hang off each setup
' row. On the first tab the user checks stock codes and regions; GetSelectedData stores the
' checked stock codes in TEMP_Selected, and SaveData then adds any missing week rows before
' writing typed values, copying from another region and stock code, or copying from demand. On the
' second tab one region and stock code pair is loaded into an editable grid, and each cell edit is
' written straight back by UpdateSupplyGrid. Selecting a grid row stores its SupplySetupID in
' HarvestSupplySetupID, which the harvest grid, its copy buttons and its insert path all read.
' Errors are logged through ErrLog and not rethrown, so failed steps leave the form open.
Imports System.Collections.Specialized
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.SystemClasses
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.UserGlobals
Imports C1.Win.C1FlexGrid
Imports RentaRio

Public Class frmSupplyConfig

#Region " Declarations "

    ''' <summary>
    ''' SupplySetupID of the edit-grid row whose harvest rows are shown. It is set in
    ''' flexSupplyEdit_AfterSelChange and read when inserting harvest rows and by both harvest copy
    ''' buttons, which do nothing while it is 0.
    ''' </summary>
    Private HarvestSupplySetupID As Integer = 0

#End Region

#Region " Form Events "

    ''' <summary>
    ''' Load fills the region tree and the combos, then applies the screen permission flags to the
    ''' grids and buttons. Because the exception is only logged, the form still opens with whatever
    ''' was filled before a failure.
    ''' </summary>
    Private Sub frmSupplyConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            InitialiseModule()

            'Fill the region treeview
            BuildRegionTreeView()

            'Fill the combos
            Dim strSQL As String = "SELECT UnitID, UnitName FROM APP_Unit WHERE (UnitType = 4)"
            ' FillStockCodeList later picks an entry in this combo by position (index 1 or 2), not
            ' by UnitID, so the order this query returns matters.
            FillComboSQL(cboYieldUnit, strSQL, False, 0)
            FillStockCodeCombo(cboSelectStockCode, False, 1)
            ' Unlike the region tree, this combo leaves out rows with Hide set as well as rows
            ' with RecordStatus of 201 or more.
            strSQL = "SELECT RegionID, RegionName FROM PM_Region WHERE (RecordStatus < 201 AND Hide = 0) ORDER BY RegionName"
            FillComboSQL(cboSelectRegion, strSQL, False, 0)

            'Set the screen permissions
            FormatGrid(flexSupplyEdit, blnScreenEdit, False, True)
            btnSave.Enabled = blnScreenAdd
            btnCopy.Enabled = blnScreenAdd
            ' The demand copy button is shown only when the Demand module is installed, and
            ' enabled only with add permission.
            btnCopyDemand.Visible = myModules.ModuleInstalled(eModule.Demand)
            btnCopyDemand.Enabled = blnScreenAdd
            btnClearRow.Enabled = blnScreenDelete
            'Harvest multi editor
            FormatGrid(flexHarvest, blnScreenEdit, False, True)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplyConfig_Load", eErrorLevel.High, "", False)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#End Region

#Region " Tab 1 - add multiple data "

#Region " Functions and subs "

    ''' <summary>
    ''' CheckedChanged also fires when a radio is unchecked. Switching between the two radios
    ''' therefore runs both handlers, and each passes its fixed flag whatever its own new state.
    ''' </summary>
    Private Sub radPlantedCrop_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radPlantedCrop.CheckedChanged
        FillStockCodeList(True)
    End Sub

    ''' <summary>
    ''' The same query fills both the copy-from stock code combo and the checked list, so both list
    ''' stock type 1 codes with the requested Transplanted flag. The yield unit selection is set
    ''' after the Try block, so it changes even when the query fails.
    ''' </summary>
    Private Sub FillStockCodeList(ByVal blnTransplanted As Boolean)
        '-----------
        'Fills the stock code list
        '-----------
        Dim sdrPM As SqlDataReader = Nothing

        Dim sSQL As String
        Dim oItem As ListViewItemID
        Dim oCmd As SqlCommand
        Dim lstSCodes As CheckedListBox

        Try
            Hourglass(True)

            If blnTransplanted Then
                sSQL = "SELECT StockCodeID, DisplayText FROM VW_StockCode WHERE (StockTypeID = 1 AND Transplanted = 1) ORDER BY DisplayText"
            Else
                sSQL = "SELECT StockCodeID, DisplayText FROM VW_StockCode WHERE (StockTypeID = 1 AND Transplanted = 0) ORDER BY DisplayText"
            End If
            FillComboSQL(cboCopyStockCode, sSQL, False, 0)
            ' The copy-region list depends on the copy stock code just replaced, so it is emptied
            ' until a new stock code is chosen.
            ClearCombo(cboCopyRegion, True)

            oCmd = New SqlCommand(sSQL, PMdb.cnn)
            sdrPM = oCmd.ExecuteReader()

            lstSCodes = lstStockCodes
            With lstSCodes
                .Items.Clear()
                ' Each row becomes an unchecked item whose ID holds the StockCodeID.
                ' GetSelectedData later reads these IDs from the checked items.
                If sdrPM.HasRows Then
                    .BeginUpdate()
                    While sdrPM.Read()
                        oItem = New ListViewItemID
                        oItem.Text = sdrPM("DisplayText")
                        oItem.ID = sdrPM("StockCodeID")
                        .Items.Add(oItem, False)
                    End While
                    .EndUpdate()

                End If
            End With

        Catch oExcept As SqlException
            ErrLog.WriteToErrLog(oExcept, "frmSupplyConfig FillStockCodeList SqlException", eErrorLevel.High, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplyConfig FillStockCodeList", eErrorLevel.High, "", False)
        Finally
            ' The reader shares PMdb.cnn with every other command on the form. It is closed here
            ' even after an error so later commands on that connection are not blocked by an open
            ' reader.
            If Not sdrPM Is Nothing Then
                If Not sdrPM.IsClosed Then sdrPM.Close()
            End If
            Hourglass(False)
        End Try

        ' Planted crops select the third unit entry and drilled crops the second.
        If blnTransplanted Then
            cboYieldUnit.SelectedIndex = 2
        Else
            cboYieldUnit.SelectedIndex = 1
        End If

    End Sub

    Private Sub radDrilledCrop_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radDrilledCrop.CheckedChanged
        FillStockCodeList(False)
    End Sub

    ''' <summary>
    ''' Rows are ordered by RegionLevel, then ParentRegionID, so a parent is normally added before
    ''' its children. A region whose parent node cannot be found among the nodes added so far is
    ''' left out of the tree. Hidden regions are included, unlike in cboSelectRegion.
    ''' </summary>
    Private Sub BuildRegionTreeView()
        '-----------
        'Fills the regions treeview
        '-----------
        Dim tvwRegion As TreeView
        Dim sdrPM As SqlDataReader = Nothing

        tvwRegion = tvRegions
        With tvwRegion
            ' BeginUpdate sits before the Try and EndUpdate after it. Since the Try catches every
            ' exception, the tree is always redrawn.
            .BeginUpdate()
            .Nodes.Clear()

            Hourglass(True)
            Try
                Dim sSQL As String = "SELECT RegionID, RegionName, ParentRegionID, CountryID, HarvestLeadTime, Hide FROM PM_Region WHERE (RecordStatus < 201) ORDER BY RegionLevel, ParentRegionID, RegionName"

                Dim oCmd As New SqlCommand(sSQL, PMdb.cnn)
                sdrPM = oCmd.ExecuteReader()

                If sdrPM.HasRows Then

                    Dim oRegionNode As TreeNodeID
                    Dim oParentNode As TreeNodeID

                    While sdrPM.Read()
                        oRegionNode = New TreeNodeID
                        oRegionNode.Text = sdrPM("RegionName")
                        oRegionNode.ID = sdrPM("RegionID")

                        If IsNull(sdrPM("ParentRegionID")) Then
                            .Nodes.Add(oRegionNode)
                        Else
                            ' The parent is searched for among the nodes already added. If nothing
                            ' is returned, the region is not shown.
                            oParentNode = FindTreeNodeID(.Nodes, sdrPM("ParentRegionID"))
                            If Not oParentNode Is Nothing Then
                                oParentNode.Nodes.Add(oRegionNode)
                            End If
                        End If
                    End While
                End If
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmSupplyConfig BuildRegionTreeView", eErrorLevel.Normal, "", False)
            Finally
                If Not sdrPM Is Nothing Then
                    If Not sdrPM.IsClosed Then sdrPM.Close()
                End If
                Hourglass(False)
            End Try

            .EndUpdate()
        End With
    End Sub

#End Region

    ''' <summary>
    ''' Setting a child's Checked raises AfterCheck again for that child, so unchecking a node
    ''' clears its whole subtree. Checking a node checks its children only while it is collapsed,
    ''' and the cascade continues down through collapsed descendants only. Example: checking a
    ''' collapsed region checks every child; checking an expanded one lets the user pick children
    ''' one by one.
    ''' </summary>
    Private Sub tvRegions_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvRegions.AfterCheck
        Dim oNode As TreeNodeID
        oNode = e.Node
        If CType(oNode, System.Windows.Forms.TreeNode).Nodes.Count > 0 Then
            Dim intChild As Integer
            If Not CType(oNode, System.Windows.Forms.TreeNode).Checked Then
                For intChild = 0 To CType(oNode, System.Windows.Forms.TreeNode).Nodes.Count - 1
                    CType(oNode, System.Windows.Forms.TreeNode).Nodes(intChild).Checked = False
                Next
            Else
                If Not CType(oNode, System.Windows.Forms.TreeNode).IsExpanded Then
                    For intChild = 0 To CType(oNode, System.Windows.Forms.TreeNode).Nodes.Count - 1
                        CType(oNode, System.Windows.Forms.TreeNode).Nodes(intChild).Checked = True
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' sender is typed as Object, so BackColor and SelectAll are resolved late-bound at run time.
    ''' Only text boxes get SelectAll, so typing replaces the old value.
    ''' </summary>
    Private Sub txt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHarvestPer.GotFocus, txtWastePer.GotFocus, txtCropDuration.GotFocus, txtYieldPerHa.GotFocus, txtHarvestDuration.GotFocus, cboCopyStockCode.GotFocus, cboCopyRegion.GotFocus, txtYieldPerUnit.GotFocus, cboYieldUnit.GotFocus, txtPlantEnd.GotFocus, txtPlantStart.GotFocus, txtPlantDensity.GotFocus
        sender.BackColor = Color.Yellow
        If TypeOf sender Is TextBox Then
            sender.SelectAll()
        End If
    End Sub

    Private Sub txt_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHarvestPer.LostFocus, txtWastePer.LostFocus, txtCropDuration.LostFocus, txtYieldPerHa.LostFocus, txtHarvestDuration.LostFocus, cboCopyStockCode.LostFocus, cboCopyRegion.LostFocus, txtYieldPerUnit.LostFocus, cboYieldUnit.LostFocus, txtPlantEnd.LostFocus, txtPlantStart.LostFocus, txtPlantDensity.LostFocus
        sender.BackColor = SystemColors.Window
    End Sub

    ''' <summary>
    ''' Runs when one of the six listed boxes is left. Zero is allowed here, so an empty box can be
    ''' left, but ValidateData needs at least 1 for weeks and durations before saving. Example: "60"
    ''' in txtPlantEnd is outside 0–53, so MSG_0011 is shown and Cancel keeps focus in the box.
    ''' </summary>
    Private Sub txt_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPlantStart.Validating, txtPlantEnd.Validating, txtHarvestPer.Validating, txtWastePer.Validating, txtHarvestDuration.Validating, txtCropDuration.Validating
        Try
            Dim vData As Integer = NullToZero(sender.text, 0)
            Dim elementType As String = sender.name.ToString

            'Validate the percentage fields
            Select Case elementType
                Case "txtPlantStart", "txtPlantEnd"
                    If vData >= 0 And vData <= 53 Then
                        e.Cancel = False
                    Else
                        MsgBox(myCaptions.ReadCaption("MSG_0011"), MsgBoxStyle.Exclamation, MyApp)
                        e.Cancel = True
                    End If
                Case "txtCropDuration", "txtPlantDuration", "txtHarvestDuration"
                    If vData >= 0 And vData <= 366 Then
                        e.Cancel = False
                    Else
                        MsgBox(myCaptions.ReadCaption("MSG_0012"), MsgBoxStyle.Exclamation, MyApp)
                        e.Cancel = True
                    End If
                Case "txtHarvestPer", "txtWastePer"
                    If vData >= 0 And vData <= 100 Then
                        e.Cancel = False
                    Else
                        MsgBox(myCaptions.ReadCaption("MSG_0013"), MsgBoxStyle.Exclamation, MyApp)
                        e.Cancel = True
                    End If
                Case Else
                    If sender.text <> "" Then
                        If Not IsNumeric(sender.text) Then
                            MsgBox(myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Exclamation, MyApp)
                            e.Cancel = True
                        End If
                    End If
            End Select
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplyConfig txt_Validating", eErrorLevel.Normal, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites this user's TEMP_Selected rows from the checked stock codes, then checks that at
    ''' least one region node is checked. It returns True only if at least one stock code row was
    ''' appended and GetCheckedNodes returns a positive count. Every early exit or logged exception
    ''' leaves blnData False.
    ''' </summary>
    Private Function GetSelectedData() As Boolean
        '-----------------
        'Records selected stock codes and regions
        '-----------------
        Dim blnData As Boolean
        Dim blnSelSCode As Boolean = False

        Try

            'Remove the existing selected stock codes from PM
            Dim sSQL As String = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
            Dim oCmd As New SqlCommand(sSQL, PMdb.cnn)
            oCmd.Parameters.AddWithValue("@UserID", gUserID)
            oCmd.ExecuteNonQuery()

            'Insert into PM
            For Each itmStock As ListViewItemID In lstStockCodes.CheckedItems
                Dim oColumnList As New clsColumnList("TEMP_Selected")
                oColumnList.AddFieldValue("UserID", gUserID, False)
                oColumnList.AddFieldValue("SelectedID", itmStock.ID, False)
                oColumnList.AddFieldValue("SelectedText", itmStock.Text, False)
                ' A positive return from ExecuteAppend counts as a stored stock code. If no append
                ' returns one, the warning below is shown.
                If oColumnList.ExecuteAppend(PMdb.cnn, "SelectedID") > 0 Then
                    blnSelSCode = True
                End If
            Next itmStock

            'Check that a stock code is checked
            If Not blnSelSCode Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0015"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If

            'Check a region is selected
            If GetCheckedNodes(tvRegions.Nodes, True) > 0 Then
                blnData = True
            Else
                MessageBox.Show(myCaptions.ReadCaption("MSG_0016"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If

        Catch oExcept As SqlException
            ErrLog.WriteToErrLog(oExcept, "frmSupplyConfig GetSelectedData SqlException", eErrorLevel.Normal, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplyConfig GetSelectedData", eErrorLevel.Normal, "", False)
        End Try

        Return blnData

    End Function

    ''' <summary>
    ''' The steps are gated in order: the selection must be stored, then the typed values must pass
    ''' ValidateData, and only then is mode 0 run.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If GetSelectedData() Then
            If ValidateData() Then
                SaveData(0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the visible text boxes in grpForecast in control-collection order, stops at the first
    ''' bad one and gives it focus. The limits are stricter than txt_Validating: plant weeks must be
    ''' 1–53 and durations 1–366, so a blank box, read as 0, fails. A logged exception also returns
    ''' False.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Dim blnValid As Boolean
        Dim ctlElement As Control
        Dim txtBox As TextBox
        Dim vData As Integer

        Try

            ' Only direct children of grpForecast are visited. Text boxes inside a nested
            ' container in the group are not checked.
            For Each ctlElement In grpForecast.Controls
                If TypeOf ctlElement Is TextBox Then
                    txtBox = ctlElement
                Else
                    Continue For
                End If
                If Not txtBox.Visible Then Continue For
                ' Example: an empty txtPlantStart gives 0, fails the 1–53 test, shows MSG_0011 and
                ' stops validation with focus on that box.
                vData = NullToZero(txtBox.Text, 0)
                Dim elementType As String = txtBox.Name.ToString
                'Validate the percentage fields
                Select Case elementType
                    Case "txtPlantStart", "txtPlantEnd"
                        If vData >= 1 And vData <= 53 Then
                            'Continue processing
                        Else
                            MsgBox(myCaptions.ReadCaption("MSG_0011"), MsgBoxStyle.Exclamation, MyApp)
                            blnValid = False
                            txtBox.Focus()
                            Exit Function
                        End If
                    Case "txtCropDuration", "txtPlantDuration", "txtHarvestDuration"
                        If vData >= 1 And vData <= 366 Then
                            'Continue processing
                        Else
                            MsgBox(myCaptions.ReadCaption("MSG_0012"), MsgBoxStyle.Exclamation, MyApp)
                            blnValid = False
                            txtBox.Focus()
                            Exit Function
                        End If
                    Case "txtHarvestPer", "txtWastePer"
                        If vData >= 0 And vData <= 100 Then
                            'Continue processing
                        Else
                            MsgBox(myCaptions.ReadCaption("MSG_0013"), MsgBoxStyle.Exclamation, MyApp)
                            blnValid = False
                            txtBox.Focus()
                            Exit Function
                        End If
                    Case Else
                        If txtBox.Text <> "" Then
                            If Not IsNumeric(txtBox.Text) Then
                                MsgBox(myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Exclamation, MyApp)
                                blnValid = False
                                txtBox.Focus()
                                Exit Function
                            End If
                        End If
                End Select
            Next ctlElement
            blnValid = True

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplyConfig ValidateData", eErrorLevel.Normal, "", False)
        End Try

        Return blnValid

    End Function

    ''' <summary>
    ''' Fires on a unit change or on edits to the yield-per-unit or harvest percent boxes. It only
    ''' changes txtYieldPerHa when yield per unit is positive and a unit is selected.
    ''' </summary>
    Private Sub UpdateTotalYield(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboYieldUnit.SelectedIndexChanged, txtYieldPerUnit.TextChanged, txtHarvestPer.TextChanged
        Dim intYieldPerUnit As Single = NullToZero(txtYieldPerUnit.Text, 0)
        Dim intHarvestPer As Single = NullToZero(txtHarvestPer.Text, 0)
        Dim cboItem As FlatComboBoxItem

        'If data has been entered for the stock code edit the total yield
        If intHarvestPer > 0 Then
            intHarvestPer = intHarvestPer / 100
        End If
        If intYieldPerUnit > 0 And cboYieldUnit.SelectedIndex <> -1 Then
            cboItem = CType(cboYieldUnit.SelectedItem, FlatComboBoxItem)
            ' With unit ID 9, yield per unit is copied as the per-hectare yield at one decimal,
            ' e.g. 12.34 becomes "12.3". The other listed IDs leave txtYieldPerHa as it is.
            Select Case cboItem.ID
                Case 9
                    txtYieldPerHa.Text = FormatNumber(intYieldPerUnit, 1)
                Case 10
                Case 11
                Case 23
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Lists only regions that already have PM_SupplySetup rows for the chosen stock code, so a
    ''' copy source always has setup data. The list is cleared first so no region from a previous
    ''' stock code stays selectable.
    ''' </summary>
    Private Sub cboCopyStockCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCopyStockCode.SelectedIndexChanged
        Dim cboItem As FlatComboBoxItem

        'Fill the region combo with the regions for the selected stock code
        ClearCombo(cboCopyRegion, True)
        If cboCopyStockCode.SelectedIndex <> -1 Then
            Try
                Dim strSQL As String
                Hourglass(True)
                cboItem = cboCopyStockCode.SelectedItem
                strSQL = "SELECT DISTINCT PM_Region.RegionID, PM_Region.RegionName FROM PM_SupplySetup INNER JOIN PM_Region ON PM_SupplySetup.RegionID = PM_Region.RegionID WHERE (PM_SupplySetup.StockCodeID = " & cboItem.ID & ") ORDER BY PM_Region.RegionName"
                FillComboSQL(cboCopyRegion, strSQL, False, 0)
            Catch oExcept As SqlException
                ErrLog.WriteToErrLog(oExcept, "frmSupplyConfig cboCopyStockCode_SelectedIndexChanged SqlException", eErrorLevel.Normal, "", False)
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmSupplyConfig cboCopyStockCode_SelectedIndexChanged", eErrorLevel.Normal, "", False)
            Finally
                Hourglass(False)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' pMode 0 writes the typed values, 1 copies from the chosen region and stock code, and 2
    ''' copies from demand. All modes first mark week rows and add missing setup rows. It returns
    ''' True only after every step succeeds; on an exception it logs and returns the default False.
    ''' Callers must have run GetSelectedData so TEMP_Selected holds this user's stock codes.
    ''' </summary>
    Private Function SaveData(ByVal pMode As Integer) As Boolean
        'Save the supply forecast
        Dim sSql As String
        Dim oCmd As SqlCommand
        Dim sUnitID As String
        Dim cboItem As FlatComboBoxItem
        Dim copyRegionID As Long
        Dim copyStockCodeID As Long

        'Disable the form
        Hourglass(True)

        Try
            'Update the TEMP_WeekNos table
            FillTempWeekNo()
            If pMode = 0 Then
                ' Mode 0 marks the inclusive plant week range, e.g. start 10 and end 14 mark weeks
                ' 10 to 14. If start is after end nothing is marked, and the mode 0 update touches
                ' no rows. ValidateData has already ensured both boxes hold 1–53, so CInt gets a
                ' number.
                sSql = "UPDATE TEMP_WeekNos SET Selected = 1 WHERE (UserID = " & gUserID & ") AND (WeekNo >= " & CInt(txtPlantStart.Text) & " AND WeekNo <= " & CInt(txtPlantEnd.Text) & ")"
            Else
                ' Copy modes mark every week row of this user.
                sSql = "UPDATE TEMP_WeekNos SET Selected = 1 WHERE (UserID = " & gUserID & ")"
            End If
            oCmd = New SqlCommand(sSql, PMdb.cnn)
            oCmd.ExecuteNonQuery()

            'Add any missing supply setup rows for the selection
            sSql = "INSERT INTO PM_SupplySetup (RegionID, StockCodeID, DrillWeek) SELECT TEMP_SelectedNodes.SelectedID AS RegionID, TEMP_Selected.SelectedID AS StockCodeID, TEMP_WeekNos.WeekNo FROM TEMP_SelectedNodes INNER JOIN TEMP_Selected ON TEMP_SelectedNodes.UserID = TEMP_Selected.UserID INNER JOIN TEMP_WeekNos ON TEMP_SelectedNodes.UserID = TEMP_WeekNos.UserID WHERE (TEMP_Selected.UserID = @UserID) AND (TEMP_WeekNos.UserID = @UserID) AND ((SELECT COUNT(*) FROM PM_SupplySetup WHERE (RegionID = TEMP_SelectedNodes.SelectedID) AND (StockCodeID = TEMP_Selected.SelectedID)) = 0)"
            oCmd = New SqlCommand(sSql, PMdb.cnn)
            oCmd.Parameters.AddWithValue("@UserID", gUserID)
            oCmd.ExecuteNonQuery()

            'Perform the mode specific action
            Select Case pMode
                Case 0
                    If cboYieldUnit.SelectedIndex <> -1 Then
                        cboItem = cboYieldUnit.SelectedItem
                        sUnitID = cboItem.ID
                    Else
                        sUnitID = "NULL"
                    End If
                    'Then update the harvest data
                    sSql = "UPDATE PM_SupplySetup SET CropDuration = @CropDuration, PlantDensity = @PlantDensity, HarvestPer = @HarvestPer, DefaultYield = @DefaultYield, YieldPerUnit = @YieldPerUnit, UnitID = @UnitID, WastePer = @WastePer, HarvestDuration = @HarvestDuration, Updated = GETDATE() WHERE (StockCodeID IN (SELECT SelectedID FROM TEMP_Selected WHERE (UserID = @UserID))) AND (RegionID IN (SELECT SelectedID FROM TEMP_SelectedNodes WHERE (UserID = @UserID))) AND (DrillWeek IN (SELECT WeekNo FROM TEMP_WeekNos WHERE (Selected = 1) AND (UserID = @UserID)))"
                    oCmd = New SqlCommand(sSql, PMdb.cnn)
                    With oCmd
                        .Parameters.AddWithValue("@CropDuration", NullToZero(txtCropDuration.Text, 0))
                        .Parameters.AddWithValue("PlantDensity", NullToZero(txtPlantDensity.Text, 0))
                        .Parameters.AddWithValue("@HarvestPer", NullToZero(txtHarvestPer.Text, 0))
                        .Parameters.AddWithValue("@DefaultYield", NullToZero(txtYieldPerHa.Text, 0))
                        .Parameters.AddWithValue("@YieldPerUnit", NullToZero(txtYieldPerUnit.Text, 0))
                        .Parameters.AddWithValue("@UnitID", sUnitID)
                        .Parameters.AddWithValue("@WastePer", NullToZero(txtWastePer.Text, 0))
                        .Parameters.AddWithValue("@HarvestDuration", NullToZero(txtHarvestDuration.Text, 0))
                        .Parameters.AddWithValue("@UserID", gUserID)
                        .ExecuteNonQuery()
                    End With
                Case 1
                    ' btnCopy has already checked that both copy combos have a selection, so
                    ' SelectedItem is not Nothing here.
                    cboItem = cboCopyRegion.SelectedItem
                    copyRegionID = cboItem.ID
                    cboItem = cboCopyStockCode.SelectedItem
                    copyStockCodeID = cboItem.ID
                    oCmd = New SqlCommand
                    With oCmd
                        .Connection = PMdb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "UP_SupplySetupCopy"
                        .Parameters.AddWithValue("@CopyRegionID", copyRegionID)
                        .Parameters.AddWithValue("@CopyStockCodeID", copyStockCodeID)
                        .Parameters.AddWithValue("@UserID", gUserID)
                        .ExecuteNonQuery()
                    End With
                Case 2
                    'Update the TEMP_Demand table
                    oCmd = New SqlCommand
                    With oCmd
                        .Connection = PMdb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "APP_TEMP_DemandGC"
                        .Parameters.AddWithValue("@UserID", gUserID)
                        .Parameters.AddWithValue("@DateFrom", DateSerial(System.DateTime.Today.Year, 1, 1))
                        .Parameters.AddWithValue("@DateTo", DateSerial(System.DateTime.Today.Year, 12, 31))
                        .ExecuteNonQuery()
                    End With
                    'Then update the harvest data
                    oCmd = New SqlCommand
                    With oCmd
                        .Connection = PMdb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "UP_SupplySetupCopyDemand"
                        .Parameters.AddWithValue("@UserID", gUserID)
                        .ExecuteNonQuery()
                    End With
            End Select

            'Display the success message
            SaveData = True
            MessageBox.Show(myCaptions.ReadCaption("MSG_0019"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch oExcept As SqlException
            ErrLog.WriteToErrLog(oExcept, "frmSupplyConfig btnSave_Click SqlException", eErrorLevel.Critical, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplyConfig btnSave_Click", eErrorLevel.High, "", False)
        End Try

        ' Both Catch blocks swallow the exception, so the hourglass is always reset here.
        Hourglass(False)

    End Function

#End Region

#Region " Tab 2 - edit forecast "

    ''' <summary>
    ''' Runs when either combo changes and when the edit tab is shown. The grid is cleared first, so
    ''' it stays empty until both a stock code and a region are chosen. Week rows are added for the
    ''' pair only when it has none. QRY_SupplySetup's result columns then become the grid columns,
    ''' keyed by field name.
    ''' </summary>
    Private Sub FillSupplyGrid(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSelectStockCode.SelectedIndexChanged, cboSelectRegion.SelectedIndexChanged
        'Clear the grid
        flexSupplyEdit.Rows.Count = 0

        If cboSelectStockCode.SelectedIndex = -1 Then Exit Sub
        If cboSelectRegion.SelectedIndex = -1 Then Exit Sub

        Dim sdrStockcodes As SqlDataReader = Nothing
        Dim sSql As String
        Dim cmdSupply As SqlCommand
        Dim cboItem As FlatComboBoxItem
        Dim regionID As Long
        Dim stockCodeID As Long

        Try

            Hourglass(True)

            'Fill the unit combo
            Dim listUnits As ListDictionary = PMdb.FillGridCombo("SELECT UnitID, UnitName FROM APP_Unit WHERE (UnitType = 4)", 0)

            'Open the drillweek recordset for the requested region and stock code
            cboItem = cboSelectRegion.SelectedItem : regionID = cboItem.ID
            cboItem = cboSelectStockCode.SelectedItem : stockCodeID = cboItem.ID
            'Add the weeks if they don't already exist, by inserting rows into PM_SupplySetup
            FillTempWeekNo()
            ' Same rule as in SaveData: week rows are inserted only when the pair has no setup
            ' rows at all.
            sSql = "INSERT INTO PM_SupplySetup (DrillWeek, RegionID, StockCodeID) SELECT WeekNo, " & regionID & " AS RegionID, " & stockCodeID & " AS StockCodeID FROM TEMP_WeekNos WHERE (UserID = " & gUserID & ") AND ((SELECT COUNT(*) FROM PM_SupplySetup WHERE (RegionID = " & regionID & ") AND (StockCodeID = " & stockCodeID & ")) = 0)"
            cmdSupply = New SqlCommand(sSql, PMdb.cnn)
            cmdSupply.ExecuteNonQuery()
            'Return the supply setup data
            cmdSupply = New SqlCommand
            With cmdSupply
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_SupplySetup"
                .Parameters.AddWithValue("@StockCodeID", stockCodeID)
                .Parameters.AddWithValue("@RegionID", regionID)
                .ExecuteNonQuery()
            End With
            sdrStockcodes = cmdSupply.ExecuteReader()


            'Fill the grid
            With flexSupplyEdit
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = sdrStockcodes.FieldCount
                ' The first two columns are fixed, which matches the Col > 1 checks in the key and
                ' clear-row handlers. Column 0 is read as the SupplySetupID by UpdateSupplyGrid
                ' and AfterSelChange.
                .Cols.Fixed = 2

                'Add the field captions to the header 
                Dim r As Row = .Rows.Add()
                Dim i As Integer
                For i = 0 To sdrStockcodes.FieldCount - 1
                    r(i) = myCaptions.ReadDBCaption(sdrStockcodes.GetName(i))

                    .Cols(i).Caption = r(i)
                    ' Naming columns after the result fields lets later code address cells by
                    ' name, such as HarvestDuration and UnitID.
                    .Cols(i).Name = sdrStockcodes.GetName(i)

                    'Set visibility and data types
                    Select Case .Cols(i).Name
                        Case "SupplySetupID"
                            .Cols(i).Visible = False
                        Case "CropDuration", "PlantDensity", "HarvestPer", "HarvestDuration", "WastePer"
                            .Cols(i).DataType = GetType(Integer)
                        Case "YieldPerUnit", "DefaultYield"
                            .Cols(i).DataType = GetType(Single)
                        Case "UnitID"
                            .Cols(i).DataMap = listUnits
                    End Select
                Next
                .Rows.Fixed = 1

                If sdrStockcodes.HasRows Then
                    ' Add the supply data to the grid
                    While sdrStockcodes.Read
                        r = .Rows.Add()
                        For i = 0 To sdrStockcodes.FieldCount - 1
                            r(i) = sdrStockcodes(i)
                        Next i
                    End While
                End If

                .AutoSizeCols(0, .Cols.Count - 1, 2)

            End With
            sdrStockcodes.Close()

        Catch oExcept As SqlException
            ErrLog.WriteToErrLog(oExcept, "frmSupplyConfig FillSupplyGrid SqlException", eErrorLevel.Normal, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplyConfig FillSupplyGrid SqlException", eErrorLevel.Normal, "", False)
        Finally
            ' Redraw is restored in Finally, so a failed load does not leave the grid frozen.
            If Not sdrStockcodes Is Nothing Then
                If Not sdrStockcodes.IsClosed Then sdrStockcodes.Close()
            End If
            flexSupplyEdit.Redraw = True
            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Writes one edited cell back to the PM_SupplySetup row whose SupplySetupID is in column 0.
    ''' When HarvestPer, YieldPerUnit or UnitID changed, DefaultYield goes into the same update. For
    ''' unit 9 it is first recomputed from YieldPerUnit; e.g. 8.27 gives "8.3". For any other
    ''' positive unit the current grid value is written unchanged.
    ''' </summary>
    Private Sub UpdateSupplyGrid(ByVal updateRow As Integer, ByVal updateCol As Integer)
        '------------
        'Update the forecast data for the edited cell
        '------------
        Dim p As Row = flexSupplyEdit.Rows(updateRow)
        Dim tblPrice As New clsColumnList("PM_SupplySetup")
        Hourglass(True)
        Dim sSQL As String
        Dim oCmd As SqlCommand
        Dim fromYield As Single
        Dim forHarvest As Single
        Dim currUnit As Long

        'Recalc the total yield if required
        Select Case flexSupplyEdit.Cols(updateCol).Name
            Case "HarvestPer", "YieldPerUnit", "UnitID"
                Try
                    fromYield = NullToZero(p("YieldPerUnit"), 0)
                    forHarvest = NullToZero(p("HarvestPer"), 0)
                    If forHarvest > 0 Then
                        forHarvest = forHarvest / 100
                    End If
                    currUnit = NullToZero(p("UnitID"), 0)
                    If fromYield > 0 And currUnit > 0 Then
                        Select Case currUnit
                            Case 9
                                p("DefaultYield") = FormatNumber(fromYield, 1)
                            Case 10
                            Case 11
                            Case 23
                        End Select
                        tblPrice.AddFieldValue("DefaultYield", p("DefaultYield"), False)
                    End If
                Catch ex As Exception
                    ErrLog.WriteToErrLog(ex, "frmSupplyConfig UpdateSupplyGrid", eErrorLevel.Normal, "", False)
                End Try
        End Select

        'It's an existing record so update it 
        Try
            ' The edited column is resized so the new value fits.
            flexSupplyEdit.AutoSizeCol(updateCol, 2)

            ' The edited column's value is added after any DefaultYield value, and the row key
            ' comes from column 0.
            tblPrice.AddFieldValue(flexSupplyEdit.Cols(updateCol).Name, p(updateCol), False)
            sSQL = tblPrice.BuildUpdateCommand("SupplySetupID = " & p(0), True)
            oCmd = New SqlCommand(sSQL, PMdb.cnn)
            oCmd.ExecuteNonQuery()

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplyConfig UpdateSupplyGrid", eErrorLevel.Critical, "", False)
        End Try

        Hourglass(False)

    End Sub

    ''' <summary>
    ''' Tab index 1 is the edit tab. It reloads each time it is shown, so rows saved on the first
    ''' tab appear.
    ''' </summary>
    Private Sub tbcDemand_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbcDemand.SelectedIndexChanged
        Select Case tbcDemand.SelectedIndex
            Case 1 ' Edit tab
                FillSupplyGrid(sender, e)
        End Select
    End Sub

    ''' <summary>
    ''' Loads the selected setup row's harvest rows, skipping any with RecordStatus of 201 or more.
    ''' On the header row it exits before HarvestSupplySetupID is changed, so the earlier ID stays.
    ''' The copy buttons also call it directly to reload after their procedures run.
    ''' </summary>
    Private Sub flexSupplyEdit_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles flexSupplyEdit.AfterSelChange
        '---------------------
        'Fill the harvest grid with the harvest data if selected
        '---------------------
        Dim sdrSupply As SqlDataReader = Nothing

        Try
            With flexSupplyEdit
                If .Row <= 0 Then Exit Sub
                HarvestSupplySetupID = NullToZero(.GetData(.Row, 0), 0)
                If HarvestSupplySetupID = 0 Then Exit Sub
            End With

            'Check the harvest duration to see if we should fill the multiple harvest controls
            Dim intHarvestDuration As Integer = NullToZero(flexSupplyEdit.GetData(flexSupplyEdit.Row, "HarvestDuration"), 0)

            'Show the harvest information
            Hourglass(True)
            Dim sSQL As String = "SELECT SupplyHarvestID, DayFrom, DayTo, HarvestPer FROM PM_SupplySetupHarvest WHERE (SupplySetupID = @SupplySetupID) AND (RecordStatus < 201) ORDER BY DayFrom, DayTo"
            Dim oCmd As New SqlCommand(sSQL, PMdb.cnn)
            oCmd.Parameters.AddWithValue("@SupplySetupID", HarvestSupplySetupID)
            sdrSupply = oCmd.ExecuteReader
            With flexHarvest
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = sdrSupply.FieldCount
                'Add the field captions to the header 
                Dim r As Row = .Rows.Add()
                Dim i As Integer
                For i = 0 To sdrSupply.FieldCount - 1
                    r(i) = myCaptions.ReadDBCaption(sdrSupply.GetName(i))

                    .Cols(i).Caption = r(i)
                    .Cols(i).Name = sdrSupply.GetName(i)
                    'Set visibility and data types
                    Select Case .Cols(i).Name
                        Case "SupplyHarvestID"
                            .Cols(i).Visible = False
                        Case "DayFrom", "DayTo" 'Integer fields for the day range
                            .Cols(i).DataType = GetType(Integer)
                        Case "HarvestPer"
                            .Cols(i).DataType = GetType(Single)
                            ' The header cell of HarvestPer is overwritten with caption 199 after
                            ' the column caption was set from the database caption.
                            r(i) = myCaptions.ReadCaption(199)
                    End Select
                Next
                .Rows.Fixed = 1

                If sdrSupply.HasRows Then
                    ' Add the harvest data to the grid
                    While sdrSupply.Read
                        r = .Rows.Add()
                        For i = 0 To sdrSupply.FieldCount - 1
                            r(i) = sdrSupply(i)
                        Next
                    End While
                End If
                'Add a new row
                If blnScreenAdd Then
                    .Rows.Add()
                End If
                .AutoSizeCols()
                .Redraw = True
            End With
            ' Example: duration 0 with only the header and the blank row (2 rows) collapses the
            ' panel. Duration 0 with one saved row plus a blank row (3 rows) keeps it open.
            If intHarvestDuration = 0 And flexHarvest.Rows.Count <= 2 Then
                splForecast.Panel2Collapsed = True
            Else
                splForecast.Panel2Collapsed = False
            End If

        Catch oExcept As SqlException
            ErrLog.WriteToErrLog(oExcept, "frmSupplyConfig flexSupplyEdit_AfterSelChange SqlException", eErrorLevel.Normal, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplyConfig flexSupplyEdit_AfterSelChange", eErrorLevel.Normal, "", False)
        Finally
            If Not sdrSupply Is Nothing Then
                If Not sdrSupply.IsClosed Then sdrSupply.Close()
            End If
            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Ctrl+Alt+F copies the current cell down the column, from the current row to the last, and
    ''' saves each row. Example: row 3 of a 10-row grid fills rows 3 to 9 with seven separate
    ''' updates. Delete clears the current cell and saves it. Only data columns (index 2 and up) are
    ''' affected, and each action checks its permission first.
    ''' </summary>
    Private Sub flexSupplyEdit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexSupplyEdit.KeyUp
        Dim r As Row
        Dim thisRow As Row
        'Paste all
        If e.Control And e.Alt And e.KeyValue = Keys.F Then
            If Not HasPermission(ePermissionType.AllowAdd, True) Then Exit Sub
            With flexSupplyEdit
                If .Row > 0 Then
                    r = .Rows(.Row)
                    If .Col > 1 Then
                        For i As Integer = .Row To .Rows.Count - 1
                            .Item(i, .Col) = r(.Col)
                            UpdateSupplyGrid(i, .Col)
                        Next i
                    End If
                End If
            End With
            'Delete a cell 
        ElseIf e.KeyValue = Keys.Delete Then
            If Not HasPermission(ePermissionType.AllowDelete, True) Then Exit Sub
            With flexSupplyEdit
                If .Row > 0 Then
                    thisRow = .Rows(.Row)
                    If .Col > 1 Then
                        thisRow(.Col) = Nothing
                        UpdateSupplyGrid(thisRow.Index, .Col)
                    End If
                End If
            End With
        End If

    End Sub

    ''' <summary>
    ''' Each committed edit is saved at once; this tab has no separate save step.
    ''' </summary>
    Private Sub flexSupplyEdit_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexSupplyEdit.AfterEdit
        UpdateSupplyGrid(e.Row, e.Col)
    End Sub

    ''' <summary>
    ''' Blanks every visible data column of the current row and saves each column with its own
    ''' update. Hidden columns such as SupplySetupID keep their values, so the row can still be
    ''' found.
    ''' </summary>
    Private Sub btnClearRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearRow.Click
        Dim thisRow As Row
        With flexSupplyEdit
            If .Row > 0 Then
                thisRow = .Rows(.Row)
                For i As Integer = 2 To .Cols.Count - 1
                    If .Cols(i).Visible Then
                        thisRow(i) = Nothing
                        UpdateSupplyGrid(thisRow.Index, i)
                    End If
                Next i
            End If
        End With
    End Sub

#End Region

    ''' <summary>
    ''' Both copy combos are checked before GetSelectedData because SaveData mode 1 reads their
    ''' selected items directly.
    ''' </summary>
    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        If cboCopyStockCode.SelectedIndex = -1 Then
            MessageBox.Show(myCaptions.ReadCaption("MSG_0015"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cboCopyStockCode.Focus() : Exit Sub
        End If
        If cboCopyRegion.SelectedIndex = -1 Then
            MessageBox.Show(myCaptions.ReadCaption("MSG_0016"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cboCopyRegion.Focus() : Exit Sub
        End If
        If GetSelectedData() Then
            If MessageBox.Show(myCaptions.ReadCaption("MSG_0017"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                SaveData(1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Demand copy reads no combo, so only the stored selection and a confirmation are needed.
    ''' </summary>
    Private Sub btnCopyDemand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyDemand.Click
        If GetSelectedData() Then
            If MessageBox.Show(myCaptions.ReadCaption("MSG_0017"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                SaveData(2)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Nothing is saved until both DayFrom and DayTo are non-zero. Example: typing DayFrom 1 saves
    ''' nothing; DayTo 7 then inserts a row with both days; HarvestPer 50 next updates that row
    ''' because it now has a key. Updates need edit permission and inserts need add permission.
    ''' </summary>
    Private Sub flexHarvest_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexHarvest.AfterEdit
        'Insert or update a record in the PM_SupplySetupHarvest table
        Try
            With flexHarvest
                .AutoSizeCol(e.Col, 2)
                'Check we have enough data to save to the table
                If NullToZero(.Item(e.Row, "DayFrom"), 0) = 0 Or NullToZero(.Item(e.Row, "DayTo"), 0) = 0 Then Exit Sub

                'Insert or update a record in the PM_SupplySetupHarvest table
                Dim tblHarvest As New clsColumnList("PM_SupplySetupHarvest")
                If NullToZero(.Item(e.Row, "SupplyHarvestID"), 0) > 0 Then
                    If Not HasPermission(ePermissionType.AllowEdit, True) Then Exit Sub
                    'Its an update
                    For i As Integer = 1 To .Cols.Count - 1
                        If .Cols(i).Visible Then
                            If i = e.Col Then
                                tblHarvest.AddFieldValue(.Cols(e.Col).Name, .Item(e.Row, e.Col), False)
                            ElseIf Not .Item(e.Row, i) Is Nothing Then
                                tblHarvest.AddFieldValue(.Cols(i).Name, .Item(e.Row, i), False)
                            End If
                        End If
                    Next
                    tblHarvest.ExecuteUpdate(PMdb.cnn, "SupplyHarvestID = " & .Item(e.Row, "SupplyHarvestID"), True)
                Else
                    If Not HasPermission(ePermissionType.AllowAdd, True) Then Exit Sub
                    'Its an insert
                    tblHarvest.AddFieldValue("SupplySetupID", HarvestSupplySetupID, False)
                    tblHarvest.AddFieldValue("DayFrom", .Item(e.Row, "DayFrom"), False)
                    tblHarvest.AddFieldValue("DayTo", .Item(e.Row, "DayTo"), False)
                    ' The edited column is added only when it lies to the right of DayTo, because
                    ' both days are already added above.
                    If e.Col > .Cols.Item("DayTo").Index Then
                        tblHarvest.AddFieldValue(.Cols(e.Col).Name, .Item(e.Row, e.Col), False)
                    End If
                    ' The new key is stored in the hidden ID cell so later edits of this row take
                    ' the update path. A fresh blank row is then added for the next entry.
                    .Item(e.Row, "SupplyHarvestID") = tblHarvest.ExecuteAppend(PMdb.cnn, "SupplyHarvestID")
                    .Rows.Add()
                End If
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplyConfig flexHarvest_AfterEdit", eErrorLevel.Critical, "", False)
        End Try
    End Sub

    Private Sub grpeHarvest_ExpandedStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grpeHarvest.ExpandedStateChanged
        If grpeHarvest.Expanded Then
            ' Expanded, panel 2 gets 250 pixels plus the group and splitter widths, and the
            ' splitter can move. Example: a 1000-wide split with group width 30 and splitter width
            ' 4 gives a distance of 716. Collapsed, panel 2 is just the group width and the
            ' splitter is fixed.
            Dim intSpace As Integer = 250 + grpeHarvest.Width + splForecast.SplitterWidth
            splForecast.SplitterDistance = splForecast.Width - intSpace

            splForecast.IsSplitterFixed = False
        Else
            splForecast.SplitterDistance = splForecast.Width - grpeHarvest.Width
            splForecast.IsSplitterFixed = True
        End If
    End Sub

    ''' <summary>
    ''' Runs APP_CopySupplySetupHarvest with CopyToAll 0 for the selected setup row. A missing
    ''' DrillWeek reads as 0 and also stops it.
    ''' </summary>
    Private Sub btnCopyPreviousHarvest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyPreviousHarvest.Click
        'Copy the harvest info for the previous week.
        Try
            If HarvestSupplySetupID = 0 Then Exit Sub
            'Check we're not the first week
            If NullToZero(PMdb.DLookup("DrillWeek", "PM_SupplySetup", "SupplySetupID=" & HarvestSupplySetupID), 0) <= 1 Then Exit Sub

            Dim oCmd As New SqlCommand
            With oCmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "APP_CopySupplySetupHarvest"
                .Parameters.AddWithValue("@SupplySetupID", HarvestSupplySetupID)
                .Parameters.AddWithValue("@CopyToAll", 0)
                .ExecuteNonQuery()
            End With

            ' The reload reads the current edit-grid row again, not the stored ID, so the harvest
            ' grid shows the row that is selected now.
            flexSupplyEdit_AfterSelChange(sender, Nothing)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplyConfig btnCopyPreviousHarvest_Click", eErrorLevel.High, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Only rows with a saved SupplyHarvestID in column 0 can be deleted. The confirmation defaults
    ''' to No. The row is marked with RecordStatus 201, which the load query filters out, and
    ''' removed from the grid without a reload.
    ''' </summary>
    Private Sub flexHarvest_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexHarvest.KeyUp
        'Delete a row
        If e.KeyCode = Keys.Delete Then
            With flexHarvest
                If .Row > 0 And NullToZero(.Item(.Row, 0), 0) > 0 Then
                    If Not HasPermission(ePermissionType.AllowDelete, True) Then Exit Sub

                    If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        Dim oColumns As New clsColumnList("PM_SupplySetupHarvest")
                        oColumns.AddFieldValue("RecordStatus", 201, False)
                        oColumns.ExecuteUpdate(PMdb.cnn, "SupplyHarvestID = " & .Item(.Row, 0), True)
                        .RemoveItem(.Row)
                    End If
                End If
            End With

        End If
    End Sub

    ''' <summary>
    ''' Same checks as the previous-week copy, plus a confirmation. CopyToAll 1 is passed, and the
    ''' harvest grid is reloaded afterwards.
    ''' </summary>
    Private Sub btnCopyToAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyToAll.Click
        'Copy the harvest info for all weeks
        Try
            If HarvestSupplySetupID = 0 Then Exit Sub
            'Check we're not the first week
            If NullToZero(PMdb.DLookup("DrillWeek", "PM_SupplySetup", "SupplySetupID=" & HarvestSupplySetupID), 0) <= 1 Then Exit Sub

            If MessageBox.Show(myCaptions.ReadCaption("MSG_0017"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                Dim oCmd As New SqlCommand
                With oCmd
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "APP_CopySupplySetupHarvest"
                    .Parameters.AddWithValue("@SupplySetupID", HarvestSupplySetupID)
                    .Parameters.AddWithValue("@CopyToAll", 1)
                    .ExecuteNonQuery()
                End With
                flexSupplyEdit_AfterSelChange(sender, Nothing)
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplyConfig btnCopyToAll_Click", eErrorLevel.High, "", False)
        End Try
    End Sub
End Class

' Lets a user set default demand-forecast values per region, stock code and harvest week, and edit
' the stored PM_DemandSetup rows in a grid. On the first tab, the crop-type radio buttons fill the
' stock-code checklist and the region tree gathers target regions. Save or Copy runs
' GetSelectedData to stage the checked stock codes in TEMP_Selected; SaveData then inserts any
' missing setup rows and updates them, either from the form fields or from an existing source
' pair. On the edit tab, choosing a stock code and region runs FillDemandGrid. Every cell edit,
' fill-down, delete or row clear goes through UpdateDemandGrid, which writes that column back by
' DemandSetupID. The yield-per-hectare formula exists twice, in UpdateTotalYield for the form and
' in UpdateDemandGrid for grid rows, so the two copies must be changed together.
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemClasses
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.UserGlobals
Imports System.Data.SqlClient
Imports RentaRio

''' <summary>
''' The form declares no fields of its own. Its working state lives in its controls and in the
''' staging tables TEMP_Selected, TEMP_SelectedNodes and TEMP_WeekNos, which are keyed by gUserID
''' and shared with the database through PMdb.cnn.
''' </summary>
Public Class frmDemandConfig

    ''' <summary>
    ''' Order matters here. InitialiseModule runs before the save, copy and clear buttons read
    ''' blnScreenEdit and blnScreenDelete. FillUnitCombo must fill cboYieldUnit before a crop radio
    ''' button runs FillStockCodeList, because that method picks a yield unit by index position.
    ''' </summary>
    Private Sub frmDemandConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Initialise Module variables
            InitialiseModule()

            ' Fill the master region tree
            BuildRegionTreeView()

            ' Fill the yield unit combo
            FillUnitCombo()

            ' Fill the edit combos
            FillEditCombos()

            ' Format the flexgrid
            GridFunctions.FormatGrid(flexDemandEdit, blnScreenEdit, False, True)

            ' Enable or disable the save button if need to
            btnSave.Enabled = blnScreenEdit

            ' Enable or disable the copy button if need to
            btnCopy.Enabled = blnScreenEdit

            ' Enable or disable the clear row button if need to
            btnClearRow.Enabled = blnScreenDelete

        Catch ex As Exception
            ' Any failure is logged and the form still opens, showing whatever lists were filled
            ' before the exception.
            ErrLog.WriteToErrLog(ex, "frmDemandConfig_Load", eErrorLevel.High, "", False)
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Close this screen
        Me.Close()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires whenever the checked state changes. That includes the moment this
    ''' button is cleared because the drilled-crop button was chosen, and the handler does not test
    ''' Checked.
    ''' </summary>
    Private Sub radPlantedCrop_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radPlantedCrop.CheckedChanged
        ' Build list of planted stockcodes
        FillStockCodeList(True)
    End Sub

    ''' <summary>
    ''' Reloads lstStockCodes and cboCopyStockCode with stock codes of type 1 that match the crop
    ''' type. It then switches the form between the planted-field set and the drilled-field set and
    ''' selects a default yield unit for that crop type.
    ''' </summary>
    Private Sub FillStockCodeList(ByVal blnTransplanted As Boolean)

        Dim myData As SqlDataReader = Nothing
        Dim SQLStr As String
        Dim cmdTmp As SqlCommand
        Dim lvwItem As ListViewItemID
        Dim cboItem As FlatComboBoxItem

        Try

            ' Show the hourglass cursor
            Hourglass(True)

            ' Set Query
            If blnTransplanted Then
                ' The two queries differ only in the Transplanted flag, 1 for planted and 0 for
                ' drilled. Both are ordered by DisplayText, so the checklist and the copy combo
                ' list the codes in the same order.
                SQLStr = "SELECT StockCodeID, DisplayText FROM VW_StockCode WHERE (StockTypeID = 1 AND Transplanted = 1) ORDER BY DisplayText"
            Else
                SQLStr = "SELECT StockCodeID, DisplayText FROM VW_StockCode WHERE (StockTypeID = 1 AND Transplanted = 0) ORDER BY DisplayText"
            End If

            ' Set the command
            cmdTmp = New SqlClient.SqlCommand(SQLStr, PMdb.cnn)

            ' Execute Query
            myData = cmdTmp.ExecuteReader

            ' Clear copy combos
            cboCopyStockCode.SelectedIndex = -1
            ' cboCopyRegion depends on the copy stock code. It is cleared together with the
            ' stock-code combo so that it never shows regions for a code that is no longer listed.
            cboCopyStockCode.Items.Clear()
            cboCopyRegion.SelectedIndex = -1
            cboCopyRegion.Items.Clear()

            ' Set the stockcode combo
            With lstStockCodes

                ' Clear list
                .Items.Clear()
                ' On an empty result the checklist stays cleared and BeginUpdate is never called,
                ' so EndUpdate is only called when there were rows.
                If myData.HasRows Then

                    ' Begin update
                    .BeginUpdate()

                    Do While myData.Read()

                        ' Create a new listviewitemID
                        lvwItem = New ListViewItemID()

                        ' Set the listviewitem text
                        lvwItem.Text = CStr(myData("DisplayText"))

                        ' Set the listviewitem ID
                        lvwItem.ID = CInt(myData("StockCodeID"))

                        ' Add this item to the listbox
                        .Items.Add(lvwItem, False)

                        ' Set the copy stockcode combo
                        cboItem = New FlatComboBoxItem(lvwItem.Text, "", "", "", lvwItem.ID)
                        ' The copy combo item carries the same stock-code ID as the checklist
                        ' item. Copy can therefore use any code of the current crop type as its
                        ' source, and cboCopyStockCode_SelectedIndexChanged queries by that ID.
                        cboCopyStockCode.Items.Add(cboItem)

                    Loop
                    .EndUpdate()
                End If

            End With

        Catch SQLex As SqlException
            ErrLog.WriteToErrLog(SQLex, "frmDemandConfig FillStockCodeList SqlException", eErrorLevel.High, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDemandConfig FillStockCodeList", eErrorLevel.High, "", False)
        Finally
            ' The reader runs on the shared connection PMdb.cnn. It is closed here on every path
            ' so the next command on that connection can run.
            If Not myData Is Nothing Then
                If Not myData.IsClosed Then myData.Close()
            End If
            ' Restore the cursor
            Hourglass(False)
        End Try

        ' Show / hide fields as required
        lblPlantDuration.Visible = blnTransplanted
        txtPlantDuration.Visible = blnTransplanted
        lblPlantDensity.Visible = blnTransplanted
        txtPlantDensity.Visible = blnTransplanted
        lblDrillWidth.Visible = Not blnTransplanted
        txtDrillWidth.Visible = Not blnTransplanted
        lblBedWidth.Visible = Not blnTransplanted
        txtBedWidth.Visible = Not blnTransplanted
        lblPlantLoss.Visible = blnTransplanted
        txtPlantLoss.Visible = blnTransplanted
        lblCountPerTray.Visible = blnTransplanted
        txtCountPerTray.Visible = blnTransplanted
        If blnTransplanted Then
            ' This sets the unit by position and assumes cboYieldUnit already holds at least three
            ' units. Changing SelectedIndex raises cboYieldUnit.SelectedIndexChanged, which runs
            ' UpdateTotalYield, so txtYieldPerHa can be recalculated as a side effect of switching
            ' crop type.
            cboYieldUnit.SelectedIndex = 2
        Else
            cboYieldUnit.SelectedIndex = 1
        End If

    End Sub

    Private Sub radDrilledCrop_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radDrilledCrop.CheckedChanged
        ' Build list of drilled stockcodes
        FillStockCodeList(False)
    End Sub

    ''' <summary>
    ''' Fills tvRegions with every PM_Region row whose RecordStatus is below 201, nested under its
    ''' parent region. BeginUpdate is called before the Try and EndUpdate after it, so the two stay
    ''' paired even when the query fails.
    ''' </summary>
    Private Sub BuildRegionTreeView()

        Dim SQLStr As String
        Dim cmdTmp As SqlCommand
        Dim selectedObject As TreeNodeID
        Dim parentObject As TreeNodeID
        Dim myData As SqlDataReader = Nothing
        Dim myTreeView As TreeView

        ' Clear control
        myTreeView = tvRegions
        With myTreeView
            .BeginUpdate()
            .Nodes.Clear()

            ' Show the hourglass cursor
            Hourglass(True)

            Try

                ' Build Query to get region data
                SQLStr = "SELECT RegionID, RegionName, ParentRegionID, CountryID, "
                SQLStr = SQLStr & "HarvestLeadTime, Hide "
                SQLStr = SQLStr & "FROM PM_Region "
                SQLStr = SQLStr & "WHERE (RecordStatus < 201) "
                ' Sorting by RegionLevel first means each parent is read before its children. When
                ' a child row arrives, its parent node is therefore normally already in the tree
                ' for FindTreeNodeID to find.
                SQLStr = SQLStr & "ORDER BY RegionLevel, ParentRegionID, RegionName"

                ' Get the Command
                cmdTmp = New SqlClient.SqlCommand(SQLStr, PMdb.cnn)

                ' Execute reader
                myData = cmdTmp.ExecuteReader

                ' Check for records
                If myData.HasRows Then
                    Do While myData.Read()

                        ' Create a new listviewitem
                        selectedObject = New TreeNodeID()

                        ' Set the listviewitem text
                        selectedObject.Text = CStr(myData("RegionName"))

                        ' Set the listviewitem ID
                        selectedObject.ID = CInt(myData("RegionID"))

                        ' Now add to tree
                        If IsNull(myData("ParentRegionID")) Then
                            ' A null ParentRegionID marks a top-level region, which is added at
                            ' the root.
                            .Nodes.Add(selectedObject)

                        Else
                            ' When FindTreeNodeID returns Nothing for the parent ID, this region
                            ' is skipped and does not appear in the tree.
                            parentObject = FindTreeNodeID(.Nodes, CInt(myData("ParentRegionID")))
                            If Not parentObject Is Nothing Then
                                parentObject.Nodes.Add(selectedObject)
                            End If
                        End If

                    Loop
                End If

            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmDemandConfig BuildRegionTreeView", eErrorLevel.Medium, "", False)
            Finally
                If Not myData Is Nothing Then
                    If Not myData.IsClosed Then myData.Close()
                End If

                ' Restore the cursor
                Hourglass(False)
            End Try

            ' Refresh the control
            .EndUpdate()
        End With

    End Sub

    ''' <summary>
    ''' Setting Checked in code raises AfterCheck again for each child, so the changes cascade down
    ''' the tree. Unchecking a node unchecks its whole subtree. Checking a collapsed node checks its
    ''' children, and their children in turn if they are collapsed. Checking an expanded node leaves
    ''' its children as they are, so the user can pick them one by one.
    ''' </summary>
    Private Sub tvRegions_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvRegions.AfterCheck

        Dim i As Integer

        Dim node As TreeNodeID = DirectCast(e.Node, TreeNodeID)
        If node.Nodes.Count > 0 Then
            If Not node.Checked Then
                For i = 0 To node.Nodes.Count - 1
                    node.Nodes(i).Checked = False
                Next
            ElseIf Not node.IsExpanded Then
                For i = 0 To node.Nodes.Count - 1
                    node.Nodes(i).Checked = True
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Shared focus highlight for the entry fields and the three combos. The combos are coloured
    ''' but not selected, because only a TextBox gets SelectAll.
    ''' </summary>
    Private Sub txt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
                txtBedWidth.GotFocus, txtCountPerTray.GotFocus, txtCropDuration.GotFocus, _
                txtDrillWidth.GotFocus, txtHarvestDuration.GotFocus, txtHarvestEnd.GotFocus, _
                txtHarvestPer.GotFocus, txtHarvestStart.GotFocus, txtPlantDensity.GotFocus, _
                txtPlantDuration.GotFocus, txtPlantLoss.GotFocus, txtWastePer.GotFocus, _
                txtYieldPerHa.GotFocus, txtYieldPerUnit.GotFocus, cboCopyRegion.GotFocus, _
                cboCopyStockCode.GotFocus, cboYieldUnit.GotFocus

        ' sender is typed As Object, so BackColor and SelectAll are resolved by late binding at
        ' run time.
        sender.BackColor = Color.Yellow
        If TypeOf (sender) Is TextBox Then sender.SelectAll()
    End Sub

    Private Sub txt_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
                txtBedWidth.LostFocus, txtCountPerTray.LostFocus, txtCropDuration.LostFocus, _
                txtDrillWidth.LostFocus, txtHarvestDuration.LostFocus, txtHarvestEnd.LostFocus, _
                txtHarvestPer.LostFocus, txtHarvestStart.LostFocus, txtPlantDensity.LostFocus, _
                txtPlantDuration.LostFocus, txtPlantLoss.LostFocus, txtWastePer.LostFocus, _
                txtYieldPerHa.LostFocus, txtYieldPerUnit.LostFocus, cboCopyRegion.LostFocus, _
                cboCopyStockCode.LostFocus, cboYieldUnit.LostFocus

        ' Restores the standard window colour set when focus arrived, so only the focused field
        ' stays yellow.
        sender.BackColor = SystemColors.Window
    End Sub

    ''' <summary>
    ''' Checks one field as the user leaves it. Setting e.Cancel to True keeps focus in the box
    ''' until the value is corrected. These ranges accept 0, which ValidateData later rejects for
    ''' the week and duration fields at save time.
    ''' </summary>
    Private Sub txt_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _
                txtCountPerTray.Validating, txtCropDuration.Validating, _
                txtHarvestDuration.Validating, txtHarvestEnd.Validating, _
                txtHarvestPer.Validating, txtHarvestStart.Validating, txtPlantDuration.Validating, _
                txtPlantLoss.Validating, txtWastePer.Validating

        Dim intValue As Integer
        Dim blnValid As Boolean

        Try
            ' Set value of textbox
            intValue = NullToZero(sender.text, 0)

            ' The field is chosen by control name, so renaming a text box silently moves it into
            ' the Case Else numeric check.
            Select Case sender.name.ToString
                Case "txtHarvestStart", "txtHarvestEnd"
                    ' Check if value is between 0 and 53
                    blnValid = (intValue >= 0 And intValue <= 53)

                    If blnValid Then
                        e.Cancel = False
                    Else
                        ' Example: leaving txtHarvestStart with 54 shows MSG_0011 and keeps focus
                        ' in the box. A value of 53 or 0 is accepted here.
                        MsgBox(myCaptions.ReadCaption("MSG_0011"), MsgBoxStyle.Exclamation, MyApp)
                        e.Cancel = True
                    End If
                Case "txtCropDuration", "txtPlantDuration", "txtHarvestDuration"
                    ' Check if value is between 0 and 366
                    blnValid = (intValue >= 0 And intValue <= 366)

                    If blnValid Then
                        e.Cancel = False
                    Else
                        MsgBox(myCaptions.ReadCaption("MSG_0012"), MsgBoxStyle.Exclamation, MyApp)
                        e.Cancel = True
                    End If
                Case "txtHarvestPer", "txtWastePer", "txtPlantLoss"
                    ' Check if value is between 0 and 100
                    blnValid = (intValue >= 0 And intValue <= 100)

                    If blnValid Then
                        e.Cancel = False
                    Else
                        MsgBox(myCaptions.ReadCaption("MSG_0013"), MsgBoxStyle.Exclamation, MyApp)
                        e.Cancel = True
                    End If
                ' Of the controls this handler is attached to, only txtCountPerTray reaches this
                ' branch. An empty box is allowed; any other text must pass IsNumeric.
                Case Else
                    ' Check if value is numeric
                    If sender.text <> "" Then
                        blnValid = IsNumeric(sender.text)
                        If Not blnValid Then
                            MsgBox(myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Exclamation, MyApp)
                            e.Cancel = True
                        End If
                    End If
            End Select

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDemandConfig txt_Validating", eErrorLevel.Medium, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Loads cboYieldUnit with units of UnitType 4. Each item stores UnitID as its ID, and
    ''' UpdateTotalYield and SaveData compare that ID with the eFieldUnit values or write it to
    ''' PM_DemandSetup.UnitID.
    ''' </summary>
    Private Sub FillUnitCombo()

        Dim SQLStr As String
        Dim cmdTmp As SqlCommand
        Dim myData As SqlDataReader = Nothing
        Dim cboItem As FlatComboBoxItem

        Try
            ' Show hourglass cursor
            Hourglass(True)

            ' The same UnitType 4 filter feeds the grid's UnitID drop-down in FillDemandGrid, so
            ' the form and the grid offer the same units.
            SQLStr = "SELECT * FROM APP_Unit WHERE (UnitType = 4)"
            cmdTmp = New SqlClient.SqlCommand(SQLStr, PMdb.cnn)

            myData = cmdTmp.ExecuteReader()

            With cboYieldUnit
                ' Clear the combobox
                .Items.Clear()
                ' Check we have records to deal with
                If myData.HasRows Then
                    ' Yes we have, loop through the records
                    Do While myData.Read()

                        ' Create a new combo item
                        cboItem = New FlatComboBoxItem(CStr(myData("UnitName")), "", "", "", CInt(myData("UnitID")))

                        ' Add it to the combo
                        .Items.Add(cboItem)

                    Loop

                End If
            End With

            ' Close the datareader
            myData.Close()

        Catch SQLex As SqlException
            ErrLog.WriteToErrLog(SQLex, "frmDemandConfig FillUnitCombo SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDemandConfig FillUnitCombo", eErrorLevel.Medium, "", False)

        Finally
            If Not myData Is Nothing Then
                If Not myData.IsClosed Then myData.Close()
            End If
            ' Restore cursor
            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Stages the checked stock codes in TEMP_Selected for gUserID and confirms that at least one
    ''' region is checked. It returns True only when both hold. When it returns False, the user has
    ''' already seen a warning, or an exception was logged and the function ended with the Boolean
    ''' default False.
    ''' </summary>
    Private Function GetSelectedData() As Boolean

        Dim blnRegionSelected As Boolean
        Dim SQLStr As String
        Dim cmdTmp As SqlCommand
        Dim Col As clsColumnList
        Dim item As ListViewItemID

        ' Delete any previous selected stockcodes
        Try
            ' This user's previous selection is removed first. Without this, codes from an earlier
            ' save would stay in TEMP_Selected and SaveData would update them again.
            SQLStr = "DELETE FROM TEMP_Selected "
            SQLStr = SQLStr & "WHERE (UserID = " & gUserID & ")"
            cmdTmp = New SqlClient.SqlCommand(SQLStr, PMdb.cnn)
            cmdTmp.ExecuteNonQuery()
        Catch SQLex As SqlException
            ErrLog.WriteToErrLog(SQLex, "frmDemandConfig GetSelectedData Delete SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDemandConfig GetSelectedData Delete", eErrorLevel.Medium, "", False)
        End Try

        ' Add selected checked items to the TEMP_SELECTED table
        blnRegionSelected = False
        Try
            ' Each checked item is appended as one row of UserID, SelectedID and SelectedText.
            ' Unchecked items in the list are ignored.
            For Each item In lstStockCodes.CheckedItems
                Col = New clsColumnList("TEMP_Selected")
                Col.AddFieldValue("UserID", gUserID, False)
                Col.AddFieldValue("SelectedID", item.ID, False)
                Col.AddFieldValue("SelectedText", item.Text, False)
                ' A positive return from ExecuteAppend for any item counts as a stock code
                ' selected. With no checked items, the flag stays False and MSG_0015 is shown.
                If Col.ExecuteAppend(PMdb.cnn, "SelectedID") > 0 Then blnRegionSelected = True
            Next
            If Not blnRegionSelected Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0015"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' GetCheckedNodes is given the whole region tree, and a count above zero is required.
            ' SaveData then reads the target regions from TEMP_SelectedNodes for this user.
            If GetCheckedNodes(tvRegions.Nodes, True) > 0 Then
                Return True
            Else
                MessageBox.Show(myCaptions.ReadCaption("MSG_0016"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False

            End If

        Catch SQLex As SqlException
            ' After a logged exception the function falls through to End Function and returns
            ' False, so neither save nor copy goes ahead.
            ErrLog.WriteToErrLog(SQLex, "frmDemandConfig GetSelectedData Append SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDemandConfig GetSelectedData Append", eErrorLevel.Medium, "", False)
        End Try

    End Function

    ''' <summary>
    ''' The order is staging, then field checks, then writing. ValidateData runs only after the
    ''' selection has been staged, so a failed check leaves TEMP_Selected filled but writes nothing
    ''' to PM_DemandSetup.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If GetSelectedData() Then
            If ValidateData() Then
                SaveData(False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Walks the text boxes directly inside grpForecast and stops at the first visible one whose
    ''' value is out of range. It warns the user, moves focus to that box and returns False. Hidden
    ''' boxes, meaning the fields of the other crop type, are skipped. It returns True only when
    ''' every visible box passes.
    ''' </summary>
    Private Function ValidateData() As Boolean

        Dim txtBox As TextBox
        Dim intValue As Integer
        Dim blnValid As Boolean

        Try
            ' Only direct children of grpForecast are examined. A text box placed inside a nested
            ' container would not be checked.
            For Each ctrl As Control In grpForecast.Controls
                If TypeOf ctrl Is TextBox Then
                    txtBox = ctrl
                    If txtBox.Visible = True Then
                        ' Set value of textbox
                        intValue = NullToZero(txtBox.Text, 0)

                        Select Case txtBox.Name.ToString
                            ' This is stricter than txt_Validating: harvest weeks must be 1 to 53
                            ' here, so an empty or zero start or end week blocks the save.
                            ' SaveData uses these two values as the week range.
                            Case "txtHarvestStart", "txtHarvestEnd"
                                ' Check if value is between 1 and 53
                                blnValid = (intValue >= 1 And intValue <= 53)

                                If blnValid Then
                                Else
                                    MsgBox(myCaptions.ReadCaption("MSG_0011"), MsgBoxStyle.Exclamation, MyApp)
                                    ValidateData = False
                                    txtBox.Focus()
                                    Return ValidateData
                                End If
                            Case "txtCropDuration", "txtPlantDuration", "txtHarvestDuration"
                                ' Check if value is between 1 and 366
                                blnValid = (intValue >= 1 And intValue <= 366)

                                If blnValid Then
                                Else
                                    MsgBox(myCaptions.ReadCaption("MSG_0012"), MsgBoxStyle.Exclamation, MyApp)
                                    ValidateData = False
                                    txtBox.Focus()
                                    Return ValidateData
                                End If
                            Case "txtHarvestPer", "txtWastePer", "txtPlantLoss"
                                ' Check if value is between 0 and 100
                                blnValid = (intValue >= 0 And intValue <= 100)

                                If blnValid Then
                                Else
                                    MsgBox(myCaptions.ReadCaption("MSG_0013"), MsgBoxStyle.Exclamation, MyApp)
                                    ValidateData = False
                                    txtBox.Focus()
                                    Return ValidateData
                                End If
                            Case Else
                                ' Check if value is numeric
                                If txtBox.Text <> "" Then
                                    blnValid = IsNumeric(txtBox.Text)
                                    If Not blnValid Then
                                        MsgBox(myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Exclamation, MyApp)
                                        ValidateData = False
                                        txtBox.Focus()
                                        Return ValidateData
                                    End If
                                End If
                        End Select
                    End If
                End If
            Next

            ' Reached only when no visible box failed. The Catch path falls through and returns
            ' the Boolean default False.
            Return True

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDemandConfig ValidateData", eErrorLevel.Medium, "", False)
        End Try

    End Function

    ''' <summary>
    ''' Recalculates txtYieldPerHa whenever an input to the yield changes. The harvest percentage
    ''' becomes a fraction, and 0 or empty counts as 100 percent. The selected unit's ID then picks
    ''' one of four formulas. txtBedWidth is used by the eFieldUnit.Ft_Box formula but is not among
    ''' the handled events, so editing it alone does not trigger a recalculation.
    ''' </summary>
    Private Sub UpdateTotalYield(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDrillWidth.TextChanged, txtPlantDensity.TextChanged, txtYieldPerUnit.TextChanged, cboYieldUnit.SelectedIndexChanged, txtHarvestPer.TextChanged
        Dim sngYieldPerUnit As Single
        Dim sngHarvestPer As Single
        Dim cboItem As FlatComboBoxItem

        ' sngYieldPerUnit is read from txtYieldPerUnit; every formula below
        ' multiplies by this yield per unit.
        sngYieldPerUnit = NullToZero(txtYieldPerUnit.Text, 0)
        sngHarvestPer = NullToZero(txtHarvestPer.Text, 0)

        ' Set harvest percentage
        If sngHarvestPer > 0 Then
            ' Example: a HarvestPer of 80 becomes 0.8. Because an empty value is mapped to 1, the
            ' later sngHarvestPer > 0 tests always pass.
            sngHarvestPer = sngHarvestPer / 100
        Else
            sngHarvestPer = 1
        End If

        ' A yield unit is applied only when a yield per unit is entered and a unit is selected.
        ' Otherwise the Else branch falls back to plant density alone.
        If sngYieldPerUnit > 0 And cboYieldUnit.SelectedIndex <> -1 Then
            ' Get selected item's ID
            cboItem = CType(cboYieldUnit.SelectedItem, FlatComboBoxItem)
            Select Case cboItem.ID

                Case eFieldUnit.t_ha
                    ' For eFieldUnit.t_ha the yield per unit is copied as it stands. Example: 42
                    ' shows as 42.0.
                    txtYieldPerHa.Text = FormatNumber(sngYieldPerUnit, 1)

                Case eFieldUnit.kg_m2
                    If sngHarvestPer > 0 And NullToZero(txtDrillWidth.Text, 0) > 0 Then
                        ' Example: DrillWidth 1.2, HarvestPer 80 and YieldPerUnit 2 give 1.2 *
                        ' 5000 = 6000, times 0.8 times 2, which shows as 9,600.0. If DrillWidth is
                        ' 0 or empty, txtYieldPerHa keeps its previous text.
                        txtYieldPerHa.Text = FormatNumber((NullToZero(txtDrillWidth.Text, 0) * 5000) * sngHarvestPer * sngYieldPerUnit, 1)
                    End If

                Case eFieldUnit.Plant_per_m2
                    If sngHarvestPer > 0 And NullToZero(txtPlantDensity.Text, 0) > 0 Then
                        ' Example: PlantDensity 10, HarvestPer empty (so 1) and YieldPerUnit 4
                        ' give 40.0. A zero density leaves the old value in place.
                        txtYieldPerHa.Text = FormatNumber((NullToZero(txtPlantDensity.Text, 0) * sngHarvestPer * sngYieldPerUnit), 1)
                    End If

                Case eFieldUnit.Ft_Box
                    If sngHarvestPer > 0 And NullToZero(txtBedWidth.Text, 0) > 0 Then
                        ' Example: BedWidth 2, HarvestPer 50 and YieldPerUnit 3 give 10000 / 2 =
                        ' 5000, times 0.5 times 3, which shows as 7,500.0. The > 0 test on
                        ' BedWidth prevents a division by zero.
                        txtYieldPerHa.Text = FormatNumber(((10000 / NullToZero(txtBedWidth.Text, 0)) * sngHarvestPer * sngYieldPerUnit), 1)
                    End If
            End Select

        Else
            ' Update the yield per hectare field
            If NullToZero(txtPlantDensity.Text, 0) > 0 Then
                ' Example: PlantDensity 25 with HarvestPer 60 gives 25 * 0.6 = 15. Unlike the unit
                ' branches, this value is assigned without FormatNumber.
                txtYieldPerHa.Text = NullToZero(txtPlantDensity.Text, 0) * sngHarvestPer
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reloads cboCopyRegion with the regions that already have PM_DemandSetup rows for the chosen
    ''' source stock code. A region without setup rows for that code cannot be picked as a copy
    ''' source.
    ''' </summary>
    Private Sub cboCopyStockCode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCopyStockCode.SelectedIndexChanged
        ' Clear copy region
        cboCopyRegion.SelectedIndex = -1
        cboCopyRegion.Items.Clear()

        ' Fill copy region combo for selected stockcode
        Dim myData As SqlDataReader = Nothing
        Dim cboItem As FlatComboBoxItem
        Dim SQLStr As String
        Dim cmdTmp As SqlCommand

        ' Clearing the stock-code combo sets SelectedIndex to -1 and raises this event. The region
        ' list is then simply left empty.
        If cboCopyStockCode.SelectedIndex <> -1 Then
            Try

                ' Show the hourglass cursor
                Hourglass(True)

                ' Get selected item's ID
                cboItem = CType(cboCopyStockCode.SelectedItem, FlatComboBoxItem)

                ' Set Query
                SQLStr = "SELECT DISTINCT PM_Region.RegionID, PM_Region.RegionName "
                SQLStr = SQLStr & "FROM PM_DemandSetup INNER JOIN PM_Region ON PM_DemandSetup.RegionID = PM_Region.RegionID "
                ' DISTINCT is needed because PM_DemandSetup holds one row per harvest week.
                ' Without it, each region would appear once per week.
                SQLStr = SQLStr & "WHERE (PM_DemandSetup.StockCodeID = " & cboItem.ID & ") "
                SQLStr = SQLStr & "ORDER BY PM_Region.RegionName"

                ' Set the command
                cmdTmp = New SqlClient.SqlCommand(SQLStr, PMdb.cnn)

                ' Execute Query
                myData = cmdTmp.ExecuteReader


                ' Set the region combo
                With cboCopyRegion

                    If myData.HasRows Then

                        ' Begin update
                        .BeginUpdate()

                        Do While myData.Read()

                            ' Set the copy region combo
                            cboItem = New FlatComboBoxItem(CStr(myData("RegionName")), "", "", "", CInt(myData("RegionID")))
                            cboCopyRegion.Items.Add(cboItem)

                        Loop
                        .EndUpdate()
                    End If

                End With

            Catch SQLex As SqlException
                ErrLog.WriteToErrLog(SQLex, "frmDemandConfig cboCopyStockCode_SelectedIndexChanged SqlException", eErrorLevel.Medium, "", False)
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmDemandConfig cboCopyStockCode_SelectedIndexChanged", eErrorLevel.Medium, "", False)
            Finally
                If Not myData Is Nothing Then
                    If Not myData.IsClosed Then myData.Close()
                End If
                ' Restore the cursor
                Hourglass(False)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Copies stored setup values from a chosen source stock code and region onto the checked stock
    ''' codes and regions. Both sources must be chosen before any staging happens. ValidateData is
    ''' not called, because the copy path writes no values from the form's text boxes.
    ''' </summary>
    Private Sub btnCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        If cboCopyStockCode.SelectedIndex = -1 Then
            MessageBox.Show(myCaptions.ReadCaption("MSG_0015"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cboCopyStockCode.Focus()
            Exit Sub
        End If
        If cboCopyRegion.SelectedIndex = -1 Then
            MessageBox.Show(myCaptions.ReadCaption("MSG_0016"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cboCopyRegion.Focus()
            Exit Sub
        End If
        ' The targets are staged exactly as for Save. The confirmation MSG_0017 is asked only
        ' after staging succeeds, and answering No leaves the staged rows without writing
        ' anything.
        If GetSelectedData() Then
            If MessageBox.Show(myCaptions.ReadCaption("MSG_0017"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                SaveData(True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes PM_DemandSetup in three steps that must run in this order. It marks the weeks to
    ''' change in TEMP_WeekNos, then inserts week rows for any target pair that has none, then
    ''' updates the marked rows. It returns True only when all three succeed, and the success
    ''' message is shown only then.
    ''' </summary>
    Private Function SaveData(ByVal blnCopy As Boolean) As Boolean

        Dim SQLStr As String
        Dim cmdTmp As SqlCommand
        Dim cboItem As FlatComboBoxItem
        Dim intRegionID As Long
        Dim intStockCodeID As Long
        Dim strYieldUnit As String

        ' Show the hourglass cursor
        Hourglass(True)

        Try

            ' The statements below read this user's rows in TEMP_WeekNos, so FillTempWeekNo runs
            ' before any of them.
            FillTempWeekNo()

            ' Update TEMP_WEEKNOS to mark the week numbers that are selected
            If Not blnCopy Then
                ' For Save, only weeks from txtHarvestStart to txtHarvestEnd inclusive are marked.
                ' Example: start 10 and end 20 mark weeks 10 to 20, and rows for other weeks keep
                ' their values. CInt relies on ValidateData having already required both values to
                ' lie between 1 and 53.
                SQLStr = "UPDATE TEMP_WeekNos SET Selected = 1 WHERE (UserID = " & gUserID & ") AND " & _
                "(WeekNo >= " & CInt(txtHarvestStart.Text) & " AND WeekNo <= " & CInt(txtHarvestEnd.Text) & ")"
            Else
                ' For Copy, every week row is marked. The copy update below does not filter by
                ' week, so every week of each target pair can receive the source values.
                SQLStr = "UPDATE TEMP_WeekNos SET Selected = 1 WHERE (UserID = " & gUserID & ")"
            End If
            cmdTmp = New SqlClient.SqlCommand(SQLStr, PMdb.cnn)
            cmdTmp.ExecuteNonQuery()

            'Create the records
            SQLStr = "INSERT INTO PM_DemandSetup (RegionID, StockCodeID, HarvestWeek) "
            ' This is a cross join of the user's target regions, stock codes and week rows. A
            ' region and stock-code pair gets rows only when it has none at all in PM_DemandSetup.
            ' Example: with 2 regions and 3 codes, a pair that already exists gains nothing, and
            ' each new pair gains one row per week in TEMP_WeekNos, not only the marked weeks.
            SQLStr = SQLStr & "SELECT TEMP_SelectedNodes.SelectedID AS RegionID, TEMP_Selected.SelectedID AS StockCodeID, "
            SQLStr = SQLStr & "TEMP_WeekNos.WeekNo "
            SQLStr = SQLStr & "FROM TEMP_SelectedNodes INNER JOIN TEMP_Selected ON TEMP_SelectedNodes.UserID = TEMP_Selected.UserID "
            SQLStr = SQLStr & "INNER JOIN TEMP_WeekNos ON TEMP_SelectedNodes.UserID = TEMP_WeekNos.UserID "
            SQLStr = SQLStr & "WHERE (TEMP_Selected.UserID = " & gUserID & ") "
            SQLStr = SQLStr & "AND (TEMP_WeekNos.UserID = " & gUserID & ") "
            SQLStr = SQLStr & "AND ((SELECT COUNT(*) FROM PM_DemandSetup WHERE (RegionID = TEMP_SelectedNodes.SelectedID) AND (StockCodeID = TEMP_Selected.SelectedID)) = 0)"
            cmdTmp = New SqlClient.SqlCommand(SQLStr, PMdb.cnn)
            cmdTmp.ExecuteNonQuery()

            ' Save writes the form's values, and Copy reads each value from the source pair
            ' through VW_DemandSetupCopy.
            If Not blnCopy Then
                ' Update all the records for the selected region / stockcode / weeks - create an update
                If cboYieldUnit.SelectedIndex <> -1 Then
                    cboItem = CType(cboYieldUnit.SelectedItem, FlatComboBoxItem)
                    strYieldUnit = cboItem.ID
                Else
                    ' The literal NULL is placed straight into the SQL, so an unselected yield
                    ' unit clears UnitID instead of writing zero.
                    strYieldUnit = "NULL"
                End If
                ' Every field is written from its text box, including fields hidden for the other
                ' crop type, and NullToZero turns empty boxes into 0. The WHERE clause limits the
                ' update to this user's staged stock codes and regions and to the weeks marked
                ' Selected above.
                SQLStr = "UPDATE PM_DemandSetup SET" & _
                    " CropDuration = " & NullToZero(txtCropDuration.Text, 0) & _
                    ", PlantDuration = " & NullToZero(txtPlantDuration.Text, 0) & _
                    ", HarvestPer = " & NullToZero(txtHarvestPer.Text, 0) & _
                    ", DrillWidth = " & NullToZero(txtDrillWidth.Text, 0) & _
                    ", PlantDensity = " & NullToZero(txtPlantDensity.Text, 0) & _
                    ", DefaultYield = " & NullToZero(txtYieldPerHa.Text, 0) & _
                    ", YieldPerUnit = " & NullToZero(txtYieldPerUnit.Text, 0) & _
                    ", UnitID = " & strYieldUnit & _
                    ", WastePer = " & NullToZero(txtWastePer.Text, 0) & _
                    ", HarvestDuration = " & NullToZero(txtHarvestDuration.Text, 0) & _
                    ", PlantLossPer = " & NullToZero(txtPlantLoss.Text, 0) & _
                    ", CountPerTray = " & NullToZero(txtCountPerTray.Text, 0) & _
                    ", BedWidth = " & NullToZero(txtBedWidth.Text, 0) & _
                    ", Updated = GETDATE() " & _
                    "WHERE (StockCodeID IN (SELECT SelectedID FROM TEMP_Selected WHERE (UserID = " & gUserID & "))) AND " & _
                    "(RegionID IN (SELECT SelectedID FROM TEMP_SelectedNodes WHERE (UserID = " & gUserID & "))) AND " & _
                    "(HarvestWeek IN (SELECT WeekNo FROM TEMP_WeekNos WHERE (Selected = 1) AND (UserID = " & gUserID & ")))"
            Else
                ' Update all the records for the selected stockcode copy PM_DemandSetupCopy fields to PM_DemandSetup
                cboItem = CType(cboCopyRegion.SelectedItem, FlatComboBoxItem)
                ' The source region and stock code come from the copy combos that btnCopy_Click
                ' has already checked. They select which Copy_ values the view pairs with each
                ' target row.
                intRegionID = cboItem.ID
                cboItem = CType(cboCopyStockCode.SelectedItem, FlatComboBoxItem)
                intStockCodeID = cboItem.ID
                ' Each field is assigned from its Copy_ counterpart in VW_DemandSetupCopy. Only
                ' rows whose Copy_StockCodeID and Copy_RegionID match the chosen source pair, and
                ' whose target stock code and region are staged for this user, are changed.
                SQLStr = "UPDATE VW_DemandSetupCopy SET" & _
                    " CropDuration = Copy_CropDuration" & _
                    ", PlantDuration = Copy_PlantDuration" & _
                    ", HarvestPer = Copy_HarvestPer" & _
                    ", DrillWidth = Copy_DrillWidth" & _
                    ", PlantDensity = Copy_PlantDensity" & _
                    ", DefaultYield = Copy_DefaultYield" & _
                    ", YieldPerUnit = Copy_YieldPerUnit" & _
                    ", UnitID = Copy_UnitID" & _
                    ", WastePer = Copy_WastePer" & _
                    ", HarvestDuration = Copy_HarvestDuration" & _
                    ", PlantLossPer = Copy_PlantLossPer" & _
                    ", CountPerTray = Copy_CountPerTray" & _
                    ", BedWidth = Copy_BedWidth" & _
                    ", Updated = GETDATE() " & _
                "WHERE (StockCodeID IN (SELECT SelectedID FROM TEMP_Selected WHERE (UserID = " & gUserID & "))) AND " & _
                    "(RegionID IN (SELECT SelectedID FROM TEMP_SelectedNodes WHERE (UserID = " & gUserID & "))) AND " & _
                    "(Copy_StockCodeID = " & intStockCodeID & ") AND " & _
                    "(Copy_RegionID = " & intRegionID & ")"
            End If

            cmdTmp = New SqlClient.SqlCommand(SQLStr, PMdb.cnn)
            cmdTmp.ExecuteNonQuery()

            ' Set only after the last statement succeeds. Any exception leaves the result at the
            ' Boolean default False.
            SaveData = True

            MessageBox.Show(myCaptions.ReadCaption("MSG_0018"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch SQLex As SqlException
            ' The cursor restore below sits after the Try rather than in a Finally. It still runs
            ' because both catches handle the exception instead of rethrowing it.
            ErrLog.WriteToErrLog(SQLex, "frmDemandConfig btnSave_Click SqlException", eErrorLevel.Low, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDemandConfig btnSave_Click", eErrorLevel.High, "", False)
        End Try

        ' Restore the cursor
        Hourglass(False)

    End Function

    ''' <summary>
    ''' Fills the two selectors on the edit tab. Every stock code of type 1 is listed, whatever its
    ''' crop type, and only regions with Hide = 0 are listed, unlike the region tree. The first
    ''' reader is closed before the second command runs on the same connection.
    ''' </summary>
    Private Sub FillEditCombos()
        Dim SQLStr As String
        Dim cmdTmp As SqlCommand
        Dim myData As SqlDataReader = Nothing
        Dim cboItem As FlatComboBoxItem

        Try
            ' Show hourglass cursor
            Hourglass(True)

            SQLStr = "SELECT StockCodeID, DisplayText FROM VW_StockCode WHERE (StockTypeID = 1) ORDER BY DisplayText"
            cmdTmp = New SqlClient.SqlCommand(SQLStr, PMdb.cnn)

            myData = cmdTmp.ExecuteReader()

            With cboSelectStockCode
                ' Clear the combobox
                .Items.Clear()
                ' Check we have records to deal with
                If myData.HasRows Then
                    ' Yes we have, loop through the records
                    Do While myData.Read()

                        ' Create a new combo item
                        cboItem = New FlatComboBoxItem(CStr(myData("DisplayText")), "", "", "", CInt(myData("StockCodeID")))

                        ' Add it to the combo
                        .Items.Add(cboItem)

                    Loop

                End If
            End With

            ' Close the datareader
            myData.Close()

            ' Regions are filtered by the same RecordStatus < 201 rule as BuildRegionTreeView, and
            ' hidden regions are also left out.
            SQLStr = "SELECT RegionID, RegionName FROM PM_Region WHERE (RecordStatus < 201 AND Hide = 0) ORDER BY RegionName"
            cmdTmp = New SqlClient.SqlCommand(SQLStr, PMdb.cnn)

            myData = cmdTmp.ExecuteReader()

            With cboSelectRegion
                ' Clear the combobox
                .Items.Clear()
                ' Check we have records to deal with
                If myData.HasRows Then
                    ' Yes we have, loop through the records
                    Do While myData.Read()

                        ' Create a new combo item
                        cboItem = New FlatComboBoxItem(CStr(myData("RegionName")), "", "", "", CInt(myData("RegionID")))

                        ' Add it to the combo
                        .Items.Add(cboItem)

                    Loop

                End If
            End With

            ' Close the datareader
            myData.Close()

        Catch SQLex As SqlException
            ErrLog.WriteToErrLog(SQLex, "frmDemandConfig FillEditCombos SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDemandConfig FillEditCombos", eErrorLevel.Medium, "", False)

        Finally
            If Not myData Is Nothing Then
                If Not myData.IsClosed Then myData.Close()
            End If
            ' Restore cursor
            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds flexDemandEdit for the chosen stock code and region. It runs when either selector
    ''' changes and when the edit tab is opened. The grid is emptied first, so a missing selection
    ''' leaves it blank.
    ''' </summary>
    Private Sub FillDemandGrid(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSelectRegion.SelectedIndexChanged, cboSelectStockCode.SelectedIndexChanged
        ' Fill the grid with records if possible
        ' Clear the grid
        flexDemandEdit.Rows.Count = 0
        ' Both selections are needed. Changing only one of them shows an empty grid until the
        ' other is chosen.
        If cboSelectStockCode.SelectedIndex = -1 Then Exit Sub
        If cboSelectRegion.SelectedIndex = -1 Then Exit Sub
        ' Create the variables
        Dim SQLstr As String
        Dim datRecords As SqlDataReader = Nothing
        Dim cmdTemp As SqlCommand
        Dim cbo As System.Collections.Specialized.ListDictionary
        Dim i As Integer
        Dim colHea As Row
        Dim cboItem As FlatComboBoxItem
        Dim intRegionID As Long
        Dim intStockCodeID As Long
        Try

            ' Show the hourglass cursor
            Hourglass(True)
            ' Fill the combo
            cbo = PMdb.FillGridCombo("SELECT UnitID, UnitName FROM APP_Unit WHERE (UnitType = 4)", 0)

            ' Get selected item's ID
            cboItem = CType(cboSelectRegion.SelectedItem, FlatComboBoxItem)
            intRegionID = cboItem.ID
            cboItem = CType(cboSelectStockCode.SelectedItem, FlatComboBoxItem)
            intStockCodeID = cboItem.ID

            ' Create a record for each week if none exist for this region / stockcode
            FillTempWeekNo()

            ' This makes sure the pair has rows before it is shown. When the region and stock code
            ' have no PM_DemandSetup rows at all, one row is created for each of this user's
            ' TEMP_WeekNos rows. Opening an unused pair therefore writes rows to the database even
            ' if nothing is edited.
            SQLstr = "INSERT INTO PM_DemandSetup (HarvestWeek, RegionID, StockCodeID) " & _
                     "SELECT WeekNo, " & intRegionID & " AS RegionID, " & intStockCodeID & " AS StockCodeID " & _
                     "FROM TEMP_WeekNos WHERE (UserID = " & gUserID & ") AND ((SELECT COUNT(*) FROM PM_DemandSetup " & _
                     "WHERE (RegionID = " & intRegionID & ") AND (StockCodeID = " & intStockCodeID & ")) = 0)"
            cmdTemp = New SqlClient.SqlCommand(SQLstr, PMdb.cnn)
            cmdTemp.ExecuteNonQuery()

            ' QRY_DemandSetup is sent as command text with the stock code first and the region
            ' second. Its result columns define the grid layout below.
            SQLstr = "QRY_DemandSetup " & intStockCodeID & ", " & intRegionID
            cmdTemp = New SqlClient.SqlCommand(SQLstr, PMdb.cnn)
            ' Fill data reader
            datRecords = cmdTemp.ExecuteReader()

            ' Set grid properties
            With flexDemandEdit
                ' Don't redraw for now
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' The columns come entirely from the result set. Column 0 must be DemandSetupID,
                ' because UpdateDemandGrid builds its WHERE clause from flexrow(0).
                .Cols.Count = datRecords.FieldCount
                ' The first two columns are fixed. The fill-down, delete and row-clear actions
                ' only act on columns from index 2 onward.
                .Cols.Fixed = 2

                ' Create the Headings row
                colHea = .Rows.Add

                ' Add column headings
                For i = 0 To datRecords.FieldCount - 1
                    ' Get the caption for the relevant field name from the translation table
                    colHea(i) = myCaptions.ReadDBCaption(datRecords.GetName(i))
                    ' The caption comes from the translated field name. Name keeps the raw field
                    ' name, because the Select Case below and UpdateDemandGrid find columns by
                    ' that name.
                    .Cols(i).Caption = CStr(colHea(i))
                    .Cols(i).Name = datRecords.GetName(i)

                    Select Case .Cols(i).Name
                        ' DemandSetupID and Transplanted are kept in the grid, hidden, because
                        ' UpdateDemandGrid needs the ID and the first row uses Transplanted to
                        ' decide which columns show.
                        Case "DemandSetupID", "Transplanted"
                            ' Hide any fields we don't want to display
                            .Cols(i).Visible = False
                        Case "CropDuration", "PlantDuration", "HarvestPer", "PlantDensity", "HarvestDuration", "WastePer"
                            ' Set datatype to integer field
                            .Cols(i).DataType = GetType(Integer)
                        Case "DrillWidth", "BedWidth", "YieldPerUnit", "DefaultYield"
                            ' Set datatype to single field
                            .Cols(i).DataType = GetType(Single)
                        Case "UnitID"
                            ' Apply dropdown list
                            .Cols(i).DataMap = cbo
                    End Select

                Next
                ' Set column headers row as fixed
                .Rows.Fixed = 1
                ' Now fill data from recordset
                If datRecords.HasRows Then
                    While datRecords.Read
                        ' Add a new row to the grid
                        colHea = .Rows.Add

                        ' Get selected column's values
                        For i = 0 To datRecords.FieldCount - 1
                            ' Values are copied by position, so grid column i always holds result
                            ' field i.
                            colHea(i) = datRecords(i)
                        Next

                        ' Check which row is selected
                        If colHea.Index = 1 Then
                            ' First row, set the visible properties of varying fields. Do this here to avoid overhead of another database visit
                            .Cols("PlantDuration").Visible = CBool(datRecords("Transplanted"))
                            ' These columns are looked up by name, so each one must exist in the
                            ' QRY_DemandSetup result. A missing column throws, is logged, and
                            ' stops the grid from filling any further rows. Only the first data
                            ' row's Transplanted flag is read, and it sets the layout for all
                            ' rows.
                            .Cols("PlantLossPer").Visible = CBool(datRecords("Transplanted"))
                            .Cols("CountPerTray").Visible = CBool(datRecords("Transplanted"))
                            .Cols("PlantDensity").Visible = CBool(datRecords("Transplanted"))
                            .Cols("DrillWidth").Visible = (datRecords("Transplanted") = False)
                            .Cols("BedWidth").Visible = (datRecords("Transplanted") = False)

                        End If

                    End While

                End If

                ' Autosize columns
                .AutoSizeCols(0, .Cols.Count - 1, 2)

            End With

            ' Close the datareader
            datRecords.Close()

        Catch SQLex As SqlException
            ErrLog.WriteToErrLog(SQLex, "frmDemandConfig FillDemandGrid SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDemandConfig FillDemandGrid SqlException", eErrorLevel.Medium, "", False)

        Finally
            ' The reader is closed and Redraw restored on every path, so a failed fill does not
            ' leave the grid frozen.
            If Not datRecords Is Nothing Then
                If Not datRecords.IsClosed Then datRecords.Close()
            End If

            With flexDemandEdit
                ' Unlock the grid
                .Redraw = True
            End With

            ' Restore the cursor
            Hourglass(False)

        End Try

    End Sub

    ''' <summary>
    ''' Saves one edited cell of flexDemandEdit to PM_DemandSetup by the row's DemandSetupID. When
    ''' the cell feeds the yield formula, DefaultYield is first recalculated in the row and saved in
    ''' the same update. The formula matches UpdateTotalYield but reads the row's cells instead of
    ''' the text boxes.
    ''' </summary>
    Private Sub UpdateDemandGrid(ByVal updateRow As Integer, ByVal updateCol As Integer)

        Dim SQLstr As String
        Dim cmd As SqlClient.SqlCommand
        Dim Col As clsColumnList
        Dim flexrow As Row
        Dim intYieldUnit As Long
        Dim sngHarvestPer As Single
        Dim sngYieldPerUnit As Single

        ' Get the selected row object
        flexrow = flexDemandEdit.Rows(updateRow)

        ' Create a column list object
        Col = New clsColumnList("PM_DemandSetup")

        ' Suspend while we get the data
        Hourglass(True)

        ' Append list with data
        Select Case flexDemandEdit.Cols(updateCol).Name

            ' Only these five columns trigger the recalculation. Editing BedWidth or DefaultYield
            ' saves that cell alone.
            Case "HarvestPer", "DrillWidth", "PlantDensity", "YieldPerUnit", "UnitID"
                ' Default yield per hectare needs to be updated as well
                Try
                    sngYieldPerUnit = NullToZero(flexrow("YieldPerUnit"), 0)
                    sngHarvestPer = NullToZero(flexrow("HarvestPer"), 0)

                    ' Set harvest percentage
                    If sngHarvestPer > 0 Then
                        sngHarvestPer = sngHarvestPer / 100
                    Else
                        sngHarvestPer = 1
                    End If

                    ' An empty UnitID counts as 0, which sends the row to the plant-density
                    ' fallback in the Else branch.
                    intYieldUnit = NullToZero(flexrow("UnitID"), 0)

                    ' The yield unit's formula is used only when both the yield per unit and the
                    ' unit are set.
                    If sngYieldPerUnit > 0 And intYieldUnit > 0 Then
                        Select Case intYieldUnit
                            Case eFieldUnit.t_ha
                                flexrow("DefaultYield") = FormatNumber(sngYieldPerUnit, 1)
                            Case eFieldUnit.kg_m2
                                If sngHarvestPer > 0 And NullToZero(flexrow("DrillWidth"), 0) > 0 Then
                                    ' Example: DrillWidth 1.5, HarvestPer 0 (so 1) and
                                    ' YieldPerUnit 2 give 1.5 * 5000 * 2, which shows as 15,000.0.
                                    flexrow("DefaultYield") = FormatNumber((NullToZero(flexrow("DrillWidth"), 0) * 5000) * sngHarvestPer * sngYieldPerUnit, 1)
                                End If
                            Case eFieldUnit.Plant_per_m2
                                If sngHarvestPer > 0 And NullToZero(flexrow("PlantDensity"), 0) > 0 Then
                                    flexrow("DefaultYield") = FormatNumber((NullToZero(flexrow("PlantDensity"), 0) * sngHarvestPer * sngYieldPerUnit), 1)
                                End If
                            Case eFieldUnit.Ft_Box
                                If sngHarvestPer > 0 And NullToZero(flexrow("BedWidth"), 0) > 0 Then
                                    ' Example: BedWidth 4, HarvestPer 50 and YieldPerUnit 2 give
                                    ' 10000 / 4 * 0.5 * 2, which shows as 2,500.0. A BedWidth of 0
                                    ' leaves DefaultYield unchanged.
                                    flexrow("DefaultYield") = FormatNumber(((10000 / NullToZero(flexrow("BedWidth"), 0)) * sngHarvestPer * sngYieldPerUnit), 1)
                                End If
                        End Select
                        ' DefaultYield is added to the update whatever the unit case. When the
                        ' formula's width or density was zero, the row's existing value is written
                        ' back.
                        Col.AddFieldValue("DefaultYield", flexrow("DefaultYield"), False)

                    Else
                        ' Update the yield per hectare field
                        If NullToZero(flexrow("PlantDensity"), 0) > 0 Then
                            ' Example: PlantDensity 30 with HarvestPer 50 gives 15.0. With no
                            ' density, DefaultYield is neither changed nor added to the update.
                            flexrow("DefaultYield") = FormatNumber(NullToZero(flexrow("PlantDensity"), 0) * sngHarvestPer, 1)
                            Col.AddFieldValue("DefaultYield", flexrow("DefaultYield"), False)
                        End If
                    End If
                Catch ex As Exception
                    ErrLog.WriteToErrLog(ex, "frmDemandConfig flexDemandEdit_AfterEdit", eErrorLevel.Medium, "", False)
                End Try

        End Select

        ' Update the relevant field in the grid
        Try
            ' Autosize column
            flexDemandEdit.AutoSizeCol(updateCol, 2)

            ' The edited column is added last, after any DefaultYield value. If the recalculation
            ' above threw, only this column is saved.
            Col.AddFieldValue(flexDemandEdit.Cols(updateCol).Name, flexrow(updateCol), False)
            ' The row is identified by the hidden DemandSetupID in column 0, which FillDemandGrid
            ' places first.
            SQLstr = Col.BuildUpdateCommand("DemandSetupID = " & flexrow(0), True)

            cmd = New SqlClient.SqlCommand(SQLstr, PMdb.cnn)
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDemandConfig flexDemandEdit_AfterEdit", eErrorLevel.Low, "", False)

        End Try

        ' Restore the cursor
        Hourglass(False)

    End Sub

    ''' <summary>
    ''' Tab index 1 is the edit tab. Opening it reloads the grid from the database, so changes saved
    ''' on the first tab show up there.
    ''' </summary>
    Private Sub tbcDemand_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbcDemand.SelectedIndexChanged
        Select Case tbcDemand.SelectedIndex
            Case 1 ' Edit forecast records
                ' Fill grid
                FillDemandGrid(sender, e)
        End Select
    End Sub

    ''' <summary>
    ''' Ctrl+Alt+F fills down: it copies the current cell's value into the same column of every row
    ''' from the current row to the last. Delete empties the current cell. Both need the matching
    ''' permission from HasPermission, skip the header row (row 0) and the two fixed columns, and
    ''' save each changed cell through UpdateDemandGrid.
    ''' </summary>
    Private Sub flexDemandEdit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexDemandEdit.KeyUp

        Dim r1 As Row
        Dim i As Integer
        Dim f As C1FlexGrid

        ' Check if paste
        If e.Control And e.Alt And e.KeyValue = Keys.F Then
            ' Check permission to edit
            If Not HasPermission(ePermissionType.Edit, True) Then Exit Sub

            ' Get the grid object
            f = flexDemandEdit

            ' Have we a selected row
            If f.Row > 0 Then

                ' selected row
                r1 = f.Rows(f.Row)

                ' If not in the first column, update all selected fields
                If f.Col > 1 Then

                    ' Loop through the list copying the values
                    For i = f.Row To f.Rows.Count - 1
                        ' Get field value from selected row
                        f(i, f.Col) = r1(f.Col)
                        ' Each row is saved by its own update. Filling down from row 1 of a
                        ' 52-week grid runs 52 statements, and any DefaultYield recalculation
                        ' happens per row.
                        Me.UpdateDemandGrid(i, f.Col)

                    Next

                End If

            End If

        ElseIf e.KeyValue = Keys.Delete Then
            ' Check permission
            If Not HasPermission(ePermissionType.Delete, True) Then Exit Sub

            ' Get the grid object
            f = flexDemandEdit

            ' Have we any selected row
            If f.Row > 0 Then

                ' selected row
                r1 = f.Rows(f.Row)

                ' If not in the first column, update the selected field
                If f.Col > 1 Then

                    ' The cell is set to Nothing before saving, so UpdateDemandGrid writes this
                    ' empty value, and a yield-related column also recalculates DefaultYield.
                    r1(f.Col) = Nothing
                    Me.UpdateDemandGrid(r1.Index, f.Col)

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' The grid raises AfterEdit after the user commits a cell. The new value is already in the row
    ''' when UpdateDemandGrid reads it.
    ''' </summary>
    Private Sub flexDemandEdit_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexDemandEdit.AfterEdit
        UpdateDemandGrid(e.Row, e.Col)
    End Sub

    ''' <summary>
    ''' Empties every visible cell of the current row from column 2 onward and saves each cell
    ''' separately. Hidden columns, such as DemandSetupID, Transplanted and the fields of the other
    ''' crop type, keep their values. The button is enabled only when blnScreenDelete is set at
    ''' load.
    ''' </summary>
    Private Sub btnClearRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearRow.Click

        ' Clear the selected row
        Dim intCol As Integer

        With flexDemandEdit

            ' Have we any selected row
            If .Row > 0 Then

                ' selected row
                Dim r1 As Row = .Rows(.Row)

                ' Clear all the demand values
                For intCol = 2 To .Cols.Count - 1
                    ' Only visible columns are cleared, so the row still keeps the values that the
                    ' grid hides for its crop type.
                    If .Cols(intCol).Visible Then
                        r1(intCol) = Nothing
                        Me.UpdateDemandGrid(r1.Index, intCol)
                    End If
                Next

            End If

        End With


    End Sub

    Private Sub flexDemandEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexDemandEdit.Click

    End Sub
End Class

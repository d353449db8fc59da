' Lets the user pick a consignment item from a grouped tree grid, pick or start a harvest
' allocation for it, edit that allocation's header fields, and tick field croppings in a second
' grid to allocate them to it. Control flows from FillPreviousGrid to the selected item
' (lngConsignmentItemID), then BindConsignment fills the allocation combo. The chosen allocation
' (lngHarvestAllocationID) goes to BindAllocation, which loads the header and calls FillItemsGrid.
' Header edits save at once through SaveAllocation, and each grid edit writes its own row in the
' AfterEdit handler. The flags bIsLoading, blnBinding and blnFilling are shared guards that make
' the change handlers return while controls are being filled from code, so filling a control never
' triggers a save or a nested rebind.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.LocalizationFunctions

Public Class frmHarvestAllocation

    ''' <summary>
    ''' Stays True until Load has set up every control and bound the consignment. While it is set,
    ''' FillPreviousGrid and the checkbox handlers return at once, so the defaults assigned during
    ''' Load do not run the consignment query several times.
    ''' </summary>
    Dim bIsLoading As Boolean = True

    ''' <summary>
    ''' True while the allocation combo or the header controls are being filled from code.
    ''' tscboAllocation_SelectedIndexChanged and SaveAllocation both exit while it is set, so values
    ''' loaded into the combos are neither rebound nor written back half-loaded.
    ''' </summary>
    Dim blnBinding As Boolean = False
    ''' <summary>
    ''' True while flexPrevious is being rebuilt, so RowColChange ignores the cursor moves caused by
    ''' adding rows and by the explicit Select at the end of the fill.
    ''' </summary>
    Dim blnFilling As Boolean = False

    ''' <summary>
    ''' The consignment item being worked on; zero (Nothing) means none. It is set from
    ''' gConsignmentID during Load, by FillPreviousGrid when none is set yet, or by RowColChange
    ''' when the user moves to another row.
    ''' </summary>
    Dim lngConsignmentItemID As Long
    ''' <summary>
    ''' The allocation shown in the header; zero means a new, unsaved allocation. SaveAllocation
    ''' inserts when it is zero and then stores the new identity here, so later saves and grid edits
    ''' update that row and link items to it.
    ''' </summary>
    Dim lngHarvestAllocationID As Long

    ''' <summary>
    ''' One-based list of flexHarvestAllocation column names that become editable on allocated rows.
    ''' It is rebuilt from the result columns on each FillItemsGrid and read by FormatEditCols.
    ''' </summary>
    Private iEditCols As New Collection
    ''' <summary>
    ''' Leftmost editable column index (Allocated excluded) found by the last FormatEditCols call.
    ''' AfterEdit scrolls the grid to it after inserting a new item row.
    ''' </summary>
    Private iEditLeftCol As Integer

    ''' <summary>
    ''' Tied to flexHarvestAllocation: reapplies the stored column layout after each fill and tells
    ''' AfterEdit whether the edited column may auto-size.
    ''' </summary>
    Private myGridSettings As Common.clsGridSettings

    Private Sub frmHarvestAllocation_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' cboHarvestCrew_SelectedIndexChanged puts the chosen crew in this global while the form
        ' is open; it is reset here so the last choice does not outlive the form.
        gHarvestCrewID = 0
    End Sub

    Private Sub frmHarvestAllocation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim i As Integer
        Dim cStyle As C1.Win.C1FlexGrid.CellStyle

        Try
            InitialiseModule()

            '// Assign any settings we stored in the database to the grid
            Common.GridFunctions.FormatGrid(flexPrevious)

            With cboShow

                ' The order of these three entries matters: FillPreviousGrid reads SelectedIndex
                ' 0, 1 and 2 as consignment, supplier and order-date grouping. Setting
                ' SelectedIndex fires cboShow_SelectedIndexChanged, but FillPreviousGrid returns
                ' because bIsLoading is still True.
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption(95), , , , 0))
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption(92), , , , 0))
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption(96), , , , 0))
                .SelectedIndex = 0

            End With

            ' The default listing window runs from a week back to two days ahead. Setting dtpFrom
            ' fires its ValueChanged handler, which does nothing yet because the form is still
            ' loading. dtpTo has no handler here, so a later change to it only takes effect on the
            ' next refresh.
            dtpTo.Value = Date.Today.AddDays(2)
            dtpFrom.Value = Date.Today.AddDays(-7)

            Common.GridFunctions.FormatGrid(flexHarvestAllocation, UserGlobals.blnScreenEdit)
            flexHarvestAllocation.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.SingleColumn
            flexHarvestAllocation.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Columns

            ' Adds one style per QA score, named by QAScoreText(i) and coloured by
            ' QAScoreColour(i). FillItemsGrid applies these styles by that text to the QAScore
            ' cells.
            For i = 1 To 3
                cStyle = flexHarvestAllocation.Styles.Add(QAScoreText(i), "Normal")
                cStyle.BackColor = QAScoreColour(i)
            Next
            ' The Editable style's yellow background is what flexHarvestAllocation_BeforeEdit
            ' tests to allow an edit, so FormatEditCols painting a cell with it is what makes the
            ' cell editable. SafeToday marks EHD dates on or after the harvest date, and
            ' Unconfirmed marks rows whose Unconfirmed value is null.
            cStyle = flexHarvestAllocation.Styles.Add("Editable", "Normal")
            cStyle.BackColor = Color.Yellow
            cStyle = flexHarvestAllocation.Styles.Add("SafeToday", "Normal")
            cStyle.ForeColor = Color.Red
            cStyle = flexHarvestAllocation.Styles.Add("Unconfirmed", "Normal")
            cStyle.ForeColor = Color.White
            cStyle.BackColor = Color.Red

            ' Built after the styles are added and before any fill, because FillItemsGrid calls
            ' LoadGridSettings on it.
            myGridSettings = New Common.clsGridSettings(flexHarvestAllocation)

            ' The crew combo must be filled before any allocation is bound, because BindAllocation
            ' selects combo entries by matching item IDs against the stored values.
            FillHarvestCrewCombo()

            ' Priority entries 1 to 20 carry their number as the ID, which is what BindAllocation
            ' matches and SaveAllocation stores. BindAllocation picks index 0 (priority 1) for a
            ' new allocation.
            For i = 1 To 20
                cboPriority.Items.Add(New RentaRio.FlatComboBoxItem(i.ToString, , , , i))
            Next

            ' When a consignment was passed in through gConsignmentID and its OrderStatus is above
            ' 1, its first item with RecordStatus below 201 becomes the starting item.
            ' FillPreviousGrid then looks for that item's row and selects it instead of the first
            ' row.
            If gConsignmentID > 0 Then
                If NullToZero(PMdb.DLookup("OrderStatus", "PM_Consignment", "ConsignmentID = " & gConsignmentID)) > 1 Then
                    lngConsignmentItemID = NullToZero(PMdb.DLookup("ConsignmentItemID", "PM_ConsignmentItems", "ConsignmentID = " & gConsignmentID & " AND RecordStatus < 201"))
                End If
            End If

            ' On first use both options default to True and are saved at once. Assigning Checked
            ' fires the CheckedChanged handlers, which return because bIsLoading is still set.
            If mySettings.OptionValue("ShowZeroQuantities") = Nothing Then
                mySettings.OptionValue("ShowZeroQuantities") = True
                mySettings.SaveNow()
            End If
            chkShowZeroQty.Checked = mySettings.OptionValue("ShowZeroQuantities")

            If mySettings.OptionValue("ShowAssessedCropsOnly") = Nothing Then
                mySettings.OptionValue("ShowAssessedCropsOnly") = True
                mySettings.SaveNow()
            End If
            chkShowAssessedCropsOnly.Checked = mySettings.OptionValue("ShowAssessedCropsOnly")

            '// Bind the consignment items
            BindConsignment()

            ' Must be cleared before FillPreviousGrid, which returns immediately while the form is
            ' loading.
            bIsLoading = False

            '// Fill the previous item grid
            FillPreviousGrid()

            ' Toolbar buttons follow the screen permissions. SaveAllocation also checks the add
            ' permission before inserting, because header changes autosave without using tbtnSave.
            tbtnNew.Enabled = UserGlobals.blnScreenAdd
            tbtnSave.Enabled = UserGlobals.blnScreenEdit

            tbtnCopy.Enabled = UserGlobals.blnScreenAdd

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAllocation_Load", eErrorLevel.medium)
        End Try

    End Sub

    Private Sub tbtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnClose.Click

        Forms.Remove(Me)

    End Sub

    ''' <summary>
    ''' Clearing the combo fires tscboAllocation_SelectedIndexChanged, which (when not binding)
    ''' zeroes the ID again and calls BindAllocation to blank the header, apply the default harvest
    ''' date and select priority 1. The next valid header save then inserts a new allocation.
    ''' </summary>
    Private Sub NewToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnNew.Click

        lngHarvestAllocationID = 0
        tscboAllocation.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' Refills the allocation combo with every allocation row of the current consignment item, then
    ''' selects pSelAllocationItemID when listed, or else the first entry. Selecting happens after
    ''' blnBinding is cleared, so SelectedIndexChanged loads that allocation through BindAllocation.
    ''' When the combo stays empty, the call at the end binds an empty header instead. Each path
    ''' therefore ends with a single BindAllocation.
    ''' </summary>
    Private Sub BindConsignment(Optional ByVal pSelAllocationItemID As Integer = 0)
        Dim cmd As SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataReader
        Dim sSQL As String
        Dim ctlCombo As ToolStripComboBox
        Dim cboItem As Common.SystemClasses.ComboBoxItem
        Dim cboSelectedItem As Common.SystemClasses.ComboBoxItem
        Dim sDisplayText As String

        ' Raised before clearing so the SelectedIndex = -1 and Items.Clear below do not fire a
        ' BindAllocation for a half-built list.
        blnBinding = True
        With tscboAllocation
            .SelectedIndex = -1
            lblCWDataWarning.Visible = False
            .Items.Clear()
        End With

        ' Reset so that an item with no allocations is treated as a new allocation.
        lngHarvestAllocationID = 0

        ' With no consignment item the combo stays empty. Only the labels are refreshed, and
        ' BindAllocation then clears nothing because it also checks the item ID.
        If lngConsignmentItemID = Nothing Then
            '// Nothing to do
        Else

            dr = Nothing

            Try

                '// Load the previous allocations
                sSQL = "SELECT * FROM VW_HarvestAllocation WHERE (ConsignmentItemID = @ConsignmentItemID)"
                cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                cmd.Parameters.AddWithValue("@ConsignmentItemID", lngConsignmentItemID)
                dr = cmd.ExecuteReader

                cboSelectedItem = Nothing

                ctlCombo = tscboAllocation
                ctlCombo.BeginUpdate()

                While dr.Read

                    '// Build the display item for that item
                    sDisplayText = dr("GroupName") & " (" & dr("HarvestDate") & ")"

                    ' Each entry shows "GroupName (HarvestDate)" and carries HarvestAllocationID
                    ' as its ID, which tscboAllocation_SelectedIndexChanged copies into
                    ' lngHarvestAllocationID.
                    cboItem = New Common.SystemClasses.ComboBoxItem(sDisplayText, dr("HarvestAllocationID"))
                    ctlCombo.Items.Add(cboItem)

                    ' Picks the entry to reselect. For example, after a new allocation is saved
                    ' with identity 57, tbtnSave_Click calls BindConsignment(57), and the new
                    ' entry is matched here.
                    If cboItem.ID = pSelAllocationItemID Then cboSelectedItem = cboItem

                End While
                ctlCombo.EndUpdate()
                ctlCombo = Nothing

                dr.Close()
                ' Cleared here, before the selection below, so the SelectedIndexChanged handler
                ' runs and binds the chosen allocation. The Finally clears it again for the error
                ' paths.
                blnBinding = False

                '// Now see if we have to refresh the items grid
                With tscboAllocation
                    If .Items.Count > 0 Then
                        If cboSelectedItem Is Nothing Then
                            .SelectedIndex = 0
                        Else
                            .SelectedItem = cboSelectedItem
                        End If
                    End If
                End With

            Catch sqx As SqlClient.SqlException

                ErrLog.WriteToErrLog(sqx, "frmHarvestAllocation BindConsignment SqlException", eErrorLevel.high)

            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmHarvestAllocation BindConsignment", eErrorLevel.medium)

            Finally

                blnBinding = False
                If dr Is Nothing = False Then
                    If dr.IsClosed = False Then dr.Close()
                End If

            End Try

        End If

        ' Called in every case, so the quantity labels always match the current item, including
        ' when it is zero.
        RefreshAllocationQuantity()

        ' Only reached with no selection: either no allocations exist or the list could not be
        ' read. BindAllocation then shows an empty header for a new allocation.
        If tscboAllocation.SelectedIndex = -1 Then BindAllocation()

    End Sub

    ''' <summary>
    ''' Fills the stock and quantity labels for the current consignment item from VW_Consignments
    ''' and colours the allocated figure. It then raises QuantityAccepted to the allocated total. It
    ''' is called after binding and after every grid edit, so the totals follow each allocation
    ''' change.
    ''' </summary>
    Private Sub RefreshAllocationQuantity()
        Dim cmd As SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataReader = Nothing
        Dim sSQL As String

        ' Labels are cleared first, so they stay blank when no view row matches, for example when
        ' no item is selected.
        lblStockCode.Text = ""
        lblQuantityRequired.Text = ""
        lblUnitQuantity.Text = ""
        lblQuantityAllocated.Text = ""
        lblQuantityAllocated.ForeColor = SystemColors.ControlText
        lblQuantityWarning.Visible = False

        Try

            '// Load the header from Consignment Items
            sSQL = "SELECT * FROM VW_Consignments WHERE (ConsignmentItemID = @ConsignmentItemID)"
            cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
            cmd.Parameters.AddWithValue("@ConsignmentItemID", lngConsignmentItemID)

            dr = cmd.ExecuteReader
            If dr.Read = True Then

                lblStockCode.Text = dr("StockCode") & ": " & dr("Description")
                lblQuantityRequired.Text = myCaptions.ReadDBCaption("Quantity") & ": " & dr("Quantity") & " " & dr("UnitName")

                ' The unit-quantity line is only shown when the item has a positive UnitQuantity.
                If NullToZero(dr("UnitQuantity"), 0) > 0 Then lblUnitQuantity.Text = myCaptions.ReadDBCaption("UnitQuantity") & ": " & dr("UnitQuantity") & " " & dr("UnitDescription")

                lblQuantityAllocated.Text = myCaptions.ReadDBCaption("QuantityAllocated") & ": " & NullToZero(dr("TotalAllocated"), 0) & " (" & myCaptions.ReadCaption(107) & ": " & dr("TotalOutstanding") & ")"

                ' Colour rule: nothing allocated uses QAScoreColour(3), some still outstanding
                ' uses QAScoreColour(2), and fully allocated uses QAScoreColour(1). A negative
                ' TotalOutstanding (over-allocation, for example -20) also shows
                ' lblQuantityWarning.
                If NullToZero(dr("TotalAllocated"), 0) = 0 Then
                    lblQuantityAllocated.ForeColor = QAScoreColour(3)
                ElseIf dr("TotalOutstanding") > 0 Then
                    lblQuantityAllocated.ForeColor = QAScoreColour(2)
                Else
                    lblQuantityAllocated.ForeColor = QAScoreColour(1)
                    If dr("TotalOutstanding") < 0 Then lblQuantityWarning.Visible = True
                End If

            End If
            dr.Close()

            '// If the TotalAllocated is greater than the quantity accepted then we have reached our target
            sSQL = "UPDATE VW_Consignments SET QuantityAccepted = TotalAllocated WHERE (ConsignmentItemID = @ConsignmentItemID) AND (TotalAllocated > QuantityAccepted) OR (ConsignmentItemID = @ConsignmentItemID) AND (QuantityAccepted IS NULL)"
            ' AND binds tighter than OR, so the UPDATE matches this item when TotalAllocated
            ' exceeds QuantityAccepted or when QuantityAccepted is null. It only ever raises the
            ' value: accepted 80 with 100 allocated becomes 100, while accepted 120 with 100
            ' allocated is left alone.
            cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
            cmd.Parameters.AddWithValue("@ConsignmentItemID", lngConsignmentItemID)
            cmd.ExecuteNonQuery()

        Catch sqx As SqlClient.SqlException

            ErrLog.WriteToErrLog(sqx, "frmHarvestAllocation RefreshAllocationQuantity SqlException", eErrorLevel.high)

        Catch ex As Exception

            ErrLog.WriteToErrLog(ex, "frmHarvestAllocation RefreshAllocationQuantity", eErrorLevel.medium)

        Finally

            If dr Is Nothing = False Then
                If dr.IsClosed = False Then dr.Close()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Loads the selected allocation into the header controls of grpAllocation, or resets them to
    ''' defaults for a new one. For a saved allocation it then fills the items grid and checks how
    ''' stale the supplier's farm data is. blnBinding is held for the whole call so the control
    ''' change events it triggers do not autosave.
    ''' </summary>
    Private Sub BindAllocation()
        Dim ctrl As Control
        Dim ctrlCombo As RentaRio.FlatComboBox
        Dim ctrlDate As DateTimePicker
        Dim ctrlText As TextBox

        Dim item As RentaRio.FlatComboBoxItem
        Dim cmd As SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataReader
        Dim sSQL As String
        Dim i As Integer
        Dim dTemp As Date
        Dim iItemDiff As Integer

        blnBinding = True
        Hourglass(True)
        ' The items grid stays hidden unless FillItemsGrid runs, and only that method's Finally
        ' shows it again. A new allocation therefore shows no crop list until it has been saved.
        flexHarvestAllocation.Visible = False

        lblCWDataWarning.Visible = False

        If lngConsignmentItemID = Nothing Then
            lngHarvestAllocationID = 0

            '// Nothing to bind
        Else

            dr = Nothing

            Try

                ' A new allocation: every text box, combo and date picker placed directly in
                ' grpAllocation is blanked, whatever its Tag.
                If lngHarvestAllocationID = Nothing Then

                    '// Nothing to bind, just clear the fields
                    flexHarvestAllocation.Visible = False

                    For Each ctrl In grpAllocation.Controls

                        If TypeOf ctrl Is TextBox Then
                            ctrlText = DirectCast(ctrl, TextBox)
                            ctrlText.Text = ""
                        ElseIf TypeOf ctrl Is RentaRio.FlatComboBox Then
                            ctrlCombo = DirectCast(ctrl, RentaRio.FlatComboBox)
                            ctrlCombo.SelectedIndex = -1
                        ElseIf TypeOf ctrl Is DateTimePicker Then
                            ctrlDate = DirectCast(ctrl, DateTimePicker)
                            ctrlDate.Value = Date.Today
                        End If

                    Next

                    '// Set the fields to the defaults
                    dTemp = PMdb.DLookup("DateRequired", "VW_Consignments", "ConsignmentItemID = " & lngConsignmentItemID)
                    ' The harvest date defaults to the item's DateRequired only when that date is
                    ' after today. Otherwise it stays on today, as set by the clearing loop above.
                    ' For example, a required date of tomorrow is used, but yesterday's is not.
                    If dTemp > Date.Today Then dtpHarvest.Value = FormatDateTime(dTemp, DateFormat.ShortDate)


                End If
                ' A separate If, not an ElseIf, so a zero ID takes the Else branch below and gets
                ' the default priority.
                If lngHarvestAllocationID > 0 Then

                    '// Load this Allocation Item
                    sSQL = "SELECT * FROM PM_HarvestAllocation WHERE (HarvestAllocationID = @HarvestAllocationID)"
                    cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                    cmd.Parameters.AddWithValue("@HarvestAllocationID", lngHarvestAllocationID)
                    dr = cmd.ExecuteReader
                    dr.Read()

                    '// Next, the three source forms
                    For Each ctrl In grpAllocation.Controls
                        ' Each header control's Tag holds the PM_HarvestAllocation column it
                        ' shows. SaveAllocation writes back through the same Tag mapping, so a new
                        ' header control needs a Tag naming a real column, or an empty Tag to be
                        ' ignored.
                        If CStr(ctrl.Tag) <> "" Then

                            If TypeOf ctrl Is TextBox Then
                                ctrlText = DirectCast(ctrl, TextBox)
                                ' Concatenating with "" turns a DBNull column into an empty string
                                ' instead of failing the assignment.
                                ctrlText.Text = "" & dr.Item(CStr(ctrlText.Tag))
                            ElseIf TypeOf ctrl Is RentaRio.FlatComboBox Then
                                ctrlCombo = DirectCast(ctrl, RentaRio.FlatComboBox)
                                If IsNull(dr.Item(ctrlCombo.Tag)) Then
                                    ctrlCombo.Text = ""
                                    ctrlCombo.SelectedIndex = -1
                                Else
                                    ' Combos are matched on the stored ID, not on display text, so
                                    ' the value loads correctly even when two entries share a
                                    ' caption.
                                    For i = 0 To ctrlCombo.Items.Count - 1
                                        item = DirectCast(ctrlCombo.Items(i), RentaRio.FlatComboBoxItem)
                                        If item.ID = dr.Item(ctrlCombo.Tag) Then
                                            ctrlCombo.SelectedItem = item
                                            Exit For
                                        End If
                                    Next
                                End If
                            ElseIf TypeOf ctrl Is DateTimePicker Then
                                ctrlDate = DirectCast(ctrl, DateTimePicker)
                                ctrlDate.Value = dr.Item(CStr(ctrlDate.Tag))
                            End If

                        End If
                    Next
                    ' Closed before FillItemsGrid, which opens its own reader on the same PMdb.cnn
                    ' connection.
                    dr.Close()


                    '// Get the items allocated to this Allocation Item
                    FillItemsGrid()

                    '// Now check for Cropwalker updates
                    sSQL = "SELECT    DATEDIFF(d, DMSData.dbo.PM_Users.LastUpdate, GETDATE()) AS DaysSinceUpdate " & _
"FROM         dbo.PM_HarvestAllocation INNER JOIN " & _
                      "dbo.PM_ConsignmentItems ON dbo.PM_HarvestAllocation.ConsignmentItemID = dbo.PM_ConsignmentItems.ConsignmentItemID INNER JOIN " & _
                      "dbo.PM_Consignment ON dbo.PM_ConsignmentItems.ConsignmentID = dbo.PM_Consignment.ConsignmentID INNER JOIN " & _
                      "dbo.VW_CW_FarmInfo ON dbo.PM_Consignment.SupplierID = dbo.VW_CW_FarmInfo.SupplierID INNER JOIN " & _
                      "DMSData.dbo.PM_Users ON dbo.VW_CW_FarmInfo.UserID = DMSData.dbo.PM_Users.UserID " & _
"WHERE dbo.PM_HarvestAllocation.HarvestAllocationID = @HarvestAllocationID"

                    ' The query returns the days since the linked farm-data user of the
                    ' consignment's supplier was last updated; no linked user gives null, which
                    ' becomes 0. The warning only appears when the grace-period setting is above 0
                    ' and the gap exceeds it. For example, with a grace period of 7 days, 10 days
                    ' warns but 7 days does not.
                    cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                    cmd.Parameters.AddWithValue("@HarvestAllocationID", lngHarvestAllocationID)
                    iItemDiff = NullToZero(cmd.ExecuteScalar)
                    If myConfig.GetSetting(clsConfig.eOptionID.opt_CWUpdateGracePeriod) > 0 Then
                        If iItemDiff > myConfig.GetSetting(clsConfig.eOptionID.opt_CWUpdateGracePeriod) Then
                            lblCWDataWarning.Text = "Warning! Cropwalker data hasn't been updated recently (" & iItemDiff & " days)"
                            lblCWDataWarning.Visible = True
                        End If
                    End If

                Else
                    '// New item
                    cboPriority.SelectedIndex = 0
                End If

            Catch sqx As SqlClient.SqlException

                ErrLog.WriteToErrLog(sqx, "frmHarvestAllocation BindAllocation SqlException", eErrorLevel.high)

            Catch ex As Exception

                ErrLog.WriteToErrLog(ex, "frmHarvestAllocation BindAllocation", eErrorLevel.medium)

            Finally

                If dr Is Nothing = False Then
                    If dr.IsClosed = False Then dr.Close()
                End If

            End Try

        End If

        ' Runs on every path, including the no-item path, so the cursor and the binding guard are
        ' always released.
        Hourglass(False)
        blnBinding = False

    End Sub

    ''' <summary>
    ''' After saving, a new allocation (combo still unselected) is found by rebinding the
    ''' consignment with the new ID so it appears and is selected. An existing allocation is simply
    ''' reloaded, which also rebuilds the items grid after a harvest-date change.
    ''' </summary>
    Private Sub tbtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnSave.Click

        Try

            SaveAllocation()

            If tscboAllocation.SelectedIndex = -1 Then
                BindConsignment(lngHarvestAllocationID)
            Else
                BindAllocation()
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAllocation tbtnSave_Click", eErrorLevel.high)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the header controls to PM_HarvestAllocation, inserting when lngHarvestAllocationID is
    ''' zero and updating otherwise. It is called by the Save button and, with bSilent True, by the
    ''' crew, priority and comments handlers as an autosave. A crew and a consignment item are both
    ''' required; otherwise a message is shown and nothing is written.
    ''' </summary>
    Private Sub SaveAllocation(Optional ByVal bSilent As Boolean = False)
        Dim ctrl As Control
        Dim ctrlCombo As RentaRio.FlatComboBox
        Dim ctrlDate As DateTimePicker
        Dim ctrlText As TextBox

        Dim cmd As SqlClient.SqlCommand
        Dim cmdAlloc As SqlClient.SqlCommand
        Dim drAlloc As SqlClient.SqlDataReader
        Dim sFieldName As String
        Dim sSQL As String
        Dim dtOrig As Date
        Dim iItemCount As Integer
        Dim clsCommand As Common.clsColumnList

        ' Autosave handlers also fire while BindAllocation loads values into the controls. This
        ' guard keeps those events from writing the half-loaded header back.
        If blnBinding Then Exit Sub

        ' Creating a record needs the add permission; updating an existing one is not checked
        ' here.
        If lngHarvestAllocationID = Nothing Then
            If UserGlobals.HasPermission(ePermissionType.canScreenAdd, True) = False Then Exit Sub
        End If

        If cboHarvestCrew.SelectedIndex = -1 Then
            MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Exclamation, MyApp)
            cboHarvestCrew.Focus()

        ElseIf lngConsignmentItemID = Nothing Then

            MsgBox(myCaptions.ReadCaption("MSG_0029"), MsgBoxStyle.Exclamation, MyApp)
            flexPrevious.Focus()

        Else

            '// If we are saving an existing allocation, then see if we need to delete all the allocation items
            '// as the date has been changed
            Try

                ' The items grid is built for one harvest date, since FillItemsGrid passes that
                ' date to its query. When the date of a saved allocation changes and it has live
                ' items (RecordStatus below 201), the user chooses between keeping the old date
                ' and closing all those items.
                If lngHarvestAllocationID > 0 Then
                    sSQL = "SELECT HarvestDate FROM PM_HarvestAllocation WHERE (HarvestAllocationID = @HarvestAllocationID)"
                    cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                    cmd.Parameters.AddWithValue("@HarvestAllocationID", lngHarvestAllocationID)
                    dtOrig = cmd.ExecuteScalar

                    If dtOrig <> dtpHarvest.Value Then

                        sSQL = "SELECT COUNT(HarvestAllocationItemID) FROM PM_HarvestAllocationItems WHERE (HarvestAllocationID = @HarvestAllocationID) AND (RecordStatus < 201)"
                        cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                        cmd.Parameters.AddWithValue("@HarvestAllocationID", lngHarvestAllocationID)
                        iItemCount = NullToZero(cmd.ExecuteScalar)

                        If iItemCount > 0 Then
                            If MessageBox.Show(myCaptions.ReadCaption("MSG_0143"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                ' Declining puts the picker back to the stored date, so the save
                                ' below rewrites the original date and the items stay live.
                                dtpHarvest.Value = dtOrig
                            Else

                                '// Mark the existing items as closed
                                sSQL = "UPDATE PM_HarvestAllocationItems SET RecordStatus = 201 WHERE (HarvestAllocationID = @HarvestAllocationID) AND (RecordStatus < 201)"
                                ' Accepting sets every live item of this allocation to 201, the
                                ' status the queries in this form treat as closed. The save then
                                ' continues with the new date.
                                cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                                cmd.Parameters.AddWithValue("@HarvestAllocationID", lngHarvestAllocationID)
                                cmd.ExecuteNonQuery()

                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                ' A failure in this check is only logged; the header save below still runs.
                ErrLog.WriteToErrLog(ex, "frmHarvestAllocation SaveAllocation Validate harvest date", eErrorLevel.medium)
            End Try

            Try

                ' Collects column/value pairs for PM_HarvestAllocation from every grpAllocation
                ' control whose Tag names a column.
                clsCommand = New Common.clsColumnList("PM_HarvestAllocation")

                For Each ctrl In grpAllocation.Controls
                    If CStr(ctrl.Tag) <> "" Then

                        sFieldName = CStr(ctrl.Tag)

                        If TypeOf ctrl Is TextBox Then
                            ctrlText = DirectCast(ctrl, TextBox)
                            ' Blank or whitespace-only text is stored as NULL, not as an empty
                            ' string.
                            If Trim(ctrlText.Text) = "" Then
                                clsCommand.AddFieldValue(sFieldName, DBNull.Value)
                            Else
                                clsCommand.AddFieldValue(sFieldName, ctrlText.Text)
                            End If

                        ElseIf TypeOf ctrl Is DateTimePicker Then
                            ctrlDate = DirectCast(ctrl, DateTimePicker)
                            clsCommand.AddFieldValue(sFieldName, ctrlDate.Value)

                        ElseIf TypeOf ctrl Is RentaRio.FlatComboBox Then
                            ctrlCombo = DirectCast(ctrl, RentaRio.FlatComboBox)
                            ' An unselected combo stores NULL; otherwise the selected item's ID,
                            ' which is the value BindAllocation matches when reloading.
                            If ctrlCombo.SelectedIndex <> -1 Then
                                clsCommand.AddFieldValue(sFieldName, ctrlCombo.SelectedItem.ID)
                            Else
                                clsCommand.AddFieldValue(sFieldName, DBNull.Value)
                            End If

                        End If

                    End If
                Next

                ' Every save stamps the user and the machine name alongside the header values.
                clsCommand.AddFieldValue("UserID", gUserID)
                clsCommand.AddFieldValue("MachineName", My.Computer.Name)

                ' Only a new allocation gets the consignment item link and an AllocationNo. The
                ' number is one above the largest in the whole table, not per consignment: an
                ' empty table gives 1, and a maximum of 41 gives 42.
                If lngHarvestAllocationID = Nothing Then
                    '// Adding a new allocation

                    clsCommand.AddFieldValue("ConsignmentItemID", lngConsignmentItemID)

                    '// First, get the next Allocation number
                    iItemCount = 0
                    sSQL = "SELECT MAX(AllocationNo) FROM PM_HarvestAllocation"
                    cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                    drAlloc = cmd.ExecuteReader
                    If drAlloc.Read Then
                        iItemCount = NullToZero(drAlloc.Item(0))
                    End If
                    drAlloc.Close()
                    iItemCount += 1
                    clsCommand.AddFieldValue("AllocationNo", iItemCount)

                    ' ExecuteAppend returns the new HarvestAllocationID. Keeping it here makes the
                    ' next autosave an update, and lets AfterEdit link new items to this
                    ' allocation.
                    lngHarvestAllocationID = clsCommand.ExecuteAppend(PMdb.cnn, "HarvestAllocationID")

                Else
                    ' Updates only this allocation, keyed on its ID; AllocationNo and
                    ' ConsignmentItemID are not rewritten.
                    sSQL = clsCommand.BuildUpdateCommand("HarvestAllocationID = " & lngHarvestAllocationID)
                    cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                    cmd.ExecuteNonQuery()
                End If


                '// Fill the trace date codes
                cmdAlloc = New SqlClient.SqlCommand
                ' APP_FillTraceDateCodes runs after every successful insert or update, with
                ' @FillHarvestAllocation set to 1.
                With cmdAlloc
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "APP_FillTraceDateCodes"
                    .Parameters.AddWithValue("@FillHarvestAllocation", 1)
                    .ExecuteNonQuery()
                End With

                ' Autosaves stay quiet; only the Save button shows the confirmation.
                If bSilent = False Then
                    MessageBox.Show(myCaptions.ReadCaption("MSG_0111"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch sqx As SqlClient.SqlException
                ErrLog.WriteToErrLog(sqx, "frmHarvestAllocation SaveAllocation SqlException", eErrorLevel.veryhigh)

            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmHarvestAllocation SaveAllocation", eErrorLevel.high)
            End Try


        End If

    End Sub

    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboHarvestCrew.GotFocus, txtComments.GotFocus, cboPriority.GotFocus
        ' Late-bound: any of the listed controls turns yellow while focused and goes back to the
        ' window colour in ctrl_LostFocus.
        sender.BackColor = Color.Yellow
    End Sub

    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboHarvestCrew.LostFocus, txtComments.LostFocus, cboPriority.LostFocus
        sender.BackColor = SystemColors.Window
    End Sub

    ''' <summary>
    ''' Rebuilds flexPrevious as a tree of consignment items in the date range, grouped by the
    ''' cboShow choice, and then binds the current item's row or the first one. Each query puts the
    ''' grouping column first and ConsignmentID and ConsignmentItemID in columns 1 and 2, which the
    ''' hidden columns, the tree and the row-selection code below all depend on.
    ''' </summary>
    Private Sub FillPreviousGrid()
        Dim row As C1.Win.C1FlexGrid.Row
        Dim cmd As SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataReader = Nothing
        Dim sSQL, sWHERE As String
        Dim i As Integer

        ' While the form is loading this returns at once; Load calls it once loading is finished.
        If bIsLoading Then Exit Sub

        blnFilling = True

        '// Clear the grid and the allocations grid
        flexPrevious.Rows.Count = 0

        Try

            sSQL = ""
            ' Lists items ordered between the two pickers, with OrderStatus above 1 and a farm
            ' set. The checkboxes add the zero-quantity filter and the "no allocations yet" filter
            ' (a null AllocationCount counts as 0).
            sWHERE = "(OrderDate BETWEEN " & SQLDate(dtpFrom.Value, True) & " AND " & SQLDate(EndOfDate(dtpTo.Value), True) & ") AND (OrderStatus > 1) AND (PMFarmID IS NOT NULL)"
            If Not chkShowZeroQty.Checked Then sWHERE &= " AND Quantity>0"

            If chkUnallocated.Checked Then sWHERE &= " AND (ISNULL(AllocationCount,0) = 0)"

            ' Each query's ORDER BY starts with its first column, which the Subtotal below needs
            ' so that equal values sit in consecutive rows. Only the consignment query returns
            ' DateRequired, which only that case's node captions use.
            Select Case cboShow.SelectedIndex

                Case 0 '// Consignment
                    sSQL = "SELECT ConsignmentNo, ConsignmentID, ConsignmentItemID, SupplierName, OrderDate, StockCode, Description, Quantity, " & _
                        "UnitQuantity, TotalAllocated, DateRequired, DeliveryName " & _
                        "FROM VW_Consignments WHERE " & sWHERE & " ORDER BY ConsignmentNo DESC"

                Case 1 '// Supplier
                    sSQL = "SELECT SupplierName, ConsignmentID, ConsignmentItemID, ConsignmentNo, OrderDate, StockCode, Description, Quantity, " & _
                        "UnitQuantity, TotalAllocated , DeliveryName " & _
                        "FROM VW_Consignments WHERE " & sWHERE & " ORDER BY SupplierName, ConsignmentNo DESC"

                Case 2 '// Order date
                    sSQL = "SELECT OrderDate, ConsignmentID, ConsignmentItemID, ConsignmentNo, " & _
                        "SupplierName, StockCode, Description, " & _
                        "Quantity, UnitQuantity, " & _
                        "TotalAllocated, DeliveryName " & _
                        "FROM VW_Consignments WHERE " & sWHERE & " ORDER BY OrderDate DESC"
            End Select


            Hourglass(True)

            cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)

            dr = cmd.ExecuteReader

            With flexPrevious
                .Redraw = False
                .Clear()
                .Rows.Count = 0

                ' Column count follows the query. Columns 1 and 2 (the two IDs) are hidden but
                ' still read by RowColChange and the selection loop.
                .Cols.Count = dr.FieldCount
                .Cols(1).Visible = False
                .Cols(2).Visible = False

                '// Add the header row
                row = .Rows.Add
                For i = 0 To dr.FieldCount - 1

                    row(i) = myCaptions.ReadDBCaption(dr.GetName(i))
                    .Cols(i).Name = dr.GetName(i)

                Next
                ' One fixed header row keeps captions out of the data and the tree, so data starts
                ' at row 1 and the loops below skip row 0.
                .Rows.Fixed = 1    ' This is very important.


                If dr.HasRows Then
                    Do While dr.Read

                        row = .Rows.Add

                        For i = 0 To dr.FieldCount - 1
                            row(i) = dr(i)
                        Next

                    Loop
                End If

                '=======================================================================================================
                '// Subtotals
                .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Complete
                .Tree.Column = 0
                flexPrevious.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Nodes

                ' AggregateEnum.None with group-on column 0 inserts one node row above each run of
                ' equal values in column 0 and totals nothing. Its caption is "<column 0 header>:
                ' <value>".
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.None, 0, 0, 1, .GetData(0, 0) & ": " & "{0}")

                ' Each grouping hides its grouping column and moves the tree to another column. It
                ' then rewrites each node row's caption in that column from the first data row
                ' under it (row i + 1). For consignment grouping the caption reads "ConsignmentNo
                ' SupplierName (DateRequired)   DeliveryName".
                Select Case cboShow.SelectedIndex

                    Case 0 '// Consignment
                        .Cols("SupplierName").Visible = False
                        .Cols("OrderDate").Visible = False
                        .Cols("DateRequired").Visible = False

                        .Tree.Column = .Cols("StockCode").Index

                        .Cols("ConsignmentNo").Visible = False

                        For i = 0 To .Rows.Count - 1
                            If .Rows(i).IsNode Then
                                .Item(i, "StockCode") = .Item(i + 1, "ConsignmentNo") & " " & .Item(i + 1, "SupplierName") & " (" & .Item(i + 1, "DateRequired") & ")" & "   " & .Item(i + 1, "DeliveryName")
                            End If
                        Next

                    Case 1 '// Supplier
                        .Cols("SupplierName").Visible = False

                        .Tree.Column = .Cols("ConsignmentNo").Index

                        For i = 0 To .Rows.Count - 1
                            If .Rows(i).IsNode Then
                                .Item(i, "ConsignmentNo") = .Item(i + 1, "SupplierName")
                            End If
                        Next

                    Case 2 '// Order date
                        .Cols("OrderDate").Visible = False

                        .Tree.Column = .Cols("ConsignmentNo").Index

                        For i = 0 To .Rows.Count - 1
                            If .Rows(i).IsNode Then
                                .Item(i, "ConsignmentNo") = .Item(i + 1, "OrderDate")
                            End If
                        Next

                End Select

                ' Applies the stored collapse choice, defaulting to expanded. The zero-quantity
                ' choice is also copied into settings here; chkShowZeroQty_CheckedChanged saves it
                ' after this returns.
                If mySettings.OptionValue("HarvestAllocationCollapsed") = Nothing Then mySettings.OptionValue("HarvestAllocationCollapsed") = False

                mySettings.OptionValue("ShowZeroQuantities") = chkShowZeroQty.Checked

                If CBool(mySettings.OptionValue("HarvestAllocationCollapsed")) = True Then

                    For i = 0 To .Rows.Count - 1
                        If .Rows(i).IsNode Then
                            .Rows(i).Node.Collapsed = True
                        End If
                    Next

                End If

                ' Sizes all columns over every row, node captions included, with a two-pixel extra
                ' width.
                .AutoSizeCols(0, 0, .Rows.Count - 1, .Cols.Count - 1, 2)

            End With

            dr.Close()

            ' Picks the row to bind once the reader is closed. With no current item it takes the
            ' first row with a positive ID in column 2. Otherwise it reselects the row holding the
            ' current item. If the current item is no longer listed, nothing is rebound and the
            ' header keeps showing it. blnFilling is still set, so the Select does not fire a
            ' rebind, and BindConsignment is called directly instead.
            For Each row In flexPrevious.Rows
                If row.Index = 0 Then Continue For

                If lngConsignmentItemID = Nothing And NullToZero(row.Item(2)) > 0 Then
                    lngConsignmentItemID = NullToZero(row.Item(2))
                    flexPrevious.Select(row.Index, 2)
                    BindConsignment()
                    Exit For
                ElseIf lngConsignmentItemID <> Nothing AndAlso NullToZero(row.Item(2)) = lngConsignmentItemID Then
                    flexPrevious.Select(row.Index, 2)
                    BindConsignment()
                    Exit For
                End If
            Next

        Catch sqx As SqlClient.SqlException
            ErrLog.WriteToErrLog(sqx, "frmHarvestAllocation FillPreviousGrid SqlException", eErrorLevel.high)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAllocation FillPreviousGrid", eErrorLevel.medium)
        Finally
            If dr Is Nothing = False Then
                If dr.IsClosed = False Then dr.Close()
            End If
            flexPrevious.Redraw = True
            blnFilling = False
            Hourglass(False)
        End Try

    End Sub

    Private Sub cboShow_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboShow.SelectedIndexChanged

        ' Regrouping rebuilds the tree and rebinds the current item.
        FillPreviousGrid()

    End Sub

    Private Sub dtpFrom_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpFrom.ValueChanged

        ' Only the From picker refreshes automatically; a change to the To picker is picked up by
        ' btnRefresh or by any other trigger.
        FillPreviousGrid()

    End Sub

    ''' <summary>
    ''' Reads the item ID from hidden column 2 of the current row. Node rows have nothing there and
    ''' are ignored, and moving between columns of the same row does not rebind because the ID is
    ''' unchanged.
    ''' </summary>
    Private Sub flexPrevious_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexPrevious.RowColChange

        With flexPrevious

            If blnFilling Then Exit Sub
            If .Row > 0 Then
                If IsNull(.GetData(.Row, 2)) = False Then
                    If .GetData(.Row, 2) <> lngConsignmentItemID Then
                        lngConsignmentItemID = .GetData(.Row, 2)
                        BindConsignment()
                    End If
                End If
            End If

        End With

    End Sub

    ''' <summary>
    ''' Runs the field-cropping allocation procedure for the current allocation and harvest date and
    ''' loads its rows into flexHarvestAllocation. Column names decide visibility, data type and
    ''' which columns join iEditCols, and cell styles mark QA score, EHD dates and unconfirmed rows.
    ''' FormatEditCols then paints the editable cells of each allocated row.
    ''' </summary>
    Private Sub FillItemsGrid()
        Dim bIncProposedEHD As Boolean
        Dim cmd As SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataReader = Nothing
        Dim col As Integer
        Dim row As C1.Win.C1FlexGrid.Row
        Dim sName As String
        Dim sLastFarmName As String
        Dim iQAScore As Integer
        Dim j As Integer

        Try
            '// Fill the grid with the harvest allocation items
            Hourglass(True)

            With flexHarvestAllocation
                .Redraw = False
                .Clear()
                .Rows.Count = 0

                bIncProposedEHD = False

                ' When the EHD source setting is 1, the procedure is asked to include proposed EHD
                ' values as well.
                If myConfig.GetSetting(clsConfig.eOptionID.opt_EHDSource) = 1 Then
                    '// Cropwalker does not supply an ehd for the current season
                    bIncProposedEHD = True
                End If

                cmd = New SqlClient.SqlCommand
                With cmd
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    ' Any timeout below 220 seconds (including the 30-second default) becomes 500,
                    ' because this procedure can run long.
                    If .CommandTimeout < 220 Then .CommandTimeout = 500
                    ' The setting either holds "0", which selects QRY_FieldCroppingAllocation, or
                    ' the name of another procedure to run with the same four parameters. The
                    ' harvest date is passed through EndOfDate.
                    .CommandText = IIf(myConfig.GetSetting(clsConfig.eOptionID.opt_UseAltFieldAllocation) = "0", "QRY_FieldCroppingAllocation", myConfig.GetSetting(clsConfig.eOptionID.opt_UseAltFieldAllocation))
                    .Parameters.AddWithValue("@HarvestAllocationID", lngHarvestAllocationID)
                    .Parameters.AddWithValue("@HarvestDate", EndOfDate(dtpHarvest.Value))
                    .Parameters.AddWithValue("@IncProposedEHD", bIncProposedEHD)
                    .Parameters.AddWithValue("@ShowAssessedCropsOnly", chkShowAssessedCropsOnly.Checked)
                End With

                dr = cmd.ExecuteReader

                .Cols.Count = dr.FieldCount
                ' The first six columns are kept in view while scrolling; this drops to five once
                ' the farmer column is shown.
                .Cols.Frozen = 6

                '// Only fill the grid if we have selected an item
                If lngConsignmentItemID > Nothing Then

                    '// Fill the grid headers
                    '========================================================================================================

                    row = .Rows.Add

                    '// Clear the previous set of edit columns
                    iEditCols.Clear()

                    ' Each column keeps its field name as Name and, by default, as UserData.
                    ' AfterEdit writes edits back under UserData, which is why QuantityAllocated
                    ' gets "Quantity": its edits update the Quantity column of
                    ' PM_HarvestAllocationItems.
                    For col = 0 To dr.FieldCount - 1
                        row(col) = myCaptions.ReadDBCaption(dr.GetName(col))
                        .Cols(col).UserData = dr.GetName(col)
                        .Cols(col).Name = dr.GetName(col)

                        sName = dr.GetName(col)
                        Select Case sName
                            ' IDs and the farmer column are hidden. The item ID column stays in
                            ' the grid, where AfterEdit reads it to choose between update and
                            ' insert.
                            Case "PMFieldCroppingGUID", "HarvestAllocationItemID", "FarmerName"
                                .Cols(col).Visible = False
                            Case "QuantityAllocated"
                                iEditCols.Add(dr.GetName(col))
                                .Cols(col).UserData = "Quantity"
                                .Cols(col).DataType = GetType(Single)

                            Case "Allocated", "Comments"
                                iEditCols.Add(dr.GetName(col))

                            Case "HarvestOrder", "TotalUnits", "TotalPallets", "PalletLabels", "CutNumber"
                                iEditCols.Add(dr.GetName(col))
                                .Cols(col).DataType = GetType(Integer)

                            Case "CropBlock", "Split"
                                .Cols(col).DataType = GetType(String)

                            Case "Unconfirmed"
                                .Cols(col).DataType = GetType(Boolean)

                        End Select

                    Next
                    .Rows.Fixed = 1    ' This is very important.

                    ' Boolean makes Allocated a checkbox column. The procedure must return a
                    ' column with this name, since FormatEditCols, BeforeEdit and ValidateEdit all
                    ' look it up.
                    .Cols("Allocated").DataType = GetType(Boolean)


                    '// Fill the grid
                    '========================================================================================================
                    sLastFarmName = ""

                    If dr.HasRows Then
                        Do While dr.Read

                            row = .Rows.Add

                            For col = 0 To dr.FieldCount - 1
                                sName = dr.GetName(col)
                                ' The farmer column is shown as soon as a row's farmer differs
                                ' from the previous row's, which happens only when the result
                                ' spans more than one farmer.
                                If sName = "FarmerName" Then
                                    row(col) = dr.Item(col)

                                    If sLastFarmName <> "" Then
                                        If dr(col) <> sLastFarmName Then
                                            .Cols("FarmerName").Visible = True
                                            .Cols.Frozen = 5
                                        End If
                                    End If
                                    sLastFarmName = dr(col)

                                ElseIf sName = "QAScore" Then
                                    ' A numeric score is shown as its QAScoreText and styled with
                                    ' the matching style added in Load; a null score leaves the
                                    ' cell empty and unstyled.
                                    If Not IsNull(dr.Item(col)) Then
                                        iQAScore = dr.Item(col)
                                        row(col) = QAScoreText(iQAScore)
                                        .SetCellStyle(row.Index, col, QAScoreText(iQAScore))
                                    End If
                                ElseIf sName = "EHD" Or sName = "ProposedEHD" Then
                                    row(col) = dr.Item(col)
                                    ' EHD or proposed EHD on or after the harvest date gets red
                                    ' text.
                                    If IsDate(dr.Item(col)) Then
                                        If dr.Item(col) >= dtpHarvest.Value Then
                                            .SetCellStyle(row.Index, col, "SafeToday")
                                        End If
                                    End If
                                ElseIf sName = "Unconfirmed" Then
                                    row(col) = dr.Item(col)
                                    ' A null Unconfirmed value paints that cell and every frozen
                                    ' column of the row white on red. AfterEdit, by contrast, asks
                                    ' for confirmation when the value is True.
                                    If IsNull(dr.Item(col)) = True Then
                                        .SetCellStyle(row.Index, col, "Unconfirmed")
                                        For j = 0 To .Cols.Frozen - 1
                                            .SetCellStyle(row.Index, j, "Unconfirmed")
                                        Next
                                    End If
                                Else
                                    row(col) = dr.Item(col)
                                End If
                            Next

                            ' Applied per row after all its values are in, because FormatEditCols
                            ' reads the row's Allocated value.
                            FormatEditCols(row.Index)

                        Loop
                    End If

                    .AutoSizeCols()

                End If
            End With

            ' Loaded after the columns are rebuilt, so the stored layout is applied to this
            ' result's columns.
            myGridSettings.LoadGridSettings()

        Catch sqx As SqlClient.SqlException
            ErrLog.WriteToErrLog(sqx, "frmHarvestAllocation FillItemsGrid SqlException", eErrorLevel.veryhigh)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAllocation FillItemsGrid", eErrorLevel.veryhigh)
        Finally
            If dr Is Nothing = False Then
                If dr.IsClosed = False Then dr.Close()
            End If
            flexHarvestAllocation.Redraw = True
            ' Shown in Finally, so the grid reappears even when the fill fails part way.
            flexHarvestAllocation.Visible = True

            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Saves each cell edit in flexHarvestAllocation to its PM_HarvestAllocationItems row. A saved
    ''' row (with an item ID) is updated: with the edited value and any derived units, pallets or
    ''' labels while ticked, or with status 201 when unticked. An unsaved row is inserted only when
    ''' ticked. The quantity labels are refreshed afterwards.
    ''' </summary>
    Private Sub flexHarvestAllocation_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexHarvestAllocation.AfterEdit

        Dim clsCommand As Common.clsColumnList
        Dim cmd As SqlClient.SqlCommand
        Dim sSQL As String

        Dim drItem As SqlClient.SqlDataReader = Nothing

        Dim iQuantity As Single
        Dim iQuantityPerUnit As Single
        Dim iQuantityPerPallet As Single

        Dim drUnitConfig As SqlClient.SqlDataReader = Nothing
        Dim iTotalUnits As Integer
        Dim iPalletQuantity As Integer
        Dim iUnitsPerPallet As Single

        Dim sColName As String

        Dim iHarvestOrder As Integer
        Dim iCutNumber As Integer

        With flexHarvestAllocation
            Try

                ' Only columns myGridSettings allows are resized to fit the new value.
                If myGridSettings.CanAutosizeCol(e.Col) Then .AutoSizeCol(e.Col)
                sColName = .Cols(e.Col).Name

                If sColName = "Allocated" Then
                    ' Ticking Allocated on a row whose Unconfirmed value is True asks for
                    ' confirmation. Answering No puts the checkbox back and leaves before anything
                    ' is written.
                    If .GetData(e.Row, "Unconfirmed") = True Then
                        If MsgBox("A crop that you have chosen has an unconfirmed spray record outstanding, do you wish to proceed?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Unconfirmed Record") = MsgBoxResult.No Then
                            .SetData(e.Row, e.Col, Not CBool(.GetData(e.Row, e.Col)))
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If
                    ' Repaints the row so its edit columns turn yellow (editable) or lose the
                    ' yellow after the tick changes.
                    FormatEditCols(e.Row)
                End If

                '// Update the remaining fields
                clsCommand = New Common.clsColumnList("PM_HarvestAllocationItems")

                ' A row with an item ID already exists in the table and is updated; a row without
                ' one has never been allocated.
                If NullToZero(.Item(e.Row, "HarvestAllocationItemID")) > 0 Then

                    If CBool(.GetData(e.Row, "Allocated")) = True Then

                        ' The edited value is written under the column's UserData name. Ticking
                        ' Allocated on a saved row writes no field of its own, only the status set
                        ' below.
                        If e.Col <> .Cols("Allocated").Index Then clsCommand.AddFieldValue(.Cols(e.Col).UserData, .Item(e.Row, e.Col))

                        '// If we update the quantity allocated, then see if it effects the number of units/pallets
                        Select Case .Cols(e.Col).Name

                            ' Units and pallets are derived from the new quantity using the stock
                            ' code's QuantityPerUnit and PalletQuantity, each only when positive.
                            ' CInt rounds to the nearest whole number, with halves going to the
                            ' even number. For example, 250 with 10 per unit and 120 per pallet
                            ' gives 25 units and 2 pallets.
                            Case "QuantityAllocated"
                                iQuantity = NullToZero(.Item(e.Row, e.Col))
                                If iQuantity > 0 Then

                                    drItem = Nothing
                                    Try

                                        sSQL = "SELECT PM_StockCode.QuantityPerUnit, PM_StockCode.PalletQuantity " & _
                                            "FROM PM_HarvestAllocation INNER JOIN PM_ConsignmentItems ON PM_HarvestAllocation.ConsignmentItemID = PM_ConsignmentItems.ConsignmentItemID " & _
                                            "INNER JOIN PM_StockCode ON PM_ConsignmentItems.StockCodeID = PM_StockCode.StockCodeID " & _
                                            "WHERE (PM_HarvestAllocation.HarvestAllocationID = @HarvestAllocationID)"

                                        cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                                        cmd.Parameters.AddWithValue("@HarvestAllocationID", lngHarvestAllocationID)
                                        drItem = cmd.ExecuteReader
                                        If drItem.Read Then

                                            iQuantityPerUnit = NullToZero(drItem.Item("QuantityPerUnit"))
                                            If iQuantityPerUnit > 0 Then
                                                .Item(e.Row, "TotalUnits") = CInt(iQuantity / iQuantityPerUnit)
                                                clsCommand.AddFieldValue("TotalUnits", .Item(e.Row, "TotalUnits"))
                                            End If

                                            iQuantityPerPallet = NullToZero(drItem("PalletQuantity"))
                                            If iQuantityPerPallet > 0 Then
                                                .Item(e.Row, "TotalPallets") = CInt(iQuantity / iQuantityPerPallet)
                                                clsCommand.AddFieldValue("TotalPallets", .Item(e.Row, "TotalPallets"))

                                            End If

                                        End If
                                        drItem.Close()


                                    Catch ex As Exception
                                        ErrLog.WriteToErrLog(ex, "flexHarvestAllocation_AfterEdit", eErrorLevel.high)
                                    Finally
                                        If drItem Is Nothing = False Then
                                            If drItem.IsClosed = False Then drItem.Close()
                                        End If
                                    End Try

                                End If

                            ' Quantity and pallets are derived from the new unit count. The pallet
                            ' divisor is DefaultCount of the item's unit stock code; the outer
                            ' join leaves it null (0) when there is none, and pallets are then
                            ' left alone. For example, 30 units with 10 per unit and a count of 12
                            ' give 300 and CInt(2.5) = 2 pallets.
                            Case "TotalUnits"

                                iTotalUnits = NullToZero(.Item(e.Row, e.Col))
                                If iTotalUnits > 0 Then

                                    drUnitConfig = Nothing
                                    Try
                                        sSQL = "SELECT PM_StockCode.QuantityPerUnit, PM_StockCode.PalletQuantity, PM_StockCode_Unit.DefaultCount AS UnitDefaultCount " & _
                                            "FROM PM_HarvestAllocation INNER JOIN PM_ConsignmentItems ON PM_HarvestAllocation.ConsignmentItemID = PM_ConsignmentItems.ConsignmentItemID " & _
                                            "INNER JOIN PM_StockCode ON PM_ConsignmentItems.StockCodeID = PM_StockCode.StockCodeID LEFT OUTER JOIN " & _
                                            "PM_StockCode AS PM_StockCode_Unit ON PM_ConsignmentItems.UnitStockCodeID = PM_StockCode_Unit.StockCodeID " & _
                                            "WHERE (PM_HarvestAllocation.HarvestAllocationID = @HarvestAllocationID)"

                                        cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                                        cmd.Parameters.AddWithValue("@HarvestAllocationID", lngHarvestAllocationID)
                                        drUnitConfig = cmd.ExecuteReader
                                        If drUnitConfig.Read Then

                                            iQuantityPerUnit = NullToZero(drUnitConfig("QuantityPerUnit"))
                                            If iQuantityPerUnit > 0 Then
                                                .Item(e.Row, "QuantityAllocated") = iQuantityPerUnit * iTotalUnits
                                                clsCommand.AddFieldValue("Quantity", .Item(e.Row, "QuantityAllocated"))
                                            End If

                                            iUnitsPerPallet = NullToZero(drUnitConfig("UnitDefaultCount"))
                                            If iUnitsPerPallet > 0 Then
                                                .Item(e.Row, "TotalPallets") = CInt(iTotalUnits / iUnitsPerPallet)
                                                clsCommand.AddFieldValue("TotalPallets", .Item(e.Row, "TotalPallets"))
                                            End If

                                        End If
                                        drUnitConfig.Close()

                                    Catch ex As Exception
                                        ErrLog.WriteToErrLog(ex, "flexHarvestAllocation_AfterEdit", eErrorLevel.high)
                                    Finally
                                        If drUnitConfig Is Nothing = False Then
                                            If drUnitConfig.IsClosed = False Then drUnitConfig.Close()
                                        End If
                                    End Try

                                End If

                            Case "TotalPallets"
                                iPalletQuantity = NullToZero(.Item(e.Row, e.Col))
                                ' PalletLabels is raised to the pallet count when lower, never
                                ' lowered. With 3 labels, 5 pallets sets 5, while 2 pallets leaves
                                ' 3.
                                If iPalletQuantity > NullToZero(.Item(e.Row, "PalletLabels")) Then
                                    .Item(e.Row, "PalletLabels") = iPalletQuantity
                                    clsCommand.AddFieldValue("PalletLabels", .Item(e.Row, "PalletLabels"))
                                End If

                        End Select


                        ' Every update of a ticked row sets status 20; unticking sets 201, which
                        ' every lookup in this form treats as no longer live.
                        clsCommand.AddFieldValue("RecordStatus", 20)


                    Else

                        '// Log the deletion
                        clsCommand.AddFieldValue("RecordStatus", 201)

                    End If

                    '// We just want to update this row
                    sSQL = clsCommand.BuildUpdateCommand("HarvestAllocationItemID = " & .Item(e.Row, "HarvestAllocationItemID"))
                    ' Updates only this row, keyed on the ID held in the hidden item ID column.
                    cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                    cmd.ExecuteNonQuery()

                Else

                    ' Unticking a row that was never saved writes nothing. Ticking one inserts it
                    ' with the next HarvestOrder among this allocation's live items (none gives 1,
                    ' existing 1 to 3 gives 4). Its CutNumber is the highest live CutNumber for
                    ' the same field cropping, or 1 when there is none.
                    If CBool(.GetData(e.Row, "Allocated")) = True Then

                        clsCommand.AddFieldValue("HarvestAllocationID", lngHarvestAllocationID)
                        clsCommand.AddFieldValue("PMFieldCroppingGUID", flexHarvestAllocation.Item(e.Row, "PMFieldCroppingGUID"))
                        clsCommand.AddFieldValue("UserID", gUserID)
                        clsCommand.AddFieldValue("MachineName", My.Computer.Name)

                        iHarvestOrder = PMdb.DLookup("ISNULL(MAX(HarvestOrder),0)", "PM_HarvestAllocationItems", "HarvestAllocationID=" & lngHarvestAllocationID & " AND RecordStatus < 201")
                        .Item(e.Row, "HarvestOrder") = iHarvestOrder + 1
                        clsCommand.AddFieldValue("HarvestOrder", iHarvestOrder + 1)

                        iCutNumber = PMdb.DLookup("ISNULL(MAX(CutNumber),1)", "PM_HarvestAllocationItems", "PMFieldCroppingGUID='" & .Item(e.Row, "PMFieldCroppingGUID").ToString & "' AND RecordStatus < 201")
                        .Item(e.Row, "CutNumber") = iCutNumber
                        clsCommand.AddFieldValue("CutNumber", iCutNumber)

                        '// Add the new row
                        .Item(e.Row, "HarvestAllocationItemID") = clsCommand.ExecuteAppend(PMdb.cnn, "HarvestAllocationItemID")

                        ' Scrolls to the leftmost editable column that FormatEditCols found when
                        ' repainting this row.
                        .LeftCol = iEditLeftCol

                    End If

                End If


                ' Runs after every successful edit, so the allocated and outstanding totals and
                ' their colour follow the grid.
                RefreshAllocationQuantity()

            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmConsignments flexHarvestAllocation_AfterEdit", eErrorLevel.veryhigh)
            End Try
        End With

    End Sub

    ''' <summary>
    ''' On an allocated row, each iEditCols cell gets the yellow Editable style, which BeforeEdit
    ''' requires, and iEditLeftCol records the leftmost one. On an unallocated row, each such cell
    ''' copies the style of the cell to its left, removing the yellow. The result depends on the
    ''' current Allocated value, so call it again whenever that value changes.
    ''' </summary>
    Private Sub FormatEditCols(ByVal iRow As Integer)
        Dim i As Integer

        With flexHarvestAllocation

            ' Starts at the last column so any edit column found is further left; with no edit
            ' columns it stays at the last column.
            iEditLeftCol = .Cols.Count - 1
            For i = 1 To iEditCols.Count
                If .GetData(iRow, "Allocated") = True Then
                    .SetCellStyle(iRow, .Cols(iEditCols(i)).Index, "Editable")
                    If iEditCols(i) <> "Allocated" Then
                        If .Cols(iEditCols(i)).Index < iEditLeftCol Then iEditLeftCol = .Cols(iEditCols(i)).Index
                    End If
                Else
                    .SetCellStyle(iRow, .Cols(iEditCols(i)).Index, .GetCellStyle(iRow, .Cols(iEditCols(i)).Index - 1))
                End If
            Next

        End With

    End Sub

    Private Sub chkUnallocated_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUnallocated.CheckedChanged

        ' Toggling the unallocated filter reruns the listing with or without the AllocationCount
        ' condition.
        FillPreviousGrid()

    End Sub

    ''' <summary>
    ''' Lists the user groups with GroupTypeID 1, sorted by display text, each item carrying its
    ''' UserGroupID as the ID that SaveAllocation stores.
    ''' </summary>
    Private Sub FillHarvestCrewCombo()
        Dim sSQL As String
        Dim item As RentaRio.FlatComboBoxItem
        Dim cmd As SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataReader = Nothing

        sSQL = "SELECT UserGroupID, DisplayText FROM VW_UserGroup WHERE (GroupTypeID = 1) ORDER BY DisplayText"

        Try
            cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
            dr = cmd.ExecuteReader

            With cboHarvestCrew
                .BeginUpdate()
                .Items.Clear()
                While dr.Read
                    item = New RentaRio.FlatComboBoxItem(dr.Item(1), , , , dr.Item(0))
                    .Items.Add(item)
                End While
                .EndUpdate()
                dr.Close()

            End With

        Catch sqx As SqlClient.SqlException

            ErrLog.WriteToErrLog(sqx, "frmHarvestAllocation FillHarvestCrewCombo SqlException", eErrorLevel.medium)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAllocation FillHarvestCrewCombo", eErrorLevel.medium)
        Finally
            If dr Is Nothing = False Then
                If dr.IsClosed = False Then dr.Close()
            End If
            Hourglass(False)
        End Try

    End Sub

    Private Sub flexHarvestAllocation_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexHarvestAllocation.BeforeEdit

        Dim cStyle As C1.Win.C1FlexGrid.CellStyle

        ' The Allocated checkbox may always start an edit; ValidateEdit applies the permission and
        ' usage checks instead.
        If flexHarvestAllocation.Cols(e.Col).Name = "Allocated" Then Exit Sub

        cStyle = flexHarvestAllocation.GetCellStyle(e.Row, e.Col)
        If cStyle Is Nothing Then
            '// Cancel the edit
            e.Cancel = True
        Else
            ' Any other cell is editable only when its background is yellow, which means
            ' FormatEditCols gave it the Editable style because the row is allocated.
            If cStyle.BackColor = Color.Yellow Then
                '// OK
            Else
                e.Cancel = True
            End If
        End If

    End Sub

    Private Sub tscboAllocation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tscboAllocation.SelectedIndexChanged

        Dim cboItem As Common.SystemClasses.ComboBoxItem

        ' Ignored while BindConsignment fills the list, so only the final selection binds an
        ' allocation.
        If blnBinding Then Exit Sub

        ' No selection means a new allocation: the ID is zeroed and BindAllocation shows the
        ' defaults.
        If tscboAllocation.SelectedIndex = -1 Then
            lngHarvestAllocationID = 0
        Else
            cboItem = DirectCast(tscboAllocation.SelectedItem, Common.SystemClasses.ComboBoxItem)
            lngHarvestAllocationID = cboItem.ID
        End If

        BindAllocation()

    End Sub

    Private Sub PrintToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnPrint.Click

        ' Opens the print form by name through the shared Forms collection.
        Forms.Show("frmPrintHarvestAllocation", True, "Lanvalor.TT.Procurement", "")

    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click

        ' Manual refresh, and the only way a change to dtpTo reaches the listing.
        FillPreviousGrid()

    End Sub

    Private Sub flexHarvestAllocation_ValidateEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexHarvestAllocation.ValidateEdit

        Dim intakeId, labelId As String

        With flexHarvestAllocation

            '// Get permission before allowing user to change state of allocation intent
            If e.Col = .Cols("Allocated").Index Then

                ' Ticking needs the add permission. Unticking needs the delete permission, and is
                ' refused when the item is still used by a live goods intake record or by live
                ' allocation labels.
                If e.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                    '// We are allocating
                    If UserGlobals.HasPermission(ePermissionType.canScreenAdd, True) = False Then e.Cancel = True

                Else
                    '// We are deallocating
                    If UserGlobals.HasPermission(ePermissionType.canScreenDelete, True) = False Then
                        e.Cancel = True
                    Else

                        intakeId = PMdb.DLookup("GoodsIntakeID", "PM_GoodsIntake", "RecordStatus < 201 AND HarvestAllocationItemID = " & .Item(e.Row, "HarvestAllocationItemID"))
                        ' Without a live intake the lookup returns nothing numeric; a numeric
                        ' result is the ID of an intake that still uses this item, so the untick
                        ' is refused.
                        If IsNumeric(intakeId) Then
                            MessageBox.Show(myCaptions.ReadCaption("MSG_0133"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            e.Cancel = True
                            Exit Sub
                        Else
                            labelId = PMdb.DLookup("COUNT(HarvestAllocationLabelID)", "PM_HarvestAllocationLabels", "RecordStatus < 201 AND HarvestAllocationItemID = " & .Item(e.Row, "HarvestAllocationItemID"))
                            If NullToZero(labelId) > 0 Then
                                MessageBox.Show(myCaptions.ReadCaption("MSG_0134"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                e.Cancel = True
                                Exit Sub
                            End If
                        End If

                    End If
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Copies the current saved allocation through APP_CopyHarvestAllocation after the copy dialog
    ''' is confirmed. With no saved allocation the button does nothing. When the procedure reports
    ''' affected rows, the consignment is rebound so the new allocation appears in the list, with
    ''' the first entry selected.
    ''' </summary>
    Private Sub tbtnCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbtnCopy.Click
        Dim frm As frmHarvestAllocationCopy
        Dim cmd As SqlClient.SqlCommand
        Dim iRecs As Integer

        If lngHarvestAllocationID = Nothing Then

        Else

            If UserGlobals.HasPermission(ePermissionType.canScreenAdd, True) = False Then Exit Sub

            Try
                frm = New frmHarvestAllocationCopy
                frm.HarvestAllocationID = lngHarvestAllocationID
                If frm.ShowDialog = DialogResult.OK Then

                    cmd = New SqlClient.SqlCommand
                    iRecs = 0

                    With cmd
                        .Connection = PMdb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "APP_CopyHarvestAllocation"
                        .Parameters.AddWithValue("@UserID", UserGlobals.gUserID)
                        .Parameters.AddWithValue("@HarvestAllocationID", lngHarvestAllocationID)
                        iRecs = .ExecuteNonQuery
                    End With

                    If iRecs > 0 Then

                        MessageBox.Show(myCaptions.ReadCaption("MSG_0111"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        BindConsignment()

                    End If

                End If

            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmConsignments tbtnCopy_Click", eErrorLevel.high)

            End Try
        End If

    End Sub

    Private Sub cboHarvestCrew_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboHarvestCrew.SelectedIndexChanged

        ' Records the chosen crew globally, then autosaves. While BindAllocation is loading,
        ' blnBinding makes the save return at once.
        If cboHarvestCrew.SelectedIndex <> -1 Then gHarvestCrewID = cboHarvestCrew.ID

        SaveAllocation(True)

    End Sub

    Private Sub txtComments_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtComments.Leave

        ' Comments are saved when focus leaves the box, not on each keystroke.
        SaveAllocation(True)

    End Sub

    Private Sub cboPriority_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPriority.SelectedIndexChanged

        ' Each priority change autosaves. The default priority set by BindAllocation for a new
        ' allocation happens while binding and is not saved.
        SaveAllocation(True)

    End Sub

    ''' <summary>
    ''' Serves both buttons: sender decides whether every node of flexPrevious collapses or expands.
    ''' The choice goes into mySettings, where FillPreviousGrid reads it on the next rebuild.
    ''' </summary>
    Private Sub btnCollapseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCollapseAll.Click, btnExpandAll.Click
        Dim i As Integer

        With flexPrevious

            .Redraw = False
            For i = 0 To .Rows.Count - 1
                If .Rows(i).IsNode Then
                    If sender Is btnCollapseAll Then
                        .Rows(i).Node.Collapsed = True
                        mySettings.OptionValue("HarvestAllocationCollapsed") = True
                    Else
                        .Rows(i).Node.Collapsed = False
                        mySettings.OptionValue("HarvestAllocationCollapsed") = False
                    End If
                End If
            Next
            .AutoSizeCols()
            .Redraw = True

        End With

    End Sub

    Private Sub flexHarvestAllocation_AfterDragColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles flexHarvestAllocation.AfterDragColumn

    End Sub

    Private Sub flexHarvestAllocation_BeforeDragColumn(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles flexHarvestAllocation.BeforeDragColumn

        ' Columns cannot be dropped before position 3, and column 2 cannot be dragged at all, so
        ' the leading columns keep their places.
        If e.Position < 3 Then e.Cancel = True
        If e.Col = 2 Then e.Cancel = True

    End Sub

    Private Sub chkShowZeroQty_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowZeroQty.CheckedChanged

        ' Refills the listing, which also copies the checkbox into mySettings, and then saves that
        ' setting.
        If bIsLoading Then Exit Sub
        FillPreviousGrid()
        mySettings.SaveNow()

    End Sub

    Private Sub chkShowAssessedCropsOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowAssessedCropsOnly.CheckedChanged

        ' The setting is saved before the refill. The refill rebinds the current item, and through
        ' BindConsignment and BindAllocation, FillItemsGrid reruns with the new flag.
        If bIsLoading Then Exit Sub

        mySettings.OptionValue("ShowAssessedCropsOnly") = chkShowAssessedCropsOnly.Checked
        mySettings.SaveNow()

        FillPreviousGrid()

    End Sub

    Private Sub flexHarvestAllocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles flexHarvestAllocation.Click

    End Sub

End Class

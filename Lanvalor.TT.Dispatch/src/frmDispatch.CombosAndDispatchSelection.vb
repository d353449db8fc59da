' Loads the dispatch form's lookup combos from the database and keeps the consignment and pallet
' fields in step with the chosen dispatch. FillDispatchCombo lists open dispatches for the
' selected location and reselects the one held in intDispatchID. A change of selection runs
' cboDispatch_SelectedIndexChanged, which sets intDispatchID, resets the form through
' ClearConsignment and ClearPallet, then copies PM_Dispatch columns into the lorry panel's
' controls by their Tag. ClearPallet reads intDispatchID to pick the next pallet position and to
' lock the depot combo, so that field must be set before it runs. Every query shares PMdb.cnn, and
' each method closes its reader in Finally.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemEnums
Imports Lanvalor.TT.Common.SystemCaptions
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.StockControl.FormGlobals
Imports RentaRio
Imports C1.Win.C1FlexGrid

Partial Public Class frmDispatch
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region "Private Properties"

#End Region

#Region "Fill ComboBoxes"

    ''' <summary>
    ''' Fills cboDepot from the QRY_Customer_DispatchCombo procedure, one item per row, with DepotID
    ''' as the item ID. A row with CustomerName "A", CustomerCode "C1", DepotName "North" and
    ''' DepotCode "N1" shows as "A: C1 (North N1)".
    ''' </summary>
    Private Sub FillDepotCombo()
        'Description:Return all Depot that are linked to customers 
        '------------------------------------------------------------------------------
        Dim myReader As SqlClient.SqlDataReader = Nothing
        Try
            Dim myCheckCMD As SqlClient.SqlCommand = New SqlClient.SqlCommand
            With myCheckCMD
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Customer_DispatchCombo"
            End With
            myReader = myCheckCMD.ExecuteReader

            With cboDepot
                .BeginUpdate()
                .Items.Clear()
                Do While myReader.Read
                    Dim myItem As New FlatComboBoxItem(myReader("CustomerName") & ": " & myReader("CustomerCode") & " (" & myReader("DepotName") & " " & myReader("DepotCode") & ")", "", "", "", myReader("DepotID"))
                    .Items.Add(myItem)
                Loop
                myReader.Close()
                .EndUpdate()
            End With
        Catch SQLex As SqlClient.SqlException
            ' Errors are logged and swallowed, so callers carry on whether or not the combo was
            ' filled.
            ErrLog.WriteToErrLog(SQLex, "frmDispatch FillDepotCombo SqlException", eErrorLevel.Normal, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDispatch FillDepotCombo", eErrorLevel.Normal, "", False)
        Finally
            ' Closing the reader here covers the error path, so no open reader is left on the
            ' shared connection.
            If Not myReader Is Nothing Then
                If Not myReader.IsClosed Then myReader.Close()
            End If
            ' Called on every exit path, whether the fill succeeded or failed.
            Hourglass(False)
        End Try
    End Sub
    ''' <summary>
    ''' Lists the distinct non-null haulier names already used on dispatches, in alphabetical order.
    ''' Haulier is stored as plain text with no key, so every item carries ID 0.
    ''' </summary>
    Private Sub FillHaulierCombo()
        'Description:  Return all Hauliers 
        '------------------------------------------------------------------------------
        'Revisions:    001
        Dim myQuery As String = "SELECT DISTINCT Haulier FROM VW_Dispatch WHERE (Haulier IS NOT NULL) ORDER BY Haulier"
        Dim myReader As SqlClient.SqlDataReader = Nothing
        Try
            Dim myCMD As New SqlClient.SqlCommand(myQuery, PMdb.cnn)
            myReader = myCMD.ExecuteReader
            With cboHaulier
                .BeginUpdate()
                .Items.Clear()
                Do While myReader.Read
                    Dim myItem As New FlatComboBoxItem(myReader("Haulier"), "", "", "", 0)
                    .Items.Add(myItem)
                Loop
                myReader.Close()
                .EndUpdate()
                ' Blanks the editable text after filling, so the list offers names but none is
                ' shown; cboDispatch_SelectedIndexChanged later writes the saved haulier straight
                ' into Text.
                .Text = ""
            End With

        Catch SQLex As SqlClient.SqlException
            ErrLog.WriteToErrLog(SQLex, "frmDispatch FillHaulierCombo SqlException", eErrorLevel.Normal, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDispatch FillHaulierCombo", eErrorLevel.Normal, "", False)
        Finally
            If Not myReader Is Nothing Then
                If Not myReader.IsClosed Then myReader.Close()
            End If
            Hourglass(False)
        End Try
    End Sub
    ''' <summary>
    ''' Fills both airport combos from locations whose AirportLocation flag is 1, with a null flag
    ''' counted as 0. Each item carries LocationID.
    ''' </summary>
    Private Sub FillAirportCombo()
        'Description:  Return all Airports 
        '------------------------------------------------------------------------------
        'Revisions:    001
        Dim fndData As Boolean = False
        Dim myQuery As String = "SELECT DISTINCT LocationName,LocationID FROM VW_location WHERE (ISNULL(AirportLocation,0) = 1) ORDER BY LocationName"
        Dim myReader As SqlClient.SqlDataReader = Nothing
        Try
            Dim myCMD As New SqlClient.SqlCommand(myQuery, PMdb.cnn)
            myReader = myCMD.ExecuteReader
            cboDepartureAirport.BeginUpdate()
            cboDepartureAirport.Items.Clear()
            cboArrivalAirport.BeginUpdate()
            cboArrivalAirport.Items.Clear()
            Do While myReader.Read
                Dim myItem As New FlatComboBoxItem(myReader("LocationName"), "", "", "", myReader("LocationID"))
                cboDepartureAirport.Items.Add(myItem)
                ' Creates a separate item for the arrival list so the two combos never hold the
                ' same object.
                myItem = New FlatComboBoxItem(myReader("LocationName"), "", "", "", myReader("LocationID"))
                cboArrivalAirport.Items.Add(myItem)
                fndData = True
            Loop
            cboDepartureAirport.EndUpdate()
            cboDepartureAirport.Text = ""
            cboArrivalAirport.EndUpdate()
            cboArrivalAirport.Text = ""
            ' When no location is flagged as an airport, both airport combos and their labels are
            ' hidden.
            If Not fndData Then
                cboArrivalAirport.Visible = False
                cboDepartureAirport.Visible = False
                lblArrivalAirport.Visible = False
                lblDepartureAirport.Visible = False
            End If
            myReader.Close()
        Catch SQLex As SqlClient.SqlException
            ErrLog.WriteToErrLog(SQLex, "frmDispatch FillHaulierCombo SqlException", eErrorLevel.Normal, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDispatch FillHaulierCombo", eErrorLevel.Normal, "", False)
        Finally
            If Not myReader Is Nothing Then
                If Not myReader.IsClosed Then myReader.Close()
            End If
            Hourglass(False)
        End Try
    End Sub

#End Region

#Region " GotFocus Shading and SelectAll"

    ''' <summary>
    ''' Highlights the focused entry control in yellow. sender is typed Object, so BackColor is set
    ''' through late binding. Text boxes also select all their text so that typing replaces the old
    ''' value.
    ''' </summary>
    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles cboDispatch.GotFocus, cboDepot.GotFocus, cboHaulier.GotFocus, cboPosition.GotFocus, txtConsignment.GotFocus, txtDriver.GotFocus, cboSalesOrder.GotFocus, _
    cboStockCode.GotFocus, txtGDN.GotFocus, txtDispatchTemp.GotFocus, dtpDispatch.GotFocus, cboStockItem.GotFocus, txtBarcode.GotFocus, txtLorryReg.GotFocus, _
    cboPalletType.GotFocus, cboLocation.GotFocus, cboUpdatePosition.GotFocus
        sender.BackColor = Color.Yellow
        If TypeOf sender Is TextBox Then
            With CType(sender, TextBox)
                .SelectAll()
            End With
        End If
    End Sub
    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles cboDispatch.LostFocus, cboDepot.LostFocus, cboHaulier.LostFocus, cboPosition.LostFocus, txtConsignment.LostFocus, txtDriver.LostFocus, cboSalesOrder.LostFocus, _
    cboStockCode.LostFocus, txtGDN.LostFocus, txtDispatchTemp.LostFocus, dtpDispatch.LostFocus, cboStockItem.LostFocus, txtBarcode.LostFocus, _
    txtLorryReg.LostFocus, cboPalletType.LostFocus, cboLocation.LostFocus, cboUpdatePosition.LostFocus
        ' Restores the normal window colour that ctrl_GotFocus replaced.
        sender.BackColor = SystemColors.Window
    End Sub

#End Region

#Region " Fill Combos"

    ''' <summary>
    ''' Does nothing unless a location is selected. The chosen location is saved as the
    ''' IntakeLocationID option, and only dispatches for that location with Complete = 0 are listed,
    ''' ordered by customer and depot code.
    ''' </summary>
    Private Sub FillDispatchCombo()
        'Description:  Add dispatch combo
        '------------------------------------------------------------------------------
        'Revisions:    001
        Dim myReader As SqlClient.SqlDataReader = Nothing
        Try
            'save entered value in options
            If Not cboLocation.SelectedIndex = -1 Then
                Dim myLoc As FlatComboBoxItem = cboLocation.SelectedItem
                Dim reSelect As FlatComboBoxItem = Nothing

                mySettings.OptionValue("IntakeLocationID") = myLoc.ID


                Dim myQuery As String = "SELECT * FROM VW_Dispatch WHERE (LocationID = @LocationID AND Complete = 0) ORDER BY CustomerCode, DepotCode"
                Dim myCMD As New SqlClient.SqlCommand(myQuery, PMdb.cnn)
                myCMD.Parameters.AddWithValue("@LocationID", myLoc.ID)
                myReader = myCMD.ExecuteReader

                With cboDispatch
                    .BeginUpdate()
                    .Items.Clear()

                    ' In add mode, index 0 is a captioned entry with ID 0, which
                    ' cboDispatch_SelectedIndexChanged treats as "no dispatch".
                    If blnScreenAdd Then .Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(111), "", "", "", 0))
                    Do While myReader.Read
                        Dim myItem As New FlatComboBoxItem(ConvString(myReader("DepotDisplay")) & ": " & ConvString(myReader("DisplayAs")), "", "", "", myReader("DispatchID"))
                        .Items.Add(myItem)
                        ' Remembers the item for the current intDispatchID so the same dispatch
                        ' stays selected after a refill.
                        If myItem.ID = intDispatchID Then
                            reSelect = myItem
                        End If
                    Loop
                    .EndUpdate()
                    myReader.Close()

                    If Not reSelect Is Nothing Then
                        .SelectedItem = reSelect
                    Else
                        ' Falls back to the first entry, which is the add entry when blnScreenAdd
                        ' is set.
                        .SelectedIndex = 0
                    End If
                End With
            End If


        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDispatch FillDispatchCombo", eErrorLevel.Normal, "", False)
        Finally
            If Not myReader Is Nothing Then
                If Not myReader.IsClosed Then myReader.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Resets the consignment tab to a new-lorry state: first tab, today's date, and an empty lorry
    ''' grid. The depot is chosen automatically only when exactly one is listed. Airports, text
    ''' fields and the complete flag are cleared, and the pallet fields are reset through
    ''' ClearPallet.
    ''' </summary>
    Private Sub ClearConsignment()

        'Remove the Consignent Fields
        tbcDispatch.SelectedIndex = 0
        dtpDispatch.Value = Now.Date
        cboDepot.Enabled = True
        If cboDepot.Items.Count = 1 Then
            cboDepot.SelectedIndex = 0
        Else
            cboDepot.SelectedIndex = -1
        End If
        cboArrivalAirport.SelectedIndex = -1
        cboDepartureAirport.SelectedIndex = -1

        txtConsignment.Text = ""
        ' Re-reads the haulier list so that names saved since the last fill appear, and blanks the
        ' haulier text.
        FillHaulierCombo()
        txtGDN.Text = ""
        txtLorryReg.Text = ""
        txtDriver.Text = ""
        chkLorryComplete.Checked = False

        'Remove the pallet fields
        ClearPallet()

        'lorry
        flexLorry.Rows.Count = 0
    End Sub

    ''' <summary>
    ''' Resets the pallet entry fields and the stock batch ID. intSalesItemID becomes 0 in barcoded
    ''' mode; otherwise it takes the ID from cboStockCode. For an existing dispatch, it then chooses
    ''' the next pallet position and decides whether the depot may still change.
    ''' </summary>
    Private Sub ClearPallet()

        'if the dispatch is >0, then we have alreay added stock, just get last,nexta dn disable the depot combo
        ClearCombo(cboStockItem, False)
        txtBarcode.Text = ""

        lblOrderQuantity.Text = ""
        lblOrderQuantity.Tag = 0
        lblStockQuantity.Text = ""
        txtDispatchTemp.Text = ""

        flexUnits.Rows.Count = 0
        intStockBatchID = 0

        If chkBarcoded.Checked Then
            intSalesItemID = 0
        Else
            intSalesItemID = cboStockCode.ID
        End If


        If intDispatchID > 0 Then
            Dim myReader As SqlClient.SqlDataReader = Nothing
            Try
                Dim myCheckCMD As SqlClient.SqlCommand = New SqlClient.SqlCommand
                With myCheckCMD
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "QRY_GetNextDispatchPosition"
                    'get latest delivery note for last delvery date and existing pos no
                    .Parameters.Add(New SqlClient.SqlParameter("@GDN", txtGDN.Text))
                    .Parameters.Add(New SqlClient.SqlParameter("@DispatchDate", dtpDispatch.Value))
                    myReader = .ExecuteReader
                End With

                If myReader.Read Then
                    Dim intTemp As Integer = NullToZero(myReader(0), 0)
                    ' Clamps the returned position to the last entry. With 5 positions (indexes 0
                    ' to 4), a result of 7 selects index 4 and a result of 3 selects index 3.
                    If intTemp > cboPosition.Items.Count - 1 Then
                        cboPosition.SelectedIndex = cboPosition.Items.Count - 1
                    Else
                        cboPosition.SelectedIndex = intTemp
                    End If
                Else
                    ' When the procedure returns no row, the first position is used.
                    cboPosition.SelectedIndex = 0
                End If


                myReader.Close()

                'only allow dispatch to change if there are no items already
                Dim myQuery As String = "SELECT COUNT(*) AS NoItems FROM PM_DispatchItems WHERE (RecordStatus < 201) AND (DispatchID = @DispatchID)"
                Dim myCMD As New SqlClient.SqlCommand(myQuery, PMdb.cnn)
                myCMD.Parameters.AddWithValue("@DispatchID", intDispatchID)
                myReader = myCMD.ExecuteReader
                Dim intNoItems As Integer = 0
                ' COUNT(*) returns a single row even when nothing matches, so intNoItems is read
                ' from that row.
                If myReader.HasRows Then
                    myReader.Read()
                    intNoItems = NullToZero(myReader(0), 0)
                End If
                myReader.Close()
                cboDepot.Enabled = intNoItems = 0
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "ClearPallet", eErrorLevel.Normal, "", False)
            Finally
                If Not myReader Is Nothing Then
                    If Not myReader.IsClosed Then myReader.Close()
                End If
            End Try
        Else
            'window will have the first index fo zero
            If cboPosition.Items.Count > 0 Then
                cboPosition.SelectedIndex = 0
            End If
        End If
    End Sub

#End Region

#Region " Combo Events"

    Private Sub cboDispatch_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cboDispatch.SelectedIndexChanged
        'Description:  Change selection
        '------------------------------------------------------------------------------
        'Revisions:    001
        If cboDispatch.SelectedIndex < 0 OrElse (blnScreenAdd AndAlso cboDispatch.SelectedIndex = 0) Then
            ' Zero must be set before clearing so that ClearPallet takes its no-dispatch branch
            ' and simply selects the first position. The add entry at index 0 is treated as "no dispatch" here.
            intDispatchID = 0
            ClearConsignment()
            btnDelete.Visible = False
        Else
            ' Takes the dispatch ID from the combo's ID property before clearing, because
            ' ClearPallet reads intDispatchID.
            intDispatchID = cboDispatch.ID
            'clear previous
            ClearConsignment()
            btnDelete.Visible = True
            Dim myReader As SqlClient.SqlDataReader = Nothing
            Try
                Dim myQuery As String = "SELECT * FROM PM_Dispatch WHERE (DispatchID = @DispatchID)"
                Dim myCMD As New SqlClient.SqlCommand(myQuery, PMdb.cnn)
                myCMD.Parameters.AddWithValue("@DispatchID", intDispatchID)
                myReader = myCMD.ExecuteReader

                Dim thisItem As FlatComboBoxItem = Nothing
                Dim myCust As FlatComboBoxItem = Nothing
                Dim myDepot As FlatComboBoxItem = Nothing
                If myReader.Read Then
                    'load from tag of control
                    For Each ctl As Control In tlpLorry.Controls
                        Debug.Print(ctl.Tag)
                        If ctl.Tag <> "" Then
                            If TypeOf ctl Is TextBox Then
                                ctl.Text = "" & myReader.Item(ctl.Tag)
                            ElseIf TypeOf ctl Is DateTimePicker Then
                                Dim mydtp As DateTimePicker = CType(ctl, DateTimePicker)
                                If Not IsNull(myReader.Item(mydtp.Tag)) Then mydtp.Value = myReader.Item(mydtp.Tag)
                            ElseIf TypeOf ctl Is FlatComboBox Then
                                Dim mycbo As FlatComboBox = CType(ctl, FlatComboBox)
                                Debug.Print(mycbo.Tag)
                                ' The haulier is saved as free text, so it is written into Text
                                ' instead of being matched by ID.
                                If mycbo.Name = "cboHaulier" Then
                                    'This is not a standard id_linked item
                                    mycbo.Text = "" & myReader.Item(mycbo.Tag)
                                Else
                                    For Each myitem As FlatComboBoxItem In mycbo.Items
                                        ' Compares each item's ID with the column value passed
                                        ' through NullToZero; the first match is taken and the
                                        ' loop stops.
                                        If myitem.ID = NullToZero(myReader.Item(mycbo.Tag), 0) Then
                                            thisItem = myitem
                                            ' The combo tagged CustomerID is not selected here.
                                            ' Its match is held in myCust and applied to cboDepot
                                            ' only after ClearPallet.
                                            If mycbo.Tag = "CustomerID" Then
                                                myCust = thisItem
                                            Else
                                                mycbo.SelectedItem = thisItem
                                            End If
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Next
                    ' Copies the Complete flag; chk_CheckedChanged then colours the box.
                    chkLorryComplete.Checked = myReader("Complete")
                End If
                myReader.Close()
                ' Runs a second time now that GDN and date are loaded, so the next-position query
                ' uses this dispatch's values. The call inside ClearConsignment ran while they
                ' were still blank.
                ClearPallet()

                ''adding customer is last
                If Not myCust Is Nothing Then cboDepot.SelectedItem = myCust

                'get last manual change ref
                If Not myDepot Is Nothing Then cboSalesOrder.SelectedItem = myDepot


            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmDispatch cboDispatch_SelectedIndexChanged", eErrorLevel.Normal, "", False)
            Finally
                If Not myReader Is Nothing Then
                    If Not myReader.IsClosed Then myReader.Close()
                End If
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Switches between barcode entry and stock-item entry. The choice is saved as the
    ''' DispatchBarcoded option, and auto-scan can be enabled only in barcoded mode.
    ''' </summary>
    Private Sub chkBarcoded_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBarcoded.CheckedChanged
        'Description:  Change background colour on checked
        '------------------------------------------------------------------------------
        'Revisions:    001
        If chkBarcoded.Checked Then
            chkBarcoded.ForeColor = Color.Red
        Else
            chkBarcoded.ForeColor = SystemColors.ControlText
        End If
        'save entered value in options
        mySettings.OptionValue("DispatchBarcoded") = chkBarcoded.Checked
        chkBarcodeAutoScan.Enabled = chkBarcoded.Checked
        grpBarcode.Visible = chkBarcoded.Checked
        grpStockItem.Visible = Not chkBarcoded.Checked

        ' Resets the pallet fields so that intSalesItemID is recomputed for the new mode.
        ClearPallet()

        If Not chkBarcoded.Checked Then
            ' When leaving barcoded mode, re-runs the sales order selection handler directly,
            ' passing this event's sender and args.
            cboSalesOrder_SelectedIndexChanged(sender, e)
        End If

    End Sub
    ''' <summary>
    ''' Shared by the lorry-complete and close-stock boxes: the text shows red while a box is
    ''' checked.
    ''' </summary>
    Private Sub chk_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles chkLorryComplete.CheckedChanged, chkCloseStock.CheckedChanged
        'Description:  Change background colour on checked
        '------------------------------------------------------------------------------
        'Revisions:    001
        Dim myChk As CheckBox = CType(sender, CheckBox)
        If myChk.Checked Then
            myChk.ForeColor = Color.Red
        Else
            myChk.ForeColor = SystemColors.ControlText
        End If
    End Sub

#End Region

End Class

' Sets up the dispatch form and reads weights from serial-port scales. On load it restores
' checkbox states from saved user options, fills the location, position, depot, pallet and airport
' lists, formats the grids, and enables buttons from the screen permissions. It also stores the
' scales type in iScales, which the DataReceived handler uses to choose how to read and parse the
' port. Incoming weights are written into row 1, column 3 of flexUnits. A positive reading, or an
' error, closes COMScales, and closing the form closes it too if it is still open.
Option Explicit On
Imports System.IO.Ports
Imports C1.Win.C1FlexGrid
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.StockControl.clsStockFunctions
Partial Public Class frmDispatch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The IsOpen check matters because the DataReceived handler may already have closed the port,
    ''' after a positive weight or an error.
    ''' </summary>
    Private Sub frmDispatch_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If COMScales.IsOpen Then
            'Close the port  
            COMScales.Close()
        End If

    End Sub

    Private Sub frmDispatch_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Hourglass(True)

            InitialiseModule()

            FillLocationCombo()

            btnDelete.Enabled = blnScreenDelete

            ' NullToZero turns a missing setting into 0.
            intProductUnitType = NullToZero(AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.intProductUnitType), 0)
            BarcodeEngine = AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.BarcodeEngine)
            iScales = NullToZero(mySettings.OptionValue("ScalesType"), 0)

            ' A missing option is saved as its default and the checkbox keeps its designer state;
            ' a stored value is copied onto the checkbox.
            If mySettings.OptionValue("DispatchBarcoded") = Nothing Then
                mySettings.OptionValue("DispatchBarcoded") = False
            Else
                chkBarcoded.Checked = mySettings.OptionValue("DispatchBarcoded")
            End If

            If mySettings.OptionValue("DispatchBarcodeAutoScan") = Nothing Then
                mySettings.OptionValue("DispatchBarcodeAutoScan") = False
            Else
                chkBarcodeAutoScan.Checked = mySettings.OptionValue("DispatchBarcodeAutoScan")
            End If

            ' Unlike the other options, AutoCalcStock defaults to True, and the checkbox is set
            ' from the option even on first use.
            If mySettings.OptionValue("AutoCalcStock") = Nothing Then
                mySettings.OptionValue("AutoCalcStock") = True
            End If
            chkAutoCalcStock.Checked = mySettings.OptionValue("AutoCalcStock")

            If mySettings.OptionValue("DispatchFreeStock") = Nothing Then
                mySettings.OptionValue("DispatchFreeStock") = False
            Else
                chkFreeStock.Checked = mySettings.OptionValue("DispatchFreeStock")
            End If

            ' Positions 1 to 26 are added to both position lists, and each item's ID equals its
            ' displayed number.
            For i As Integer = 1 To 26
                cboPosition.Items.Add(New RentaRio.FlatComboBoxItem(i.ToString, "", "", "", i))
                cboUpdatePosition.Items.Add(New RentaRio.FlatComboBoxItem(i.ToString, "", "", "", i))
            Next
            FillDepotCombo()
            FillPalletCombo()

            FillAirportCombo()

            FormatGrid(flexUnits, True)
            FormatGrid(flexLorry)
            dtpETA.CustomFormat = DateTimeFormat()
            btnSaveLorry.Enabled = blnScreenEdit
            btnLogDispatch.Enabled = blnScreenAdd
            btnUpdatePosition.Enabled = blnScreenEdit
            btnRemoveItem.Enabled = blnScreenDelete

            'NORVANIX Specific
            If AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.NORVANIX) = 1 Then
                txtGDN.Enabled = False
            End If

            If blnAdmin = True Then flexUnits.Enabled = True

            ' The weights button is enabled only when a non-zero scales type is configured, and 0
            ' means no scales.
            If NullToZero(mySettings.OptionValue("ScalesType"), 0) = 0 Then
                btnGetWeights.Enabled = False
            Else
                btnGetWeights.Enabled = True
            End If

            ' The setting is compared as the string "1", so any other value leaves single-order
            ' dispatch off.
            If AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.intDispatchSingleOrder) = "1" Then
                blnDispatchSingleOrder = True
            Else
                blnDispatchSingleOrder = False
            End If


        Catch myException As Exception
            SystemGlobals.ErrLog.WriteToErrLog(myException, "frmDispatch_Load", , , False)
        End Try
        ' This call sits after the Try block, so the cursor is reset even when loading fails and
        ' the error is only logged.
        Hourglass(False)
    End Sub

    ''' <summary>
    ''' SerialPort raises DataReceived on a worker thread, so every grid update below is marshalled
    ''' to the UI thread with BeginInvoke.
    ''' </summary>
    Private Sub COMScales_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles COMScales.DataReceived

        Dim intBatchID As Integer

        Dim strText As String
        Dim intClarity As Integer
        Dim fltWeight As Single
        Dim strSep As String

        Try
            ' Data that arrives while monitoring is off is ignored and left unread.
            If blnMonitorCOMPort = False Then Exit Sub

            intBatchID = 0
            intClarity = 0

            strSep = Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator

            'use .ReadLine for TGF2 else use Read Existing
            If iScales = 8 Then
                strText = COMScales.ReadLine()
            Else
                strText = COMScales.ReadExisting()
            End If

            If strText <> "" Then

                If iScales = 7 Then
                    ' Everything except digits, '-' and '.' is removed, so "ST,+ 12.50kg" becomes
                    ' "12.50" and Val gives 12.5. Val stops at the first character that is invalid
                    ' for it, so "1.2.3" yields 1.2.
                    strText = System.Text.RegularExpressions.Regex.Replace(strText, "[^-.0-9]", "")
                    Try
                        fltWeight = Val(strText)
                    Catch ex As Exception
                        MessageBox.Show(ex.ToString)
                    End Try
                Else
                    fltWeight = GetWeightFromText(strText)
                End If
                Me.BeginInvoke(New MethodInvoker(Sub() flexUnits.SetData(1, 3, fltWeight.ToString)))
                ' Only a positive weight stops monitoring and closes the port, so zero or negative
                ' readings keep the port listening for more data.
                If fltWeight > 0 Then
                    COMScales.Close()
                    blnMonitorCOMPort = False
                End If

            Else
                ' An empty read clears the weight cell and runs AfterEdit, so anything that
                ' depends on the cell is recalculated.
                Me.BeginInvoke(New MethodInvoker(Sub()
                                                     flexUnits.SetData(1, 3, "")
                                                     AfterEdit(3, 1)
                                                 End Sub))

            End If

        Catch myException As Exception
            ' On any error the port is closed, but blnMonitorCOMPort keeps its current value.
            SystemGlobals.ErrLog.WriteToErrLog(myException, "frmGoodsIntake COMScales_DataReceived", eErrorLevel.critical, "", False)
            COMScales.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Fills cboLocation with intake locations that are not hidden and whose RecordStatus is below
    ''' 201, ordered by name. It preselects the one matching the saved IntakeLocationID; with no
    ''' match, or an ID of 0, nothing is selected.
    ''' </summary>
    Private Sub FillLocationCombo()

        Dim strSQL As String
        Dim cComm As SqlCommand
        Dim drItem As SqlDataReader
        Dim cboItem As RentaRio.FlatComboBoxItem
        Dim cboSelItem As RentaRio.FlatComboBoxItem
        Dim intLocationID As Integer

        strSQL = "SELECT LocationID, LocationName " &
                "FROM PM_Location " &
                "WHERE (RecordStatus < 201 AND Hide = 0 AND IntakeLocation = 1) ORDER BY LocationName"
        drItem = Nothing

        Try
            ' create a new command based on this SQL and CN
            cComm = New SqlCommand(strSQL, PMdb.cnn)

            ' execute the selection query
            drItem = cComm.ExecuteReader

            cboSelItem = Nothing
            intLocationID = NullToZero(mySettings.OptionValue("IntakeLocationID"), 0)

            With cboLocation
                .BeginUpdate()
                .Items.Clear()
                While drItem.Read
                    ' Column 1 (the name) is the display text, and column 0 (LocationID) becomes
                    ' the item ID that is compared below.
                    cboItem = New RentaRio.FlatComboBoxItem(drItem.Item(1), , , , drItem.Item(0))
                    .Items.Add(cboItem)

                    If intLocationID = cboItem.ID Then
                        cboSelItem = cboItem
                    End If

                End While
                ' The reader is closed as soon as the rows are read, and the Finally block closes
                ' it if an exception interrupted the loop.
                drItem.Close()
                If cboSelItem IsNot Nothing Then
                    .SelectedItem = cboSelItem
                End If

                .EndUpdate()

            End With

        Catch SQLex As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(SQLex, "frmDispatch FillLocationCombo SqlException", eErrorLevel.err)

        Catch myException As Exception
            SystemGlobals.ErrLog.WriteToErrLog(myException, "frmDispatch FillLocationCombo", eErrorLevel.err)

        Finally
            If drItem IsNot Nothing Then
                If Not drItem.IsClosed Then
                    drItem.Close()
                End If
            End If
            Hourglass(False)
        End Try

    End Sub

End Class

' Handles edits to the transfer grid on the stock adjustment form, and the gross weight reading
' that sets the split pallet row, the row at iTransferStockPosition. Editing AdjustQuantity or
' TotalQuantity in any row recomputes the other one from OriginalQuantity. The split row's
' AdjustQuantity is the gross weight minus the other rows' weights and the chosen pallet type's
' default weight. Gross weight reaches txtGrossWeight either from a direct scale read or later
' through COMScales_DataReceived while blnMonitorCOMPort is set. Each change to that text box
' recalculates the split row, and row 0 is skipped everywhere as the header.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.AppGlobals
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.SystemGlobals

Imports System.Globalization
Imports System.Text.RegularExpressions

Partial Public Class frmAdjustStock
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region


#Region "Grid Functions"

    ''' <summary>
    ''' Keeps the pair consistent as TotalQuantity = OriginalQuantity - AdjustQuantity; for example,
    ''' with Original 10, entering Adjust 3 gives Total 7, and then entering Total 4 gives Adjust 6.
    ''' </summary>
    Private Sub flexTransfer_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexTransfer.AfterEdit

        Try
            With flexTransfer
                ' If a field is changed, mark row as change
                .Rows(e.Row).UserData = 2
                Dim strColName As String = .Cols(e.Col).Name
                Select Case strColName
                    Case "AdjustQuantity"
                        .Rows(e.Row)("TotalQuantity") = .Rows(e.Row)("OriginalQuantity") - .Rows(e.Row)("AdjustQuantity")
                    Case "TotalQuantity"
                        .Rows(e.Row)("AdjustQuantity") = .Rows(e.Row)("OriginalQuantity") - .Rows(e.Row)("TotalQuantity")
                End Select

                ' The split row is recalculated only when some other row was edited and the gross
                ' weight is numeric, so manual edits to the split row itself are not overwritten
                ' here.
                If Not (.Rows(e.Row).Index = iTransferStockPosition) And IsNumeric(txtGrossWeight.Text) Then
                    Dim SplitPallet As C1.Win.C1FlexGrid.Row
                    Dim sngTotalWeight As Single
                    For Each SplitPallet In .Rows
                        If SplitPallet.Index > 0 Then
                            If SplitPallet.Index = iTransferStockPosition Then
                                'Get Gross Weight
                                sngTotalWeight = NullToZero(txtGrossWeight.Text)
                                ' A negative ID means no pallet type is chosen; the whole handler
                                ' exits, so the AutoSizeCol calls below are skipped too.
                                If cboTfrSplitpalletType.ID < 0 Then
                                    MsgBox("Please select a pallet type", MsgBoxStyle.Critical, AppGlobals.MyApp)
                                    Exit Sub
                                End If

                                ' The pallet's default weight goes into the form-level
                                ' sngNewPalletWeight, which txtGrossWeight_TextChanged also sets
                                ' and uses.
                                sngNewPalletWeight = PMdb.DLookup("DefaultWeight", "PM_StockCode", "StockCodeID=" & cboTfrSplitpalletType.ID)
                                Dim sngAdjWeight As Single
                                Dim spl As C1.Win.C1FlexGrid.Row
                                With flexTransfer
                                    For Each spl In .Rows
                                        If spl.Index > 0 Then
                                            If Not spl.Index = iTransferStockPosition Then
                                                ' Each non-split row adds AdjustQuantity times its
                                                ' DefaultWeight, with a null weight counted as zero.
                                                sngAdjWeight = sngAdjWeight + spl("AdjustQuantity") * NullToZero(spl("DefaultWeight"))

                                            End If
                                        End If
                                    Next
                                    .AutoSizeCol(5)
                                End With
                                sngAdjWeight = sngAdjWeight + sngNewPalletWeight
                                ' Example: gross 500, other rows 2 x 100 and 1 x 50 (250), pallet
                                ' 25, so AdjustQuantity is 225 and TotalQuantity is Original minus
                                ' 225; unlike txtGrossWeight_TextChanged, neither value is clamped
                                ' here.
                                SplitPallet("AdjustQuantity") = sngTotalWeight - sngAdjWeight
                                SplitPallet("TotalQuantity") = SplitPallet("OriginalQuantity") - SplitPallet("AdjustQuantity")
                            End If
                        End If
                    Next
                End If

                .AutoSizeCol(5)
                .AutoSizeCol(e.Col)
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAdjustStock flexSplit_AfterEdit", eErrorLevel.errMedium)
        End Try

    End Sub
    ''' <summary>
    ''' When the intAllowSplitWeightEdit setting is non-zero, a non-admin user with scales in use
    ''' cannot edit the split row; the check uses the selected row (RowSel), not e.Row.
    ''' </summary>
    Private Sub flexTransfer_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexTransfer.BeforeEdit
        If myConfig.GetSetting(clsConfig.eOptionID.intAllowSplitWeightEdit) <> 0 Then
            If flexTransfer.RowSel = iTransferStockPosition And Not blnAdmin And bUseScales Then
                e.Cancel = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rejects non-numeric editor text in the two quantity columns, so the subtractions in
    ''' flexTransfer_AfterEdit work on numbers.
    ''' </summary>
    Private Sub flexTransfer_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexTransfer.ValidateEdit

        Try
            With flexTransfer
                Dim strColName As String = .Cols(e.Col).Name
                Select Case strColName
                    Case "AdjustQuantity", "TotalQuantity"
                        If Not IsNumeric(.Editor.Text) Then e.Cancel = True

                End Select

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAdjustStock flexSplit_ValidateEdit", eErrorLevel.errMedium)
        End Try
    End Sub

#End Region

#Region "Control Functions"

    ''' <summary>
    ''' A label is printed only when a batch exists for the barcode; otherwise caption 104 is shown
    ''' and focus returns to the barcode box.
    ''' </summary>
    Private Sub btnPrintLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintLabel.Click

        Dim objSB As New clsStockBatch

        If objSB.BatchExists(txtBarcode.Text) Then
            objSB.PrintLabel(0, True)

        Else
            MessageBox.Show(myCaptions.ReadCaption(104), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtBarcode.Focus()

        End If

    End Sub

    Private Sub btnFillGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFillGrid.Click

        FillStocks()

    End Sub

    ''' <summary>
    ''' Reads the gross weight for the ScalesType setting. Types 1, 2, 3, 5, 6 and 9 read at once
    ''' and write the result into txtGrossWeight. Types 4, 7 and 8 clear the box, set up COMScales
    ''' and arm blnMonitorCOMPort, leaving the value to arrive in COMScales_DataReceived. If that
    ''' setup fails, or the type is unknown, 0 is written. Exit Sub still runs the Finally block, so
    ''' the hourglass is always reset.
    ''' </summary>
    Private Sub lnkGrossWeight_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkGrossWeight.LinkClicked

        Try
            Hourglass(True)
            ' Disarms monitoring first, so a pending serial event cannot overwrite the box while a
            ' new read starts.
            blnMonitorCOMPort = False

            iScales = NullToZero(mySettings.OptionValue("ScalesType"))

            Dim sngWeight As Single = 0
            Select Case iScales
                Case 1 'Avery
                    sngWeight = GetWeightFromScales(mySettings.OptionValue("ScalesCOMPort"))
                Case 2 'Jadever JCS-T-150A &Jadever JCS-T-300A
                    sngWeight = GetWeightFromScalesJadever(mySettings.OptionValue("ScalesCOMPort"))
                Case 3 'Avery WT *Deprecated because all their old built scales monitor the old position
                    sngWeight = GetWeightFromScalesAveryWT(mySettings.OptionValue("ScalesCOMPort"))
                Case 4 'Avery WT Triggered
                    ' Clearing the box fires TextChanged, which treats the gross as 0 and resets
                    ' the split row to AdjustQuantity 0.
                    txtGrossWeight.Text = ""
                    If SetScaleSettings(COMScales, 1) Then

                        blnMonitorCOMPort = True
                        Exit Sub
                    End If

                Case 5 'Delmer CASC12001A
                    sngWeight = GetWeightFromScalesDelmerCASC12001A(mySettings.OptionValue("ScalesCOMPort"))
                Case 6 'Endel
                    sngWeight = GetWeightFromScalesEndel(mySettings.OptionValue("ScalesCOMPort"))
                Case 7 'Avery Tronix BW/2 or Mettler Toledo
                    txtGrossWeight.Text = ""

                    If SetScaleAveryTronixSettings(COMScales, 1) Then

                        blnMonitorCOMPort = True
                        Exit Sub
                    End If
                Case 8
                    txtGrossWeight.Text = ""
                    If SetScaleSettingsDelmerZ2(COMScales, 1) Then

                        blnMonitorCOMPort = True
                        Exit Sub
                    End If
                Case 9
                    sngWeight = GetWeightFromScalesEPELSA_BC060(mySettings.OptionValue("ScalesCOMPort"))
            End Select

            ' Setting the text fires txtGrossWeight_TextChanged, which recalculates the split row
            ' from this weight.
            txtGrossWeight.Text = sngWeight

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmGoodsIntake lnkGrossWeight_LinkClicked", eErrorLevel.errMedium)

        Finally
            Hourglass(False)

        End Try

    End Sub

    ''' <summary>
    ''' Runs on every change, whether typed or from the scales. A negative pallet ID shows the
    ''' message each time; ID 0 counts as a pallet weighing nothing.
    ''' </summary>
    Private Sub txtGrossWeight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGrossWeight.TextChanged
        Try
            Dim sngTotalWeight As Single = NullToZero(txtGrossWeight.Text)

            If cboTfrSplitpalletType.ID < 0 Then
                MsgBox("Please select a pallet type", MsgBoxStyle.Critical, AppGlobals.MyApp)
                Exit Sub
            Else
                If cboTfrSplitpalletType.ID > 0 Then
                    sngNewPalletWeight = PMdb.DLookup("DefaultWeight", "PM_StockCode", "StockCodeID=" & cboTfrSplitpalletType.ID)
                Else
                    sngNewPalletWeight = 0
                End If


            End If
            Dim sngLowestWeight As Single = 0
            Dim sngAdjWeight As Single = 0
            With flexTransfer
                Dim spl As C1.Win.C1FlexGrid.Row
                For Each spl In .Rows
                    If spl.Index > 0 Then
                        If spl.Index = iTransferStockPosition Then
                        Else
                            sngLowestWeight = spl("OriginalQuantity") * NullToZero(spl("DefaultWeight"))
                            ' Each non-split row adds AdjustQuantity times DefaultWeight to the
                            ' weight that is not on the split pallet.
                            sngAdjWeight = sngAdjWeight + spl("AdjustQuantity") * NullToZero(spl("DefaultWeight"))

                        End If
                    End If
                Next
                .AutoSizeCol(5)
            End With

            sngLowestWeight = sngLowestWeight + sngNewPalletWeight
            sngAdjWeight = sngAdjWeight + sngNewPalletWeight

            With flexTransfer
                Dim spl As C1.Win.C1FlexGrid.Row
                For Each spl In .Rows
                    If spl.Index > 0 Then
                        If spl.Index = iTransferStockPosition Then
                            ' The split row is marked changed even when its values end up the
                            ' same.
                            spl.UserData = 2
                            ' If the gross weight does not exceed the other weight plus the
                            ' pallet, the split row gets AdjustQuantity 0 and keeps its full
                            ' OriginalQuantity (gross 200, others 250 gives 0). Otherwise
                            ' TotalQuantity is floored at zero (original 100, adjust 150 gives
                            ' total 0).
                            If sngTotalWeight - sngAdjWeight > 0 Then
                                spl("AdjustQuantity") = sngTotalWeight - sngAdjWeight
                                If spl("OriginalQuantity") - spl("AdjustQuantity") > 0 Then
                                    spl("TotalQuantity") = spl("OriginalQuantity") - spl("AdjustQuantity")
                                Else
                                    spl("TotalQuantity") = 0
                                End If
                            Else
                                spl("AdjustQuantity") = 0
                                spl("TotalQuantity") = spl("OriginalQuantity")
                            End If
                        End If
                    End If
                Next
                .AutoSizeCol(5)
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "txtGrossWeight_TextChanged", eErrorLevel.errMedium)
        End Try

    End Sub

    ''' <summary>
    ''' Acts only while lnkGrossWeight_LinkClicked has armed blnMonitorCOMPort. Type 8 reads a whole
    ''' line; other types take whatever is buffered, so one reading may arrive across several
    ''' events.
    ''' </summary>
    Private Sub COMScales_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles COMScales.DataReceived

        Dim str As String
        Dim strGrossWeight As String = ""

        Try

            If Not blnMonitorCOMPort Then
                Exit Sub
            End If

            Dim k As Integer = 0
            Dim j As Integer = 0
            Dim sDecimalSeparator As String = NumberFormatInfo.CurrentInfo.NumberDecimalSeparator

            If iScales = 8 Then 'Delmer Pallet Z2
                strGrossWeight = COMScales.ReadLine()
            Else
                strGrossWeight = COMScales.ReadExisting()
            End If

            str = strGrossWeight
            Debug.WriteLine(str)

            If strGrossWeight <> "" Then
                Dim SngResult As Single
                If iScales = 7 Then
                    ' For type 7, everything except digits, minus and dot is stripped, then Val
                    ' parses the rest with a dot as the decimal point.
                    strGrossWeight = Regex.Replace(strGrossWeight, "[^-.0-9]", "")

                    Try
                        SngResult = Val(strGrossWeight)

                    Catch ex As Exception
                        MessageBox.Show(ex.ToString)
                    End Try
                Else
                    SngResult = GetWeightFromText(strGrossWeight)
                End If

                ' SerialPort raises DataReceived on a secondary thread, so the text box is written
                ' through SetTextFromPort rather than directly; this fires the split
                ' recalculation.
                SystemFunctions.SetTextFromPort(txtGrossWeight, SngResult.ToString)


                ' The first positive reading ends monitoring and closes the port; zero or negative
                ' readings keep it listening.
                If SngResult > 0 Then
                    COMScales.Close()

                    blnMonitorCOMPort = False

                End If

            Else
                ' An empty read clears the box, which resets the split row through TextChanged.
                SystemFunctions.SetTextFromPort(txtGrossWeight, "")

            End If

        Catch ex As Exception
            ' The raw received text is logged and the port is closed on any error, but
            ' blnMonitorCOMPort is left as it was.
            ErrLog.WriteToErrLog(ex, "frmGoodsIntake COMScales_DataReceived Data = " & str, eErrorLevel.errHigh)
            COMScales.Close()


        End Try


    End Sub

#End Region

End Class

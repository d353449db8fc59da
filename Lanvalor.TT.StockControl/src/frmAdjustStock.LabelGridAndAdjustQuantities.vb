' Loads a scanned batch's details into grids and records stock adjustments against it.
' FillLabelGrid shows the label fields of one barcode as caption and value rows, while
' FillItemsGrid lists the batch's stock items with editable total and adjustment columns. Edits in
' flexItems are validated, then kept consistent by flexItems_AfterEdit, which also tags each
' edited row through its UserData. btnAdjust_Click reads those tags to post adjustments, may close
' the batch, notifies users, calls GetBarcodeDetails and offers a label print. Changing the
' barcode text hides the adjustment tabs until details are fetched again.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Common.UserGlobals

Partial Public Class frmAdjustStock
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Label Print"

    ''' <summary>
    ''' Builds a transposed view: each field of the procedure's result becomes a row, with its
    ''' localized caption in column 0 and its value from the first record in column 1. With no
    ''' record, only the captions appear.
    ''' </summary>
    Private Sub FillLabelGrid()
        Dim rdr As SqlClient.SqlDataReader = Nothing
        Try
            '---get the data---
            Dim cmd As New SqlClient.SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure

                ' Barcodes starting with PKC, in any case, use the package label query. A barcode
                ' shorter than three characters makes Substring throw, and the general catch logs
                ' it as a warning.
                If txtBarcode.Text.Substring(0, 3).ToUpper() = "PKC" Then
                    .CommandText = "QRY_Trace_BarcodeLabelPackage"
                Else
                    .CommandText = "QRY_Trace_BarcodeLabel"
                End If

                .Parameters.Add(New SqlClient.SqlParameter("@Barcode", txtBarcode.Text))
            End With
            rdr = cmd.ExecuteReader

            With flexLabel
                .Redraw = False
                .Clear()
                ' One grid row per field, sized before any read so both loops can index rows
                ' directly.
                .Rows.Count = rdr.FieldCount
                .Cols.Count = 2

                Dim r As C1.Win.C1FlexGrid.Row
                For i As Integer = 0 To rdr.FieldCount - 1
                    r = .Rows(i)
                    r(0) = myCaptions.ReadDBCaption(rdr.GetName(i))
                Next

                ' Only the first record is shown; any further records are not read.
                If rdr.HasRows Then
                    rdr.Read()
                    For i As Integer = 0 To rdr.FieldCount - 1
                        r = .Rows(i)
                        r(1) = rdr(i)
                    Next
                End If

                .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                ' Fixing column 0 keeps the captions as a header column beside the values.
                .Cols.Fixed = 1

                .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

                .AutoSizeCols(0, .Cols.Count - 1, 2)

            End With

        Catch ex As SqlClient.SqlException
            ErrLog.WriteToErrLog(ex, "frmAdjustStock FillLabelGrid SqlException", eErrorLevel.err, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAdjustStock FillLabelGrid", eErrorLevel.warning, "", False)
        Finally
            ' This close covers the exception paths, and Redraw is restored even when the query
            ' fails, so the grid does not stay frozen.
            If rdr IsNot Nothing Then
                If Not rdr.IsClosed Then
                    rdr.Close()
                End If
            End If
            flexLabel.Redraw = True
        End Try

    End Sub

#End Region

#Region "Class Events"

#Region "Status Grid Events"

    Private Sub flexStock_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexStock.DoubleClick
        With flexStock
            ' Row 0 is the header, and iBarcodeCol must point past column 0 before a double-click
            ' can load a barcode.
            If .MouseRow > 0 And iBarcodeCol > 0 Then
                ' When the text differs, this fires txtBarcode_TextChanged, which hides the tabs
                ' before GetBarcodeDetails runs.
                txtBarcode.Text = CType(.GetData(.MouseRow, iBarcodeCol), String)
                GetBarcodeDetails()
            End If
        End With
    End Sub


#End Region
    ''' <summary>
    ''' Any edit to the barcode hides the adjustment tabs and disables label printing, so nothing
    ''' can act on details loaded for a previous barcode.
    ''' </summary>
    Private Sub txtBarcode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBarcode.TextChanged
        tbcAdjustment.Visible = False
        btnPrintLabel.Enabled = False
    End Sub
#Region "Adjust Tab"

    ''' <summary>
    ''' Loads the batch's stock items for the current barcode into flexItems, naming columns after
    ''' the fields so later code can address cells by name. Row 0 holds captions; each data row
    ''' starts with UserData 1, which btnAdjust_Click treats as unchanged.
    ''' </summary>
    Private Sub FillItemsGrid()
        flexItems.Rows.Count = 0
        Dim rdr As SqlClient.SqlDataReader = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_StockBatch_Adjust"

                .Parameters.AddWithValue("@Barcode", txtBarcode.Text)
            End With

            Hourglass(True)
            rdr = cmd.ExecuteReader()

            With flexItems
                .BeginUpdate()
                .Clear()
                .Rows.Count = 0
                .Cols.Count = rdr.FieldCount
                .Cols(0).Visible = False
                Dim dr As C1.Win.C1FlexGrid.Row = .Rows.Add()


                For i As Integer = 0 To rdr.FieldCount - 1
                    .Cols(i).Name = rdr.GetName(i)
                    dr(i) = myCaptions.ReadDBCaption(rdr.GetName(i))
                    Select Case rdr.GetName(i)
                        ' Fixing every column up to and including Description keeps them in place
                        ' while the rest scroll.
                        Case "Description"
                            'should be frozen - move to first column - https://helpcentre.componentone.com/be-BE/display/NETFAQ/How+do+I+freeze+some+rows+in+a+FlexGrid+and+allow+the+rest+to+scroll+away+
                            .Cols.Fixed = i + 1
                        ' The original values stay in the row although hidden, because
                        ' flexItems_AfterEdit reads them by offset.
                        Case "OriginalQuantity", "OriginalWeight", "StockTypeID", "AdjustStockCodeID"
                            .Cols(i).Visible = False
                        Case "TotalQuantity", "AdjustQuantity"
                            ' Typed as Single so edited values take part in the arithmetic of
                            ' flexItems_AfterEdit.
                            .Cols(i).DataType = GetType(Single)
                            .Cols(i).Format = NumberFormat(eWeightDecimals.Quantity)
                        Case "TotalWeight", "AdjustWeight"
                            .Cols(i).DataType = GetType(Single)
                            .Cols(i).Format = NumberFormat(eWeightDecimals.Weight)
                        Case "UseByDate"
                            .Cols(i).DataType = GetType(Date)
                            .Cols(i).Format = DateTimeFormat()
                    End Select
                Next
                ' DefaultUnitID is read by flexItems_AfterEdit but not shown.
                .Cols("DefaultUnitID").Visible = False

                .Rows.Fixed = 1
                If rdr.HasRows Then
                    While rdr.Read()
                        dr = .Rows.Add()
                        ' UserData marks row state: 1 loaded, 2 edited, 10 edited to a total
                        ' quantity of zero.
                        dr.UserData = 1
                        For j As Integer = 0 To rdr.FieldCount - 1
                            dr(j) = rdr(j)

                            Select Case rdr.GetName(j)
                                Case "AdjustQuantity", "AdjustWeight"
                                    ' Only the adjustment cells get the Adjust style.
                                    .SetCellStyle(dr.Index, j, "Adjust")
                            End Select

                        Next
                    End While
                End If

                .AutoSizeCols()
            End With
            ' Closed once the grid is filled; the check in Finally then skips a second close.
            rdr.Close()

        Catch Sx As SqlClient.SqlException
            ErrLog.WriteToErrLog(Sx, "frmAdjustStock FillItemsGrid SqlException", eErrorLevel.err, "", False)
        Catch Ex As Exception
            ErrLog.WriteToErrLog(Ex, "frmAdjustStock FillItemsGrid", eErrorLevel.warning, "", False)
        Finally
            If rdr IsNot Nothing Then
                If Not rdr.IsClosed Then
                    rdr.Close()
                End If
            End If
            ' EndUpdate and Hourglass(False) run on every path, pairing BeginUpdate and
            ' Hourglass(True) above.
            flexItems.EndUpdate()
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps Total = Original + Adjust true for quantity and weight after each edit. The offsets
    ''' expect OriginalQuantity, TotalQuantity, AdjustQuantity, OriginalWeight, TotalWeight and
    ''' AdjustWeight to be adjacent in that order.
    ''' </summary>
    Private Sub flexItems_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexItems.AfterEdit
        Try
            With flexItems
                Dim dr As C1.Win.C1FlexGrid.Row = .Rows(e.Row)
                dr.UserData = 2
                ' For rows whose DefaultUnitID is 7, quantity and weight are kept equal: the
                ' edited value is copied to its counterpart and the counterpart's partner is
                ' recomputed. With both originals at 10, setting TotalQuantity to 7 sets
                ' TotalWeight to 7 and AdjustWeight to -3.
                If dr("DefaultUnitID") = 7 Then
                    Select Case .Cols(e.Col).Name
                        Case "TotalQuantity"
                            dr(e.Col + 3) = dr(e.Col)
                            dr(e.Col + 4) = dr(e.Col) - dr(e.Col + 2)
                        Case "AdjustQuantity"
                            dr(e.Col + 3) = dr(e.Col)
                            dr(e.Col + 2) = dr(e.Col + 1) + dr(e.Col + 3)
                        Case "TotalWeight"
                            dr(e.Col - 3) = dr(e.Col)
                            dr(e.Col - 2) = dr(e.Col) - dr(e.Col - 4)
                        Case "AdjustWeight"
                            dr(e.Col - 3) = dr(e.Col)
                            dr(e.Col - 4) = dr(e.Col - 5) + dr(e.Col - 3)
                    End Select

                End If
                ' Recomputes the partner of the edited column: with an original of 10, entering
                ' AdjustQuantity -2 gives TotalQuantity 8, and entering TotalQuantity 8 gives
                ' AdjustQuantity -2.
                Select Case .Cols(e.Col).Name
                    Case "AdjustQuantity", "AdjustWeight"
                        dr(e.Col - 1) = dr(e.Col - 2) + dr(e.Col)
                    Case "TotalQuantity", "TotalWeight"
                        dr(e.Col + 1) = dr(e.Col) - dr(e.Col - 1)
                End Select
                ' A zero total replaces the edited flag with 10, which btnAdjust_Click uses to
                ' close the batch when this row is its primary item; a later edit to a nonzero
                ' total goes back to 2 through the earlier assignment.
                If dr("TotalQuantity") = 0 Then
                    dr.UserData = 10
                End If
                .AutoSizeCol(e.Col)
            End With
        Catch Ex As Exception
            ErrLog.WriteToErrLog(Ex, "frmAdjustStock flexItems_AfterEdit", eErrorLevel.warning, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Refuses non-numeric text, including an empty cell, in the four numeric columns, so
    ''' flexItems_AfterEdit only computes with numbers, and refuses text in UseByDate that does not
    ''' parse as a date.
    ''' </summary>
    Private Sub flexItems_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexItems.ValidateEdit
        Try
            With flexItems
                Select Case .Cols(e.Col).Name
                    Case "AdjustQuantity", "AdjustWeight", "TotalQuantity", "TotalWeight"
                        If Not IsNumeric(.Editor.Text) Then
                            e.Cancel = True
                        End If
                    Case "UseByDate"
                        If Not IsDate(.Editor.Text) Then
                            e.Cancel = True
                        End If
                End Select
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAdjustStock flexItems_ValidateEdit", eErrorLevel.warning, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Posts the edited rows as adjustments against the batch, then notifies users, refreshes the
    ''' details and offers to print a new label.
    ''' </summary>
    Private Sub btnAdjust_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdjust.Click
        If Not HasPermission(ePermissionType.StockAdjust, True) Then Exit Sub

        ' A blank or whitespace-only reason stops here, since VB compares a string to Nothing as
        ' to an empty string.
        If txtReason.Text.Trim = Nothing Then
            MessageBox.Show(myCaptions.ReadCaption("MSG_0047"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtReason.Focus()
            Exit Sub
        End If

        Try
            Dim cBatch As New clsStockBatch

            ' Without a matching batch the handler exits before posting anything.
            If Not cBatch.BatchExists(txtBarcode.Text) Then Exit Sub


            Dim bRefreshGrid As Boolean = False
            For Each dr As C1.Win.C1FlexGrid.Row In flexItems.Rows
                ' Only rows flagged 2 or 10 by flexItems_AfterEdit are posted; each is matched to
                ' its stock item by StockItemID, and the row's AdjustQuantity and AdjustWeight
                ' become the adjustment.
                If dr.UserData > 1 Then
                    For Each ci As clsStockItem In cBatch.StockItems
                        If ci.StockItemID = dr("StockItemID") Then
                            ci.AddAdjustment(CSng(dr("AdjustQuantity")), CSng(dr("AdjustWeight")), txtReason.Text, eMovementSource.StockAdjustment, 0, "")
                            If dr.UserData = 10 And cBatch.PrimaryItem Is ci Then
                                bRefreshGrid = True
                            End If
                        End If
                    Next
                End If
            Next

            ' Closing waits until every adjustment has been added, and happens only when the
            ' primary item was edited to a zero total quantity.
            If bRefreshGrid Then
                cBatch.CloseBatch()
            End If

            '---notify users---
            NotifyUsers()

            '---refresh---
            GetBarcodeDetails()

            ' The label is printed from the batch object adjusted above, and only when the user
            ' answers Yes.
            If MessageBox.Show(myCaptions.ReadCaption("MSG_0144"), AppGlobals.MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                cBatch.PrintLabel(0, True)
            End If


        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAdjustStock btnAdjust_Click", eErrorLevel.warning, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a stock adjustment notice to the users returned by FNC_NotificationUsers, stopping
    ''' when IsNull holds for that result. The text comes from a separate batch object loaded after
    ''' the adjustments were posted, and lists location, barcode, supplier, stock code, primary item
    ''' quantity with unit, and the reason.
    ''' </summary>
    Private Sub NotifyUsers()
        Try
            Dim cmd As New SqlClient.SqlCommand("SELECT dbo.FNC_NotificationUsers(13)", PMdb.cnn)
            Dim sUsers As String = ConvString(cmd.ExecuteScalar)
            If IsNull(sUsers) Then Exit Sub

            Dim cBatch As New clsStockBatch
            Dim First As Boolean = False
            Dim sb As New System.Text.StringBuilder

            If cBatch.BatchExists(txtBarcode.Text) Then
                With sb
                    If First Then
                        .AppendLine("******************************************************************")
                    End If
                    .AppendLine("Location   : " & PMdb.DLookup("LocationName", "PM_Location", "LocationID=" & cBatch.LocationID))
                    .AppendLine("Barcode    : " & cBatch.Barcode)

                    ' A SupplierID of zero or less adds no supplier line.
                    If cBatch.PrimaryItem.SupplierID > 0 Then
                        .AppendLine("Supplier   : " & PMdb.DLookup("SupplierName", "PM_Supplier", "SupplierID=" & cBatch.PrimaryItem.SupplierID))
                    End If
                    .AppendLine("Stock code : " & cBatch.PrimaryItem.StockCodeText)
                    .AppendLine("Quantity   : " & cBatch.PrimaryItem.Quantity & " " & cBatch.PrimaryItem.UnitText)
                    .AppendLine("Reason   : " & txtReason.Text)

                End With

                ' Debug.Print writes only in debug builds; AddNotification sends the same text.
                Debug.Print(sb.ToString)
                AddNotification("", sUsers, "Stock Adjustment", sb.ToString, Nothing)
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAdjustStock NotifyUsers", eErrorLevel.err, "", False)
        End Try
    End Sub


#End Region

#Region "Control Events"

    ''' <summary>
    ''' Shared by the listed controls: the focused one turns yellow and a TextBox has its text
    ''' selected, so typing replaces it. sender is used late bound, so each listed control must
    ''' expose BackColor.
    ''' </summary>
    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.GotFocus, txtBarcode.GotFocus, cboNewLocation.GotFocus, txtReason.GotFocus, txtCodeReason.GotFocus, txtCloseReason.GotFocus, txtTransferReason.GotFocus
        sender.BackColor = Color.Yellow
        If TypeOf (sender) Is TextBox Then sender.SelectAll()
    End Sub

    ''' <summary>
    ''' Puts back the standard window background replaced by ctrl_GotFocus.
    ''' </summary>
    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.LostFocus, txtBarcode.LostFocus, cboNewLocation.LostFocus, txtReason.LostFocus, txtCodeReason.LostFocus, txtCloseReason.LostFocus, txtTransferReason.LostFocus
        sender.BackColor = System.Drawing.SystemColors.Window
    End Sub


#End Region

#End Region

#Region "Print Label"


#End Region


End Class

' Handles quantity entry on the dispatch form's flexUnits pallet grid and checks the form before a
' pallet is accepted. ValidateEdit refuses non-numeric or over-available entries before they are
' stored. The AfterEdit handler then rescales every other row to the same fraction of its own
' available amount. Each row holds the taken quantity in the edited column, the available amount
' in the next column and a unit type in column 1.
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports Lanvalor.TT.StockControl
Imports Lanvalor.TT.Common

Imports C1.Win.C1FlexGrid


Partial Public Class frmDispatch
    Inherits System.Windows.Forms.Form

    Private Sub AfterEdit(ByVal iCol As Object, ByVal iRow As Object)

        Try

            Dim RowCalcStock As Boolean = False
            ' The ratio is the entered value over the available value in the next column, so 5 of
            ' 10 gives 0.5. Val returns Double, so a positive entry against zero available gives
            ' infinity, which the cap below turns into 1.
            Dim Ratio As Single = Val(flexUnits.GetData(iRow, iCol)) / Val(flexUnits.GetData(iRow, iCol + 1))

            If Ratio > 1 Then

                Ratio = 1

            End If

            ' A row with nothing in column 0 always spreads its ratio. Otherwise the close-stock
            ' box is ticked only when the whole amount is taken, and the auto-calc box decides
            ' whether to spread.
            If SystemFunctions.IsNull(Me.flexUnits.GetData(iRow, 0)) Then

                RowCalcStock = True

            Else

                If Ratio = 1 Then
                    chkCloseStock.Checked = True
                Else
                    chkCloseStock.Checked = False
                End If

                RowCalcStock = Me.chkAutoCalcStock.Checked

            End If

            If Ratio > 0 And RowCalcStock Then

                'quantity has been changed on one pallet
                '==========
                'update other pallets so that percentages taken are same
                For countrow As Integer = 1 To flexUnits.Rows.Count - 1

                    ' The edited row keeps the user's value and only the other rows are rescaled.
                    If countrow <> iRow Then

                        Select Case Me.flexUnits.GetData(countrow, 1)

                            ' Types up to 3 get a two-decimal quantity, so 7.5 available at 0.5
                            ' gives 3.75. Other types round up to whole units, so 7 at 0.5 gives
                            ' 4.
                            Case Is <= 3

                                If Me.flexUnits.GetData(countrow, iCol) * Ratio > Me.flexUnits.GetData(countrow, iCol + 1) Then

                                    Me.flexUnits.SetData(countrow, iCol, Math.Round(Me.flexUnits.GetData(countrow, iCol + 1) * Ratio, 2))

                                Else

                                    Me.flexUnits.SetData(countrow, iCol, Math.Round(Me.flexUnits.GetData(countrow, iCol + 1) * Ratio, 2))

                                End If

                            Case Is = Nothing
                                'carry on

                            Case Else

                                Me.flexUnits.SetData(countrow, iCol, Math.Ceiling(Me.flexUnits.GetData(countrow, iCol + 1) * Ratio))

                        End Select


                    End If

                    ' This check runs for every row, including the edited one. A type 11 row
                    ' taking less than its available amount resets the pallet type combo to its
                    ' first entry.
                    If Me.flexUnits.GetData(countrow, 1) = 11 Then

                        If Me.flexUnits.GetData(countrow, iCol) < Me.flexUnits.GetData(countrow, iCol + 1) Then Me.cboPalletType.SelectedIndex = 0

                    End If

                Next

            End If



        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmDispatch flexUnits_AfterEdit")
        End Try

    End Sub

    Private Sub flexUnits_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexUnits.AfterEdit
        AfterEdit(e.Col, e.Row)
    End Sub

    Private Sub flexUnits_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexUnits.ValidateEdit
        Try

            With Me.flexUnits
                If Not IsNumeric(.Editor.Text) Then
                    MsgBox(myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Critical, MyApp)
                    e.Cancel = True
                    Exit Sub
                End If
                ' An entry above the available amount is refused, except when QuantityType is 2
                ' and the row's column 0 is empty.
                If Val(.Editor.Text) > .GetData(e.Row, e.Col + 1) Then
                    If QuantityType <> 2 Then
                        MsgBox(myCaptions.ReadCaption("MSG_0039"), MsgBoxStyle.Critical, MyApp)
                        e.Cancel = True
                    ElseIf .GetData(e.Row, 0) IsNot Nothing Then
                        MsgBox(myCaptions.ReadCaption("MSG_0039"), MsgBoxStyle.Critical, MyApp)
                        e.Cancel = True
                    End If
                End If
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmDispatch flexUnits_ValidateEdit")
        End Try
    End Sub

    Private Function ValidatePallet() As Boolean

        ' The result stays False unless every check passes, including when an exception is logged.
        ValidatePallet = False

        Try

            ' Index 0 counts as no dispatch chosen, while the sales order only needs some
            ' selection.
            If cboDispatch.SelectedIndex <= 0 Then
                MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, MyApp)
                cboDispatch.Focus()
                Exit Function
            End If

            If cboSalesOrder.SelectedIndex = -1 Then
                MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, MyApp)
                cboSalesOrder.Focus()
                Exit Function
            End If

            ' Vehicle stock may have no sales item, but other sources need a positive ID.
            If intSalesItemID <= 0 And batch.BatchSource <> eStockBatchSource.VehicleStock Then

                MsgBox(myCaptions.ReadCaption("MSG_0120"), MsgBoxStyle.Critical, MyApp)
                Me.cboSalesOrder.Focus()
                Exit Function

            End If

            If intStockBatchID = 0 Then

                ' Focus goes to the barcode box or the stock item list, depending on how the batch
                ' is chosen.
                If Not chkBarcoded.Checked Then

                    MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, MyApp)
                    cboStockItem.Focus()
                    Exit Function
                Else

                    MsgBox(myCaptions.ReadCaption(104), MsgBoxStyle.Critical, MyApp)
                    txtBarcode.Focus()
                    Exit Function

                End If

            End If

            If batch.BatchSource <> eStockBatchSource.VehicleStock Then
                'check disposal lines
                With flexUnits
                    For nRow As Integer = 1 To .Rows.Count - 1
                        Dim qty As Single = SystemFunctions.NullToZero(.GetData(nRow, 3), 0)
                        If qty > 0 Then
                            Dim typ As Single = SystemFunctions.NullToZero(.GetData(nRow, 1), 0)
                            If typ <> 0 Then
                                ' Only rows with a column 3 quantity and a nonzero type are
                                ' compared with the order quantity in lblOrderQuantity.Tag. These
                                ' are types up to 3 when the product's unit type is 0, and type 10
                                ' otherwise.
                                If (intProductUnitType = 0 And typ <= 3) Or (intProductUnitType > 0 And typ = 10) Then
                                    If qty > SystemFunctions.NullToZero(Me.lblOrderQuantity.Tag, 0) Then
                                        ' The question defaults to No, which fails validation. Yes
                                        ' ends the scan, so only the first over-order line is
                                        ' asked about.
                                        If MessageBox.Show(myCaptions.ReadCaption("MSG_0139"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Exit Function
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next
                End With
            End If

            ValidatePallet = True

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmDispatch ValidatePallet", eErrorLevel.Warning)

        End Try

    End Function

End Class

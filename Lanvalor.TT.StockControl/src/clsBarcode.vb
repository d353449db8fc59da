' Converts scanned barcode text into database record IDs, and builds barcode strings for existing
' records, choosing the lookup or format by barcode type and by the engine passed to the
' constructor. InterpretBarcode normalises the text, then looks it up in a label or batch table
' through SystemGlobals.PMdb.DLookup and returns the matching ID, or 0 when nothing matches.
' GenerateBarcode reads one row over the shared PMdb connection and joins a three-letter prefix to
' zero-padded numbers, returning an empty string when no row or branch applies. Both methods log
' exceptions through SystemGlobals.ErrLog instead of raising them.
Imports Lanvalor.TT.Common

Public Class clsBarcode
    ''' <summary>
    ''' Engine fixed at construction; for barcode types that branch on it, an engine with no
    ''' matching Case leaves the result at 0 or empty.
    ''' </summary>
    Private BarcodeEngine As eBarcodeEngine
    ''' <summary>
    ''' Trimmed, upper-cased copy of the last input, kept on the instance and overwritten by each
    ''' InterpretBarcode call.
    ''' </summary>
    Private BarcodeText As String

    Public Sub New(ByVal pBarcodeEngine As eBarcodeEngine)
        BarcodeEngine = pBarcodeEngine
    End Sub

    Public Function InterpretBarcode(ByVal pBarcodeType As eBarcodeType, ByVal pBarcode As String) As Integer
        Dim intEntryID As Integer
        Dim intControlID As Integer

        Try
            ' Trimming and upper-casing let lookups match regardless of surrounding spaces or
            ' letter case; a Nothing pBarcode throws here, is logged, and the method returns 0.
            BarcodeText = UCase(pBarcode.Trim)

            intEntryID = 0
            intControlID = 0

            Select Case pBarcodeType
                Case eBarcodeType.PalletOrFieldCode
                    Select Case BarcodeEngine
                        Case eBarcodeEngine.Standard
                            'Check if a cleared field is selected
                            intEntryID = SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("HarvestAllocationItemID", "PM_HarvestAllocationLabels", "Barcode = N'" & BarcodeText.Replace("'", "''") & "'"), 0)
                            ' A direct label match is used first; only when none is found is the
                            ' text tried as a C-prefixed control code.
                            If intEntryID > 0 Then Exit Select

                            'Check if the barcode matches the cleared format
                            If BarcodeText.Length <> 6 Then Exit Select
                            If Not BarcodeText.StartsWith("C") Then Exit Select
                            ' Example: "C00042" passes both checks, Mid from position 2 gives
                            ' "00042", and Val yields 42, which is then looked up as a
                            ' HarvestAllocationItemID; Val stops at the first non-numeric
                            ' character, so "C12AB3" gives 12.
                            intControlID = CInt(Val(Mid(BarcodeText, 2)))

                            'Get the cleared fields matching the control ID
                            intEntryID = SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("HarvestAllocationItemID", "VW_HarvestAllocationDetail", "HarvestAllocationItemID=" & intControlID), 0)
                    End Select

                Case eBarcodeType.BatchFieldOrConsignment
                    Select Case BarcodeEngine
                        Case eBarcodeEngine.Standard
                            ' Text needs at least 10 characters and one of four two-letter
                            ' prefixes; any other prefix leaves the Try block with intEntryID
                            ' still 0.
                            If BarcodeText.Length < 10 Then Exit Select
                            Select Case BarcodeText.Substring(0, 2)
                                Case "IN", "FL", "CO", "SP"
                                Case Else
                                    Exit Try
                            End Select
                            ' Only batches with RecordStatus below 201 match; single quotes are
                            ' doubled so the scanned text stays inside the string literal.
                            intEntryID = SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("StockBatchID", "PM_StockBatch", "Barcode = N'" & BarcodeText.Replace("'", "''") & "' AND RecordStatus < 201"), 0)

                    End Select

                Case eBarcodeType.StockFieldCode
                    ' This type and StockBatch ignore BarcodeEngine, so every engine performs the
                    ' same lookup.
                    intEntryID = SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("ConsignmentItemID", "PM_ConsignmentItemLabels", "Barcode = N'" & BarcodeText.Replace("'", "''") & "'"), 0)

                Case eBarcodeType.StockBatch
                    intEntryID = SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("StockBatchID", "PM_StockBatch", "Barcode = N'" & BarcodeText.Replace("'", "''") & "' AND RecordStatus < 201"), 0)
            End Select


        Catch ex As System.Exception
            ' After logging, the method returns whatever intEntryID held when the failure
            ' happened, normally 0.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsBarcode.InterpretBarcode", eErrorLevel.Error, "", False)
        End Try

        Return intEntryID
    End Function

    Public Function GenerateBarcode(ByVal pBarcodeType As eBarcodeType, ByVal pEntryID As Integer) As String
        Dim strValue As String
        Dim strSQL As String
        Dim cmd As SqlClient.SqlCommand
        Dim drd As SqlClient.SqlDataReader

        ' Stays empty when the type or engine has no branch, no row is found, or an error is
        ' caught.
        strValue = ""
        drd = Nothing

        Try

            Select Case pBarcodeType
                Case eBarcodeType.GoodsIntakeEntry
                    Select Case BarcodeEngine
                        Case eBarcodeEngine.Standard
                            strSQL = "SELECT * FROM PM_GoodsIntake WHERE (GoodsIntakeID = " & pEntryID & ")"
                            cmd = New SqlClient.SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
                            drd = cmd.ExecuteReader()

                            ' A stored OriginalBarcode beginning with FLD or CON is reused
                            ' unchanged; otherwise, including when it is null, a new INT code is
                            ' built.
                            If drd.Read Then
                                If Not SystemFunctions.IsNull(drd("OriginalBarcode")) Then
                                    If drd("OriginalBarcode").ToString.StartsWith("FLD") Then
                                        strValue = drd("OriginalBarcode")
                                        Exit Select
                                    End If
                                    If drd("OriginalBarcode").ToString.StartsWith("CON") Then
                                        strValue = drd("OriginalBarcode")
                                        Exit Select
                                    End If

                                End If

                                ' Example: SupplierID 7 and PalletID 1234 give "INT007001234";
                                ' Format pads to at least the given width and does not shorten
                                ' larger numbers.
                                strValue = "INT" & Format(drd("SupplierID"), "000") & Format(drd("PalletID"), "000000")
                            End If

                            ' Closing here releases the shared connection, which by default in
                            ' SqlClient allows only one open reader at a time.
                            drd.Close()

                        Case eBarcodeEngine.AppliedPrecision
                            strSQL = "SELECT * FROM PM_GoodsIntake WHERE (GoodsIntakeID = @GoodsIntakeID)"
                            cmd = New SqlClient.SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
                            cmd.Parameters.AddWithValue("@GoodsIntakeID", pEntryID)
                            drd = cmd.ExecuteReader()

                            ' Example: DeliveryID 12 and ConsignmentItemID 345 give
                            ' "INT0012000345".
                            If drd.Read Then strValue = "INT" & Format(drd("DeliveryID"), "0000") & Format(drd("ConsignmentItemID"), "000000")

                            drd.Close()

                    End Select

                Case eBarcodeType.ProcessOutputEntry
                    strSQL = "SELECT * FROM PM_ProductionJobOutput WHERE (ProductionOutputID = " & pEntryID & ")"
                    cmd = New SqlClient.SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
                    drd = cmd.ExecuteReader()

                    If drd.Read Then
                        ' OutputType 2 maps to RET, 99 to WST, and every other value to PRO; ID 58
                        ' with type 99 gives "WST000000058".
                        Select Case drd("OutputType")
                            Case 2
                                strValue = "RET" & Format(drd("ProductionOutputID"), "000000000")
                            Case 99
                                strValue = "WST" & Format(drd("ProductionOutputID"), "000000000")
                            Case Else
                                strValue = "PRO" & Format(drd("ProductionOutputID"), "000000000")
                        End Select
                    End If

                    drd.Close()

                Case eBarcodeType.SalesReturn
                    strSQL = "SELECT * FROM PM_SalesOrderReturns WHERE (SalesReturnID = @SalesReturnID)"
                    cmd = New SqlClient.SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
                    cmd.Parameters.AddWithValue("@SalesReturnID", pEntryID)
                    drd = cmd.ExecuteReader()

                    ' Example: SalesReturnID 315 gives "CRT000000315".
                    If drd.Read Then strValue = "CRT" & Format(drd("SalesReturnID"), "000000000")

                    drd.Close()
            End Select

        Catch ex As System.Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsBarcode.GenerateBarcode", eErrorLevel.Error, "", False)

        Finally
            ' Closes the reader when an exception skipped the Close calls in the branches; drd
            ' starts as Nothing, so the check also holds when no query ran.
            If drd Is Nothing = False AndAlso drd.IsClosed = False Then drd.Close()
        End Try


        Return strValue
    End Function
End Class

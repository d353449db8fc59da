' Loads, creates and maintains stock batches in PM_StockBatch and their stock items over the
' shared PMdb.cnn connection. BatchExists is the central loader: it reads a batch by barcode,
' builds a clsStockItem for each live item row, sorts them into primary, pack and pallet slots and
' derives BatchSource from the barcode prefix. Each create method inserts or requests a new batch,
' then calls BatchExists to reload it before attaching items. The QA, close, open, transfer, label
' and source-link methods act on the loaded StockBatchID. Errors are logged through ErrLog and
' become a False or Nothing result instead of being raised.
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common

''' <summary>
''' The public fields hold the state that every method shares. Several methods return early when
''' StockBatchID is 0, so a batch has to be loaded through BatchExists or one of the create methods
''' before the QA, transfer, label or source-link methods do anything useful.
''' </summary>
Public Class clsStockBatch

#Region " Class variables "

    ''' <summary>
    ''' Key of the loaded batch. BatchExists sets it to 0 when no live row matches the barcode, and
    ''' the create methods set it from the inserted row. That 0 is the value PrintLabel, the
    ''' source-link methods and FillSourceIntake test before doing any work.
    ''' </summary>
    Public StockBatchID As Integer
    Public LocationID As Integer
    Public Barcode As String
    ''' <summary>
    ''' Normally the QAStatus column as read. For combined pallets BatchExists replaces it with the
    ''' result of the combined-pallet QA procedure. The create methods update the database row for
    ''' auto-accept without changing this field.
    ''' </summary>
    Public QAStatus As Integer
    ''' <summary>
    ''' Read from the row by BatchExists. OpenBatch sets it to False after its procedure returns,
    ''' but CloseBatch leaves it as it was, so after closing a batch it has to be reloaded to
    ''' refresh this value.
    ''' </summary>
    Public Closed As Boolean
    Public UserID As Integer
    ''' <summary>
    ''' DateClosed is assigned only when the column is not null. When a batch without a close date
    ''' is loaded into an object that held another batch, the previous value stays; on a fresh
    ''' object it stays at Date's default.
    ''' </summary>
    Public DateAdded, DateClosed As Date

    ' Contained items...
    ' ------------------

    Public StockItems As Collection
    ''' <summary>
    ''' Role slots taken from StockItems by stock type. When two items share a role, the one
    ''' assigned last wins. A slot stays Nothing when the batch has no item of that type, and
    ''' TransferBatch and the label logic rely on these Nothing checks.
    ''' </summary>
    Public PrimaryItem, PalletItem, PackItem As clsStockItem

    ''' <summary>
    ''' Not stored in the table. It is derived from the barcode prefix each time BatchExists finds a
    ''' batch. PrintLabel uses it to choose a label route, and BatchExists uses it to decide whether
    ''' the combined-pallet QA query runs.
    ''' </summary>
    Public BatchSource As eStockBatchSource

#End Region

#Region " Constructors "

    Public Sub New()

        ' Each new instance calls AppGlobals.InitialiseModule before any of its other members are
        ' used. This includes the separate instance that CreateBatchSplit builds for the split
        ' batch.
        AppGlobals.InitialiseModule()

    End Sub

#End Region

#Region " Retrieve Batch from Barcode "

    ''' <summary>
    ''' Loads the live batch with the given barcode into this object and returns True if a batch row
    ''' was found. Every create method also uses it as a reload step, so it resets StockItems and
    ''' the three role slots before reading. A batch with no live item rows ends with an empty
    ''' collection. Errors are logged as minor, and fields set before the failure keep their new
    ''' values.
    ''' </summary>
    Public Function BatchExists(ByVal pBarcode As String) As Boolean

        Dim blnOK As Boolean

        Dim sqlQuery As String
        Dim cmdQuery As SqlClient.SqlCommand
        Dim drBatch As SqlClient.SqlDataReader = Nothing
        Dim colItemIDs As Collection
        Dim intID As Integer

        Dim sItem As clsStockItem

        Try

            blnOK = False

            ' The existing collection is cleared rather than replaced, so any caller that holds a
            ' reference to StockItems sees the same object emptied and then refilled.
            If StockItems Is Nothing Then
                StockItems = New Collection
            Else
                StockItems.Clear()
            End If

            PrimaryItem = Nothing
            PalletItem = Nothing
            PackItem = Nothing

            ' Only batch rows with RecordStatus below 201 are considered. A Nothing barcode is
            ' sent as an empty string so that the parameter always carries a value.
            sqlQuery = "SELECT * FROM PM_StockBatch WHERE (Barcode = @Barcode AND RecordStatus < 201)"
            cmdQuery = New SqlClient.SqlCommand(sqlQuery, PMdb.cnn)
            cmdQuery.Parameters.AddWithValue("@Barcode", If(pBarcode, String.Empty))
            drBatch = cmdQuery.ExecuteReader

            ' Only the first matching row is read. If more than one live batch shared a barcode,
            ' the row the server returns first is the one loaded.
            If drBatch.Read Then

                blnOK = True

                StockBatchID = drBatch("StockBatchID")
                LocationID = drBatch("LocationID")
                Barcode = drBatch("Barcode")
                QAStatus = drBatch("QAStatus")
                Closed = drBatch("Closed")
                UserID = drBatch("UserID")
                DateAdded = drBatch("DateAdded")
                If Not IsNull(drBatch("DateClosed")) Then
                    DateClosed = drBatch("DateClosed")
                End If

            Else

                ' Zero is the not-found marker that the next test checks. The other fields keep
                ' whatever values they held before, and so does BatchSource, because it is reset
                ' only inside the found branch below.
                StockBatchID = 0

            End If
            ' The reader is closed before the next query runs on the same connection, because a
            ' SqlClient connection allows one open reader at a time unless multiple active result
            ' sets are enabled.
            drBatch.Close()

            If StockBatchID > 0 Then

                ' Get the existing stock item ID's so we get a unique list.
                ' ---------------------------------------------------------

                colItemIDs = New Collection

                ' Item links with RecordStatus 180 or above are left out of the batch. The IDs are
                ' collected and the reader is closed before any clsStockItem is created, so that
                ' no reader is open on the shared connection while the items are built.
                sqlQuery = "SELECT * FROM PM_StockBatchItems WHERE (StockBatchID = " & StockBatchID & " AND RecordStatus < 180)"
                cmdQuery = New SqlClient.SqlCommand(sqlQuery, PMdb.cnn)
                drBatch = cmdQuery.ExecuteReader

                Do While drBatch.Read

                    colItemIDs.Add(drBatch("StockItemID"))

                Loop
                drBatch.Close()

                ' Create stock item objects for each existing stock item.
                ' -------------------------------------------------------

                For Each intID In colItemIDs

                    ' Each item is built from its ID alone, and its StockTypeID then decides its
                    ' role. stType1_Item, stType1A_Variety and stType2_Item all map to
                    ' PrimaryItem, so if a batch holds two of these, the one read later replaces
                    ' the earlier one in the slot.
                    sItem = New clsStockItem(intID)

                    StockItems.Add(sItem)

                    Select Case sItem.StockTypeID
                    Case eStockType.stType1_Item, _
                        eStockType.stType1A_Variety, eStockType.stType2_Item
                        PrimaryItem = sItem

                    Case eStockType.stTypePack
                        PackItem = sItem

                    Case eStockType.stTypePallet
                        PalletItem = sItem

                    End Select

                Next

                ' Determine batch source and/or QA status.
                ' ----------------------------------------

                BatchSource = eStockBatchSource.Unknown

                ' The prefix is tested only when the barcode is longer than three characters, so a
                ' barcode that is exactly COM stays Unknown. For example, SPL00042 gives
                ' SplitPallet, while RET and WST prefixes both count as Production. Any prefix not
                ' listed leaves the source as Unknown.
                If Barcode.Length > 3 Then
                    Select Case Barcode.Substring(0, 3)
                    Case "INT", "FLD"
                        BatchSource = eStockBatchSource.Intake
                    Case "PRO", "RET", "WST"
                        BatchSource = eStockBatchSource.Production
                    Case "CRT"
                        BatchSource = eStockBatchSource.CustomerReturn
                    Case "SPL"
                        BatchSource = eStockBatchSource.SplitPallet
                    Case "COM"
                        BatchSource = eStockBatchSource.CombinedPallet
                    End Select
                End If

            End If

            ' For combined pallets, the stored procedure takes priority over the QAStatus column.
            ' A QAHold value of 1 forces QuarantineOnHold; otherwise the returned QAStatus is
            ' used. If the procedure returns no row, the value read from PM_StockBatch is kept.
            If BatchSource = eStockBatchSource.CombinedPallet Then

                cmdQuery = New SqlClient.SqlCommand
                With cmdQuery
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "QRY_CombinedPallet_QAStatus"

                    .Parameters.AddWithValue("@StockBatchID", StockBatchID)

                End With
                drBatch = cmdQuery.ExecuteReader
                If drBatch.Read Then
                    If drBatch("QAHold") = 1 Then
                        QAStatus = eQAStatus.QuarantineOnHold
                    Else
                        QAStatus = drBatch("QAStatus")
                    End If

                End If
                drBatch.Close()

            End If

        Catch Err As Exception
            ' Failures are logged as minor and the function returns whatever blnOK held at that
            ' point. So if a batch row was found and a later item load fails, the function still
            ' returns True with a partly filled StockItems.
            ErrLog.WriteToErrLog(Err, "clsStockBatch.BatchExists", eErrorLevel.minorError, "", False)
        Finally
            ' Closes whichever of the three readers drBatch last referred to, in case an exception
            ' left it open.
            If Not drBatch Is Nothing Then
                If Not drBatch.IsClosed Then
                    drBatch.Close()
                End If
            End If
        End Try

        Return blnOK

    End Function

#End Region

#Region " Create Batch "

#Region " Create Batch - Intake "

    ''' <summary>
    ''' Returns True once the batch row has been inserted and reloaded, whether or not any items
    ''' were added. The BatchExists reload must come before the Add calls below: it recreates
    ''' StockItems and sets BatchSource from the new barcode. If a failure happens after the insert,
    ''' the new batch row stays in the table.
    ''' </summary>
    Public Function CreateBatchIntake(ByVal pIntakeID As Integer) As Boolean

        ' Creates a stock batch for an initial intake.
        ' Returns true if OK, false otherwise.
        ' ---------------------------------------------
        ' Start with the goods intake record and add a
        ' new batch record, then basic stock item info
        ' and a default QA status record.
        ' ---------------------------------------------

        Dim blnOK As Boolean

        Dim sqlQuery As String
        Dim cmdQuery As SqlClient.SqlCommand
        Dim drIntake As SqlClient.SqlDataReader = Nothing

        Dim clsIntake As clsColumnList
        Dim intSupplierID As Integer
        Dim intItemID, intUnitItemID, intPalletItemID As Integer

        Dim sitGoods, sitPack, sitPallet As clsStockItem
        Dim intStockTypeID As Integer
        Dim clsQA, clsUpd As clsColumnList
        Dim blnNonStock As Boolean

        Try

            blnOK = False

            ' Open the intake record.
            ' -----------------------

            sqlQuery = "SELECT * FROM PM_GoodsIntake WHERE (GoodsIntakeID = " & pIntakeID & ")"
            cmdQuery = New SqlClient.SqlCommand(sqlQuery, PMdb.cnn)
            drIntake = cmdQuery.ExecuteReader

            If drIntake.Read Then

                clsIntake = New clsColumnList("PM_StockBatch")
                ' The new batch takes its store, barcode and a starting Quarantine status from the
                ' intake row, and gUserID records who created it. Barcode is also kept in the
                ' field so BatchExists can reload by it.
                clsIntake.AddFieldValue("LocationID", drIntake("StoreID"), False)
                clsIntake.AddFieldValue("Barcode", drIntake("Barcode"), False)
                Barcode = drIntake("Barcode")
                clsIntake.AddFieldValue("QAStatus", eQAStatus.Quarantine, False)
                clsIntake.AddFieldValue("UserID", gUserID, False)

                ' SupplierID and ConsignmentItemID are read without null checks. A null in either
                ' raises an error that is logged as False before any batch row is inserted. The
                ' pack and pallet codes are optional and stay 0 when null, which later skips those
                ' items.
                intSupplierID = drIntake("SupplierID")
                intItemID = drIntake("ConsignmentItemID")
                If Not IsNull(drIntake("UnitStockCodeID")) Then
                    intUnitItemID = drIntake("UnitStockCodeID")
                End If
                If Not IsNull(drIntake("PalletStockCodeID")) Then
                    intPalletItemID = drIntake("PalletStockCodeID")
                End If

                ' The reader is closed before ExecuteAppend uses the same connection.
                drIntake.Close()

                ' The value ExecuteAppend returns for the StockBatchID column becomes the batch
                ' key. A result that is not above zero skips all of the item work below and
                ' returns False.
                StockBatchID = clsIntake.ExecuteAppend(PMdb.cnn, "StockBatchID")

            Else
                drIntake.Close()
                StockBatchID = 0
            End If

            ' Barcode holds the value just written, so BatchExists reloads the new batch. Because
            ' the batch has no item rows yet, StockItems comes back empty and all three slots come
            ' back as Nothing.
            If StockBatchID > 0 AndAlso BatchExists(Barcode) Then

                ' Consignment item.
                ' -----------------

                intItemID = PMdb.DLookup("StockCodeID", "PM_ConsignmentItems", "ConsignmentItemID = " & intItemID)

                ' The consignment item ID has been swapped for its stock code ID. If the result is
                ' not above zero, no primary item and no auto-accept check happen, but the pack
                ' and pallet items below are still processed.
                If intItemID > 0 Then

                    ' Only the primary item carries the intake's supplier; the pack and pallet
                    ' items pass 0. Each item gets a GoodsIntake movement that points back to the
                    ' intake ID, with Date.MinValue and empty strings for the remaining arguments.
                    sitGoods = New clsStockItem(StockBatchID, intItemID, intSupplierID)
                    sitGoods.AddMovement(eMovementSource.GoodsIntake, pIntakeID, Date.MinValue, "", "")
                    StockItems.Add(sitGoods)
                    PrimaryItem = sitGoods

                    ' Despite its name, intStockTypeID holds the stock code's QAStatusID from
                    ' VW_StockCode. That same number is compared with statAutoAccept and, on a
                    ' match, written as the batch's QAStatus.
                    intStockTypeID = PMdb.DLookup("QAStatusID", "VW_StockCode", "StockCodeID=" & sitGoods.StockCodeID)

                    ' If the QA status is "auto accept" we need to manually complete
                    ' the settings for the batch, stock item and QA action record.
                    ' The code borrowed from the UpdateQAStatus() sub. Do NOT use
                    ' the main batch RecordStatus (201) to achieve this. We are diverting all
                    ' the record values AS IF we had done a QA action giving an ACCEPT
                    ' decision only, we are NOT marking the batch/item as being dead.
                    '
                    ' We know that this does not affect the stock totals on entry to stock.
                    ' -----------------------------------------------------------------------------

                    Select Case intStockTypeID
                    ' Any other QAStatusID leaves the batch at Quarantine. The QA action row is
                    ' written first, and the batch status is updated only if that insert returns a
                    ' key above zero, so a failed insert leaves the batch quarantined.
                    Case eStockStatus.statAutoAccept

                        ' Create the stock batch QA action record.
                        ' -----------------------------------------

                        clsQA = New clsColumnList("PM_StockBatchQAAction")
                        clsQA.AddFieldValue("StockBatchID", StockBatchID, False)
                        clsQA.AddFieldValue("QAActionID", 4, False)        ' Action decision
                        clsQA.AddFieldValue("ActionDate", Now(), False)  ' Date of action
                        clsQA.AddFieldValue("Comments", "Auto-accept by Intake", False)  ' Reason for decision
                        clsQA.AddFieldValue("UserID", gUserID, False)      ' Person responsible

                        If clsQA.ExecuteAppend(PMdb.cnn, "StockQAActionID") > 0 Then

                            ' Update the batch's QA status value.
                            ' -----------------------------------

                            clsUpd = New clsColumnList("PM_StockBatch")
                            clsUpd.AddFieldValue("QAStatus", intStockTypeID, False)
                            ' The update targets the database row by key only. The in-memory
                            ' QAStatus field still shows the Quarantine value that BatchExists
                            ' loaded.
                            clsUpd.ExecuteUpdate(PMdb.cnn, "StockBatchID=" & StockBatchID, True)

                        End If

                    End Select

                End If

                ' Pack item
                ' ---------

                If intUnitItemID > 0 Then

                    ' Pack codes flagged NonStock in PM_StockCode get no stock item, so PackItem
                    ' stays Nothing after the reload.
                    blnNonStock = PMdb.DLookup("NonStock", "PM_StockCode", "StockCodeID = " & intUnitItemID)

                    If blnNonStock Then

                        ' Ignore non-stock items.
                        ' -----------------------

                    Else

                        ' The pack item gets the same GoodsIntake movement as the primary item,
                        ' without a supplier, and becomes the PackItem slot.
                        sitPack = New clsStockItem(StockBatchID, intUnitItemID, 0)
                        sitPack.AddMovement(eMovementSource.GoodsIntake, pIntakeID, Date.MinValue, "", "")
                        StockItems.Add(sitPack)
                        PackItem = sitPack

                    End If

                End If

                ' Pallet item.
                ' ------------

                If intPalletItemID > 0 Then

                    ' The pallet code goes through the same NonStock test. A non-stock pallet
                    ' leaves PalletItem as Nothing.
                    blnNonStock = PMdb.DLookup("NonStock", "PM_StockCode", "StockCodeID = " & intPalletItemID)

                    If blnNonStock Then

                        ' Ignore non-stock items.
                        ' -----------------------

                    Else

                        sitPallet = New clsStockItem(StockBatchID, intPalletItemID, 0)
                        sitPallet.AddMovement(eMovementSource.GoodsIntake, pIntakeID, Date.MinValue, "", "")
                        StockItems.Add(sitPallet)
                        PalletItem = sitPallet

                    End If

                End If

                ' This line is reached whether or not any item was created. True therefore only
                ' guarantees that the batch row was inserted and found again.
                blnOK = True

            End If

        Catch Err As Exception
            ' Errors are logged as severe and the method returns False, but a batch row that was
            ' already inserted stays in the table.
            ErrLog.WriteToErrLog(Err, "clsStockBatch.CreateBatch", eErrorLevel.severeError, "", False)
        Finally
            If Not drIntake Is Nothing Then
                If Not drIntake.IsClosed Then
                    drIntake.Close()
                End If
            End If
        End Try

        Return blnOK

    End Function

#End Region

#Region " Create Batch - Customer Return "

    ''' <summary>
    ''' Follows the same insert, reload and item steps as CreateBatchIntake, with three differences:
    ''' the primary stock code comes from the sales order item, no item records a supplier, and a
    ''' return marked Rejected is not auto-accepted and stays in Quarantine. If a failure happens
    ''' after the insert, the batch row is kept.
    ''' </summary>
    Public Function CreateBatchReturn(ByVal pReturnID As Integer) As Boolean

        ' Creates a stock batch for a customer return.
        ' Returns true if OK, false otherwise.
        ' ------------------------------------------- 
        ' Start with the customer return record and add
        ' a new batch record, then basic stock item info
        ' and a default QA status record.
        ' ---------------------------------------------

        Dim blnOK As Boolean

        Dim sqlQuery As String
        Dim cmdQuery As SqlClient.SqlCommand
        Dim drReturn As SqlClient.SqlDataReader = Nothing

        Dim clsReturn As clsColumnList
        Dim intItemID, intUnitItemID, intPalletItemID As Integer

        Dim sitReturn, sitPack, sitPallet As clsStockItem
        Dim intStockTypeID As Integer
        Dim clsQA, clsUpd As clsColumnList
        Dim blnRejected As Boolean
        Dim blnNonStock As Boolean

        Try

            blnOK = False
            blnRejected = False

            ' Open the intake record.
            ' -----------------------

            sqlQuery = "SELECT * FROM PM_SalesOrderReturns WHERE (SalesReturnID = " & pReturnID & ")"
            cmdQuery = New SqlClient.SqlCommand(sqlQuery, PMdb.cnn)
            drReturn = cmdQuery.ExecuteReader

            If drReturn.Read Then

                clsReturn = New clsColumnList("PM_StockBatch")
                clsReturn.AddFieldValue("LocationID", drReturn("StoreID"), False)
                clsReturn.AddFieldValue("Barcode", drReturn("Barcode"), False)
                ' The barcode on the return record becomes the batch barcode, and BatchExists
                ' reloads the batch through it below.
                Barcode = drReturn("Barcode")
                clsReturn.AddFieldValue("QAStatus", eQAStatus.Quarantine, False)
                clsReturn.AddFieldValue("UserID", gUserID, False)

                ' SalesItemID and Rejected are read without null checks. A null in either raises
                ' an error that is logged before the batch row is inserted, and the method returns
                ' False.
                intItemID = drReturn("SalesItemID")
                If Not IsNull(drReturn("UnitStockCodeID")) Then
                    intUnitItemID = drReturn("UnitStockCodeID")
                End If
                If Not IsNull(drReturn("PalletStockCodeID")) Then
                    intPalletItemID = drReturn("PalletStockCodeID")
                End If
                blnRejected = drReturn("Rejected")

                drReturn.Close()

                StockBatchID = clsReturn.ExecuteAppend(PMdb.cnn, "StockBatchID")

            Else
                drReturn.Close()
                StockBatchID = 0
            End If

            If StockBatchID > 0 AndAlso BatchExists(Barcode) Then

                ' Returns item.
                ' -------------

                intItemID = PMdb.DLookup("StockCodeID", "PM_SalesOrderItems", "SalesItemID = " & intItemID)

                If intItemID > 0 Then

                    ' The returned item is recorded with a ReturnCustomer movement against the
                    ' return ID, and with supplier 0.
                    sitReturn = New clsStockItem(StockBatchID, intItemID, 0)
                    sitReturn.AddMovement(eMovementSource.ReturnCustomer, pReturnID, Date.MinValue, "", "")
                    StockItems.Add(sitReturn)
                    PrimaryItem = sitReturn

                    ' The stock code's QAStatusID is looked up the same way as on the intake path
                    ' and is compared with statAutoAccept.
                    intStockTypeID = PMdb.DLookup("QAStatusID", "VW_StockCode", "StockCodeID=" & sitReturn.StockCodeID)

                    ' If the QA status is "auto accept" we need to manually complete
                    ' the settings for the batch, stock item and QA action record.
                    ' The code borrowed from the UpdateQAStatus() sub. Do NOT use
                    ' the main batch RecordStatus (201) to achieve this. We are diverting all
                    ' the record values AS IF we had done a QA action giving an ACCEPT
                    ' decision only, we are NOT marking the batch/item as being dead.
                    '
                    ' We know that this does not affect the stock totals on entry to stock.
                    ' -----------------------------------------------------------------------------

                    Select Case intStockTypeID

                        ' Do not accept if marked reject on original record (i.e. if flag is NOT
                        ' set then do proceed !)
                        ' ----------------------------------------------------------------------

                    Case eStockStatus.statAutoAccept
                        ' A rejected return skips both the QA action and the batch update. The
                        ' action's Comments text reads Auto-accept by Intake on this path as well.
                        If Not blnRejected Then

                            ' Create the stock batch QA action record.
                            ' -----------------------------------------

                            clsQA = New clsColumnList("PM_StockBatchQAAction")
                            clsQA.AddFieldValue("StockBatchID", StockBatchID, False)
                            clsQA.AddFieldValue("QAActionID", 4, False)        ' Action decision
                            clsQA.AddFieldValue("ActionDate", Now(), False)  ' Date of action
                            clsQA.AddFieldValue("Comments", "Auto-accept by Intake", False)  ' Reason for decision
                            clsQA.AddFieldValue("UserID", gUserID, False)      ' Person responsible

                            If clsQA.ExecuteAppend(PMdb.cnn, "StockQAActionID") > 0 Then

                                ' Update the batch's QA status value.
                                ' -----------------------------------

                                clsUpd = New clsColumnList("PM_StockBatch")
                                clsUpd.AddFieldValue("QAStatus", intStockTypeID, False)
                                clsUpd.ExecuteUpdate(PMdb.cnn, "StockBatchID=" & StockBatchID, True)

                            End If

                        End If
                    End Select

                End If

                ' Pack item.
                ' ----------

                If intUnitItemID > 0 Then

                    ' Non-stock pack codes are skipped, leaving PackItem as Nothing.
                    blnNonStock = PMdb.DLookup("NonStock", "PM_StockCode", "StockCodeID = " & intUnitItemID)

                    If blnNonStock Then

                        ' Ignore non-stock items.
                        ' -----------------------

                    Else

                        sitPack = New clsStockItem(StockBatchID, intUnitItemID, 0)
                        sitPack.AddMovement(eMovementSource.ReturnCustomer, pReturnID, Date.MinValue, "", "")
                        StockItems.Add(sitPack)
                        PackItem = sitPack

                    End If

                End If

                ' Pallet item.
                ' ------------

                If intPalletItemID > 0 Then

                    ' Non-stock pallet codes are skipped, leaving PalletItem as Nothing.
                    blnNonStock = PMdb.DLookup("NonStock", "PM_StockCode", "StockCodeID = " & intPalletItemID)

                    If blnNonStock Then

                        ' Ignore non-stock items.
                        ' -----------------------

                    Else

                        sitPallet = New clsStockItem(StockBatchID, intPalletItemID, 0)
                        sitPallet.AddMovement(eMovementSource.ReturnCustomer, pReturnID, Date.MinValue, "", "")
                        StockItems.Add(sitPallet)
                        PalletItem = sitPallet

                    End If

                End If

                ' True means the return batch row exists and was reloaded, even if no items were
                ' attached.
                blnOK = True

            End If

        Catch Err As Exception
            ErrLog.WriteToErrLog(Err, "clsStockBatch.CreateBatchReturn", eErrorLevel.severeError, "", False)
        Finally
            If Not drReturn Is Nothing Then
                If Not drReturn.IsClosed Then
                    drReturn.Close()
                End If
            End If
        End Try

        Return blnOK

    End Function

#End Region

#Region " Create Batch - Production "

    ''' <summary>
    ''' Same flow as CreateBatchIntake, with these differences: the starting QA status depends on
    ''' the output row's OutputType, the supplier and QAStatusID values pass through NullToZero, the
    ''' stock code is taken directly from the output row, and the pack and pallet codes are added
    ''' without the NonStock check used on the intake and return paths.
    ''' </summary>
    Public Function CreateBatchProduction(ByVal pOutputID As Integer) As Boolean

        ' Creates a stock batch for a batch output from Production.
        ' Returns true if OK, false otherwise.
        ' ------------------------------------------------------
        ' Start with the output record and add a new batch
        ' record, then basic stock item info and a default QA
        ' status record.
        ' -----------------------------------------------------

        Dim blnOK As Boolean

        Dim sqlQuery As String
        Dim cmdQuery As SqlClient.SqlCommand
        Dim drOutput As SqlClient.SqlDataReader = Nothing

        Dim clsOutput As clsColumnList
        Dim intSupplierID As Integer
        Dim intItemID, intUnitItemID, intPalletItemID As Integer

        Dim sitGoods, sitPack, sitPallet As clsStockItem
        Dim intStockTypeID As Integer
        Dim clsQA, clsUpd As clsColumnList

        Try

            blnOK = False

            ' Open the output record.
            ' -----------------------

            sqlQuery = "SELECT * FROM PM_ProductionJobOutput WHERE (ProductionOutputID = " & pOutputID & ")"
            cmdQuery = New SqlClient.SqlCommand(sqlQuery, PMdb.cnn)
            drOutput = cmdQuery.ExecuteReader

            If drOutput.Read Then

                clsOutput = New clsColumnList("PM_StockBatch")
                clsOutput.AddFieldValue("LocationID", drOutput("LocationID"), False)
                clsOutput.AddFieldValue("Barcode", drOutput("Barcode"), False)

                Barcode = drOutput("Barcode")
                ' OutputType 2 starts the batch as Checked and every other value starts it as
                ' Quarantine. An auto-accept stock code can still overwrite this status below.
                If drOutput("OutputType") = 2 Then
                    clsOutput.AddFieldValue("QAStatus", eQAStatus.Checked, False)
                Else
                    clsOutput.AddFieldValue("QAStatus", eQAStatus.Quarantine, False)
                End If
                clsOutput.AddFieldValue("UserID", gUserID, False)

                ' A null SupplierID becomes 0. StockCodeID, however, is read directly, so a null
                ' stock code raises an error before the batch row is inserted.
                intSupplierID = NullToZero(drOutput("SupplierID"), 0)
                intItemID = drOutput("StockCodeID")
                If Not IsNull(drOutput("UnitStockCodeID")) Then
                    intUnitItemID = drOutput("UnitStockCodeID")
                End If
                If Not IsNull(drOutput("PalletStockCodeID")) Then
                    intPalletItemID = drOutput("PalletStockCodeID")
                End If

                drOutput.Close()

                StockBatchID = clsOutput.ExecuteAppend(PMdb.cnn, "StockBatchID")

            Else

                drOutput.Close()
                StockBatchID = 0

            End If

            If StockBatchID > 0 AndAlso BatchExists(Barcode) Then

                ' Selected item.
                ' --------------

                If intItemID > 0 Then

                    ' The primary item uses the output's own StockCodeID with no lookup, and it
                    ' carries the supplier, which may be 0.
                    sitGoods = New clsStockItem(StockBatchID, intItemID, intSupplierID)
                    sitGoods.AddMovement(eMovementSource.FromProduction, pOutputID, Date.MinValue, "", "")

                    StockItems.Add(sitGoods)

                    PrimaryItem = sitGoods

                    ' NullToZero turns a null QAStatusID from the view into 0 before it is
                    ' assigned to the integer.
                    intStockTypeID = NullToZero(PMdb.DLookup("QAStatusID", "VW_StockCode", "StockCodeID=" & sitGoods.StockCodeID), 0)

                    ' If the QA status is "auto accept" we need to manually complete
                    ' the settings for the batch, stock item and QA action record.
                    ' The code borrowed from the UpdateQAStatus() sub. Do NOT use
                    ' the main batch RecordStatus (201) to achieve this. We are diverting all
                    ' the record values AS IF we had done a QA action giving an ACCEPT
                    ' decision only, we are NOT marking the batch/item as being dead.
                    '
                    ' We know that this does not affect the stock totals on entry to stock.
                    ' -----------------------------------------------------------------------------

                    Select Case intStockTypeID

                    ' Same action-then-update sequence as the intake path, with the comment
                    ' Auto-accept by Production.
                    Case eStockStatus.statAutoAccept

                        ' Create the stock batch QA action record.
                        ' -----------------------------------------

                        clsQA = New clsColumnList("PM_StockBatchQAAction")
                        clsQA.AddFieldValue("StockBatchID", StockBatchID, False)
                        clsQA.AddFieldValue("QAActionID", 4, False)        ' Action decision
                        clsQA.AddFieldValue("ActionDate", Now(), False)  ' Date of action
                        clsQA.AddFieldValue("Comments", "Auto-accept by Production", False)  ' Reason for decision
                        clsQA.AddFieldValue("UserID", gUserID, False)      ' Person responsible

                        If clsQA.ExecuteAppend(PMdb.cnn, "StockQAActionID") > 0 Then

                            ' Update the batch's QA status value.
                            ' -----------------------------------

                            clsUpd = New clsColumnList("PM_StockBatch")
                            clsUpd.AddFieldValue("QAStatus", intStockTypeID, False)
                            clsUpd.ExecuteUpdate(PMdb.cnn, "StockBatchID=" & StockBatchID, True)

                        End If

                    End Select

                End If

                ' Pack item
                ' ---------

                If intUnitItemID > 0 Then

                    ' The pack item is added whenever a code is present, with a FromProduction
                    ' movement against the output ID.
                    sitPack = New clsStockItem(StockBatchID, intUnitItemID, 0)
                    sitPack.AddMovement(eMovementSource.FromProduction, pOutputID, Date.MinValue, "", "")
                    StockItems.Add(sitPack)
                    PackItem = sitPack

                End If

                ' Pallet item.
                ' ------------

                If intPalletItemID > 0 Then

                    ' The pallet item is also added without a NonStock test and becomes
                    ' PalletItem.
                    sitPallet = New clsStockItem(StockBatchID, intPalletItemID, 0)
                    sitPallet.AddMovement(eMovementSource.FromProduction, pOutputID, Date.MinValue, "", "")
                    StockItems.Add(sitPallet)
                    PalletItem = sitPallet

                End If

                ' Finished.

                blnOK = True

            End If

        Catch Err As Exception
            ' Errors are logged as severe and the method returns False. A batch row inserted
            ' before the failure stays in the table.
            ErrLog.WriteToErrLog(Err, "clsStockBatch.CreateBatchProduction", eErrorLevel.severeError, "", False)
        Finally
            If Not drOutput Is Nothing Then
                If Not drOutput.IsClosed Then
                    drOutput.Close()
                End If
            End If
        End Try

        Return blnOK

    End Function

#End Region

#Region " Create Batch - Split Pallet "

    ''' <summary>
    ''' Call this on the batch being split: the current StockBatchID is sent as the original and
    ''' pPalletID as the pallet stock code. This object is left unchanged. The result is a separate,
    ''' fully loaded clsStockBatch, or Nothing when the procedure returns no ID, when the reload
    ''' finds no batch, or when an error is logged.
    ''' </summary>
    Public Function CreateBatchSplit(ByVal pPalletID As Integer) As clsStockBatch

        ' Creates a new stock batch for a split pallet and
        ' returns a reference to the object.
        ' -----------------------------------------------

        Dim sNewBatch As clsStockBatch = Nothing
        Dim sqlCmd As SqlClient.SqlCommand
        Dim intNewBatchID As Integer

        Try

            ' Create the new batch stub.
            ' --------------------------

            sqlCmd = New SqlClient.SqlCommand
            With sqlCmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "APP_StockBatch_Split"
                .Parameters.AddWithValue("@StockBatchID_Original", StockBatchID)
                .Parameters.AddWithValue("@UserID", gUserID)
                .Parameters.AddWithValue("@StockCodeID_Pallet", pPalletID)
                ' The output parameter is declared as Int with Direction set to Output, so that
                ' ExecuteNonQuery fills its Value with the new batch ID.
                .Parameters.Add("@StockBatchID_Split", SqlDbType.Int).Direction = ParameterDirection.Output

                ' Execute the stored procedure. This returns the new stock batch ID.
                ' ------------------------------------------------------------------

                .ExecuteNonQuery()

                ' A null output becomes 0 through NullToZero, and the next test treats 0 as
                ' failure.
                intNewBatchID = NullToZero(sqlCmd.Parameters("@StockBatchID_Split").Value, 0)

            End With

            ' If a valid new batch ID created then initialise object and fill from intake data.
            ' ---------------------------------------------------------------------------------

            If intNewBatchID > 0 Then

                sNewBatch = New clsStockBatch()

                ' BatchExists works only by barcode, so the new batch's barcode is looked up from
                ' its ID first. FillSourceIntake is private, but it can be called on the other
                ' instance because that instance is of the same class.
                If Not sNewBatch.BatchExists(PMdb.DLookup("Barcode", "PM_StockBatch", "StockBatchID=" & intNewBatchID)) Then
                    sNewBatch = Nothing
                Else
                    sNewBatch.FillSourceIntake()
                End If

            End If

        Catch Err As Exception
            ErrLog.WriteToErrLog(Err, "clsStockBatch.CreateBatchSplit", eErrorLevel.severeError, "", False)
        End Try

        ' Returns Nothing on every failure path, because sNewBatch starts as Nothing and is reset
        ' to Nothing when the reload fails.
        Return sNewBatch

    End Function

    ''' <summary>
    ''' Unlike CreateBatchSplit, this loads the combined batch into this object, replacing any batch
    ''' it held, and returns a Boolean. No original batch ID is sent. sBatchRef is always passed,
    ''' but E_Numeric1 is added only when it is not zero, so a zero value is never sent to the
    ''' procedure.
    ''' </summary>
    Public Function CreateBatchCombine(ByVal pPalletID As Integer, Optional ByVal sBatchRef As String = "", Optional ByVal E_Numeric1 As Decimal = 0D) As Boolean

        ' Creates a new stock batch for a combined pallet and
        ' sets class members, returns true if successful,
        ' false otherwise.
        ' -----------------------------------------------

        Dim blnOK As Boolean = False

        Dim sqlCmd As SqlClient.SqlCommand
        Dim intNewBatchID As Integer

        Try

            ' Create the new batch stub.
            ' --------------------------

            sqlCmd = New SqlClient.SqlCommand
            With sqlCmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "APP_StockBatch_Combine"
                .Parameters.AddWithValue("@UserID", gUserID)
                .Parameters.AddWithValue("@StockCodeID_Pallet", pPalletID)
                .Parameters.Add("@StockBatchID_Combine", SqlDbType.Int).Direction = ParameterDirection.Output
                .Parameters.AddWithValue("@BatchRef", sBatchRef)
                If Not E_Numeric1 = 0D Then
                    .Parameters.AddWithValue("@E_Numeric1", E_Numeric1)
                End If

                ' Execute the stored procedure. This returns the new stock batch ID.
                ' ------------------------------------------------------------------

                .ExecuteNonQuery()

                ' The new ID is read from the output parameter after execution; a null value
                ' becomes 0.
                intNewBatchID = NullToZero(sqlCmd.Parameters("@StockBatchID_Combine").Value, 0)

            End With

            ' If a valid new batch ID created then fill data.
            ' -----------------------------------------------

            If intNewBatchID > 0 Then
                ' Reloads by barcode as in CreateBatchSplit. The method returns True only if
                ' BatchExists finds the new batch.
                blnOK = BatchExists(PMdb.DLookup("Barcode", "PM_StockBatch", "StockBatchID=" & intNewBatchID))
            End If

        Catch Err As Exception
            ErrLog.WriteToErrLog(Err, "clsStockBatch.CreateBatchSplit", eErrorLevel.severeError, "", False)
        End Try

        Return blnOK

    End Function

#End Region

#End Region

#Region " QA "

    ''' <summary>
    ''' Runs a QA update procedure that takes no parameters and uses none of this object's fields.
    ''' Only ArrivalQA does anything; any other type falls through and still returns True. The
    ''' affected row count is read but not returned.
    ''' </summary>
    Public Function UpdateQAStatus(ByVal pQAType As eQAType) As Boolean

        ' Checks batches at the current QA state for the given type
        ' and updates their status as required.
        ' ----------------------------------------------------------

        Dim blnOK As Boolean

        Dim intRows As Integer
        Dim cmdStore As SqlClient.SqlCommand

        Try

            blnOK = False

            intRows = 0

            Select Case pQAType
            Case eQAType.ArrivalQA
                ' The procedure named in the configuration setting is used unless the setting
                ' reads 0, in which case UP_StockBatch_QAArrival runs. The command keeps
                ' CommandType.Text, so the bare procedure name is sent as a one-statement batch,
                ' which SQL Server runs as a procedure call.
                If CStr(AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.zt_option_UpdateQAStoredProcedure)) <> "0" Then
                    cmdStore = New SqlClient.SqlCommand(CStr(AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.zt_option_UpdateQAStoredProcedure)), PMdb.cnn)
                Else
                    cmdStore = New SqlClient.SqlCommand("UP_StockBatch_QAArrival", PMdb.cnn)
                End If
                intRows = cmdStore.ExecuteNonQuery

            End Select

            ' End of routine.
            ' ---------------

            blnOK = True

        Catch Err As Exception
            ErrLog.WriteToErrLog(Err, "clsStockBatch.UpdateQAStatus", eErrorLevel.severeError, "", False)
        End Try

        Return blnOK

    End Function

#End Region

#Region " Items in batch "

    ''' <summary>
    ''' Searches only the in-memory StockItems, not the database. Before any batch is loaded,
    ''' StockItems is Nothing and the loop throws; that error is logged as minor and the method
    ''' returns False.
    ''' </summary>
    Public Function ItemExists(ByVal pStockCodeID As Integer) As Boolean

        ' Return true if the given type of stock item has an
        ' entry in the current stock batch.
        ' ---------------------------------------------

        Dim blnOK As Boolean

        Dim objitem As clsStockItem

        Try

            blnOK = False

            For Each objitem In StockItems
                ' Stops at the first item with a matching stock code, so duplicate codes do not
                ' change the result.
                If objitem.StockCodeID = pStockCodeID Then
                    blnOK = True
                    Exit For
                End If
            Next

        Catch Err As Exception
            ErrLog.WriteToErrLog(Err, "clsStockBatch.ItemExists", eErrorLevel.minorError, "", False)
        End Try

        Return blnOK

    End Function

#End Region

#Region " Close/reopen batch "

    ''' <summary>
    ''' Runs UP_StockBatch_Close for the current StockBatchID and returns True once the call
    ''' completes without an exception, however many rows it affected. The Closed field is not
    ''' updated, so reload with BatchExists to refresh it.
    ''' </summary>
    Public Function CloseBatch() As Boolean

        Dim blnOK As Boolean

        Dim intRows As Integer
        Dim cmdStore As SqlClient.SqlCommand

        Try

            blnOK = False

            intRows = 0

            cmdStore = New SqlClient.SqlCommand()
            With cmdStore
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "UP_StockBatch_Close"
                ' The batch key is the procedure's only parameter.
                .Parameters.Add(New SqlClient.SqlParameter("@StockBatchID", StockBatchID))
                intRows = .ExecuteNonQuery
            End With

            ' End of routine.
            ' ---------------

            blnOK = True

        Catch Err As Exception
            ErrLog.WriteToErrLog(Err, "clsStockBatch.CloseBatch", eErrorLevel.severeError, "", False)
        End Try

        Return blnOK

    End Function

    ''' <summary>
    ''' Counterpart of CloseBatch using UP_StockBatch_Open. Unlike CloseBatch, it also sets Closed
    ''' to False, and does so only after the procedure returns without an error.
    ''' </summary>
    Public Function OpenBatch() As Boolean

        Dim blnOK As Boolean

        Dim intRows As Integer
        Dim cmdStore As SqlClient.SqlCommand

        Try

            blnOK = False

            intRows = 0

            cmdStore = New SqlClient.SqlCommand()
            With cmdStore
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "UP_StockBatch_Open"
                .Parameters.AddWithValue("@StockBatchID", StockBatchID)
                intRows = .ExecuteNonQuery
            End With

            ' End of routine.
            ' ---------------

            blnOK = True
            ' Skipped if ExecuteNonQuery throws, so a failed open leaves Closed unchanged.
            Closed = False

        Catch Err As Exception
            ErrLog.WriteToErrLog(Err, "clsStockBatch.CloseBatch", eErrorLevel.severeError, "", False)
        End Try

        Return blnOK

    End Function

#End Region

#Region " Location "

    ''' <summary>
    ''' Moves the batch to pNewLocationID and records the move on each role item. The LocationID
    ''' field is not changed, which is why it still holds the old location when it is passed to
    ''' AddAdjustment; the object keeps showing the old location until it is reloaded. Items in
    ''' StockItems that fill none of the three slots get no adjustment.
    ''' </summary>
    Public Sub TransferBatch(ByVal pNewLocationID As Integer, ByVal pReason As String, Optional ByVal pMovementRef As String = "")

        ' Pretty self-explanatory.

        Dim strFrom, strTo As String
        Dim theChange As clsColumnList
        Dim strComment As String

        Try

            ' COntains the old and new location names for the logs.
            ' ------------------------------------------------------

            strTo = PMdb.DLookup("LocationName", "PM_Location", "LocationID=" & pNewLocationID)
            strFrom = PMdb.DLookup("LocationName", "PM_Location", "LocationID=" & LocationID)

            ' Set the new location ID.
            ' ---------------------------

            theChange = New clsColumnList("PM_StockBatch")
            theChange.AddFieldValue("LocationID", pNewLocationID, False)
            ' Adjustments are written only when ExecuteUpdate returns more than zero, so an update
            ' that changes nothing records no movement.
            If theChange.ExecuteUpdate(PMdb.cnn, "StockBatchID=" & StockBatchID, True) > 0 Then

                ' Set the movement (workflow) and adjustment (change of values) records.
                ' ----------------------------------------------------------------------

                strComment = "Location changed from " & strFrom & " to " & strTo
                ' Example: a move from Cold Store to Dispatch with the reason Reorder gives the
                ' text Location changed from Cold Store to Dispatch (Reason: Reorder).
                strComment &= " (Reason: " & pReason & ")"

                If Not PrimaryItem Is Nothing Then
                    ' Each role item gets an adjustment with 0 for both of the first two
                    ' arguments, a StockTransferOut source, the old LocationID and the optional
                    ' movement reference.
                    PrimaryItem.AddAdjustment(0, 0, strComment, eMovementSource.StockTransferOut, LocationID, pMovementRef)
                End If
                If Not PalletItem Is Nothing Then
                    PalletItem.AddAdjustment(0, 0, strComment, eMovementSource.StockTransferOut, LocationID, pMovementRef)
                End If
                If Not PackItem Is Nothing Then
                    PackItem.AddAdjustment(0, 0, strComment, eMovementSource.StockTransferOut, LocationID, pMovementRef)
                End If

            End If

        Catch Exp As Exception
            ErrLog.WriteToErrLog(Exp, "clsStockBatch.TransferBatch", eErrorLevel.severeError, "", False)
        End Try

    End Sub

#End Region

    ' Print label for goods in batch.

    Public Sub PrintLabel(Optional ByVal intDispatchItemID As Integer = 0, Optional ByVal blnStockLabel As Boolean = True)

        Dim frmIntake As frmGoodsIntakeAccept
        Dim colIDs As Collection

        Dim frmOutput As frmProductionAccept
        Dim frmReturn As frmCustomerReturnLabel
        Dim frmSplit As frmSplitPalletLabel

        Dim sqlCmd As SqlClient.SqlCommand
        Dim rptBatch As Lanvalor.TT.Common.clsReports
        Dim tabLabels As DataTable

        Try

            ' Chooses the label route by BatchSource. Intake, production and return batches find
            ' their source record by barcode and open the matching form modally. Split pallets
            ' pass the batch ID directly, and combined pallets run RPT_CombinedLabel into a
            ' report. An Unknown source, or a StockBatchID of 0, prints nothing.
            If StockBatchID = 0 Then
                Exit Sub
            End If

            Select Case BatchSource

            Case eStockBatchSource.Intake
                colIDs = New Collection
                ' The intake form takes a collection of intake IDs, so the single ID is wrapped in
                ' one. Quotes in the barcode are doubled to keep the N'' literal intact; for
                ' example, AB'12 becomes AB''12.
                colIDs.Add(PMdb.DLookup("GoodsIntakeID", "PM_GoodsIntake", "Barcode=N'" & Replace(Barcode, "'", "''") & "'"))
                frmIntake = New frmGoodsIntakeAccept
                frmIntake.blnInStock = blnStockLabel
                frmIntake.DispatchID = intDispatchItemID
                frmIntake.IntakeID = colIDs
                frmIntake.ShowDialog()

            Case eStockBatchSource.Production
                frmOutput = New frmProductionAccept
                frmOutput.blnInStock = blnStockLabel
                frmOutput.DispatchID = intDispatchItemID
                ' The production output is found by the same escaped barcode match and passed to
                ' the form as a single ID.
                frmOutput.OutputID = PMdb.DLookup("ProductionOutputID", "PM_ProductionJobOutput", "Barcode=N'" & Replace(Barcode, "'", "''") & "'")
                frmOutput.ShowDialog()

            Case eStockBatchSource.CustomerReturn
                frmReturn = New frmCustomerReturnLabel
                frmReturn.blnInStock = blnStockLabel
                frmReturn.DispatchID = intDispatchItemID
                ' The customer return is located the same way, by its barcode in
                ' PM_SalesOrderReturns.
                frmReturn.ReturnID = PMdb.DLookup("SalesReturnID", "PM_SalesOrderReturns", "Barcode=N'" & Replace(Barcode, "'", "''") & "'")
                frmReturn.ShowDialog()

            Case eStockBatchSource.SplitPallet
                frmSplit = New frmSplitPalletLabel
                ' Split pallets are labelled by the batch key itself, and no blnInStock value is
                ' passed.
                frmSplit.StockBatchID = StockBatchID
                frmSplit.DispatchID = intDispatchItemID
                frmSplit.ShowDialog()

            Case eStockBatchSource.CombinedPallet
                sqlCmd = New SqlClient.SqlCommand
                With sqlCmd
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "RPT_CombinedLabel"

                    .Parameters.AddWithValue("@StockBatchID", StockBatchID)

                End With

                ' In debug mode, the schema of the label data is written to a fixed local file.
                ' Any error in that step is ignored, so printing still goes ahead.
                If blnDebug Then
                    Try
                        tabLabels = OpenDataTable(sqlCmd)
                        tabLabels.WriteXmlSchema("C:\Work Files\Development\Produce Manager\ProduceManagerKiosk\StockControl\Reports\CombinedLabel.xsd")
                        tabLabels.Dispose()
                    Catch ex As Exception

                    End Try
                End If

                ' The report definition is loaded from StockReports.xml, and rptCombinedLabel is
                ' shown from the same command object built above.
                rptBatch = New Lanvalor.TT.Common.clsReports
                With rptBatch
                    .LoadReportFile("Lanvalor.TT.StockControl", "StockReports.xml")
                    .ViewReport(sqlCmd, "rptCombinedLabel", Nothing, False, Nothing, Nothing, Nothing, Nothing)
                End With

            End Select

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsStockBatch.PrintLabel", eErrorLevel.severeError, "", False)
        End Try

    End Sub

#Region " Source batches for QA lookups "

    ''' <summary>
    ''' Links this batch to one goods intake in PM_StockBatchSource, at most once per live link,
    ''' then runs FillSourceIntake. An existing link skips the insert but still triggers the
    ''' refresh. If no intake has the given ID, the insert adds no row, and the refresh still runs.
    ''' </summary>
    Public Sub AddSourceIntakeData(ByVal pIntakeID As Integer)

        Dim drData As SqlClient.SqlDataReader = Nothing
        Dim cmdStore As SqlClient.SqlCommand
        Dim sqlInsert, sqlQuery As String

        Try

            If StockBatchID = 0 Then
                Exit Sub
            End If

            ' Do NOT allow duplicates.
            ' ------------------------

            sqlQuery = "SELECT COUNT(*) AS SourceCount FROM PM_StockBatchSource " _
             & "WHERE (StockBatchID = @StockBatchID) AND (GoodsIntakeID = @GoodsIntakeID) " _
             & "AND (RecordStatus < 201)"
            cmdStore = New SqlClient.SqlCommand(sqlQuery, PMdb.cnn)
            cmdStore.Parameters.AddWithValue("@StockBatchID", StockBatchID)
            cmdStore.Parameters.AddWithValue("@GoodsIntakeID", pIntakeID)
            drData = cmdStore.ExecuteReader
            ' COUNT(*) without GROUP BY always returns exactly one row. In practice the branch
            ' depends on the count, and a count above zero jumps straight to the refresh.
            If drData.HasRows Then
                drData.Read()
                If drData("SourceCount") > 0 Then
                    drData.Close()
                    GoTo FillIntakeData
                End If
            End If
            ' The count reader must be closed before the insert runs on the same connection.
            drData.Close()

            ' Create the special lookup record and insert data.
            ' -------------------------------------------------

            sqlInsert = "INSERT INTO PM_StockBatchSource " _
             & "(StockBatchID, GoodsIntakeID, SourceDate) " _
             & "SELECT @StockBatchID AS StockBatchID, GoodsIntakeID, DateArrived FROM PM_GoodsIntake" _
             & " WHERE (GoodsIntakeID = @GoodsIntakeID)"
            cmdStore = New SqlClient.SqlCommand(sqlInsert, PMdb.cnn)
            cmdStore.Parameters.AddWithValue("StockBatchID", StockBatchID)
            cmdStore.Parameters.AddWithValue("GoodsIntakeID", pIntakeID)
            ' The link row takes the intake's DateArrived as its SourceDate.
            cmdStore.ExecuteNonQuery()

            ' Fill the source intake data in the item members.
            ' -------------------------------------------------

FillIntakeData:
            ' Both the duplicate path and the new-link path end here.
            FillSourceIntake()

        Catch Err As Exception
            ErrLog.WriteToErrLog(Err, "clsStockBatch.AddSourceData", eErrorLevel.severeError, "", False)
        Finally
            If Not drData Is Nothing Then
                If Not drData.IsClosed Then
                    drData.Close()
                End If
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Records each distinct source batch that fed a production output. It tries the job-production
    ''' view first and, if that returns nothing, the time-production view. Each source batch is
    ''' linked once per target batch with its DateIn and job ID, then FillSourceIntake runs. The
    ''' method returns without a refresh when neither view returns a row.
    ''' </summary>
    Public Sub AddSourceProductionData(ByVal pOutputID As Integer)

        Dim drData As SqlClient.SqlDataReader = Nothing
        Dim cmdStore As SqlClient.SqlCommand
        Dim sqlQuery As String
        Dim tabSource As datatable
        Dim rowSource As datarow
        Dim clsColList As clsColumnList

        If StockBatchID = 0 Then
            Exit Sub
        End If

        ' Initialise.
        ' -----------

        sqlQuery = ""

        Try

            ' Create and open a reader to extract relevant information on the output.
            ' If the resulting record count is empty and this is an output from Time
            ' Production (as opposed to Job Production), select NULL in place
            ' of ProductionJobID (which doesn't exist on the Time Production table).
            ' -----------------------------------------------------------------------

10:         sqlQuery = "SELECT DISTINCT PM_StockBatch_Source.StockBatchID, VW_Production_Barcode_Job.DateIn, VW_Production_Barcode_Job.ProductionJobID" _
             & " FROM VW_Production_Barcode_Job INNER JOIN PM_StockBatch AS PM_StockBatch_Source" _
             & " ON VW_Production_Barcode_Job.SourceBarcode = PM_StockBatch_Source.Barcode" _
             & " WHERE (VW_Production_Barcode_Job.ProductionOutputID = @OutputID)"
            cmdStore = New SqlClient.SqlCommand(sqlQuery, PMdb.cnn)
            cmdStore.Parameters.AddWithValue("@OutputID", pOutputID)
            tabSource = OpenDataTable(cmdStore)

            ' An empty result from the job view triggers the time view. The time query selects
            ' NULL as ProductionJobID so that both results have the same columns for the loop
            ' below.
            If tabSource.Rows.Count = 0 Then
20:             sqlQuery = "SELECT DISTINCT PM_StockBatch_Source.StockBatchID, VW_Production_Barcode_Time.DateIn, NULL AS ProductionJobID" _
                 & " FROM VW_Production_Barcode_Time INNER JOIN PM_StockBatch AS PM_StockBatch_Source" _
                 & " ON VW_Production_Barcode_Time.SourceBarcode = PM_StockBatch_Source.Barcode" _
                 & " WHERE (VW_Production_Barcode_Time.ProductionOutputID = @OutputID)"
                cmdStore = New SqlClient.SqlCommand(sqlQuery, PMdb.cnn)
                cmdStore.Parameters.AddWithValue("@OutputID", pOutputID)
                tabSource = OpenDataTable(cmdStore)
            End If

            ' With no source rows at all, the method leaves before FillSourceIntake; the Finally
            ' block still runs.
            If tabSource.Rows.Count = 0 Then
                Exit Sub
            End If

            For Each rowSource In tabSource.Rows

                ' Do NOT allow duplicates.
                ' ------------------------
30:             sqlQuery = "SELECT COUNT(*) AS SourceCount FROM PM_StockBatchSource " _
                 & "WHERE (StockBatchID = @StockBatchID) AND (SourceBatchID = @SourceBatchID)"
                cmdStore = New SqlClient.SqlCommand(sqlQuery, PMdb.cnn)
                cmdStore.Parameters.AddWithValue("@StockBatchID", StockBatchID)
                ' The duplicate test matches on the source batch ID with no RecordStatus filter,
                ' so an existing link in any status blocks a new insert.
                cmdStore.Parameters.AddWithValue("@SourceBatchID", rowSource("StockBatchID"))
                drData = cmdStore.ExecuteReader
                If drData.HasRows Then
                    drData.Read()
                    If drData("SourceCount") > 0 Then
                        drData.Close()
                        GoTo CheckNextIssueRow
                    End If
                End If
                ' Closes the count reader before ExecuteAppend uses the connection.
                If Not drData.IsClosed Then
                    drData.Close()
                End If

                ' Create the special lookup record values and insert.
                ' ---------------------------------------------------

                clsColList = New clsColumnList("PM_StockBatchSource")
                clsColList.AddFieldValue("StockBatchID", StockBatchID, False)
                clsColList.AddFieldValue("SourceBatchID", rowSource("StockBatchID"), False)
                clsColList.AddFieldValue("SourceDate", rowSource("DateIn"), False)
                ' ProductionJobID is null for sources found through the time-production view.
                clsColList.AddFieldValue("ProductionJobID", rowSource("ProductionJobID"), False)
40:             clsColList.ExecuteAppend(PMdb.cnn, "StockSourceID")
' Duplicate source rows jump to this label and continue with the next row.
CheckNextIssueRow:
            Next

            ' Fill the source intake data in the item members.
            ' -------------------------------------------------
50:         FillSourceIntake()

        Catch ex As Exception
            ' Err.Erl reports the most recent numbered label reached (10 to 50), and the text of
            ' the last query built is appended, so the log shows which step failed.
            ErrLog.WriteToErrLog(ex, "clsStockBatch.AddSourceData " & Err.Erl & " (" & sqlQuery & ")", eErrorLevel.severeError, "", False)
        Finally
            If Not drData Is Nothing Then
                If Not drData.IsClosed Then
                    drData.Close()
                End If
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Finds the batches whose stock items were dispatched against the returned sales item. Only
    ''' dispatch items with RecordStatus below 201 on dispatches marked Complete count. Each such
    ''' batch is linked to this one with the dispatch item's Updated date as SourceDate. As in the
    ''' production method, each source batch is linked once, and no rows means no refresh.
    ''' </summary>
    Public Sub AddSourceCustomerReturnData(ByVal pReturnID As Integer)

        Dim drData As SqlClient.SqlDataReader = Nothing
        Dim cmdStore As SqlClient.SqlCommand
        Dim sqlQuery As String
        Dim tabSource As datatable
        Dim rowSource As datarow
        Dim clsColList As clsColumnList

        Try

            If StockBatchID = 0 Then
                Exit Sub
            End If

            ' Open a reader to extract the source batch IDs.
            ' ----------------------------------------------

            sqlQuery = "SELECT DISTINCT VW_StockBatch.StockBatchID, PM_DispatchItems.Updated" _
             & " FROM VW_Dispatch INNER JOIN PM_DispatchItems" _
             & " ON VW_Dispatch.DispatchID = PM_DispatchItems.DispatchID" _
             & " INNER JOIN VW_StockBatch" _
             & " ON PM_DispatchItems.StockItemID = VW_StockBatch.StockItemID" _
             & " INNER JOIN PM_SalesOrderReturns" _
             & " ON PM_DispatchItems.SalesItemID = PM_SalesOrderReturns.SalesItemID" _
             & " WHERE (PM_DispatchItems.RecordStatus < 201) AND (VW_Dispatch.Complete = 1)" _
             & " AND (PM_SalesOrderReturns.SalesReturnID = @SalesReturnID)"
            cmdStore = New SqlClient.SqlCommand(sqlQuery, PMdb.cnn)
            cmdStore.Parameters.AddWithValue("@SalesReturnID", pReturnID)
            tabSource = OpenDataTable(cmdStore)

            ' A return with no matching completed dispatch adds no links and skips
            ' FillSourceIntake.
            If tabSource.Rows.Count = 0 Then
                Exit Sub
            End If

            For Each rowSource In tabSource.Rows

                ' Do NOT allow duplicates.
                ' ------------------------

                sqlQuery = "SELECT COUNT(*) AS SourceCount FROM PM_StockBatchSource " _
                 & "WHERE (StockBatchID = @StockBatchID) AND (SourceBatchID = @SourceBatchID)"
                cmdStore = New SqlClient.SqlCommand(sqlQuery, PMdb.cnn)
                cmdStore.Parameters.AddWithValue("@StockBatchID", StockBatchID)
                ' The duplicate test matches on the source batch ID only, with no RecordStatus
                ' filter.
                cmdStore.Parameters.AddWithValue("@SourceBatchID", rowSource("StockBatchID"))
                drData = cmdStore.ExecuteReader
                If drData.HasRows Then
                    drData.Read()
                    If drData("SourceCount") > 0 Then
                        drData.Close()
                        GoTo CheckNextDispatchRow
                    End If
                End If
                If Not drData.IsClosed Then
                    drData.Close()
                End If

                ' Create the special lookup record and insert data.
                ' -------------------------------------------------

                clsColList = New clsColumnList("PM_StockBatchSource")
                clsColList.AddFieldValue("StockBatchID", StockBatchID, False)
                clsColList.AddFieldValue("SourceBatchID", rowSource("StockBatchID"), False)
                ' SourceDate comes from the dispatch item's Updated column, not from a return
                ' date.
                clsColList.AddFieldValue("SourceDate", rowSource("Updated"), False)
                clsColList.ExecuteAppend(PMdb.cnn, "StockSourceID")
' Duplicate source rows jump to this label and continue with the next row.
CheckNextDispatchRow:
            Next

            ' Fill the source intake data in the item members.
            ' -------------------------------------------------

            FillSourceIntake()

        Catch Err As Exception
            ErrLog.WriteToErrLog(Err, "clsStockBatch.AddSourceCustomerReturnData", eErrorLevel.severeError, "", False)
        Finally
            If Not drData Is Nothing Then
                If Not drData.IsClosed Then
                    drData.Close()
                End If
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Runs APP_StockBatchIntake filtered to this batch. The three source-link methods and
    ''' CreateBatchSplit call it after changing the links. Errors are logged instead of passed back,
    ''' so the caller carries on as if the call had worked.
    ''' </summary>
    Private Sub FillSourceIntake()

        Dim cmdStore As SqlClient.SqlCommand

        Try

            If StockBatchID = 0 Then
                Exit Sub
            End If

            cmdStore = New SqlClient.SqlCommand()
            With cmdStore
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                ' The timeout is only ever raised, never lowered. SqlCommand defaults to 30
                ' seconds, so a new command normally ends up with 120.
                If .CommandTimeout < 120 Then
                    .CommandTimeout = 120
                End If
                .CommandText = "APP_StockBatchIntake"
                .Parameters.AddWithValue("@FilterStockBatchID", StockBatchID)
                .ExecuteNonQuery()
            End With

        Catch Err As Exception
            ErrLog.WriteToErrLog(Err, "clsStockBatch.FillSourceIntake", eErrorLevel.severeError, "", False)
        End Try

    End Sub

#End Region

End Class

' The class loads and writes one stock item of a batch in the PM database, and records movements
' and allocations against it. One constructor reloads an existing item through VW_StockItems; the
' other reads stock code defaults from VW_StockCode and inserts a new PM_StockBatchItems row,
' keeping the key it returns. AddMovement and AddAdjustment append PM_StockBatchMovements rows and
' then call LookupStockItem, so Quantity, NetWeight and movement dates match the totals the view
' computes. The allocation methods and QuantityAllocated work from those loaded totals. Each
' method catches its own exceptions and logs them to ErrLog instead of raising them.
Imports Lanvalor.TT.Common
Imports System.Data.SqlClient

Public Class clsStockItem
	''' <summary>
	''' Zero means no saved row: a failed insert, or a lookup that found no matching item.
	''' </summary>
	Public StockItemID As Integer
	Public StockBatchID As Integer
    Public StockCodeID As Integer
    Public StockTypeID As Integer
    Public StockCodeText As String
	Public UnitText As String
	Public SupplierID As Integer
    ''' <summary>
    ''' Left at Nothing (Date.MinValue) when there is no use-by, and code elsewhere in the class
    ''' tests it against Nothing to decide whether one was set.
    ''' </summary>
    Public UseBy As Date
	''' <summary>
	''' Quantity and NetWeight hold the item's totals from VW_StockItems, not the size of a single
	''' movement.
	''' </summary>
	Public Quantity As Single
	Public NetWeight As Single
	Public FirstMovement As Date
	Public LastMovement As Date
	Public DefaultWeight As Single

    ''' <summary>
    ''' StockTypeID values as production reads them: produce up to MixedBox, packs and pallets
    ''' counted in units.
    ''' </summary>
    Public Enum eStockType
        KgOnly = 1
        MixedBox = 3
        Units = 10
        MixedPallet = 11
    End Enum

	'Saved Item
	Public Sub New(ByVal pStockItemID As Integer)
		'Saved Item, Lookup the Item
        StockItemID = pStockItemID
        ' If no row matches, LookupStockItem resets StockItemID to 0, so callers can test it to
        ' see whether the item exists.
        LookupStockItem()
	End Sub

	'New Item
	Public Sub New(ByVal pStockBatchID As Integer, ByVal pStockCodeID As Integer, Optional ByVal pSupplierID As Integer = 0)
		Dim drSC As SqlDataReader
		Dim C As clsColumnList
		Dim vSQL As String

		Try
			' Stays 0 if anything fails before ExecuteAppend, which marks the object as unsaved.
			StockItemID = 0
			StockBatchID = pStockBatchID
			StockCodeID = pStockCodeID
			'Get StockCode info
			vSQL = "SELECT * FROM VW_StockCode " _
			 & "WHERE (StockCodeID = " & StockCodeID & ")"
			' StockCodeID is an Integer, so the concatenated filter is always numeric; if no stock
			' code row matches, the text, unit and defaults stay empty and the insert below still
			' runs.
			drSC = SystemGlobals.PMdb.OpenDataReader(vSQL)
			If drSC.HasRows Then
				drSC.Read()
                ' Code and description are joined here, while LookupStockItem reads only the
                ' view's Description column.
                StockCodeText = drSC("StockCode") & ": " & drSC("Description")
                UnitText = "" & drSC("UnitName")
                ' DefaultUseBy is a number of hours from now; for example 48 sets UseBy two days
                ' after the item is created. Null or zero leaves UseBy at Nothing, so no UseByDate
                ' is written below.
                If NullToZero(drSC("DefaultUseBy"), 0) > 0 Then
                    UseBy = DateAdd(DateInterval.Hour, drSC("DefaultUseBy"), Date.Now)
                End If
                DefaultWeight = NullToZero(drSC("DefaultWeight"), 0)
			End If
			drSC.Close()

			' Zero means no supplier, and only a positive ID is written to the new row.
			SupplierID = pSupplierID

			C = New clsColumnList("PM_StockBatchItems")
			With C
				.AddFieldValue("StockBatchID", StockBatchID)
				.AddFieldValue("StockCodeID", StockCodeID)
				If SupplierID > 0 Then .AddFieldValue("SupplierID", SupplierID)
                If UseBy <> Nothing Then .AddFieldValue("UseByDate", UseBy)
				' The new item is not reloaded, so StockTypeID, Quantity, NetWeight and the
				' movement dates stay at their defaults until something calls LookupStockItem,
				' such as AddMovement.
				StockItemID = .ExecuteAppend(PMdb.cnn, "StockItemID")
			End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsStockItem.New")
		End Try

	End Sub

    ''' <summary>
    ''' Overwrites the fields from VW_StockItems by StockItemID, and runs after every movement so
    ''' later calculations use current totals.
    ''' </summary>
    Private Sub LookupStockItem()
        Dim cmd As SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataReader = Nothing
        Dim vSQL As String
        Try
            vSQL = "SELECT * FROM VW_StockItems " _
             & "WHERE (StockItemID = @StockItemID)"
            cmd = New SqlClient.SqlCommand(vSQL, SystemGlobals.PMdb.cnn)
            cmd.Parameters.AddWithValue("@StockItemID", StockItemID)
            dr = cmd.ExecuteReader
            If dr.Read Then
                StockCodeID = dr("StockCodeID")
                StockCodeText = dr("Description")
                UnitText = "" & dr("UnitName")
                StockBatchID = dr("StockBatchID")
                SupplierID = NullToZero(dr("SupplierID"), 0)
                StockTypeID = dr("StockTypeID")
                ' A null use-by date leaves any earlier UseBy value in place rather than clearing
                ' it.
                If Not IsNull(dr("UseByDate")) Then UseBy = dr("UseByDate")
                DefaultWeight = NullToZero(dr("DefaultWeight"), 0)
                ' Totals are read only when the total quantity is positive; otherwise these fields
                ' are cleared.
                If NullToZero(dr("TotalQuantity"), 0) > 0 Then
                    FirstMovement = CDate(dr("FirstMovement"))
                    LastMovement = CDate(dr("LastMovement"))
                    Quantity = dr("TotalQuantity")
                    NetWeight = NullToZero(dr("TotalWeight"), 0)
                Else
                    FirstMovement = Nothing
                    LastMovement = Nothing
                    Quantity = 0
                    NetWeight = 0
                End If
            Else
                ' The other fields keep whatever they held before, so only StockItemID shows the
                ' lookup failed.
                StockItemID = 0
            End If
            dr.Close()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsStockItem.LookupStockItem", eErrorLevel.low)
        Finally
            ' Closes the reader when an exception skipped the normal close, because an open reader
            ' would block further commands on the shared connection unless it allows multiple
            ' active result sets.
            If dr IsNot Nothing Then If Not dr.IsClosed Then dr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Common columns are set first; then, for each source type, the source record supplies the
    ''' date and a signed quantity. Intake, job output and returns add stock, while dispatch, job
    ''' input and QA actions remove it.
    ''' </summary>
    Public Sub AddMovement(ByVal pMovementType As eMovementSource, ByVal pMovementID As Integer, Optional ByVal RecDate As Date = Nothing, Optional ByVal MovementRef As String = "", Optional ByVal Comments As String = "")
        Dim dr As SqlClient.SqlDataReader = Nothing
        Dim C As clsColumnList
        Dim vSQL As String
        Dim cmd As SqlClient.SqlCommand

        Try
            C = New clsColumnList("PM_StockBatchMovements")
            C.AddFieldValue("MovementSource", Val(pMovementType))
            C.AddFieldValue("MovementSourceID", pMovementID)
            C.AddFieldValue("StockItemID", Me.StockItemID)
            C.AddFieldValue("UserID", gUserID)
            C.AddFieldValue("MachineName", My.Computer.Name)
            ' RecDate is written only when supplied, yet every case except Case Else below also
            ' adds MovementDate from the source record.
            If RecDate <> Nothing Then
                C.AddFieldValue("MovementDate", RecDate)
            Else
            End If
            C.AddFieldValue("MovementRef", MovementRef)
            C.AddFieldValue("Comments", Comments)
            Select Case pMovementType
                Case eMovementSource.GoodIntake
                    cmd = New SqlClient.SqlCommand()
                    With cmd
                        .Connection = Lanvalor.TT.Common.SystemGlobals.PMdb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "QRY_GoodsIntakeByID"
                        .Parameters.AddWithValue("@GoodsIntakeID", pMovementID)
                    End With
                    dr = cmd.ExecuteReader
                    dr.Read()
                    C.AddFieldValue("MovementDate", dr("DateArrived"))
                    ' The item's stock code is checked against the source's main, unit and pallet
                    ' codes, in that order, to pick the quantity. A pallet match records one unit
                    ' whatever the item count. With no match nothing is written, and Exit Sub
                    ' skips the reload but still runs Finally.
                    If dr("StockCodeID") = StockCodeID Then
                        C.AddFieldValue("Quantity", NullToZero(dr("ItemCount"), 0))
                        C.AddFieldValue("NetWeight", NullToZero(dr("NetWeight"), 0))
                    ElseIf NullToZero(dr("UnitStockCodeID"), 0) = StockCodeID Then
                        C.AddFieldValue("Quantity", NullToZero(dr("UnitQuantity"), 0))
                    ElseIf NullToZero(dr("PalletStockCodeID"), 0) = StockCodeID Then
                        C.AddFieldValue("Quantity", 1)
                    Else
                        dr.Close()
                        Exit Sub
                    End If
                    dr.Close()
                    C.ExecuteAppend(Lanvalor.TT.Common.SystemGlobals.PMdb.cnn, "StockMovementID")
                Case eMovementSource.JobOutputRetrieval
                    vSQL = "SELECT * FROM PM_DispatchItems " _
                     & "WHERE (DispatchItemID = @MovementID)"
                    cmd = New SqlClient.SqlCommand(vSQL, SystemGlobals.PMdb.cnn)
                    cmd.Parameters.AddWithValue("@MovementID", pMovementID)
                    dr = cmd.ExecuteReader
                    dr.Read()
                    C.AddFieldValue("MovementDate", dr("Updated"))
                    ' Dispatched quantity is stored negative to reduce stock, and weight is added
                    ' only when it is positive.
                    C.AddFieldValue("Quantity", -(NullToZero(dr("Quantity"), 0)))
                    If NullToZero(dr("NetWeight"), 0) > 0 Then C.AddFieldValue("NetWeight", -(dr("NetWeight")))
                    dr.Close()
                    C.ExecuteAppend(Lanvalor.TT.Common.SystemGlobals.PMdb.cnn, "StockMovementID")
                Case eMovementSource.JobInput
                    vSQL = "SELECT * FROM PM_ProductionJobInput " _
                     & "WHERE (ProductionInputID = @MovementID)"
                    cmd = New SqlClient.SqlCommand(vSQL, SystemGlobals.PMdb.cnn)
                    cmd.Parameters.AddWithValue("@MovementID", pMovementID)
                    dr = cmd.ExecuteReader
                    dr.Read()
                    C.AddFieldValue("MovementDate", dr("DateIn"))
                    C.AddFieldValue("Quantity", -(NullToZero(dr("Quantity"), 0)))
                    ' Input to a production job also takes stock out, so quantity and any positive
                    ' weight are negated.
                    If NullToZero(dr("NetWeight"), 0) > 0 Then C.AddFieldValue("NetWeight", -(dr("NetWeight")))
                    dr.Close()
                    C.ExecuteAppend(Lanvalor.TT.Common.SystemGlobals.PMdb.cnn, "StockMovementID")
                Case eMovementSource.JobOutput
                    vSQL = "SELECT * FROM PM_ProductionJobOutput " _
                     & "WHERE (ProductionOutputID = @MovementID)"
                    cmd = New SqlClient.SqlCommand(vSQL, SystemGlobals.PMdb.cnn)
                    cmd.Parameters.AddWithValue("@MovementID", pMovementID)
                    dr = cmd.ExecuteReader
                    dr.Read()
                    C.AddFieldValue("MovementDate", dr("DateOut"))
                    If dr("StockCodeID") = StockCodeID Then
                        C.AddFieldValue("Quantity", NullToZero(dr("ItemCount"), 0))
                        C.AddFieldValue("NetWeight", NullToZero(dr("NetWeight"), 0))
                    ElseIf NullToZero(dr("UnitStockCodeID"), 0) = StockCodeID Then
                        C.AddFieldValue("Quantity", NullToZero(dr("UnitQuantity"), 0))
                    ElseIf NullToZero(dr("PalletStockCodeID"), 0) = StockCodeID Then
                        C.AddFieldValue("Quantity", 1)
                    Else
                        dr.Close()
                        Exit Sub
                    End If
                    dr.Close()
                    C.ExecuteAppend(Lanvalor.TT.Common.SystemGlobals.PMdb.cnn, "StockMovementID")
                Case eMovementSource.StockQAApplication
                    vSQL = "SELECT * FROM PM_StockBatchQAAction " _
                     & "WHERE (StockQAActionID = @MovementID)"
                    cmd = New SqlClient.SqlCommand(vSQL, SystemGlobals.PMdb.cnn)
                    cmd.Parameters.AddWithValue("@MovementID", pMovementID)
                    dr = cmd.ExecuteReader
                    dr.Read()
                    C.AddFieldValue("MovementDate", dr("ActionDate"))
                    ' The QA action removes a percentage of the currently loaded totals: with
                    ' Quantity 40, NetWeight 120 and StockPercentage 25, it records -10 and -30. A
                    ' weight of zero is omitted.
                    C.AddFieldValue("Quantity", -Quantity * (dr("StockPercentage") / 100))
                    If NetWeight > 0 Then C.AddFieldValue("NetWeight", -NetWeight * (dr("StockPercentage") / 100))
                    dr.Close()
                    C.ExecuteAppend(Lanvalor.TT.Common.SystemGlobals.PMdb.cnn, "StockMovementID")
                Case eMovementSource.SalesReturnItem

                    vSQL = "SELECT * FROM VW_SalesOrderReturns " _
                     & "WHERE (SalesReturnID = @MovementID)"
                    cmd = New SqlClient.SqlCommand(vSQL, SystemGlobals.PMdb.cnn)
                    cmd.Parameters.AddWithValue("@MovementID", pMovementID)
                    dr = cmd.ExecuteReader
                    dr.Read()
                    C.AddFieldValue("MovementDate", dr("DateReturned"))
                    If dr("StockCodeID") = StockCodeID Then
                        C.AddFieldValue("Quantity", NullToZero(dr("ItemCount"), 0))
                        C.AddFieldValue("NetWeight", NullToZero(dr("NetWeight"), 0))
                    ElseIf NullToZero(dr("UnitStockCodeID"), 0) = StockCodeID Then
                        C.AddFieldValue("Quantity", NullToZero(dr("UnitQuantity"), 0))
                    ElseIf NullToZero(dr("PalletStockCodeID"), 0) = StockCodeID Then
                        C.AddFieldValue("Quantity", 1)
                    Else
                        dr.Close()
                        Exit Sub
                    End If
                    dr.Close()
                    C.ExecuteAppend(Lanvalor.TT.Common.SystemGlobals.PMdb.cnn, "StockMovementID")
                Case Else
                    ' Other sources read no source record and record the item's currently loaded
                    ' Quantity as it stands, with no weight.
                    C.AddFieldValue("Quantity", Quantity)
                    C.ExecuteAppend(Lanvalor.TT.Common.SystemGlobals.PMdb.cnn, "StockMovementID")
            End Select
            ' Reloads the totals so the fields include the movement just written.
            LookupStockItem()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsStockItem.AddMovement")
        Finally
            If dr IsNot Nothing Then If Not dr.IsClosed Then dr.Close()
        End Try
    End Sub

	''' <summary>
	''' Returns the new StockMovementID, or 0 when the insert fails. Zero or empty optional values
	''' are left out of the row, and the date is always the current time.
	''' </summary>
	Public Function AddAdjustment(ByVal pQuantity As Single, Optional ByVal pNetWeight As Single = 0, Optional ByVal pComments As String = "", Optional ByVal pMovementType As eMovementSource = eMovementSource.StockAdjustment, Optional ByVal pSourceID As Integer = 0, Optional ByVal pMovementRef As String = "") As Integer
		Dim C As clsColumnList
		Try
			C = New clsColumnList("PM_StockBatchMovements")
			C.AddFieldValue("MovementSource", Val(pMovementType))
			If pSourceID <> 0 Then C.AddFieldValue("MovementSourceID", pSourceID)
			C.AddFieldValue("StockItemID", Me.StockItemID)
            C.AddFieldValue("MovementDate", System.DateTime.Now)
            C.AddFieldValue("Quantity", pQuantity)
			If pNetWeight <> 0 Then C.AddFieldValue("NetWeight", pNetWeight)
			If pComments <> "" Then C.AddFieldValue("Comments", pComments)
			If pMovementRef <> "" Then C.AddFieldValue("MovementRef", pMovementRef)
            C.AddFieldValue("UserID", gUserID)
            C.AddFieldValue("MachineName", My.Computer.Name)
            AddAdjustment = C.ExecuteAppend(Lanvalor.TT.Common.SystemGlobals.PMdb.cnn, "StockMovementID")
            LookupStockItem()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsStockItem.AddAdjustment")
        End Try

	End Function

	Public Sub AllocateToOrder(ByVal pSalesItemID As Integer, ByVal pQuantity As Single)
        Dim C As clsColumnList
		Dim vUnitWeight As Single

		Try
			vUnitWeight = 0
			' The weight per unit comes from the loaded totals: NetWeight 50 over Quantity 20
			' gives 2.5, so allocating 4 records 10. If either total is zero, the recorded weight
			' is 0.
			If NetWeight > 0 And Quantity > 0 Then vUnitWeight = NetWeight / Quantity
			' -1 means allocate the whole currently loaded quantity.
			If pQuantity = -1 Then pQuantity = Quantity
			C = New clsColumnList("PM_StockBatchAllocation")
			With C
				.AddFieldValue("StockItemID", StockItemID)
				.AddFieldValue("SalesItemID", pSalesItemID)
				.AddFieldValue("Quantity", pQuantity)
				.AddFieldValue("NetWeight", pQuantity * vUnitWeight)
                .AddFieldValue("UserID", gUserID)
                .AddFieldValue("MachineName", My.Computer.Name)
				.ExecuteAppend(Lanvalor.TT.Common.SystemGlobals.PMdb.cnn, "StockAllocationID")
			End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsStockItem.AllocateToOrder")
        End Try

	End Sub

	''' <summary>
	''' This follows the same weight-per-unit and -1 rules as AllocateToOrder, but keyed by
	''' production job, and it writes no UserID or MachineName.
	''' </summary>
	Public Sub AllocateToProduction(ByVal pProductionJobID As Integer, ByVal pQuantity As Single)
        Dim C As clsColumnList
		Dim vUnitWeight As Single

		Try
			vUnitWeight = 0
			If NetWeight > 0 And Quantity > 0 Then vUnitWeight = NetWeight / Quantity
			If pQuantity = -1 Then pQuantity = Quantity
			C = New clsColumnList("PM_StockBatchAllocation")
			With C
				.AddFieldValue("StockItemID", StockItemID)
				.AddFieldValue("ProductionJobID", pProductionJobID)
				.AddFieldValue("Quantity", pQuantity)
				.AddFieldValue("NetWeight", pQuantity * vUnitWeight)
				.ExecuteAppend(Lanvalor.TT.Common.SystemGlobals.PMdb.cnn, "StockAllocationID")
			End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsStockItem.AllocateToProduction")
        End Try

	End Sub

	''' <summary>
	''' No return type is declared, so the result is an Object, starting at 0. The stored procedure
	''' is filtered by batch, with 0 passed when no order or job is given, and only its first row is
	''' read.
	''' </summary>
	Public Function QuantityAllocated(Optional ByVal pSalesItemID As Integer = 0, Optional ByVal pProductionJobID As Integer = 0)
		Dim Cmd As SqlCommand
		Dim vOrigAmount As Single
		Dim dr As SqlDataReader

		Try
			QuantityAllocated = 0
			Cmd = New SqlCommand()
			With Cmd
				.Connection = Lanvalor.TT.Common.SystemGlobals.PMdb.cnn
				.CommandType = CommandType.StoredProcedure
				.CommandText = "QRY_StockBatch_Allocated"
				.Parameters.AddWithValue("@StockBatchID", Me.StockBatchID)
				.Parameters.AddWithValue("@SalesItemID", pSalesItemID)
				.Parameters.AddWithValue("@ProductionJobID", pProductionJobID)
			End With
			dr = Cmd.ExecuteReader()
			If dr.Read Then
				' Nothing is reported unless both the allocated and total quantities are positive.
				If NullToZero(dr("QuantityAllocated"), 0) > 0 And NullToZero(dr("TotalQuantity"), 0) > 0 Then
					If dr("StockItemID") = StockItemID Then
						QuantityAllocated = dr("QuantityAllocated")
					Else
						' The row belongs to another item of the batch, so its share is scaled to
						' this item. For example, 30 allocated of 60 and Quantity 25 gives 12.5
						' before RoundEx, and Math.Ceiling rounds any remaining fraction up to a
						' whole number.
						vOrigAmount = dr("QuantityAllocated") / dr("TotalQuantity")
						QuantityAllocated = Math.Ceiling(RoundEx(Quantity * vOrigAmount))
					End If
				End If
			End If
			If Not dr.IsClosed Then dr.Close()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsStockItem.QuantityAllocated")
        End Try

	End Function

End Class

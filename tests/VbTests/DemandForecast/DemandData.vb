Imports Lanvalor.TT.Common

Namespace DemandForecast

    ''' <summary>
    ''' The rows one test makes (customers, stock codes, regions, suppliers, CropWalker fields, demand and setup),
    ''' named uniquely and removed again by Dispose.
    ''' </summary>
    Public Class DemandData
        Implements IDisposable

        ''' <summary>
        ''' Delete statements queued by each helper, run in queue order by Dispose. Each helper
        ''' queues deletes of the rows that refer to its new row before the delete of the row
        ''' itself.
        ''' </summary>
        Private ReadOnly cleanup As New List(Of String)

        Public Sub New()
            ' Each instance signs in once, before any helper inserts rows.
            TTCore.TTDatabase.SignInAdmin()
        End Sub

        Public Function Customer(ByVal pName As String) As Integer
            ' pName is written between quotes as a SQL literal, so it must not contain a single
            ' quote. The same applies to every name, code and description passed to the helpers
            ' below.
            Dim id As Integer = Insert("PM_Customer", "CustomerID", "CustomerName, Hide, RecordStatus", "'" & pName & "', 0, 0")
            ' Demand rows for this customer are queued ahead of the customer, so the customer
            ' delete comes after them.
            cleanup.Add("DELETE FROM PM_DemandForecast WHERE CustomerID = " & id)
            cleanup.Add("DELETE FROM PM_Customer WHERE CustomerID = " & id)
            Return id
        End Function

        ''' <summary>
        ''' A stock code of pStockTypeID (1 raw, 3 final) whose DisplayText is "pCode - pDescription".
        ''' </summary>
        Public Function StockCode(ByVal pCode As String, ByVal pDescription As String, ByVal pStockTypeID As Integer,
                                  Optional ByVal blnTransplanted As Boolean = False, Optional ByVal pCustomerID As Integer = 0,
                                  Optional ByVal pQuantityPerUnit As Single = 0) As Integer
            ' StockCode("X1", "Leek", 3) inserts 'X1', 'Leek', 3, 0, NULL, 0, 3, 0, 0.
            ' Transplanted becomes 0, CustomerID is NULL when pCustomerID is 0, QuantityPerUnit is
            ' written in invariant culture, and DefaultUnitID is always 3.
            Dim id As Integer = Insert("PM_StockCode", "StockCodeID", "StockCode, Description, StockTypeID, Transplanted, CustomerID, QuantityPerUnit, DefaultUnitID, Hide, RecordStatus",
                                       "'" & pCode & "', '" & pDescription & "', " & pStockTypeID & ", " & If(blnTransplanted, 1, 0) & ", " &
                                       If(pCustomerID > 0, CStr(pCustomerID), "NULL") & ", " & pQuantityPerUnit.ToString(Globalization.CultureInfo.InvariantCulture) & ", 3, 0, 0")
            ' Every table that these helpers fill by StockCodeID is cleared before the stock code
            ' itself.
            cleanup.Add("DELETE FROM PM_DemandForecast WHERE StockCodeID = " & id)
            cleanup.Add("DELETE FROM PM_DemandSetup WHERE StockCodeID = " & id)
            cleanup.Add("DELETE FROM PM_DemandAllocatonField WHERE StockCodeID = " & id)
            cleanup.Add("DELETE FROM PM_MRPRequests WHERE StockCodeID = " & id)
            cleanup.Add("DELETE FROM PM_StockCode WHERE StockCodeID = " & id)
            Return id
        End Function

        Public Function Region(ByVal pName As String, Optional ByVal pHarvestLeadTime As Integer = 0, Optional ByVal pParentID As Integer = 0) As Integer
            ' With no parent the region is written as ParentRegionID NULL, level 1. With pParentID
            ' 12 it is written as 12, level 2.
            Dim id As Integer = Insert("PM_Region", "RegionID", "RegionName, ParentRegionID, RegionLevel, HarvestLeadTime, Hide, RecordStatus",
                                       "'" & pName & "', " & If(pParentID > 0, CStr(pParentID), "NULL") & ", " & If(pParentID > 0, 2, 1) & ", " & pHarvestLeadTime & ", 0, 0")
            ' Setup rows for the region go before the region row.
            cleanup.Add("DELETE FROM PM_DemandSetup WHERE RegionID = " & id)
            cleanup.Add("DELETE FROM PM_Region WHERE RegionID = " & id)
            Return id
        End Function

        ''' <summary>
        ''' A grower in pRegionID farming one CropWalker farm; returns the supplier and the farm.
        ''' </summary>
        Public Function Grower(ByVal pName As String, ByVal pRegionID As Integer, ByRef pFarmID As Integer, ByRef pFarmerID As Integer) As Integer
            ' The farmer is created first, then the farm under it, then the supplier linked to the
            ' farm. The farm and farmer IDs are returned ByRef for Field.
            pFarmerID = Insert("CW_Farmer", "PMFarmerID", "FarmerName", "'" & pName & "'")
            pFarmID = Insert("CW_Farm", "PMFarmID", "PMFarmerID, FarmName, RegionID", pFarmerID & ", '" & pName & " farm', " & pRegionID)
            Dim id As Integer = Insert("PM_Supplier", "SupplierID", "SupplierName, SupplierTypeID, RegionID, PMFarmID, Hide, RecordStatus",
                                       "'" & pName & "', 1, " & pRegionID & ", " & pFarmID & ", 0, 0")
            ' Deletes run in the reverse of creation order: supplier, then farm, then farmer.
            cleanup.Add("DELETE FROM PM_Supplier WHERE SupplierID = " & id)
            cleanup.Add("DELETE FROM CW_Farm WHERE PMFarmID = " & pFarmID)
            cleanup.Add("DELETE FROM CW_Farmer WHERE PMFarmerID = " & pFarmerID)
            Return id
        End Function

        ''' <summary>
        ''' A field of pArea hectares on the farm; returns its PMFieldGUID.
        ''' </summary>
        Public Function Field(ByVal pName As String, ByVal pFarmerID As Integer, ByVal pFarmID As Integer, ByVal pArea As Double, ByRef pFieldID As Integer) As String
            ' The GUID is made here so the caller can pass it to Allocation. The numeric field ID
            ' comes back ByRef for Cropping.
            Dim guid As String = System.Guid.NewGuid.ToString
            pFieldID = Insert("CW_Field", "PMFieldID", "PMFieldGUID, PMFarmerID, PMFarmID, FieldName, FieldArea",
                              "'" & guid & "', " & pFarmerID & ", " & pFarmID & ", '" & pName & "', " & Num(pArea))
            ' Croppings are cleared per field, because Cropping queues no cleanup of its own.
            cleanup.Add("DELETE FROM CW_FieldCropping WHERE PMFieldID = " & pFieldID)
            cleanup.Add("DELETE FROM CW_Field WHERE PMFieldID = " & pFieldID)
            Return guid
        End Function

        Public Sub Cropping(ByVal pFieldID As Integer, ByVal pDrill As Date, ByVal pHarvest As Date, ByVal pArea As Double)
            ' Every cropping gets a fresh GUID and the fixed variety 'Test'. Its row goes when the
            ' field's cleanup runs.
            Exec("INSERT INTO CW_FieldCropping (PMFieldCroppingGUID, PMFieldID, Variety, DrillDate, HarvestDate, Area) VALUES ('" &
                 System.Guid.NewGuid.ToString & "', " & pFieldID & ", 'Test', " & SystemFunctions.SQLDate(pDrill) & ", " &
                 SystemFunctions.SQLDate(pHarvest) & ", " & Num(pArea) & ")")
        End Sub

        Public Sub Demand(ByVal pCustomerID As Integer, ByVal pStockCodeID As Integer, ByVal pDate As Date, ByVal pQuantity As Double)
            ' No cleanup is queued here. These rows go with the customer's or the stock code's
            ' PM_DemandForecast delete.
            Exec("INSERT INTO PM_DemandForecast (CustomerID, StockCodeID, Quantity, DateRequired, RecordStatus) VALUES (" &
                 pCustomerID & ", " & pStockCodeID & ", " & Num(pQuantity) & ", " & SystemFunctions.SQLDate(pDate, True) & ", 0)")
        End Sub

        ''' <summary>
        ''' One harvest week of a region's setup for a stock code.
        ''' </summary>
        Public Sub Setup(ByVal pRegionID As Integer, ByVal pStockCodeID As Integer, ByVal pHarvestWeek As Integer, ByVal pCropDuration As Integer,
                         ByVal pDefaultYield As Double, Optional ByVal pWastePer As Double = 0, Optional ByVal pDrillWidth As Double = 0,
                         Optional ByVal pPlantDuration As Integer = 0, Optional ByVal pPlantDensity As Double = 0,
                         Optional ByVal pPlantLossPer As Double = 0, Optional ByVal pCountPerTray As Integer = 0)
            ' No cleanup is queued here. These rows go with the stock code's or the region's
            ' PM_DemandSetup delete. Decimal values pass through Num.
            Exec("INSERT INTO PM_DemandSetup (RegionID, StockCodeID, HarvestWeek, CropDuration, DefaultYield, WastePer, DrillWidth, " &
                 "PlantDuration, PlantDensity, PlantLossPer, CountPerTray) VALUES (" & pRegionID & ", " & pStockCodeID & ", " & pHarvestWeek & ", " &
                 pCropDuration & ", " & Num(pDefaultYield) & ", " & Num(pWastePer) & ", " & Num(pDrillWidth) & ", " & pPlantDuration & ", " &
                 Num(pPlantDensity) & ", " & Num(pPlantLossPer) & ", " & pCountPerTray & ")")
        End Sub

        ''' <summary>
        ''' Demand already allocated to a field (as frmFieldAllocation saves it).
        ''' </summary>
        Public Sub Allocation(ByVal pFieldGUID As String, ByVal pStockCodeID As Integer, ByVal pArea As Double, ByVal pDrill As Date, ByVal pHarvest As Date)
            ' VarietyID is given the stock code ID, and PlantDate and DrillDate both take pDrill.
            ' These rows go with the stock code's cleanup.
            Exec("INSERT INTO PM_DemandAllocatonField (PMFieldGUID, StockCodeID, VarietyID, TotalArea, PlantDate, DrillDate, HarvestDate, RecordStatus) VALUES ('" &
                 pFieldGUID & "', " & pStockCodeID & ", " & pStockCodeID & ", " & Num(pArea) & ", " & SystemFunctions.SQLDate(pDrill) & ", " &
                 SystemFunctions.SQLDate(pDrill) & ", " & SystemFunctions.SQLDate(pHarvest) & ", 0)")
        End Sub

        ''' <summary>
        ''' The Monday that starts ISO week pWeek of pYear (week 1 holds 4 January).
        ''' </summary>
        Public Shared Function WeekMonday(ByVal pWeek As Integer, ByVal pYear As Integer) As Date
            ' The start comes from the week holding 4 January, plus 7 days for each later week.
            ' Week 1 adds 0 days and week 3 adds 14.
            Return DemandScreens.Monday(New Date(pYear, 1, 4)).AddDays((pWeek - 1) * 7)
        End Function

        Private Shared Function Num(ByVal v As Double) As String
            ' Invariant culture always writes a decimal point. 2.5 becomes "2.5" rather than
            ' "2,5", which SQL would read as two values.
            Return v.ToString(Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Insert(ByVal pTable As String, ByVal pIDField As String, ByVal pColumns As String, ByVal pValues As String) As Integer
            ' Returns the new row's key from pIDField, which the helpers then use in their cleanup
            ' statements.
            Return DemandScreens.Insert(pTable, pIDField, pColumns, pValues)
        End Function

        Private Shared Sub Exec(ByVal pSQL As String)
            DemandScreens.Exec(pSQL)
        End Sub

        ''' <summary>
        ''' Queued deletes run in the order they were added. A failing delete is swallowed, so the
        ''' rest still run.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            For Each s As String In cleanup
                Try
                    DemandScreens.Exec(s)
                Catch
                End Try
            Next
            ' The per-user temp tables are cleared for gUserID with no Try, so a failure here is
            ' raised to the caller.
            For Each t As String In {"TEMP_Selected", "TEMP_SelectedNodes", "TEMP_WeekNos", "TEMP_DemandGC", "TEMP_SupplierDemandGC"}
                DemandScreens.Exec("DELETE FROM " & t & " WHERE UserID = " & UserGlobals.gUserID)
            Next
        End Sub

    End Class

End Namespace

Public Enum eBarcodeEngine
    Standard = 1
    Homegrown = 2
End Enum

Public Enum eBarcodeType
    Unknown = 0
    Field = 1
    Intake = 2
    Production = 3
    CustomerReturn = 4
    Consignment = 5
End Enum

''' <summary>
''' Values have gaps and are not in order (OpeningBalance is 20, Customer is 102), so refer to
''' members by name.
''' </summary>
Public Enum eMovementSource
    GoodsIntake = 1
    ToGrading = 2
    FromGrading = 3
    ToProduction = 4
    FromProduction = 5
    StockTransferOut = 6
    StockTransferIn = 7
    Rejects = 8
    StockCombined = 9
    StockAdjustment = 10
    StockClosed = 11
    Dispatched = 12
    OpeningBalance = 20

    ReturnProduction = 14
    ReturnCustomer = 16

    SupplierConsignment = 101

    Supplier = 103
    Customer = 102
    HarvestCrew = 104

    ToSupplier = 112
    ToCustomer = 113
    ToHarvestCrew = 110
    
    ToProductionJob = 111

End Enum

''' <summary>
''' Values 0 to 4 match eBarcodeType, but 5 is SplitPallet here and Consignment there.
''' </summary>
Public Enum eStockBatchSource
    Unknown = 0
    Field = 1
    Intake = 2
    Production = 3
    CustomerReturn = 4
    SplitPallet = 5
    CombinedPallet = 6
End Enum

Public Enum eQAType As Integer
    ArrivalQA = 1
End Enum

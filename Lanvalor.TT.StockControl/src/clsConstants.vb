Public Enum eBarcodeEngine
    Standard = 1
    Homegrown = 2
    AppliedPrecision = 3
    ' Lanvalor.TT.QualityControl's frmRejectCheck scans with Regular, which reads barcodes as Standard does.
    Regular = Standard
End Enum

Public Enum eBarcodeType
    Unknown = 0
    Field = 1
    Intake = 2
    Production = 3
    CustomerReturn = 4
    Consignment = 5
    PalletOrFieldCode = 6
    BatchFieldOrConsignment = 7
    StockFieldCode = 8
    StockBatch = 9
    GoodsIntakeEntry = 10
    ProcessOutputEntry = 11
    SalesReturn = 12

    ' Names the other modules use for the same lookups: a scanned product or arrival QA label is
    ' a stock batch barcode, a job or waste output is a production output, and REF is a customer
    ' return.
    Product = StockBatch
    ArrivalQA = StockBatch
    LOGIZTIKO_JOB = ProcessOutputEntry
    TextOnly = ProcessOutputEntry
    REF = SalesReturn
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

    ' Names that clsStockItem.AddMovement and the other modules use for the sources above: each
    ' reads the record its source names (intake, job input/output, dispatch item, QA action,
    ' sales return).
    GoodIntake = GoodsIntake
    JobInput = ToProduction
    JobOutput = FromProduction
    Production = FromProduction
    PR = FromProduction
    JobOutputRetrieval = Dispatched
    DispatchItem = Dispatched
    StockQAApplication = Rejects
    ArrivalQA = Rejects
    QAAction = Rejects
    QA_Failure = Rejects
    RejectWeights = Rejects
    SalesReturnItem = ReturnCustomer
    CustomerReturn = ReturnCustomer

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
    BATCH_CONVERTED = 7
    ScanIn = 8
    VehicleStock = 9
End Enum

Public Enum eQAType As Integer
    ArrivalQA = 1
End Enum

''' <summary>
''' APP_StockType IDs: 1 raw, 2 inspected and 3 final produce (the batch's primary item), 10 pack
''' and 11 pallet.
''' </summary>
Public Enum eStockType
    stType1_Item = 1
    stType1A_Variety = 2
    stType2_Item = 3
    stTypePack = 10
    stTypePallet = 11

    SecondaryPack = stTypePack
    Pallets = stTypePallet
End Enum

''' <summary>
''' APP_QAStatus IDs, kept in PM_StockBatch.QAStatus. Integer constants rather than an enum: clsColumnList writes an
''' enum value by its name.
''' </summary>
Public NotInheritable Class eQAStatus
    Public Const Quarantine As Integer = 1
    Public Const QuarantineOnHold As Integer = 2
    Public Const Checked As Integer = 3
End Class

''' <summary>
''' A stock code's default QA status (VW_StockCode.QAStatusID, an APP_QAStatus ID).
''' </summary>
Public NotInheritable Class eStockStatus
    Public Const statAutoAccept As Integer = 4
End Class

Public NotInheritable Class eRecordStatus
    Public Const Deleted As Integer = 201
End Class

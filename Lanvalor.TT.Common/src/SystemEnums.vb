''' <summary>
''' Severity passed to clsErrorLog.WriteToErrLog. The log only tells Low, Medium and High apart
''' (Low pops up when the ErrorLevel setting is High, Medium when it is Medium or above, High
''' always), so every other name the T&amp;T screens use stands for one of these three.
''' </summary>
Public Enum eErrorLevel
    Low = 1
    Medium = 2
    High = 3

    ' Names the callers use for Low: minor or informational.
    Minor = Low
    MinorError = Low
    clsMinorError = Low
    LowestLevel = Low
    LowPriority = Low
    Information = Low
    Debug = Low

    ' Names the callers use for Medium: an ordinary error.
    Med = Medium
    errMedium = Medium
    MediumLevelError = Medium
    Normal = Medium
    [Default] = Medium
    StandardError = Medium
    Warning = Medium
    Warnings = Medium
    Exclamation = Medium
    clsError = Medium
    [Error] = Medium
    Err = Medium
    ErrorMessage = Medium
    ErrMessage = Medium
    errorMsg = Medium
    ErrorLevel_Error = Medium
    Exception = Medium
    ExceptionError = Medium
    NonFatalError = Medium
    SqlExceptn = Medium
    err_SQL = Medium
    SQLErrors = Medium
    SQL_ERROR = Medium
    err_Application = Medium
    ApplicationError = Medium
    UserError = Medium
    SystemError = Medium
    System = Medium

    ' Names the callers use for High: serious, always shown.
    HighPriority = High
    HighLevelError = High
    HighestLevel = High
    VeryHigh = High
    errHigh = High
    Major = High
    Serious = High
    Severe = High
    SevereError = High
    Critical = High
    CriticalError = High
    clsCriticalError = High
    err_Critical = High
    Fatal = High
    FatalError = High
    FATAL_ERROR = High
End Enum

''' <summary>
''' Licensed modules. PMModule.New maps the decrypted APP_Settings ModuleName onto the first
''' fifteen; the other names are the ones the screens check, each standing for the licence that
''' holds the screens it gates.
''' </summary>
Public Enum eModule
    Unknown = 0
    Shell = 1
    Demand = 2
    DMS = 3
    Supply = 4
    Procurement = 5
    GoodsIntake = 6
    QualityControl = 7
    SalesOrders = 8
    Dispatch = 9
    StockControl = 10
    FDS = 11
    Production = 12
    Complaints = 13
    DNS = 14

    ' The product licence itself (frmMain): the shell row.
    PMModule = Shell
    ' Quality checks and QA tabs.
    QualityAssurance = QualityControl
    QualityAssessment = QualityControl
    QA = QualityControl
    ArrivalQA = QualityControl
    ' Production in/out tabs.
    ProductionMgt = Production
    Produce_Manager = Production
    ' Stock adjustments and allocation of stock to orders.
    Stock_Control = StockControl
    StockAdjustments = StockControl
    Cold_Store = StockControl
    Stock_Control_Replenishment = StockControl
    ' Dispatch tab of the barcode trace.
    Stock_Control_Fulfilment = Dispatch
    ' Harvest allocation, field details and field history tabs.
    Harvesting = Procurement
    HarvestAllocation = Procurement
    Allocation = Procurement
    Extended_Trace = Procurement
    ' CropWalker data (VW_CW_* views) that the DMS module brings.
    CropWatch = DMS
    CommunityWorker = DMS
    ChemicalWarehouse = DMS
    AdvancedDyeing = DMS
End Enum

''' <summary>
''' Stored in AppSettings.xml as its number, so 0 (an unset value) matches neither mode.
''' </summary>
Public Enum eAuthenticationMode
    SQLAuth = 1
    WindowsAuth = 2
End Enum

''' <summary>
''' Which permission rows LoadFormPermissions reads: menu items (types 11 to 13) or kiosks (21 to
''' 23). T&amp;T Office screens are menu items.
''' </summary>
Public Enum eApplication
    ttMAIN = 1
    ttKioskAdmin = 2
    PMOffice = ttMAIN
End Enum

''' <summary>
''' PM_UserPermissions.PermissionType. 0 and 1 are toolbar buttons and menu items; HasPermission
''' knows 11 to 13 (add, edit, delete) and their kiosk forms 21 to 23, so each name a screen checks
''' stands for one of those.
''' </summary>
Public Enum ePermissionType
    Button = 0
    Menu = 1
    Add = 11
    Edit = 12
    Delete = 13

    ' Adding a record.
    AllowAdd = Add
    canScreenAdd = Add
    intadd = Add
    AddProductionHead = Add
    ProductionOutput = Add
    WasteEntry = Add
    CombinePallets_New = Add
    ' Changing a record.
    AllowEdit = Edit
    Modify = Edit
    Write = Edit
    Production = Edit
    StockAdjust = Edit
    ChangeStockCodes = Edit
    Move = Edit
    CombinePallets_Update = Edit
    SciencePrecisionWeighReprint = Edit
    ' Deleting a record.
    AllowDelete = Delete
    canScreenDelete = Delete
    intdelete = Delete
    AllowDelete_Production = Delete
    WDDispatchDelete = Delete
    DeleteWaste = Delete
End Enum

''' <summary>
''' Decimal places for LocalizationFunctions.NumberFormat; Regular (-1) takes the culture's.
''' </summary>
Public Enum eNumerFormas
    Regular = -1
End Enum

''' <summary>
''' Caption numbers for ReadCaption; Default is the blank first entry of a list.
''' </summary>
Public Enum eCaptionList
    [Default] = 23
End Enum

''' <summary>
''' Caption numbers (C_nnnn in Captions.resx) for ReadCaption, used for grid headings.
''' </summary>
Public Enum eCaptions
    Available = 89
    Attribute = 90
    Forecast = 91
    Totals = 98
    ETA = 99
    Change = 100
    GrandTotal = 105
    Pallets = 106
    Total = 160
End Enum

''' <summary>
''' Caption numbers for the entries of the print option lists.
''' </summary>
Public Enum ePrintOptionsCaptions
    All = 31
End Enum

''' <summary>
''' Decimal places for LocalizationFunctions.NumberFormat.
''' </summary>
Public Enum eDecimals
    NoDecimals = 0
    OneDecimal = 1
End Enum

''' <summary>
''' Decimal places for LocalizationFunctions.NumberFormat: quantities are whole, weights have two.
''' </summary>
Public Enum eWeightDecimals
    Quantity = 0
    Weight = 2
End Enum

''' <summary>
''' The same places as eWeightDecimals, under the names other screens use.
''' </summary>
Public Enum DecimalsEnum
    eQuantity = eWeightDecimals.Quantity
    eWeight = eWeightDecimals.Weight
End Enum

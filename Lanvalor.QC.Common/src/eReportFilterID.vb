''' <summary>
''' Numeric IDs of report filter kinds, 1 to 24, with Unspecified as 0, so an unset variable reads
''' as Unspecified. Product, eSupplier and SupplierCode are aliases that equal StockCode or
''' Supplier, so any test on the value treats each alias and its target as the same case.
''' </summary>
Public Enum eReportFilterID

    Unspecified = 0
    Supplier = 1
    StockCode = 2
    StockCodeArea = 3
    StockCodeGroup = 4
    StockCodeSubGroup = 5
    Location = 6
    NationalBuyer = 7
    StateBuyer = 8
    HarvestCrew = 9
    Region = 10
    User = 11
    Customer = 12
    BusinessUnit = 13
    BusinessGroup = 14
    StockCodeSegment = 15
    ProductTechnologist = 16
    PrimarySupplier = 17
    SupplierSite = 18
    CorrectiveActionStatus = 19
    PO = 20
    Barcode = 21
    DepotDate = 22
    Delivery = 23
    AssessmentType = 24
    ' Names the callers use for the filters above.
    Product = StockCode
    eSupplier = Supplier
    SupplierCode = Supplier

End Enum

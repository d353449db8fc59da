''' <summary>
''' Kinds of report filter; Unspecified is -1, so an unset variable holds 0, which is Response.
''' </summary>
Public Enum ReportFilterType

    Unspecified = -1
    Response = 0
    StockCode = 1
    Assessment = 2
    CorrectiveAction = 3

End Enum

''' <summary>
''' Three severities, Low = 1 up to High = 3; every other name is an alias sharing one of those
''' values, so a comparison cannot tell, for example, Warning from Medium or Developer from Low.
''' </summary>
Public Enum eErrorLevel

    Low = 1
    Medium = 2
    High = 3
    ' Names the callers use for the levels above.
    Info = Low
    Information = Low
    Moderate = Medium
    Med = Medium
    Warning = Medium
    elWarning = Medium
    [Error] = High
    ErrorMessage = High
    ErrorMsg = High
    elError = High
    Severe = High
    Critical = High
    CriticalError = High
    Fatal = High
    FatalError = High
    [Stop] = High
    Developer = Low

End Enum

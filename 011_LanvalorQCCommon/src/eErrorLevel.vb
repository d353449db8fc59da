''' <summary>
''' Values start at 1, so 0 is not a defined level.
''' </summary>
Public Enum eErrorLevel

    Low = 1
    Medium = 2
    High = 3

End Enum

Namespace Enumerators
'Do Not Alter those that exist in the database - although text can be modified

Public Enum DataType

    ''' <summary>
    ''' Values start at 1, so 0 is not a defined data type.
    ''' </summary>
    ShortText = 1
    YesNo = 2
    DateOnly = 3
    DateTime = 4
    TimeOnly = 5
    LongText = 6
    NumericInteger = 7
    NumericDecimal = 8
    SystemLookup = 9
    CustomLookup = 10
    Image = 11
    SampleLookup = 12
End Enum

''' <summary>
''' Give a new member the next unused number rather than renumbering, per the note above.
''' </summary>
Public Enum SampleSummaryType

    Count = 1
    Minimum = 2
    Maximum = 3
    Average = 4
    Total = 5
    CountOfRed = 6
    PercentRed = 7
    AverageIgnoreMinMax = 8
    PercentAmber = 9
    CountOfAmber = 10
    AverageScore = 11

End Enum
End Namespace

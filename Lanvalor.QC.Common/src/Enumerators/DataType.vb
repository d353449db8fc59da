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
    ' The source ID column of a lookup, as in the HelpersAndExtensions DataType.
    SourceId = 0
    ' Names the callers use for the types above.
    Text = SystemLookup
    [String] = ShortText
    TextBox = ShortText
    tiString = ShortText
    FreeText = LongText
    YesNoList = YesNo
    ValueList = YesNo
    [Boolean] = YesNo
    CheckBox = YesNo
    dtBoolean = YesNo
    tiBoolean = YesNo
    [Date] = DateOnly
    Date_ = DateOnly
    Calendar = DateOnly
    dtDate = DateOnly
    tiDate = DateOnly
    dtDateTime = DateTime
    tiDateTime = DateTime
    Time = TimeOnly
    dtTime = TimeOnly
    tiTime = TimeOnly
    Numeric = NumericInteger
    Number = NumericInteger
    IntegerNumeric = NumericInteger
    [Integer] = NumericInteger
    IntegerNum = NumericInteger
    NumericInt = NumericInteger
    NumericWhole = NumericInteger
    NumericUpDown = NumericInteger
    SpinEditor = NumericInteger
    dtNumeric = NumericInteger
    tiInteger = NumericInteger
    LookupInteger = NumericInteger
    DecimalNumeric = NumericDecimal
    [Decimal] = NumericDecimal
    DecimalNum = NumericDecimal
    Currency = NumericDecimal
    Money = NumericDecimal
    Percentage = NumericDecimal
    NumericDecimalUpDown = NumericDecimal
    dtDecimal = NumericDecimal
    tiDecimal = NumericDecimal
    LookupString = NumericDecimal
    SimpleLookup = SystemLookup
    QuickList = SystemLookup
    Lookup = SystemLookup
    DropDown_Dynamic = SystemLookup
    SystemList_Combo = SystemLookup
    tiLookup = SystemLookup
    LookupListInteger = SystemLookup
    List = CustomLookup
    MultiList = CustomLookup
    Combo = CustomLookup
    DropDown = CustomLookup
    DropDown_Static = CustomLookup
    UserList_Combo = CustomLookup
    dtList = CustomLookup
    dtMultiList = CustomLookup
    tiCustomLookup = CustomLookup
    LookupListString = CustomLookup
    SampleSummaryLookup = SampleLookup
    None = SourceId
    Unknown_Blank = SourceId
    ' Types no question stores: they never match a stored DataTypeID.
    CurrentDate = 100
    MultiForm = 105
    Supplier = SystemLookup        ' the supplier look-up (DataLookupID 1) of a check's header is a system look-up
    TaskResponse = 107
    sel = 108
    tiHeading = 109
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

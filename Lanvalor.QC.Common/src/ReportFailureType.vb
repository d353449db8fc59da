''' <summary>
''' Report outcome codes; NoFailure is 0, so it is the enum's default value.
''' </summary>
Public Enum ReportFailureType
    NoFailure
    NoDataFromReport
    UnableToSend
    TooMuchData
    ErrorOccured
    TimeoutOccured
End Enum

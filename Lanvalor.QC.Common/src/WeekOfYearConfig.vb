''' <summary>
''' Holds one week-of-year setting as public fields, with an optional date range and an optional
''' record status.
''' </summary>
Public Class WeekOfYearConfig
    Public WeekOfYearConfigID As Integer
    Public FirstDayOfWeek As Integer
    Public FirstWeekOfYear As Integer
    Public DateFrom As Date?
    Public DateTo As Date?
    Public RecordStatus As Byte?
End Class

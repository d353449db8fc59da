''' <summary>
''' Adds filter state to IQCReport: settable filter content, a read-only filter spec, an applied
''' flag and a filter text.
''' </summary>
Public Interface IQCFilteredReport
    Inherits IQCReport

    Property ReportFilterContent() As clsReportFilterContent

    ReadOnly Property ReportFilterSpec() As clsReportFilterSpec

    Property IsFilterApplied As Boolean

    Property FilterText As String
End Interface

''' <summary>
''' Adds grouping to IQCReport: a list of group IDs, an ApplyGrouping call and a read-only applied
''' flag.
''' </summary>
Public Interface IQCGroupedReport
    Inherits IQCReport

    Property GroupByIDs As List(Of Integer)

    Sub ApplyGrouping()

    ReadOnly Property IsGroupingApplied As Boolean

End Interface

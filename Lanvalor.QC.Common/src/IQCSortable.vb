''' <summary>
''' Exposes a read-only flag saying whether sorting is possible and a settable sort-by ID.
''' </summary>
Public Interface IQCSortable

    ReadOnly Property IsSortable As Boolean

    Property SortByID As Integer

End Interface

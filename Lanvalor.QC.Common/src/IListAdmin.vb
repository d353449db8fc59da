''' <summary>
''' Contract for list maintenance: fetch a DataTable with an optional filter, save changed rows, or
''' delete one item by ID.
''' </summary>
Public Interface IListAdmin
    Function GetList(Optional ByVal filter As Object = Nothing) As DataTable
    Function SaveList(ByVal dtAddedOrModifiedItems As DataTable) As Boolean
    Function DeleteListItem(ByVal listItemID As Integer) As Boolean
End Interface

''' <summary>
''' Adds a settable user ID to the IQCReport contract.
''' </summary>
Public Interface IQCUserSpecificReport
    Inherits IQCReport

    Property UserID() As Integer

End Interface

''' <summary>
''' Adds a settable ID of a single assessment type to the IQCReport contract.
''' </summary>
Public Interface IQCSingleAssessmentTypeReport
    Inherits IQCReport

    Property AssessmentTypeID() As Integer

End Interface

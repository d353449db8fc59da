''' <summary>
''' Adds a DateFrom and DateTo pair of DateTime bounds to the IQCReport contract.
''' </summary>
Public Interface IQCDateRangeReport
    Inherits IQCReport

    Property DateFrom As DateTime
    Property DateTo As DateTime

End Interface

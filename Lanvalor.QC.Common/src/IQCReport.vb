' Base report contract over a C1Report: initialise it, view it from a form, or export it to PDF or
' an Excel stream.
Imports C1.C1Report

Public Interface IQCReport

    Sub InitialiseReport()

    Sub ViewReport(ByVal pSourceForm As Form)

    Function ExportToPDF(ByVal strFile As Object) As Boolean

    Function GetReport() As C1Report

    Function ExportToExcel(stream As IO.Stream) As Boolean

    Property OutputInfo As ReportOutputInfo

End Interface

Imports Lanvalor.QC.Common

''' <summary>
''' Flamingo's trace report: the checks carried out on the stock of one AWB (the supplier
''' reference), for one supplier or, with SupplierID 0 (the "All" item), for every supplier on
''' that AWB. The layout is FlamingoReports.xml, embedded in this assembly.
''' </summary>
Public Class clsTraceReport
    Inherits QCReport

    Public Property SupplierID As Integer
    Public Property SupplierRef As String

    Protected Overrides Sub InitialiseReport()
        Try
            Rpt.LoadReportXmlFile("Lanvalor.QC.Cust.Flamingo.dll", "FlamingoReports.xml")

            Rpt.ReportDataTable = SystemGlobals.myDb.ExecuteQuery("CUST_FH_RPT_TraceReport", New With {.UserID = UserID, .SupplierID = SupplierID, .SupplierRef = SupplierRef}, 300)
            Rpt.ReportName = "TraceReport"
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTraceReport InitialiseReport", eErrorLevel.High, "", False, 0)
        End Try
    End Sub

End Class

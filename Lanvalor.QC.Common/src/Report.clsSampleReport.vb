' Builds the sample report. RPT_SampleReport_FillResponses runs for the user, AssessmentID and
' date range. RPT_SampleReport is then read with the dates, the user and the first assessment type
' ID of the filter, and its result is bound to the report layout. Errors are logged and rethrown.
Imports RentaRio.Lanvalor.QC.Reporting
Imports RentaRio.Lanvalor.QC.Infrastructure
Imports System.Data.SqlClient

Public Class clsSampleReport
  Inherits QCReport

  Public AssessmentID As Integer

  Protected Overrides Sub InitialiseReport()
    Try

      Dim cmd As New SqlCommand
      With cmd
        .Connection = myDb.cnn
        .CommandType = CommandType.StoredProcedure
        .CommandText = "RPT_SampleReport_FillResponses"
      End With
      With cmd.Parameters
        .AddWithValue("@UserID", UserID)
        .AddWithValue("@AssessmentID", AssessmentID)
        .AddWithValue("@DateFrom", DateFrom)
        .AddWithValue("@DateTo", EndOfDate(DateTo))
      End With
      cmd.ExecuteNonQuery()

      cmd = New SqlCommand
      With cmd
        .Connection = myDb.cnn
        .CommandType = CommandType.StoredProcedure
        .CommandText = "RPT_SampleReport"
      End With
      With cmd.Parameters
        .AddWithValue("@DateFrom", DateFrom)
        .AddWithValue("@DateTo", EndOfDate(DateTo))
        .AddWithValue("@UserID", UserID)
        ' Only the first filtered assessment type is passed; an empty list throws, which is logged
        ' and rethrown.
        .AddWithValue("@AssessmentTypeID", ReportFilterContent.AssessmentTypeIDs(0))
      End With

      Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

      Rpt.ReportDataTable = OpenDataTable(cmd)
      Rpt.ReportName = "SampleReport"

    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsSampleReport InitialiseReport", eErrorLevel.High)
      Throw
    End Try
  End Sub

End Class

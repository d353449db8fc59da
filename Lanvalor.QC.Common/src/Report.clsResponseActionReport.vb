' Builds the response action report for one assessment type. RPT_ResponseAction_FillSelected runs
' first with the date range, user and optional filter flag. Then the main procedure, whose name
' may come from configuration, is read into a table. That table gains a FilterText column and is
' bound to the report layout. PDF export wraps the base export with a temporary DisplayVoidChecks
' user setting.
Imports RentaRio.Lanvalor.QC.Reporting
Imports RentaRio.Lanvalor.QC.Infrastructure
Imports C1.C1Report
Imports System.Data.SqlClient

Public Class clsResponseActionReport
  Inherits QCReport
  Implements IQCSingleAssessmentTypeReport

  Public Property AssessmentTypeID As Integer Implements IQCSingleAssessmentTypeReport.AssessmentTypeID

  ''' <summary>
  ''' DisplayVoidChecks is stored as True in TEMP_UserSetting for this user around the base export,
  ''' then set back to Nothing.
  ''' </summary>
  Public Overrides Function ExportToPDF(ByVal file As Object) As Boolean
    Try
      Dim tmp As New clsTempData(UserID) With {.TempTable = "TEMP_UserSetting"}
      tmp.AddTempUserSetting("DisplayVoidChecks", True)
      Dim ret = MyBase.ExportToPDF(file)
      tmp.AddTempUserSetting("DisplayVoidChecks", Nothing)
      Return ret
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponseActionReport ExportToPDF", eErrorLevel.High)
      Return False
    End Try
  End Function

  Protected Overrides Sub InitialiseReport()
    Try

      Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

      Dim cmdSelected As New SqlCommand With {.Connection = myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "RPT_ResponseAction_FillSelected"}
      With cmdSelected.Parameters
        .AddWithValue("@AssessmentTypeID", AssessmentTypeID)
        .AddWithValue("@DateFrom", DateFrom)
        .AddWithValue("@DateTo", EndOfDate(DateTo))
        .AddWithValue("@UserID", UserID)
        ' When no filter is applied, @FilterApplied is left off the command altogether.
        If IsFilterApplied Then .AddWithValue("@FilterApplied", 1)
      End With
      cmdSelected.ExecuteNonQuery()
      cmdSelected = Nothing

      Dim oConfig As New clsConfig
      Dim sCmd As String
      sCmd = oConfig.GetSetting(clsConfig.eOptionID.QCActionReportCommand)

      Dim cmd As New SqlCommand
      With cmd
        .Connection = myDb.cnn
        .CommandType = CommandType.StoredProcedure
        ' A configured value of "0" selects RPT_ResponseAction; any other value is used as the
        ' procedure name and must accept the four parameters added below.
        If sCmd <> "0" Then
          .CommandText = sCmd
        Else
          .CommandText = "RPT_ResponseAction"
        End If

        .Parameters.AddWithValue("@DateFrom", DateFrom)
        .Parameters.AddWithValue("@DateTo", EndOfDate(DateTo))
        .Parameters.AddWithValue("@UserID", UserID)
        .Parameters.AddWithValue("@AssessmentTypeID", AssessmentTypeID)
      End With

      Dim dt As DataTable = OpenDataTable(cmd)
      ' Through DefaultValue, every row carries the filter text when a filter is applied and an
      ' empty string otherwise.
      dt.Columns.Add(New DataColumn With {.ColumnName = "FilterText", .DataType = GetType(String), .DefaultValue = IIf(IsFilterApplied, FilterText, String.Empty)})
      Rpt.ReportDataTable = dt
      Rpt.ReportName = "ResponseActionReport"

    Catch ex As Exception
      ' The exception is logged and then rethrown to the caller.
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponseActionReport InitialiseReport", eErrorLevel.High)
      Throw
    End Try
  End Sub

End Class

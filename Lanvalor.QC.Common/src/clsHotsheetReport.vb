''' <summary>
''' Report over the RPT_Hotsheet stored procedure. SetupDataTables builds the command from the
''' hotsheet date moved to end of day, the user and the filter flag, and stores its rows as the
''' "Main" table. InitialiseReport then loads the Hotsheet.xml layout and binds it to that table.
''' The filter spec reuses the base spec but asks for stock-code filters.
''' </summary>
Public Class clsHotsheetReport
  Inherits QCReport

  Public HotsheetDate As Date

  Sub New()
  End Sub

  Public Overrides ReadOnly Property ReportFilterSpec As clsReportFilterSpec
    Get
      Dim spec As clsReportFilterSpec = MyBase.ReportFilterSpec
      spec.ReturnFilterType = ReportFilterType.StockCode
      Return spec
    End Get
  End Property

  Protected Overrides Sub SetupDataTables()
    Dim cmd As SqlClient.SqlCommand

    MyBase.SetupDataTables()

    cmd = New SqlClient.SqlCommand
    With cmd
      .Connection = SystemGlobals.myDb.cnn
      .CommandType = CommandType.StoredProcedure
      .CommandText = "RPT_Hotsheet"
    End With
    With cmd
      .Parameters.AddWithValue("@HotsheetDate", EndOfDate(HotsheetDate))
      .Parameters.AddWithValue("@UserID", UserID)
      .Parameters.AddWithValue("@IsFilterApplied", IsFilterApplied)
    End With
    SetReportData(cmd, "Main")

  End Sub

  Protected Overrides Sub InitialiseReport()
    Try
      Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "Hotsheet.xml")
      Rpt.ReportDataTable = GetReportData("Main")
      Rpt.ReportName = "HotsheetReport"
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsHotsheetReport InitialiseReport", eErrorLevel.High, "", False, 0)
    End Try
  End Sub

End Class

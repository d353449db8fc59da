' Builds the shelf life analysis report from four procedures. The fill procedure runs first. The
' summary procedure gives the main report row, whose AvgWeightLoss is recalculated. The graph
' procedure drives a stacked column chart of green, amber and red days that is placed into
' fldChart. The rejection procedure feeds a subreport. Grouping is switched on in the constructor.
Imports RentaRio.Lanvalor.QC.Reporting
Imports RentaRio.Lanvalor.QC.Infrastructure
Imports C1.C1Report
Imports System.Drawing.Imaging
Imports System.Data.SqlClient
Imports Infragistics.UltraChart.Data
Imports Infragistics.UltraChart.Shared.Styles
Imports Infragistics.UltraChart.Shared

Public Class clsShelfLifeAnalysis
  Inherits QCReport

  ''' <summary>
  ''' Created and formatted on the first InitialiseReport, then reused by later calls on the same
  ''' instance.
  ''' </summary>
  Private _chartShelfLife As Infragistics.Win.UltraWinChart.UltraChart

  Public Sub New()
    IsGroupingRequired = True
  End Sub

  Public Property StockCodeId As Integer
  Public Property AssessmentSubTypeId As Integer
  Public Property QuestionId As Integer
  ''' <summary>
  ''' Reads the first GroupByIDs entry, or 0 when the list is empty; setting it replaces the list
  ''' with that single value.
  ''' </summary>
  Public Property GroupDetailBy As Integer
    Get
      Return Me.GroupByIDs.FirstOrDefault
    End Get
    Set(value As Integer)
      Me.GroupByIDs = New List(Of Integer) From {value}
    End Set
  End Property
  Private _IsGroupingRequired As Boolean
  Public Overrides Property IsGroupingRequired As Boolean
    Get
      Return _IsGroupingRequired
    End Get
    Set(value As Boolean)
      _IsGroupingRequired = value
    End Set
  End Property

  Protected Overrides Sub InitialiseReport()
    Try

      Dim cmd = New SqlCommand
      With cmd
        .Connection = myDb.cnn
        .CommandType = CommandType.StoredProcedure
        .CommandText = "RPT_ShelfLifeAnalysis_FillSelected"
        .Parameters.AddWithValue("@UserID", UserID)
        .Parameters.AddWithValue("@DateFrom", DateFrom)
        .Parameters.AddWithValue("@DateTo", EndOfDate(DateTo))
        .Parameters.AddWithValue("@StockCodeID", StockCodeId)
        .Parameters.AddWithValue("@AssessmentSubTypeID", AssessmentSubTypeId)
        If IsFilterApplied Then .Parameters.AddWithValue("@FilterApplied", 1)
        .ExecuteNonQuery()
      End With
      cmd = Nothing


      cmd = New SqlCommand
      With cmd
        .Connection = myDb.cnn
        .CommandType = CommandType.StoredProcedure
        .CommandText = "RPT_ShelfLifeAnalysis_Summary"
        .Parameters.AddWithValue("@UserID", UserID)
        .Parameters.AddWithValue("@DateFrom", DateFrom)
        .Parameters.AddWithValue("@DateTo", EndOfDate(DateTo))
        .Parameters.AddWithValue("@StockCodeID", StockCodeId)
        .Parameters.AddWithValue("@AssessmentSubTypeID", AssessmentSubTypeId)
        .Parameters.AddWithValue("@QuestionID", QuestionId)
      End With

      Dim dt As DataTable = OpenDataTable(cmd)
      dt.Columns.Add(New DataColumn With {.ColumnName = "FilterText", .DataType = GetType(String), .DefaultValue = IIf(IsFilterApplied, FilterText, String.Empty)})
      ' For example, an AvgDUDateWeight of 12.5 and an AvgDepotDateWeight of 11.0 give 1.5.
      If dt.Rows.Count > 0 Then
        'needs an override for average wt loss as just adding the avg daily wt loss lowers the value
        With dt.Rows(0)
          .Item("AvgWeightLoss") = NullToZero(.Item("AvgDUDateWeight")) - NullToZero(.Item("AvgDepotDateWeight"))
        End With
      End If

      cmd = New SqlCommand
      With cmd
        .Connection = myDb.cnn
        .CommandType = CommandType.StoredProcedure
        .CommandText = "RPT_ShelfLifeAnalysis"
        .Parameters.AddWithValue("@UserID", UserID)
        .Parameters.AddWithValue("@QuestionID", QuestionId)
      End With

      If _chartShelfLife Is Nothing Then
        _chartShelfLife = New Infragistics.Win.UltraWinChart.UltraChart
        FormatWinChart(_chartShelfLife)
      End If

      Dim dtGraph As DataTable = OpenDataTable(cmd)
      ' With no graph rows, the chart's data source is cleared but it is still drawn into the
      ' report below.
      If dtGraph.Rows.Count = 0 Then
        _chartShelfLife.DataSource = Nothing
      Else
        ' maxday is the largest stacked total of any row, for example 10 + 4 + 2 = 16. It becomes
        ' the Y axis maximum, so the tallest column reaches the top.
        Dim maxday As Integer = 0
        For Each dr As DataRow In dtGraph.Rows
          Dim curday As Integer = dr("GreenDays") + dr("AmberDays") + dr("RedDays")
          If curday > maxday Then maxday = curday
        Next

        'Format chart
        FillChartFromTable(dtGraph, _chartShelfLife, ChartType.StackColumnChart, "GroupByText", "GreenDays;AmberDays;RedDays", 0)
        With _chartShelfLife
          .Axis.Y.RangeMax = maxday
          DirectCast(.ColumnChart, Infragistics.UltraChart.Resources.Appearance.ColumnChart3DAppearance).ColumnSpacing = 1
          .TitleLeft.Text = SystemGlobals.myResources.LookupResource("CAP_CheckDay")
          .Axis.X.Labels.SeriesLabels.Orientation = TextOrientation.Custom
          .Axis.X.Labels.SeriesLabels.OrientationAngle = 45
        End With

      End If

      Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

      Rpt.ReportDataTable = dt
      Rpt.ReportName = "ShelfLifeAnalysis"

      ' Reuses the same command and its @UserID and @QuestionID parameters, changing only the
      ' procedure name, to load the subreport's data.
      cmd.CommandText = "RPT_ShelfLifeAnalysis_Rejection"
      SetReportData(cmd, {"ShelfLifeAnalysis_SubRejection"})
      Rpt.SubReports.Add(NewSubReport("ShelfLifeAnalysis_SubRejection", ""))


      ' Once the layout is ready, the chart is sized to a fifteenth of fldChart's dimensions with
      ' a transparent border and rendered as a JPEG.
      If Rpt.InitialiseReport() Then
        Dim fld As Field = Rpt.Report.Fields("fldChart")
        _chartShelfLife.Border.Color = Color.Transparent
        _chartShelfLife.Width = fld.Width / 15
        _chartShelfLife.Height = fld.Height / 15
        fld.Picture = ImageViaStream(_chartShelfLife, ImageFormat.Jpeg)
      End If

    Catch ex As Exception
      ' The exception is logged and then rethrown to the caller.
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsShelfLifeAnalysis InitialiseReport", eErrorLevel.High)
      Throw
    End Try
  End Sub

End Class

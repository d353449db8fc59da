' Builds the question performance report. It copies the caller's SelectedQuestions into the user's
' temporary selection. It then runs RPT_QuestionPerformance_FillResponses and
' RPT_QuestionPerformance for the same UserID, sorts the result and binds it to the report layout.
' A stacked bar chart of red, amber and green counts per ReportOn item is drawn and placed into
' the report's fldChart field as a picture. The public helper functions build option and question
' lists for choosing the report settings; on failure they log the error and return the table as it
' stood.
Imports RentaRio.Lanvalor.QC.Reporting
Imports RentaRio.Lanvalor.QC.Infrastructure
Imports C1.C1Report
Imports System.Data.SqlClient
Imports DocumentFormat.OpenXml
Imports Infragistics.UltraChart.Data
Imports Infragistics.UltraChart.Shared.Styles
Imports Lanvalor.QC.Common.LocalizationFunctions

Public Class clsQuestionPerformanceReport
  Inherits QCReport

  Private _lookup As clsDataLookup
  ''' <summary>
  ''' Created on first use with the UserID current at that moment, so UserID must be set before any
  ''' helper function is called.
  ''' </summary>
  Private ReadOnly Property Lookup As clsDataLookup
    Get
      If _lookup Is Nothing Then _lookup = New clsDataLookup(UserID)
      Return _lookup
    End Get
  End Property

  Public Property SelectedQuestions As DataTable
  Public ByCheck As Boolean
  Public ReportOn As Integer
  Public GroupBy As Integer
  Public QAFlagIDs As String

  ''' <summary>
  ''' IDs 1 to 4 are the values InitialiseReport expects in ReportOn when it picks the chart's left
  ''' title; captions are translated only when TranslationFunction is set.
  ''' </summary>
  Public Function GetReportOnOptions() As DataTable
    Dim dt As New DataTable
    Try
      With dt
        .Columns.Add("ReportOnID", GetType(Integer))
        .Columns.Add("ReportOn", GetType(String))
        .Rows.Add(1, If(QCReport.TranslationFunction Is Nothing, "Question Group", String.Format("{0}", QCReport.TranslationFunction.Invoke("Question Group"))))
        .Rows.Add(2, If(QCReport.TranslationFunction Is Nothing, "Question Sub Group", String.Format("{0}", QCReport.TranslationFunction.Invoke("Question Sub Group"))))
        .Rows.Add(3, If(QCReport.TranslationFunction Is Nothing, "Question", String.Format("{0}", QCReport.TranslationFunction.Invoke("Question"))))
        .Rows.Add(4, If(QCReport.TranslationFunction Is Nothing, "Assessment Section", String.Format("{0}", QCReport.TranslationFunction.Invoke("Assessment Section"))))
      End With
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsQuestionPerformanceReport GetReportOnOptions", eErrorLevel.Medium)
    End Try
    Return dt
  End Function

  ''' <summary>
  ''' Filters by date range, the assessment type IDs as CSV, QAFlagIDs and the filter flag; an
  ''' exception is logged and an empty table is returned.
  ''' </summary>
  Public Function GetTop10Questions() As DataTable
    Dim dt As New DataTable
    Try
      dt = DataFunctions.OpenDataTable(Lookup.GetTop10QuestionsFilteredCommand(DateFrom, DateTo, ReportFilterContent.AssessmentTypeIDs.ToCSV, QAFlagIDs, ReportFilterContent.IsFilterApplied))
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsQuestionPerformanceReport GetTop10Questions", eErrorLevel.Medium)
    End Try
    Return dt
  End Function

  Public Function GetQuestions(reportNumber As Integer) As DataTable
    Dim dt As New DataTable
    Try
      dt = DataFunctions.OpenDataTable(Lookup.GetReportOnQuestionsCommand(ReportFilterContent.AssessmentTypeIDs.ToCSV, reportNumber))
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsQuestionPerformanceReport GetQuestions", eErrorLevel.Medium)
    End Try
    Return dt
  End Function

  Protected Overrides Sub InitialiseReport()
    Try

      ' The temporary selection is cleared and then refilled from the ID and Text of each selected
      ' row; if SelectedQuestions is Nothing, the exception falls to the outer Catch and no report
      ' is built.
      Dim tmp As New clsTempData(UserID)
      tmp.ClearTempSelected()
      For Each r In SelectedQuestions.Rows
        tmp.AddTempSelected(r("ID"), r("Text"))
      Next

      Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

      ' Runs before the main query on the shared connection, with the same UserID.
      Dim c = New SqlCommand With {.Connection = myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "RPT_QuestionPerformance_FillResponses"}
      With c.Parameters
        .AddWithValue("@UserID", UserID)
      End With
      c.ExecuteNonQuery()

      c = New SqlCommand With {.Connection = myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "RPT_QuestionPerformance"}
      With c.Parameters
        .AddWithValue("@UserID", UserID)
        .AddWithValue("@DateFrom", DateFrom)
        .AddWithValue("@DateTo", EndOfDate(DateTo))
        .AddWithValue("@ReportByCheck", ByCheck)
        .AddWithValue("@ReportOn", ReportOn)
        .AddWithValue("@GroupBy", GroupBy)
        .AddWithValue("@AssessmentTypeID_LIST", ReportFilterContent.AssessmentTypeIDs.ToCSV)
      End With

      ' Raises the timeout to at least 90 seconds but keeps any larger value, so the default of 30
      ' becomes 90.
      If c.CommandTimeout < 90 Then
        c.CommandTimeout = 90
      End If

      ' OpenDataTable hands back its failure through ex, so it is rethrown here to reach the outer
      ' Catch rather than binding a partial table.
      Dim ex As Exception = Nothing
      Dim data = DataFunctions.OpenDataTable(c, ex)
      If ex IsNot Nothing Then
        Throw ex
      End If
      ' Rows are ordered by group, then by the most red, amber and green counts; ToTable fixes
      ' that order in the table given to the report.
      data.DefaultView.Sort = "GroupBy ASC, RedQuestions DESC, AmberQuestions DESC, GreenQuestions DESC"

      Rpt.ReportDataTable = data.DefaultView.ToTable
      Rpt.ReportName = "QuestionPerformanceReport"

      Dim dtTopThree As New DataTable
      ' The translated captions become the column names of dtTopThree and the chart's series
      ' names, so the sort string brackets them because they contain spaces and parentheses.
      Dim r1 = If(QCReport.TranslationFunction Is Nothing, "Red (Count)", String.Format("{0}", QCReport.TranslationFunction.Invoke("Red (Count)")))
      Dim r2 = If(QCReport.TranslationFunction Is Nothing, "Amber (Count)", String.Format("{0}", QCReport.TranslationFunction.Invoke("Amber (Count)")))
      Dim r3 = If(QCReport.TranslationFunction Is Nothing, "Green (Count)", String.Format("{0}", QCReport.TranslationFunction.Invoke("Green (Count)")))

      Dim tmpTable As DataTable = Rpt.ReportDataTable
      With dtTopThree
        .Columns.Add("ReportOn", GetType(String))
        .Columns.Add(r1, GetType(Integer))
        .Columns.Add(r2, GetType(Integer))
        .Columns.Add(r3, GetType(Integer))
      End With

      If tmpTable Is Nothing Then
        Exit Sub
      End If

      For Each dr As DataRow In tmpTable.Rows
        dtTopThree.Rows.Add(dr("ReportOn"), dr("RedQuestions"), dr("AmberQuestions"), dr("GreenQuestions"))
      Next

      ' Sorts by red first, then amber, then green, so (A,5,1,0) and (B,5,3,0) come out B before
      ' A.
      dtTopThree.DefaultView.Sort = String.Format("[{0}] DESC, [{1}] DESC, [{2}] DESC", r1, r2, r3)
      Dim dtTable As DataTable = dtTopThree.DefaultView.ToTable

      Using win As New Infragistics.Win.UltraWinChart.UltraChart
      FormatWinChart(win)

      ' With no rows, Exit Sub leaves the Using block and disposes the chart, so
      ' Rpt.InitialiseReport is never called and fldChart gets no picture.
      If dtTopThree.Rows.Count = 0 Then
        win.DataSource = Nothing
        Exit Sub
      Else
        ' Series columns are passed as one semicolon-separated list, and the ReportOn column
        ' supplies the bar labels.
        FillChartFromTable(dtTable, win, ChartType.StackBarChart, "ReportOn", r1 + ";" + r2 + ";" + r3, 0)
        With win
          .TitleTop.Visible = True
          .TitleTop.Text = If(QCReport.TranslationFunction Is Nothing, "Question Performance", String.Format("{0}", QCReport.TranslationFunction.Invoke("Question Performance")))
          .TitleTop.Font = New Font("Arial", 30, FontStyle.Bold)
          .TitleTop.Extent = 70

          Dim fnt As New Font("Arial", 25, FontStyle.Bold)
          .TitleBottom.Visible = True
          .TitleBottom.Text = If(QCReport.TranslationFunction Is Nothing, "Count", String.Format("{0}", QCReport.TranslationFunction.Invoke("Count")))
          .TitleBottom.Font = fnt
          .TitleBottom.Extent = 70
          .TitleBottom.HorizontalAlign = StringAlignment.Center

          .TitleLeft.Visible = True
          .TitleLeft.Font = fnt
          .TitleLeft.Extent = 70

          ' A ReportOn value outside 1 to 4 leaves the left title without text.
          Select Case ReportOn
            Case 1
              .TitleLeft.Text = If(QCReport.TranslationFunction Is Nothing, "Question Group", String.Format("{0}", QCReport.TranslationFunction.Invoke("Question Group")))
            Case 2
              .TitleLeft.Text = If(QCReport.TranslationFunction Is Nothing, "Question Sub Group", String.Format("{0}", QCReport.TranslationFunction.Invoke("Question Sub Group")))
            Case 3
              .TitleLeft.Text = If(QCReport.TranslationFunction Is Nothing, "Question", String.Format("{0}", QCReport.TranslationFunction.Invoke("Question")))
            Case 4
              .TitleLeft.Text = If(QCReport.TranslationFunction Is Nothing, "Assessment Section", String.Format("{0}", QCReport.TranslationFunction.Invoke("Assessment Section")))
          End Select

          For x = 0 To dtTable.Columns.Count - 2

            For I = 0 To dtTable.Rows.Count - 1
              Dim total As Integer = dtTable.Rows(I).Item(1) + dtTable.Rows(I).Item(2) + dtTable.Rows(I).Item(3)
              ' The division yields a Double that is rounded into an Integer. For example, 2 of 3
              ' gives 66.67 and becomes 67, while 1 of 8 gives 12.5 and becomes 12 by banker's
              ' rounding. A zero total gives 0 instead of dividing by zero.
              Dim percent As Integer = If(total = 0, 0, (dtTable.Rows(I).Item(x + 1) / total) * 100)

              Dim cta As New Infragistics.UltraChart.Resources.Appearance.ChartTextAppearance
              cta.Row = I
              cta.Column = x
              cta.ItemFormatString = dtTable.Rows(I).Item(x + 1).ToString + " (" + percent.ToString + "%)"

              cta.Visible = True
              win.BarChart.ChartText.Add(cta)

              cta.ChartTextFont = New Font("Arial", 14)

            Next I
          Next x

          'format the legend
          .Legend.Visible = True
          ' This single font serves the legend, both axes' labels and the tooltips.
          Dim lgfont As New Font("Arial", 20)
          .Legend.Font = lgfont
          .Legend.SpanPercentage = 15
          .Legend.BorderThickness = 0

          ' format the X axis to display larger text
          .Axis.X.Labels.Font = lgfont
          .Axis.X.Labels.Orientation = TextOrientation.VerticalLeftFacing

          .Axis.Y.Labels.SeriesLabels.Font = lgfont
          .Axis.Y.Labels.SeriesLabels.Orientation = TextOrientation.VerticalLeftFacing
          .Axis.Y.Extent = 300

          ' Sets the spacing between the bars of the stacked bar chart.
          win.BarChart.BarSpacing = 1

          ' make tooltips use the large font
          .Tooltips.Font = lgfont

          win.BorderStyle = BorderStyle.FixedSingle

        End With
      End If

      ' The chart is only sized and rendered once the report layout has initialised. Its size is a
      ' fifth of fldChart's dimensions, and CanGrow is turned off so the field keeps its layout
      ' size.
      If Rpt.InitialiseReport() Then
        Dim fldChart As Field = Rpt.Report.Fields("fldChart")
        With win
          .Width = fldChart.Width / 5
          .Height = fldChart.Height / 5
        End With
        fldChart.CanGrow = False
        fldChart.Picture = ImageViaStream(win)
      End If
      ' Runs after the image is captured; the bottom and left titles share one font, as do the
      ' legend, axes and tooltips.
      win.TitleTop.Font.Dispose()
      win.TitleBottom.Font.Dispose()
      win.Legend.Font.Dispose()
      End Using

    Catch ex As Exception
      ' Errors are recorded in OutputInfo and logged here instead of being rethrown.
      OutputInfo.FillFrom(ex)
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsQuestionPerformanceReport InitialiseReport", eErrorLevel.High)
    End Try
  End Sub

End Class

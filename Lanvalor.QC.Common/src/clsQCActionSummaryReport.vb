''' <summary>
''' Builds the QC action summary report. InitialiseReport first runs a fill procedure for the user
''' and filters, then reads the summary rows. It turns them into a table with one row per group and
''' one column per named action, and renders that table as a bar chart set as the picture of the
''' report's fldChart field. The Show flags, SortByPercentage and GroupBy feed the two stored
''' procedures, and each returned row's ShowByPercentage and ShowTotal flags decide whether the
''' chart shows percentages and a Total row. PDF export wraps the base export in a temporary
''' DisplayVoidChecks user setting.
''' </summary>
Public Class clsQCActionSummaryReport
    Inherits QCReport

    Public Property ShowRed As Boolean
    Public Property ShowAmber As Boolean
    Public Property ShowGreen As Boolean
    Public Property ShowTotal As Boolean
    Public Property SortByPercentage As Boolean
    ''' <summary>
    ''' The value is kept in the base GroupByIDs list. Reading gives its first entry, or 0 when the
    ''' list is empty, and setting replaces the whole list with just this value.
    ''' </summary>
    Public Property GroupBy As Integer
        Get
            Return GroupByIDs.FirstOrDefault
        End Get
        Set(value As Integer)
            GroupByIDs = New List(Of Integer) From {value}
        End Set
    End Property

    Public Overrides Function ExportToPDF(objFile As Object) As Boolean
        Try
            ' DisplayVoidChecks is True in the temp user-setting table only while the base export
            ' runs, and is set back to Nothing once that export returns. Any exception is logged
            ' and reported as False.
            Dim td As New clsTempData(UserID, Nothing) With {.TempTable = "TEMP_UserSetting"}
            td.AddTempUserSetting("DisplayVoidChecks", True)

            Dim returnValue = MyBase.ExportToPDF(objFile)

            td.AddTempUserSetting("DisplayVoidChecks", Nothing)

            Return returnValue
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponseActionReport ExportToPDF", eErrorLevel.High, "", False, 0)
            Return False
        End Try
    End Function

    Public Overrides Property IsGroupingRequired As Boolean = True

    Protected Overrides Sub InitialiseReport()

        Try

            ' The layout is loaded before Rpt.InitialiseReport is called near the end of this
            ' method.
            Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

            ' The fill procedure must run before RPT_QCActionSummary reads, on the same
            ' connection. No result is read from it here. @FilterApplied is added only when a
            ' filter is applied and is left out otherwise.
            Dim mySQL As SqlClient.SqlCommand
            mySQL = New SqlClient.SqlCommand
            mySQL.Connection = myDb.cnn
            mySQL.CommandType = CommandType.StoredProcedure
            mySQL.CommandText = "RPT_QCActionSummary_FillSelected"
            mySQL.Parameters.AddWithValue("@UserID", UserID)
            mySQL.Parameters.AddWithValue("@DateFrom", DateFrom)
            mySQL.Parameters.AddWithValue("@DateTo", EndOfDate(DateTo))
            mySQL.Parameters.AddWithValue("@AssessmentTypeID_LIST", AssessmentTypeIdList)
            mySQL.Parameters.AddWithValue("@ShowRed", ShowRed)
            mySQL.Parameters.AddWithValue("@ShowAmber", ShowAmber)
            mySQL.Parameters.AddWithValue("@ShowGreen", ShowGreen)
            If IsFilterApplied = True Then
                mySQL.Parameters.AddWithValue("@FilterApplied", 1)
            End If
            mySQL.ExecuteNonQuery()
            mySQL = Nothing

            ' Set the command text
            Dim dtb As System.Data.DataTable
            ' Both procedures get the same user, date range and assessment-type list. The colour
            ' flags go only to the fill step, and the total, percentage and grouping choices go
            ' only to this read.
            Dim cmd As New System.Data.SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = System.Data.CommandType.StoredProcedure
            cmd.CommandText = "RPT_QCActionSummary"
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.Parameters.AddWithValue("@DateFrom", DateFrom)
            cmd.Parameters.AddWithValue("@DateTo", EndOfDate(DateTo))
            cmd.Parameters.AddWithValue("@AssessmentTypeID_LIST", AssessmentTypeIdList)
            cmd.Parameters.AddWithValue("@ShowTotal", ShowTotal)
            cmd.Parameters.AddWithValue("@ShowByPercentage", SortByPercentage)
            cmd.Parameters.AddWithValue("@GroupBy", GroupBy)
            dtb = (OpenDataTable(cmd))
            Rpt.ReportDataTable = dtb
            Rpt.ReportName = "QCActionSummary"

            Dim dtb2 As New System.Data.DataTable
            Dim dtb2QuestionTotalCounts(7) As Integer
            Dim dtb2QuestionTotalPerc(7) As Integer

            ' These are placeholder headers. Any that no action text replaces are dropped again
            ' before charting, so unused action slots never appear in the chart.
            Dim Q1Text As String = "Column1"
            Dim Q2Text As String = "Column2"
            Dim Q3Text As String = "Column3"
            Dim Q4Text As String = "Column4"
            Dim Q5Text As String = "Column5"
            Dim Q6Text As String = "Column6"
            Dim Q7Text As String = "Column7"

            ' Action texts come from the first row only, and an empty or null text keeps the
            ' placeholder. Two actions with the same text would give duplicate column names, which
            ' Columns.Add rejects, sending the method to the catch.
            If dtb.Rows.Count > 0 Then
                With dtb.Rows(0)
                    For Each col As System.Data.DataColumn In dtb.Columns
                        If String.IsNullOrEmpty(ConvString(.Item(col.Ordinal))) = False Then
                            Select Case col.ColumnName
                                Case "QAAction1Text" : Q1Text = ConvString(.Item(col.Ordinal))
                                Case "QAAction2Text" : Q2Text = ConvString(.Item(col.Ordinal))
                                Case "QAAction3Text" : Q3Text = ConvString(.Item(col.Ordinal))
                                Case "QAAction4Text" : Q4Text = ConvString(.Item(col.Ordinal))
                                Case "QAAction5Text" : Q5Text = ConvString(.Item(col.Ordinal))
                                Case "QAAction6Text" : Q6Text = ConvString(.Item(col.Ordinal))
                                Case "QAAction7Text" : Q7Text = ConvString(.Item(col.Ordinal))
                            End Select
                        End If
                    Next
                End With
            End If

            Dim dtb1 = Rpt.ReportDataTable
            dtb2.Columns.Add("GroupByText", GetType(String))
            dtb2.Columns.Add(Q1Text, GetType(Integer))
            dtb2.Columns.Add(Q2Text, GetType(Integer))
            dtb2.Columns.Add(Q3Text, GetType(Integer))
            dtb2.Columns.Add(Q4Text, GetType(Integer))
            dtb2.Columns.Add(Q5Text, GetType(Integer))
            dtb2.Columns.Add(Q6Text, GetType(Integer))
            dtb2.Columns.Add(Q7Text, GetType(Integer))

            Dim isResultByPercentageRequired As Boolean = False
            Dim isResultTotalRequired As Boolean = False
            If dtb1 Is Nothing Then Exit Sub
            Dim rowCount As Integer = 0
            ' Only the first 20 source rows are charted and counted into the totals; later rows
            ' are skipped entirely.
            Const maxLines As Integer = 20

            For Each row As DataRow In dtb1.Rows
                rowCount += 1

                If rowCount <= maxLines Then
                    ' Each row picks its Perc or Count columns by its own ShowByPercentage flag.
                    ' One percentage row is enough to switch the titles, labels and Total row to
                    ' percentages.
                    If CBool(row("ShowByPercentage")) Then
                        isResultByPercentageRequired = True
                        dtb2.Rows.Add(row("GroupByText"), row("Question1Perc"), row("Question2Perc"), row("Question3Perc"), row("Question4Perc"), row("Question5Perc"), row("Question6Perc"), row("Question7Perc"))

                    Else
                        dtb2.Rows.Add(row("GroupByText"), row("Question1Count"), row("Question2Count"), row("Question3Count"), row("Question4Count"), row("Question5Count"), row("Question6Count"), row("Question7Count"))

                    End If
                    If CBool(row("ShowTotal")) Then
                        isResultTotalRequired = True
                    End If
                    ' Totals always sum the raw counts, with null taken as zero, whichever mode
                    ' the row was shown in. Index 0 of both arrays is never filled and stays 0.
                    dtb2QuestionTotalCounts(1) += NullToZero(row("Question1Count"))
                    dtb2QuestionTotalCounts(2) += NullToZero(row("Question2Count"))
                    dtb2QuestionTotalCounts(3) += NullToZero(row("Question3Count"))
                    dtb2QuestionTotalCounts(4) += NullToZero(row("Question4Count"))
                    dtb2QuestionTotalCounts(5) += NullToZero(row("Question5Count"))
                    dtb2QuestionTotalCounts(6) += NullToZero(row("Question6Count"))
                    dtb2QuestionTotalCounts(7) += NullToZero(row("Question7Count"))
                End If

            Next row
            ' The unused index 0 adds nothing, so this is the sum of all seven action counts.
            Dim questionsTotal As Integer = dtb2QuestionTotalCounts.Select(Function(item) item).Sum
            For i As Integer = 1 To 7
                If questionsTotal > 0 And dtb2QuestionTotalCounts(i) > 0 Then
                    ' Each total is a share of all counts across the seven actions, not of one
                    ' group. The division is floating point, and storing it in an Integer rounds
                    ' half to even: counts 1 and 7 give 12.5, stored as 12, and 87.5, stored as
                    ' 88.
                    dtb2QuestionTotalPerc(i) = ((100 * dtb2QuestionTotalCounts(i)) / (questionsTotal))
                Else
                    dtb2QuestionTotalPerc(i) = 0
                End If
            Next
            ' The Total row is added after all group rows, which the label loop relies on when it
            ' treats the last row as the total.
            If isResultTotalRequired Then
                If isResultByPercentageRequired Then
                    dtb2.Rows.Add("Total", dtb2QuestionTotalPerc(1), dtb2QuestionTotalPerc(2), dtb2QuestionTotalPerc(3), dtb2QuestionTotalPerc(4), dtb2QuestionTotalPerc(5), dtb2QuestionTotalPerc(6), dtb2QuestionTotalPerc(7))
                Else
                    dtb2.Rows.Add("Total", dtb2QuestionTotalCounts(1), dtb2QuestionTotalCounts(2), dtb2QuestionTotalCounts(3), dtb2QuestionTotalCounts(4), dtb2QuestionTotalCounts(5), dtb2QuestionTotalCounts(6), dtb2QuestionTotalCounts(7))
                End If
            End If

            Dim questionsToDisplay As String = String.Empty
            ' Columns are read from a copied list so they can be removed during the loop. Headers
            ' still named ColumnN had no action text and are dropped. The rest, except GroupByText
            ' at ordinal 0, are joined with semicolons, for example A;B, as the series list for
            ' the chart.
            For Each column As System.Data.DataColumn In dtb2.Columns.Cast(Of System.Data.DataColumn).ToList
                If column.ColumnName = "Column1" Or column.ColumnName = "Column2" Or column.ColumnName = "Column3" Or column.ColumnName = "Column4" Or column.ColumnName = "Column5" Or column.ColumnName = "Column6" Or column.ColumnName = "Column7" Then
                    dtb2.Columns.Remove(column.ColumnName)
                ElseIf column.Ordinal > 0 Then
                    If Len(questionsToDisplay) > 0 Then
                        questionsToDisplay = $"{questionsToDisplay};{column.ColumnName}"

                    Else : questionsToDisplay = column.ColumnName
                    End If

                End If
            Next

            ' dtb3 is a copy of the finished table, and it is what the chart and the label loop
            ' read.
            Dim dtb3 As System.Data.DataTable = dtb2.DefaultView.ToTable
            Dim WinChart As New Infragistics.Win.UltraWinChart.UltraChart
            modWinChart.FormatWinChart(WinChart)
            WinChart.Legend.Visible = True
            ' With no rows the method returns before Rpt.InitialiseReport, so no chart picture is
            ' made.
            If dtb2.Rows.Count = 0 Then
                WinChart.DataSource = Nothing
                Exit Sub
            Else
                If isResultByPercentageRequired Then
                    ' A semicolon means more than one action column: several actions get a 3D bar
                    ' chart and a single action gets a flat one. The last argument is 100 for
                    ' percentage data and 0 for counts.
                    If questionsToDisplay.Contains(";") Then
                        FillChartFromTable(dtb3, WinChart, Infragistics.UltraChart.Shared.Styles.ChartType.BarChart3D, "GroupByText", questionsToDisplay, 100)
                    Else
                        FillChartFromTable(dtb3, WinChart, Infragistics.UltraChart.Shared.Styles.ChartType.BarChart, "GroupByText", questionsToDisplay, 100)
                    End If
                Else
                    If questionsToDisplay.Contains(";") Then
                        FillChartFromTable(dtb3, WinChart, Infragistics.UltraChart.Shared.Styles.ChartType.BarChart3D, "GroupByText", questionsToDisplay, 0)
                    Else
                        FillChartFromTable(dtb3, WinChart, Infragistics.UltraChart.Shared.Styles.ChartType.BarChart, "GroupByText", questionsToDisplay, 0)
                    End If
                End If
            End If

            WinChart.Legend.Visible = True
            With WinChart
                .TitleTop.Visible = True
                .TitleTop.Text = "QC Action Summary"
                .TitleTop.Font = New Font("Arial", 30, FontStyle.Bold)
                .TitleTop.Extent = 70

                Dim titleFont As New Font("Arial", 25, FontStyle.Bold)
                .TitleBottom.Visible = True
                If isResultByPercentageRequired Then
                    .TitleBottom.Text = "Percentage"
                Else
                    .TitleBottom.Text = "Count"
                End If
                .TitleBottom.Font = titleFont
                .TitleBottom.Extent = 70
                .TitleBottom.HorizontalAlign = StringAlignment.Center

                .TitleLeft.Visible = False
                .TitleLeft.Font = titleFont
                .TitleLeft.Extent = 70
                ' One text label is made per cell. i runs over the action columns, which sit at i
                ' + 1 in dtb3 after GroupByText, and j runs over the rows. In count mode the label
                ' is the cell value; in percentage mode it is the count followed by the
                ' percentage.
                For i As Integer = 0 To dtb3.Columns.Count - 2
                    For j As Integer = 0 To dtb3.Rows.Count - 1
                        Dim tooltip As New Infragistics.UltraChart.Resources.Appearance.ChartTextAppearance
                        tooltip.Row = j
                        tooltip.Column = i
                        If isResultByPercentageRequired Then
                            ' Apostrophes are doubled so the group text works inside the Select
                            ' filter. The count shown comes from the first matching source row; the
                            ' total row, added last and in no source row, shows the summed count.
                            Dim total As Integer = If(isResultTotalRequired AndAlso j = dtb3.Rows.Count - 1, dtb2QuestionTotalCounts(i + 1), CInt(dtb1.Select($"GroupByText='{dtb3.Rows(j)("GroupByText").ToString().Replace("'", "''")}'")(0)($"Question{i + 1}Count")))
                            tooltip.ItemFormatString = String.Format("{0} ({1}%)", total, dtb3.Rows(j)(i + 1).ToString)
                        Else
                            tooltip.ItemFormatString = dtb3.Rows(j)(i + 1).ToString
                        End If
                        ' Labels are aligned Near only on the flat bar chart used for a single
                        ' action.
                        If WinChart.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.BarChart Then
                            tooltip.HorizontalAlign = StringAlignment.Near
                        End If

                        tooltip.Visible = True
                        tooltip.ChartTextFont = New Font("Arial", 14)
                        .BarChart.ChartText.Add(tooltip)
                    Next
                Next

                .Legend.Visible = True
                Dim f As New Font("Arial", 20)
                .Legend.Font = f
                .Legend.SpanPercentage = 15
                .Legend.BorderThickness = 0

                .Axis.X.Labels.Font = f
                .Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal

                .Axis.Y.Labels.Font = f
                .Axis.Y.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
                .Axis.Y.Labels.VerticalAlign = StringAlignment.Near

                .Axis.Y.Labels.SeriesLabels.Font = f
                .Axis.Y.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal

                .Axis.Y.Extent = 500
                .BarChart.BarSpacing = 1
                .Tooltips.Font = f
                .BorderStyle = BorderStyle.FixedSingle

            End With
            ' Sizing and the picture are applied only when the report initialises. The chart is
            ' drawn at a fifth of the field width. Its height starts at 175 and grows by 60 per
            ' row, but it is kept to at least 175 plus 70 per column past the third. For example,
            ' 4 rows and 5 columns give 415, above the minimum of 315, while 1 row and 8 columns
            ' give 235, which is raised to 525.
            If Rpt.InitialiseReport Then
                Dim fld1 As C1.C1Report.Field = Rpt.Report.Fields("fldChart")
                WinChart.Width = fld1.Width / 5 'make it 1/5 of the actual size 
                fld1.CanGrow = True
                If dtb2.Rows.Count > 0 Then
                    WinChart.Height = 175 + dtb2.Rows.Count * 60
                    If WinChart.Height < 175 + ((dtb2.Columns.Count - 3) * 70) Then
                        WinChart.Height = 175 + ((dtb2.Columns.Count - 3) * 70)
                    End If
                End If
                ' The rendered chart becomes the field's picture.
                fld1.Picture = SystemGlobals.ImageViaStream(WinChart, Nothing)
            End If

        Catch ex As Exception
            ' On failure the error is logged and rethrown, so a partly set up report is not shown
            ' or exported.
            ErrLog.WriteToErrLog(ex, "clsQCActionSummaryReport InitialiseReport", eErrorLevel.High, "", False, 0)
            Throw
        End Try

    End Sub

End Class

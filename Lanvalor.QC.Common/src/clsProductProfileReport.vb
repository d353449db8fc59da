' Builds the product profile report from a chain of stored-procedure calls on the shared
' connection, then hands the results to Rpt as a main table, three sub reports and a doughnut
' chart image. The first call is run only for its effect, before any data is read. Only that call
' and the main query get the date range, product and report-on level. The sub queries get just the
' user ID, the optional offline flag and, for rejections, the rejection count, so they are kept
' after the first call. Any exception is logged and rethrown.
Imports System.Data.SqlClient
Imports Lanvalor.QC.Common.DataFunctions
Imports Lanvalor.QC.Common.LocalizationFunctions
Imports Lanvalor.QC.Common.SystemGlobals
Imports Infragistics.UltraChart.Core.Layout
Imports Infragistics.UltraChart.Core.Primitives
Imports Infragistics.UltraChart.Resources.Appearance
Imports Infragistics.UltraChart.Shared.Styles
Imports Infragistics.Win.UltraWinChart

Public Class clsProductProfileReport
	Inherits QCReport

#Region " Properties for Report Parameters"

	Public Enum eReportOn
		StockCode = 2
		StockCodeArea = 3
		StockCodeGroup = 4
		StockCodeSubGroup = 5
		ReworkReject = StockCode
	End Enum

	Public ReportOn As eReportOn
	Public ProductID As Integer
	Public ProductText As String
	Public NumberOfRejections As Integer = 5
	''' <summary>
	''' A filter is sent only when its ID is above zero. Its text list is then joined with commas,
	''' so {"A","B"} becomes "A,B", and the list must not be Nothing in that case.
	''' </summary>
	Public ReportFilterID_FilterBy As Integer
	Public ReportFilterID2_FilterBy As Integer
	Public ReportFiltersText As List(Of String)
	Public ReportFilters2Text As List(Of String)

#End Region

	Public Overrides Property UseLocalChecksInOfflineMode As Boolean? = False

	Public Overrides Property IsGroupingRequired As Boolean = True

	Protected Overrides Sub InitialiseReport()

		Try

			'Work out whether we are running in normal online/offline mode or in reporting mode
			Dim blnOffline As Boolean = IsOffline()

			' Runs with ExecuteNonQuery, so nothing is returned here; the later calls depend on it
			' having run first for this user.
			Dim cmd = New SqlCommand("RPT_ProductProfile_FillSelected", myDb.cnn)

			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandTimeout = 300 'This Report can be SLOW!!!
			Using cmd
				DeriveParameters(cmd)
				cmd.Parameters("@UserID").Value = UserID
				cmd.Parameters("@DateFrom").Value = DateFrom
				' EndOfDate moves DateTo to the end of that day so records made on the last day
				' are included.
				cmd.Parameters("@DateTo").Value = EndOfDate(DateTo) 'Go to END of day!
				cmd.Parameters("@ReportOn").Value = CInt(ReportOn)
				cmd.Parameters("@ProductID").Value = ProductID
				cmd.Parameters("@ProductText").Value = ProductText
				cmd.Parameters("@FilterApplied").Value = IsFilterApplied
				cmd.Parameters("@AssessmentTypeID_LIST").Value = AssessmentTypeIdList
				' @Offline is set only when the derived parameter list contains it, so procedures
				' without that parameter still run.
				If cmd.Parameters.Contains("@Offline") Then cmd.Parameters("@Offline").Value = blnOffline
				cmd.ExecuteNonQuery()
			End Using

			'---------------------------------------------------------------------

			Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

			' The cmd variable is reused for each procedure, and each Using block disposes the
			' command it wraps before the next is created.
			cmd = New SqlCommand("RPT_ProductProfile", myDb.cnn)

			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandTimeout = 300 'This Report can be SLOW!!!
			Using cmd
				DeriveParameters(cmd)
				cmd.Parameters("@UserID").Value = UserID
				cmd.Parameters("@DateFrom").Value = DateFrom
				cmd.Parameters("@DateTo").Value = EndOfDate(DateTo) 'Go to END of day!

				cmd.Parameters("@ReportOn").Value = CInt(ReportOn)
				cmd.Parameters("@ProductText").Value = ProductText

				' With a zero filter ID, @ReportFilterID and @FilterText keep their derived
				' defaults.
				If ReportFilterID_FilterBy > 0 Then
					cmd.Parameters("@ReportFilterID").Value = ReportFilterID_FilterBy
					cmd.Parameters("@FilterText").Value = String.Join(",", ReportFiltersText.ToArray)
				End If

				If ReportFilterID2_FilterBy > 0 Then
					cmd.Parameters("@ReportFilter2ID").Value = ReportFilterID2_FilterBy
					cmd.Parameters("@FilterText2").Value = String.Join(",", ReportFilters2Text.ToArray)
				End If

				cmd.Parameters("@AssessmentTypeID_LIST").Value = AssessmentTypeIdList
				If cmd.Parameters.Contains("@Offline") Then cmd.Parameters("@Offline").Value = blnOffline
				' This table becomes the main report data, under the report name set just below.
				Rpt.ReportDataTable = (OpenDataTable(cmd))
			End Using

			Rpt.ReportName = "ProductProfile"

			'-----------------------------------------------------------------------------------------------------------------------------------------
			' Set up the Chart for the sub report.......

			Dim subChartDT As DataTable
			cmd = New SqlCommand("RPT_ProductProfile_SubChart", myDb.cnn)
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandTimeout = 300 'This Report can be SLOW!!!
			Using cmd
				DeriveParameters(cmd)
				cmd.Parameters("@UserID").Value = UserID
				If cmd.Parameters.Contains("@Offline") Then cmd.Parameters("@Offline").Value = blnOffline
				subChartDT = (OpenDataTable(cmd))
			End Using

			'-----------------------------------------------------------------------------------------------------------------------------------------
			' Set up a sub report for the StockCode list (hide when reporting on StockCode).......

			Dim subCodes As DataTable
			cmd = New SqlCommand("RPT_ProductProfile_SubStockCode", myDb.cnn)
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandTimeout = 300 'This Report can be SLOW!!!
			Using cmd
				DeriveParameters(cmd)
				cmd.Parameters("@UserID").Value = UserID
				If cmd.Parameters.Contains("@Offline") Then cmd.Parameters("@Offline").Value = blnOffline
				subCodes = (OpenDataTable(cmd))
			End Using

			' For StockCode (and ReworkReject) the rows are cleared, but the sub report is still
			' added with an empty table, so the list shows nothing.
			If ReportOn = eReportOn.StockCode Then subCodes.Clear()

			Dim s As New clsSubReport(subCodes, "ProductProfile_SubStockCode")
			Rpt.SubReports.Add(s)

			'-----------------------------------------------------------------------------------------------------------------------------------------
			' Set up a sub report for the Answers.......
			cmd = New SqlCommand("RPT_ProductProfile_SubQuestions", myDb.cnn)
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandTimeout = 300 'This Report can be SLOW!!!
			Using cmd

				DeriveParameters(cmd)
				cmd.Parameters("@UserID").Value = UserID
				If cmd.Parameters.Contains("@Offline") Then cmd.Parameters("@Offline").Value = blnOffline
				s = New clsSubReport(OpenDataTable(cmd), "ProductProfile_SubQuestions")
				Rpt.SubReports.Add(s)
			End Using

			'-----------------------------------------------------------------------------------------------------------------------------------------
			' Set up a sub report for the rejection analysis.......

			Dim rejDt As DataTable
			cmd = New SqlCommand("RPT_ProductProfile_SubRejections", myDb.cnn)
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandTimeout = 300 'This Report can be SLOW!!!
			Using cmd
				DeriveParameters(cmd)
				cmd.Parameters("@UserID").Value = UserID
				cmd.Parameters("@RejectionCount").Value = NumberOfRejections
				If cmd.Parameters.Contains("@Offline") Then cmd.Parameters("@Offline").Value = blnOffline
				rejDt = (OpenDataTable(cmd))
				' QAFlag texts in the rejection rows are passed through the translation function
				' before the table reaches its sub report.
				If TranslationFunction IsNot Nothing Then
					For Each row As DataRow In rejDt.Rows
						If row("QAFlag") IsNot Nothing Then row("QAFlag") = TranslationFunction.Invoke(row("QAFlag").ToString())
					Next
				End If

				s = New clsSubReport(rejDt, "ProductProfile_SubRejections")
				Rpt.SubReports.Add(s)
			End Using

			'-----------------------------------------------------------------------------------------------------------------------------------------
			' Create a new chart here so we can check if there is a chart to show or hide....

			Using chart As New UltraChart
			' The chart is formatted before the row check so an empty result can still leave it in
			' a defined state.
			FormatWinChart(chart)

			' With no chart rows, the method returns here, before Rpt.InitialiseReport and the
			' chart field set-up.
			If subChartDT.Rows.Count = 0 Then
				chart.DataSource = Nothing
				Exit Sub
			End If

			' Slices are QAFlag categories sized by NumChecks.
			FillChartFromTable(subChartDT, chart, ChartType.DoughnutChart, "QAFlag", "NumChecks")

			' Rpt.InitialiseReport must succeed before Report.Fields can be read; on False, no
			' chart image is set.
			If Not Rpt.InitialiseReport() Then
				Exit Sub
			End If

			Dim chartField = Rpt.Report.Fields("fldChart")
			Using f As Font = New Font("Arial", 28)
			chart.DoughnutChart.Labels.Font = f
			' A zero percent keeps every slice separate instead of merging small ones into an
			' "others" slice.
			chart.DoughnutChart.OthersCategoryPercent = 0
			chart.Border.Color = Color.Transparent

			' The chart is drawn at one fifth of the field size, so a field 5000 wide gives a
			' chart 1000 wide. CanGrow False keeps the field at its designed size when the picture
			' is placed.
			chart.Width = chartField.Width / 5
			chart.Height = chartField.Height / 5
			chartField.CanGrow = False
			chart.DoughnutChart.InnerRadius = 99

			' The chart is rendered to an image through a stream and set as the field picture,
			' while the font and chart are still undisposed.
			chartField.Picture = ImageViaStream(chart)
			End Using
			End Using

		Catch ex As Exception
			' Errors are logged and rethrown, so the caller does not receive a partly built report.
			ErrLog.WriteToErrLog(ex, "clsProductProfileReport InitialiseReport", eErrorLevel.High)
			Throw
		End Try

	End Sub

End Class

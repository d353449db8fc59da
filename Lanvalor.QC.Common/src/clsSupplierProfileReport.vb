' Builds the supplier profile report for one supplier and date range. A per-instance transaction
' ID ties the steps together: the chosen assessment types are stored as temp rows, a fill
' procedure prepares the data under that ID, and five queries with the same ID return the main
' table and the chart, stock code, question and rejection tables. The stock code, question and
' rejection tables become subreports. The chart rows feed a doughnut chart, which is drawn into
' the fldChart field as a picture once the template has initialised.
Imports System.IO
Imports C1.C1Report
Imports C1.C1Excel
Imports Infragistics.Win.UltraWinChart
Imports Infragistics.UltraChart.Resources.Appearance
Imports Infragistics.UltraChart.Shared.Styles
Imports Infragistics.Win
Imports RentaRio.Lanvalor.QC.Infrastructure
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

Public Class clsSupplierProfileReport
    Inherits QCReport

    Public Property SupplierId As Integer
    Public Property NumberOfRejections As Integer = 5

    ''' <summary>
    ''' Created once per instance, so every procedure call in one InitialiseReport run shares one
    ''' ID, while another instance gets its own.
    ''' </summary>
    Private ReadOnly _transactionId As Guid = Guid.NewGuid()
    Public Overrides ReadOnly Property ReportTransactionId As Guid?
        Get
            Return _transactionId
        End Get
    End Property

    Protected Overrides Sub InitialiseReport()
        Try
            Dim blnSync As Boolean = False

            ' Offline stays False unless the application ID is 2, when it takes the result of
            ' SystemGlobals.SyncEnabled; the same flag goes to every procedure below.
            If SystemGlobals.myForms.AppID = 2 Then
                blnSync = SystemGlobals.SyncEnabled()
            End If

            ' When no assessment types are set, the temp selection for this transaction is neither
            ' cleared nor refilled.
            If Me.AssessmentTypeIDs IsNot Nothing Then
                Dim TempData = New clsTempData(UserID, Me.ReportTransactionId)
                TempData.TempTable = "TEMP_SelectedItem"
                TempData.ClearTempSelected()

                For Each assessmentTypeID In AssessmentTypeIDs
                    TempData.AddTempSelected(assessmentTypeID, Nothing)
                Next
            End If

            'fill Temp_Item, Temp_Question and Temp_Reject

            SystemGlobals.myDb.ExecuteNonQuery("RPT_SupplierProfile_FillSelected", New With {.UserID = UserID, .DateFrom = DateFrom, .DateTo = LocalizationFunctions.EndOfDate(DateTo), .SupplierID = SupplierId, .Offline = blnSync, .TransactionID = Me.ReportTransactionId}, 300)

            'Load report template

            Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

            'Open main data table

            Dim objData As DataTable = SystemGlobals.myDb.ExecuteQuery("RPT_SupplierProfile", New With {.UserID = UserID, .SupplierID = SupplierId, .DateFrom = DateFrom, .DateTo = LocalizationFunctions.EndOfDate(DateTo), .Offline = blnSync, .AssessmentTypeID_LIST = LocalizationFunctions.ToCSV(AssessmentTypeIDs, ","), .TransactionID = Me.ReportTransactionId}, 300)
            ' A DataColumn's DefaultValue is also given to rows already in the table, so every row
            ' carries the filter text, or an empty string when no filter is applied.
            objData.Columns.Add(New DataColumn With {.ColumnName = "FilterText", .DataType = GetType(String), .DefaultValue = IIf(IsFilterApplied, FilterText, String.Empty)})
            Rpt.ReportDataTable = objData
            Rpt.ReportName = "SupplierProfile"

            'Open chart sub-table

            Dim objChartData As DataTable = SystemGlobals.myDb.ExecuteQuery("RPT_SupplierProfile_SubChart", New With {.UserID = UserID, .Offline = blnSync, .TransactionID = Me.ReportTransactionId}, 300)
            ' In debug mode the chart table is written beside the executable:
            ' SupplierProfile_SubChart.xsd holds the schema, and SupplierProfile_SubChart_Data.xml
            ' holds the data with its schema inline.
            If SystemGlobals.blnDebug Then
                Dim chartSchema As String = Path.Combine(My.Application.Info.DirectoryPath, "SupplierProfile_SubChart.xsd")
                objChartData.WriteXmlSchema(chartSchema)
                objChartData.WriteXml(chartSchema.Replace(".xsd", "_Data.xml"), XmlWriteMode.WriteSchema)
            End If

            'Open SubStockCode sub-table

            Dim objStockCodeData As DataTable = SystemGlobals.myDb.ExecuteQuery("RPT_SupplierProfile_SubStockCode", New With {.UserID = UserID, .Offline = blnSync, .TransactionID = Me.ReportTransactionId}, 300)
            Dim objStockCodeSubReport As New clsSubReport(objStockCodeData, "SupplierProfile_SubStockCode")
            Rpt.SubReports.Add(objStockCodeSubReport)

            'Open SubQuestions sub-table

            Dim objQuestionsData As DataTable = SystemGlobals.myDb.ExecuteQuery("RPT_SupplierProfile_SubQuestions", New With {.UserID = UserID, .Offline = blnSync, .TransactionID = Me.ReportTransactionId}, 300)
            Dim objQuestionsSubReport As New clsSubReport(objQuestionsData, "SupplierProfile_SubQuestions")
            Rpt.SubReports.Add(objQuestionsSubReport)

            'Open SubRejections table

            Dim objRejectionsData As DataTable = SystemGlobals.myDb.ExecuteQuery("RPT_SupplierProfile_SubRejections", New With {.UserID = UserID, .Offline = blnSync, .RejectionCount = NumberOfRejections, .TransactionID = Me.ReportTransactionId}, 300)
            Dim objRejectionsSubReport As New clsSubReport(objRejectionsData, "SupplierProfile_SubRejections")
            Rpt.SubReports.Add(objRejectionsSubReport)

            'Init report chart

            Dim rptInnerChart As New UltraChart
            modWinChart.FormatWinChart(rptInnerChart)

            ' With no chart rows the chart keeps no data source and is drawn empty.
            If objChartData.Rows.Count = 0 Then 'Create empty chart 
                rptInnerChart.DataSource = Nothing
            Else
                modWinChart.FillChartFromTable(objChartData, rptInnerChart, ChartType.DoughnutChart, "QAFlag", "NumChecks", 0)
            End If

            'Load report and fill chart and image

            If Rpt.InitialiseReport() Then

                rptInnerChart.ResetTransform3D()

                Dim rptChart As Field = Rpt.Report.Fields("fldChart")
                Dim chartFont As New Font("Arial", 28)

                ' Apply to doughnut series.
                CType(rptInnerChart.DoughnutChart, PieChartAppearance).Labels.Font = chartFont

                ' With OthersCategoryPercent at 0, no slice is folded into an others group, so
                ' each QAFlag value keeps its own segment.
                CType(rptInnerChart.DoughnutChart, PieChartAppearance).OthersCategoryPercent = 0

                rptInnerChart.Border.Color = Color.Transparent
                ' The chart is sized at one fifth of the report field, e.g. a field 5000 units
                ' wide and 2500 high gives a 1000 by 500 chart.
                rptInnerChart.Width = CInt(rptChart.Width / (5))
                rptInnerChart.Height = CInt(rptChart.Height / (5))

                ' CanGrow False keeps the field at its template size whatever picture it is given.
                rptChart.CanGrow = False
                rptInnerChart.DoughnutChart.InnerRadius = 99

                rptChart.Picture = SystemGlobals.ImageViaStream(rptInnerChart, Nothing)

            End If

        Catch ex As Exception
            ' Errors are logged and rethrown, so the caller does not receive a partly built report.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsSupplierProfileReport InitialiseReport", eErrorLevel.High, "", False, 0)
            Throw
        End Try

    End Sub

End Class

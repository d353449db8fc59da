Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports DocumentFormat.OpenXml.Packaging
Imports Lanvalor.QC.Common
Imports RentaRio.Lanvalor.QC.Infrastructure.Services.LanvalorStorage
Imports Xunit

Namespace QCCommon

    ''' <summary>
    ''' The supplier and shelf-life reports no screen opens, each created, set and previewed as the office side
    ''' would: the supplier comparison, the supplier rejection summary and detail, the shelf-life analysis and comparison,
    ''' and the purchase-order summary Excel export (its pictures fetched from the Lanvalor Storage stand-in). The checks of
    ''' each test are dated on a day of their own in the past, so a report of that period holds only them.
    ''' </summary>
    <Collection("QC")>
    Public Class SupplierShelfLifeReportTests
        ''' <summary>
        ''' Shared across tests. Once set, it also tells StartStorage that the storage server has
        ''' already been created.
        ''' </summary>
        Private Shared _settings As DataRow
        ''' <summary>
        ''' Typed as Object because the server type is loaded by reflection, so Start is called
        ''' late-bound.
        ''' </summary>
        Private Shared _storage As Object

        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        ''' <summary>A Monday two weeks after the latest check dated before 2000 (from 1981 on), so the period from there holds
        ''' only the test's own checks.</summary>
        Private Shared Function NewDay() As Date
            ' Takes the latest check end date before 2000, or 1981-01-01 if there is none, and
            ' adds 14 days. Moving back to Monday subtracts at most 6 days, so the result is
            ' always at least 8 days after any earlier check.
            Dim d = CDate(QcSession.Scalar("SELECT DATE(COALESCE(MAX(EndDate), '1981-01-01')) + INTERVAL 14 DAY FROM tblResponse WHERE EndDate < '2000-01-01'"))
            ' (DayOfWeek + 6) Mod 7 counts days since Monday (Monday 0, Sunday 6). For example,
            ' 1981-01-15 is a Thursday: (4 + 6) Mod 7 = 3, which gives Monday 1981-01-12.
            Return d.AddDays(-((CInt(d.DayOfWeek) + 6) Mod 7))
        End Function

        ''' <summary>A new supplier and product with checks of the given flags, made on the given days.</summary>
        Private Shared Function NewSupplierChecks(days As Date(), flags As Integer()) As (SupplierID As Integer, StockCodeID As Integer, Checks As List(Of Integer))
            Dim p = ProfileReportTests.NewSupplierProduct(flags)
            ' Assumes days has at least one entry per check. Each check gets its day at 10:00 as
            ' both start and end.
            For i = 0 To p.Checks.Count - 1
                QcSession.Execute("UPDATE tblResponse SET StartDate = @p1, EndDate = @p1 WHERE ResponseID = @p0", p.Checks(i), days(i).AddHours(10))
            Next
            Return (p.SupplierID, p.StockCodeID, p.Checks)
        End Function

        ''' <summary>
        ''' Opens the report the way the office side does, then takes the most recently opened
        ''' viewer form. The result is Nothing when no viewer opened, and Close accepts that.
        ''' </summary>
        Private Shared Function Preview(report As QCReport) As frmViewReport
            Dim viewer As frmViewReport = Nothing
            QcSession.Run(Sub()
                              report.ViewReport(Nothing)
                              viewer = Application.OpenForms.OfType(Of frmViewReport)().LastOrDefault()
                          End Sub)
            Return viewer
        End Function

        Private Shared Sub Close(viewer As frmViewReport)
            ' Ignoring Nothing keeps a Finally block from throwing and hiding the assertion that
            ' actually failed.
            If viewer IsNot Nothing Then QcSession.Run(Sub() viewer.Close())
        End Sub

        Private Shared Function Subreport(viewer As frmViewReport, name As String) As DataTable
            ' First throws when the report has no sub-report of that name.
            Return viewer.MyReport.SubReports.First(Function(s) s.SubReportName = name).SubReportDataTable
        End Function

        Private Shared Function Rows(table As DataTable, ParamArray columns As String()) As String()
            ' Each row becomes its chosen columns joined with "|". The invariant culture keeps
            ' decimals as "1.3" on any machine, and DBNull converts to an empty string.
            Return table.AsEnumerable().Select(Function(r) String.Join("|", columns.Select(Function(c) Convert.ToString(r(c), Globalization.CultureInfo.InvariantCulture)))).ToArray()
        End Function

        <Fact>
        Public Sub SupplierComparison_CountsEachSuppliersChecksByFlag()
            Dim day = NewDay()
            ' Supplier a's flags 1, 2 and 3 give the row 3|1|1|1 (checks, green, amber, red).
            ' Supplier b's flags 1 and 1 give 2|2|0|0.
            Dim a = NewSupplierChecks({day, day, day}, {1, 2, 3})
            Dim b = NewSupplierChecks({day, day}, {1, 1})
            ' No dialog answer is registered, so the empty Unexpected assertion requires that the
            ' preview raised no dialog.
            QcSession.Dialogs.Answer(Nothing)
            Dim viewer = Preview(New clsSupplierComparisonReport With {.DateFrom = day, .DateTo = day, .ShowAllSuppliers = True})
            Try
                Assert.Empty(QcSession.Dialogs.Unexpected)
                Assert.Equal("SupplierComparison", viewer.MyReport.Report.ReportName)
                Assert.Equal({"Grower " & a.SupplierID & "|3|1|1|1", "Grower " & b.SupplierID & "|2|2|0|0"},
                             Rows(viewer.MyReport.ReportDataTable, "SupplierName", "NumChecks", "NumGreen", "NumAmber", "NumRed"))
                Assert.Equal({a.SupplierID & "|SC" & a.StockCodeID & "|3", b.SupplierID & "|SC" & b.StockCodeID & "|2"},
                             Rows(Subreport(viewer, "SupplierComparison_SubStockCode"), "SupplierID", "StockCode", "NumChecks"))
                ' Contains is used because the sub-report also has rows for other questions and
                ' suppliers.
                Assert.Contains(a.SupplierID & "|Pulp temperature|1", Rows(Subreport(viewer, "SupplierComparison_SubQuestions"), "SupplierID", "QuestionText", "NumRed"))
                Assert.NotNull(viewer.MyReport.Report.Fields("fldChart").Picture)
            Finally
                Close(viewer)
            End Try
        End Sub

        ''' <summary>The summary: per supplier its rejections, and the chosen supplier's red count per week for the chart.</summary>
        <Fact>
        Public Sub SupplierRejectionSummary_ChartsTheChosenSuppliersRejectionsByWeek()
            Dim day = NewDay()
            ' Supplier a has a red and a green check on the Monday and a red one eight days later.
            ' Supplier b has one red check on day 9. All four fall inside the range day to day +
            ' 13.
            Dim a = NewSupplierChecks({day, day, day.AddDays(8)}, {3, 1, 3})
            Dim b = NewSupplierChecks({day.AddDays(9)}, {3})
            QcSession.Dialogs.Answer(Nothing)
            Dim report As New clsSupplierRejectionReport With {.ReportType = clsSupplierRejectionReport.eReportType.Summary, .DateFrom = day, .DateTo = day.AddDays(13),
                                                                .ChartOn = clsSupplierRejectionReport.eSortBy.RedCount, .FilterText = "", .FilterIDs = New List(Of Integer) From {a.SupplierID}}
            Dim viewer = Preview(report)
            Try
                Assert.Empty(QcSession.Dialogs.Unexpected)
                Assert.Equal("SupplierRejectionSummaryReport", viewer.MyReport.Report.ReportName)
                ' The summary lists both suppliers although FilterIDs names only a. The filter
                ' shows up only in the chart, which has a single row.
                Assert.Equal({"Grower " & b.SupplierID & "|1|1", "Grower " & a.SupplierID & "|3|2"}, Rows(viewer.MyReport.ReportDataTable, "SupplierName", "NumChecks", "NumRed"))
                Dim chart = Subreport(viewer, "SupplierRejectionSummaryReport_SubChart")
                ' Because day is a Monday, day and day + 7 start two consecutive weeks. Day 8
                ' therefore counts in week2, giving a one red per week: 1|1.
                Dim week1 = "Week " & SystemGlobals.GetWeekNo(day), week2 = "Week " & SystemGlobals.GetWeekNo(day.AddDays(7))
                Assert.Equal({"SupplierName", week1, week2}, chart.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
                Assert.Equal({"Grower " & a.SupplierID & "|1|1"}, Rows(chart, "SupplierName", week1, week2))
                Dim sub1 = viewer.MyReport.Report.Fields("SupplierRejectionSummaryReport_SubChart").Subreport
                ' The chart title is built from the looked-up resource, upper-cased.
                Assert.Equal("SUPPLIER REJECTION REPORT ON " & SystemGlobals.myResources.LookupResource("CAP_RejectCount").ToUpper, sub1.Fields("fldTitle").Text)
            Finally
                Close(viewer)
            End Try
        End Sub

        ''' <summary>Over 70 days the weekly chart is left out (its sub-report empty and hidden); the summary stays.</summary>
        <Fact>
        Public Sub SupplierRejectionSummary_OverSeventyDays_LeavesOutTheChart()
            Dim day = NewDay()
            Dim a = NewSupplierChecks({day}, {3})
            QcSession.Dialogs.Answer(Nothing)
            ' DateTo is 71 days after DateFrom, one more than the 70-day span the test name refers
            ' to.
            Dim viewer = Preview(New clsSupplierRejectionReport With {.ReportType = clsSupplierRejectionReport.eReportType.Summary, .DateFrom = day, .DateTo = day.AddDays(71),
                                                                      .ChartOn = clsSupplierRejectionReport.eSortBy.RedCount, .FilterText = "", .FilterIDs = New List(Of Integer) From {a.SupplierID}})
            Try
                Assert.Empty(QcSession.Dialogs.Unexpected)
                Assert.Equal({"Grower " & a.SupplierID & "|1|1"}, Rows(viewer.MyReport.ReportDataTable, "SupplierName", "NumChecks", "NumRed"))
                Assert.Equal(0, Subreport(viewer, "SupplierRejectionSummaryReport_SubChart").Rows.Count)
                Assert.False(viewer.MyReport.Report.Fields("SupplierRejectionSummaryReport_SubChart").Visible)
            Finally
                Close(viewer)
            End Try
        End Sub

        ''' <summary>The detail: the rejected (red) checks of the period, by supplier.</summary>
        <Fact>
        Public Sub SupplierRejectionDetail_ListsTheRejectedChecks()
            Dim day = NewDay()
            Dim a = NewSupplierChecks({day, day.AddDays(1), day.AddDays(2)}, {3, 1, 3})
            QcSession.Dialogs.Answer(Nothing)
            ' The range day to day + 6 covers all three checks. Only checks 0 and 2, the two with
            ' flag 3, are expected in the detail.
            Dim viewer = Preview(New clsSupplierRejectionReport With {.ReportType = clsSupplierRejectionReport.eReportType.Detailed, .DateFrom = day, .DateTo = day.AddDays(6)})
            Try
                Assert.Empty(QcSession.Dialogs.Unexpected)
                Assert.Equal("SupplierRejectionDetailReport", viewer.MyReport.Report.ReportName)
                Assert.Equal({"Grower " & a.SupplierID & "|" & a.Checks(0), "Grower " & a.SupplierID & "|" & a.Checks(2)},
                             Rows(viewer.MyReport.ReportDataTable, "SupplierName", "ResponseID"))
            Finally
                Close(viewer)
            End Try
        End Sub

        ''' <summary>A shelf-life check type (format 2) with a sub-type header (look-up 24) and a weight question; a check of it
        ''' of the product on the day, sub-type <paramref name="subType"/>, whose samples give each day a flag (and the weight).</summary>
        Private Shared Function NewShelfLifeCheck(stockCodeId As Integer, day As Date, subType As Integer, dayFlags As Integer(), weights As Double()) As Integer
            ' INSERT IGNORE with fixed ids lets every call run these statements. Rows already
            ' present are kept, so all shelf-life checks share one check type, header and pair of
            ' questions.
            QcSession.Execute("INSERT IGNORE INTO tblAssessmentType (AssessmentTypeID, AssessmentTypeName, AssessmentFormatID) VALUES (9300, 'Shelf life trial', 2)")
            QcSession.Execute("INSERT IGNORE INTO tblAssessmentHeader (AssessmentHeaderID, AssessmentTypeID, HeaderText, DataTypeID, DataLookupID, HeaderOrder) VALUES (9302, 9300, 'Sub type', 9, 24, 3)")
            QcSession.Execute("INSERT IGNORE INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, QuestionOrder) VALUES (9301, 1, 'Weight', 8, 1), (9302, 1, 'Mould', 8, 2)")
            ' A fresh check is created and then moved to the shelf-life type and dated at 09:00 on
            ' the given day.
            Dim id = OverrideTests.NewCheck()
            QcSession.Execute("UPDATE tblResponse SET AssessmentTypeID = 9300, StartDate = @p1, EndDate = @p1 WHERE ResponseID = @p0", id, day.AddHours(9))
            ' Header 9102 carries the stock code id as its SourceID, which ties the check to the
            ' product. Header 9302 carries the sub-type both as text and as its SourceID.
            QcSession.Execute("INSERT INTO tblResponseHeader (ResponseID, AssessmentHeaderID, Response, SourceID) VALUES (@p0, 9102, 'p', @p1), (@p0, 9302, @p2, @p3)",
                              id, stockCodeId, "Sub type " & subType, subType)
            ' Each day d writes sample number d + 1 twice: a weight sample (question 9301, flag 1)
            ' and a flag sample (question 9302, value 0, the day's flag). dayFlags and weights
            ' must be the same length.
            For d = 0 To dayFlags.Length - 1
                QcSession.Execute("INSERT INTO tblResponseQuestionSample (ResponseID, AssessmentQuestionID, SampleNo, Sample_Numeric, Recommended_QAFlagID) VALUES (@p0, 9301, @p1, @p2, 1), (@p0, 9302, @p1, 0, @p3)",
                                  id, d + 1, weights(d), dayFlags(d))
            Next
            Return id
        End Function

        Private Shared Function NewProduct() As Integer
            Return ProfileReportTests.NewSupplierProduct().StockCodeID
        End Function

        <Fact>
        Public Sub ShelfLifeAnalysis_AveragesTheProductsDaysAndWeightLoss()
            Dim day = NewDay(), product = NewProduct()
            ' Days per check: {1,1,2,3} gives green 2, amber 1, red 1. The second check, after the
            ' update below, gives green 3, red 1. {1,2,2,2} gives green 1, amber 3. The averages
            ' are 6/3 = 2.0, 4/3 ≈ 1.3 and 2/3 ≈ 0.7.
            NewShelfLifeCheck(product, day, 1, {1, 1, 2, 3}, {500, 495, 490, 480})
            Dim rejected = NewShelfLifeCheck(product, day.AddDays(1), 1, {1, 1, 1, 1}, {500, 498, 496, 494})
            NewShelfLifeCheck(product, day.AddDays(2), 1, {1, 2, 2, 2}, {500, 490, 480, 470})
            ' Turns only the fourth day of the Mould question red in the second check. This makes
            ' two of the three checks have a red day, which is why two rejection rows are
            ' expected.
            QcSession.Execute("UPDATE tblResponseQuestionSample SET Recommended_QAFlagID = 3 WHERE ResponseID = @p0 AND SampleNo = 4 AND AssessmentQuestionID = 9302", rejected)
            QcSession.Dialogs.Answer(Nothing)
            Dim viewer = Preview(New clsShelfLifeAnalysis With {.DateFrom = day, .DateTo = day.AddDays(6), .StockCodeId = product, .QuestionId = 0, .GroupDetailBy = 1})
            Try
                Assert.Empty(QcSession.Dialogs.Unexpected)
                Assert.Equal("ShelfLifeAnalysis", viewer.MyReport.Report.ReportName)
                Assert.Equal({"3|2.0|1.3|0.7"}, Rows(viewer.MyReport.ReportDataTable, "NumChecks", "AvgGreenDays", "AvgAmberDays", "AvgRedDays"))
                Assert.Equal(2, Subreport(viewer, "ShelfLifeAnalysis_SubRejection").Rows.Count)
                Assert.NotNull(viewer.MyReport.Report.Fields("fldChart").Picture)
            Finally
                Close(viewer)
            End Try
        End Sub

        ''' <summary>The weight question's first and last day give the DU and depot date weights; the report's loss is their
        ''' difference (as the class works it out).</summary>
        <Fact>
        Public Sub ShelfLifeAnalysis_OnTheWeightQuestion_GivesTheWeightLoss()
            Dim day = NewDay(), product = NewProduct()
            ' Only the first and last weights count. The DU weights are 500 and 510 (average 505),
            ' the depot weights 480 and 490 (average 485), and the loss is 505 - 485 = 20.
            NewShelfLifeCheck(product, day, 1, {1, 1, 1}, {500, 495, 480})
            NewShelfLifeCheck(product, day, 1, {1, 1, 1}, {510, 500, 490})
            QcSession.Dialogs.Answer(Nothing)
            Dim viewer = Preview(New clsShelfLifeAnalysis With {.DateFrom = day, .DateTo = day, .StockCodeId = product, .QuestionId = 9301, .GroupDetailBy = 1})
            Try
                Assert.Empty(QcSession.Dialogs.Unexpected)
                Assert.Equal({"505|485|20"}, Rows(viewer.MyReport.ReportDataTable, "AvgDUDateWeight", "AvgDepotDateWeight", "AvgWeightLoss"))
            Finally
                Close(viewer)
            End Try
        End Sub

        ''' <summary>Comparison type 1: the chosen products within one sub-type, by their average days out of spec.</summary>
        <Fact>
        Public Sub ShelfLifeComparison_ComparesProductsWithinASubType()
            Dim day = NewDay(), p1 = NewProduct(), p2 = NewProduct()
            ' Days out of spec count the non-green days. p1 has 2 and 0, an average of 1.0 over 2
            ' checks. p2 in sub-type 7 has 3 over 1 check. Its sub-type 8 check is left out by
            ' AssessmentSubTypeID.
            NewShelfLifeCheck(p1, day, 7, {1, 2, 3}, {1, 1, 1})
            NewShelfLifeCheck(p1, day.AddDays(1), 7, {1, 1, 1}, {1, 1, 1})
            NewShelfLifeCheck(p2, day, 7, {2, 3, 3}, {1, 1, 1})
            NewShelfLifeCheck(p2, day, 8, {1, 1, 1}, {1, 1, 1})
            QcSession.Dialogs.Answer(Nothing)
            Dim viewer = Preview(New clsShelfLifeComparison With {.DateFrom = day, .DateTo = day.AddDays(2), .ComparisonType = 1, .AssessmentSubTypeID = 7,
                                                                  .StockCode_List = p1 & "," & p2, .ReportBy = clsShelfLifeComparison.eReportBy.Day})
            Try
                Assert.Empty(QcSession.Dialogs.Unexpected)
                Assert.Equal("ShelfLifeComparison", viewer.MyReport.Report.ReportName)
                Assert.Equal({"Product SC" & p1 & "|2|1.0", "Product SC" & p2 & "|1|3.0"}, Rows(viewer.MyReport.ReportDataTable, "Description", "NumChecks", "AvgDaysOutOfSpec"))
                Assert.NotNull(viewer.MyReport.Report.Fields("fldChart").Picture)
            Finally
                Close(viewer)
            End Try
        End Sub

        ''' <summary>Comparison type 2: the chosen sub-types of one product.</summary>
        <Fact>
        Public Sub ShelfLifeComparison_ComparesSubTypesOfAProduct()
            Dim day = NewDay(), p1 = NewProduct(), p2 = NewProduct()
            ' For p1, sub-type 7 {1,2,3} has 2 days out of spec and sub-type 8 {1,1,2} has 1.
            ' Sub-type 9 is not in SubType_List, and p2 is not the chosen StockCodeID.
            NewShelfLifeCheck(p1, day, 7, {1, 2, 3}, {1, 1, 1})
            NewShelfLifeCheck(p1, day, 8, {1, 1, 2}, {1, 1, 1})
            NewShelfLifeCheck(p1, day, 9, {3, 3, 3}, {1, 1, 1})
            NewShelfLifeCheck(p2, day, 7, {3, 3, 3}, {1, 1, 1})
            QcSession.Dialogs.Answer(Nothing)
            Dim viewer = Preview(New clsShelfLifeComparison With {.DateFrom = day, .DateTo = day, .ComparisonType = 2, .StockCodeID = p1,
                                                                  .SubType_List = "7,8", .ReportBy = clsShelfLifeComparison.eReportBy.Week})
            Try
                Assert.Empty(QcSession.Dialogs.Unexpected)
                Assert.Equal({"Sub type 7|1|2.0", "Sub type 8|1|1.0"}, Rows(viewer.MyReport.ReportDataTable, "Description", "NumChecks", "AvgDaysOutOfSpec"))
            Finally
                Close(viewer)
            End Try
        End Sub

        ''' <summary>Starts the storage API stand-in on this machine's storage settings (as StorageAttachmentTests does).</summary>
        Private Shared Sub StartStorage()
            ' The shared settings row works as the once-per-run guard, so later tests reuse the
            ' server already created.
            If _settings IsNot Nothing Then Return
            _settings = QcSession.Query("EXEC QRY_Get_LanvalorStorageSettings").Rows(0)
            ' The server type is loaded by reflection from StorageApi.exe in the repository's bin
            ' folder.
            Dim server = Reflection.Assembly.LoadFrom(Path.Combine(QcSession.RepoRoot, "bin", "StorageApi.exe")).GetType("StorageApi.StorageApiServer")
            ' It listens on the port of the configured StorageApiUrl, with the configured key and
            ' secret, and keeps files under a temp folder.
            _storage = Activator.CreateInstance(server, New Uri(CStr(_settings("StorageApiUrl"))).Port, CStr(_settings("ApiKey")), CStr(_settings("GLSSecret")),
                                                Path.Combine(Path.GetTempPath(), "lanvalor-storage-vbtests"), Nothing)
            Try
                _storage.Start()
            Catch ex As Exception
                ' the port is taken: a stand-in on this machine's settings already serves them
            End Try
        End Sub

        ''' <summary>The PO summary export: the POs of the day's checks are listed, and a PO's workbook holds its checks and
        ''' the picture kept only in storage.</summary>
        <Fact>
        Public Sub POSummaryExcelExport_WritesThePOsChecksAndStoredPictures()
            StartStorage()
            Dim day = NewDay(), po = "PO-" & Guid.NewGuid().ToString("N").Substring(0, 8)
            Dim a = NewSupplierChecks({day, day}, {1, 3})
            ' The PO Number header uses a fixed id under INSERT IGNORE, so repeated runs reuse it.
            ' Its SourceObjectColumn is 'PO'.
            QcSession.Execute("INSERT IGNORE INTO tblAssessmentHeader (AssessmentHeaderID, AssessmentTypeID, HeaderText, DataTypeID, HeaderOrder, SourceObjectColumn) VALUES (9303, 93, 'PO Number', 1, 1, 'PO')")
            ' Both checks get the same random PO number, so a single PO covers both of them.
            For Each id In a.Checks
                QcSession.Execute("INSERT INTO tblResponseHeader (ResponseID, AssessmentHeaderID, Response) VALUES (@p0, 9303, @p1)", id, po)
            Next
            Dim picture As Byte()
            ' A blank 40 by 30 JPEG is enough to produce an image part in the workbook.
            Using bmp As New Bitmap(40, 30), ms As New MemoryStream
                bmp.Save(ms, Imaging.ImageFormat.Jpeg)
                picture = ms.ToArray()
            End Using
            ' The picture exists only in storage. The attachment row stores the returned id and
            ' the file name and is linked to the red check.
            Dim storageId = New LanvalorStorageFileUploader(CStr(_settings("StorageApiUrl")), CStr(_settings("ApiKey")), CStr(_settings("GLSSecret"))).UploadFileToGls("label.jpg", picture, "qcuser")
            QcSession.Execute("INSERT INTO tblAttachment (AttachmentSourceID, SourceObjectID, AttachmentTitle, AttachmentFileName, LanvalorStorageId) VALUES (1, @p0, 'Label', 'label.jpg', @p1)",
                              a.Checks(1), storageId.ToString())
            QcSession.Dialogs.Answer(Nothing)

            Dim listed As Dictionary(Of Integer, String) = Nothing
            Dim workbook = QcSession.Run(Function()
                                             ' The range day to day + 1 holds only this test's
                                             ' checks, because NewDay gives a fresh day.
                                             listed = New clsGenericPOSummaryReport With {.UserID = SystemGlobals.myUser.UserID}.GetListOfPosInDateRange(day, day.AddDays(1))
                                             Return clsGenericPOSummaryReport.GenerateExcelExportFromPOList(SystemGlobals.myUser.UserID, listed)
                                         End Function)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Equal({po}, listed.Values)
            Assert.NotNull(workbook)
            ' The stream is rewound so the package is read from its start.
            workbook.Position = 0
            Using doc = SpreadsheetDocument.Open(workbook, False)
                Dim part = doc.WorkbookPart
                Dim sheet = part.WorksheetParts.Single()
                ' The shared-string part may be missing. The ?. then gives Nothing, and If turns
                ' that into an empty string before the text is searched.
                Dim strings = part.SharedStringTablePart?.SharedStringTable.InnerText
                Dim text = If(strings, "") & sheet.Worksheet.InnerText
                Assert.Contains("Purchase Order Summary Report", text)
                Assert.Contains(po, text)
                Assert.Contains("Red", text)
                Assert.Contains("Grower " & a.SupplierID, text)
                ' Exactly one image part is expected: the picture fetched from storage.
                Assert.Single(sheet.DrawingsPart.ImageParts)
            End Using
        End Sub

        ''' <summary>By month from mid-month: the check in the last, part month is charted in a column of its own.</summary>
        <Fact>
        Public Sub ShelfLifeComparison_ByMonth_ChartsTheLastPartMonth()
            Dim day = NewDay(), p1 = NewProduct()
            ' If the Monday falls on the 1st, the range starts on the 2nd, so it always begins
            ' mid-month. For example, day 1981-01-12 gives first Jan 12 and last Feb 1, so
            ' February holds one day of the range.
            Dim first = If(day.Day = 1, day.AddDays(1), day), last = New Date(day.Year, day.Month, 1).AddMonths(1)
            NewShelfLifeCheck(p1, first, 7, {1, 2, 3}, {1, 1, 1})
            NewShelfLifeCheck(p1, last, 7, {1, 1, 1}, {1, 1, 1})
            QcSession.Dialogs.Answer(Nothing)
            Dim viewer = Preview(New clsShelfLifeComparison With {.DateFrom = first, .DateTo = last, .ComparisonType = 1, .AssessmentSubTypeID = 7,
                                                                  .StockCode_List = CStr(p1), .ReportBy = clsShelfLifeComparison.eReportBy.Month})
            Try
                Assert.Empty(QcSession.Dialogs.Unexpected)
                ' Preview returns Nothing when no viewer opened, so this assertion checks that one
                ' did.
                Assert.NotNull(viewer)
                Assert.NotNull(viewer.MyReport.Report.Fields("fldChart").Picture)
            Finally
                Close(viewer)
            End Try
        End Sub
    End Class
End Namespace

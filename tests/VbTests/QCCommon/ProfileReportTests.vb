Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>The product and supplier profile reports from their parameter screens (frmPrintProductProfile,
    ''' frmPrintSupplierProfile): the completed checks of the product / supplier in the period, counted by flag, with their
    ''' stock codes, questions and latest rejections.</summary>
    <Collection("QC")>
    Public Class ProfileReportTests
        ''' <summary>
        ''' Every test starts from a started session and a signed-in admin user. Start does its
        ''' setup only on its first call.
        ''' </summary>
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        ''' <summary>A new supplier and product (stock code) of their own, each with the given checks (flags) today.</summary>
        Friend Shared Function NewSupplierProduct(ParamArray flags As Integer()) As (SupplierID As Integer, StockCodeID As Integer, StockCode As String, Checks As List(Of Integer))
            ' One id above the highest stock code, the highest supplier and 20000, so n is free in
            ' both tables; for example, max stock code 20005 and max supplier 150 give 20006.
            Dim n = CInt(QcSession.Scalar("SELECT GREATEST(COALESCE(MAX(StockCodeID), 0), (SELECT COALESCE(MAX(SupplierID), 0) FROM tblSupplier), 20000) + 1 FROM tblStockCode"))
            Dim code = "SC" & n
            ' The same n serves as StockCodeID and SupplierID, which is why the returned tuple
            ' carries n twice.
            QcSession.Execute("INSERT INTO tblStockCode (StockCodeID, StockCode, StockCodeDescription) VALUES (@p0, @p1, @p2)", n, code, "Product " & code)
            QcSession.Execute("INSERT INTO tblSupplier (SupplierID, SupplierCode, SupplierName) VALUES (@p0, @p1, @p2)", n, "S" & n, "Grower " & n)
            ' Header 9102 holds the product answer per check; IGNORE lets every call share it, as
            ' with header 9101.
            QcSession.Execute("INSERT IGNORE INTO tblAssessmentHeader (AssessmentHeaderID, AssessmentTypeID, HeaderText, DataTypeID, DataLookupID, HeaderOrder) VALUES (9102, 1, 'Product', 9, 2, 2)")
            QcSession.Execute("INSERT IGNORE INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, QuestionOrder) VALUES (9101, 1, 'Pulp temperature', 8, 1)")
            Dim ids As New List(Of Integer)
            ' One check per flag, in order, so Checks(i) is the check given flags(i).
            For Each flag In flags
                Dim id = OverrideTests.NewCheck()
                ' The comment becomes "Flag " followed by the flag id; the print test looks for
                ' "Flag 3" on the page.
                QcSession.Execute("UPDATE tblResponse SET Actual_QAFlagID = @p1, Comments = CONCAT('Flag ', @p1) WHERE ResponseID = @p0", id, flag)
                ' Moves the supplier header row made by NewCheck from source 1 to the new
                ' supplier.
                QcSession.Execute("UPDATE tblResponseHeader SET SourceID = @p1 WHERE ResponseID = @p0", id, n)
                QcSession.Execute("INSERT INTO tblResponseHeader (ResponseID, AssessmentHeaderID, Response, SourceID) VALUES (@p0, 9102, @p1, @p2)", id, code, n)
                ' Each check answers the question with 6 under its own flag, so the question
                ' subreport's red count equals the number of checks given flag 3.
                QcSession.Execute("INSERT INTO tblResponseQuestion (ResponseID, AssessmentQuestionID, Response_Numeric, QAFlagID) VALUES (@p0, 9101, 6, @p1)", id, flag)
                ids.Add(id)
            Next
            Return (n, n, code, ids)
        End Function

        ''' <summary>
        ''' The report's first row as key|checks|green|amber|red; flags 1,3,3 give code|3|1|0|2.
        ''' </summary>
        Private Shared Function Summary(viewer As frmViewReport, key As String) As String
            Dim r = viewer.MyReport.ReportDataTable.Rows(0)
            Return String.Join("|", r(key), r("NumChecks"), r("NumGreen"), r("NumAmber"), r("NumRed"))
        End Function

        Private Shared Function Subreport(viewer As frmViewReport, name As String) As DataTable
            ' First throws when no subreport has that name.
            Return viewer.MyReport.SubReports.First(Function(s) s.SubReportName = name).SubReportDataTable
        End Function

        <Fact>
        Public Sub ProductProfile_CountsTheProductsChecksByFlag()
            ' Flags 1,3,3: one green check and two red ones.
            Dim p = NewSupplierProduct(1, 3, 3)
            ' With no handler, any dialog the screens open is cancelled and recorded in
            ' Unexpected.
            QcSession.Dialogs.Answer(Nothing)
            Dim result As New List(Of String)
            QcSession.Run(Sub()
                              Dim f As New frmPrintProductProfile
                              f.Show()
                              Assert.Equal("Stock Code", DialogDriver.Ctl(Of UltraComboEditor)(f, "cboReportOn").Text)
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboProduct").Value = p.StockCodeID
                              ' Asks for one latest rejection; of the two red checks, the expected
                              ' list holds only Checks(2), the later one.
                              DialogDriver.Ctl(Of NumericUpDown)(f, "numRejections").Value = 1
                              DialogDriver.Ctl(Of Button)(f, "btnPreview").PerformClick()
                              ' The viewer opened by Preview is taken as the last open
                              ' frmViewReport.
                              Dim viewer = Application.OpenForms.OfType(Of frmViewReport)().Last()
                              Assert.Equal("ProductProfile", viewer.MyReport.Report.ReportName)
                              result.Add(Summary(viewer, "Product"))
                              result.Add(String.Join(",", Subreport(viewer, "ProductProfile_SubQuestions").AsEnumerable().Select(Function(r) r("QuestionText") & "=" & r("NumRed"))))
                              result.Add(String.Join(",", Subreport(viewer, "ProductProfile_SubRejections").AsEnumerable().Select(Function(r) r("ResponseID"))))
                              ' Only the row count of the stock-code breakdown is checked;
                              ' reporting on a stock code should leave it empty.
                              result.Add(Subreport(viewer, "ProductProfile_SubStockCode").Rows.Count.ToString())
                              viewer.Close()
                              f.Close()
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Equal({p.StockCode & "|3|1|0|2", "Pulp temperature=2", p.Checks(2).ToString(), "0"}, result)   ' latest 1 rejection; no stock-code breakdown on a stock code
        End Sub

        ''' <summary>The profile's questions and latest rejections print one under another, their headings over no
        ''' other text; the stock codes, which have no rows here, print nothing.</summary>
        <Fact>
        Public Sub ProductProfile_PrintsItsSubreportsOneUnderAnother()
            ' A single red check is enough to give both the question and the rejection subreport a
            ' row.
            Dim p = NewSupplierProduct(3)
            QcSession.Dialogs.Answer(Nothing)
            Dim texts As List(Of (Text As String, Box As Drawing.RectangleF)) = Nothing
            QcSession.Run(Sub()
                              Dim f As New frmPrintProductProfile
                              f.Show()
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboProduct").Value = p.StockCodeID
                              DialogDriver.Ctl(Of Button)(f, "btnPreview").PerformClick()
                              Dim viewer = Application.OpenForms.OfType(Of frmViewReport)().Last()
                              ' Collected on the UI thread before the viewer closes, since the
                              ' report belongs to it.
                              texts = ResponseReportTests.PageTexts(viewer.MyReport.Report)
                              viewer.Close()
                              f.Close()
                          End Sub)
            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Superset({"Questions", "Latest Rejections", "Pulp temperature", "Flag 3"}.ToHashSet(), texts.Select(Function(t) t.Text).ToHashSet())
            Assert.DoesNotContain(texts, Function(t) t.Text = "Stock Codes")      ' no breakdown by stock code on a stock code: not headed
            ' Each text box intersects at least itself, so a count above 1 means two texts overlap
            ' on the page, i.e. subreports printed over each other.
            Assert.Empty(texts.Where(Function(a) texts.LongCount(Function(b) b.Box.IntersectsWith(a.Box)) > 1))
        End Sub

        <Fact>
        Public Sub SupplierProfile_CountsTheSuppliersChecksByFlag()
            ' Flags 1,2,3 give one check each of green, amber and red.
            Dim p = NewSupplierProduct(1, 2, 3)
            QcSession.Dialogs.Answer(Nothing)
            Dim result As New List(Of String)
            QcSession.Run(Sub()
                              Dim f As New frmPrintSupplierProfile
                              f.Show()
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboSupplier").Value = p.SupplierID
                              ' Limits the profile to assessment type 1, the type of every check
                              ' NewCheck makes.
                              DialogDriver.Ctl(Of ctlAssessmentTypeSelect)(f, "uxAssessmentTypes").AssessmentTypeIDs = New List(Of Integer) From {1}
                              DialogDriver.Ctl(Of Button)(f, "btnPreview").PerformClick()
                              Dim viewer = Application.OpenForms.OfType(Of frmViewReport)().Last()
                              Assert.Equal("SupplierProfile", viewer.MyReport.Report.ReportName)
                              result.Add(Summary(viewer, "Supplier"))
                              result.Add(String.Join(",", Subreport(viewer, "SupplierProfile_SubStockCode").AsEnumerable().Select(Function(r) r("StockCode") & "=" & r("NumChecks"))))
                              result.Add(String.Join(",", Subreport(viewer, "SupplierProfile_SubRejections").AsEnumerable().Select(Function(r) r("ResponseID"))))
                              viewer.Close()
                              f.Close()
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            ' All three checks fall under the one stock code, and the latest rejection is
            ' Checks(2), the red check.
            Assert.Equal({"Grower " & p.SupplierID & "|3|1|1|1", p.StockCode & "=3", p.Checks(2).ToString()}, result)
        End Sub
    End Class
End Namespace

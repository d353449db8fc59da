Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>The response report (clsResponseReport) of a check, opened from View Responses (frmViewResponses): the check
    ''' with its supplier and product, its header and question answers and its QC actions; the user's name withheld when
    ''' the configuration says so.</summary>
    <Collection("QC")>
    Public Class ResponseReportTests
        ''' <summary>
        ''' xUnit builds a new instance of the class for each test, so every test starts with a
        ''' started session and a signed-in user.
        ''' </summary>
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        ''' <summary>A check with a stock-code header, a question answered and one QC action taken.</summary>
        Private Shared Function CheckWithAnswers() As Integer
            ' Builds on a new check from OverrideTests.NewCheck. The INSERT IGNORE rows have fixed
            ' ids, so a later call skips them as duplicates, while the response rows are inserted
            ' again for each new check id.
            Dim id = OverrideTests.NewCheck()
            QcSession.Execute("INSERT IGNORE INTO tblStockCode (StockCodeID, StockCode, StockCodeDescription) VALUES (9101, 'STRAW250', 'Strawberries 250g')")
            QcSession.Execute("INSERT IGNORE INTO tblAssessmentHeader (AssessmentHeaderID, AssessmentTypeID, HeaderText, DataTypeID, DataLookupID, HeaderOrder) VALUES (9102, 1, 'Product', 9, 2, 2)")
            ' The header answer keeps the code text and, as SourceID, the stock code row 9101
            ' inserted above; 'Strawberries 250g', which the first test expects as the check's
            ' Product, exists only in that row.
            QcSession.Execute("INSERT INTO tblResponseHeader (ResponseID, AssessmentHeaderID, Response, SourceID) VALUES (@p0, 9102, 'STRAW250', 9101)", id)
            QcSession.Execute("INSERT IGNORE INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, QuestionOrder) VALUES (9101, 1, 'Pulp temperature', 8, 1)")
            ' One numeric answer of 4.5 with flag 1 and a comment; the first test reads these back
            ' as the question sub-report row, with flag 1 printed as Green.
            QcSession.Execute("INSERT INTO tblResponseQuestion (ResponseID, AssessmentQuestionID, Response_Numeric, QAFlagID, QuestionComment) VALUES (@p0, 9101, 4.5, 1, 'Probe 3')", id)
            ' The action is taken by user 1, which the first test expects as 'QC Administrator',
            ' while the check itself prints 'QC Inspector'.
            QcSession.Execute("INSERT INTO tblResponseAction (ResponseID, QAActionID, Comments, Action_QAFlagID, UserID) VALUES (@p0, 2, 'Concession agreed with buyer', 2, 1)", id)
            Return id
        End Function

        ''' <summary>
        ''' Opens the report the way a user does: list the checks, make the check's row active,
        ''' press View Report. It returns whichever report viewer opened, or Nothing if none did.
        ''' </summary>
        Private Shared Function ViewReport(id As Integer) As frmViewReport
            Dim viewer As frmViewReport = Nothing
            QcSession.Run(Sub()
                              ' Loads the same screen permissions that opening View Responses from
                              ' its menu loads.
                              SystemGlobals.myUser.LoadScreenPermissions(106)
                              Dim f As New frmViewResponses
                              f.Show()
                              ' Value 1 picks the view that lists this check, so its row is in
                              ' gridResponses.
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboView").Value = 1
                              Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridResponses")
                              ' Making a cell of the check's row active is what the toolbar button
                              ' acts on; First throws if the check is not listed, which fails the
                              ' test here rather than in the report asserts.
                              grid.ActiveCell = grid.Rows.Cast(Of UltraGridRow).First(Function(r) CInt(r.Cells("ResponseID").Value) = id).Cells("ResponseID")
                              DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnViewReport").PerformClick()
                              ' The viewer stays open after the list form is closed. LastOrDefault
                              ' takes the most recently opened viewer and gives Nothing when the
                              ' click opened none; the caller asserts against that.
                              viewer = Application.OpenForms.OfType(Of frmViewReport)().LastOrDefault()
                              f.Close()
                          End Sub)
            Return viewer
        End Function

        <Fact>
        Public Sub ResponseReport_ShowsTheCheckWithItsAnswersAndActions()
            Dim id = CheckWithAnswers()
            ' No dialog is expected; Dialogs.Unexpected is checked empty once the report has been
            ' read.
            QcSession.Dialogs.Answer(Nothing)
            ' Results are copied out of the Run block into these locals, so the asserts run after
            ' the viewer is closed and outside the UI thread work.
            Dim main As DataTable = Nothing, sub1 As New Dictionary(Of String, DataTable), pages As String = Nothing
            Dim viewer = ViewReport(id)
            QcSession.Run(Sub()
                              Assert.NotNull(viewer)
                              Assert.Equal("ResponseReport", viewer.MyReport.Report.ReportName)
                              main = viewer.MyReport.ReportDataTable
                              ' Sub-report tables are keyed by name; two sub-reports with the same
                              ' name would leave only the last one's table.
                              For Each s In viewer.MyReport.SubReports
                                  sub1(s.SubReportName) = s.SubReportDataTable
                              Next
                              ' The page count label is expected to read 'of 1': the whole check
                              ' fits on one page.
                              pages = DialogDriver.Ctl(Of ToolStripLabel)(viewer, "lblPageCount").Text
                              viewer.Close()
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            ' Single fails on zero or several rows, so one check must give exactly one main report
            ' row.
            Dim r = main.Rows.Cast(Of DataRow).Single()
            ' The seven fields are joined with '|' and compared in one assert, so a failure shows
            ' the whole row at once.
            Assert.Equal(String.Join("|", id, "Intake Check", "Greenfield Growers", "STRAW250", "Strawberries 250g", "QC Inspector", "Green"),
                         String.Join("|", r("ResponseID"), r("AssessmentType"), r("Supplier"), r("StockCode"), r("Product"), r("FullName"), r("QAFlag")))
            ' The header rows come in this order: the Supplier header of the check from NewCheck,
            ' then the Product header added with HeaderOrder 2. The Product header shows the
            ' stored code STRAW250, not its description.
            Assert.Equal({"Supplier=Greenfield Growers", "Product=STRAW250"}, sub1("ResponseReport_SubHeader").AsEnumerable().Select(Function(h) h("HeaderText") & "=" & h("HeaderValue")))
            ' Takes the values at positions 1, 2, 4 and 6 of the first question row (the indexed
            ' Where overload), expected as text, value, flag and comment. Any change to the
            ' sub-report's column order breaks this.
            Assert.Equal("Pulp temperature|4.5|Green|Probe 3", String.Join("|", sub1("ResponseReport_SubQuestions").Rows(0).ItemArray.Where(Function(v, i) {1, 2, 4, 6}.Contains(i))))
            ' The single action row: action 2 prints as its name, Action_QAFlagID 2 as Amber, and
            ' user 1 as QC Administrator.
            Assert.Equal("Accept with concession|Amber|Concession agreed with buyer|QC Administrator",
                         String.Join("|", sub1("ResponseReport_SubActions").AsEnumerable().Select(Function(a) String.Join("|", a("QAAction"), a("QAFlag"), a("Comments"), a("FullName")))))
            Assert.Equal("of 1", pages)
        End Sub

        ''' <summary>The texts the report lays onto its pages, with their boxes (twips).</summary>
        Friend Shared Function PageTexts(rpt As C1.C1Report.C1Report) As List(Of (Text As String, Box As Drawing.RectangleF))
            ' Reads the private 'pages' field of C1Report by reflection, then the Items field of
            ' each page and the Text and Rect fields of each item. If a field is renamed, GetField
            ' returns Nothing and the call throws.
            Dim all As New List(Of (String, Drawing.RectangleF))
            For Each pg In DirectCast(GetType(C1.C1Report.C1Report).GetField("pages", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(rpt), IEnumerable)
                For Each it In DirectCast(pg.GetType().GetField("Items").GetValue(pg), IEnumerable)
                    Dim text = CStr(it.GetType().GetField("Text").GetValue(it))
                    ' CStr of a Nothing Text gives Nothing, which VB compares equal to "", so
                    ' items without text are skipped as well.
                    If text <> "" Then all.Add((text, DirectCast(it.GetType().GetField("Rect").GetValue(it), Drawing.RectangleF)))
                Next
            Next
            Return all
        End Function

        ''' <summary>The check report lays its sections one under another, each with its data: the footer answers and the QC
        ''' action under the questions, no field printed as its placeholder and no text over another.</summary>
        <Fact>
        Public Sub ResponseReport_PrintsEachSectionInItsPlaceWithItsData()
            Dim id = CheckWithAnswers()
            ' There are two footers: a text answer and a boolean one. The boolean's stored 1 is
            ' expected on the page as 'Yes'.
            QcSession.Execute("INSERT IGNORE INTO tblAssessmentFooter (AssessmentFooterID, AssessmentTypeID, FooterText, DataTypeID, FooterOrder) VALUES (9101, 1, 'Driver name', 1, 1), (9102, 1, 'Seals intact', 2, 2)")
            QcSession.Execute("INSERT INTO tblResponseFooter (ResponseID, AssessmentFooterID, Response, Footer_Boolean) VALUES (@p0, 9101, 'J. Mwangi', NULL), (@p0, 9102, NULL, 1)", id)
            QcSession.Dialogs.Answer(Nothing)
            Dim texts As List(Of (Text As String, Box As Drawing.RectangleF)) = Nothing
            Dim viewer = ViewReport(id)
            QcSession.Run(Sub()
                              texts = PageTexts(viewer.MyReport.Report)
                              viewer.Close()
                          End Sub)
            Assert.Empty(QcSession.Dialogs.Unexpected)
            Dim shown = texts.Select(Function(t) t.Text).ToList()
            ' Superset needs every listed text somewhere on the pages and allows extra ones;
            ' comparing as sets ignores order and repeats.
            Assert.Superset({"Pulp temperature", "Driver name", "J. Mwangi", "Seals intact", "Yes", "Concession agreed with buyer"}.ToHashSet(), shown.ToHashSet())
            ' Any text that begins with '[' fails the test, including a data value that happens to
            ' begin that way.
            Assert.DoesNotContain(shown, Function(t) t.StartsWith("["))
            ' Every box intersects itself, so a count above 1 means an overlap with another box.
            ' IntersectsWith uses strict comparisons: (0,0,100,20) and (0,20,100,20) only touch
            ' and pass, while (0,0,100,20) and (0,10,100,20) fail. A zero-width box does not even
            ' intersect itself, so it is never flagged.
            Assert.Empty(texts.Where(Function(a) texts.LongCount(Function(b) b.Box.IntersectsWith(a.Box)) > 1))
        End Sub

        ''' <summary>Option 142 (HideUserDetailsOnQCCheckReport) withholds who did the check and who took each action.</summary>
        <Fact>
        Public Sub ResponseReport_HidesUserNamesWhenConfigured()
            Dim id = CheckWithAnswers()
            ' The option is set for this test only; Finally puts it back to NULL even when an
            ' assert fails, so later tests in the collection see it unset.
            QcSession.Execute("UPDATE tblConfig SET OptionValue = '1' WHERE OptionID = 142")
            QcSession.Run(Sub() Call New clsCache(Of Object)("Config").Clear())         ' clsConfig keeps options in this cache
            Try
                QcSession.Dialogs.Answer(Nothing)
                Dim names As String = Nothing
                Dim viewer = ViewReport(id)
                QcSession.Run(Sub()
                                  names = CStr(viewer.MyReport.ReportDataTable.Rows(0)("FullName")) & "|" &
                                          CStr(viewer.MyReport.SubReports.First(Function(s) s.SubReportName = "ResponseReport_SubActions").SubReportDataTable.Rows(0)("FullName"))
                                  viewer.Close()
                              End Sub)
                Assert.Empty(QcSession.Dialogs.Unexpected)
                ' Both names are expected as empty strings, joined as '|'. CStr of DBNull throws,
                ' so a NULL FullName fails the test instead of passing.
                Assert.Equal("|", names)
            Finally
                QcSession.Execute("UPDATE tblConfig SET OptionValue = NULL WHERE OptionID = 142")
                ' The cache is cleared again after the reset, so later tests don't get the
                ' option's value from the cache.
                QcSession.Run(Sub() Call New clsCache(Of Object)("Config").Clear())
            End Try
        End Sub
    End Class
End Namespace

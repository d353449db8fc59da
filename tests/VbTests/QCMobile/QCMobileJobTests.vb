Imports System.IO
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Cust.Flamingo
Imports Lanvalor.QC.Mobile
Imports VbTests.QCCommon
Imports Xunit

Namespace QCMobile

    ''' <summary>QC Mobile's jobs (012 Lanvalor.QC.Mobile.exe, 003 Flamingo plug-in) through its own screens.</summary>
    Public Class QCMobileJobTests
        Inherits MobileTest

        Private Shared Function MenuItems(items As ToolStripItemCollection) As IEnumerable(Of ToolStripItem)
            Return items.Cast(Of ToolStripItem).SelectMany(Function(i) {i}.Concat(If(TypeOf i Is ToolStripDropDownItem, MenuItems(DirectCast(i, ToolStripDropDownItem).DropDownItems), Enumerable.Empty(Of ToolStripItem))))
        End Function

        <Fact>
        Public Sub SignedIn_MainWindowShowsMenuFromDatabaseAndStatusBar()
            QcSession.Dialogs.Answer(Function(d) False)
            QcSession.Run(Sub()
                              Dim f As New frmMain
                              Try
                                  f.Show()
                                  Dim items = MenuItems(DialogDriver.Ctl(Of ToolStrip)(f, "tsMain").Items).Select(Function(i) i.Text).ToList()
                                  Assert.Contains("Checks", items)
                                  Assert.Contains("Intake Check", items)
                                  Assert.Contains("Batch Checks", items)
                                  Assert.Contains("Trace AWB Report", items)
                                  Assert.Contains("QC Administrator", DialogDriver.Ctl(Of ToolStripDropDownButton)(f, "tbtnUser").Text)
                                  Assert.Contains("127.0.0.1." & Database, DialogDriver.Ctl(Of ToolStripStatusLabel)(f, "tlblConnection").Text)
                              Finally
                                  f.Dispose()
                              End Try
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
        End Sub

        <Fact>
        Public Sub TraceReport_AwbOfTheWeekListsItsSupplierAndPreviewsItsChecks()
            Dim preview As Form = Nothing
            Dim rows As DataTable = Nothing
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d IsNot frmPrintTraceReport Then Return False
                                         Dim awb = DialogDriver.Ctl(Of UltraComboEditor)(d, "cboSupplierRef")
                                         Assert.Contains("176-12345675", awb.Items.Cast(Of Infragistics.Win.ValueListItem).Select(Function(i) i.DisplayText))
                                         awb.Value = "176-12345675"
                                         Dim suppliers = DialogDriver.Ctl(Of UltraComboEditor)(d, "cboSupplier")
                                         Assert.Equal({"All", "Flamingo Farms Kenya"}, suppliers.Items.Cast(Of Infragistics.Win.ValueListItem).Select(Function(i) i.DisplayText).ToArray())
                                         suppliers.SelectedIndex = 0
                                         DialogDriver.Ctl(Of Button)(d, "btnPreview").PerformClick()
                                         preview = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o.GetType.Name = "frmViewReport")
                                         If preview IsNot Nothing Then rows = DirectCast(preview, frmViewReport).MyReport.ReportDataTable
                                         d.Close()
                                         Return True
                                     End Function)
            QcSession.Run(Sub()
                              Dim host As New Form With {.IsMdiContainer = True}
                              host.Show()
                              SystemGlobals.myForms.SetMDIForm(host)
                              Try
                                  ' The report's menu row: "Lanvalor.QC.Cust.Flamingo.dll;frmPrintTraceReport;False".
                                  SystemGlobals.myForms.Show("Lanvalor.QC.Cust.Flamingo.dll", "frmPrintTraceReport", False)
                              Finally
                                  preview?.Dispose()
                                  host.Dispose()
                              End Try
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.NotNull(rows)
            Dim check = rows.Rows.Cast(Of DataRow).Single()
            Assert.Equal("Flamingo Farms Kenya", check("SupplierName"))
            Assert.Equal("AVO-HASS-22", check("StockCode"))
            Assert.Equal("Green", check("QAFlag"))
        End Sub

        <Fact>
        Public Sub Check_HeaderListsTheCheck_StartLoadsItsQuestions_CompleteSavesIt()
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            Dim listed As Integer = -1, questions As DataTable = Nothing
            QcSession.Dialogs.Answer(Function(d) TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveComplete") AndAlso DialogDriver.Reply(d, DialogResult.OK))
            QcSession.Run(Sub()
                              Dim host As New Form With {.IsMdiContainer = True}
                              host.Show()
                              SystemGlobals.myForms.SetMDIForm(host)
                              Try
                                  ' The check's menu row: "Lanvalor.QC.Mobile.exe;frmAssessment;True;AssessmentTypeID=1".
                                  SystemGlobals.myForms.CustomAction = "AssessmentTypeID=1"
                                  SystemGlobals.myForms.Show("Lanvalor.QC.Mobile.exe", "frmAssessment", True)
                                  Dim f = host.MdiChildren.Single()
                                  For Each r As DataRow In DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridHeader").DataSource, DataTable).Rows
                                      Select Case CInt(r("AssessmentHeaderID"))
                                          Case 1 : r("Response") = 2 : r("ResponseText") = "Flamingo Farms Kenya"
                                          Case 2 : r("Response") = 1 : r("ResponseText") = "AVO-HASS-22"
                                          Case 3 : r("Response") = awb : r("ResponseText") = awb
                                          Case 4 : r("Response") = "300" : r("ResponseText") = "300"
                                      End Select
                                  Next
                                  DialogDriver.Ctl(Of Button)(f, "btnGetAssessments").PerformClick()
                                  Dim checks = DialogDriver.Ctl(Of UltraComboEditor)(f, "cboAssessment")
                                  listed = checks.Items.Count
                                  checks.SelectedIndex = 0
                                  DialogDriver.Ctl(Of Button)(f, "btnStartAssessment").PerformClick()
                                  questions = DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment").DataSource, DataTable)
                                  For Each r As DataRow In questions.Rows
                                      Select Case CInt(r("AssessmentQuestionID"))
                                          Case 1 : r("Response") = "AVO-0042"
                                          Case 2 : r("Response") = 1
                                          Case 7 : r("Response") = 20
                                          Case 8 : r("Response") = 6.5
                                      End Select
                                  Next
                                  DialogDriver.Ctl(Of RadioButton)(f, "radQAGreen").Checked = True
                                  DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnComplete").PerformClick()
                              Finally
                                  host.Dispose()
                              End Try
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.Equal(1, listed)
            Assert.Equal(Enumerable.Range(1, 10), questions.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("AssessmentQuestionID"))))
            Dim saved = Query("SELECT r.ResponseID, r.ResponseStatus, r.Actual_QAFlagID, r.UserID FROM tblResponse r JOIN tblResponseHeader h ON h.ResponseID = r.ResponseID WHERE h.Response = @p0", awb)
            Assert.Equal(1, saved.Rows.Count)
            Assert.Equal({1, 1, 1}, {CInt(saved.Rows(0)("ResponseStatus")), CInt(saved.Rows(0)("Actual_QAFlagID")), CInt(saved.Rows(0)("UserID"))})
            ' The typed answers: yes/no, whole number, decimal.
            Dim answers = Query("SELECT AssessmentQuestionID, Response_Boolean, Response_Numeric FROM tblResponseQuestion WHERE ResponseID = @p0 AND AssessmentQuestionID IN (2, 7, 8) ORDER BY AssessmentQuestionID", saved.Rows(0)("ResponseID"))
            Assert.Equal({"2:True:", "7::20", "8::6.5"}, answers.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)) & ":" & If(IsDBNull(r(1)), "", CStr(CBool(r(1)))) & ":" & If(IsDBNull(r(2)), "", CDec(r(2)).ToString("0.##", Globalization.CultureInfo.InvariantCulture))).ToArray())
        End Sub

        <Fact>
        Public Sub NumberPad_KeysMakeTheAnswerAndEnterAcceptsIt()
            QcSession.Dialogs.Answer(Function(d) False)
            Dim result = QcSession.Run(Function()
                                           Using f As New frmNumberPad With {.AllowDecimal = True}
                                               f.Show()
                                               For Each key In {"btn_1", "btn_2", "btn_DP", "btn_5"}
                                                   DialogDriver.Ctl(Of Button)(f, key).PerformClick()
                                               Next
                                               DialogDriver.Ctl(Of Button)(f, "btn_Enter").PerformClick()
                                               Return Tuple.Create(f.DialogResult, f.txtValue.Text)
                                           End Using
                                       End Function)
            Assert.Equal(DialogResult.OK, result.Item1)
            Assert.Equal("12.5", result.Item2)
        End Sub

        <Fact>
        Public Sub TextDialog_EnterKeepsTheTypedComment()
            QcSession.Dialogs.Answer(Function(d) False)
            Dim result = QcSession.Run(Function()
                                           Using f As New frmTextDialog
                                               f.Show()
                                               f.txt.Text = "Two boxes crushed in transit."
                                               DialogDriver.Ctl(Of Button)(f, "btnOK").PerformClick()
                                               Return Tuple.Create(f.DialogResult, f.txt.Text)
                                           End Using
                                       End Function)
            Assert.Equal(DialogResult.OK, result.Item1)
            Assert.Equal("Two boxes crushed in transit.", result.Item2)
        End Sub

        <Fact>
        Public Sub ResponseFailure_ShowsTheGuidanceOffersItsPageAndContinues()
            Dim guidance As New DataTable
            guidance.Columns.Add("GuidanceString") : guidance.Columns.Add("GuidanceURL") : guidance.Columns.Add("ProcedureURL")
            guidance.Rows.Add("Reject fruit softer than 4 kgf.", "http://127.0.0.1/qc/guidance/firmness.html", "")
            QcSession.Dialogs.Answer(Function(d) False)
            Dim seen = QcSession.Run(Function()
                                         Using f As New frmResponseFailure With {.GuidanceDataRow = guidance.Rows(0)}
                                             f.Show()
                                             Dim shown = {DialogDriver.Ctl(Of TextBox)(f, "txtGuidance").Text,
                                                          CStr(DialogDriver.Ctl(Of Button)(f, "btnGuidance").Enabled),
                                                          CStr(DialogDriver.Ctl(Of Button)(f, "btnProcedure").Enabled)}
                                             DialogDriver.Ctl(Of Button)(f, "btnContinue").PerformClick()
                                             Return shown.Concat({f.DialogResult.ToString}).ToArray()
                                         End Using
                                     End Function)
            Assert.Equal({"Reject fruit softer than 4 kgf.", "True", "False", "OK"}, seen)
        End Sub

        <Fact>
        Public Sub Samples_FtaFirmnessReadingsBecomeSamplesFlaggedAgainstTheLimits()
            Dim port = Path.GetTempFileName()
            Environment.SetEnvironmentVariable("FTA_READINGS", port)
            Dim f As frmSamplesDialog = Nothing
            QcSession.Dialogs.Answer(Function(d) False)
            QcSession.Run(Sub()
                              f = SamplesDialog(InstrumentID:=2)
                              f.Show()
                              Dim init = DialogDriver.Ctl(Of Panel)(f, "pnlUserInstrumentActions").Controls.Cast(Of Control).Single(Function(c) c.Name = "btnInstrumentUserInitialize")
                              DirectCast(init, Button).PerformClick()
                          End Sub)
            Try
                ' Three fruit pressed on the tester: green, amber (3 to 4 kgf) and red (outside 4 to 9 kgf).
                File.AppendAllText(port, "6.8" & vbLf & "3.5" & vbLf & "9.6" & vbLf)
                Assert.True(WaitFor(Function() f.SamplesDataTable.Rows.Count = 3), "three readings arrived; seen: " & String.Join("; ", QcSession.Dialogs.Seen))
                Dim flags = QcSession.Run(Function() f.SamplesDataTable.Rows.Cast(Of DataRow).Select(Function(r) Tuple.Create(CDbl(r("Sample_Numeric")), CInt(r("Recommended_QAFlagID")))).ToList())
                Assert.Equal({Tuple.Create(6.8, 1), Tuple.Create(3.5, 2), Tuple.Create(9.6, 3)}, flags.Select(Function(t) Tuple.Create(Math.Round(t.Item1, 1), t.Item2)).ToArray())
                QcSession.Run(Sub() DialogDriver.Ctl(Of Button)(f, "btnEnterSummary").PerformClick())
                Assert.Equal(DialogResult.OK, f.DialogResult)
                Assert.Equal(Math.Round((6.8 + 3.5 + 9.6) / 3, 2), Math.Round(CDbl(f.ReturnValue), 2))
            Finally
                ' Mono's WCF leaves an ambient transaction on the UI thread after the tester's callbacks (reported: a later
                ' connection opened there tries to enlist in it); cleared so the next test's database work is not affected.
                QcSession.Run(Sub()
                                  f.Dispose()
                                  Type.GetType("System.Transactions.Transaction, System.Transactions, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089").GetProperty("Current").SetValue(Nothing, Nothing)
                              End Sub)
                Environment.SetEnvironmentVariable("FTA_READINGS", Nothing)
            End Try
        End Sub

        ''' <summary>The samples dialog for the seeded firmness question (8, decimal, 3 samples minimum, average).</summary>
        Friend Shared Function SamplesDialog(Optional InstrumentID As Integer = 0) As frmSamplesDialog
            Dim samples As New DataTable
            samples.Columns.Add("ResponseSampleID", GetType(Integer))
            samples.Columns.Add("ResponseQuestionID", GetType(Integer))
            samples.Columns.Add("AssessmentQuestionID", GetType(Integer))
            samples.Columns.Add("SampleNo", GetType(Integer))
            samples.Columns.Add("Sample_Numeric", GetType(Double))
            samples.Columns.Add("Sample_Boolean", GetType(Boolean))
            samples.Columns.Add("Recommended_QAFlagID", GetType(Integer))
            Dim questions As New DataTable
            questions.Columns.Add("AssessmentQuestionID", GetType(Integer))
            questions.Columns.Add("Response", GetType(String))
            questions.Columns.Add("Score", GetType(Double))
            questions.Columns.Add("Acceptable_Numeric_Min", GetType(Double))
            questions.Columns.Add("Acceptable_Numeric_Max", GetType(Double))
            questions.Rows.Add(7, "20", 10, 18, 24)
            questions.Rows.Add(8, Nothing, Nothing, 4, 9)
            Dim header As New DataTable
            header.Columns.Add("AssessmentHeaderID", GetType(Integer))
            header.Columns.Add("Response", GetType(String))
            header.Rows.Add(4, "240")
            Return New frmSamplesDialog With {.DataTypeID = 8, .AssessmentQuestionID = 8, .InstrumentID = InstrumentID,
                .SamplesDataTable = samples, .QuestionResponsesDataTable = questions, .HeaderDataTable = header}
        End Function

    End Class

End Namespace

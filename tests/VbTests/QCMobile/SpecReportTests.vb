Imports System.IO
Imports System.Windows.Forms
Imports Lanvalor.QC.Common
Imports VbTests.QCCommon
Imports Xunit

Namespace QCMobile

    ''' <summary>
    ''' The Specification tab (F4) of a check on a device that doesn't sync (spec storage mode 0): the spec of the check's
    ''' assessment is built on the device (011 clsSpecificationReport, layout SpecificationReport, RPT_Specification_*) as
    ''' Assessment_n.pdf in the spec folder and shown. The tab's WebBrowser is Mono's NullBrowser here: the file is checked.
    ''' </summary>
    Public Class SpecReportTests
        Inherits MobileTest

        <Fact>
        Public Sub Spec_OnADeviceThatDoesNotSync_IsBuiltFromTheAssessment()
            Dim folder = Path.Combine(Path.GetTempPath(), "qcmobile-specreport-" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(folder)
            Try
                ' no client id: the device doesn't sync; its spec folder is still the one set for it
                Query("DELETE FROM SYNC_ClientGuid")
                Query("DELETE FROM SYNC_Config WHERE ConfigName IN ('Sync_SpecStorage', 'Sync_SpecLocation')")
                Query("INSERT INTO SYNC_Config (ConfigName, ConfigValue) VALUES ('Sync_SpecLocation', @p0)", folder)
                QcSession.Dialogs.Answer(Function(d) False)
                InCheck(Sub(f)
                            Dim tabs = DialogDriver.Ctl(Of TabControl)(f, "tbcAssessment")
                            tabs.SelectedTab = DialogDriver.Ctl(Of TabPage)(f, "tabSpec")
                        End Sub)
                Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
                ' the spec folder & "\Assessment_1.pdf", as the tab names it
                Dim file = folder & "\Assessment_1.pdf"
                Assert.True(IO.File.Exists(file), "no spec written")
                Dim spec = PdfText(file)
                ' the assessment, the product it checks and its type's header rows
                Assert.Contains("Specification Report", spec)
                Assert.Contains("Avocado arrival check v1 Intake Check", spec)
                Assert.Contains("Stock code AVO-HASS-22 Avocado Hass size 22", spec)
                Assert.Contains("4 Quantity received Whole number", spec)
                ' the questions in order with their acceptable limits, samples and guidance
                Assert.Contains("7 Fruit count per box Whole number 18 to 24", spec)
                Assert.Contains("8 Firmness (kgf) Decimal 4 to 9 3 sample(s), Average, QUARIBEX FTA firmness tester", spec)
                Assert.Contains("Press three fruit per box", spec)
                Assert.InRange(spec.IndexOf("1 Pallet label code Text"), 0, spec.IndexOf("10 Ripeness stage Custom lookup"))
                ' the limits that flag an answer, a sample and the whole check's score
                Assert.Contains("Pallet label code Answer starts with AVO Green 0 Pallet labels start with AVO.", spec)
                Assert.Contains("Packaging intact Answer No Red 50 Reject damaged packaging. Damaged packaging", spec)
                Assert.Contains("Firmness (kgf) Sample 3 to 4 Amber", spec)
                Assert.Contains("Check score Check score at least 40.01 Red", spec)
            Finally
                Query("DELETE FROM SYNC_Config WHERE ConfigName = 'Sync_SpecLocation'")
                QcSession.Dialogs.Answer(Nothing)
                Directory.Delete(folder, True)
            End Try
        End Sub

        ''' <summary>
        ''' The spec on the device is built at most once a day: a file from an earlier day is built again, one from today is
        ''' shown as it is (Mono gives a file's creation time as the earlier of its change and write times).
        ''' </summary>
        <Fact>
        Public Sub Spec_OnADeviceThatDoesNotSync_IsBuiltAgainOnlyOnANewDay()
            Dim folder = Path.Combine(Path.GetTempPath(), "qcmobile-specreport-" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(folder)
            Dim file = Path.Combine(folder, "Assessment_1.pdf")
            Dim kept As Byte() = Nothing
            Try
                Query("DELETE FROM SYNC_ClientGuid")
                Query("DELETE FROM SYNC_Config WHERE ConfigName IN ('Sync_SpecStorage', 'Sync_SpecLocation')")
                Query("INSERT INTO SYNC_Config (ConfigName, ConfigValue) VALUES ('Sync_SpecLocation', @p0)", folder)
                IO.File.WriteAllText(file, "yesterday's spec")
                IO.File.SetLastWriteTime(file, Date.Today.AddDays(-1))
                QcSession.Dialogs.Answer(Function(d) False)
                InCheck(Sub(f)
                            Dim tabs = DialogDriver.Ctl(Of TabControl)(f, "tbcAssessment")
                            tabs.SelectedTab = DialogDriver.Ctl(Of TabPage)(f, "tabSpec")
                            kept = IO.File.ReadAllBytes(file)
                            ' today's file, whatever it holds, is shown again as it is
                            IO.File.WriteAllText(file, "today's spec")
                            tabs.SelectedTab = DialogDriver.Ctl(Of TabPage)(f, "tabAssessment")
                            tabs.SelectedTab = DialogDriver.Ctl(Of TabPage)(f, "tabSpec")
                        End Sub)
                Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
                Assert.Contains("Avocado arrival check v1", PdfText(kept))
                Assert.Equal("today's spec", IO.File.ReadAllText(file))
            Finally
                Query("DELETE FROM SYNC_Config WHERE ConfigName = 'Sync_SpecLocation'")
                QcSession.Dialogs.Answer(Nothing)
                Directory.Delete(folder, True)
            End Try
        End Sub

        ''' <summary>The text a PDF shows, page by page, in the order it is drawn, single-spaced.</summary>
        Private Shared Function PdfText(file As String) As String
            Return PdfText(IO.File.ReadAllBytes(file))
        End Function

        Private Shared Function PdfText(pdf As Byte()) As String
            Dim parts As New List(Of String)
            Using doc = PdfSharp.Pdf.IO.PdfReader.Open(New MemoryStream(pdf), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                For Each page As PdfSharp.Pdf.PdfPage In doc.Pages
                    For Each op In PdfSharp.Pdf.Content.ContentReader.ReadContent(page).OfType(Of PdfSharp.Pdf.Content.Objects.COperator)()
                        If op.OpCode.Name = "Tj" Then parts.Add(DirectCast(op.Operands(0), PdfSharp.Pdf.Content.Objects.CString).Value)
                    Next
                Next
            End Using
            Return Text.RegularExpressions.Regex.Replace(String.Join(" ", parts), "\s+", " ")
        End Function

        ''' <summary>Runs the job in a new intake check (as SpecAndAttachmentTests opens one), in an MDI host as QC Mobile's main window.</summary>
        Private Shared Sub InCheck(job As Action(Of Form))
            ' An outstanding check of an earlier test on the same supplier and stock code is offered: a fresh one is started;
            ' closed at the end, the check is not saved.
            Dim answer = QcSession.Dialogs.Handler
            Dim previous = SystemGlobals.myResources.LookupResource("MSG_PreviousAssessment").Split("{"c)(0)
            Dim saveChanges = SystemGlobals.myResources.LookupResource("MSG_SaveChanges")
            QcSession.Dialogs.Handler = Function(d) (TypeOf d Is frmMessageBox AndAlso (DialogDriver.TextOf(d).StartsWith(previous) OrElse DialogDriver.TextOf(d) = saveChanges) AndAlso DialogDriver.Reply(d, DialogResult.No)) OrElse (answer IsNot Nothing AndAlso answer(d))
            QcSession.Run(Sub()
                              Dim host As New Form With {.IsMdiContainer = True, .Size = New Drawing.Size(1200, 900)}
                              host.Show()
                              SystemGlobals.myForms.SetMDIForm(host)
                              Try
                                  Dim f = QCMobileJobTests.StartIntakeCheck(host, "176-" & New Random().Next(10000000, 99999999).ToString)
                                  f.WindowState = FormWindowState.Maximized
                                  job(f)
                              Finally
                                  For Each c In host.MdiChildren : c.Close() : Next
                                  host.Dispose()
                              End Try
                          End Sub)
        End Sub

    End Class

End Namespace

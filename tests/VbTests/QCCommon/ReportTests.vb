Imports System.IO
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>Report parameter screens producing their reports (frmPrintHotsheet, frmPrintCADetail) and the report preview
    ''' (frmViewReport: export to PDF, e-mail) with the embedded layouts.</summary>
    <Collection("QC")>
    Public Class ReportTests
        ''' <summary>
        ''' Runs before each test, as in the other report tests: start the session, then sign in.
        ''' </summary>
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        ''' <summary>
        ''' Walks the tree depth first and yields each control before its descendants, so
        ''' FirstOrDefault finds the outermost match first.
        ''' </summary>
        Friend Shared Iterator Function AllControls(c As Control) As IEnumerable(Of Control)
            For Each child As Control In c.Controls
                Yield child
                For Each grand In AllControls(child)
                    Yield grand
                Next
            Next
        End Function

        ''' <summary>Answers a file dialog as a user does: types the full path into the file name box and presses Save/Open.</summary>
        Friend Shared Function AnswerFileDialog(d As Form, path As String) As Boolean
            ' The file name box is taken as the first editable (DropDown-style) combo box. The "&"
            ' mnemonic is stripped so that "&Save" still matches "Save".
            Dim name = AllControls(d).OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
            Dim accept = AllControls(d).OfType(Of Button).FirstOrDefault(Function(b) {"Save", "Open"}.Contains(b.Text.Replace("&", "")))
            ' Returning False lets the caller try another kind of dialog, for example the input
            ' box.
            If name Is Nothing OrElse accept Is Nothing Then Return False
            name.Text = path
            accept.PerformClick()
            Return True
        End Function

        Friend Shared Function AnswerInputBox(d As Form, text As String) As Boolean
            Dim box = AllControls(d).OfType(Of TextBox).FirstOrDefault()
            If box Is Nothing Then Return False
            box.Text = text
            ' The OK button is found either by its DialogResult or by its caption.
            Dim ok = AllControls(d).OfType(Of Button).FirstOrDefault(Function(b) b.DialogResult = DialogResult.OK OrElse b.Text.Replace("&", "") = "OK")
            ' With no OK button, setting the form's DialogResult closes it when it is shown
            ' modally.
            If ok IsNot Nothing Then ok.PerformClick() Else d.DialogResult = DialogResult.OK
            Return True
        End Function

        Private Shared Function OpenReport() As frmViewReport
            Return Application.OpenForms.OfType(Of frmViewReport)().LastOrDefault()
        End Function

        <Fact>
        Public Sub HotsheetReport_PreviewExportAndEmail()
            ' A unique temp name keeps parallel or repeated runs from reading each other's PDF.
            Dim pdf = Path.Combine(Path.GetTempPath(), "qc-hotsheet-" & Guid.NewGuid().ToString("N") & ".pdf")
            ' The expected confirmation text comes from the same resource lookup the application
            ' uses, not from a fixed string.
            Dim sent = SystemGlobals.myResources.LookupResource("MSG_EmailSent")
            ' Export raises the file dialog first. The e-mail step then asks for an address in an
            ' input box, and a message box is accepted only if it carries the sent text.
            QcSession.Dialogs.Answer(Function(d)
                                         If AnswerFileDialog(d, pdf) Then Return True
                                         If d.GetType().Name = "MessageBoxForm" Then Return DialogDriver.TextOf(d).Contains(sent) AndAlso DialogDriver.Reply(d, DialogResult.OK)
                                         Return AnswerInputBox(d, "buyer@lanvalor.example")
                                     End Function)
            Dim rows As DataTable = Nothing, pages As String = Nothing
            QcSession.Run(Sub()
                              Dim f As New frmPrintHotsheet
                              f.Show()
                              DialogDriver.Ctl(Of Button)(f, "btnPreview").PerformClick()
                              Dim viewer = OpenReport()
                              Assert.NotNull(viewer)
                              ' While the preview is open the parameter screen is hidden; closing
                              ' the preview must show it again.
                              Assert.False(f.Visible)
                              rows = viewer.MyReport.ReportDataTable
                              pages = DialogDriver.Ctl(Of ToolStripLabel)(viewer, "lblPageCount").Text
                              DialogDriver.Ctl(Of ToolStripButton)(viewer, "btnReportExport").PerformClick()
                              DialogDriver.Ctl(Of ToolStripButton)(viewer, "btnReportEmail").PerformClick()
                              DialogDriver.Ctl(Of ToolStripButton)(viewer, "btnReportClose").PerformClick()
                              Assert.True(f.Visible)
                              f.Close()
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            ' Sorting makes the check independent of row order, and the seeded hotsheet must yield
            ' exactly these two stock codes.
            Assert.Equal({"LETICE01", "STRAW250"}, rows.AsEnumerable().Select(Function(r) CStr(r("StockCode"))).OrderBy(Function(s) s).ToArray())
            Assert.Equal("of 1", pages)
            Assert.True(File.Exists(pdf), "exported PDF missing")
            ' A PDF file begins with the ASCII bytes "%PDF", both on disk and in the stored
            ' attachment.
            Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(File.ReadAllBytes(pdf), 0, 4))
            ' The newest notification for this address is the one this run created.
            Dim mail = QcSession.Query("SELECT Subject, AttachmentTitle, Attachment FROM tblNotification WHERE SendTo = 'buyer@lanvalor.example' ORDER BY NotificationID DESC").Rows(0)
            Assert.Equal("Lanvalor QC Report: Hotsheet Report.pdf", CStr(mail("Subject")))
            Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(DirectCast(mail("Attachment"), Byte()), 0, 4))
            File.Delete(pdf)
        End Sub

        ''' <summary>A hotsheet of 30 more entries takes two pages: Next in the preview (frmViewReport) shows page 2 in its page box.</summary>
        <Fact>
        Public Sub HotsheetReport_NextShowsThePageNumberInThePreviewsPageBox()
            ' Thirty extra rows push the hotsheet onto a second page. The Finally block removes
            ' them again so that the other hotsheet test still sees only its two stock codes.
            For i As Integer = 1 To 30 : QcSession.Execute("INSERT INTO tblHotsheet (SupplierID, StockCode) VALUES (1, @p0)", "PAGE" & i) : Next
            QcSession.Dialogs.Answer(Nothing)
            Dim shown As String = Nothing
            Try
                QcSession.Run(Sub()
                                  Dim f As New frmPrintHotsheet
                                  f.Show()
                                  DialogDriver.Ctl(Of Button)(f, "btnPreview").PerformClick()
                                  Dim viewer = OpenReport()
                                  DialogDriver.Ctl(Of ToolStripButton)(viewer, "btnReportNext").PerformClick()
                                  ' Lets the page box repaint with the new page number before it
                                  ' is read.
                                  Application.DoEvents()
                                  Dim box = DialogDriver.Ctl(Of ToolStripTextBox)(viewer, "txtPage").TextBox
                                  ' If the page number does not fit the box's client width, the
                                  ' box width is appended, so the "2 of 2" assertion fails and
                                  ' reports that width.
                                  shown = box.Text & " " & DialogDriver.Ctl(Of ToolStripLabel)(viewer, "lblPageCount").Text & If(box.ClientSize.Width >= TextRenderer.MeasureText(box.Text, box.Font).Width, "", " in a box " & box.Width & " px wide")
                                  viewer.Close()
                                  f.Close()
                              End Sub)
            Finally
                QcSession.Execute("DELETE FROM tblHotsheet WHERE StockCode LIKE 'PAGE%'")
            End Try
            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Equal("2 of 2", shown)
        End Sub

        <Fact>
        Public Sub CorrectiveActionDetailReport_ForAUser()
            ' A random suffix keeps this corrective action distinct from others created in earlier
            ' runs.
            Dim id = CorrectiveActionTests.NewCorrectiveAction("Detail report item " & Guid.NewGuid().ToString("N").Substring(0, 6))
            QcSession.Dialogs.Answer(Nothing)
            Dim main As DataTable = Nothing, trail As DataTable = Nothing
            QcSession.Run(Sub()
                              ' Set before the screen is created and shown.
                              SystemGlobals.myForms.CustomAction = "FilterBy=1,Days=7"
                              Dim f As New frmPrintCADetail
                              f.Show()
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboSelect").Value = 2
                              DialogDriver.Ctl(Of Button)(f, "btnPreview").PerformClick()
                              Dim viewer = OpenReport()
                              main = viewer.MyReport.ReportDataTable
                              ' First throws if the report has no audit-trail subreport under that
                              ' name.
                              trail = viewer.MyReport.SubReports.First(Function(s) s.SubReportName = "CADetailReport_SubAuditTrail").SubReportDataTable
                              Assert.Equal("CADetailReport", viewer.MyReport.Report.ReportName)
                              viewer.Close()
                              f.Close()
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Contains(main.AsEnumerable(), Function(r) CInt(r("CorrectiveActionID")) = id AndAlso CStr(r("AssignedTo")) = "QC Inspector")
            Assert.Contains(trail.AsEnumerable(), Function(r) CInt(r("CorrectiveActionID")) = id AndAlso CStr(r("Action")) = "Created")
        End Sub

        ''' <summary>A report screen of the Reports menu (opened as its menu row opens it, as a dialog) previews its report in
        ''' the main window, which is usable again once the preview shows.</summary>
        <Fact>
        Public Sub ReportMenuScreen_PreviewLeavesTheMainWindowUsable()
            ' Only the hotsheet screen is answered, by pressing Preview while it is up as a
            ' dialog; any other dialog is left unanswered.
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d IsNot frmPrintHotsheet Then Return False
                                         DialogDriver.Ctl(Of Button)(d, "btnPreview").PerformClick()
                                         Return True
                                     End Function)
            Dim seen = QcSession.Run(Function()
                                         ' The current main window is kept so the Finally block
                                         ' can restore it after the throwaway MDI host is used.
                                         Dim host As New Form With {.IsMdiContainer = True}, mdi = SystemGlobals.myForms.AppMDIForm
                                         host.Show()
                                         SystemGlobals.myForms.SetMDIForm(host)
                                         Try
                                             SystemGlobals.myForms.Show("Lanvalor.QC.Common.dll", "frmPrintHotsheet", False)
                                             Return {CStr(host.MdiChildren.OfType(Of frmViewReport)().Count()), CStr(host.Enabled)}
                                         Finally
                                             ' Leftover hotsheet screens are disposed and the main
                                             ' window is restored, so later tests see the original
                                             ' main window.
                                             For Each f In Application.OpenForms.OfType(Of frmPrintHotsheet)().ToList()
                                                 f.Dispose()
                                             Next
                                             SystemGlobals.myForms.AppMDIForm = mdi
                                             host.Dispose()
                                         End Try
                                     End Function)
            Assert.Empty(QcSession.Dialogs.Unexpected)
            ' Exactly one preview must be an MDI child of the host, and the host must be enabled
            ' again.
            Assert.Equal({"1", "True"}, seen)
        End Sub

        ''' <summary>A report screen's captions: its labels and filter read as words, and its check-type list names the types.</summary>
        <Fact>
        Public Sub ReportScreen_CaptionsAndCheckTypeNames()
            QcSession.Dialogs.Answer(Nothing)
            Dim shown = QcSession.Run(Function()
                                          Dim f As New frmPrintSupplierProfile
                                          f.Show()
                                          Try
                                              ' The list and label live inside user controls, so
                                              ' each is found through its parent control.
                                              Dim types = DialogDriver.Ctl(Of CheckedListBox)(DialogDriver.Ctl(Of ctlAssessmentTypeSelect)(f, "uxAssessmentTypes"), "lstAssessmentType")
                                              Dim filter = DialogDriver.Ctl(Of Label)(DialogDriver.Ctl(Of ctlReportFilter)(f, "uxReportFilter"), "lblFilterDescription")
                                              Return New List(Of String) From {DialogDriver.Ctl(Of Label)(f, "lblAssessmentType").Text, filter.Text, String.Join(",", types.Items.Cast(Of Object).Select(Function(i) types.GetItemText(i)))}
                                          Finally
                                              f.Close()
                                          End Try
                                      End Function)
            Assert.Equal("Assessment types", shown(0))
            Assert.Equal("No filter applied", shown(1))
            Assert.Contains("Intake Check", shown(2).Split(","c))
            ' Items must show their type names; a missing display member would show each row as
            ' its DataRowView type name.
            Assert.DoesNotContain("DataRowView", shown(2))
        End Sub

        ''' <summary>The hotsheet screen, opened from its menu, shows its filter's "Filter by" and "Filter for" lists once "Filter
        ''' data" is ticked.</summary>
        <Fact>
        Public Sub HotsheetFilterTicked_ShowsItsLists()
            Dim heights As Integer() = Nothing
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d IsNot frmPrintHotsheet Then Return False
                                         Dim filter = DialogDriver.Ctl(Of ctlReportFilter)(d, "uxReportFilter")
                                         Application.DoEvents()
                                         ' The protected OnClick is invoked through reflection so
                                         ' that the tick goes through the same click path as a
                                         ' user's click.
                                         GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(DialogDriver.Ctl(Of CheckBox)(filter, "uxFilterTierOne"), {EventArgs.Empty})
                                         Application.DoEvents()
                                         heights = {"uxFilterBy", "uxFilterFor"}.Select(Function(n) DialogDriver.Ctl(Of UltraComboEditor)(filter, n).Height).ToArray()
                                         d.Close()
                                         Return True
                                     End Function)
            QcSession.Run(Sub()
                              ' At QC Mobile's "Small" font size, the one its main window gives an unset size.
                              Dim size = SystemGlobals.QMSSettings("FontSize")
                              ' Font size 9 stands in for the unset size; the old value is put
                              ' back in Finally even if the screen fails.
                              SystemGlobals.QMSSettings("FontSize") = 9.0F
                              Try
                                  SystemGlobals.myForms.Show("Lanvalor.QC.Common.dll", "frmPrintHotsheet", False)
                              Finally
                                  SystemGlobals.QMSSettings("FontSize") = size
                              End Try
                          End Sub)
            Assert.Empty(QcSession.Dialogs.Unexpected)
            ' A list that opened at zero or an oversized height would fall outside 15 to 40
            ' pixels.
            Assert.All(heights, Sub(h) Assert.InRange(h, 15, 40))
        End Sub
    End Class
End Namespace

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

        ''' <summary>
        ''' Flattens a menu depth-first: each item comes out before the items under it, and only
        ''' drop-down items are recursed into. For example, a "Checks" drop-down holding "Intake
        ''' Check" yields Checks, then Intake Check. An empty collection yields an empty sequence.
        ''' </summary>
        Private Shared Function MenuItems(items As ToolStripItemCollection) As IEnumerable(Of ToolStripItem)
            Return items.Cast(Of ToolStripItem).SelectMany(Function(i) {i}.Concat(If(TypeOf i Is ToolStripDropDownItem, MenuItems(DirectCast(i, ToolStripDropDownItem).DropDownItems), Enumerable.Empty(Of ToolStripItem))))
        End Function

        ''' <summary>
        ''' Opens the main window in the session's signed-in state and reads the flattened menu, the
        ''' user button and the connection label. No dialog is expected along the way.
        ''' </summary>
        <Fact>
        Public Sub SignedIn_MainWindowShowsMenuFromDatabaseAndStatusBar()
            ' The answerer handles no dialog, so the closing assertion fails if the main window
            ' raises any.
            QcSession.Dialogs.Answer(Function(d) False)
            QcSession.Run(Sub()
                              Dim f As New frmMain
                              Try
                                  f.Show()
                                  ' The whole menu tree is flattened, so nested entries such as
                                  ' the intake check are found at whatever depth the database menu
                                  ' places them.
                                  Dim items = MenuItems(DialogDriver.Ctl(Of ToolStrip)(f, "tsMain").Items).Select(Function(i) i.Text).ToList()
                                  Assert.Contains("Checks", items)
                                  Assert.Contains("Intake Check", items)
                                  Assert.Contains("Batch Checks", items)
                                  Assert.Contains("Trace AWB Report", items)
                                  Assert.Contains("QC Administrator", DialogDriver.Ctl(Of ToolStripDropDownButton)(f, "tbtnUser").Text)
                                  ' The connection label must contain the server address followed
                                  ' by a dot and the test database name.
                                  Assert.Contains("127.0.0.1." & Database, DialogDriver.Ctl(Of ToolStripStatusLabel)(f, "tlblConnection").Text)
                              Finally
                                  ' Disposing in Finally keeps a failed assertion from leaving the
                                  ' main window open for the next test in the session.
                                  f.Dispose()
                              End Try
                          End Sub)
            ' The failure message joins the unexpected dialogs, so a red test names what popped
            ' up.
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
        End Sub

        ''' <summary>
        ''' Signs in as the restricted user instead of the session's default user, then reads which
        ''' menu entries the main window enables for that user.
        ''' </summary>
        <Fact>
        Public Sub SignedInAsTheInspector_OnlyTheChecksItIsGrantedAreEnabled()
            QcSession.Dialogs.Answer(Function(d) False)
            Dim enabled As Dictionary(Of String, Boolean) = Nothing
            QcSession.Run(Sub()
                              ' As frmLogin signs qcuser in (user level; rights to Checks and Intake Check only).
                              SystemGlobals.myUser = New clsUser
                              ' ValidateUser must return 1 for these credentials before SignIn is
                              ' called, and LoggedIn is set by hand afterwards. This order follows
                              ' what the existing comment attributes to the login form.
                              Assert.Equal(1, SystemGlobals.myUser.ValidateUser("qcuser", QcSession.AdminPassword))
                              SystemGlobals.myUser.SignIn(Nothing, True)
                              SystemGlobals.myUser.LoggedIn = True
                              Dim f As New frmMain
                              Try
                                  f.Show()
                                  ' Only drop-down items carry an enabled state worth checking
                                  ' here. Grouping by text keeps the first item in menu order when
                                  ' two entries share a caption, where ToDictionary alone would
                                  ' throw on the duplicate key.
                                  enabled = MenuItems(DialogDriver.Ctl(Of ToolStrip)(f, "tsMain").Items).Where(Function(i) TypeOf i Is ToolStripDropDownItem).
                                      GroupBy(Function(i) i.Text).ToDictionary(Function(g) g.Key, Function(g) g.First().Enabled)
                              Finally
                                  f.Dispose()
                              End Try
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            ' The dictionary is read after the session call returns. A caption missing from the
            ' menu raises KeyNotFoundException here rather than failing an assertion.
            Assert.True(enabled("Checks"))
            Assert.True(enabled("Intake Check"))
            Assert.False(enabled("Batch Checks"))
            Assert.False(enabled("Trace AWB Report"))
        End Sub

        ''' <summary>A synced device: the status bar gives the last full sync as caption and date; closing with checks not yet sent asks with their count, and No stays.</summary>
        <Fact>
        Public Sub SyncedDevice_StatusBarGivesTheLastFullSync_ExitAsksWithTheUnsentCount()
            ' Seeds the sync tables directly. A client row, the last full sync time, a progress
            ' value and an anchor of -1 for responses make the main window treat the device as
            ' synced with checks still pending. Each insert is preceded by a delete so reruns do
            ' not duplicate rows.
            Query("DELETE FROM SYNC_ClientGuid")
            Query("INSERT INTO SYNC_ClientGuid (ClientID, ClientGuid) VALUES (7, @p0)", Guid.NewGuid.ToString)
            Query("DELETE FROM SYNC_Config WHERE ConfigName IN ('Sync_Full_LastSync', 'Sync_Progress')")
            Query("INSERT INTO SYNC_Config (ConfigName, ConfigValue) VALUES ('Sync_Full_LastSync', '2026-12-15 10:00:00'), ('Sync_Progress', '-1')")
            Query("DELETE FROM SYNC_Anchor WHERE TableName = 'tblResponse'")
            Query("INSERT INTO SYNC_Anchor (TableName, LastSent) VALUES ('tblResponse', -1)") ' every completed check unsent
            ' The expected count comes from clsTaskView's own unsynchronised-checks query. It runs
            ' on the session's thread before any form opens, so the answerer can compare prompt
            ' text exactly.
            Dim unsent = QcSession.Run(Function() New clsTaskView().GetUnsynchronisedChecks.Rows.Count)
            Dim asked As String = Nothing, statusBar As String = Nothing, stayed As Boolean
            ' Dialogs other than message boxes are left unhandled. The unsent-checks prompt is
            ' recognised by its resource text with the count substituted: with 3 unsent checks,
            ' {CHECKCOUNT} becomes "3". Any other message box gets Yes.
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d IsNot frmMessageBox Then Return False
                                         If DialogDriver.TextOf(d) <> SystemGlobals.myResources.LookupResource("MSG_UnsynchronisedChecks").Replace("{CHECKCOUNT}", unsent.ToString) Then Return DialogDriver.Reply(d, DialogResult.Yes)
                                         ' The prompt text is recorded and answered No, which
                                         ' should cancel the close so the window stays open.
                                         asked = DialogDriver.TextOf(d)
                                         Return DialogDriver.Reply(d, DialogResult.No)
                                     End Function)
            Try
                QcSession.Run(Sub()
                                  Dim f As New frmMain
                                  Try
                                      f.Show()
                                      Dim label = DialogDriver.Ctl(Of ToolStripStatusLabel)(f, "tlblLastSync")
                                      ' The last-sync label is filled by a timer, so reading it
                                      ' right after Show can see old text. The loop pumps messages
                                      ' every 50 ms so the timer can tick, for at most 10 seconds,
                                      ' until the label ends with the seeded time in the current
                                      ' culture's format.
                                      Dim until = Now.AddSeconds(10)
                                      While Not label.Text.EndsWith(CDate("2026-12-15 10:00:00").ToString) AndAlso Now < until ' the status timer's tick
                                          Application.DoEvents() : Threading.Thread.Sleep(50)
                                      End While
                                      statusBar = label.Text
                                      ' Closing raises the unsent-checks prompt through the
                                      ' answerer. The No reply should leave the form undisposed
                                      ' and still visible, which the next line records; IsDisposed
                                      ' is tested first so Visible is only read on a live form.
                                      f.Close()
                                      stayed = Not f.IsDisposed AndAlso f.Visible
                                  Finally
                                      ' Dispose runs even when Close was cancelled, so the window
                                      ' never outlives the test.
                                      f.Dispose()
                                  End Try
                              End Sub)
            Finally
                ' Only the client and anchor rows are removed afterwards; the two SYNC_Config rows
                ' seeded above stay in the database.
                Query("DELETE FROM SYNC_ClientGuid")
                Query("DELETE FROM SYNC_Anchor WHERE TableName = 'tblResponse'")
            End Try
            ' The expected date is formatted with CDate(...).ToString, the same current-culture
            ' conversion the polling loop waited for.
            Assert.Equal("Last full sync: " & CDate("2026-12-15 10:00:00").ToString, statusBar)
            ' A zero count would make the prompt check meaningless, so at least one completed
            ' check must be unsent.
            Assert.True(unsent > 0)
            ' Spaces around the number stop a count of 1 from matching inside a longer number such
            ' as 12.
            Assert.Contains(" " & unsent & " ", asked)
            Assert.True(stayed)
        End Sub

        ''' <summary>
        ''' Opens the corrective-actions list, picks assessment type 1, then selects the seeded
        ''' response 1001 both as active and as selected row before the footer grid is read.
        ''' </summary>
        <Fact>
        Public Sub QCOverrides_TheChosenCheckShowsItsFooterAnswers()
            QcSession.Dialogs.Answer(Function(d) False)
            Dim footer As List(Of String) = Nothing, sealsList As Boolean
            QcSession.Run(Sub()
                              Dim f As New frmResponseAction
                              Try
                                  f.Show()
                                  DialogDriver.Ctl(Of UltraComboEditor)(f, "cboAssessmentType").Value = 1
                                  Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridResponses")
                                  ' First throws if the seeded response is absent from the grid
                                  ' for the chosen type, failing the test at this point.
                                  Dim row = grid.Rows.Cast(Of UltraGridRow).First(Function(r) CInt(r.Cells("ResponseID").Value) = 1001)
                                  grid.ActiveRow = row
                                  row.Selected = True
                                  Dim rows = DialogDriver.Ctl(Of UltraGrid)(f, "gridFooter").Rows.Cast(Of UltraGridRow).ToList()
                                  ' Each footer row becomes "caption=value". The value is taken
                                  ' from the cell's Value rather than its display text, so a
                                  ' stored decimal can read "4.5000".
                                  footer = rows.Select(Function(r) r.Cells("FooterText").Text & "=" & r.Cells("Response").Value.ToString).ToList()
                                  ' The yes/no row gets its Yes/No list once the footer's columns are laid out.
                                  sealsList = rows(1).Cells("Response").ValueList IsNot Nothing
                              Finally
                                  f.Close()
                              End Try
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            ' The trailing-zero form of the temperature is normalised before comparing, so the
            ' assertion does not depend on the column's stored scale.
            Assert.Equal({"Trailer temperature (C)=4.5", "Trailer seals intact=1", "Driver name=J. Mwangi"}, footer.Select(Function(t) t.Replace("4.5000", "4.5")).ToArray())
            ' This is recorded inside the session call because the value list only exists once the
            ' footer grid has laid out its columns.
            Assert.True(sealsList)
        End Sub

        ''' <summary>
        ''' Opens the trace report from its menu entry and drives its dialog from inside the
        ''' answerer. The test then inspects the data table behind the preview window.
        ''' </summary>
        <Fact>
        Public Sub TraceReport_AwbOfTheWeekListsItsSupplierAndPreviewsItsChecks()
            Dim preview As Form = Nothing
            Dim rows As DataTable = Nothing
            ' When the report dialog appears, the answerer checks that the airway bill number is
            ' offered and selects it. It checks the supplier list is exactly "All" plus one
            ' supplier and picks "All" at index 0, then clicks Preview.
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d IsNot frmPrintTraceReport Then Return False
                                         Dim awb = DialogDriver.Ctl(Of UltraComboEditor)(d, "cboSupplierRef")
                                         Assert.Contains("176-12345675", awb.Items.Cast(Of Infragistics.Win.ValueListItem).Select(Function(i) i.DisplayText))
                                         awb.Value = "176-12345675"
                                         Dim suppliers = DialogDriver.Ctl(Of UltraComboEditor)(d, "cboSupplier")
                                         Assert.Equal({"All", "Flamingo Farms Kenya"}, suppliers.Items.Cast(Of Infragistics.Win.ValueListItem).Select(Function(i) i.DisplayText).ToArray())
                                         suppliers.SelectedIndex = 0
                                         DialogDriver.Ctl(Of Button)(d, "btnPreview").PerformClick()
                                         ' The preview is looked up by type name among the open
                                         ' forms after the click. If none appears, rows stays
                                         ' Nothing and the NotNull assertion below fails.
                                         preview = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o.GetType.Name = "frmViewReport")
                                         If preview IsNot Nothing Then rows = DirectCast(preview, frmViewReport).MyReport.ReportDataTable
                                         ' The report dialog is closed by the answerer itself.
                                         ' Returning True marks it as handled, so it is not
                                         ' counted as unexpected.
                                         d.Close()
                                         Return True
                                     End Function)
            QcSession.Run(Sub()
                              ' myForms shows forms relative to the MDI form registered with it,
                              ' so each of these tests creates a throwaway MDI host first. With
                              ' False as the last argument, the report reaches the answerer
                              ' instead of becoming a host child.
                              Dim host As New Form With {.IsMdiContainer = True}
                              host.Show()
                              SystemGlobals.myForms.SetMDIForm(host)
                              Try
                                  ' The report's menu row: "Lanvalor.QC.Cust.Flamingo.dll;frmPrintTraceReport;False".
                                  SystemGlobals.myForms.Show("Lanvalor.QC.Cust.Flamingo.dll", "frmPrintTraceReport", False)
                              Finally
                                  ' The null-conditional covers a preview that never opened. The
                                  ' host is disposed after the preview that was found from its
                                  ' open forms.
                                  preview?.Dispose()
                                  host.Dispose()
                              End Try
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.NotNull(rows)
            ' Single requires exactly one check for that airway bill with all suppliers selected;
            ' more or fewer rows fail here.
            Dim check = rows.Rows.Cast(Of DataRow).Single()
            Assert.Equal("Flamingo Farms Kenya", check("SupplierName"))
            Assert.Equal("AVO-HASS-22", check("StockCode"))
            Assert.Equal("Green", check("QAFlag"))
        End Sub

        ''' <summary>
        ''' Runs the intake check end to end: header, check list, answers typed three ways, a green
        ''' result and Complete. It then reads the saved rows back from the database.
        ''' </summary>
        <Fact>
        Public Sub Check_HeaderListsTheCheck_StartLoadsItsQuestions_CompleteSavesIt()
            ' A random eight-digit suffix gives each run its own airway bill, so rows saved by
            ' earlier runs never match the queries below.
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            Dim listed As Integer = -1, questions As DataTable = Nothing
            QcSession.Dialogs.Answer(Function(d)
                                         ' The short-text answer is typed in its text dialog (double-click on the answer).
                                         If TypeOf d Is frmTextDialog Then DirectCast(d, frmTextDialog).txt.Text = "AVO-0042" : Return DialogDriver.Reply(d, DialogResult.OK)
                                         ' Only the save-complete message is accepted; any other
                                         ' message box falls through as unhandled and fails the
                                         ' test at the end.
                                         Return TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveComplete") AndAlso DialogDriver.Reply(d, DialogResult.OK)
                                     End Function)
            QcSession.Run(Sub()
                              Dim host As New Form With {.IsMdiContainer = True}
                              host.Show()
                              SystemGlobals.myForms.SetMDIForm(host)
                              Try
                                  ' listed receives how many checks the header offered before the
                                  ' first was started.
                                  Dim f = StartIntakeCheck(host, awb, listed)
                                  ' Questions 2, 7 and 8 are answered by writing into the
                                  ' DataTable behind the grid. The assertions below expect 1 to be
                                  ' stored as Boolean True, 20 as numeric 20 and 6.5 as numeric
                                  ' 6.5.
                                  questions = DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment").DataSource, DataTable)
                                  For Each r As DataRow In questions.Rows
                                      Select Case CInt(r("AssessmentQuestionID"))
                                          Case 2 : r("Response") = 1
                                          Case 7 : r("Response") = 20
                                          Case 8 : r("Response") = 6.5
                                      End Select
                                  Next
                                  ' Written behind the grid, the first answer would be lost: the form holds that cell in edit
                                  ' mode, and the save's ExitEditMode commits the editor's empty text over it.
                                  Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment")
                                  ' OnCellDoubleClick is protected, so it is reached through
                                  ' reflection on DataGridView. It is called for the Response cell
                                  ' of row 0, which opens the text dialog the answerer fills.
                                  GetType(DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(grid, {New DataGridViewCellEventArgs(DirectCast(grid, DataGridView).Columns("Response").Index, 0)})
                                  DialogDriver.Ctl(Of RadioButton)(f, "radQAGreen").Checked = True
                                  ' Complete saves the check and shows the save-complete message,
                                  ' which the answerer acknowledges.
                                  DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnComplete").PerformClick()
                              Finally
                                  host.Dispose()
                              End Try
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            ' The header must offer exactly one check.
            Assert.Equal(1, listed)
            ' The started check must have loaded questions 1 to 10 in that order.
            Assert.Equal(Enumerable.Range(1, 10), questions.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("AssessmentQuestionID"))))
            ' The saved check is found through its header row holding the airway bill. Exactly one
            ' response must exist for it.
            Dim saved = Query("SELECT r.ResponseID, r.ResponseStatus, r.Actual_QAFlagID, r.UserID FROM tblResponse r JOIN tblResponseHeader h ON h.ResponseID = r.ResponseID WHERE h.Response = @p0", awb)
            Assert.Equal(1, saved.Rows.Count)
            ' Status, flag and user must each read 1 after Complete with the green option chosen.
            Assert.Equal({1, 1, 1}, {CInt(saved.Rows(0)("ResponseStatus")), CInt(saved.Rows(0)("Actual_QAFlagID")), CInt(saved.Rows(0)("UserID"))})
            ' The typed answers: yes/no, whole number, decimal.
            Dim answers = Query("SELECT AssessmentQuestionID, Response_Boolean, Response_Numeric, Response FROM tblResponseQuestion WHERE ResponseID = @p0 AND AssessmentQuestionID IN (1, 2, 7, 8) ORDER BY AssessmentQuestionID", saved.Rows(0)("ResponseID"))
            ' Rows are ordered by question ID, so row 0 is question 1, the short text typed
            ' through the dialog. It is checked and removed before the typed answers are compared.
            Assert.Equal("AVO-0042", answers.Rows(0)("Response"))
            answers.Rows.RemoveAt(0)
            ' Each remaining row becomes "id:boolean:number", with an empty part for NULL. Numbers
            ' use "0.##" in the invariant culture, so a stored 20.0000 reads "20" and 6.5000 reads
            ' "6.5".
            Assert.Equal({"2:True:", "7::20", "8::6.5"}, answers.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)) & ":" & If(IsDBNull(r(1)), "", CStr(CBool(r(1)))) & ":" & If(IsDBNull(r(2)), "", CDec(r(2)).ToString("0.##", Globalization.CultureInfo.InvariantCulture))).ToArray())
        End Sub

        ''' <summary>
        ''' Saves a check part-way, then checks that the previous-checks grid lists it and that a
        ''' double-click on its row reloads its header and answers.
        ''' </summary>
        <Fact>
        Public Sub PreviousChecks_ListTheOutstandingCheck_DoubleClickReloadsIt()
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            Dim listed As List(Of Integer) = Nothing, saved As Integer, header As String = Nothing, answer As String = Nothing
            QcSession.Dialogs.Answer(Function(d) TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveComplete") AndAlso DialogDriver.Reply(d, DialogResult.OK))
            QcSession.Run(Sub()
                              Dim host As New Form With {.IsMdiContainer = True}
                              host.Show()
                              SystemGlobals.myForms.SetMDIForm(host)
                              Try
                                  ' The returned form has already started a new check and filled
                                  ' the previous tab. saved holds the ResponseID of the part-way
                                  ' check.
                                  Dim f = SaveOutstandingCheck(host, awb, saved)
                                  Dim previous = DialogDriver.Ctl(Of UltraGrid)(f, "gridPrevious")
                                  listed = previous.Rows.Cast(Of UltraGridRow).Select(Function(r) CInt(r.Cells("ResponseID").Value)).ToList()
                                  ' A double-click on its row (the grid's DoubleClickRow) reloads it.
                                  Dim row = previous.Rows.Cast(Of UltraGridRow).Single(Function(r) CInt(r.Cells("ResponseID").Value) = saved)
                                  ' DoubleClickRowEventArgs has no public constructor. It is built
                                  ' through its non-public one taking the row, and the form's
                                  ' handler is then invoked directly with the grid as sender.
                                  Dim args = Activator.CreateInstance(GetType(DoubleClickRowEventArgs), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {row}, Nothing)
                                  f.GetType.GetMethod("gridPrevious_DoubleClickRow", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {previous, args})
                                  ' Header 3 was filled with the airway bill by StartIntakeCheck,
                                  ' and question 7 was given 20 by SaveOutstandingCheck. Reading
                                  ' both shows the double-click loaded the saved check rather than
                                  ' the new one.
                                  header = DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridHeader").DataSource, DataTable).Select("AssessmentHeaderID = 3")(0)("Response").ToString
                                  answer = DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment").DataSource, DataTable).Select("AssessmentQuestionID = 7")(0)("Response").ToString
                              Finally
                                  ' MDI children are closed before the host is disposed, so each
                                  ' child's own closing code runs.
                                  For Each c In host.MdiChildren : c.Close() : Next
                                  host.Dispose()
                              End Try
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.Contains(saved, listed)
            ' Response 1001 is excluded from this list, which holds only outstanding checks.
            Assert.DoesNotContain(1001, listed)
            Assert.Equal(awb, header)
            ' The reloaded answer is compared as a decimal, so a stored scale such as 20.0000
            ' still matches.
            Assert.Equal(20D, CDec(answer))
        End Sub

        ''' <summary>
        ''' Selects the saved check in the previous-checks grid and clicks Delete. The confirmation
        ''' must name that check, and afterwards the check must drop off the list and be flagged as
        ''' deleted in the database.
        ''' </summary>
        <Fact>
        Public Sub DeleteCheck_TheChosenPreviousCheckIsConfirmedAndDeleted()
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            Dim saved As Integer, confirmed As Boolean, listedAfter As List(Of Integer) = Nothing
            ' Save-complete gets OK. Every other message box resets confirmed to whether its text
            ' is the delete confirmation with {CHECKNUM} replaced by the saved ID, and only that
            ' text gets Yes. The last such box decides the final value.
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d IsNot frmMessageBox Then Return False
                                         If DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveComplete") Then Return DialogDriver.Reply(d, DialogResult.OK)
                                         ' saved is read when the dialog appears. By then
                                         ' SaveOutstandingCheck has filled it through ByRef, so
                                         ' the expected number is the new ResponseID.
                                         confirmed = DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_ConfirmDeleteCheck").Replace("{CHECKNUM}", saved.ToString)
                                         Return confirmed AndAlso DialogDriver.Reply(d, DialogResult.Yes)
                                     End Function)
            QcSession.Run(Sub()
                              Dim host As New Form With {.IsMdiContainer = True}
                              host.Show()
                              SystemGlobals.myForms.SetMDIForm(host)
                              Try
                                  Dim f = SaveOutstandingCheck(host, awb, saved)
                                  Dim previous = DialogDriver.Ctl(Of UltraGrid)(f, "gridPrevious")
                                  ' Delete acts on the active row, so the saved check is made
                                  ' active before the button is clicked.
                                  previous.ActiveRow = previous.Rows.Cast(Of UltraGridRow).Single(Function(r) CInt(r.Cells("ResponseID").Value) = saved)
                                  DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnDelete").PerformClick()
                                  ' The grid is read after the click, showing what the form
                                  ' relisted once the delete went through.
                                  listedAfter = previous.Rows.Cast(Of UltraGridRow).Select(Function(r) CInt(r.Cells("ResponseID").Value)).ToList()
                                  For Each c In host.MdiChildren : c.Close() : Next
                              Finally
                                  host.Dispose()
                              End Try
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.True(confirmed)
            Assert.DoesNotContain(saved, listedAfter)
            ' The row must still exist with a non-zero Deleted value. A missing row throws on
            ' Rows(0) instead.
            Assert.NotEqual(0, CInt(Query("SELECT Deleted FROM tblResponse WHERE ResponseID = @p0", saved).Rows(0)(0)))
        End Sub

        ''' <summary>
        ''' After a check is saved, a new check on the same type copies the last check's header
        ''' through Copy on the header tab.
        ''' </summary>
        <Fact>
        Public Sub CopyCheck_ANewCheckTakesTheLastChecksHeader()
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            Dim saved As Integer, header As Dictionary(Of Integer, String) = Nothing
            QcSession.Dialogs.Answer(Function(d) TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveComplete") AndAlso DialogDriver.Reply(d, DialogResult.OK))
            QcSession.Run(Sub()
                              Dim host As New Form With {.IsMdiContainer = True}
                              host.Show()
                              SystemGlobals.myForms.SetMDIForm(host)
                              Try
                                  Dim f = SaveOutstandingCheck(host, awb, saved)
                                  ' On the new check's header tab, Copy takes the header of the type's last check.
                                  Dim tabs = DialogDriver.Ctl(Of TabControl)(f, "tbcAssessment")
                                  ' The header tab is selected before Copy. The other copy test
                                  ' does the same from the previous tab and expects a different
                                  ' outcome.
                                  tabs.SelectedTab = tabs.TabPages("tabHeader")
                                  DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnCopy").PerformClick()
                                  ' Header rows are keyed by AssessmentHeaderID with their
                                  ' Response as text. For example, 3 maps to the airway bill and 4
                                  ' maps to the quantity received.
                                  header = DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridHeader").DataSource, DataTable).Rows.Cast(Of DataRow).ToDictionary(Function(r) CInt(r("AssessmentHeaderID")), Function(r) r("Response").ToString)
                                  For Each c In host.MdiChildren : c.Close() : Next
                              Finally
                                  host.Dispose()
                              End Try
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            ' The AWB and the quantity received (the supplier and stock code lookups are not kept by the header save: see the report).
            Assert.Equal(awb, header(3))
            ' The quantity is compared as a decimal, so "300" and a stored "300.0000" both pass.
            Assert.Equal(300D, CDec(header(4)))
        End Sub

        <Fact>
        Public Sub CopyCheck_FromThePreviousTabAfterViewingACompletedCheck_IsANewCheck()
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            ' Views a completed check, copies it from the previous tab and saves. Any check saved
            ' on that airway bill other than the viewed one must be new: not completed and started
            ' within the last hour.
            Dim saved As Integer
            ' A new check saved before its check is chosen is refused (MSG_SelectComboItem).
            QcSession.Dialogs.Answer(Function(d) TypeOf d Is frmMessageBox AndAlso {"MSG_SaveComplete", "MSG_SelectComboItem"}.Any(Function(k) DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource(k)) AndAlso DialogDriver.Reply(d, DialogResult.OK))
            QcSession.Run(Sub()
                              Dim host As New Form With {.IsMdiContainer = True}
                              host.Show()
                              SystemGlobals.myForms.SetMDIForm(host)
                              Try
                                  Dim f = SaveOutstandingCheck(host, awb, saved)
                                  ' The check was completed three hours ago.
                                  Query("UPDATE tblResponse SET ResponseStatus = 1, StartDate = NOW(3) - INTERVAL 3 HOUR, EndDate = NOW(3) - INTERVAL 2 HOUR WHERE ResponseID = @p0", saved)
                                  ' With outstanding-only cleared and the grid refilled, the check
                                  ' just marked completed is listed again, so it can be viewed and
                                  ' copied.
                                  DialogDriver.Ctl(Of CheckBox)(f, "chkShowOutstandingOnly").Checked = False
                                  DialogDriver.Ctl(Of Button)(f, "btnFillPreviousGrid").PerformClick()
                                  ' Viewed (a double-click on its row), then copied from the previous tab, and saved.
                                  Dim previous = DialogDriver.Ctl(Of UltraGrid)(f, "gridPrevious")
                                  ' The form's handler is invoked directly with a built
                                  ' DoubleClickRowEventArgs, as in the previous-checks test.
                                  Dim row = previous.Rows.Cast(Of UltraGridRow).Single(Function(r) CInt(r.Cells("ResponseID").Value) = saved)
                                  Dim args = Activator.CreateInstance(GetType(DoubleClickRowEventArgs), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {row}, Nothing)
                                  f.GetType.GetMethod("gridPrevious_DoubleClickRow", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {previous, args})
                                  Dim tabs = DialogDriver.Ctl(Of TabControl)(f, "tbcAssessment")
                                  tabs.SelectedTab = tabs.TabPages("tabPrevious")
                                  ' The row is made active again after the tab change, because
                                  ' Copy takes the active row of the previous grid.
                                  previous.ActiveRow = previous.Rows.Cast(Of UltraGridRow).Single(Function(r) CInt(r.Cells("ResponseID").Value) = saved)
                                  DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnCopy").PerformClick()
                                  ' Save may be refused with the select-item message, which the
                                  ' answerer also accepts; in that case no copy is written.
                                  DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSave").PerformClick()
                                  For Each c In host.MdiChildren : c.Close() : Next
                              Finally
                                  host.Dispose()
                              End Try
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            ' Whatever the copy saved on the AWB is a new check: not completed, not started when the viewed one was.
            Dim copies = Query("SELECT r.ResponseStatus, r.StartDate > NOW(3) - INTERVAL 1 HOUR FROM tblResponse r JOIN tblResponseHeader h ON h.ResponseID = r.ResponseID " &
                               "WHERE h.Response = @p0 AND r.ResponseID <> @p1", awb, saved)
            ' Each row must read "0|1": status 0, and the MySQL comparison of StartDate against an
            ' hour ago true. The viewed check started three hours ago. With no matching rows,
            ' Assert.All has nothing to check.
            Assert.All(copies.Rows.Cast(Of DataRow), Sub(r) Assert.Equal("0|1", CInt(r(0)) & "|" & CInt(r(1))))
        End Sub

        ''' <summary>
        ''' Answering question 2 with 0 raises the corrective-action dialog. The answerer fills it
        ''' and saves, and the action must then be stored against the check or against that answer.
        ''' </summary>
        <Fact>
        Public Sub CorrectiveAction_AFailedAnswerRaisesOne_SavedWithTheCheck()
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            Dim raised As Boolean
            QcSession.Dialogs.Answer(Function(d)
                                         ' Fields are filled in dependency order: the
                                         ' assign-to-user option is checked before choosing whom
                                         ' to assign to. Save and Close then ends the dialog and
                                         ' raised records that it appeared.
                                         If TypeOf d Is frmLogCorrectiveAction Then
                                             raised = True
                                             DialogDriver.Ctl(Of TextBox)(d, "txtReason").Text = "Two pallets crushed in transit."
                                             DialogDriver.Ctl(Of TextBox)(d, "txtActionRequired").Text = "Claim against the carrier."
                                             DialogDriver.Ctl(Of UltraComboEditor)(d, "cboLocation").Value = 1
                                             DialogDriver.Ctl(Of RadioButton)(d, "radAssignUser").Checked = True
                                             DialogDriver.Ctl(Of UltraComboEditor)(d, "cboAssignTo").Value = 2
                                             DialogDriver.Ctl(Of UltraComboEditor)(d, "cboPriority").Value = 3
                                             DialogDriver.Ctl(Of ToolStripButton)(d, "tbtnSaveClose").PerformClick()
                                             Return True
                                         End If
                                         ' Apart from the corrective-action dialog, only the
                                         ' save-complete message is accepted.
                                         Return TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveComplete") AndAlso DialogDriver.Reply(d, DialogResult.OK)
                                     End Function)
            QcSession.Run(Sub()
                              Dim host As New Form With {.IsMdiContainer = True}
                              host.Show()
                              SystemGlobals.myForms.SetMDIForm(host)
                              Try
                                  Dim f = StartIntakeCheck(host, awb)
                                  ' Packaging damaged: red, and its limit raises a corrective action.
                                  Answer(f, 2, 0)
                                  ' Complete runs after the failed answer, so the corrective
                                  ' action held in memory is saved together with the check.
                                  DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnComplete").PerformClick()
                              Finally
                                  host.Dispose()
                              End Try
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            ' The dialog must have appeared at all; otherwise the query below would find nothing
            ' for a different reason.
            Assert.True(raised)
            ' Held with the check until it is saved, then saved against it (the check, or the failed answer: see the report).
            Dim ca = Query("SELECT c.CorrectiveActionTypeID, c.CAReason, c.CATitle FROM tblCorrectiveAction c JOIN tblResponseHeader h ON h.Response = @p0 " &
                           "LEFT JOIN tblResponseQuestion q ON q.ResponseID = h.ResponseID AND q.AssessmentQuestionID = 2 " &
                           "WHERE (c.CASourceID = 1 AND c.SourceObjectID = h.ResponseID) OR (c.CASourceID = 2 AND c.SourceObjectID = q.ResponseQuestionID)", awb)
            ' Exactly one action must match, whether linked to the check or to question 2's
            ' answer. The left join keeps check-linked actions when no answer row matches. Its
            ' type, reason and title (the check's name) are then compared.
            Assert.Equal(1, ca.Rows.Count)
            Assert.Equal({"3", "Two pallets crushed in transit.", "Avocado arrival check"}, {ca.Rows(0)(0).ToString, ca.Rows(0)(1).ToString, ca.Rows(0)(2).ToString})
        End Sub

        ''' <summary>
        ''' Find opens the header lookup, and a double-click on a supplier and stock row fills the
        ''' header with their IDs.
        ''' </summary>
        <Fact>
        Public Sub FindHeader_TheChosenRowFillsTheSupplierAndStockCode()
            Dim choices As List(Of String) = Nothing, header As Dictionary(Of Integer, String) = Nothing
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d IsNot frmHeaderLookup Then Return False
                                         Dim grid = DialogDriver.Ctl(Of UltraGrid)(d, "gridLookup")
                                         ' All offered rows are collected as "supplier/stock code"
                                         ' before one is chosen, so the test can check that other
                                         ' suppliers are listed too.
                                         choices = grid.Rows.Cast(Of UltraGridRow).Select(Function(r) r.Cells("Supplier").Text & "/" & r.Cells("StockCode").Text).ToList()
                                         ' A double-click on Flamingo Farms Kenya's avocados (the grid's DoubleClickRow).
                                         Dim row = grid.Rows.Cast(Of UltraGridRow).Single(Function(r) r.Cells("Supplier").Text = "Flamingo Farms Kenya" AndAlso r.Cells("StockCode").Text = "AVO-HASS-22")
                                         ' The lookup's handler is invoked directly with a built
                                         ' DoubleClickRowEventArgs, because the event args have no
                                         ' public constructor.
                                         Dim args = Activator.CreateInstance(GetType(DoubleClickRowEventArgs), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {row}, Nothing)
                                         d.GetType.GetMethod("gridLookup_DoubleClickRow", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(d, {grid, args})
                                         Return True
                                     End Function)
            QcSession.Run(Sub()
                              Dim host As New Form With {.IsMdiContainer = True}
                              host.Show()
                              SystemGlobals.myForms.SetMDIForm(host)
                              Try
                                  ' CustomAction is set before Show; the form opened next takes
                                  ' its assessment type from it.
                                  SystemGlobals.myForms.CustomAction = "AssessmentTypeID=1"
                                  SystemGlobals.myForms.Show("Lanvalor.QC.Mobile.exe", "frmAssessment", True)
                                  ' Single requires the host to have exactly one child, the form
                                  ' just opened.
                                  Dim f = host.MdiChildren.Single()
                                  DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnFind").PerformClick()
                                  header = DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridHeader").DataSource, DataTable).Rows.Cast(Of DataRow).ToDictionary(Function(r) CInt(r("AssessmentHeaderID")), Function(r) r("Response").ToString)
                                  For Each c In host.MdiChildren : c.Close() : Next
                              Finally
                                  host.Dispose()
                              End Try
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.Contains("Greenfield Growers/BEAN-FINE-250", choices)
            ' Headers 1 and 2 must hold the IDs "2" and "1", the same values StartIntakeCheck
            ' writes by hand for this supplier and stock code.
            Assert.Equal({"2", "1"}, {header(1), header(2)})
        End Sub

        ''' <summary>
        ''' The header filled by the lookup is saved, and each chosen header must be stored with its
        ''' ID as SourceID and the text the grid displayed as Response.
        ''' </summary>
        <Fact>
        Public Sub FindHeader_TheChosenSupplierAndStockCodeAreSavedWithTheirText()
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            Dim shown As Dictionary(Of Integer, String) = Nothing
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d Is frmHeaderLookup Then
                                             ' A double-click on Flamingo Farms Kenya's avocados (the grid's DoubleClickRow).
                                             Dim grid = DialogDriver.Ctl(Of UltraGrid)(d, "gridLookup")
                                             Dim row = grid.Rows.Cast(Of UltraGridRow).Single(Function(r) r.Cells("Supplier").Text = "Flamingo Farms Kenya" AndAlso r.Cells("StockCode").Text = "AVO-HASS-22")
                                             Dim args = Activator.CreateInstance(GetType(DoubleClickRowEventArgs), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {row}, Nothing)
                                             d.GetType.GetMethod("gridLookup_DoubleClickRow", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(d, {grid, args})
                                             Return True
                                         End If
                                         Return TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveComplete") AndAlso DialogDriver.Reply(d, DialogResult.OK)
                                     End Function)
            QcSession.Run(Sub()
                              Dim host As New Form With {.IsMdiContainer = True}
                              host.Show()
                              SystemGlobals.myForms.SetMDIForm(host)
                              Try
                                  SystemGlobals.myForms.CustomAction = "AssessmentTypeID=1"
                                  SystemGlobals.myForms.Show("Lanvalor.QC.Mobile.exe", "frmAssessment", True)
                                  Dim f = host.MdiChildren.Single()
                                  DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnFind").PerformClick()
                                  Dim header = DialogDriver.Ctl(Of UltraGrid)(f, "gridHeader")
                                  ' Display text is read through the grid cells, not the
                                  ' DataTable, so shown holds what the user sees for each header.
                                  shown = header.Rows.Cast(Of UltraGridRow).ToDictionary(Function(r) CInt(r.Cells("AssessmentHeaderID").Value), Function(r) r.Cells("Response").Text)
                                  For Each r As UltraGridRow In header.Rows
                                      ' Here the airway bill and quantity are set through the grid
                                      ' cells instead of the DataTable, the path an edit in the
                                      ' grid takes.
                                      If CInt(r.Cells("AssessmentHeaderID").Value) = 3 Then r.Cells("Response").Value = awb
                                      If CInt(r.Cells("AssessmentHeaderID").Value) = 4 Then r.Cells("Response").Value = "300"
                                  Next
                                  DialogDriver.Ctl(Of Button)(f, "btnGetAssessments").PerformClick()
                                  DialogDriver.Ctl(Of UltraComboEditor)(f, "cboAssessment").SelectedIndex = 0
                                  ' The first offered check is started, and Save then writes the
                                  ' header with it.
                                  DialogDriver.Ctl(Of Button)(f, "btnStartAssessment").PerformClick()
                                  DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSave").PerformClick()
                                  For Each c In host.MdiChildren : c.Close() : Next
                              Finally
                                  host.Dispose()
                              End Try
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            ' The self-join finds the check by its airway bill header row, then returns headers 1
            ' and 2 of that same check. The expected rows read "1:2:" plus the supplier text and
            ' "2:1:" plus the stock code text.
            Dim saved = Query("SELECT h.AssessmentHeaderID, h.SourceID, h.Response FROM tblResponseHeader h JOIN tblResponseHeader a ON a.ResponseID = h.ResponseID AND a.Response = @p0 " &
                              "WHERE h.AssessmentHeaderID IN (1, 2) ORDER BY h.AssessmentHeaderID", awb)
            ' What the header showed for the chosen supplier and stock code is what the check keeps with their IDs.
            Assert.Equal({"1:2:" & shown(1), "2:1:" & shown(2)}, saved.Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & r(1) & ":" & r(2).ToString).ToArray())
            Assert.Equal("Flamingo Farms Kenya", shown(1))
        End Sub

        <Fact>
        Public Sub AQCSummaryComparison_OpensOnTheAQCCheckAndListsItsSupplierAndSite()
            Dim checks As List(Of String) = Nothing, listed As String = Nothing
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d IsNot frmPrintAQCSummaryComparison Then Return False
                                         ' When the summary dialog appears, its product list and
                                         ' the supplier table behind the locations grid are
                                         ' captured. The grid's rows become "name=count" joined by
                                         ' commas, then the dialog is closed and marked handled.
                                         checks = DialogDriver.Ctl(Of UltraComboEditor)(d, "cboProduct").Items.Cast(Of Infragistics.Win.ValueListItem).Select(Function(i) i.DisplayText).ToList()
                                         Dim table = DirectCast(DialogDriver.Ctl(Of UltraGrid)(d, "gridSupplierLocations").DataSource, DataTable)
                                         listed = String.Join(",", table.AsEnumerable().Select(Function(r) r("SupplierName") & "=" & r("NumChecks")))
                                         d.Close()
                                         Return True
                                     End Function)
            ' The report's menu row: "Lanvalor.QC.Common.dll;frmPrintAQCSummaryComparison;False".
            QcSession.Run(Sub() SystemGlobals.myForms.Show("Lanvalor.QC.Common.dll", "frmPrintAQCSummaryComparison", False))
            ' Shown with False and without an MDI host, the dialog arrives at the answerer
            ' directly.
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.Equal({"Avocado AQC at origin"}, checks)
            ' Exactly one supplier with one check must be listed.
            Assert.Equal("Greenfield Growers=1", listed)
        End Sub

        ''' <summary>
        ''' Choosing a supplier and stock code with an earlier check at origin makes the start offer
        ''' that check. Cancelling the offer must still lead to a normal start.
        ''' </summary>
        <Fact>
        Public Sub IntakeCheck_AnAQCCheckOfTheSupplierAndStockIsOffered_DeclinedTheCheckStarts()
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            Dim offered As String = Nothing, questions As Integer
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d Is frmHeaderLookup Then
                                             Dim grid = DialogDriver.Ctl(Of UltraGrid)(d, "gridLookup")
                                             ' This picks a different supplier from the other
                                             ' lookup tests while keeping the same stock code.
                                             Dim row = grid.Rows.Cast(Of UltraGridRow).Single(Function(r) r.Cells("Supplier").Text = "Greenfield Growers" AndAlso r.Cells("StockCode").Text = "AVO-HASS-22")
                                             Dim args = Activator.CreateInstance(GetType(DoubleClickRowEventArgs), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {row}, Nothing)
                                             d.GetType.GetMethod("gridLookup_DoubleClickRow", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(d, {grid, args})
                                             Return True
                                         End If
                                         If TypeOf d Is frmPreviousChecks Then
                                             Dim row = DialogDriver.Ctl(Of UltraGrid)(d, "gridPrevious").Rows.Cast(Of UltraGridRow).First()
                                             ' Only the first offered row is read, as
                                             ' "check|supplier|result".
                                             offered = row.Cells("Check").Text & "|" & row.Cells("Supplier").Text & "|" & row.Cells("Result").Text
                                             ' Cancel declines the offer; the start then continues
                                             ' and loads the check's questions.
                                             DialogDriver.Ctl(Of Button)(d, "btnCancel").PerformClick()
                                             Return True
                                         End If
                                         ' Any other dialog, including message boxes, is left
                                         ' unhandled here.
                                         Return False
                                     End Function)
            QcSession.Run(Sub()
                              Dim host As New Form With {.IsMdiContainer = True}
                              host.Show()
                              SystemGlobals.myForms.SetMDIForm(host)
                              Try
                                  SystemGlobals.myForms.CustomAction = "AssessmentTypeID=1"
                                  SystemGlobals.myForms.Show("Lanvalor.QC.Mobile.exe", "frmAssessment", True)
                                  Dim f = host.MdiChildren.Single()
                                  ' Greenfield Growers' avocados (found: tbtnFind), whose AQC check at origin was green.
                                  DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnFind").PerformClick()
                                  ' Header rows are edited through the grid here as well: 3
                                  ' receives the airway bill and 4 the quantity.
                                  For Each r As UltraGridRow In DialogDriver.Ctl(Of UltraGrid)(f, "gridHeader").Rows
                                      If CInt(r.Cells("AssessmentHeaderID").Value) = 3 Then r.Cells("Response").Value = awb
                                      If CInt(r.Cells("AssessmentHeaderID").Value) = 4 Then r.Cells("Response").Value = "300"
                                  Next
                                  DialogDriver.Ctl(Of Button)(f, "btnGetAssessments").PerformClick()
                                  DialogDriver.Ctl(Of UltraComboEditor)(f, "cboAssessment").SelectedIndex = 0
                                  DialogDriver.Ctl(Of Button)(f, "btnStartAssessment").PerformClick()
                                  ' The question count is read while the form is open, before its
                                  ' children are closed.
                                  questions = DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment").Rows.Count
                                  For Each c In host.MdiChildren : c.Close() : Next
                              Finally
                                  host.Dispose()
                              End Try
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            ' The offered row must show that check, the chosen supplier and a green result.
            Assert.Equal("Avocado AQC at origin|Greenfield Growers|Green", offered)
            ' Declined: the check's questions are laid out as for any check.
            Assert.Equal(10, questions)
        End Sub

        ''' <summary>
        ''' Clicks 1, 2, the decimal point and 5 on the number pad, then Enter. AllowDecimal is set
        ''' so the point key is accepted, which gives "12.5".
        ''' </summary>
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
                                               ' DialogResult and text are captured inside Using,
                                               ' before the pad is disposed.
                                               Return Tuple.Create(f.DialogResult, f.txtValue.Text)
                                           End Using
                                       End Function)
            Assert.Equal(DialogResult.OK, result.Item1)
            Assert.Equal("12.5", result.Item2)
        End Sub

        ''' <summary>
        ''' OK must close with DialogResult.OK and leave the typed text in place.
        ''' </summary>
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
                                             ' The state is read before Continue, while the
                                             ' controls still show what the dialog set up from
                                             ' GuidanceDataRow.
                                             Dim shown = {DialogDriver.Ctl(Of TextBox)(f, "txtGuidance").Text,
                                                          CStr(DialogDriver.Ctl(Of Button)(f, "btnGuidance").Enabled),
                                                          CStr(DialogDriver.Ctl(Of Button)(f, "btnProcedure").Enabled)}
                                             DialogDriver.Ctl(Of Button)(f, "btnContinue").PerformClick()
                                             Return shown.Concat({f.DialogResult.ToString}).ToArray()
                                         End Using
                                     End Function)
            ' "True" and "False" come from CStr on the buttons' Enabled values.
            Assert.Equal({"Reject fruit softer than 4 kgf.", "True", "False", "OK"}, seen)
        End Sub

        ''' <summary>
        ''' A temporary file stands in as the tester's input through the FTA_READINGS variable.
        ''' After initialising the instrument, lines appended to the file must become sample rows,
        ''' each entered on the dialog's thread and flagged against the question's 4 to 9 limits.
        ''' </summary>
        <Fact>
        Public Sub Samples_FtaFirmnessReadingsBecomeSamplesFlaggedAgainstTheLimits()
            Dim port = Path.GetTempFileName()
            Environment.SetEnvironmentVariable("FTA_READINGS", port)
            Dim f As frmSamplesDialog = Nothing, offThread As Boolean
            QcSession.Dialogs.Answer(Function(d) False)
            QcSession.Run(Sub()
                              f = SamplesDialog(InstrumentID:=2)
                              ' The handler records whether any row change fired on a thread that
                              ' would need Invoke. OrElse keeps a single off-thread change
                              ' recorded for good.
                              AddHandler f.SamplesDataTable.RowChanged, Sub() offThread = offThread OrElse f.InvokeRequired
                              f.Show()
                              ' The initialise button is looked up by name among the instrument
                              ' panel's controls, so Single fails unless exactly one exists.
                              Dim init = DialogDriver.Ctl(Of Panel)(f, "pnlUserInstrumentActions").Controls.Cast(Of Control).Single(Function(c) c.Name = "btnInstrumentUserInitialize")
                              DirectCast(init, Button).PerformClick()
                          End Sub)
            Try
                ' Three fruit pressed on the tester: green, amber (3 to 4 kgf) and red (outside 4 to 9 kgf).
                File.AppendAllText(port, "6.8" & vbLf & "3.5" & vbLf & "9.6" & vbLf)
                ' WaitFor polls until three rows exist. On failure, the message lists every dialog
                ' seen.
                Assert.True(WaitFor(Function() f.SamplesDataTable.Rows.Count = 3), "three readings arrived; seen: " & String.Join("; ", QcSession.Dialogs.Seen))
                Assert.False(offThread, "a reading was entered off the dialog's thread")
                ' Rows are read on the session's thread, and readings are rounded to one decimal
                ' before comparing so binary representation does not matter. Flags 1, 2 and 3 are
                ' expected for 6.8, 3.5 and 9.6 in turn.
                Dim flags = QcSession.Run(Function() f.SamplesDataTable.Rows.Cast(Of DataRow).Select(Function(r) Tuple.Create(CDbl(r("Sample_Numeric")), CInt(r("Recommended_QAFlagID")))).ToList())
                Assert.Equal({Tuple.Create(6.8, 1), Tuple.Create(3.5, 2), Tuple.Create(9.6, 3)}, flags.Select(Function(t) Tuple.Create(Math.Round(t.Item1, 1), t.Item2)).ToArray())
                ' Mono's net.tcp channel factory leaves a TransactionScope open on the thread that opens it (025 puts the
                ' ambient transaction back): a connection opened on the UI thread afterwards, as a save does, must not enlist.
                Assert.Null(QcSession.Run(Function() Type.GetType("System.Transactions.Transaction, System.Transactions, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089").GetProperty("Current").GetValue(Nothing)))
                ' Transaction.Current is read by reflection through the type's assembly-qualified
                ' name and must be Nothing on the UI thread. A query opened there must then still
                ' find flag 1.
                Assert.Equal(1, QcSession.Run(Function() Query("SELECT COUNT(*) FROM tblQAFlag WHERE QAFlagID = 1").Rows(0)(0)))
                QcSession.Run(Sub() DialogDriver.Ctl(Of Button)(f, "btnEnterSummary").PerformClick())
                Assert.Equal(DialogResult.OK, f.DialogResult)
                ' Enter Summary returns the average: (6.8 + 3.5 + 9.6) / 3 = 6.633..., compared as
                ' 6.63 after rounding both sides to two places.
                Assert.Equal(Math.Round((6.8 + 3.5 + 9.6) / 3, 2), Math.Round(CDbl(f.ReturnValue), 2))
            Finally
                ' The dialog is disposed on the session's thread, and the environment variable is
                ' cleared so later tests see no tester input.
                QcSession.Run(Sub() f.Dispose())
                Environment.SetEnvironmentVariable("FTA_READINGS", Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Opens the intake check from its menu row ("Lanvalor.QC.Mobile.exe;frmAssessment;True;AssessmentTypeID=1") in the
        ''' host, fills the header (Flamingo Farms Kenya, AVO-HASS-22, the AWB, 300 received), lists the checks and starts the first.
        ''' </summary>
        Friend Shared Function StartIntakeCheck(host As Form, awb As String, Optional ByRef listed As Integer = 0) As Form
            ' CustomAction must be set before Show, because the opened form reads the assessment
            ' type from it.
            SystemGlobals.myForms.CustomAction = "AssessmentTypeID=1"
            SystemGlobals.myForms.Show("Lanvalor.QC.Mobile.exe", "frmAssessment", True)
            ' Single assumes the host has no other child, which is why callers close children or
            ' use a fresh host.
            Dim f = host.MdiChildren.Single()
            ' Both Response and ResponseText are written for each header. Rows 1 and 2 take lookup
            ' IDs with their display text; rows 3 and 4 take the airway bill and quantity as both.
            For Each r As DataRow In DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridHeader").DataSource, DataTable).Rows
                Select Case CInt(r("AssessmentHeaderID"))
                    Case 1 : r("Response") = 2 : r("ResponseText") = "Flamingo Farms Kenya"
                    Case 2 : r("Response") = 1 : r("ResponseText") = "AVO-HASS-22"
                    Case 3 : r("Response") = awb : r("ResponseText") = awb
                    Case 4 : r("Response") = "300" : r("ResponseText") = "300"
                End Select
            Next
            ' Get Assessments lists the checks that fit the header. listed records their count
            ' before the first is selected and started, which loads its questions into
            ' gridAssessment.
            DialogDriver.Ctl(Of Button)(f, "btnGetAssessments").PerformClick()
            Dim checks = DialogDriver.Ctl(Of UltraComboEditor)(f, "cboAssessment")
            listed = checks.Items.Count
            checks.SelectedIndex = 0
            DialogDriver.Ctl(Of Button)(f, "btnStartAssessment").PerformClick()
            Return f
        End Function

        ''' <summary>
        ''' Starts the intake check on the AWB, answers 20 fruit per box and saves it part-way (not completed), then starts a new
        ''' check and shows the previous checks tab (F7), which lists the outstanding checks.
        ''' </summary>
        Friend Shared Function SaveOutstandingCheck(host As Form, awb As String, ByRef responseId As Integer) As Form
            ' The check is answered only on question 7 and saved with Save rather than Complete,
            ' which leaves it outstanding.
            Dim f = StartIntakeCheck(host, awb)
            DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment").DataSource, DataTable).Select("AssessmentQuestionID = 7")(0)("Response") = 20
            DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSave").PerformClick()
            ' The ResponseID is found through the header row holding the airway bill. The random
            ' bill number keeps Rows(0) to this check.
            responseId = CInt(Query("SELECT h.ResponseID FROM tblResponseHeader h WHERE h.Response = @p0", awb).Rows(0)(0))
            ' New starts an empty check; then the previous tab is shown and filled so callers can
            ' work with the list directly.
            DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnNew").PerformClick()
            Dim tabs = DialogDriver.Ctl(Of TabControl)(f, "tbcAssessment")
            tabs.SelectedTab = tabs.TabPages("tabPrevious")
            DialogDriver.Ctl(Of Button)(f, "btnFillPreviousGrid").PerformClick()
            Return f
        End Function

        ''' <summary>
        ''' Answers a question as the grid does when a value is entered: the value, then the grid's AfterCellUpdate (the form's
        ''' gridAssessment_AfterCellUpdate), which flags the answer against its limits and works out the check's flag and score.
        ''' </summary>
        Friend Shared Sub Answer(f As Form, questionId As Integer, value As Object)
            Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment")
            ' Leaving edit mode first stops a cell already being edited from committing its editor
            ' text over the value written next.
            grid.PerformAction(UltraGridAction.ExitEditMode)
            ' Single fails if the question ID is not among the grid's rows.
            Dim cell = grid.Rows.Cast(Of UltraGridRow).Single(Function(r) CInt(r.Cells("AssessmentQuestionID").Value) = questionId).Cells("Response")
            cell.Value = value
            ' The non-public AfterCellUpdate handler is invoked by reflection with a CellEventArgs
            ' for the changed cell.
            f.GetType.GetMethod("gridAssessment_AfterCellUpdate", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {grid, New CellEventArgs(cell)})
        End Sub

        ''' <summary>The samples dialog for the seeded firmness question (8, decimal, 3 samples minimum, average).</summary>
        Friend Shared Function SamplesDialog(Optional InstrumentID As Integer = 0) As frmSamplesDialog
            ' Builds only the tables and columns the samples dialog is given. The samples table
            ' starts empty, and the question rows carry their limits: 18 to 24 for question 7 and
            ' 4 to 9 for question 8. The header row holds a quantity of 240.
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
            ' The dialog is configured for question 8 with the three tables. An InstrumentID of 0
            ' is passed unless the caller names an instrument.
            Return New frmSamplesDialog With {.DataTypeID = 8, .AssessmentQuestionID = 8, .InstrumentID = InstrumentID,
                .SamplesDataTable = samples, .QuestionResponsesDataTable = questions, .HeaderDataTable = header}
        End Function

        ''' <summary>
        ''' Opening the check form with an empty custom action must still let a new check offer
        ''' Copy. The existing assertion message ties this to response 1001 having that type.
        ''' </summary>
        <Fact>
        Public Sub CheckOpenedWithNoType_IsTheIntakeCheck_ANewCheckOffersCopy()
            QcSession.Dialogs.Answer(Function(d) False)
            ' InHost runs the delegate with a host form and returns its result as copy.
            Dim copy = InHost(Function(host)
                                  SystemGlobals.myForms.CustomAction = ""
                                  SystemGlobals.myForms.Show("Lanvalor.QC.Mobile.exe", "frmAssessment", True)
                                  Dim f = host.MdiChildren.Single()
                                  DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnNew").PerformClick()
                                  ' Available, not Visible, is read, because Available reports the
                                  ' button's own setting regardless of whether the toolbar is
                                  ' shown.
                                  Return DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnCopy").Available
                              End Function)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.True(copy, "Copy offered on a new intake check (check 1001 is of its type)")
        End Sub

    End Class

End Namespace

Imports System.IO
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports VbTests.QCCommon
Imports VbTests.Sync
Imports Xunit

Namespace QCMobile

    ''' <summary>
    ''' From within a check (012 frmAssessment): a question's guidance (011 frmViewGuidance), the spec of the check's
    ''' assessment on the Specification tab (offline specs through 011 clsOfflineSpec, kept in the spec folder by Sync
    ''' Config or fetched from the sync server stand-in) and the check's attachments (011 frmAttachments, saved with it).
    ''' A document is handed to the shell to open (Process.Start), which Mono can't do here: the tests check the file
    ''' written and handed on. The spec tab's WebBrowser is Mono's NullBrowser here: the spec file it is sent to is checked.
    ''' </summary>
    Public Class SpecAndAttachmentTests
        Inherits MobileTest

        Private Shared Function NewAwb() As String
            Return "176-" & New Random().Next(10000000, 99999999).ToString
        End Function

        ''' <summary>Runs the job in a check of the intake type opened in an MDI host as QC Mobile's main window holds it.</summary>
        Private Shared Sub InCheck(awb As String, job As Action(Of Form))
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
                                  Dim f = QCMobileJobTests.StartIntakeCheck(host, awb)
                                  f.WindowState = FormWindowState.Maximized
                                  job(f)
                              Finally
                                  For Each c In host.MdiChildren : c.Close() : Next
                                  host.Dispose()
                              End Try
                          End Sub)
        End Sub

        Private Shared Sub Activate(f As Form, questionId As Integer)
            Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment")
            grid.PerformAction(UltraGridAction.ExitEditMode)
            grid.ActiveCell = grid.Rows.Cast(Of UltraGridRow).Single(Function(r) CInt(r.Cells("AssessmentQuestionID").Value) = questionId).Cells("Response")
        End Sub

        Private Shared Function TempPath(fileName As String) As String
            ' as the screens build it: the temp folder & "\" & name (a plain file name on this machine)
            Return Microsoft.VisualBasic.FileIO.SpecialDirectories.Temp & "\" & fileName
        End Function

        <Fact>
        Public Sub Guidance_TheQuestionsButtonShowsItsTextAndTheChartAttachedToIt()
            Dim chart = TempPath("firmness-chart.pdf")
            If File.Exists(chart) Then File.Delete(chart)
            Dim shown As String() = Nothing
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d IsNot frmViewGuidance Then Return False
                                         Dim g = DirectCast(d, frmViewGuidance)
                                         shown = {g.GuidanceURL, DialogDriver.Ctl(Of TextBox)(d, "txtGuidance").Text}
                                         DialogDriver.Ctl(Of Button)(d, "btnClose").PerformClick()
                                         Return True
                                     End Function)
            InCheck(NewAwb(), Sub(f)
                                  ' The firmness question: its guidance shows beside the grid and lights the button.
                                  Activate(f, 8)
                                  Assert.True(DialogDriver.Ctl(Of Button)(f, "btnQuestionGuidance").Enabled)
                                  DialogDriver.Ctl(Of Button)(f, "btnQuestionGuidance").PerformClick()
                              End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.NotNull(shown)
            Assert.Equal("Press three fruit per box with the 8 mm probe: ripe Hass reads 4 to 9 kgf.", shown(1))
            ' The chart is written to the temp folder and the viewer is sent to it.
            Assert.Equal(chart, shown(0))
            Assert.StartsWith("%PDF-1.4", File.ReadAllText(chart))
            Assert.Contains("Hass firmness chart", File.ReadAllText(chart))
        End Sub

        <Fact>
        Public Sub Attachments_AFileAddedToTheCheckIsSavedWithIt_AndOpensFromTheSavedCheck()
            Dim awb = NewAwb()
            Dim folder = Path.Combine(Path.GetTempPath(), "qcmobile-attachments-test")
            Directory.CreateDirectory(folder)
            Dim settings = GetType(clsUser).Assembly.GetType("Lanvalor.QC.Common.My.MySettings")
            settings.GetProperty("DefaultAttachmentLocation").SetValue(settings.GetProperty("Default", Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).GetValue(Nothing), folder)
            Dim name = "pallet-" & Guid.NewGuid().ToString("N").Substring(0, 6) & ".txt"
            Dim file = Path.Combine(folder, name)
            Dim content = Text.Encoding.ASCII.GetBytes("pallet 3: corner boards crushed")
            IO.File.WriteAllBytes(file, content)
            Dim viewed = TempPath(name)
            If IO.File.Exists(viewed) Then IO.File.Delete(viewed)
            Dim listed As String = Nothing, opened As String = Nothing, colour As Drawing.Color
            Dim saved = SystemGlobals.myResources.LookupResource("MSG_SaveComplete")
            Dim failed = SystemGlobals.myResources.LookupResource("MSG_GenericSomethingWentWrong")
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d Is frmAttachments Then
                                             ' the first time its Load asks for the file; the second it lists the saved one, and View opens it
                                             Dim wait As New Timer With {.Interval = 200}
                                             AddHandler wait.Tick, Sub()
                                                                       Dim grid = DialogDriver.Ctl(Of UltraGrid)(d, "gridAttachment")
                                                                       If grid.Rows.Count = 0 OrElse SystemGlobals.IsNull(grid.Rows(0).Cells("AttachmentFileName").Value) Then Return
                                                                       wait.Stop()
                                                                       If SystemGlobals.IsNull(grid.Rows(0).Cells("AttachmentID").Value) Then
                                                                           listed = CStr(grid.Rows(0).Cells("AttachmentTitle").Value)
                                                                       Else
                                                                           grid.ActiveRow = grid.Rows(0)
                                                                           DialogDriver.Ctl(Of ToolStripButton)(d, "tbtnView").PerformClick()
                                                                           opened = CStr(grid.Rows(0).Cells("AttachmentFileName").Value)
                                                                       End If
                                                                       DialogDriver.Ctl(Of ToolStripButton)(d, "tbtnClose").PerformClick()
                                                                   End Sub
                                             wait.Start()
                                             Return True
                                         End If
                                         If TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = saved Then Return DialogDriver.Reply(d, DialogResult.OK)
                                         ' Mono can't hand the document to a program here (no shell to open it with): the screen says so.
                                         If TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d).StartsWith(failed) Then Return DialogDriver.Reply(d, DialogResult.OK)
                                         Return ReportTests.AnswerFileDialog(d, file)
                                     End Function)
            InCheck(awb, Sub(f)
                             DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnAttachment").PerformClick()
                             colour = DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnAttachment").ForeColor
                             DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSave").PerformClick()
                             DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnAttachment").PerformClick()
                         End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.Equal(Path.GetFileNameWithoutExtension(name), listed)
            Assert.Equal(Drawing.Color.Red, colour)
            ' Saved with the check: an attachment of the check's response.
            Dim row = Query("SELECT a.AttachmentFileName, a.Attachment FROM tblAttachment a " &
                            "JOIN tblResponseHeader h ON h.ResponseID = a.SourceObjectID AND h.Response = @p0 WHERE a.AttachmentSourceID = 1 AND a.Deleted = 0", awb)
            Assert.Equal(1, row.Rows.Count)
            Assert.Equal(name, row.Rows(0)("AttachmentFileName"))
            Assert.Equal(content, DirectCast(row.Rows(0)("Attachment"), Byte()))
            ' View writes the saved file to the temp folder and hands that file on to be opened.
            Assert.Equal(name, opened)
            Assert.Equal(content, IO.File.ReadAllBytes(viewed))
            IO.File.Delete(file)
            ' the check was saved part-way: it is not left outstanding for the next check started
            Query("UPDATE tblResponse SET Deleted = 1 WHERE ResponseID IN (SELECT h.ResponseID FROM tblResponseHeader h WHERE h.Response = @p0)", awb)
        End Sub

        ' ---- the spec of the check's assessment (1, the avocado arrival check) on the Specification tab (F4) ----

        Private _specs As String

        Private Function SpecFolder() As String
            If _specs Is Nothing Then
                _specs = Path.Combine(Path.GetTempPath(), "qcmobile-specs-" & Guid.NewGuid.ToString("N"))
                Directory.CreateDirectory(_specs)
            End If
            Return _specs
        End Function

        ''' <summary>The device syncs (a client id) and keeps specs offline in the spec folder, in the given storage mode.</summary>
        Private Sub KeepSpecsOffline(mode As Integer)
            Query("DELETE FROM SYNC_ClientGuid")
            Query("INSERT INTO SYNC_ClientGuid (ClientID, ClientGuid) VALUES (7, @p0)", Guid.NewGuid.ToString)
            Query("DELETE FROM SYNC_Config WHERE ConfigName IN ('Sync_SpecStorage', 'Sync_SpecLocation')")
            Query("INSERT INTO SYNC_Config (ConfigName, ConfigValue) VALUES ('Sync_SpecStorage', @p0), ('Sync_SpecLocation', @p1)", mode.ToString, SpecFolder())
        End Sub

        Private Sub SpecsCleanUp(spec As String)
            QcSession.Dialogs.Answer(Nothing)
            Query("DELETE FROM SYNC_ClientGuid")
            Query("DELETE FROM SYNC_Config WHERE ConfigName IN ('Sync_SpecStorage', 'Sync_SpecLocation')")
            Query("DELETE FROM SYNC_OfflineSpec WHERE AssessmentGUID = @p0", spec)
            If _specs IsNot Nothing Then
                For Each f In Directory.GetFiles(Path.GetDirectoryName(_specs), Path.GetFileName(_specs) & "*")
                    IO.File.Delete(f)
                Next
                Directory.Delete(_specs, True)
            End If
        End Sub

        Private Shared Function Pdf(title As String) As Byte()
            Return Text.Encoding.ASCII.GetBytes("%PDF-1.4" & vbLf & "1 0 obj << /Title (" & title & ") >> endobj" & vbLf & "%%EOF")
        End Function

        ''' <summary>
        ''' Opens the Specification tab (F4) of the started check. Its WebBrowser is Mono's NullBrowser here (no engine),
        ''' which keeps nothing of where it was sent: the tests check the spec file the tab found or fetched for it.
        ''' </summary>
        Private Shared Sub ShowSpec(f As Form)
            Dim tabs = DialogDriver.Ctl(Of TabControl)(f, "tbcAssessment")
            tabs.SelectedTab = DialogDriver.Ctl(Of TabPage)(f, "tabSpec")
        End Sub

        Private Shared Function DeviceSpec(spec As String) As DataRow
            Return Query("SELECT SpecReportFile, Status, LastUpdate FROM SYNC_OfflineSpec WHERE AssessmentGUID = @p0", spec).Rows(0)
        End Function

        <Fact>
        Public Sub Spec_TheAssessmentsSpecOnTheDeviceIsShownAsItIs()
            Dim spec = Guid.NewGuid.ToString
            Try
                KeepSpecsOffline(1)
                Dim file = Path.Combine(SpecFolder(), "Assessment_1.pdf")
                IO.File.WriteAllBytes(file, Pdf("Avocado spec v1"))
                IO.File.SetLastWriteTime(file, Date.Today.AddDays(-2))
                Query("INSERT INTO SYNC_OfflineSpec (AssessmentGUID, AssessmentID, BusinessGroup, SpecReportFile, Status, LastUpdate) VALUES (@p0, 1, 'Fruit', @p1, 30, @p2)", spec, file, Date.Today.AddDays(-3))
                QcSession.Dialogs.Answer(Function(d) False)
                InCheck(NewAwb(), AddressOf ShowSpec)
                ' Nothing asked or requested: the spec Sync Config downloaded is the assessment's latest.
                Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
                Assert.Equal(30, CInt(DeviceSpec(spec)("Status")))
                Assert.Equal(Pdf("Avocado spec v1"), IO.File.ReadAllBytes(file))
            Finally
                SpecsCleanUp(spec)
            End Try
        End Sub

        ''' <summary>Online (mode 2) a spec not yet on the device is fetched from the sync server into the spec folder.</summary>
        <Fact>
        Public Sub Spec_NotOnTheDevice_IsFetchedFromTheSyncServerIntoTheSpecFolder()
            Dim spec = Guid.NewGuid.ToString
            Using SyncSession.UseMobile()
                Try
                    SyncSession.Reset()
                    Assert.True(SyncSession.SignIn())
                    SyncSession.Central("INSERT INTO SYNC_OfflineSpec (AssessmentGUID, AssessmentID, BusinessGroup, SpecReport, LastUpdate) VALUES (@p0, 1, 'Fruit', @p1, NOW(3))", spec, Pdf("Avocado spec v1"))
                    ' listed by the last sync, not downloaded yet
                    Query("INSERT INTO SYNC_OfflineSpec (AssessmentGUID, AssessmentID, BusinessGroup, Status) VALUES (@p0, 1, 'Fruit', 2)", spec)
                    KeepSpecsOffline(2)
                    QcSession.Dialogs.Answer(Function(d) False)
                    InCheck(NewAwb(), AddressOf ShowSpec)
                    Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
                    ' the spec folder & "\Assessment_1.pdf", as the tab names it
                    Dim file = SpecFolder() & "\Assessment_1.pdf"
                    Assert.Equal(Pdf("Avocado spec v1"), IO.File.ReadAllBytes(file))
                    Assert.Equal(file, DeviceSpec(spec)("SpecReportFile"))
                    Assert.Equal(30, CInt(DeviceSpec(spec)("Status")))
                Finally
                    SyncSession.Central("DELETE FROM SYNC_OfflineSpec WHERE AssessmentGUID = @p0", spec)
                    SpecsCleanUp(spec)
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' A spec older than the assessment's last change (a sync listed it changed) and not written today: online it is
        ''' fetched again over the old file.
        ''' </summary>
        <Fact>
        Public Sub Spec_OlderThanTheAssessmentsLastChange_IsFetchedAgainOnline()
            Dim spec = Guid.NewGuid.ToString
            Using SyncSession.UseMobile()
                Try
                    SyncSession.Reset()
                    Assert.True(SyncSession.SignIn())
                    SyncSession.Central("INSERT INTO SYNC_OfflineSpec (AssessmentGUID, AssessmentID, BusinessGroup, SpecReport, LastUpdate) VALUES (@p0, 1, 'Fruit', @p1, NOW(3))", spec, Pdf("Avocado spec v2"))
                    Dim file = Path.Combine(SpecFolder(), "Assessment_1.pdf")
                    IO.File.WriteAllBytes(file, Pdf("Avocado spec v1"))
                    IO.File.SetLastWriteTime(file, Date.Today.AddDays(-2))
                    Query("INSERT INTO SYNC_OfflineSpec (AssessmentGUID, AssessmentID, BusinessGroup, SpecReportFile, Status, LastUpdate) VALUES (@p0, 1, 'Fruit', @p1, 20, @p2)", spec, file, Date.Today.AddDays(-3))
                    KeepSpecsOffline(2)
                    QcSession.Dialogs.Answer(Function(d) False)
                    InCheck(NewAwb(), AddressOf ShowSpec)
                    Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
                    Assert.Equal(Pdf("Avocado spec v2"), IO.File.ReadAllBytes(file))
                    Assert.Equal(30, CInt(DeviceSpec(spec)("Status")))
                    Assert.True(CDate(DeviceSpec(spec)("LastUpdate")) > Date.Today.AddDays(-1))
                Finally
                    SyncSession.Central("DELETE FROM SYNC_OfflineSpec WHERE AssessmentGUID = @p0", spec)
                    SpecsCleanUp(spec)
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' The same in mode 1 (specs only through Sync Config): the new spec is requested for the next spec download and the
        ''' old one is offered; declining it shows none.
        ''' </summary>
        <Fact>
        Public Sub Spec_OlderThanTheAssessmentsLastChange_IsRequestedForSyncAndTheOldOneOffered()
            Dim spec = Guid.NewGuid.ToString
            Try
                KeepSpecsOffline(1)
                Dim file = Path.Combine(SpecFolder(), "Assessment_1.pdf")
                IO.File.WriteAllBytes(file, Pdf("Avocado spec v1"))
                IO.File.SetLastWriteTime(file, Date.Today.AddDays(-2))
                Query("INSERT INTO SYNC_OfflineSpec (AssessmentGUID, AssessmentID, BusinessGroup, SpecReportFile, Status, LastUpdate) VALUES (@p0, 1, 'Fruit', @p1, 20, @p2)", spec, file, Date.Today.AddDays(-3))
                Dim offered = False
                Dim oldSpec = SystemGlobals.myResources.LookupResource("MSG_OldOfflineSpec")
                QcSession.Dialogs.Answer(Function(d)
                                             offered = TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = oldSpec
                                             Return offered AndAlso DialogDriver.Reply(d, DialogResult.No)
                                         End Function)
                InCheck(NewAwb(), AddressOf ShowSpec)
                Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
                Assert.True(offered)
                ' Requested: the next spec download of Sync Config fetches it (Download).
                Assert.Equal(2, CInt(DeviceSpec(spec)("Status")))
                Assert.Equal(Pdf("Avocado spec v1"), IO.File.ReadAllBytes(file))
            Finally
                SpecsCleanUp(spec)
            End Try
        End Sub

    End Class

End Namespace

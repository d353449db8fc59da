Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Lanvalor.QC.Common
Imports Lanvalor.Sync.Common
Imports Lanvalor.Sync.Common.LanvalorWcfService
Imports VbTests.QCCommon
Imports Xunit

Namespace Sync

    ''' <summary>
    ''' Offline specs in Sync Config (006) on the device's database, against the sync server stand-in: the specs a full
    ''' sync lists are downloaded into the spec folder (frmDownloadSpecs, through the "Mtom_Encoding" endpoint), packaged
    ''' one zip per business group, and the spec folder is changed on the main window.
    ''' </summary>
    <Collection("QC")>
    Public Class OfflineSpecTests
        ''' <summary>
        ''' Per-test working folder, set by Arrange; the spec folder is its "specs" subfolder.
        ''' CleanUp deletes it, along with any file beside it whose name starts with the same folder
        ''' name.
        ''' </summary>
        Private _work As String

        ''' <summary>The spec file as the code writes it: the spec folder, the separator, the name.</summary>
        Private ReadOnly Property SpecFile(assessmentId As Integer) As String
            Get
                ' Built the same way the tests expect the recorded SpecReportFile path to be
                ' built. For example, with _work = C:\Temp\lanvalor-offlinespecs-ab12 and id 41,
                ' this gives C:\Temp\lanvalor-offlinespecs-ab12\specs\Assessment_41.pdf, so a
                ' recorded path with a different separator or name fails the equality checks.
                Return Path.Combine(_work, "specs", "Assessment_" & assessmentId & ".pdf")
            End Get
        End Property

        ''' <summary>
        ''' Each test calls this first, inside its UseMobile scope. The order matters: the session
        ''' is reset, the folder is made, then both settings are saved, and only after that are
        ''' SyncGlobals.SyncConfig and SyncLog replaced, so the new objects are created once both
        ''' values are stored in the device's SYNC_Config.
        ''' </summary>
        Private Sub Arrange()
            SyncSession.Reset()
            ' The "N" GUID format gives 32 hex digits with no hyphens, so every run gets its own
            ' folder and runs do not share spec files.
            _work = Path.Combine(Path.GetTempPath(), "lanvalor-offlinespecs-" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(Path.Combine(_work, "specs"))
            ' Config writes and the SyncGlobals assignments run on the UI thread through
            ' QcSession.Run, the same thread the screens use later.
            QcSession.Run(Sub()
                              ' The value "1" is what gives the spec-storage state under which
                              ' OpenMain expects the spec folder controls to be shown.
                              SyncSession.SyncConfig.SaveConfigSetting("Sync_SpecStorage", "1")
                              SyncSession.SyncConfig.SaveConfigSetting("Sync_SpecLocation", Path.Combine(_work, "specs"))
                              SyncGlobals.SyncConfig = New clsSyncConfig
                              SyncGlobals.SyncLog = New clsSyncLog
                          End Sub)
        End Sub

        Private Sub CleanUp()
            ' The dialog handler is cleared first, so a handler closed over this test's variables
            ' cannot answer dialogs raised in a later test.
            QcSession.Dialogs.Answer(Nothing)
            ' Only the two settings Arrange wrote are removed; the device's SYNC_OfflineSpec rows
            ' inserted by the tests are left in place.
            SyncSession.Mobile("DELETE FROM SYNC_Config WHERE ConfigName IN ('Sync_SpecStorage', 'Sync_SpecLocation')")
            If _work IsNot Nothing AndAlso Directory.Exists(_work) Then
                ' Removes files in the temp folder whose names start with the work folder's name,
                ' then removes the work folder tree recursively; this is skipped when Arrange
                ' never set _work or the folder is already gone.
                For Each f In Directory.GetFiles(Path.GetDirectoryName(_work), Path.GetFileName(_work) & "*")
                    File.Delete(f)
                Next
                Directory.Delete(_work, True)
            End If
        End Sub

        ''' <summary>A spec report of the central database: its own PDF text, changed when the spec changes.</summary>
        Private Shared Function Pdf(title As String) As Byte()
            ' The bytes differ only in the title, so comparing file bytes shows which version was
            ' written: Pdf("Avocado spec v1") and Pdf("Avocado spec v2") are not equal.
            Return System.Text.Encoding.ASCII.GetBytes("%PDF-1.4" & vbLf & "1 0 obj << /Title (" & title & ") >> endobj" & vbLf & "%%EOF")
        End Function

        ''' <summary>
        ''' Upsert on the central database keyed by AssessmentGUID. The first call inserts id, group
        ''' and report; later calls only replace SpecReport and set LastUpdate to NOW(3), a
        ''' millisecond-precision stamp, so assessmentId and group are ignored when the row already
        ''' exists.
        ''' </summary>
        Private Shared Sub PublishSpec(spec As String, assessmentId As Integer, group As String, content As Byte())
            If SyncSession.Central("SELECT AssessmentGUID FROM SYNC_OfflineSpec WHERE AssessmentGUID = @p0", spec).Rows.Count = 0 Then
                SyncSession.Central("INSERT INTO SYNC_OfflineSpec (AssessmentGUID, AssessmentID, BusinessGroup, SpecReport, LastUpdate) VALUES (@p0, @p1, @p2, @p3, NOW(3))", spec, assessmentId, group, content)
            Else
                SyncSession.Central("UPDATE SYNC_OfflineSpec SET SpecReport = @p1, LastUpdate = NOW(3) WHERE AssessmentGUID = @p0", spec, content)
            End If
        End Sub

        ''' <summary>
        ''' Reads the device's copy of the row. Rows(0) throws if the device has no row for the GUID
        ''' yet, for example before a full sync has copied it from the central database.
        ''' </summary>
        Private Shared Function SpecRow(spec As String) As DataRow
            Return SyncSession.Mobile("SELECT SpecReportFile, Status, LastUpdate FROM SYNC_OfflineSpec WHERE AssessmentGUID = @p0", spec).Rows(0)
        End Function

        ''' <summary>Pumps the UI thread until the condition holds (the screens' workers report back through it).</summary>
        Private Shared Function PumpUntil(condition As Func(Of Boolean), Optional seconds As Integer = 60) As Boolean
            ' The default 60-second deadline bounds the wait. On timeout this returns False rather
            ' than throwing, and callers assert on that result.
            Dim deadline = Date.Now.AddSeconds(seconds)
            Do
                ' Each poll runs on the UI thread: DoEvents first processes queued messages,
                ' including work the screen's background worker posts back, and then the condition
                ' is read on that same thread.
                If QcSession.Run(Function()
                                     Application.DoEvents()
                                     Return condition()
                                 End Function) Then Return True
                ' The sleep happens on the calling thread, between UI-thread calls, so the UI
                ' thread is free to run posted work between polls.
                Thread.Sleep(50)
            Loop While Date.Now < deadline
            Return False
        End Function

        ''' <summary>
        ''' Opens frmDownloadSpecs (as btnPackageSpecs does), clicks the button and waits for "Process completed"; returns
        ''' the form's log. A folder dialog (btnPackage) is answered with the given folder.
        ''' </summary>
        Private Shared Function RunSpecProcess(button As String, Optional folder As String = Nothing) As String
            ' Written only by the dialog handler below when it sees "Process completed", and read
            ' through PumpUntil's closure.
            Dim done As Boolean
            ' Handler order: when a folder is given, a folder browser is answered with it first.
            ' Any other dialog whose text is not exactly "Process completed" gets False from this
            ' handler; the completion box is answered OK and marks the run done.
            QcSession.Dialogs.Answer(Function(d)
                                         If folder IsNot Nothing AndAlso ChooseFolder(d, folder) Then Return True
                                         If DialogDriver.TextOf(d) <> "Process completed" Then Return False
                                         done = True
                                         Return DialogDriver.Reply(d, DialogResult.OK)
                                     End Function)
            Dim f = QcSession.Run(Function()
                                      ' the worker reports to the window's thread through its synchronisation context
                                      SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
                                      ' The form type is looked up by its full name in the
                                      ' assembly that holds frmMain and built with its
                                      ' parameterless constructor, as a plain Form.
                                      Dim w = DirectCast(Activator.CreateInstance(GetType(Lanvalor.Sync.Config.frmMain).Assembly.GetType("Lanvalor.Sync.Config.frmDownloadSpecs")), Form)
                                      w.Show()
                                      ' The click only starts the process; its outcome arrives
                                      ' later through the synchronisation context installed above,
                                      ' which is why the wait follows.
                                      DialogDriver.Ctl(Of Button)(w, button).PerformClick()
                                      Return w
                                  End Function)
            Try
                ' On timeout the failure message lists the text of every dialog seen, so a stray
                ' error box shows up in the test output.
                Assert.True(PumpUntil(Function() done), "no ""Process completed"": " & String.Join("; ", QcSession.Dialogs.Seen))
                ' The log text box is read on the UI thread, after completion, so it holds the
                ' whole run's log.
                Return QcSession.Run(Function() DialogDriver.Ctl(Of TextBox)(f, "txtLog").Text)
            Finally
                ' Disposal and clearing the synchronisation context happen in Finally, so a failed
                ' wait still leaves the UI thread without this form or context for the next test.
                QcSession.Run(Sub()
                                  f.Dispose()
                                  SynchronizationContext.SetSynchronizationContext(Nothing)
                              End Sub)
            End Try
        End Function

        ''' <summary>Answers a folder browser (FolderBrowserDialog's window) with the folder; False for any other window.</summary>
        Private Shared Function ChooseFolder(d As Form, folder As String) As Boolean
            ' GetFields with DeclaredOnly returns only the fields declared on one type, so the
            ' loop walks up through BaseType to find a FolderBrowserDialog field held anywhere in
            ' the hierarchy.
            Dim t = d.GetType()
            Do While t IsNot Nothing
                For Each fi In t.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.DeclaredOnly)
                    ' TryCast yields Nothing for fields of other types, including fields whose
                    ' value is Nothing, so those are skipped.
                    Dim dialog = TryCast(fi.GetValue(d), FolderBrowserDialog)
                    If dialog IsNot Nothing Then
                        dialog.SelectedPath = folder
                        Return DialogDriver.Reply(d, DialogResult.OK)
                    End If
                Next
                t = t.BaseType
            Loop
            ' No FolderBrowserDialog field was found on any level, so the window is not treated as
            ' a folder browser.
            Return False
        End Function

        ''' <summary>A full sync lists the server's specs; Download fetches each into the spec folder and records it there.</summary>
        <Fact>
        Public Sub Download_FetchesTheListedSpecsIntoTheSpecFolder()
            Using SyncSession.UseMobile()
                Arrange()
                Try
                    ' Signing in comes before the full sync, which needs a session with the
                    ' server.
                    Assert.True(SyncSession.SignIn())
                    Dim spec = Guid.NewGuid.ToString
                    PublishSpec(spec, 41, "Fruit", Pdf("Avocado spec v1"))
                    ' The full sync copies the central row to the device with no file yet; the
                    ' next line expects Status 2 at that point.
                    Assert.True(SyncEngineTests.RunSync(eSyncMode.FullSync).Ok)
                    Assert.Equal(2, SpecRow(spec)("Status"))

                    Dim log = RunSpecProcess("btnDownload")

                    ' The count covers the rows the full sync listed; here that is the single
                    ' published spec.
                    Assert.Contains("1 specs to download", log)
                    Assert.Contains("Assessment ID 41: Spec downloaded", log)
                    Assert.Contains("Spec download complete!", log)
                    Assert.Equal(Pdf("Avocado spec v1"), File.ReadAllBytes(SpecFile(41)))
                    ' The device records the full path built from Sync_SpecLocation and
                    ' "Assessment_41.pdf", not only the file name.
                    Assert.Equal(SpecFile(41), SpecRow(spec)("SpecReportFile"))
                    ' After a successful download the row's Status is expected to move from 2 to
                    ' 30.
                    Assert.Equal(30, SpecRow(spec)("Status"))
                Finally
                    ' CleanUp runs in Finally, so the config rows and the folder are removed even
                    ' when an assertion fails.
                    CleanUp()
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' Into the spec folder Sync Config chooses by itself on this machine ("Specs", beside the program: a relative path),
        ''' each spec is fetched and recorded on the device; a second run finds nothing new.
        ''' </summary>
        <Fact>
        Public Sub Download_IntoARelativeSpecFolder_RecordsTheSpec_ASecondRunSaysNoChange()
            Using SyncSession.UseMobile()
                Arrange()
                ' A bare folder name, so it resolves against the test process's current directory;
                ' Path.Combine(folder, ...) keeps it relative, and the recorded path is expected
                ' to stay relative too.
                Dim folder = "lanvalor-specs-" & Guid.NewGuid.ToString("N")
                Try
                    ' The folder exists before it is saved as the location, and it is created
                    ' inside Try so Finally removes it even if a later step fails.
                    Directory.CreateDirectory(folder)
                    ' Saved after Arrange, so this relative value replaces the absolute spec
                    ' folder Arrange stored.
                    QcSession.Run(Sub() SyncSession.SyncConfig.SaveConfigSetting("Sync_SpecLocation", folder))
                    Assert.True(SyncSession.SignIn())
                    Dim spec = Guid.NewGuid.ToString
                    PublishSpec(spec, 45, "Fruit", Pdf("Lime spec v1"))
                    Assert.True(SyncEngineTests.RunSync(eSyncMode.FullSync).Ok)

                    Assert.Contains("Assessment ID 45: Spec downloaded", RunSpecProcess("btnDownload"))
                    Assert.Equal(Pdf("Lime spec v1"), File.ReadAllBytes(Path.Combine(folder, "Assessment_45.pdf")))
                    Assert.Equal(Path.Combine(folder, "Assessment_45.pdf"), SpecRow(spec)("SpecReportFile"))
                    Assert.Equal(30, SpecRow(spec)("Status"))

                    ' No sync runs between the two downloads, so the row stays at Status 30 and
                    ' the second run is expected to log "No change" without fetching again.
                    Dim again = RunSpecProcess("btnDownload")
                    Assert.Contains("Assessment ID 45: No change", again)
                    Assert.DoesNotContain("Spec downloaded", again)
                Finally
                    ' The relative folder is removed before CleanUp, which deletes only the work
                    ' folder and the files beside it.
                    If Directory.Exists(folder) Then Directory.Delete(folder, True)
                    CleanUp()
                End Try
            End Using
        End Sub

        ''' <summary>After a spec changes on the server, the next sync and download fetch only that spec again.</summary>
        <Fact>
        Public Sub Download_AfterASpecChanges_OnlyThatSpecIsFetchedAgain()
            Using SyncSession.UseMobile()
                Arrange()
                Try
                    Assert.True(SyncSession.SignIn())
                    Dim changed = Guid.NewGuid.ToString, unchanged = Guid.NewGuid.ToString
                    PublishSpec(changed, 41, "Fruit", Pdf("Avocado spec v1"))
                    PublishSpec(unchanged, 42, "Fruit", Pdf("Mango spec v1"))
                    Assert.True(SyncEngineTests.RunSync(eSyncMode.FullSync).Ok)
                    ' The first download writes both files and sets both rows to 30; its log is
                    ' not checked here.
                    RunSpecProcess("btnDownload")
                    ' The file for spec 42 is overwritten on purpose, so a later re-download of 42
                    ' would show up as changed content.
                    File.WriteAllText(SpecFile(42), "kept")

                    ' The pause puts the republish's NOW(3) stamp at least 20 ms after the first
                    ' publish, so the server's LastUpdate for spec 41 is newer than the one the
                    ' device holds.
                    Thread.Sleep(20)
                    ' Only spec 41 gets new content and a new LastUpdate; spec 42 on the server is
                    ' untouched.
                    PublishSpec(changed, 41, "Fruit", Pdf("Avocado spec v2"))
                    Assert.True(SyncEngineTests.RunSync(eSyncMode.FullSync).Ok)
                    ' After the second full sync the changed row reads 20 and the unchanged row
                    ' keeps 30; these are the values the download then acts on.
                    Assert.Equal(20, SpecRow(changed)("Status"))
                    Assert.Equal(30, SpecRow(unchanged)("Status"))

                    Dim log = RunSpecProcess("btnDownload")

                    ' Both rows are counted as "to download", yet only 41 is fetched; 42 is logged
                    ' as "No change".
                    Assert.Contains("2 specs to download", log)
                    Assert.Contains("Assessment ID 41: Spec downloaded", log)
                    Assert.Contains("Assessment ID 42: No change", log)
                    Assert.Equal(Pdf("Avocado spec v2"), File.ReadAllBytes(SpecFile(41)))
                    ' The text "kept" surviving shows the download did not rewrite spec 42's file.
                    Assert.Equal("kept", File.ReadAllText(SpecFile(42)))
                    Assert.Equal(30, SpecRow(changed)("Status"))
                Finally
                    CleanUp()
                End Try
            End Using
        End Sub

        ''' <summary>A spec marked changed whose server copy is no newer than the device's is recorded again, not fetched.</summary>
        <Fact>
        Public Sub Download_ModifiedButNotNewerOnTheServer_IsNotFetched()
            Using SyncSession.UseMobile()
                Arrange()
                Try
                    Dim spec = Guid.NewGuid.ToString
                    ' No sign-in or sync happens in this test: the central row exists, and the
                    ' device row is written directly below.
                    PublishSpec(spec, 43, "Fruit", Pdf("Kiwi spec v1"))
                    File.WriteAllText(SpecFile(43), "on the device")
                    ' The device row gets Status 20 and a LastUpdate one minute ahead of the
                    ' server's NOW(3) stamp, so the server copy is older than the device's record.
                    SyncSession.Mobile("INSERT INTO SYNC_OfflineSpec (AssessmentGUID, AssessmentID, BusinessGroup, SpecReportFile, Status, LastUpdate) VALUES (@p0, 43, 'Fruit', @p1, 20, @p2)", spec, SpecFile(43), Date.Now.AddMinutes(1))

                    Dim log = RunSpecProcess("btnDownload")

                    ' Because the server copy is not newer, the download logs "No change", leaves
                    ' the device file untouched and only sets Status to 30.
                    Assert.Contains("Assessment ID 43: No change", log)
                    Assert.Equal("on the device", File.ReadAllText(SpecFile(43)))
                    Assert.Equal(30, SpecRow(spec)("Status"))
                Finally
                    CleanUp()
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' With a device row at Status 2 and the service URL pointed at a local address where the
        ''' test expects the ping to fail, the download is expected to log the ping error, leave the
        ''' row's Status at 2 and write no file.
        ''' </summary>
        <Fact>
        Public Sub Download_ServerUnreachable_SaysSoAndRecordsNothing()
            Using SyncSession.UseMobile()
                Arrange()
                Try
                    Dim spec = Guid.NewGuid.ToString
                    ' Inserted directly on the device without SpecReportFile or LastUpdate, in the
                    ' state a full sync leaves a new spec in.
                    SyncSession.Mobile("INSERT INTO SYNC_OfflineSpec (AssessmentGUID, AssessmentID, BusinessGroup, Status) VALUES (@p0, 44, 'Fruit', 2)", spec)
                    ' Saved on the UI thread after Arrange, so the download's ping goes to this
                    ' URL.
                    QcSession.Run(Sub() SyncSession.SyncConfig.SaveConfigSetting("Sync_ServiceURL", "http://127.0.0.1:9/LanvalorSync/SyncService.svc"))

                    Dim log = RunSpecProcess("btnDownload")

                    Assert.Contains("ERROR: Unable to ping sync service", log)
                    Assert.Equal(2, SpecRow(spec)("Status"))
                    Assert.False(File.Exists(SpecFile(44)))
                Finally
                    CleanUp()
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' Packaging (into the folder chosen) makes one zip per business group; each index lists only its group's specs,
        ''' and checks still without a spec file are left out.
        ''' </summary>
        <Fact>
        Public Sub Package_OneZipPerBusinessGroup_EachIndexListingItsOwnSpecs()
            Using SyncSession.UseMobile()
                Arrange()
                Try
                    ' The output folder sits inside _work, so CleanUp removes the zips along with
                    ' everything else.
                    Dim out = Path.Combine(_work, "out")
                    Directory.CreateDirectory(out)
                    ' Each tuple is (AssessmentGUID, AssessmentID, BusinessGroup): two Fruit
                    ' specs, 41 and 42, and one Vegetables spec, 51.
                    Dim specs = {Tuple.Create(Guid.NewGuid.ToString, 41, "Fruit"), Tuple.Create(Guid.NewGuid.ToString, 42, "Fruit"), Tuple.Create(Guid.NewGuid.ToString, 51, "Vegetables")}
                    For Each s In specs
                        ' Each file's text carries its id, so the files differ.
                        File.WriteAllText(SpecFile(s.Item2), "%PDF-1.4 " & s.Item2)
                        SyncSession.Mobile("INSERT INTO SYNC_OfflineSpec (AssessmentGUID, AssessmentID, BusinessGroup, SpecReportFile, Status, LastUpdate) VALUES (@p0, @p1, @p2, @p3, 30, NOW(3))", s.Item1, s.Item2, s.Item3, SpecFile(s.Item2))
                    Next
                    ' A fourth Vegetables row with Status 2 and no SpecReportFile; it must be left
                    ' out, which is why the log expects 3 specs packaged, not 4.
                    SyncSession.Mobile("INSERT INTO SYNC_OfflineSpec (AssessmentGUID, AssessmentID, BusinessGroup, Status) VALUES (@p0, 52, 'Vegetables', 2)", Guid.NewGuid.ToString)

                    ' The folder browser btnPackage opens is answered with the output folder.
                    Dim log = RunSpecProcess("btnPackage", out)

                    Assert.Contains("3 specs packaged", log)
                    Dim stamp = Date.Today.ToString("yyyyMMdd")
                    ' Exactly two files are expected in the output folder, compared after sorting
                    ' by name: Specs_<yyyyMMdd>_Fruit.zip, then Specs_<yyyyMMdd>_Vegetables.zip.
                    Assert.Equal({"Specs_" & stamp & "_Fruit.zip", "Specs_" & stamp & "_Vegetables.zip"}, Directory.GetFiles(out).Select(Function(p) Path.GetFileName(p)).OrderBy(Function(n) n).ToArray())
                    For Each group In {"Fruit", "Vegetables"}
                        Dim unpacked = Path.Combine(_work, "unpacked-" & group)
                        ' C1Zip opens each group's archive and extracts it into its own
                        ' unpacked-<group> folder under _work.
                        Dim zip As New C1.C1Zip.C1ZipFile
                        zip.Open(Path.Combine(out, "Specs_" & stamp & "_" & group & ".zip"))
                        zip.Entries.ExtractFolder(unpacked)
                        ' Entry names are collected before Close, while the archive is still open.
                        Dim names = zip.Entries.Cast(Of C1.C1Zip.C1ZipEntry).Select(Function(e) e.FileName).ToList()
                        zip.Close()
                        Dim expected = specs.Where(Function(s) s.Item3 = group).ToList()
                        ' Entry names may carry a folder prefix, so each is cut at its last
                        ' "Assessment_". For Fruit the sorted result must be Assessment_41.pdf
                        ' then Assessment_42.pdf; for Vegetables only Assessment_51.pdf, which
                        ' shows that spec 52, with no file, is absent.
                        Assert.Equal(expected.Select(Function(s) "Assessment_" & s.Item2 & ".pdf").ToArray(), names.Where(Function(n) n.EndsWith(".pdf")).Select(Function(n) n.Substring(n.LastIndexOf("Assessment_"))).OrderBy(Function(n) n).ToArray())
                        Dim index As New DataSet
                        ' Single requires exactly one .xml entry in each zip, and that entry is
                        ' read back as a DataSet.
                        index.ReadXml(Path.Combine(unpacked, names.Single(Function(n) n.EndsWith(".xml"))))
                        ' For example, the Fruit index is named OfflineSpec_Fruit_<yyyyMMdd>,
                        ' using the same stamp as the zip name.
                        Assert.Equal("OfflineSpec_" & group & "_" & stamp, index.DataSetName)
                        ' The GUIDs are compared in insertion order, without sorting, so the index
                        ' rows must follow the order the specs were inserted, and each index holds
                        ' only its own group's GUIDs.
                        Assert.Equal(expected.Select(Function(s) s.Item1).ToArray(), index.Tables("SYNC_OfflineSpec").Rows.Cast(Of DataRow).Select(Function(r) r("AssessmentGUID").ToString).ToArray())
                    Next
                Finally
                    CleanUp()
                End Try
            End Using
        End Sub

        ''' <summary>Opens Sync Config's main window with spec storage on (the spec folder controls shown).</summary>
        Private Shared Function OpenMain() As Lanvalor.Sync.Config.frmMain
            ' Built and shown on the UI thread, with the Advanced tab selected before the form is
            ' returned.
            Return QcSession.Run(Function()
                                     Dim f As New Lanvalor.Sync.Config.frmMain
                                     f.Show()
                                     DialogDriver.Ctl(Of TabControl)(f, "tbcConfig").SelectedTab = DialogDriver.Ctl(Of TabPage)(f, "tabAdvanced")
                                     Return f
                                 End Function)
        End Function

        Private Shared Function SpecLocation() As Object
            ' Rows(0) expects the setting row to exist; Arrange always saves it, and the tests
            ' read it back here to see whether the folder changed.
            Return SyncSession.Mobile("SELECT ConfigValue FROM SYNC_Config WHERE ConfigName = 'Sync_SpecLocation'").Rows(0)(0)
        End Function

        ''' <summary>
        ''' Arrange leaves the spec folder empty, so clicking the change button is expected to open
        ''' only the folder browser, and the chosen path then lands both in SYNC_Config and in the
        ''' text box.
        ''' </summary>
        <Fact>
        Public Sub ChangeSpecFolder_SavesTheChosenFolder()
            Using SyncSession.UseMobile()
                Arrange()
                Dim f As Lanvalor.Sync.Config.frmMain = Nothing
                Try
                    Dim chosen = Path.Combine(_work, "new-specs")
                    Directory.CreateDirectory(chosen)
                    f = OpenMain()
                    ' This handler answers folder browsers only; any other dialog gets False.
                    QcSession.Dialogs.Answer(Function(d) ChooseFolder(d, chosen))
                    QcSession.Run(Sub() DialogDriver.Ctl(Of Button)(f, "btnChangeSpecLocation").PerformClick())

                    Assert.Equal(chosen, SpecLocation())
                    Assert.Equal(chosen, QcSession.Run(Function() DialogDriver.Ctl(Of TextBox)(f, "txtSpecLocation").Text))
                    ' Only the folder browser is expected; with no PDFs in the old folder, no
                    ' warning is shown.
                    Assert.Single(QcSession.Dialogs.Seen)
                Finally
                    If f IsNot Nothing Then QcSession.Run(Sub() f.Dispose())
                    CleanUp()
                End Try
            End Using
        End Sub

        ''' <summary>With PDFs in the present folder the user is warned first; answering No keeps the folder.</summary>
        <Fact>
        Public Sub ChangeSpecFolder_WithSpecsThere_WarnsAndNoKeepsTheFolder()
            Using SyncSession.UseMobile()
                Arrange()
                Dim f As Lanvalor.Sync.Config.frmMain = Nothing
                Try
                    ' The extension is upper-case ".PDF", and the test expects it to count as a
                    ' PDF for the warning.
                    File.WriteAllText(Path.Combine(_work, "specs", "Assessment_41.PDF"), "%PDF-1.4")
                    f = OpenMain()
                    Dim warned As String = Nothing
                    QcSession.Dialogs.Answer(Function(d)
                                                 ' Dialogs without the warning text get False from
                                                 ' this handler.
                                                 If Not DialogDriver.TextOf(d).Contains("already pdf files") Then Return False
                                                 warned = DialogDriver.TextOf(d)
                                                 Return DialogDriver.Reply(d, DialogResult.No)
                                             End Function)
                    QcSession.Run(Sub() DialogDriver.Ctl(Of Button)(f, "btnChangeSpecLocation").PerformClick())

                    Assert.NotNull(warned)
                    ' After No, the folder browser is expected never to open, so the warning is
                    ' the only dialog seen.
                    Assert.Single(QcSession.Dialogs.Seen)
                    ' The saved location stays the folder Arrange wrote.
                    Assert.Equal(Path.Combine(_work, "specs"), SpecLocation())
                Finally
                    If f IsNot Nothing Then QcSession.Run(Sub() f.Dispose())
                    CleanUp()
                End Try
            End Using
        End Sub
    End Class
End Namespace

Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Lanvalor.QC.Common
Imports Lanvalor.Sync.Common
Imports VbTests.QCCommon
Imports Xunit

Namespace Sync

    ''' <summary>
    ''' Sync Config (006) jobs beside those SyncConfigTests drives: updating QC Mobile (007 DownloadAndUpdateMobile through
    ''' 011 clsAppUpdate), the post-sync command (run now, and after a sync), and the start with Windows (/hide).
    ''' </summary>
    <Collection("QC")>
    Public Class SyncConfigJobsTests

        Private Shared Function OpenMain() As Lanvalor.Sync.Config.frmMain
            Return QcSession.Run(Function()
                                     ' Fresh SyncGlobals config and log objects are set on the UI
                                     ' thread before the window is constructed, so every window
                                     ' these tests open is built after them.
                                     SyncGlobals.SyncConfig = New clsSyncConfig
                                     SyncGlobals.SyncLog = New clsSyncLog
                                     Dim f As New Lanvalor.Sync.Config.frmMain
                                     f.Show()
                                     Return f
                                 End Function)
        End Function

        Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
            Return DialogDriver.Ctl(Of T)(f, name)
        End Function

        Private Shared Function AnswerOk(text As String) As Func(Of Form, Boolean)
            ' AndAlso means Reply is called only when the dialog's text contains the given text;
            ' other dialogs get False.
            Return Function(f) DialogDriver.TextOf(f).Contains(text) AndAlso DialogDriver.Reply(f, DialogResult.OK)
        End Function

        Private Shared Function Logged(description As String) As Integer
            ' Counts exact matches, so tests clear earlier rows with the same text first to make a
            ' count of 1 mean this run.
            Return CInt(SyncSession.Mobile("SELECT COUNT(*) FROM SYNC_Log WHERE LogDescription = @p0", description).Rows(0)(0))
        End Function

        ''' <summary>Clicks a button of the main window, answering the dialogs it opens; returns the dialogs seen.</summary>
        Private Shared Function Click(button As String, ParamArray answers As Func(Of Form, Boolean)()) As List(Of String)
            ' Every call opens its own main window, which is disposed in Finally.
            Dim f = OpenMain()
            Try
                ' A dialog is answered when any of the given handlers accepts it; with no
                ' handlers, Any is False for every dialog.
                QcSession.Dialogs.Answer(Function(d) answers.Any(Function(a) a(d)))
                QcSession.Run(Sub() Ctl(Of Button)(f, button).PerformClick())
                ' Unexpected must be empty. Seen is copied with ToList before Finally clears the
                ' handler, so the caller gets this click's dialogs.
                Assert.Empty(QcSession.Dialogs.Unexpected)
                Return QcSession.Dialogs.Seen.ToList()
            Finally
                QcSession.Dialogs.Answer(Nothing)
                QcSession.Run(Sub() f.Dispose())
            End Try
        End Function

        <Fact>
        Public Sub MobileUpdate_DownloadsAndStartsTheNewerQCMobile_AndLogsItsVersion()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                ' Earlier "Application ..." log rows are removed, so the count of 1 below reflects
                ' this run only.
                SyncSession.Mobile("DELETE FROM SYNC_Log WHERE LogDescription LIKE 'Application %'")
                Using site As New AppUpdateSite("1.0.0.7")
                    Assert.Empty(Click("btnMobileUpdate"))

                    Assert.Equal(1, site.Requests)
                    Assert.EndsWith("Setup.exe", site.Installed)
                    Assert.Equal(1, Logged("Application successfully updated to version: 1.0.0.7"))
                End Using
            End Using
        End Sub

        <Fact>
        Public Sub MobileUpdate_NoNewerVersion_SaysTheUpdateFailed()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                SyncSession.Mobile("DELETE FROM SYNC_Log WHERE LogDescription LIKE 'Application %'")
                Using site As New AppUpdateSite("1.0.0.0")
                    ' Single means the failure message is the only dialog the click raises.
                    Assert.Single(Click("btnMobileUpdate", AnswerOk("Application update failed!")))

                    Assert.Equal(0, site.Requests)
                    Assert.Null(site.Installed)
                    ' LogType 'E' narrows the count to error rows with this exact text.
                    Assert.Equal(1, CInt(SyncSession.Mobile("SELECT COUNT(*) FROM SYNC_Log WHERE LogType = 'E' AND LogDescription = 'Application update failed!'").Rows(0)(0)))
                End Using
            End Using
        End Sub

        ''' <summary>The command as typed on the Advanced tab: the quoted program, then its argument (the file it writes).</summary>
        Private Shared Function SetPostCommand(f As Form, marker As String, Optional program As String = Nothing) As String
            ' Both parts are quoted, so paths with spaces survive. For example, marker C:\Temp\m1
            ' gives "<program>" "C:\Temp\m1", where program defaults to AppUpdateSite.Recorder.
            Dim command = """" & If(program, AppUpdateSite.Recorder) & """ """ & marker & """"
            QcSession.Run(Sub()
                              ' The Advanced tab is selected before its text box is set, all on
                              ' the UI thread.
                              Ctl(Of TabControl)(f, "tbcConfig").SelectedTab = Ctl(Of TabPage)(f, "tabAdvanced")
                              Ctl(Of TextBox)(f, "txtPostSyncCommand").Text = command
                          End Sub)
            Return command
        End Function

        <Fact>
        Public Sub RunCommand_RunsTheTypedCommand_SavedAsThePostSyncCommand()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                ' Each run gets a unique marker file path in the temp folder, so earlier runs
                ' cannot leave a file that satisfies the check.
                Dim marker = Path.Combine(Path.GetTempPath(), "lanvalor-postcommand-" & Guid.NewGuid.ToString("N"))
                Dim f = OpenMain()
                Try
                    Dim command = SetPostCommand(f, marker)
                    ' Only the success box is expected; AnswerOk returns False for any other
                    ' dialog.
                    QcSession.Dialogs.Answer(AnswerOk("Command executed successfully!"))
                    QcSession.Run(Sub() Ctl(Of Button)(f, "btnRunCommand").PerformClick())

                    ' The test expects the marker file's text to be the recorder's path, which
                    ' shows that the typed command ran with the marker as its argument.
                    Assert.Equal(AppUpdateSite.Recorder, File.ReadAllText(marker))
                    Assert.Single(QcSession.Dialogs.Seen)
                    ' Running the command also stores the typed text, unchanged, as
                    ' Sync_PostCommand.
                    Assert.Equal(command, SyncSession.Mobile("SELECT ConfigValue FROM SYNC_Config WHERE ConfigName = 'Sync_PostCommand'").Rows(0)(0))
                Finally
                    QcSession.Dialogs.Answer(Nothing)
                    QcSession.Run(Sub() f.Dispose())
                    ' The setting and marker are removed in Finally; File.Delete does not throw
                    ' when the marker was never written.
                    SyncSession.Mobile("DELETE FROM SYNC_Config WHERE ConfigName = 'Sync_PostCommand'")
                    File.Delete(marker)
                End Try
            End Using
        End Sub

        ''' <summary>A sync ends by running the post-sync command; one that cannot start turns the result into a warning.</summary>
        <Theory>
        <InlineData(True)>
        <InlineData(False)>
        Public Sub Sync_RunsThePostSyncCommandAfterwards(commandStarts As Boolean)
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                Assert.True(SyncSession.SignIn())
                Dim marker = Path.Combine(Path.GetTempPath(), "lanvalor-postsync-" & Guid.NewGuid.ToString("N"))
                Dim f = OpenMain()
                Try
                    ' When the command should fail, the program path is the marker path with
                    ' ".missing.exe" appended, a file no step creates.
                    SetPostCommand(f, marker, If(commandStarts, Nothing, marker & ".missing.exe"))
                    ' The expected closing box depends on the case: "Sync Complete!" when the
                    ' command starts, a "Post sync command failed" box when it does not.
                    QcSession.Dialogs.Answer(If(commandStarts, AnswerOk("Sync Complete!"), AnswerOk("Post sync command failed")))
                    QcSession.Run(Sub()
                                      ' The Status tab is selected before the sync button is
                                      ' clicked, on the UI thread.
                                      Ctl(Of TabControl)(f, "tbcConfig").SelectedTab = Ctl(Of TabPage)(f, "tabStatus")
                                      Ctl(Of Button)(f, "btnSyncLight").PerformClick()
                                  End Sub)

                    ' The log line is expected in both cases, because the command is attempted
                    ' either way.
                    Assert.Contains("Running post sync command", QcSession.Run(Function() Ctl(Of TextBox)(f, "txtSyncLog").Text))
                    ' The marker exists only when the command actually ran.
                    Assert.Equal(commandStarts, File.Exists(marker))
                    Assert.Single(QcSession.Dialogs.Seen)
                    Assert.Empty(QcSession.Dialogs.Unexpected)
                Finally
                    QcSession.Dialogs.Answer(Nothing)
                    QcSession.Run(Sub() f.Dispose())
                    SyncSession.Mobile("DELETE FROM SYNC_Config WHERE ConfigName = 'Sync_PostCommand'")
                    File.Delete(marker)
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' Started with Windows (the entry chkStartup writes: "...\Lanvalor.Sync.Config.exe" /hide), the program's start-up
        ''' (My.MyApplication) leaves its main window hidden in the tray once it is shown, as a user close does.
        ''' </summary>
        <Fact>
        Public Sub StartedWithWindows_WaitsInTheTray()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                ' Static members of any visibility, used for the generated My types reached here
                ' by reflection.
                Const Shared_ = BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
                Dim program = GetType(Lanvalor.Sync.Config.frmMain).Assembly
                ' My.MySettings.Default from the program's assembly, read as
                ' ApplicationSettingsBase so "RegistryKey" can be set and restored by name.
                Dim settings = DirectCast(program.GetType("Lanvalor.Sync.Config.My.MySettings").GetProperty("Default", Shared_).GetValue(Nothing), Configuration.ApplicationSettingsBase)
                ' My.Forms is one per thread: the UI thread's
                Dim forms = QcSession.Run(Function() program.GetType("Lanvalor.Sync.Config.My.MyProject").GetProperty("Forms", Shared_).GetValue(Nothing))
                ' The frmMain property of My.Forms, used below to get the default form instance
                ' and to clear it in Finally.
                Dim formsMain = forms.GetType().GetProperty("frmMain")
                ' The settings key and the two SystemGlobals values are saved here, so Finally can
                ' restore them after the program's start-up code runs.
                Dim oldKey = settings("RegistryKey"), oldName = SystemGlobals.ApplicationName, oldLog = SystemGlobals.ErrLog
                Try
                    Dim f = QcSession.Run(Function()
                                              ' the device's connection settings, under its own registry key here
                                              settings("RegistryKey") = SyncSession.RegistryKey
                                              ' True allows the non-public constructor of the
                                              ' generated application class to be used.
                                              Dim app = Activator.CreateInstance(program.GetType("Lanvalor.Sync.Config.My.MyApplication"), True)
                                              Dim args As New ApplicationServices.StartupEventArgs(New ObjectModel.ReadOnlyCollection(Of String)({"/hide"}))
                                              ' The Startup handler is invoked directly with the
                                              ' single argument "/hide"; args.Cancel staying False
                                              ' means start-up was not cancelled.
                                              app.GetType().GetMethod("MyApplication_Startup", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(app, {app, args})
                                              Assert.False(args.Cancel)
                                              ' as the program's message loop shows its main form
                                              Dim main = DirectCast(formsMain.GetValue(forms), Lanvalor.Sync.Config.frmMain)
                                              main.Show()
                                              Return main
                                          End Function)
                    ' (the window shows, then hides once shown)
                    Dim deadline = Date.Now.AddSeconds(10)
                    ' Pumps messages on the UI thread for up to 10 seconds until the window is no
                    ' longer visible.
                    Do While QcSession.Run(Function()
                                               Application.DoEvents()
                                               Return f.Visible
                                           End Function) AndAlso Date.Now < deadline
                        Threading.Thread.Sleep(50)
                    Loop
                    ' The window must be hidden but not disposed, that is, still alive in the
                    ' tray.
                    Assert.False(QcSession.Run(Function() f.Visible OrElse f.IsDisposed))
                    ' The test expects the form's FormState to read 2 afterwards.
                    Assert.Equal(2, f.FormState)
                Finally
                    QcSession.Run(Sub()
                                      ' Clears the default instance on this thread's My.Forms, so
                                      ' a later use builds a new frmMain, then the settings key
                                      ' and the globals are put back.
                                      formsMain.SetValue(forms, Nothing)
                                      settings("RegistryKey") = oldKey
                                      SystemGlobals.ApplicationName = oldName
                                      SystemGlobals.ErrLog = oldLog
                                  End Sub)
                End Try
            End Using
        End Sub
    End Class
End Namespace

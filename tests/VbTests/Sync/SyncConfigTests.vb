Imports System.Reflection
Imports System.Windows.Forms
Imports Lanvalor.QC.Common
Imports Lanvalor.Sync.Common
Imports VbTests.QCCommon
Imports Xunit

Namespace Sync

    ''' <summary>Sync Config (006): its main window's jobs and the sync dialog QC Mobile opens, on the device's database.</summary>
    <Collection("QC")>
    Public Class SyncConfigTests

        ''' <summary>Opens frmMain as the program does after MyApplication_Startup (SyncGlobals' config and log set).</summary>
        Private Shared Function OpenMain() As Lanvalor.Sync.Config.frmMain
            ' Both globals are set inside the same QcSession.Run call and before the form is
            ' built, so frmMain finds a config and a log object from its first moment. The form is
            ' shown modelessly, so the call returns the live form and later steps drive it through
            ' further QcSession.Run calls.
            Return QcSession.Run(Function()
                                     SyncGlobals.SyncConfig = New clsSyncConfig
                                     SyncGlobals.SyncLog = New clsSyncLog
                                     Dim f As New Lanvalor.Sync.Config.frmMain
                                     f.Show()
                                     Return f
                                 End Function)
        End Function

        ''' <summary>
        ''' Takes the control's type and name and leaves the lookup itself to DialogDriver.
        ''' </summary>
        Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
            Return DialogDriver.Ctl(Of T)(f, name)
        End Function

        ''' <summary>
        ''' A ToolStripMenuItem does not derive from Control, so Ctl cannot reach it; it is read
        ''' instead as a property of the form, public or not. A name with no such property makes
        ''' GetProperty return Nothing, and the GetValue call then throws a NullReferenceException.
        ''' </summary>
        Private Shared Function Item(f As Form, name As String) As ToolStripMenuItem
            Return DirectCast(f.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f), ToolStripMenuItem)
        End Function

        ''' <summary>
        ''' Reads the stored setting straight from the device database rather than through
        ''' clsSyncConfig, so the assertions see what was actually written. A missing row gives
        ''' Nothing, which lets tests use Assert.Null to show that a setting was never saved.
        ''' </summary>
        Private Shared Function Config(name As String) As Object
            Dim dt = SyncSession.Mobile("SELECT ConfigValue FROM SYNC_Config WHERE ConfigName = @p0", name)
            Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0)(0))
        End Function

        ''' <summary>
        ''' Returns a dialog answer that replies OK only when the dialog's text contains the
        ''' fragment. AndAlso short-circuits, so any other dialog is left alone and the answer
        ''' yields False. Answers can then be combined with Any, and the first one that matches
        ''' handles the dialog.
        ''' </summary>
        Private Shared Function AnswerOk(text As String) As Func(Of Form, Boolean)
            Return Function(f) DialogDriver.TextOf(f).Contains(text) AndAlso DialogDriver.Reply(f, DialogResult.OK)
        End Function

        <Fact>
        Public Sub Main_ShowsStatus_SavesSettings_AndStartsWithWindows()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                ' the startup list Windows always has
                Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run").Close()
                Dim f = OpenMain()
                Try
                    ' A freshly reset device reports its last sync as "Not checked", while the
                    ' next-sync box still carries a full-sync part.
                    Assert.Equal("Not checked", QcSession.Run(Function() Ctl(Of TextBox)(f, "txtLastSync").Text))
                    Assert.Contains("(Full: ", QcSession.Run(Function() Ctl(Of TextBox)(f, "txtNextSync").Text))
                    Assert.Equal(SyncSession.ServiceUrl, QcSession.Run(Function() Ctl(Of TextBox)(f, "txtServiceURL").Text))

                    ' No save button is pressed after this block. The settings asserted next must
                    ' therefore be written by the controls' own change handlers.
                    QcSession.Run(Sub()
                                      Ctl(Of ComboBox)(f, "cboCheckUnit").SelectedIndex = 15
                                      Ctl(Of CheckBox)(f, "chkSyncAutoContinue").Checked = True
                                      Ctl(Of CheckBox)(f, "chkStartup").Checked = True
                                  End Sub)
                    ' Selected index 15 is stored as the string "15", and the checked box is
                    ' stored as "1".
                    Assert.Equal("15", Config("Sync_CheckEvery"))
                    Assert.Equal("1", Config("Sync_AutoContinue"))
                    Assert.True(QcSession.Run(Function() SystemGlobals.myReg.GetWinStartup("LanvalorSyncConfig", False)))
                    ' Unchecking removes the startup entry again, so the same window both adds and
                    ' removes it.
                    QcSession.Run(Sub() Ctl(Of CheckBox)(f, "chkStartup").Checked = False)
                    Assert.False(QcSession.Run(Function() SystemGlobals.myReg.GetWinStartup("LanvalorSyncConfig", False)))
                Finally
                    ' Clears the two settings written above so that later tests in the "QC"
                    ' collection start from the same configuration.
                    QcSession.Run(Sub() f.Dispose())
                    SyncSession.Mobile("DELETE FROM SYNC_Config WHERE ConfigName IN ('Sync_CheckEvery', 'Sync_AutoContinue')")
                End Try
            End Using
        End Sub

        ''' <summary>The light and full buttons share one handler, which syncs in the mode of the button pressed.</summary>
        <Fact>
        Public Sub ManualSync_EachButtonSyncsInItsOwnMode()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                Assert.True(SyncSession.SignIn())
                ' A subscription on the central database tells the two modes apart: light sync
                ' leaves it behind, and full sync brings it down.
                SyncSession.Central("INSERT INTO SYNC_Subscription (GUID, AssessmentTypeID) VALUES (@p0, 5)", Guid.NewGuid.ToString)
                Dim f = OpenMain()
                Try
                    ' Both syncs end with the same completion box, so one answer covers both. The
                    ' count of 2 at the end shows that exactly one box appeared per sync.
                    QcSession.Dialogs.Answer(AnswerOk("Sync Complete!"))
                    QcSession.Run(Sub() Ctl(Of Button)(f, "btnSyncLight").PerformClick())
                    ' The log box has its own lower-case "Sync complete" line, separate from the
                    ' dialog's wording.
                    Assert.Contains("Sync complete", QcSession.Run(Function() Ctl(Of TextBox)(f, "txtSyncLog").Text))
                    Assert.Equal(0, CInt(SyncSession.Mobile("SELECT COUNT(*) FROM SYNC_Subscription").Rows(0)(0)))
                    Assert.Null(Config("Sync_Full_LastSync"))

                    QcSession.Run(Sub()
                                      ' the sync shows its log tab; the buttons are on the status tab
                                      Ctl(Of TabControl)(f, "tbcConfig").SelectedTab = Ctl(Of TabPage)(f, "tabStatus")
                                      ' PerformClick does nothing on a button that cannot be
                                      ' selected, such as one on a tab page that is not showing.
                                      ' The tab switch above is needed for the full sync to run at
                                      ' all.
                                      Ctl(Of Button)(f, "btnSyncFull").PerformClick()
                                  End Sub)
                    Assert.Equal(1, CInt(SyncSession.Mobile("SELECT COUNT(*) FROM SYNC_Subscription").Rows(0)(0)))
                    ' Only the full sync records Sync_Full_LastSync; after the light sync it was
                    ' still absent.
                    Assert.NotNull(Config("Sync_Full_LastSync"))
                    Assert.Empty(QcSession.Dialogs.Unexpected)
                    Assert.Equal(2, QcSession.Dialogs.Seen.Count)
                Finally
                    ' Clears the handler so that dialogs in later tests are not met by this one.
                    QcSession.Dialogs.Answer(Nothing)
                    QcSession.Run(Sub() f.Dispose())
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' A sync before the device holds a shared key first asks for the sync user (frmLoginDetail) and runs the key
        ''' exchange (011 SyncKeyExchangeAuthenticate → 029 authenticate), from the program's folder as the program runs.
        ''' </summary>
        Private Shared Function FirstSync(password As String, ParamArray answers As Func(Of Form, Boolean)()) As List(Of String)
            ' With no client key left, the device holds no shared key, and the next sync must sign
            ' in first. Removing the earlier AUTH lines lets the wrong-password test count only
            ' this run's lines.
            SyncSession.Mobile("DELETE FROM SYNC_ClientKey")
            SyncSession.Mobile("DELETE FROM SYNC_Log WHERE LogDescription LIKE 'AUTH: %'")
            Dim f = OpenMain()
            ' The current directory belongs to the whole process, so it is saved here and restored
            ' in Finally to keep it from reaching later tests.
            Dim oldDirectory = Environment.CurrentDirectory
            Try
                ' The login dialog is filled with the admin user and the given password and
                ' confirmed. Every other dialog is offered to the caller's answers in order, and
                ' Any stops at the first one that handles it.
                QcSession.Dialogs.Answer(Function(d)
                                             If TypeOf d Is Lanvalor.Sync.Config.frmLoginDetail Then
                                                 Ctl(Of TextBox)(d, "txtUserName").Text = QcSession.AdminUser
                                                 Ctl(Of TextBox)(d, "txtPassword").Text = password
                                                 Return DialogDriver.Reply(d, DialogResult.OK)
                                             End If
                                             Return answers.Any(Function(a) a(d))
                                         End Function)
                ' Mono starts a program named without its folder (as 011 names 029) only from the current folder and only
                ' when the file may be executed: the program's install step on Linux (README)
                Process.Start("chmod", "+x """ & IO.Path.Combine(SyncSession.TestFolder, "RentaRio.Lanvalor.QC.Sync.Authenticate.exe") & """").WaitForExit()
                ' This is set after the chmod call and just before the click, so only the sync
                ' itself runs from the test folder.
                Environment.CurrentDirectory = SyncSession.TestFolder
                ' The login, the key exchange and the sync all happen within this one click. This
                ' is why the dialog handler has to be in place first.
                QcSession.Run(Sub() Ctl(Of Button)(f, "btnSyncLight").PerformClick())
                ' This assertion runs inside FirstSync, so every caller also proves that each
                ' dialog was handled by the login branch or by one of its answers.
                Assert.Empty(QcSession.Dialogs.Unexpected)
                ' ToList builds a new list of the texts seen, so the caller still has them after
                ' Finally clears the handler.
                Return QcSession.Dialogs.Seen.ToList()
            Finally
                Environment.CurrentDirectory = oldDirectory
                QcSession.Dialogs.Answer(Nothing)
                QcSession.Run(Sub() f.Dispose())
            End Try
        End Function

        <Fact>
        Public Sub FirstSync_SignsInWithTheServersKey_AndSavesTheSharedKey()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                Dim seen = FirstSync(QcSession.AdminPassword, AnswerOk("User was successfully authenticated"), AnswerOk("Sync Complete!"))

                Assert.Contains(seen, Function(s) s.Contains("User was successfully authenticated"))
                ' After a successful sign-in, the device counts as authenticated for this service
                ' URL.
                Assert.True(QcSession.Run(Function() SyncSession.SyncConfig.IsSyncAuthenticated(SyncSession.ServiceUrl)))
                ' the key the device saved is the one the server handed to the device's public key
                Dim publicKey = QcSession.Run(Function() SyncSession.SyncConfig.GetBase64PublicKey(SyncSession.ServiceUrl))
                ' The device's public key is the link between the two sides. The server's row for
                ' that key holds the shared key it handed out.
                Dim serverKey = SyncSession.Central("SELECT SharedAesKey FROM SYNC_ServerKey WHERE ClientPublicKey = @p0", publicKey)
                ' The two raw values are compared, so the key the device saved must be the very
                ' one the server issued for that public key.
                Assert.Equal(serverKey.Rows(0)(0), SyncSession.Mobile("SELECT SharedAesKey FROM SYNC_ClientKey WHERE ClientPublicKey = @p0", publicKey).Rows(0)(0))
                Assert.Contains(seen, Function(s) s.Contains("Sync Complete!"))
            End Using
        End Sub

        <Fact>
        Public Sub FirstSync_OnANewDevice_MakesA2048BitKeyPair_AndSignsIn()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                ' the device's key pair for the service URL, kept beside the program
                Dim keyFile = IO.Path.Combine(SyncSession.TestFolder, "RSA-http%3A%2F%2F127.0.0.1%3A8734%2FLanvalorSync%2FSyncService.svc.ppk")
                ' File.Delete does not throw when the file is absent. Afterwards the device has no
                ' key pair, and the first sync has to make one.
                IO.File.Delete(keyFile)
                Dim seen = FirstSync(QcSession.AdminPassword, AnswerOk("User was successfully authenticated"), AnswerOk("Sync Complete!"))

                Assert.Contains(seen, Function(s) s.Contains("Sync Complete!"))
                Using rsa As New Security.Cryptography.RSACryptoServiceProvider
                    ' The file holds the pair as a CSP blob, so importing it reveals the size of
                    ' the key that was generated.
                    rsa.ImportCspBlob(IO.File.ReadAllBytes(keyFile))
                    Assert.Equal(2048, rsa.KeySize)
                End Using
            End Using
        End Sub

        <Fact>
        Public Sub FirstSync_WrongPassword_IsRefusedAndNothingSyncs()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                ' Only the refusal message is answered. If the sync went on anyway, its completion
                ' box would be unexpected, and the check inside FirstSync would fail.
                Dim seen = FirstSync("not the password", AnswerOk("Unable to authenticate user for first sync"))

                ' The count of two dialogs leaves no room for anything after the refusal.
                Assert.Equal(2, seen.Count)
                Assert.False(QcSession.Run(Function() SyncSession.SyncConfig.IsSyncAuthenticated(SyncSession.ServiceUrl)))
                ' A refused sign-in saves no client key at all.
                Assert.Equal(0, CInt(SyncSession.Mobile("SELECT COUNT(*) FROM SYNC_ClientKey").Rows(0)(0)))
                ' 029's answer, logged line by line when it is not a key
                Assert.Equal(1, CInt(SyncSession.Mobile("SELECT COUNT(*) FROM SYNC_Log WHERE LogDescription = 'AUTH: FAIL'").Rows(0)(0)))
            End Using
        End Sub

        ''' <summary>QC Mobile opens Lanvalor.Sync.Config.frmSync by reflection: it syncs on activation and closes when done.</summary>
        <Fact>
        Public Sub SyncDialog_SyncsAndCloses()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                Assert.True(SyncSession.SignIn())
                Dim row = Guid.NewGuid.ToString
                ' This row exists only centrally, so finding it on the device afterwards shows
                ' that the dialog really synced.
                SyncSession.Central("INSERT INTO QMS_Attachment (GUID, FileName) VALUES (@p0, 'dialog.jpg')", row)
                ' the dialog syncs when it is activated, as when it comes to the front on the desktop
                QcSession.Dialogs.Answer(Function(f)
                                             If TypeOf f Is Lanvalor.Sync.Config.frmSync Then
                                                 ' (Xvfb has no window manager to activate it)
                                                 GetType(Form).GetMethod("OnActivated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {EventArgs.Empty})
                                                 ' True marks the dialog as handled. The dialog
                                                 ' closes itself once its sync finishes, which ends
                                                 ' ShowDialog.
                                                 Return True
                                             End If
                                             ' The completion box the dialog raises is answered
                                             ' with OK.
                                             Return AnswerOk("Sync Complete!")(f)
                                         End Function)
                Try
                    QcSession.Run(Sub()
                                      ' The dialog is created without frmMain, so the same globals
                                      ' that OpenMain sets are set here first.
                                      SyncGlobals.SyncConfig = New clsSyncConfig
                                      SyncGlobals.SyncLog = New clsSyncLog
                                      ' The dialog is looked up by name in frmMain's assembly and
                                      ' created without arguments, as a caller holding only the
                                      ' type name would do.
                                      Dim dialog = DirectCast(Activator.CreateInstance(GetType(Lanvalor.Sync.Config.frmMain).Assembly.GetType("Lanvalor.Sync.Config.frmSync")), Form)
                                      ' ShowDialog blocks until the dialog closes. The assertions
                                      ' after it therefore run only once the sync is finished.
                                      dialog.ShowDialog()
                                  End Sub)
                    Assert.Equal(1, CInt(SyncSession.Mobile("SELECT COUNT(*) FROM QMS_Attachment WHERE GUID = @p0", row).Rows(0)(0)))
                    Assert.Contains(QcSession.Dialogs.Seen, Function(s) s.Contains("Sync Complete!"))
                    Assert.Empty(QcSession.Dialogs.Unexpected)
                Finally
                    QcSession.Dialogs.Answer(Nothing)
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub DeleteOfflineAttachments_ArchivesThoseOlderThanADay()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                Dim old = Guid.NewGuid.ToString, recent = Guid.NewGuid.ToString
                ' One row was last updated two days ago and the other now, each with a one-byte
                ' attachment, so they fall on either side of the one-day limit.
                SyncSession.Mobile("INSERT INTO QMS_Attachment (GUID, Attachment, Updated) VALUES (@p0, @p1, NOW(3) - INTERVAL 2 DAY)", old, New Byte() {1})
                SyncSession.Mobile("INSERT INTO QMS_Attachment (GUID, Attachment, Updated) VALUES (@p0, @p1, NOW(3))", recent, New Byte() {2})
                Dim f = OpenMain()
                Try
                    QcSession.Dialogs.Answer(AnswerOk("Attachments cleared!"))
                    QcSession.Run(Sub()
                                      Ctl(Of TabControl)(f, "tbcConfig").SelectedTab = Ctl(Of TabPage)(f, "tabAdvanced")
                                      ' Index 1 is stored as Sync_SpecStorage "1", as the first
                                      ' assertion afterwards checks.
                                      Ctl(Of ComboBox)(f, "cboSpecStorage").SelectedIndex = 1
                                      Ctl(Of Button)(f, "btnDeleteAttachments").PerformClick()
                                  End Sub)
                    Assert.Equal("1", Config("Sync_SpecStorage"))
                    ' The old row is kept and only its attachment becomes NULL, so archiving
                    ' clears the data and not the record.
                    Assert.True(IsDBNull(SyncSession.Mobile("SELECT Attachment FROM QMS_Attachment WHERE GUID = @p0", old).Rows(0)(0)))
                    ' The recent row keeps its exact bytes.
                    Assert.Equal(New Byte() {2}, SyncSession.Mobile("SELECT Attachment FROM QMS_Attachment WHERE GUID = @p0", recent).Rows(0)(0))
                    Assert.Empty(QcSession.Dialogs.Unexpected)
                Finally
                    QcSession.Dialogs.Answer(Nothing)
                    QcSession.Run(Sub() f.Dispose())
                    ' Removes the storage setting that the combo box saved, so later tests start
                    ' from the same configuration.
                    SyncSession.Mobile("DELETE FROM SYNC_Config WHERE ConfigName = 'Sync_SpecStorage'")
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub SyncLog_ShowsTheLastWeeksEntries()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                ' The entries are dated today and nine days ago, so a one-week window must show
                ' the first entry and hide the second.
                SyncSession.Mobile("INSERT INTO SYNC_Log (LogDate, LogDescription) VALUES (NOW(3), 'entry of today'), (NOW(3) - INTERVAL 9 DAY, 'entry of last month')")
                Dim f = OpenMain()
                Try
                    Dim shown = QcSession.Run(Function()
                                                  Ctl(Of TabControl)(f, "tbcConfig").SelectedTab = Ctl(Of TabPage)(f, "tabLogs")
                                                  ' The refresh reloads the grid from the log table
                                                  ' before its data source is read.
                                                  Ctl(Of Button)(f, "btnrefresh").PerformClick()
                                                  ' The grid is bound to a DataTable whose column is
                                                  ' named Description, not the table's LogDescription.
                                                  Dim shownTable = DirectCast(Ctl(Of Infragistics.Win.UltraWinGrid.UltraGrid)(f, "gridLog").DataSource, DataTable)
                                                  ' In VB, concatenating DBNull with "" gives "", so
                                                  ' an empty description becomes an empty string
                                                  ' instead of failing in CStr.
                                                  Return shownTable.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Description") & "")).ToList()
                                              End Function)
                    Assert.Contains("entry of today", shown)
                    Assert.DoesNotContain("entry of last month", shown)
                Finally
                    QcSession.Run(Sub() f.Dispose())
                End Try
            End Using
        End Sub

        ''' <summary>Closing hides the window in the tray; Restore shows it again; Exit ends it.</summary>
        <Fact>
        Public Sub TrayMenu_CloseHides_RestoreShows_ExitCloses()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                Dim f = OpenMain()
                ' Closing does not dispose the form. It becomes invisible and FormState becomes 2.
                QcSession.Run(Sub() f.Close())
                Assert.False(QcSession.Run(Function() f.Visible))
                Assert.Equal(2, f.FormState)
                ' Restore makes the form visible again, with FormState 1.
                QcSession.Run(Sub() Item(f, "mnuRestore").PerformClick())
                Assert.True(QcSession.Run(Function() f.Visible))
                Assert.Equal(1, f.FormState)
                ' Exit sets FormState to 3. The form may be disposed or merely hidden afterwards,
                ' and the assertion accepts either.
                QcSession.Run(Sub() Item(f, "mnuExit").PerformClick())
                Assert.Equal(3, f.FormState)
                Assert.True(QcSession.Run(Function() f.IsDisposed OrElse Not f.Visible))
            End Using
        End Sub
    End Class
End Namespace

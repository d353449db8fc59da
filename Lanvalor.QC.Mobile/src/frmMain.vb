' Acts as the application's MDI shell: on load it registers itself with the shared form manager,
' fills the status strip with connection, version, user and sync details, applies the saved font
' size and runs any configured start-up action. A status timer then polls the connection state,
' outstanding user actions and sync progress. _syncConfig is the settings store through which sync
' progress, errors and requests pass. Closing the form is the path for both exit and log-off:
' FormClosing asks about incomplete and unsynchronised checks and, on log-off, cancels the close
' after a fresh login. The sync button, the timer's network prompt and the go-online item all go
' through SyncAction and share the _isSyncEnabled flag.
#Region "Imports statements"
Imports System.Diagnostics
Imports System.IO
Imports Lanvalor.QC.Common

#End Region
Public Class frmMain

#Region "Private mebers"

    ''' <summary>
    ''' Sync settings store read on load, on each timer tick and by SyncAction and StartupAction.
    ''' Sync_Progress values of 0 and above are treated as a running sync and shown as a percentage,
    ''' and -1 is written when no sync is running. Other keys used here are Sync_ServiceURL,
    ''' Sync_ServiceName, Sync_Error, Sync_Full_LastSync, Sync_OnStartup and Sync_StartNow.
    ''' </summary>
    Private ReadOnly _syncConfig As New clsSyncConfig
    ''' <summary>
    ''' Copied from the sync button's enabled state in LoadSyncButton. The timer only watches for
    ''' network changes while it is True. tmnuGoOnline_Click reads it to pick which way to switch
    ''' and flips it after a successful login.
    ''' </summary>
    Private _isSyncEnabled As Boolean = False
    ''' <summary>
    ''' Set by tmnuLogOut_Click just before Me.Close so FormClosing can tell a log-off from an exit.
    ''' FormClosing resets it before signing the user out.
    ''' </summary>
    Private _logOff As Boolean = False

#End Region

#Region "Form overrides"

    ''' <summary>
    ''' Every message is forwarded to the form manager's OpenFileEx after normal processing, so jump
    ''' list messages sent to the main window reach it.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        'Pass messages to allow OpenFileEx to deal with our jumplist messages
        SystemGlobals.myForms.OpenFileEx.WndProc(m)
    End Sub

#End Region

#Region "Form events"

    ''' <summary>
    ''' Prompts run in a fixed order: incomplete checks, then sign-out and re-login for a log-off,
    ''' then unsynchronised checks when sync is on, then a confirm-exit prompt unless ForceClose is
    ''' set. Any No answer sets e.Cancel and returns, so the app keeps running. A successful
    ''' re-login also cancels the close, so a log-off only exits the app when the login is
    ''' abandoned.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            'This is called before the MDI children are closing (AFAIK), but after the Cancel property on FormClosingEventArgs is set for the MDI children

            'Is the database connection open?
            If SystemGlobals.myDb.cnn.State = ConnectionState.Closed Then
                'No - so can't do anything else. Just close the child forms and main form (which triggers the app to exit)
                SystemGlobals.myForms.CloseAll()
            Else
                ' One task viewer is used for both the incomplete-check query and the
                ' unsynchronised-check query below.
                Dim myTaskViewer As New clsTaskView

                'Are there any incomplete task review checks?
                Dim Checks As DataTable = myTaskViewer.GetUserIncompleteChecks
                ' A Nothing result is handled the same as an empty table, and no prompt is shown.
                If Checks IsNot Nothing AndAlso Checks.Rows.Count > 0 Then
                    ' {CHECKCOUNT} is replaced with the row count, so 3 rows put "3" in the
                    ' message. Button2 makes No the default, so pressing Enter keeps the app open.
                    If SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_IncompleteChecks").Replace("{CHECKCOUNT}", Checks.Rows.Count.ToString), SystemGlobals.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If

                'Log off, or exit?
                If _logOff Then
                    'Log off
                    _logOff = False
                    ' Child forms are closed and the user is signed out before the login dialog
                    ' opens, so no form stays open from the previous session.
                    SystemGlobals.myForms.CloseAll()
                    SystemGlobals.myUser.SignOut()
                    ' The status timer is paused while the login dialog is shown, so its ticks
                    ' don't query the database or raise prompts with no user signed in.
                    timerStatus.Enabled = False
                    ' ShowLogin(False) asks for a new login. On success the session carries on in
                    ' this same main form with the new user's name and font size.
                    If SystemGlobals.myUser.ShowLogin(False) Then
                        tbtnUser.Text = String.Format("{0}: {1}", SystemGlobals.myResources.LookupResource("CAP_User"), SystemGlobals.myUser.FullName)
                        Me.SetFontSize()
                        'Force the user actions refresh
                        SystemGlobals.QMSSettings("UserActionsUpdate") = Nothing
                        ' The action count is cleared just above, so the first tick after
                        ' restarting the timer refreshes it for the new user.
                        timerStatus.Enabled = True
                        ' Cancelling the close keeps the main form open for the newly logged-in
                        ' user.
                        e.Cancel = True
                        Exit Sub
                    Else
                        ' The login was abandoned. ForceClose suppresses the final confirm-exit
                        ' prompt, so after the unsynchronised-check question the app exits.
                        SystemGlobals.myForms.ForceClose = True
                    End If
                End If

                'Exit the app
                If SystemGlobals.SyncEnabled Then
                    'Are there any unsynchronised checks?
                    Checks = myTaskViewer.GetUnsynchronisedChecks
                    ' Same pattern as the incomplete-check prompt: a Nothing or empty table skips
                    ' it, and No (the default) cancels the close.
                    If Checks IsNot Nothing AndAlso Checks.Rows.Count > 0 Then
                        If SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_UnsynchronisedChecks").Replace("{CHECKCOUNT}", Checks.Rows.Count.ToString), SystemGlobals.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If
                End If

                'Final terminate check
                If SystemGlobals.myForms.ForceClose = False Then
                    ' Unlike the check prompts, Button1 makes Yes the default here.
                    If SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_ConfirmExit"), SystemGlobals.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If

                ' Reached only when no prompt cancelled the close. All children are closed and,
                ' with e.Cancel left False, the main form closes too.
                SystemGlobals.myForms.CloseAll()
            End If
        Catch Ex As Exception
            ' The error is logged as fatal and not rethrown. e.Cancel keeps the value it had, so
            ' an exception raised before any cancel lets the close go ahead.
            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmMain_FormClosing", eErrorLevel.FatalError)
        End Try
    End Sub

    ''' <summary>
    ''' Order matters here. The form is registered as the MDI parent first. SetFontSize runs after
    ''' the saved settings are read, and it rebuilds the toolstrip by clicking a size item.
    ''' Sync_Progress is normalised before the status timer starts, and StartupAction runs last.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The custom renderer only changes how arrows on empty drop-down buttons are drawn.
            tsMain.Renderer = New ButtonAlignRenderer
            ' Turns on database logging for the error log before anything below can fail.
            SystemGlobals.ErrLog.LogToDB = True
            SystemGlobals.myForms.AppID = App.QMS
            ' Registers this form as the container for every child the form manager opens.
            SystemGlobals.myForms.SetMDIForm(Me)

            Me.Text = My.Application.Info.Description
            Me.WindowState = FormWindowState.Maximized

            'Process debug mode indicator
            tlbDebugMode.Visible = SystemGlobals.blnDebug
            ' The debug label and its separator are shown and hidden together so no stray
            ' separator is left behind.
            tlblSep1.Visible = SystemGlobals.blnDebug

            'Set form caption
            SetCaptions()

            'Connection info
            If SystemGlobals.myDb.blnGoOnline Then
                ' Online mode shows the Online_ server and database names, for example "Server:
                ' SRV1.QCDB" when the caption resource is "Server".
                tlblConnection.Text = String.Format("{0}: {1}.{2}", SystemGlobals.myResources.LookupResource("CAP_Server"), SystemGlobals.QMSSettings("Online_ServerName"), SystemGlobals.QMSSettings("Online_DatabaseName"))
                ' The tooltip shows the connection's state name, such as Open or Closed, and the
                ' timer refreshes it on every tick.
                tlblConnection.ToolTipText = SystemGlobals.myDb.cnn.State.ToString
            Else
                ' The server label is hidden if the data source is "." or
                ' ".\GL_QC". Both parts of the condition are always evaluated.
                If SystemGlobals.myDb.cnn.DataSource <> "." And SystemGlobals.myDb.cnn.DataSource <> ".\GL_QC" Then
                    ' A local data source hides the label. Any other data source shows the
                    ' non-online server and database settings in the same format.
                    tlblConnection.Text = String.Format("{0}: {1}.{2}", SystemGlobals.myResources.LookupResource("CAP_Server"), SystemGlobals.QMSSettings("ServerName"), SystemGlobals.QMSSettings("DatabaseName"))
                    tlblConnection.ToolTipText = SystemGlobals.myDb.cnn.State.ToString
                Else
                    ' The label and its separator are hidden together.
                    tlblConnection.Visible = False
                    tlblSep2.Visible = False
                End If
            End If

            'Version info
            Dim myVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(String.Format("{0}\{1}.exe", My.Application.Info.DirectoryPath, My.Application.Info.AssemblyName))
            ' The file version is read from the exe in the application directory that is named
            ' after the assembly, so it reflects the file's version resource rather than the
            ' assembly version.
            tlblVersion.Text = String.Format("{0}: {1}", SystemGlobals.myResources.LookupResource("CAP_Version"), myVersionInfo.FileVersion)

            ' Overwrites the plain caption that SetCaptions set, adding the computer name.
            tmnuMachineName.Text = String.Format("{0}: {1}", SystemGlobals.myResources.LookupResource("CAP_MachineName"), My.Computer.Name)

            'Culture
            tmnuCulture.Text = SystemGlobals.myCulture.DisplayName

            'User name
            tbtnUser.Text = String.Format("{0}: {1}", SystemGlobals.myResources.LookupResource("CAP_User"), SystemGlobals.myUser.FullName)

            'Set the checked state of the auto hide toolbar menu item
            tmnuAutoHideToolbar.Checked = SystemGlobals.QMSSettings("AutoHideToolbar")

            'Set the checked state of spell-check comments
            tmnuSpellChecker.Checked = SystemGlobals.QMSSettings("SpellCheckEnabled")
            ' These menu items show the stored values, and each one's click handler writes its
            ' Checked state back to QMSSettings.
            tmnuCommentSection.Checked = SystemGlobals.QMSSettings("SeparateCommentSection")
            tmnuEnableDiagnostics.Checked = SystemGlobals.QMSSettings("EnableDiagnostics")

            'Set the checked state of performance monitor
            If SystemGlobals.myUser.UserLevel = enumUserLevel.Administrators Then
                ' Only administrators get this item made visible here. For other users it keeps
                ' whatever visibility it had before.
                tmnuPerformanceMonitor.Visible = True
                ' A missing registry value leaves the item unchecked. Otherwise the value goes
                ' through CBool, so "True" or "1" gives a checked item.
                Dim regVal As Object = SystemGlobals.myReg.GetValue("PerformanceMonitor")
                If regVal = Nothing Then
                    tmnuPerformanceMonitor.Checked = False
                Else
                    tmnuPerformanceMonitor.Checked = CBool(regVal)
                End If
            End If

            'Set the font size
            SetFontSize()

            'Force the user actions refresh
            SystemGlobals.QMSSettings("UserActionsUpdate") = Nothing

            'Advanced find and filter
            Dim config As New clsConfig
            ' The advanced find/filter state is read from clsConfig rather than QMSSettings. Its
            ' click handler writes to both.
            tmnuAdvancedFindFilter.Checked = config.GetSetting(clsConfig.eOptionID.AdvancedFindFilter)

            'Sync status
            If _syncConfig.GetConfigSetting("Sync_ServiceURL") IsNot Nothing Then
                ' The last-sync label and its separator appear only when a sync service URL is
                ' configured. Without one, the timer also skips all sync status work.
                tlblLastSync.Visible = True
                tlblSep4.Visible = True

                Dim sgLast As String = String.Empty
                ' sgLast stays empty when no last full sync time is stored. That empty value marks
                ' the label red below.
                If Not SystemGlobals.NullToNothing(_syncConfig.GetConfigSetting("Sync_Full_LastSync")) = Nothing Then
                    sgLast = CDate(_syncConfig.GetConfigSetting("Sync_Full_LastSync")).ToString
                End If
                ' At load the caption carries no date. The timer's first tick sets the caption
                ' again with the date appended.
                tlblLastSync.Text = SystemGlobals.myResources.LookupResource("CAP_LastFullSync")

                ' The label turns red when no sync has completed or the last one is more than 24
                ' hours old. For example, a sync at 08:00 yesterday seen at 09:00 today is 25
                ' hours old and turns red.
                If String.IsNullOrEmpty(sgLast) Then
                    'No sync completed yet
                    tlblLastSync.ForeColor = Color.Red
                ElseIf DateAdd(DateInterval.Hour, -24, Now) > CDate(sgLast) Then
                    'Flag if the last sync was more than 24 hours ago
                    tlblLastSync.ForeColor = Color.Red
                End If

                ' A background sync counts as running only when progress is 0 or more and a
                ' service name is set. SyncAction and StartupAction use the same test.
                If _syncConfig.GetConfigSetting("Sync_Progress") >= 0 And Not SystemGlobals.IsNull(_syncConfig.GetConfigSetting("Sync_ServiceName")) Then
                    tlblLastSync.Text = SystemGlobals.myResources.LookupResource("CAP_SyncInProgress")
                End If

                ' The bar's 0 to 100 range matches the percentage the timer copies from
                ' Sync_Progress into tspbSync.Value.
                tspbSync.Minimum = 0
                tspbSync.Maximum = 100
            End If

            If _syncConfig.GetConfigSetting("Sync_Progress") Is Nothing Then
                ' A missing Sync_Progress is seeded with -1 so the numeric comparisons below and
                ' in the timer have a value to compare.
                _syncConfig.SaveConfigSetting("Sync_Progress", CStr(-1))
            End If

            'Reset the progress if the sync app is not running
            Dim blnSyncRunning As Boolean = False
            Dim sgSyncExe As String = "Lanvalor.Sync.Config.exe"
            ' The sync app counts as running only when its exe exists in the application directory
            ' and a matching process is found.
            If File.Exists(System.IO.Path.Combine(My.Application.Info.DirectoryPath, sgSyncExe)) AndAlso _syncConfig.FindActiveProcess(sgSyncExe) IsNot Nothing Then
                blnSyncRunning = True
            End If
            ' A progress value left at 0 or above with no sync process running is reset to -1.
            ' This stops a sync that was cut off from showing as still in progress.
            If _syncConfig.GetConfigSetting("Sync_Progress") > -1 AndAlso Not blnSyncRunning Then
                _syncConfig.SaveConfigSetting("Sync_Progress", CStr(-1))
            End If

            'MDI background colour
            For Each ctl As Control In Me.Controls
                ' The MdiClient control hosts the child forms. Only the first one found gets the
                ' white background, then the loop stops.
                If TypeOf ctl Is MdiClient Then
                    ctl.BackColor = Color.White
                    Exit For
                End If
            Next

            'Status timer
            timerStatus.Enabled = True

            'Start-up action
            StartupAction()
        Catch Ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmMain_Load", eErrorLevel.FatalError)
        End Try
    End Sub

    ''' <summary>
    ''' Normalises the saved FontSize and then selects the matching menu item by clicking it. The
    ''' click fires tmnuFontSize_Click, which stores the size, closes open forms and rebuilds the
    ''' toolstrip.
    ''' </summary>
    Private Sub SetFontSize()
        Try
            ' A non-numeric value falls back to the Small item's tag. Values above 20 become
            ' Large's tag, and values below 8 become Small's.
            If Not IsNumeric(SystemGlobals.QMSSettings("FontSize")) Then
                SystemGlobals.QMSSettings("FontSize") = CSng(tmnuFontSize_Small.Tag)
            ElseIf SystemGlobals.QMSSettings("FontSize") > 20 Then
                SystemGlobals.QMSSettings("FontSize") = CSng(tmnuFontSize_Large.Tag)
            ElseIf SystemGlobals.QMSSettings("FontSize") < 8 Then
                SystemGlobals.QMSSettings("FontSize") = CSng(tmnuFontSize_Small.Tag)
            End If
            ' Wider sizes are disabled on narrow windows. A width of 1200 disables XXL only, and a
            ' width of 1000 disables both XXL and XL. Nothing here enables them again.
            If Me.Width < 1300 Then
                tmnuFontSize_XXL.Enabled = False
            End If
            If Me.Width < 1100 Then
                tmnuFontSize_XL.Enabled = False
            End If
            Dim tmnuItem As ToolStripMenuItem
            For Each tmnuItem In tmnuFontSize.DropDownItems
                ' Both sides are compared as integers, so a stored 12.0 matches a tag of "12". A
                ' disabled item is skipped even when its tag matches, so on a narrow window a
                ' stored XL size falls through to Small.
                If (CInt(tmnuItem.Tag) = CInt(SystemGlobals.QMSSettings("FontSize"))) And tmnuItem.Enabled Then
                    tmnuItem.PerformClick()
                    Exit Sub
                End If
            Next
            ' Reached when no enabled item matched. Clicking Small also runs the click handler,
            ' which saves Small's size.
            tmnuFontSize_Small.PerformClick()
        Catch Ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmMain SetFontSize", eErrorLevel.Error)
        End Try
    End Sub

#End Region

#Region "Menu item events"

    Private Sub tmnuAutoHideToolbar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmnuAutoHideToolbar.Click
        ' Saves the item's Checked state as it stands when the click handler runs.
        SystemGlobals.QMSSettings("AutoHideToolbar") = tmnuAutoHideToolbar.Checked
        ' The toolbar is hidden only when auto-hide is on and at least one form is open.
        ' Unchecking the item does not show the toolbar again here.
        If tmnuAutoHideToolbar.Checked And SystemGlobals.myForms.Count > 0 Then
            tsMain.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' A single handler serves all five size items. The chosen item's Tag holds the size as text.
    ''' </summary>
    Private Sub tmnuFontSize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmnuFontSize_XL.Click, tmnuFontSize_XXL.Click, tmnuFontSize_Large.Click, tmnuFontSize_Medium.Click, tmnuFontSize_Small.Click
        Try
            ' The hourglass is turned off in Finally, so it is cleared even when closing forms or
            ' rebuilding fails.
            SystemGlobals.Hourglass(True)

            ' The stored size is followed by closing every open form and rebuilding the toolstrip,
            ' so the forms and buttons are created again after the change.
            Dim tmnuChosen As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

            'Remember the font size chosen
            SystemGlobals.QMSSettings("FontSize") = CSng(tmnuChosen.Tag)

            'Update menu selections
            Dim tmnuItem As ToolStripMenuItem
            ' The items act like radio buttons: only the chosen item stays checked.
            For Each tmnuItem In tmnuFontSize.DropDownItems
                If tmnuItem Is tmnuChosen Then
                    tmnuItem.Checked = True
                Else
                    tmnuItem.Checked = False
                End If
            Next

            'Close any open forms
            SystemGlobals.myForms.CloseAll()

            'Reload toolstrip
            SystemGlobals.myForms.BuildToolStrip(tsMain)

            'Reload sync button(if applicable)
            LoadSyncButton()
        Catch Ex As Exception
            ' Errors are logged and the user stays on the current toolstrip state.
            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmMain tmnuFontSize_Click", eErrorLevel.Error)
        Finally
            SystemGlobals.Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a sync drop-down button and separator when the sync exe is present in the application
    ''' directory. It is called from tmnuFontSize_Click right after BuildToolStrip, so the button is
    ''' added again each time the toolstrip is rebuilt.
    ''' </summary>
    Private Sub LoadSyncButton()
        Try
            If File.Exists(My.Application.Info.DirectoryPath & "\Lanvalor.Sync.Config.exe") Then
                Dim tbtnSync As New ToolStripDropDownButton
                tbtnSync.Text = SystemGlobals.myResources.LookupResource("MNU_Sync")
                tbtnSync.TextAlign = ContentAlignment.BottomCenter
                tbtnSync.Image = CType(SystemGlobals.myImages.LoadImage("icon_synchronise"), System.Drawing.Image)
                tbtnSync.TextImageRelation = TextImageRelation.ImageAboveText
                ' Inserts before the last two items and needs at least two items to exist. With 10
                ' items the button goes to index 8, and the separator inserted next lands at the
                ' new Count-2, index 9, right after the button.
                tsMain.Items.Insert(tsMain.Items.Count - 2, tbtnSync)
                ' The sender is a ToolStripDropDownButton, so a click goes through SyncAction's
                ' background-sync guard.
                AddHandler tbtnSync.Click, AddressOf SyncAction
                Dim tsSep As New ToolStripSeparator
                tsMain.Items.Insert(tsMain.Items.Count - 2, tsSep)
                tbtnSync.Enabled() = SystemGlobals.SyncEnabled
                ' This copy of the enabled state is what the timer's network watch and
                ' tmnuGoOnline_Click read.
                _isSyncEnabled = tbtnSync.Enabled()

                'During the transition phase between synching achievement sets and view events, (version 1.1.0.0) we need to introduce setting values for the new event view sync project, so it can connect to the server DB without user intervention.
                SystemGlobals.myReg = New clsRegistry
                ' Copies the server connection settings into the registry only once, using the
                ' ServerInitialised value written last as the marker. The user name and password
                ' are copied only when AuthenticationMode is 1.
                If SystemGlobals.myReg.ServerInitialised() = False Then
                    SystemGlobals.myReg.SetValue("ServerName", SystemGlobals.QMSSettings("ServerName"), True)
                    SystemGlobals.myReg.SetValue("DatabaseName", SystemGlobals.QMSSettings("DatabaseName"), True)
                    SystemGlobals.myReg.SetValue("AuthenticationMode", SystemGlobals.QMSSettings("AuthenticationMode"), True)
                    If SystemGlobals.QMSSettings("AuthenticationMode") = 1 Then
                        SystemGlobals.myReg.SetValue("DBUserName", SystemGlobals.QMSSettings("DBUserName"), True)
                        SystemGlobals.myReg.SetValue("DBPassword", SystemGlobals.QMSSettings("DBPassword"), True)
                    End If
                    SystemGlobals.myReg.SetValue("ConnectionTimeout", SystemGlobals.QMSSettings("ConnectionTimeout"), True)
                    SystemGlobals.myReg.SetValue("ServerInitialised", True, True)
                End If
            End If
        Catch Ex As Exception
            ' The same catch covers the button and the registry writes, so a failure in either is
            ' logged and the rest of this method is skipped.
            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmMain LoadSync", eErrorLevel.FatalError)
        End Try
    End Sub

    ''' <summary>
    ''' The timer disables itself for the length of a tick and is re-enabled in Finally. This keeps
    ''' a slow tick, such as the user-actions query or a modal prompt, from overlapping the next
    ''' tick.
    ''' </summary>
    Private Sub timerStatus_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timerStatus.Tick

        Try
            timerStatus.Enabled = False

            'Check to see if network is connected
            If _isSyncEnabled Then
                ' Static keeps the last network state seen across ticks, starting at True. Going
                ' offline only records the change, and coming back online offers a sync.
                Static blnTmnetworkIsAvailable As Object = True

                If My.Computer.Network.IsAvailable <> blnTmnetworkIsAvailable Then
                    blnTmnetworkIsAvailable = My.Computer.Network.IsAvailable
                    If blnTmnetworkIsAvailable = True Then
                        If SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_NetworkAvailableSync"), SystemGlobals.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                            ' The timer's own sender is passed on, so SyncAction applies its
                            ' Timer-specific checks.
                            SyncAction(sender, e)
                        Else
                            ' Declining skips the rest of this tick. Finally still re-enables the
                            ' timer.
                            Exit Sub
                        End If
                    End If
                End If
            End If

            'Status bar -  connection info
            tlblConnection.ToolTipText = SystemGlobals.myDb.cnn.State.ToString

            ' A closed connection shows the reconnect item and closes every child form on each
            ' tick until the connection is restored.
            If SystemGlobals.myDb.cnn.State = ConnectionState.Closed Then
                tmnuReconnect.Visible = True
                SystemGlobals.myForms.CloseAll()
            Else
                tmnuReconnect.Visible = False

                'Only check back on the DB every 5 minutes to reduce load on server
                Dim blnUpdateActions As Boolean = False
                ' UserActionsUpdate holds the last refresh time, and Nothing forces a refresh.
                ' DateDiff counts minute boundaries crossed, so going from 10:00:59 to 10:05:00
                ' already counts as 5 and triggers a query.
                If SystemGlobals.QMSSettings("UserActionsUpdate") = Nothing Then
                    blnUpdateActions = True
                Else
                    Dim dsgDateTime As Date = SystemGlobals.QMSSettings("UserActionsUpdate")
                    If DateDiff(DateInterval.Minute, dsgDateTime, DateTime.Now) >= 5 Then
                        blnUpdateActions = True
                    End If
                End If

                If blnUpdateActions Then
                    'Status bar - user actions
                    Dim Tasks As DataTable = New clsTaskView().GetUserOutstandingActions() 'This call will take 1-3 secs to return

                    ' {ACTIONCOUNT} takes the row count. With no rows the label is hidden instead
                    ' of showing zero.
                    If Tasks.Rows.Count > 0 Then
                        tslUserActions.Text = SystemGlobals.myResources.LookupResource("CAP_OutstandingActions").Replace("{ACTIONCOUNT}", Tasks.Rows.Count.ToString)
                        tslUserActions.Visible = True
                    Else
                        tslUserActions.Visible = False
                    End If
                    ' The refresh time is stamped only after a successful query. An exception
                    ' leaves the old time in place, so the next tick tries again.
                    SystemGlobals.QMSSettings("UserActionsUpdate") = DateTime.Now
                End If
            End If

            'Handle synch progress
            If _syncConfig.GetConfigSetting("Sync_ServiceURL") IsNot Nothing Then
                ' Progress of 0 or more shows the bar. The value must lie in the 0 to 100 range
                ' set at load, or the assignment throws and the tick ends in the warning log.
                If _syncConfig.GetConfigSetting("Sync_Progress") >= 0 Then
                    'Sync in progress - show what's happening
                    tlblLastSync.Text = SystemGlobals.myResources.LookupResource("CAP_SyncProgress")
                    tspbSync.Visible = True
                    tspbSync.Value = _syncConfig.GetConfigSetting("Sync_Progress")
                    ' Repaints the bar straight away so the new value shows during this tick.
                    tspbSync.ProgressBar.Refresh()

                    'Check for sync errors
                    If _syncConfig.GetConfigSetting("Sync_Error") = 1 Then
                        ' A reported error replaces the progress caption and turns it red. The bar
                        ' stays visible.
                        tlblLastSync.Text = SystemGlobals.myResources.LookupResource("CAP_SyncErrorOccurred")
                        tlblLastSync.ForeColor = Color.Red
                    End If
                Else
                    'Find out when the last sync we completed happened
                    Dim sgLast As String = String.Empty
                    If Not SystemGlobals.NullToNothing(_syncConfig.GetConfigSetting("Sync_Full_LastSync")) = Nothing Then
                        sgLast = CDate(_syncConfig.GetConfigSetting("Sync_Full_LastSync")).ToString
                    End If
                    ' The date is appended directly after the caption. The colour is reset to
                    ' black on each tick before the age check, so it goes back to black after a
                    ' fresh sync.
                    tlblLastSync.Text = SystemGlobals.myResources.LookupResource("CAP_LastFullSync") & sgLast
                    tlblLastSync.ForeColor = Color.Black

                    If String.IsNullOrEmpty(sgLast) Then
                        'No sync completed yet
                        tlblLastSync.ForeColor = Color.Red
                    Else
                        'Flag if the last sync was more than 24 hours ago
                        If DateAdd(DateInterval.Hour, -24, Now) > CDate(sgLast) Then
                            tlblLastSync.ForeColor = Color.Red
                        End If
                    End If
                    ' The progress bar is hidden whenever no sync is in progress.
                    tspbSync.Visible = False
                End If
            End If

        Catch Ex As Exception
            ' Tick failures are logged only as warnings, and the timer still restarts.
            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmMain timerStatus_Tick", eErrorLevel.Warning)
        Finally
            timerStatus.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Called from the sync button, the timer's network prompt and tmnuGoOnline_Click. It ends any
    ''' running sync process, loads the sync exe as an assembly, shows its frmSync form as a modal
    ''' dialog, then checks for an application update.
    ''' </summary>
    Private Sub SyncAction(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Static flag that lasts across calls. It is set just before the sync form is shown and
        ' cleared in Finally, so a call sent by a Timer while it is set returns at once.
        Static isRunningFromTimer As Boolean

        'Trying to run in "Force" mode? not allowed if background sync is in progress
        If (TypeOf sender Is ToolStripButton Or TypeOf sender Is ToolStripDropDownButton Or TypeOf sender Is Timer) AndAlso (_syncConfig.GetConfigSetting("Sync_Progress") >= 0 And Not SystemGlobals.IsNull(_syncConfig.GetConfigSetting("Sync_ServiceName"))) Then
            ' Button, drop-down and Timer senders are refused while a background sync runs. Other
            ' senders, such as the go-online menu item, skip this check.
            SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_BackgroundSyncInProgress"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        Const sgSyncExe As String = "Lanvalor.Sync.Config.exe"
        Dim syncPath As String = System.IO.Path.Combine(My.Application.Info.DirectoryPath, sgSyncExe)

        ' Only Timer senders are held back by the running flag. Button clicks always continue.
        If TypeOf sender Is Timer AndAlso isRunningFromTimer = True Then
            Return
        End If

        If File.Exists(syncPath) Then

            'If Sync app already running shut it down
            Dim syncProcess As Process = _syncConfig.FindActiveProcess(sgSyncExe)
            ' Any running instance of the sync exe is ended before the same exe is loaded into
            ' this process.
            If syncProcess IsNot Nothing Then syncProcess.Kill()

            Try
                'kick off the sync app
                Dim SyncAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFile(syncPath)
                ' Strips ".exe": "Lanvalor.Sync.Config.exe" gives the type name
                ' "Lanvalor.Sync.Config.frmSync".
                Dim classname As String = sgSyncExe.Substring(0, sgSyncExe.Length - 4)
                classname = classname & ".frmSync"
                ' CreateInstance returns Nothing when no type with that name exists, and then no
                ' form is shown.
                Dim myFormSync As Form = SyncAssembly.CreateInstance(classname)

                If myFormSync IsNot Nothing Then
                    ' Applies the application's common control formatting to the sync form before
                    ' it is shown.
                    SystemGlobals.FormatControls(myFormSync)
                    isRunningFromTimer = True

                    ' Shown as a modal dialog owned by this form, so the main form waits until the
                    ' sync form closes.
                    myFormSync.ShowDialog(Me)
                End If

                ' Sets the form manager's MDI form back to this form if it is Nothing, before the
                ' update check.
                If SystemGlobals.myForms.AppMDIForm Is Nothing Then
                    SystemGlobals.myForms.AppMDIForm = Me
                End If

                Dim myAppUpdate As New clsAppUpdate
                ' A download is attempted only when an update is available. Accepting the prompt
                ' sets ForceClose and closes, so FormClosing skips the confirm-exit question.
                If myAppUpdate.IsUpdateAvailable AndAlso myAppUpdate.DownloadUpdate = True Then
                    'update forced upgrades
                    If SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_NewUpdateDownloaded"), SystemGlobals.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                        SystemGlobals.myForms.ForceClose = True
                        Me.Close()
                    End If
                End If
            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain SyncAction", eErrorLevel.FatalError)
            Finally
                ' Cleared whether the sync form and update check succeeded or threw.
                isRunningFromTimer = False
            End Try
        End If
    End Sub

    Private Sub tmnuReconnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmnuReconnect.Click
        Try
            ' The success message appears only when OpenConnection reports True. The next timer
            ' tick then hides the reconnect item.
            If SystemGlobals.myDb.OpenConnection(True) Then
                SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_ConnectionSuccessful"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain tmnuReconnect_Click", eErrorLevel.FatalError)
        End Try
    End Sub

    Private Sub tslUserActions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tslUserActions.Click
        Try
            ' CustomAction is set before Show so the form being opened can read it.
            SystemGlobals.myForms.CustomAction = "TaskViewID=3"
            SystemGlobals.myForms.Show("Lanvalor.QC.Common.dll", "frmViewTasks", True)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain tslUserActions_Click", eErrorLevel.FatalError)
        End Try
    End Sub

    Private Sub tmnuLogOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmnuLogOut.Click
        ' The flag must be set before Close so FormClosing takes the log-off path.
        _logOff = True
        Me.Close()
    End Sub

    Private Sub tmnuSpellChecker_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmnuSpellChecker.Click
        SystemGlobals.QMSSettings("SpellCheckEnabled") = tmnuSpellChecker.Checked
    End Sub

    Private Sub tmnuCommentSection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmnuCommentSection.Click
        SystemGlobals.QMSSettings("SeparateCommentSection") = tmnuCommentSection.Checked
    End Sub

    ''' <summary>
    ''' Runs once at the end of Load. It does three things in order: a low disk space alert, a
    ''' sync-on-startup request, then the configured start-up action string.
    ''' </summary>
    Private Sub StartupAction()
        Try
            Dim config As New clsConfig
            ' The start-up action is read first. The checks below must run before the early exits
            ' for an empty or "0" option.
            Dim sgOption As String = config.GetSetting(clsConfig.eOptionID.StartupAction)

            'Check for low disk space
            If SystemGlobals.QMSSettings("EnableDiagnostics") = True And Not SystemGlobals.IsNull(config.GetSetting(clsConfig.eOptionID.DiagnosticsEmailAddress)) And Not SystemGlobals.IsNull(config.GetSetting(clsConfig.eOptionID.DiagnosticsMinDiskSpace)) AndAlso My.Computer.FileSystem.Drives.Item(0).AvailableFreeSpace < config.GetSetting(clsConfig.eOptionID.DiagnosticsMinDiskSpace) * 1024 * 1024 Then
                'low disk space alert
                Dim myActiveAlert As New clsActiveAlert
                ' The alert is sent only when diagnostics is on, an address and a minimum are set,
                ' and the first drive's free bytes fall below the minimum in MB times 1024 times
                ' 1024. For example, a minimum of 500 means 524,288,000 bytes.
                myActiveAlert.SendTo = config.GetSetting(clsConfig.eOptionID.DiagnosticsEmailAddress)
                myActiveAlert.Subject = "Low disk space alert"
                ' Free space is reported in MB rounded to two decimals, so 524,288,000 bytes shows
                ' as "500MB".
                myActiveAlert.Message = "Machine name: " & My.Computer.Name & vbCrLf & "Available disk space: " & Math.Round((My.Computer.FileSystem.Drives.Item(0).AvailableFreeSpace / 1024 / 1024), 2).ToString & "MB"
                myActiveAlert.CreateAlert()
            End If

            'Handle syncApp startup option
            If CInt(SystemGlobals.NullToZero(_syncConfig.GetConfigSetting("Sync_OnStartup"))) = 1 Then
                'Is another sync in progress?
                If _syncConfig.GetConfigSetting("Sync_Progress") >= 0 And Not SystemGlobals.IsNull(_syncConfig.GetConfigSetting("Sync_ServiceName")) Then
                    ' A sync already running in the background is reported instead of requesting
                    ' another.
                    SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_BackgroundSyncInProgress"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Else
                    ' Writes Sync_StartNow as 1 to the shared settings rather than starting a sync
                    ' from this form.
                    _syncConfig.SaveConfigSetting("Sync_StartNow", CStr(1))
                End If
            End If

            'Check startup options
            If SystemGlobals.IsNull(sgOption) Then
                ' A null option or "0" means no start-up action.
                Exit Sub
            End If

            If sgOption = "0" Then
                Exit Sub
            End If

            ' The option is split on semicolons. The first three parts go to RunModuleCode, and an
            ' optional fourth part is split on commas into string parameters. "a;b;c;1,2" gives
            ' two parameters, "1" and "2". "a;b" only logs a warning. Parts after the fourth are
            ' ignored.
            Dim oFn As String() = sgOption.Split(";"c)
            If oFn.Length >= 3 Then
                If oFn.Length > 3 Then
                    ' The array is sized to the number of comma-separated parts, so "1,2" gives an
                    ' upper bound of 1 and two slots.
                    Dim objParams(oFn(3).Split(","c).Length - 1) As Object
                    oFn(3).Split(","c).CopyTo(objParams, 0)
                    SystemGlobals.RunModuleCode(oFn(0), oFn(1), oFn(2), objParams, Nothing)
                Else
                    SystemGlobals.RunModuleCode(oFn(0), oFn(1), oFn(2), Nothing, Nothing)
                End If
            Else
                ' Too few parts is logged as a warning and no module code runs.
                SystemGlobals.ErrLog.WriteToErrLog(Nothing, "frmMain StartupAction", eErrorLevel.Warning, "Invalid startup action specified", True)
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain StartupAction", eErrorLevel.FatalError)
        End Try
    End Sub

    Private Sub tmnuPerformanceMonitor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmnuPerformanceMonitor.Click
        Try
            Dim perfMon As New clsPerformanceMonitorState
            ' Toggles the stored performance monitor state read from clsPerformanceMonitorState
            ' rather than the menu item's Checked state.
            If perfMon.IsEnabled Then
                perfMon.SetState(False)
            Else
                perfMon.SetState(True)
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain tmnuPerformanceMonitor_Click", eErrorLevel.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' _isSyncEnabled picks the direction. True switches to the online server, and False switches
    ''' back. Both branches close forms, sign out, close the connection, set blnGoOnline, reopen the
    ''' connection and log in again. The flag flips only after a successful login.
    ''' </summary>
    Private Sub tmnuGoOnline_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tmnuGoOnline.Click
        Try
            If _isSyncEnabled Then
                SystemGlobals.myForms.CloseAll()
                ' A sync runs before leaving local mode, while forms are already closed and the
                ' user is still signed in.
                SyncAction(sender, e)
                SystemGlobals.myUser.SignOut()
                SystemGlobals.myDb.cnn.Close()

                ' If the online server has not been set up, frmServer is shown first in offline
                ' mode to collect its details.
                If SystemGlobals.QMSSettings("Online_ServerInitialised") = False Then
                    Dim myfrmServer As New frmServer
                    myfrmServer.blnOfflineMode = True
                    myfrmServer.ShowDialog()
                End If

                ' Set before the connection is reopened below.
                SystemGlobals.myDb.blnGoOnline = True

                If SystemGlobals.myDb.OpenConnection(True) Then
                    If SystemGlobals.myUser.ShowLogin(True) Then
                        ' The menu text is a fixed English string here, unlike the resource-based
                        ' caption SetCaptions sets.
                        tmnuGoOnline.Text = "Go Offline"
                        tlblConnection.Text = String.Format("{0}: {1}.{2}", SystemGlobals.myResources.LookupResource("CAP_Server"), SystemGlobals.QMSSettings("Online_ServerName"), SystemGlobals.QMSSettings("Online_DatabaseName"))
                        tlblConnection.ToolTipText = SystemGlobals.myDb.cnn.State.ToString
                        SetFontSize()

                        ' Sync is turned off while online, so the timer stops watching for network
                        ' changes.
                        _isSyncEnabled = False
                        SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_ConnectionSuccessful"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Else
                        ' A failed login leaves the connection closed and the menu text and
                        ' _isSyncEnabled unchanged. The next tick then shows the reconnect item.
                        SystemGlobals.myDb.cnn.Close()
                    End If
                End If
            Else
                ' Mirror of the online branch, switching back to the local connection settings.
                SystemGlobals.myForms.CloseAll()
                SystemGlobals.myUser.SignOut()
                SystemGlobals.myDb.cnn.Close()
                SystemGlobals.myDb.blnGoOnline = False

                If SystemGlobals.myDb.OpenConnection(True) Then
                    If SystemGlobals.myUser.ShowLogin(True) Then
                        tmnuGoOnline.Text = "Go Online"
                        tlblConnection.Text = String.Format("{0}: {1}.{2}", SystemGlobals.myResources.LookupResource("CAP_Server"), SystemGlobals.QMSSettings("ServerName"), SystemGlobals.QMSSettings("DatabaseName"))
                        tlblConnection.ToolTipText = SystemGlobals.myDb.cnn.State.ToString
                        SetFontSize()

                        _isSyncEnabled = True
                        SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_ConnectionSuccessful"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Else
                        SystemGlobals.myDb.cnn.Close()
                    End If
                End If
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain tmnuGoOnline_Click", eErrorLevel.FatalError)
        End Try
    End Sub

    Private Sub tmnuEnableDiagnostics_Click(sender As Object, e As EventArgs) Handles tmnuEnableDiagnostics.Click
        Try
            ' Saves the menu item's Checked state. StartupAction reads it on the next start to
            ' decide on the disk space check.
            SystemGlobals.QMSSettings("EnableDiagnostics") = tmnuEnableDiagnostics.Checked
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain tmnuEnableDiagnostics_Click", eErrorLevel.Warning)
        End Try
    End Sub

    Private Sub tmnuExportErrorLog_Click(sender As Object, e As EventArgs) Handles tmnuExportErrorLog.Click
        Try
            ' Opened as a modeless window, so the main form stays usable.
            Dim myFrmDiag As New frmDiagnostics
            myFrmDiag.Show()
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain tmnuExportErrorLog_Click", eErrorLevel.Warning)
        End Try
    End Sub

    Private Sub tmnuAdvancedFindFilter_Click(sender As Object, e As EventArgs) Handles tmnuAdvancedFindFilter.Click
        Try
            Dim config As New clsConfig
            ' Written both to QMSSettings for this session and through clsConfig, which Load reads
            ' on the next start.
            SystemGlobals.QMSSettings("AdvancedFindFilter") = tmnuAdvancedFindFilter.Checked
            config.UpdateSetting(clsConfig.eOptionID.AdvancedFindFilter, tmnuAdvancedFindFilter.Checked)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain tmnuAdvancedFindFilter_Click", eErrorLevel.Warning)
        End Try
    End Sub

#End Region

#Region "Private methods"

    ''' <summary>
    ''' Applies localised captions to the menu and status items. When the current culture is de-DE,
    ''' the grid component's German captions are applied first.
    ''' </summary>
    Private Sub SetCaptions()
        If Globalization.CultureInfo.CurrentCulture.Name = "de-DE" Then
            InfragisticsResources.de_DE.UltraGridGermanResources.SetCaptions()
        End If
        tmnuFontSize.Text = SystemGlobals.myResources.LookupResource("CAP_FontSize")
        tmnuAutoHideToolbar.Text = SystemGlobals.myResources.LookupResource("CAP_AutoHideToolbar")
        tmnuSpellChecker.Text = SystemGlobals.myResources.LookupResource("CAP_SpellCheckComments")
        tmnuCommentSection.Text = SystemGlobals.myResources.LookupResource("CAP_ShowSeparateCommentsSection")
        tmnuPerformanceMonitor.Text = SystemGlobals.myResources.LookupResource("CAP_EnablePerformanceMonitor")
        tmnuEnableDiagnostics.Text = SystemGlobals.myResources.LookupResource("CAP_EnableDiagnostics")
        tmnuExportErrorLog.Text = SystemGlobals.myResources.LookupResource("CAP_ViewLogs")
        tmnuAdvancedFindFilter.Text = SystemGlobals.myResources.LookupResource("CAP_AdvancedFindFilter")
        tmnuReconnect.Text = SystemGlobals.myResources.LookupResource("CAP_ReconnectToServer")
        tmnuGoOnline.Text = SystemGlobals.myResources.LookupResource("CAP_GoOnline")
        ' Load later overwrites this caption with the user's full name. So do FormClosing and
        ' tmnuGoOnline_Click after a login.
        tbtnUser.Text = SystemGlobals.myResources.LookupResource("CAP_User")
        tmnuMachineName.Text = SystemGlobals.myResources.LookupResource("CAP_MachineName")
        ' Load overwrites this caption with the culture's display name. Load also overwrites the
        ' machine name caption above.
        tmnuCulture.Text = SystemGlobals.myResources.LookupResource("CAP_RegionalSettings")
        tmnuLogOut.Text = SystemGlobals.myResources.LookupResource("CAP_LogOut")
        tmnuFontSize_XXL.Text = SystemGlobals.myResources.LookupResource("CAP_XXLarge")
        tmnuFontSize_XL.Text = SystemGlobals.myResources.LookupResource("CAP_XLarge")
        tmnuFontSize_Large.Text = SystemGlobals.myResources.LookupResource("CAP_Large")
        tmnuFontSize_Medium.Text = SystemGlobals.myResources.LookupResource("CAP_Medium")
        tmnuFontSize_Small.Text = SystemGlobals.myResources.LookupResource("CAP_Small")
    End Sub

    Private Sub tmnuViewEULAToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tmnuViewEULAToolStripMenuItem.Click
        Dim frmEULA = New common.frmEULA(True)
        ' Shown as a modal dialog and then disposed explicitly, because closing a form shown with
        ' ShowDialog does not dispose it.
        frmEULA.ShowDialog()
        frmEULA.Dispose()
    End Sub

    ''' <summary>
    ''' Changes only how drop-down arrows are drawn. A drop-down button with no items, such as the
    ''' sync button, gets a white arrow, and every other item is drawn by the system renderer as
    ''' usual.
    ''' </summary>
    Private Class ButtonAlignRenderer
        Inherits ToolStripSystemRenderer

        Protected Overrides Sub OnRenderArrow(ByVal e As System.Windows.Forms.ToolStripArrowRenderEventArgs)
            If TypeOf e.Item Is ToolStripDropDownButton AndAlso DirectCast(e.Item, ToolStripDropDownButton).DropDownItems.Count = 0 Then e.ArrowColor = Color.White
            MyBase.OnRenderArrow(e)
        End Sub

    End Class

#End Region

End Class

Imports Lanvalor.Sync.Common
Imports Lanvalor.QC.Common
Imports System.Runtime.InteropServices
Imports System.IO
Imports Infragistics
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports CryptoTextNET

''' <summary>
''' Tray-resident settings and status form. FormState decides whether closing hides the form or
''' exits.
''' </summary>
Public Class frmMain

#Region " Private Variables "
  Private _blnAppLoaded As Boolean = False      'Flag that marks when the app and it's main form is fully loaded
  Private _blnNotifyFailure As Boolean = False  'If sync config failed should we send a notification
  Private _syncConfig As clsSyncConfig
#End Region
  ''' <summary>
  ''' Only mnuExit sets 3 and only mnuRestore sets 1. A user close in state 1 moves to 2.
  ''' </summary>
  Public FormState As Integer = eFormState.Running               'Form state flag - 1 = Visible ; 2 = Hidden in tray; 3 = Terminated
#Region " Form Events "
  Public WithEvents SyncClient As clsSyncClient
  Private Sub frmMain_FormClosing(ByVal sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
    Try
      ' Only a user close (the X button) is intercepted. Shutdown and other close reasons fall
      ' through and close the form normally.
      If e.CloseReason = CloseReason.UserClosing Then
        Select Case FormState
          Case eFormState.Running    'Form is loaded and visible - just hide it!
            Me.Visible = False
            Me.ShowInTaskbar = False
            ' Cancelling keeps the form, and with it the tray icon, alive while hidden.
            e.Cancel = True
            FormState = eFormState.Hidden
          Case eFormState.Terminated    'We have previously clicked on Exit - just close it
            e.Cancel = False
          Case Else 'Don't close yet!
            Exit Sub
        End Select
      End If

    Catch ex As Exception
      SyncLog.SaveErrorLogEntry(ex, "frmMain_FormClosing")
    End Try
    '    Handle form closing ourselves - instead of shutting down the app we just hide it in the tray
    '    Form closing with close reason of User closing is when the user clicks on the X in the top right corner of the window
  End Sub

  Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    '    Application loads - here we read all existing settings present in the registry and display these as appropriate in the UI
    '    we also setup the tray icon and fill the tray menu that is used when the user right clicks on the tray icon
    '    in case of any problems during load the class level flag: blnAppLoaded is set to True, enabling save settings operation to work
    Try
      ' Make sure that we log entries to the app DB
      SystemGlobals.ErrLog.LogToDB = True
      ' Setup localization and resources
      SystemGlobals.myResources = New clsResources(1)
      Me.Text = My.Application.Info.Description
      nIconTray.Icon = My.Resources.icon_Stopped      ' Load tray icon from rerources (Must be done before adding context menu)
      nIconTray.Text = Me.Text

      _syncConfig = New clsSyncConfig()

      ' LoadSettings runs while _blnAppLoaded is still False. Every SelectedIndex, Text and
      ' Checked assignment it makes raises SaveSettings, which then returns at once, so values
      ' just read are not written straight back.
      LoadSettings()                  ' First off we load settings and update the UI
      GetServiceStatus()              ' Load any service status information (if any)

      ' The mobile sync button is shown only in debug mode.
      btnMobileSync.Visible = SystemGlobals.blnDebug

      timerStatus.Enabled = True     ' Enable status monitoring

      ' Format the log grid that will displayed service processing history
      WinGridSettings.FormatWinGrid(gridLog, False, False)

      ' Ensure that the most usefull part of the combo box are visible
      ' This is a work around to address the fact that the world is not one size fits all
      cboCheckUnit.BringToFront()
      cboFullCheckUnit.BringToFront()

    Catch ex As Exception
      SyncLog.SaveErrorLogEntry(ex, "frmMain_Load")
    Finally
      ' This is set in Finally so that edits still save after a load that failed partway. All
      ' change events raised during LoadSettings have already fired by this point.
      _blnAppLoaded = True
    End Try
    '    Failures to load the sync client or the database connection are not bubbled as a failure to load the UI.
    '    We trust that the UI will be notified by other means (event viewer etc).
  End Sub

  Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuExit.Click
    Me.FormState = eFormState.Terminated
    Me.Close()
  End Sub

  Private Sub mnuRestore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRestore.Click
    Try
      Me.FormState = eFormState.Running
      Me.Visible = True
      Me.ShowInTaskbar = True
      tbcConfig.SelectedTab = tabStatus     'This should always be visible and is a logical landing tab
      Me.WindowState = FormWindowState.Normal
      Me.BringToFront()
    Catch ex As Exception
      SyncLog.SaveErrorLogEntry(ex, "frmMain mnuRestore_Click", eErrorLevel.Warning, "")
    End Try
  End Sub

  Private Sub nIconTray_BalloonTipClicked(ByVal sender As Object, ByVal e As EventArgs) Handles nIconTray.BalloonTipClicked
    ' The balloon click and double-click both go through mnuRestore, so the restore steps live in
    ' one place.
    Me.mnuRestore.PerformClick()
  End Sub

  Private Sub nIconTray_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles nIconTray.MouseDoubleClick
    Me.mnuRestore.PerformClick()
  End Sub

  Private Sub btnEventViewer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEventViewer.Click
    Try
      Shell(System.Environment.SystemDirectory & "\eventvwr.exe")
    Catch ex As Exception
      SyncLog.SaveErrorLogEntry(ex, "frmMain btnEventViewer_Click")
    End Try
  End Sub

#End Region
#Region " Private Functions "
  Private Sub LoadSettings()
    '    This routine loads the service settings from the registry and formats the UI based on any settings loaded
    '    Any changes to any UI elements will store relevant settings in the registry (SaveSettings method)
    Try
      Dim x As Integer

      cboCheckUnit.Items.Clear()
      cboFullCheckUnit.Items.Clear()

      ' Initialize the Verification interval and units
      For x = 0 To 30
        cboCheckUnit.Items.Add(x)
        cboFullCheckUnit.Items.Add(x)
      Next

      ' The stored index maps to a unit: 0 = minute, 1 = hour. The full-sync list below adds 2 =
      ' day.
      With cboCheckInterval
        ' Initialize the Check interval
        .Items.Clear()
        .Items.Add(SystemGlobals.myResources.LookupResource("CAP_Minute"))
        .Items.Add(SystemGlobals.myResources.LookupResource("CAP_Hour"))
      End With

      With cboFullCheckInterval
        ' Initialize the Check interval
        .Items.Clear()
        .Items.Add(SystemGlobals.myResources.LookupResource("CAP_Minute"))
        .Items.Add(SystemGlobals.myResources.LookupResource("CAP_Hour"))
        .Items.Add(SystemGlobals.myResources.LookupResource("CAP_Day"))
      End With

      ' Update the startup flag
      chkStartup.Checked = SystemGlobals.myReg.GetWinStartup("LanvalorSyncConfig", False)

      ' The stored index selects the mode, so the order matters. Index 0 hides the spec location
      ' controls (see cboSpecStorage_SelectedIndexChanged).
      With cboSpecStorage
        .Items.Clear()
        .Items.Add("Download attachments")
        .Items.Add("Store spec reports offline")
        .Items.Add("Access spec reports online")
        .Items.Add("Store spec reports as attachments")
      End With

      ' Only direct children of each tab page are visited, and the control's Tag is the config
      ' key. An empty Tag compares equal to Nothing here, so chkStartup (Tag "") is skipped; it is
      ' handled through the Windows startup entry instead.
      For Each tabItem As TabPage In tbcConfig.TabPages
        For Each ctlItem As Control In tabItem.Controls
          If Not ctlItem.Tag = Nothing Then
            If TypeOf ctlItem Is ComboBox Then
              Dim cboItem As ComboBox = ctlItem
              ' A missing setting becomes index 0. A stored index outside the list makes the
              ' assignment throw, and the outer Catch then skips the rest of LoadSettings.
              cboItem.SelectedIndex = CInt(SystemGlobals.NullToZero(_syncConfig.GetConfigSetting(cboItem.Tag, SystemGlobals.myReg)))
            ElseIf TypeOf ctlItem Is TextBox Then
              Dim txtItem As TextBox = ctlItem
              ' Appending "" turns a missing setting into an empty string.
              txtItem.Text = _syncConfig.GetConfigSetting(txtItem.Tag, SystemGlobals.myReg) & ""
            ElseIf TypeOf ctlItem Is CheckBox Then
                Dim chkItem As CheckBox = ctlItem
                Dim intConfig As Object = _syncConfig.GetConfigSetting(chkItem.Tag, SystemGlobals.myReg)
                ' A missing setting leaves the box unchecked. Otherwise the stored 0/1 written by
                ' SaveSettings converts to Boolean.
                If intConfig = Nothing Then
                    chkItem.Checked = False
                Else
                    chkItem.Checked = intConfig
                End If

            End If
          End If
        Next
      Next

      Dim intClientType As Integer = CInt(SystemGlobals.NullToZero(_syncConfig.GetConfigSetting("Sync_ClientType")))

      ' For an Integer, "= Nothing" is a test for 0. A missing or zero client type is therefore
      ' written back as 1.
      If intClientType = Nothing Then
        _syncConfig.SaveConfigSetting("Sync_ClientType", "1")
        intClientType = clsRegistry.eClientType.Service
      End If

      Select Case intClientType
        Case 0  ' Failed to load
          MessageBox.Show("Sync client type not configured correctly!", SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Case clsRegistry.eClientType.File  ' File based sync - we lock the URL parameter
          txtServiceURL.Enabled = False
      End Select

      'Check if a location for specs has been set. If not, default location is set here
      If txtSpecLocation.Text.Length = 0 Then
        Dim strLocation As String

        strLocation = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData
        ' Truncate at the last slash in the string
        strLocation = strLocation.Substring(0, InStrRev(strLocation, "\"))
        strLocation &= "Specs"

        If My.Computer.FileSystem.DirectoryExists(strLocation) = False Then
          My.Computer.FileSystem.CreateDirectory(strLocation)
        End If
        txtSpecLocation.Text = strLocation
        ' Saved explicitly because the TextChanged handler ignores changes made before load
        ' completes.
        _syncConfig.SaveConfigSetting(txtSpecLocation.Tag, txtSpecLocation.Text)
      End If

    Catch ex As Exception
      SyncLog.SaveErrorLogEntry(ex, "frmMain LoadSettings")
    End Try
  End Sub

  ''' <summary>
  ''' To add a new setting, give the control a Tag holding its config key and add it to this Handles
  ''' list. cboSpecStorage and chkStartup have their own handlers.
  ''' </summary>
  Private Sub SaveSettings(ByVal sender As Object, ByVal e As EventArgs) Handles cboCheckInterval.SelectedIndexChanged, _
                                                                                cboCheckUnit.SelectedIndexChanged, _
                                                                                cboFullCheckInterval.SelectedIndexChanged, _
                                                                                cboFullCheckUnit.SelectedIndexChanged, _
                                                                                txtServiceURL.TextChanged, _
                                                                                txtPostSyncCommand.TextChanged, _
                                                                                txtSpecLocation.TextChanged, _
                                                                                chkPerformanceMon.CheckedChanged, _
                                                                                chkSyncOnStartup.CheckedChanged, _
                                                                                chkSyncAutoContinue.CheckedChanged
    'This single event handler handles all control changes that can change settings and saves any changes to the registry
    Try
      ' Without this guard, filling the controls during load would overwrite every stored setting
      ' with whatever the control held at that moment.
      If _blnAppLoaded = False Then       ' This is set to True when the app is fully loaded and the application main form is visible
        Exit Sub
      End If
      If TypeOf sender Is ComboBox Then
        Dim cboItem As ComboBox = sender
        ' The stored value is the position in the list, not the item text. Reordering the
        ' Items.Add calls in LoadSettings changes what every saved value means.
        _syncConfig.SaveConfigSetting(cboItem.Tag, cboItem.SelectedIndex)
      ElseIf TypeOf sender Is TextBox Then
        Dim txtItem As TextBox = sender
        _syncConfig.SaveConfigSetting(txtItem.Tag, txtItem.Text)

      ElseIf TypeOf sender Is CheckBox Then
        Dim chkItem As CheckBox = sender
        ' Convert.ToInt16 stores True as 1 and False as 0.
        _syncConfig.SaveConfigSetting(chkItem.Tag, Convert.ToInt16(chkItem.Checked))
      End If

      'We are setting/unsetting performance counters
      Dim clsState As New clsPerformanceMonitorState
      ' This runs after every setting change, not only chkPerformanceMon, and always after the
      ' value above has been saved.
      clsState.SetState(clsState.IsEnabled)

    Catch ex As Exception
      SyncLog.SaveErrorLogEntry(ex, "frmMain SaveSettings", eErrorLevel.Error, "")
    End Try
  End Sub
  Private Sub GetServiceStatus()
    '    Fetches and reports on the current service status
    Try
      'Get last sync
      Dim LastSync As Object = _syncConfig.GetConfigSetting("Sync_LastSync", SystemGlobals.myReg)
      Dim nextSync As clsSecureSyncClient

      ' The full last-sync time is shown only when a light last-sync time exists.
      If LastSync = Nothing Then
        txtLastSync.Text = "Not checked"
      Else
        Me.txtLastSync.Text = Format(CDate(LastSync), LocalizationFunctions.ShortDateFormat & " " & LocalizationFunctions.ShortTimeFormat)
        LastSync = _syncConfig.GetConfigSetting("Sync_Full_LastSync", SystemGlobals.myReg)
        If Not (LastSync = Nothing) Then
          Me.txtLastSync.Text &= String.Format(" (Full: {0})", Format(CDate(LastSync), LocalizationFunctions.DateTimeFormat))
        End If

      End If

      ' Get next sync
      nextSync = New clsSecureSyncClient

      ' GetNextSyncDate(False) gives the light sync date and GetNextSyncDate(True) gives the full
      ' sync date.
      txtNextSync.Text = String.Format("{0} (Full: {1})", Format(nextSync.GetNextSyncDate(False), LocalizationFunctions.DateTimeFormat), Format(nextSync.GetNextSyncDate(True), LocalizationFunctions.DateTimeFormat))

    Catch ex As Exception
      SyncLog.SaveErrorLogEntry(ex, "GetServiceStatus GetLastSync", eErrorLevel.Warning, "")
    End Try
  End Sub
  Private Sub chkStartup_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStartup.CheckedChanged
    '    Sets the startup state based on the applicable flag
    Try
      If chkStartup.Checked Then
        ' The path is quoted so that folders containing spaces still start, and /hide is passed to
        ' the startup command.
        Dim strStartupCommand As String = """" & My.Application.Info.DirectoryPath & "\Lanvalor.Sync.Config.exe"" /hide"
        SystemGlobals.myReg.SetWinStartup("LanvalorSyncConfig", True, False, strStartupCommand)
      Else
        SystemGlobals.myReg.SetWinStartup("LanvalorSyncConfig", False, False, "")
      End If
    Catch ex As Exception
      SyncLog.SaveErrorLogEntry(ex, "frmMain chkStartup_CheckedChanged")
    End Try
  End Sub
  ''' <summary>
  ''' The designer sets the interval to 5000 ms, so status refreshes every 5 seconds.
  ''' </summary>
  Private Sub timerStatus_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timerStatus.Tick
    GetServiceStatus()
  End Sub

  Private Function GetUserNameAndPasswordFromUI() As Tuple(Of String, String)
    Using frmSyncLogin As New frmLoginDetail
      frmSyncLogin.ShowDialog(Me)
      Return New Tuple(Of String, String)(frmSyncLogin.UserName, frmSyncLogin.Password)
    End Using
  End Function

  ''' <summary>
  ''' Both the light and full buttons share this handler. SyncClient is WithEvents, so assigning a
  ''' new instance moves the SyncProgress binding to it.
  ''' </summary>
  Private Sub btnSyncLight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSyncLight.Click, btnSyncFull.Click
    'Runs a manual trigger of sync
    SyncClient = New clsSyncClient
    SyncClient.SyncMode = If(sender Is btnSyncFull, Global.Lanvalor.Sync.Common.LanvalorWcfService.eSyncMode.FullSync, Global.Lanvalor.Sync.Common.LanvalorWcfService.eSyncMode.LightSync)

    Try
      ' We do a light-weight key exchange sequence with the server 

      'Does our sync user has a stored Remote user id and password
      'if not we need to ask for a username and password so we can authenticate and be able to start syncing
      If Not SystemGlobals.IsNull(_syncConfig.GetConfigSetting("Sync_ServiceUrl")) AndAlso Not _syncConfig.IsSyncAuthenticated Then
        Dim userNameAndPassword As Tuple(Of String, String) = GetUserNameAndPasswordFromUI()
        If Not _syncConfig.SyncKeyExchangeAuthenticate(userNameAndPassword.Item1, userNameAndPassword.Item2) Then
          SystemGlobals.CustomMessageBox("Unable to authenticate user for first sync", SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
          Exit Sub
        End If
        SystemGlobals.CustomMessageBox("User was successfully authenticated ", SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)

      End If

      ' A Sync_Progress of 0 or more together with a service name means a background sync is
      ' running. In that case no manual sync is started.
      If _syncConfig.GetConfigSetting("Sync_Progress") >= 0 And Not SystemGlobals.IsNull(_syncConfig.GetConfigSetting("Sync_ServiceName")) Then
        ' Background sync in progress
        SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_BackgroundSyncInProgress"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Exit Sub
      End If

      ' The ping uses the text box contents, which TextChanged has already saved as
      ' Sync_ServiceURL.
      If SyncClient.PingServer(txtServiceURL.Text) Then
        SyncClient.DatabaseConnection = SystemGlobals.myDb.cnn
        tbcConfig.SelectedTab = tabLog      ' Display the sync log
        Me.Refresh()
        If SyncClient.Sync() Then
          If SyncClient.SyncWarnings.ToString.Length = 0 Then
            If SyncClient.SyncDownloadsRemainingText.Length > 0 Then
              ' The value is a number of seconds, not a flag. It is 20 when Sync_AutoContinue is
              ' 1, and 0 otherwise, meaning no auto continue.
              Dim intAutoContinueSeconds As Integer = If(SystemGlobals.IsNull(_syncConfig.GetConfigSetting("Sync_AutoContinue")), 0, If(_syncConfig.GetConfigSetting("Sync_AutoContinue") = 1, 20, 0))
              ' There are more records to download
              If SystemGlobals.CustomMessageBox(If(intAutoContinueSeconds > 0, SyncClient.SyncDownloadsRemainingText.ToString & vbCrLf & " Auto continue in " & intAutoContinueSeconds & " seconds", SyncClient.SyncDownloadsRemainingText.ToString), SystemGlobals.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Information, Windows.Forms.MessageBoxDefaultButton.Button1, 0, intAutoContinueSeconds) = Windows.Forms.DialogResult.Yes Then
                ' Each Yes nests another full call with a fresh SyncClient. One stack frame is
                ' added per remaining batch until the user answers No or no downloads remain.
                btnSyncLight_Click(sender, e)     ' The temporary solution as we allow the user to interact with the UI while syncing we cannot guarantee that the sync client will still be valid at this junction
              Else    ' No user has other commitments - Don't cancel this!
                Exit Sub
              End If
            Else
              ' Sync completed without any errors or warnings
              MessageBox.Show("Sync Complete!", SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
          Else
            ' Sync completed - but there where some errors or a warnning
            Dim strWarning As String = String.Format("Sync Complete but some errors occurred:{0}{1}{0} Please check sync log for more details.", _
                                                     Environment.NewLine, SyncClient.SyncWarnings.ToString)
            MessageBox.Show(strWarning, SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
          End If
        Else
          MessageBox.Show("Sync Failed! See event log for more details", SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
      Else
        MessageBox.Show("Failed to connect to sync service!", SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
      End If

    Catch ex As Exception
      SyncLog.SaveErrorLogEntry(ex, "btnSyncLight_Click", eErrorLevel.Error, "")
    End Try
  End Sub
  ''' <summary>
  ''' Moving the caret to the end keeps the newest log line in view. pbarSync uses the default 0 to
  ''' 100 range, and a Progress value outside it throws.
  ''' </summary>
  Private Sub SyncClient_SyncProgress() Handles SyncClient.SyncProgress
    'This handler is triggered every time the sync provider notes that more information is available
    'we simply copy the sync log and the progress indicator here - though we could parse the progress indicator to give a more informative message
    txtSyncLog.Text = SyncClient.SyncTextLog.ToString
    txtSyncLog.DeselectAll()
    txtSyncLog.SelectionStart = txtSyncLog.TextLength
    pbarSync.Value = SyncClient.Progress
  End Sub
  Private Sub btnMobileSync_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMobileSync.Click
    ' Runs a manual trigger of sync
    Using specSync As New frmSync
      specSync.ShowDialog()
    End Using

  End Sub

  Private Sub btnRunCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRunCommand.Click
    'Attempt to execute the contents of the post sync command
    If SystemGlobals.ExecuteCommand(txtPostSyncCommand.Text) Then
      MessageBox.Show("Command executed successfully!", SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End If
  End Sub

  Private Sub cboSpecStorage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSpecStorage.SelectedIndexChanged
    Try
      ' Index 0 ("Download attachments") disables deletion and hides the location controls. All
      ' other modes show them.
      btnDeleteAttachments.Enabled = (cboSpecStorage.SelectedIndex > 0)

      lblSpecLocation.Visible = btnDeleteAttachments.Enabled
      txtSpecLocation.Visible = btnDeleteAttachments.Enabled
      btnChangeSpecLocation.Visible = btnDeleteAttachments.Enabled
      btnPackageSpecs.Visible = btnDeleteAttachments.Enabled And SystemGlobals.blnDebug
      ' Visibility is applied during load as well, so the stored mode shapes the UI. Only the save
      ' waits for load to finish.
      If Not _blnAppLoaded Then
        Exit Sub
      End If
      _syncConfig.SaveConfigSetting(cboSpecStorage.Tag, cboSpecStorage.SelectedIndex)
    Catch ex As Exception
      SyncLog.SaveErrorLogEntry(ex, "frmMain cboSpecStorage_SelectedIndexChanged")
    End Try
  End Sub

  Private Sub btnDeleteAttachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteAttachments.Click
    Try
      SystemGlobals.Hourglass(True)

      ' If the Database connection is not open then open it!
      If SystemGlobals.myDb.cnn.State = ConnectionState.Closed Then SystemGlobals.myDb.OpenConnection(True)

      ' Run the Delete attachment stored procedure that will delete all older than 24 hour attachments and mark as archived those reports that are older than 24 hours
      Dim myCmd As New SqlClient.SqlCommand
      With myCmd
        .Connection = SystemGlobals.myDb.cnn
        .CommandType = CommandType.StoredProcedure
        .CommandText = "SYNC_ArchiveAttachments"
        ' 300 seconds is ten times the SqlCommand default of 30.
        .CommandTimeout = 300   'This is just a bit of processing - trust us - it will time out at the default value
        .ExecuteNonQuery()
      End With
      MessageBox.Show("Attachments cleared!", SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
    Catch ex As Exception
      SyncLog.SaveErrorLogEntry(ex, "frmMain btnDeleteAttachments_Click")
    Finally
      ' This runs in Finally so the wait cursor is cleared even when the procedure fails.
      SystemGlobals.Hourglass(False)
    End Try
  End Sub

  Private Sub btnChangeSpecLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeSpecLocation.Click
    Try
      ' The warning appears at most once, on the first .pdf found (case-insensitive). Existing
      ' files are never moved.
      If Not SystemGlobals.IsNull(txtSpecLocation.Text) AndAlso My.Computer.FileSystem.DirectoryExists(txtSpecLocation.Text) Then
        'Check if there are specs offline
        For Each strFilename As String In My.Computer.FileSystem.GetFiles(txtSpecLocation.Text)
          If strFilename.ToLower.EndsWith(".pdf") Then
            If MessageBox.Show("There are already pdf files in the original location! Changing the location will not move the existing files. These will need to be re-imported.  Are you sure you want to continue?", SystemGlobals.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.Yes Then
              Exit Sub
            End If
            Exit For
          End If
        Next
      End If

      Dim fbdLocation As New FolderBrowserDialog
      With fbdLocation
        .Description = "Select location for offline specs..."
        .SelectedPath = txtSpecLocation.Text
        If .ShowDialog = Windows.Forms.DialogResult.OK Then
          ' Changing Text raises SaveSettings, which persists the new location. The box is
          ' read-only, so this is the only edit path after load.
          txtSpecLocation.Text = .SelectedPath
        End If
      End With
    Catch ex As Exception
      SyncLog.SaveErrorLogEntry(ex, "frmMain btnChangeSpecLocation_Click")
    End Try
  End Sub

  Private Sub btnPackageSpecs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPackageSpecs.Click
    Using frmSpecDownload As New frmDownloadSpecs
      frmSpecDownload.ShowDialog()
    End Using
  End Sub

  Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnrefresh.Click
    GetLog()
  End Sub

  Private Sub GetLog()
    ' Only entries from the last 7 days are fetched.
    Dim oTable As DataTable = SyncGlobals.SyncLog.GetLog(DateAdd(DateInterval.Day, -7, Now))

    WinGridSettings.FillGridFromTable(gridLog, oTable)
    For Each oCol As UltraGridColumn In gridLog.DisplayLayout.Bands(0).Columns
      Select Case oCol.Key
        Case "Logged"
          oCol.Format = LocalizationFunctions.DateTimeFormat
      End Select
    Next
    gridLog.DisplayLayout.PerformAutoResizeColumns(False, PerformAutoSizeType.VisibleRows)
  End Sub
#End Region

  Private Sub tbcConfig_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbcConfig.SelectedIndexChanged
    'This handler is triggered every time a tab is selected
    'We fetch data as needed
    Dim strTabName As String = tbcConfig.SelectedTab.Name

    ' Matching is on the tab page Name, so renaming a tab in the designer stops this fetch without
    ' any error.
    Select Case strTabName
      Case "tabLog"
        GetLog()      'Fetch data from db
    End Select
  End Sub

  Private Sub btnMobileUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMobileUpdate.Click
    Try
      SyncClient = New clsSyncClient
      Dim strNewAppVersion As String = String.Empty

      If SyncClient.DownloadAndUpdateMobile(strNewAppVersion) Then
        SyncGlobals.SyncLog.SaveLogEntry("I", String.Format("Application successfully updated to version: {0}", strNewAppVersion))
      Else
        ' A failed update is both logged as "E" and shown to the user. Success is only logged.
        SyncGlobals.SyncLog.SaveLogEntry("E", "Application update failed!")
        SystemGlobals.CustomMessageBox("Application update failed!", SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      End If
    Catch ex As Exception
      SyncLog.SaveErrorLogEntry(ex, "frmMain btnMobileUpdate_Click")
    End Try
  End Sub
End Class

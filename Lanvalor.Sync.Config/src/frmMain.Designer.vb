<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
 Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
    Me.tbcConfig = New System.Windows.Forms.TabControl
    Me.tabStatus = New System.Windows.Forms.TabPage
    Me.btnMobileUpdate = New System.Windows.Forms.Button
    Me.btnSyncFull = New System.Windows.Forms.Button
    Me.txtNextSync = New System.Windows.Forms.TextBox
    Me.lblNextSync = New System.Windows.Forms.Label
    Me.txtLastSync = New System.Windows.Forms.TextBox
    Me.lblLastSync = New System.Windows.Forms.Label
    Me.btnEventViewer = New System.Windows.Forms.Button
    Me.btnSyncLight = New System.Windows.Forms.Button
    Me.tabSettings = New System.Windows.Forms.TabPage
    Me.chkSyncOnStartup = New System.Windows.Forms.CheckBox
    Me.chkPerformanceMon = New System.Windows.Forms.CheckBox
    Me.btnMobileSync = New System.Windows.Forms.Button
    Me.txtServiceURL = New System.Windows.Forms.TextBox
    Me.lblServiceURL = New System.Windows.Forms.Label
    Me.lblFullCheckInterval = New System.Windows.Forms.Label
    Me.cboFullCheckInterval = New System.Windows.Forms.ComboBox
    Me.cboFullCheckUnit = New System.Windows.Forms.ComboBox
    Me.chkStartup = New System.Windows.Forms.CheckBox
    Me.lblCheckInterval = New System.Windows.Forms.Label
    Me.cboCheckInterval = New System.Windows.Forms.ComboBox
    Me.cboCheckUnit = New System.Windows.Forms.ComboBox
    Me.tabAdvanced = New System.Windows.Forms.TabPage
    Me.btnPackageSpecs = New System.Windows.Forms.Button
    Me.btnChangeSpecLocation = New System.Windows.Forms.Button
    Me.txtSpecLocation = New System.Windows.Forms.TextBox
    Me.lblSpecLocation = New System.Windows.Forms.Label
    Me.btnDeleteAttachments = New System.Windows.Forms.Button
    Me.cboSpecStorage = New System.Windows.Forms.ComboBox
    Me.btnRunCommand = New System.Windows.Forms.Button
    Me.txtPostSyncCommand = New System.Windows.Forms.TextBox
    Me.lblPostSyncCommand = New System.Windows.Forms.Label
    Me.lblSpecStorage = New System.Windows.Forms.Label
    Me.tabLog = New System.Windows.Forms.TabPage
    Me.pbarSync = New System.Windows.Forms.ProgressBar
    Me.txtSyncLog = New System.Windows.Forms.TextBox
    Me.tabLogs = New System.Windows.Forms.TabPage
    Me.btnrefresh = New System.Windows.Forms.Button
    Me.gridLog = New Infragistics.Win.UltraWinGrid.UltraGrid
    Me.menuTray = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.mnuRestore = New System.Windows.Forms.ToolStripMenuItem
    Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
    Me.nIconTray = New System.Windows.Forms.NotifyIcon(Me.components)
    Me.timerStatus = New System.Windows.Forms.Timer(Me.components)
    Me.chkSyncAutoContinue = New System.Windows.Forms.CheckBox
    Me.tbcConfig.SuspendLayout()
    Me.tabStatus.SuspendLayout()
    Me.tabSettings.SuspendLayout()
    Me.tabAdvanced.SuspendLayout()
    Me.tabLog.SuspendLayout()
    Me.tabLogs.SuspendLayout()
    CType(Me.gridLog, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.menuTray.SuspendLayout()
    Me.SuspendLayout()
    '
    'tbcConfig
    '
    Me.tbcConfig.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.tbcConfig.Controls.Add(Me.tabStatus)
    Me.tbcConfig.Controls.Add(Me.tabSettings)
    Me.tbcConfig.Controls.Add(Me.tabAdvanced)
    Me.tbcConfig.Controls.Add(Me.tabLog)
    Me.tbcConfig.Controls.Add(Me.tabLogs)
    Me.tbcConfig.Location = New System.Drawing.Point(3, 2)
    Me.tbcConfig.Name = "tbcConfig"
    Me.tbcConfig.SelectedIndex = 0
    Me.tbcConfig.Size = New System.Drawing.Size(735, 342)
    Me.tbcConfig.TabIndex = 1
    '
    'tabStatus
    '
    Me.tabStatus.Controls.Add(Me.btnMobileUpdate)
    Me.tabStatus.Controls.Add(Me.btnSyncFull)
    Me.tabStatus.Controls.Add(Me.txtNextSync)
    Me.tabStatus.Controls.Add(Me.lblNextSync)
    Me.tabStatus.Controls.Add(Me.txtLastSync)
    Me.tabStatus.Controls.Add(Me.lblLastSync)
    Me.tabStatus.Controls.Add(Me.btnEventViewer)
    Me.tabStatus.Controls.Add(Me.btnSyncLight)
    Me.tabStatus.Location = New System.Drawing.Point(4, 22)
    Me.tabStatus.Name = "tabStatus"
    Me.tabStatus.Padding = New System.Windows.Forms.Padding(3)
    Me.tabStatus.Size = New System.Drawing.Size(727, 316)
    Me.tabStatus.TabIndex = 0
    Me.tabStatus.Text = "Status"
    Me.tabStatus.UseVisualStyleBackColor = True
    '
    'btnMobileUpdate
    '
    Me.btnMobileUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnMobileUpdate.Location = New System.Drawing.Point(596, 241)
    Me.btnMobileUpdate.Name = "btnMobileUpdate"
    Me.btnMobileUpdate.Size = New System.Drawing.Size(125, 36)
    Me.btnMobileUpdate.TabIndex = 32
    Me.btnMobileUpdate.Text = "Update Lanvalor QC Mobile"
    Me.btnMobileUpdate.UseVisualStyleBackColor = True
    '
    'btnSyncFull
    '
    Me.btnSyncFull.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnSyncFull.Location = New System.Drawing.Point(140, 283)
    Me.btnSyncFull.Name = "btnSyncFull"
    Me.btnSyncFull.Size = New System.Drawing.Size(131, 27)
    Me.btnSyncFull.TabIndex = 31
    Me.btnSyncFull.Text = "Run Full Sync Now"
    Me.btnSyncFull.UseVisualStyleBackColor = True
    '
    'txtNextSync
    '
    Me.txtNextSync.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtNextSync.Location = New System.Drawing.Point(105, 38)
    Me.txtNextSync.Name = "txtNextSync"
    Me.txtNextSync.ReadOnly = True
    Me.txtNextSync.Size = New System.Drawing.Size(616, 21)
    Me.txtNextSync.TabIndex = 30
    Me.txtNextSync.Tag = ""
    '
    'lblNextSync
    '
    Me.lblNextSync.AutoSize = True
    Me.lblNextSync.Location = New System.Drawing.Point(8, 41)
    Me.lblNextSync.Name = "lblNextSync"
    Me.lblNextSync.Size = New System.Drawing.Size(92, 13)
    Me.lblNextSync.TabIndex = 29
    Me.lblNextSync.Text = "Next Sync Due"
    '
    'txtLastSync
    '
    Me.txtLastSync.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtLastSync.Location = New System.Drawing.Point(105, 11)
    Me.txtLastSync.Name = "txtLastSync"
    Me.txtLastSync.ReadOnly = True
    Me.txtLastSync.Size = New System.Drawing.Size(616, 21)
    Me.txtLastSync.TabIndex = 28
    Me.txtLastSync.Tag = ""
    '
    'lblLastSync
    '
    Me.lblLastSync.AutoSize = True
    Me.lblLastSync.Location = New System.Drawing.Point(37, 14)
    Me.lblLastSync.Name = "lblLastSync"
    Me.lblLastSync.Size = New System.Drawing.Size(62, 13)
    Me.lblLastSync.TabIndex = 27
    Me.lblLastSync.Text = "Last Sync"
    '
    'btnEventViewer
    '
    Me.btnEventViewer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnEventViewer.Location = New System.Drawing.Point(596, 283)
    Me.btnEventViewer.Name = "btnEventViewer"
    Me.btnEventViewer.Size = New System.Drawing.Size(125, 27)
    Me.btnEventViewer.TabIndex = 20
    Me.btnEventViewer.Text = "Open Event Viewer"
    Me.btnEventViewer.UseVisualStyleBackColor = True
    '
    'btnSyncLight
    '
    Me.btnSyncLight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnSyncLight.Location = New System.Drawing.Point(3, 283)
    Me.btnSyncLight.Name = "btnSyncLight"
    Me.btnSyncLight.Size = New System.Drawing.Size(131, 27)
    Me.btnSyncLight.TabIndex = 19
    Me.btnSyncLight.Text = "Run Light Sync Now"
    Me.btnSyncLight.UseVisualStyleBackColor = True
    '
    'tabSettings
    '
    Me.tabSettings.Controls.Add(Me.chkSyncOnStartup)
    Me.tabSettings.Controls.Add(Me.chkPerformanceMon)
    Me.tabSettings.Controls.Add(Me.chkSyncAutoContinue)
    Me.tabSettings.Controls.Add(Me.btnMobileSync)
    Me.tabSettings.Controls.Add(Me.txtServiceURL)
    Me.tabSettings.Controls.Add(Me.lblServiceURL)
    Me.tabSettings.Controls.Add(Me.lblFullCheckInterval)
    Me.tabSettings.Controls.Add(Me.cboFullCheckInterval)
    Me.tabSettings.Controls.Add(Me.cboFullCheckUnit)
    Me.tabSettings.Controls.Add(Me.chkStartup)
    Me.tabSettings.Controls.Add(Me.lblCheckInterval)
    Me.tabSettings.Controls.Add(Me.cboCheckInterval)
    Me.tabSettings.Controls.Add(Me.cboCheckUnit)
    Me.tabSettings.Location = New System.Drawing.Point(4, 22)
    Me.tabSettings.Name = "tabSettings"
    Me.tabSettings.Padding = New System.Windows.Forms.Padding(3)
    Me.tabSettings.Size = New System.Drawing.Size(727, 316)
    Me.tabSettings.TabIndex = 1
    Me.tabSettings.Text = "Service settings"
    Me.tabSettings.UseVisualStyleBackColor = True
    '
    'chkSyncOnStartup
    '
    Me.chkSyncOnStartup.AutoSize = True
    Me.chkSyncOnStartup.Location = New System.Drawing.Point(102, 154)
    Me.chkSyncOnStartup.Name = "chkSyncOnStartup"
    Me.chkSyncOnStartup.Size = New System.Drawing.Size(156, 17)
    Me.chkSyncOnStartup.TabIndex = 36
    Me.chkSyncOnStartup.Tag = "Sync_OnStartup"
    Me.chkSyncOnStartup.Text = "Sync on Mobile startup"
    Me.chkSyncOnStartup.UseVisualStyleBackColor = True
    '
    'chkPerformanceMon
    '
    Me.chkPerformanceMon.AutoSize = True
    Me.chkPerformanceMon.Location = New System.Drawing.Point(102, 133)
    Me.chkPerformanceMon.Name = "chkPerformanceMon"
    Me.chkPerformanceMon.Size = New System.Drawing.Size(187, 17)
    Me.chkPerformanceMon.TabIndex = 35
    Me.chkPerformanceMon.Tag = "PerformanceMonitor"
    Me.chkPerformanceMon.Text = "Enable Performance Monitor"
    Me.chkPerformanceMon.UseVisualStyleBackColor = True
    '
    'btnMobileSync
    '
    Me.btnMobileSync.Location = New System.Drawing.Point(296, 176)
    Me.btnMobileSync.Name = "btnMobileSync"
    Me.btnMobileSync.Size = New System.Drawing.Size(131, 27)
    Me.btnMobileSync.TabIndex = 33
    Me.btnMobileSync.Text = "Run Mobile Sync"
    Me.btnMobileSync.UseVisualStyleBackColor = True
    Me.btnMobileSync.Visible = False
    '
    'txtServiceURL
    '
    Me.txtServiceURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtServiceURL.Location = New System.Drawing.Point(102, 6)
    Me.txtServiceURL.Name = "txtServiceURL"
    Me.txtServiceURL.Size = New System.Drawing.Size(616, 21)
    Me.txtServiceURL.TabIndex = 32
    Me.txtServiceURL.Tag = "Sync_ServiceURL"
    '
    'lblServiceURL
    '
    Me.lblServiceURL.AutoSize = True
    Me.lblServiceURL.Location = New System.Drawing.Point(17, 9)
    Me.lblServiceURL.Name = "lblServiceURL"
    Me.lblServiceURL.Size = New System.Drawing.Size(76, 13)
    Me.lblServiceURL.TabIndex = 31
    Me.lblServiceURL.Text = "Service URL"
    '
    'lblFullCheckInterval
    '
    Me.lblFullCheckInterval.AutoSize = True
    Me.lblFullCheckInterval.Location = New System.Drawing.Point(37, 63)
    Me.lblFullCheckInterval.Name = "lblFullCheckInterval"
    Me.lblFullCheckInterval.Size = New System.Drawing.Size(117, 13)
    Me.lblFullCheckInterval.TabIndex = 30
    Me.lblFullCheckInterval.Text = "Run full sync every"
    '
    'cboFullCheckInterval
    '
    Me.cboFullCheckInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboFullCheckInterval.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.cboFullCheckInterval.ItemHeight = 13
    Me.cboFullCheckInterval.Location = New System.Drawing.Point(258, 60)
    Me.cboFullCheckInterval.Name = "cboFullCheckInterval"
    Me.cboFullCheckInterval.Size = New System.Drawing.Size(169, 21)
    Me.cboFullCheckInterval.TabIndex = 29
    Me.cboFullCheckInterval.Tag = "Sync_Full_CheckInterval"
    '
    'cboFullCheckUnit
    '
    Me.cboFullCheckUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboFullCheckUnit.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.cboFullCheckUnit.ItemHeight = 13
    Me.cboFullCheckUnit.Location = New System.Drawing.Point(160, 60)
    Me.cboFullCheckUnit.Name = "cboFullCheckUnit"
    Me.cboFullCheckUnit.Size = New System.Drawing.Size(92, 21)
    Me.cboFullCheckUnit.TabIndex = 28
    Me.cboFullCheckUnit.Tag = "Sync_Full_CheckEvery"
    '
    'chkStartup
    '
    Me.chkStartup.AutoSize = True
    Me.chkStartup.Location = New System.Drawing.Point(102, 87)
    Me.chkStartup.Name = "chkStartup"
    Me.chkStartup.Size = New System.Drawing.Size(316, 17)
    Me.chkStartup.TabIndex = 27
    Me.chkStartup.Tag = ""
    Me.chkStartup.Text = "Run application on Windows startup (Current user)"
    Me.chkStartup.UseVisualStyleBackColor = True
    '
    'lblCheckInterval
    '
    Me.lblCheckInterval.AutoSize = True
    Me.lblCheckInterval.Location = New System.Drawing.Point(30, 36)
    Me.lblCheckInterval.Name = "lblCheckInterval"
    Me.lblCheckInterval.Size = New System.Drawing.Size(124, 13)
    Me.lblCheckInterval.TabIndex = 14
    Me.lblCheckInterval.Text = "Run light sync every"
    '
    'cboCheckInterval
    '
    Me.cboCheckInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboCheckInterval.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.cboCheckInterval.ItemHeight = 13
    Me.cboCheckInterval.Location = New System.Drawing.Point(258, 33)
    Me.cboCheckInterval.Name = "cboCheckInterval"
    Me.cboCheckInterval.Size = New System.Drawing.Size(169, 21)
    Me.cboCheckInterval.TabIndex = 13
    Me.cboCheckInterval.Tag = "Sync_CheckInterval"
    '
    'cboCheckUnit
    '
    Me.cboCheckUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboCheckUnit.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.cboCheckUnit.ItemHeight = 13
    Me.cboCheckUnit.Location = New System.Drawing.Point(160, 33)
    Me.cboCheckUnit.Name = "cboCheckUnit"
    Me.cboCheckUnit.Size = New System.Drawing.Size(92, 21)
    Me.cboCheckUnit.TabIndex = 12
    Me.cboCheckUnit.Tag = "Sync_CheckEvery"
    '
    'tabAdvanced
    '
    Me.tabAdvanced.Controls.Add(Me.btnPackageSpecs)
    Me.tabAdvanced.Controls.Add(Me.btnChangeSpecLocation)
    Me.tabAdvanced.Controls.Add(Me.txtSpecLocation)
    Me.tabAdvanced.Controls.Add(Me.lblSpecLocation)
    Me.tabAdvanced.Controls.Add(Me.btnDeleteAttachments)
    Me.tabAdvanced.Controls.Add(Me.cboSpecStorage)
    Me.tabAdvanced.Controls.Add(Me.btnRunCommand)
    Me.tabAdvanced.Controls.Add(Me.txtPostSyncCommand)
    Me.tabAdvanced.Controls.Add(Me.lblPostSyncCommand)
    Me.tabAdvanced.Controls.Add(Me.lblSpecStorage)
    Me.tabAdvanced.Location = New System.Drawing.Point(4, 22)
    Me.tabAdvanced.Name = "tabAdvanced"
    Me.tabAdvanced.Padding = New System.Windows.Forms.Padding(3)
    Me.tabAdvanced.Size = New System.Drawing.Size(727, 316)
    Me.tabAdvanced.TabIndex = 3
    Me.tabAdvanced.Text = "Advanced"
    Me.tabAdvanced.UseVisualStyleBackColor = True
    '
    'btnPackageSpecs
    '
    Me.btnPackageSpecs.Location = New System.Drawing.Point(7, 36)
    Me.btnPackageSpecs.Name = "btnPackageSpecs"
    Me.btnPackageSpecs.Size = New System.Drawing.Size(197, 27)
    Me.btnPackageSpecs.TabIndex = 46
    Me.btnPackageSpecs.Text = "Package Offline Specs"
    Me.btnPackageSpecs.UseVisualStyleBackColor = True
    Me.btnPackageSpecs.Visible = False
    '
    'btnChangeSpecLocation
    '
    Me.btnChangeSpecLocation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnChangeSpecLocation.Location = New System.Drawing.Point(692, 84)
    Me.btnChangeSpecLocation.Name = "btnChangeSpecLocation"
    Me.btnChangeSpecLocation.Size = New System.Drawing.Size(30, 21)
    Me.btnChangeSpecLocation.TabIndex = 45
    Me.btnChangeSpecLocation.Text = "..."
    Me.btnChangeSpecLocation.UseVisualStyleBackColor = True
    Me.btnChangeSpecLocation.Visible = False
    '
    'txtSpecLocation
    '
    Me.txtSpecLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtSpecLocation.Location = New System.Drawing.Point(6, 84)
    Me.txtSpecLocation.Name = "txtSpecLocation"
    Me.txtSpecLocation.ReadOnly = True
    Me.txtSpecLocation.Size = New System.Drawing.Size(680, 21)
    Me.txtSpecLocation.TabIndex = 44
    Me.txtSpecLocation.Tag = "Sync_SpecLocation"
    Me.txtSpecLocation.Visible = False
    '
    'lblSpecLocation
    '
    Me.lblSpecLocation.AutoSize = True
    Me.lblSpecLocation.Location = New System.Drawing.Point(4, 65)
    Me.lblSpecLocation.Name = "lblSpecLocation"
    Me.lblSpecLocation.Size = New System.Drawing.Size(130, 13)
    Me.lblSpecLocation.TabIndex = 43
    Me.lblSpecLocation.Text = "Specification Location"
    Me.lblSpecLocation.Visible = False
    '
    'btnDeleteAttachments
    '
    Me.btnDeleteAttachments.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnDeleteAttachments.Enabled = False
    Me.btnDeleteAttachments.Location = New System.Drawing.Point(550, 36)
    Me.btnDeleteAttachments.Name = "btnDeleteAttachments"
    Me.btnDeleteAttachments.Size = New System.Drawing.Size(171, 27)
    Me.btnDeleteAttachments.TabIndex = 42
    Me.btnDeleteAttachments.Text = "Delete Offline Attachments"
    Me.btnDeleteAttachments.UseVisualStyleBackColor = True
    '
    'cboSpecStorage
    '
    Me.cboSpecStorage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cboSpecStorage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboSpecStorage.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.cboSpecStorage.ItemHeight = 13
    Me.cboSpecStorage.Location = New System.Drawing.Point(137, 9)
    Me.cboSpecStorage.Name = "cboSpecStorage"
    Me.cboSpecStorage.Size = New System.Drawing.Size(584, 21)
    Me.cboSpecStorage.TabIndex = 41
    Me.cboSpecStorage.Tag = "Sync_SpecStorage"
    '
    'btnRunCommand
    '
    Me.btnRunCommand.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnRunCommand.Location = New System.Drawing.Point(673, 147)
    Me.btnRunCommand.Name = "btnRunCommand"
    Me.btnRunCommand.Size = New System.Drawing.Size(48, 25)
    Me.btnRunCommand.TabIndex = 40
    Me.btnRunCommand.Text = "Run"
    Me.btnRunCommand.UseVisualStyleBackColor = True
    '
    'txtPostSyncCommand
    '
    Me.txtPostSyncCommand.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtPostSyncCommand.Location = New System.Drawing.Point(6, 124)
    Me.txtPostSyncCommand.Name = "txtPostSyncCommand"
    Me.txtPostSyncCommand.Size = New System.Drawing.Size(715, 21)
    Me.txtPostSyncCommand.TabIndex = 39
    Me.txtPostSyncCommand.Tag = "Sync_PostCommand"
    '
    'lblPostSyncCommand
    '
    Me.lblPostSyncCommand.AutoSize = True
    Me.lblPostSyncCommand.Location = New System.Drawing.Point(3, 108)
    Me.lblPostSyncCommand.Name = "lblPostSyncCommand"
    Me.lblPostSyncCommand.Size = New System.Drawing.Size(122, 13)
    Me.lblPostSyncCommand.TabIndex = 38
    Me.lblPostSyncCommand.Text = "Post-sync command"
    '
    'lblSpecStorage
    '
    Me.lblSpecStorage.AutoSize = True
    Me.lblSpecStorage.Location = New System.Drawing.Point(3, 12)
    Me.lblSpecStorage.Name = "lblSpecStorage"
    Me.lblSpecStorage.Size = New System.Drawing.Size(128, 13)
    Me.lblSpecStorage.TabIndex = 33
    Me.lblSpecStorage.Text = "Specification Storage"
    '
    'tabLog
    '
    Me.tabLog.Controls.Add(Me.pbarSync)
    Me.tabLog.Controls.Add(Me.txtSyncLog)
    Me.tabLog.Location = New System.Drawing.Point(4, 22)
    Me.tabLog.Name = "tabLog"
    Me.tabLog.Padding = New System.Windows.Forms.Padding(3)
    Me.tabLog.Size = New System.Drawing.Size(727, 316)
    Me.tabLog.TabIndex = 2
    Me.tabLog.Text = "Sync log"
    Me.tabLog.UseVisualStyleBackColor = True
    '
    'pbarSync
    '
    Me.pbarSync.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.pbarSync.Location = New System.Drawing.Point(6, 287)
    Me.pbarSync.Name = "pbarSync"
    Me.pbarSync.Size = New System.Drawing.Size(715, 23)
    Me.pbarSync.TabIndex = 1
    '
    'txtSyncLog
    '
    Me.txtSyncLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtSyncLog.BackColor = System.Drawing.SystemColors.Info
    Me.txtSyncLog.Location = New System.Drawing.Point(6, 6)
    Me.txtSyncLog.Multiline = True
    Me.txtSyncLog.Name = "txtSyncLog"
    Me.txtSyncLog.ReadOnly = True
    Me.txtSyncLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
    Me.txtSyncLog.Size = New System.Drawing.Size(715, 279)
    Me.txtSyncLog.TabIndex = 0
    '
    'tabLogs
    '
    Me.tabLogs.Controls.Add(Me.btnrefresh)
    Me.tabLogs.Controls.Add(Me.gridLog)
    Me.tabLogs.Location = New System.Drawing.Point(4, 22)
    Me.tabLogs.Name = "tabLogs"
    Me.tabLogs.Size = New System.Drawing.Size(727, 316)
    Me.tabLogs.TabIndex = 4
    Me.tabLogs.Text = "Logs"
    Me.tabLogs.UseVisualStyleBackColor = True
    '
    'btnrefresh
    '
    Me.btnrefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnrefresh.Location = New System.Drawing.Point(609, 286)
    Me.btnrefresh.Name = "btnrefresh"
    Me.btnrefresh.Size = New System.Drawing.Size(115, 26)
    Me.btnrefresh.TabIndex = 79
    Me.btnrefresh.Text = "Refresh"
    Me.btnrefresh.UseVisualStyleBackColor = True
    '
    'gridLog
    '
    Me.gridLog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Appearance1.BackColor = System.Drawing.SystemColors.Window
    Appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption
    Me.gridLog.DisplayLayout.Appearance = Appearance1
    Me.gridLog.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
    Me.gridLog.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
    Appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder
    Appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark
    Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
    Appearance2.BorderColor = System.Drawing.SystemColors.Window
    Me.gridLog.DisplayLayout.GroupByBox.Appearance = Appearance2
    Appearance3.ForeColor = System.Drawing.SystemColors.GrayText
    Me.gridLog.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance3
    Me.gridLog.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
    Appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight
    Appearance4.BackColor2 = System.Drawing.SystemColors.Control
    Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
    Appearance4.ForeColor = System.Drawing.SystemColors.GrayText
    Me.gridLog.DisplayLayout.GroupByBox.PromptAppearance = Appearance4
    Me.gridLog.DisplayLayout.MaxColScrollRegions = 1
    Me.gridLog.DisplayLayout.MaxRowScrollRegions = 1
    Appearance5.BackColor = System.Drawing.SystemColors.Window
    Appearance5.ForeColor = System.Drawing.SystemColors.ControlText
    Me.gridLog.DisplayLayout.Override.ActiveCellAppearance = Appearance5
    Appearance6.BackColor = System.Drawing.SystemColors.Highlight
    Appearance6.ForeColor = System.Drawing.SystemColors.HighlightText
    Me.gridLog.DisplayLayout.Override.ActiveRowAppearance = Appearance6
    Me.gridLog.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
    Me.gridLog.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
    Appearance7.BackColor = System.Drawing.SystemColors.Window
    Me.gridLog.DisplayLayout.Override.CardAreaAppearance = Appearance7
    Appearance8.BorderColor = System.Drawing.Color.Silver
    Appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
    Me.gridLog.DisplayLayout.Override.CellAppearance = Appearance8
    Me.gridLog.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
    Me.gridLog.DisplayLayout.Override.CellPadding = 0
    Appearance9.BackColor = System.Drawing.SystemColors.Control
    Appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark
    Appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
    Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
    Appearance9.BorderColor = System.Drawing.SystemColors.Window
    Me.gridLog.DisplayLayout.Override.GroupByRowAppearance = Appearance9
    Appearance10.TextHAlignAsString = "Left"
    Me.gridLog.DisplayLayout.Override.HeaderAppearance = Appearance10
    Me.gridLog.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
    Me.gridLog.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
    Appearance11.BackColor = System.Drawing.SystemColors.Window
    Appearance11.BorderColor = System.Drawing.Color.Silver
    Me.gridLog.DisplayLayout.Override.RowAppearance = Appearance11
    Me.gridLog.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
    Appearance12.BackColor = System.Drawing.SystemColors.ControlLight
    Me.gridLog.DisplayLayout.Override.TemplateAddRowAppearance = Appearance12
    Me.gridLog.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
    Me.gridLog.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
    Me.gridLog.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
    Me.gridLog.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.gridLog.Location = New System.Drawing.Point(5, 3)
    Me.gridLog.Name = "gridLog"
    Me.gridLog.Size = New System.Drawing.Size(719, 277)
    Me.gridLog.TabIndex = 78
    Me.gridLog.Text = "Reports"
    '
    'menuTray
    '
    Me.menuTray.ImageScalingSize = New System.Drawing.Size(20, 20)
    Me.menuTray.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRestore, Me.mnuExit})
    Me.menuTray.Name = "menuTray"
    Me.menuTray.Size = New System.Drawing.Size(120, 48)
    '
    'mnuRestore
    '
    Me.mnuRestore.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
    Me.mnuRestore.Name = "mnuRestore"
    Me.mnuRestore.Size = New System.Drawing.Size(119, 22)
    Me.mnuRestore.Text = "Restore"
    '
    'mnuExit
    '
    Me.mnuExit.Name = "mnuExit"
    Me.mnuExit.Size = New System.Drawing.Size(119, 22)
    Me.mnuExit.Text = "Exit"
    '
    'nIconTray
    '
    Me.nIconTray.ContextMenuStrip = Me.menuTray
    Me.nIconTray.Text = "Lanvalor Sync"
    Me.nIconTray.Visible = True
    '
    'timerStatus
    '
    Me.timerStatus.Interval = 5000
    '
    'chkSyncAutoContinue
    '
    Me.chkSyncAutoContinue.AutoSize = True
    Me.chkSyncAutoContinue.Location = New System.Drawing.Point(102, 110)
    Me.chkSyncAutoContinue.Name = "chkSyncAutoContinue"
    Me.chkSyncAutoContinue.Size = New System.Drawing.Size(107, 17)
    Me.chkSyncAutoContinue.TabIndex = 34
    Me.chkSyncAutoContinue.Tag = "Sync_AutoContinue"
    Me.chkSyncAutoContinue.Text = "Auto Continue"
    Me.chkSyncAutoContinue.UseVisualStyleBackColor = True
    '
    'frmMain
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(743, 348)
    Me.Controls.Add(Me.tbcConfig)
    Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.Name = "frmMain"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Sync config"
    Me.tbcConfig.ResumeLayout(False)
    Me.tabStatus.ResumeLayout(False)
    Me.tabStatus.PerformLayout()
    Me.tabSettings.ResumeLayout(False)
    Me.tabSettings.PerformLayout()
    Me.tabAdvanced.ResumeLayout(False)
    Me.tabAdvanced.PerformLayout()
    Me.tabLog.ResumeLayout(False)
    Me.tabLog.PerformLayout()
    Me.tabLogs.ResumeLayout(False)
    CType(Me.gridLog, System.ComponentModel.ISupportInitialize).EndInit()
    Me.menuTray.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents tbcConfig As System.Windows.Forms.TabControl
  Friend WithEvents tabStatus As System.Windows.Forms.TabPage
  Friend WithEvents txtNextSync As System.Windows.Forms.TextBox
  Friend WithEvents lblNextSync As System.Windows.Forms.Label
  Friend WithEvents txtLastSync As System.Windows.Forms.TextBox
  Friend WithEvents lblLastSync As System.Windows.Forms.Label
  Friend WithEvents btnEventViewer As System.Windows.Forms.Button
  Friend WithEvents btnSyncLight As System.Windows.Forms.Button
  Friend WithEvents tabSettings As System.Windows.Forms.TabPage
  Friend WithEvents chkStartup As System.Windows.Forms.CheckBox
  Friend WithEvents lblCheckInterval As System.Windows.Forms.Label
  Friend WithEvents cboCheckInterval As System.Windows.Forms.ComboBox
  Friend WithEvents cboCheckUnit As System.Windows.Forms.ComboBox
  Friend WithEvents menuTray As System.Windows.Forms.ContextMenuStrip
  Friend WithEvents mnuRestore As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents nIconTray As System.Windows.Forms.NotifyIcon
  Friend WithEvents timerStatus As System.Windows.Forms.Timer
  Friend WithEvents lblFullCheckInterval As System.Windows.Forms.Label
  Friend WithEvents cboFullCheckInterval As System.Windows.Forms.ComboBox
  Friend WithEvents cboFullCheckUnit As System.Windows.Forms.ComboBox
  Friend WithEvents btnSyncFull As System.Windows.Forms.Button
  Friend WithEvents tabLog As System.Windows.Forms.TabPage
  Friend WithEvents pbarSync As System.Windows.Forms.ProgressBar
  Friend WithEvents txtSyncLog As System.Windows.Forms.TextBox
  Friend WithEvents txtServiceURL As System.Windows.Forms.TextBox
  Friend WithEvents lblServiceURL As System.Windows.Forms.Label
  Friend WithEvents btnMobileSync As System.Windows.Forms.Button
  Friend WithEvents tabAdvanced As System.Windows.Forms.TabPage
  Friend WithEvents lblSpecStorage As System.Windows.Forms.Label
  Friend WithEvents txtPostSyncCommand As System.Windows.Forms.TextBox
  Friend WithEvents lblPostSyncCommand As System.Windows.Forms.Label
  Friend WithEvents btnRunCommand As System.Windows.Forms.Button
  Friend WithEvents chkPerformanceMon As System.Windows.Forms.CheckBox
  Friend WithEvents cboSpecStorage As System.Windows.Forms.ComboBox
  Friend WithEvents btnDeleteAttachments As System.Windows.Forms.Button
  Friend WithEvents btnChangeSpecLocation As System.Windows.Forms.Button
  Friend WithEvents txtSpecLocation As System.Windows.Forms.TextBox
  Friend WithEvents lblSpecLocation As System.Windows.Forms.Label
  Friend WithEvents btnPackageSpecs As System.Windows.Forms.Button
  Friend WithEvents tabLogs As System.Windows.Forms.TabPage
  Friend WithEvents gridLog As Infragistics.Win.UltraWinGrid.UltraGrid
  Friend WithEvents btnrefresh As System.Windows.Forms.Button
  Friend WithEvents chkSyncOnStartup As System.Windows.Forms.CheckBox
  Friend WithEvents btnMobileUpdate As System.Windows.Forms.Button
  Friend WithEvents chkSyncAutoContinue As System.Windows.Forms.CheckBox

End Class

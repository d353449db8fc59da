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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ssMain = New System.Windows.Forms.StatusStrip()
        Me.tslUserActions = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlbDebugMode = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlblSep1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlblConnection = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlblSep2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlblVersion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlblSep4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlblLastSync = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tspbSync = New System.Windows.Forms.ToolStripProgressBar()
        Me.tlblSep3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tbtnOptions = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tmnuFontSize = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmnuFontSize_XXL = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmnuFontSize_XL = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmnuFontSize_Large = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmnuFontSize_Medium = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmnuFontSize_Small = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmnuAutoHideToolbar = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmnuSpellChecker = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmnuCommentSection = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmnuPerformanceMonitor = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmnuEnableDiagnostics = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmnuReconnect = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmnuGoOnline = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmnuExportErrorLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmnuAdvancedFindFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmnuViewEULAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbtnUser = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tmnuMachineName = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmnuCulture = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmnuLogOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlblSep5 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.timerStatus = New System.Windows.Forms.Timer(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.ssMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'ssMain
        '
        Me.ssMain.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ssMain.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ssMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslUserActions, Me.tlbDebugMode, Me.tlblSep1, Me.tlblConnection, Me.tlblSep2, Me.tlblVersion, Me.tlblSep4, Me.tlblLastSync, Me.tspbSync, Me.tlblSep3, Me.tbtnOptions, Me.tbtnUser, Me.tlblSep5})
        Me.ssMain.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ssMain.Location = New System.Drawing.Point(0, 469)
        Me.ssMain.Name = "ssMain"
        Me.ssMain.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.ssMain.ShowItemToolTips = True
        Me.ssMain.Size = New System.Drawing.Size(819, 26)
        Me.ssMain.SizingGrip = False
        Me.ssMain.TabIndex = 2
        '
        'tslUserActions
        '
        Me.tslUserActions.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tslUserActions.Image = CType(resources.GetObject("tslUserActions.Image"), System.Drawing.Image)
        Me.tslUserActions.IsLink = True
        Me.tslUserActions.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.tslUserActions.LinkColor = System.Drawing.Color.Red
        Me.tslUserActions.Name = "tslUserActions"
        Me.tslUserActions.Size = New System.Drawing.Size(131, 20)
        Me.tslUserActions.Text = "Actions warning"
        Me.tslUserActions.Visible = False
        '
        'tlbDebugMode
        '
        Me.tlbDebugMode.Name = "tlbDebugMode"
        Me.tlbDebugMode.Size = New System.Drawing.Size(0, 0)
        '
        'tlblSep1
        '
        Me.tlblSep1.Name = "tlblSep1"
        Me.tlblSep1.Size = New System.Drawing.Size(12, 13)
        Me.tlblSep1.Text = "|"
        '
        'tlblConnection
        '
        Me.tlblConnection.Name = "tlblConnection"
        Me.tlblConnection.Size = New System.Drawing.Size(71, 13)
        Me.tlblConnection.Text = "Connection"
        '
        'tlblSep2
        '
        Me.tlblSep2.Name = "tlblSep2"
        Me.tlblSep2.Size = New System.Drawing.Size(12, 13)
        Me.tlblSep2.Text = "|"
        '
        'tlblVersion
        '
        Me.tlblVersion.Name = "tlblVersion"
        Me.tlblVersion.Size = New System.Drawing.Size(49, 13)
        Me.tlblVersion.Text = "Version"
        '
        'tlblSep4
        '
        Me.tlblSep4.Name = "tlblSep4"
        Me.tlblSep4.Size = New System.Drawing.Size(12, 13)
        Me.tlblSep4.Text = "|"
        Me.tlblSep4.Visible = False
        '
        'tlblLastSync
        '
        Me.tlblLastSync.Name = "tlblLastSync"
        Me.tlblLastSync.Size = New System.Drawing.Size(58, 13)
        Me.tlblLastSync.Text = "LastSync"
        Me.tlblLastSync.Visible = False
        '
        'tspbSync
        '
        Me.tspbSync.Name = "tspbSync"
        Me.tspbSync.Size = New System.Drawing.Size(100, 15)
        Me.tspbSync.Visible = False
        '
        'tlblSep3
        '
        Me.tlblSep3.Name = "tlblSep3"
        Me.tlblSep3.Size = New System.Drawing.Size(12, 13)
        Me.tlblSep3.Text = "|"
        '
        'tbtnOptions
        '
        Me.tbtnOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tmnuFontSize, Me.tmnuAutoHideToolbar, Me.tmnuSpellChecker, Me.tmnuCommentSection, Me.tmnuPerformanceMonitor, Me.tmnuEnableDiagnostics, Me.tmnuReconnect, Me.tmnuGoOnline, Me.tmnuExportErrorLog, Me.tmnuAdvancedFindFilter, Me.tmnuViewEULAToolStripMenuItem})
        Me.tbtnOptions.Image = CType(resources.GetObject("tbtnOptions.Image"), System.Drawing.Image)
        Me.tbtnOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnOptions.Name = "tbtnOptions"
        Me.tbtnOptions.Size = New System.Drawing.Size(33, 24)
        '
        'tmnuFontSize
        '
        Me.tmnuFontSize.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tmnuFontSize_XXL, Me.tmnuFontSize_XL, Me.tmnuFontSize_Large, Me.tmnuFontSize_Medium, Me.tmnuFontSize_Small})
        Me.tmnuFontSize.Name = "tmnuFontSize"
        Me.tmnuFontSize.Size = New System.Drawing.Size(270, 26)
        Me.tmnuFontSize.Text = "Font Size"
        '
        'tmnuFontSize_XXL
        '
        Me.tmnuFontSize_XXL.Name = "tmnuFontSize_XXL"
        Me.tmnuFontSize_XXL.Size = New System.Drawing.Size(127, 22)
        Me.tmnuFontSize_XXL.Tag = "20"
        Me.tmnuFontSize_XXL.Text = "XX-Large"
        '
        'tmnuFontSize_XL
        '
        Me.tmnuFontSize_XL.Name = "tmnuFontSize_XL"
        Me.tmnuFontSize_XL.Size = New System.Drawing.Size(127, 22)
        Me.tmnuFontSize_XL.Tag = "16"
        Me.tmnuFontSize_XL.Text = "X-Large"
        '
        'tmnuFontSize_Large
        '
        Me.tmnuFontSize_Large.Name = "tmnuFontSize_Large"
        Me.tmnuFontSize_Large.Size = New System.Drawing.Size(127, 22)
        Me.tmnuFontSize_Large.Tag = "14"
        Me.tmnuFontSize_Large.Text = "Large"
        '
        'tmnuFontSize_Medium
        '
        Me.tmnuFontSize_Medium.Name = "tmnuFontSize_Medium"
        Me.tmnuFontSize_Medium.Size = New System.Drawing.Size(127, 22)
        Me.tmnuFontSize_Medium.Tag = "10"
        Me.tmnuFontSize_Medium.Text = "Medium"
        '
        'tmnuFontSize_Small
        '
        Me.tmnuFontSize_Small.Name = "tmnuFontSize_Small"
        Me.tmnuFontSize_Small.Size = New System.Drawing.Size(127, 22)
        Me.tmnuFontSize_Small.Tag = "9"
        Me.tmnuFontSize_Small.Text = "Small"
        '
        'tmnuAutoHideToolbar
        '
        Me.tmnuAutoHideToolbar.CheckOnClick = True
        Me.tmnuAutoHideToolbar.Name = "tmnuAutoHideToolbar"
        Me.tmnuAutoHideToolbar.Size = New System.Drawing.Size(270, 26)
        Me.tmnuAutoHideToolbar.Text = "Auto-hide toolbar"
        '
        'tmnuSpellChecker
        '
        Me.tmnuSpellChecker.CheckOnClick = True
        Me.tmnuSpellChecker.Name = "tmnuSpellChecker"
        Me.tmnuSpellChecker.Size = New System.Drawing.Size(270, 26)
        Me.tmnuSpellChecker.Text = "Spell check comments"
        '
        'tmnuCommentSection
        '
        Me.tmnuCommentSection.CheckOnClick = True
        Me.tmnuCommentSection.Name = "tmnuCommentSection"
        Me.tmnuCommentSection.Size = New System.Drawing.Size(270, 26)
        Me.tmnuCommentSection.Text = "Show separate comments section"
        '
        'tmnuPerformanceMonitor
        '
        Me.tmnuPerformanceMonitor.CheckOnClick = True
        Me.tmnuPerformanceMonitor.Name = "tmnuPerformanceMonitor"
        Me.tmnuPerformanceMonitor.Size = New System.Drawing.Size(270, 26)
        Me.tmnuPerformanceMonitor.Text = "Enable Performance Monitor"
        Me.tmnuPerformanceMonitor.Visible = False
        '
        'tmnuEnableDiagnostics
        '
        Me.tmnuEnableDiagnostics.CheckOnClick = True
        Me.tmnuEnableDiagnostics.Name = "tmnuEnableDiagnostics"
        Me.tmnuEnableDiagnostics.Size = New System.Drawing.Size(270, 26)
        Me.tmnuEnableDiagnostics.Text = "Enable Diagnostics"
        '
        'tmnuReconnect
        '
        Me.tmnuReconnect.Image = CType(resources.GetObject("tmnuReconnect.Image"), System.Drawing.Image)
        Me.tmnuReconnect.Name = "tmnuReconnect"
        Me.tmnuReconnect.Size = New System.Drawing.Size(270, 26)
        Me.tmnuReconnect.Text = "Re-connect to server"
        Me.tmnuReconnect.Visible = False
        '
        'tmnuGoOnline
        '
        Me.tmnuGoOnline.Name = "tmnuGoOnline"
        Me.tmnuGoOnline.Size = New System.Drawing.Size(270, 26)
        Me.tmnuGoOnline.Text = "Go Online"
        Me.tmnuGoOnline.Visible = False
        '
        'tmnuExportErrorLog
        '
        Me.tmnuExportErrorLog.Name = "tmnuExportErrorLog"
        Me.tmnuExportErrorLog.Size = New System.Drawing.Size(270, 26)
        Me.tmnuExportErrorLog.Text = "View Logs"
        '
        'tmnuAdvancedFindFilter
        '
        Me.tmnuAdvancedFindFilter.CheckOnClick = True
        Me.tmnuAdvancedFindFilter.Name = "tmnuAdvancedFindFilter"
        Me.tmnuAdvancedFindFilter.Size = New System.Drawing.Size(270, 26)
        Me.tmnuAdvancedFindFilter.Text = "Advanced Find Filter"
        '
        'tmnuViewEULAToolStripMenuItem
        '
        Me.tmnuViewEULAToolStripMenuItem.Name = "tmnuViewEULAToolStripMenuItem"
        Me.tmnuViewEULAToolStripMenuItem.Size = New System.Drawing.Size(273, 26)
        Me.tmnuViewEULAToolStripMenuItem.Text = "View End User Licence Agreement"
        '
        'tbtnUser
        '
        Me.tbtnUser.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tmnuMachineName, Me.tmnuCulture, Me.tmnuLogOut})
        Me.tbtnUser.Image = CType(resources.GetObject("tbtnUser.Image"), System.Drawing.Image)
        Me.tbtnUser.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnUser.Name = "tbtnUser"
        Me.tbtnUser.Size = New System.Drawing.Size(66, 24)
        Me.tbtnUser.Text = "User"
        '
        'tmnuMachineName
        '
        Me.tmnuMachineName.Name = "tmnuMachineName"
        Me.tmnuMachineName.Size = New System.Drawing.Size(175, 26)
        Me.tmnuMachineName.Text = "MachineName"
        '
        'tmnuCulture
        '
        Me.tmnuCulture.Name = "tmnuCulture"
        Me.tmnuCulture.Size = New System.Drawing.Size(175, 26)
        Me.tmnuCulture.Text = "Regional settings"
        '
        'tmnuLogOut
        '
        Me.tmnuLogOut.Image = CType(resources.GetObject("tmnuLogOut.Image"), System.Drawing.Image)
        Me.tmnuLogOut.Name = "tmnuLogOut"
        Me.tmnuLogOut.Size = New System.Drawing.Size(175, 26)
        Me.tmnuLogOut.Text = "Log out"
        '
        'tlblSep5
        '
        Me.tlblSep5.Name = "tlblSep5"
        Me.tlblSep5.Size = New System.Drawing.Size(12, 13)
        Me.tlblSep5.Text = "|"
        '
        'tsMain
        '
        Me.tsMain.BackColor = System.Drawing.SystemColors.Window
        Me.tsMain.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsMain.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsMain.ImageScalingSize = New System.Drawing.Size(48, 48)
        Me.tsMain.Location = New System.Drawing.Point(0, 0)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.ShowItemToolTips = False
        Me.tsMain.Size = New System.Drawing.Size(26, 469)
        Me.tsMain.TabIndex = 5
        '
        'timerStatus
        '
        Me.timerStatus.Interval = 5000
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(819, 495)
        Me.Controls.Add(Me.tsMain)
        Me.Controls.Add(Me.ssMain)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Name = "frmMain"
        Me.Text = "Lanvalor QC"
        Me.ssMain.ResumeLayout(False)
        Me.ssMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ssMain As System.Windows.Forms.StatusStrip
    Friend WithEvents tlbDebugMode As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlblSep1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlblConnection As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlblSep2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlblVersion As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlblSep3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnOptions As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tmnuAutoHideToolbar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmnuFontSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmnuFontSize_Large As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmnuFontSize_Medium As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmnuFontSize_Small As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmnuFontSize_XL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmnuFontSize_XXL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlblSep5 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents timerStatus As System.Windows.Forms.Timer
    Friend WithEvents tmnuReconnect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tslUserActions As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tbtnUser As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tmnuLogOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmnuMachineName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmnuSpellChecker As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmnuCommentSection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmnuPerformanceMonitor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmnuCulture As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmnuGoOnline As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmnuEnableDiagnostics As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmnuExportErrorLog As ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents tlblLastSync As ToolStripStatusLabel
    Friend WithEvents tlblSep4 As ToolStripStatusLabel
    Friend WithEvents tspbSync As ToolStripProgressBar
    Friend WithEvents tmnuAdvancedFindFilter As ToolStripMenuItem
    Friend WithEvents tmnuViewEULAToolStripMenuItem As ToolStripMenuItem
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserAdmin
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserAdmin))
        Me.SplitContainer = New System.Windows.Forms.SplitContainer()
        Me.tvPermissions = New System.Windows.Forms.TreeView()
        Me.tvKiosk = New System.Windows.Forms.TreeView()
        Me.lblSelectUser = New System.Windows.Forms.Label()
        Me.grpDetails = New System.Windows.Forms.GroupBox()
        Me.cboUserGroup = New RentaRio.FlatComboBox()
        Me.lblUserGroup = New System.Windows.Forms.Label()
        Me.chkGroup = New System.Windows.Forms.CheckBox()
        Me.lnkWindowsUser = New System.Windows.Forms.LinkLabel()
        Me.txtWindowsUser = New System.Windows.Forms.TextBox()
        Me.cboLocale = New RentaRio.FlatComboBox()
        Me.lblLocale = New System.Windows.Forms.Label()
        Me.txtPIN = New System.Windows.Forms.TextBox()
        Me.lblPIN = New System.Windows.Forms.Label()
        Me.cboUserLevel = New RentaRio.FlatComboBox()
        Me.lblUserLevel = New System.Windows.Forms.Label()
        Me.chkLeft = New System.Windows.Forms.CheckBox()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.txtPosition = New System.Windows.Forms.TextBox()
        Me.lblPosition = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.txtFullName = New System.Windows.Forms.TextBox()
        Me.lblFullName = New System.Windows.Forms.Label()
        Me.grpButtons = New System.Windows.Forms.GroupBox()
        Me.btnSave = New RentaRio.FlatButton()
        Me.btnClose = New RentaRio.FlatButton()
        Me.cboUser = New RentaRio.FlatComboBox()
        Me.tbcUsers = New System.Windows.Forms.TabControl()
        Me.tabSetup = New System.Windows.Forms.TabPage()
        Me.tbcUserAccess = New System.Windows.Forms.TabControl()
        Me.tabPermissions = New System.Windows.Forms.TabPage()
        Me.tabNotifications = New System.Windows.Forms.TabPage()
        Me.tvNotifications = New System.Windows.Forms.TreeView()
        Me.tabLogs = New System.Windows.Forms.TabPage()
        Me.radLogAll = New System.Windows.Forms.RadioButton()
        Me.flexLog = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.radLogRecent = New System.Windows.Forms.RadioButton()
        Me.radLogActive = New System.Windows.Forms.RadioButton()
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SplitContainer.Panel2.SuspendLayout()
        Me.SplitContainer.SuspendLayout()
        Me.grpDetails.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        Me.tbcUsers.SuspendLayout()
        Me.tabSetup.SuspendLayout()
        Me.tbcUserAccess.SuspendLayout()
        Me.tabPermissions.SuspendLayout()
        Me.tabNotifications.SuspendLayout()
        Me.tabLogs.SuspendLayout()
        CType(Me.flexLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer
        '
        resources.ApplyResources(Me.SplitContainer, "SplitContainer")
        Me.SplitContainer.Name = "SplitContainer"
        '
        'SplitContainer.Panel1
        '
        Me.SplitContainer.Panel1.Controls.Add(Me.tvPermissions)
        '
        'SplitContainer.Panel2
        '
        Me.SplitContainer.Panel2.Controls.Add(Me.tvKiosk)
        '
        'tvPermissions
        '
        Me.tvPermissions.CheckBoxes = True
        resources.ApplyResources(Me.tvPermissions, "tvPermissions")
        Me.tvPermissions.Name = "tvPermissions"
        '
        'tvKiosk
        '
        Me.tvKiosk.CheckBoxes = True
        resources.ApplyResources(Me.tvKiosk, "tvKiosk")
        Me.tvKiosk.Name = "tvKiosk"
        '
        'lblSelectUser
        '
        resources.ApplyResources(Me.lblSelectUser, "lblSelectUser")
        Me.lblSelectUser.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblSelectUser.Name = "lblSelectUser"
        '
        'grpDetails
        '
        Me.grpDetails.Controls.Add(Me.cboUserGroup)
        Me.grpDetails.Controls.Add(Me.lblUserGroup)
        Me.grpDetails.Controls.Add(Me.chkGroup)
        Me.grpDetails.Controls.Add(Me.lnkWindowsUser)
        Me.grpDetails.Controls.Add(Me.txtWindowsUser)
        Me.grpDetails.Controls.Add(Me.cboLocale)
        Me.grpDetails.Controls.Add(Me.lblLocale)
        Me.grpDetails.Controls.Add(Me.txtPIN)
        Me.grpDetails.Controls.Add(Me.lblPIN)
        Me.grpDetails.Controls.Add(Me.cboUserLevel)
        Me.grpDetails.Controls.Add(Me.lblUserLevel)
        Me.grpDetails.Controls.Add(Me.chkLeft)
        Me.grpDetails.Controls.Add(Me.txtEmail)
        Me.grpDetails.Controls.Add(Me.lblEmail)
        Me.grpDetails.Controls.Add(Me.txtPosition)
        Me.grpDetails.Controls.Add(Me.lblPosition)
        Me.grpDetails.Controls.Add(Me.txtPassword)
        Me.grpDetails.Controls.Add(Me.lblPassword)
        Me.grpDetails.Controls.Add(Me.txtUserName)
        Me.grpDetails.Controls.Add(Me.lblUserName)
        Me.grpDetails.Controls.Add(Me.txtFullName)
        Me.grpDetails.Controls.Add(Me.lblFullName)
        Me.grpDetails.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpDetails, "grpDetails")
        Me.grpDetails.ForeColor = System.Drawing.Color.MidnightBlue
        Me.grpDetails.Name = "grpDetails"
        Me.grpDetails.TabStop = False
        '
        'cboUserGroup
        '
        Me.cboUserGroup.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboUserGroup.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboUserGroup.ColumnNum = 1
        Me.cboUserGroup.ColumnWidth = "121"
        Me.cboUserGroup.DisplayMember = "Text"
        Me.cboUserGroup.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboUserGroup.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboUserGroup.DropDownForeColor = System.Drawing.Color.Black
        Me.cboUserGroup.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboUserGroup.DropDownWidth = 141
        resources.ApplyResources(Me.cboUserGroup, "cboUserGroup")
        Me.cboUserGroup.GridLineColor = System.Drawing.Color.LightGray
        Me.cboUserGroup.GridLineHorizontal = False
        Me.cboUserGroup.GridLineVertical = False
        Me.cboUserGroup.LimitToList = True
        Me.cboUserGroup.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboUserGroup.ManagingFastMouseMoving = True
        Me.cboUserGroup.ManagingFastMouseMovingInterval = 30
        Me.cboUserGroup.Name = "cboUserGroup"
        Me.cboUserGroup.Tag = "ParentUserID"
        '
        'lblUserGroup
        '
        resources.ApplyResources(Me.lblUserGroup, "lblUserGroup")
        Me.lblUserGroup.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblUserGroup.Name = "lblUserGroup"
        '
        'chkGroup
        '
        resources.ApplyResources(Me.chkGroup, "chkGroup")
        Me.chkGroup.Name = "chkGroup"
        Me.chkGroup.Tag = "IsUserGroup"
        '
        'lnkWindowsUser
        '
        resources.ApplyResources(Me.lnkWindowsUser, "lnkWindowsUser")
        Me.lnkWindowsUser.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkWindowsUser.Name = "lnkWindowsUser"
        Me.lnkWindowsUser.TabStop = True
        '
        'txtWindowsUser
        '
        resources.ApplyResources(Me.txtWindowsUser, "txtWindowsUser")
        Me.txtWindowsUser.Name = "txtWindowsUser"
        Me.txtWindowsUser.Tag = "WindowsUser"
        '
        'cboLocale
        '
        Me.cboLocale.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboLocale.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLocale.ColumnNum = 1
        Me.cboLocale.ColumnWidth = "121"
        Me.cboLocale.DisplayMember = "Text"
        Me.cboLocale.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLocale.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboLocale.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLocale.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboLocale.DropDownWidth = 141
        resources.ApplyResources(Me.cboLocale, "cboLocale")
        Me.cboLocale.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLocale.GridLineHorizontal = False
        Me.cboLocale.GridLineVertical = False
        Me.cboLocale.LimitToList = True
        Me.cboLocale.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboLocale.ManagingFastMouseMoving = True
        Me.cboLocale.ManagingFastMouseMovingInterval = 30
        Me.cboLocale.Name = "cboLocale"
        Me.cboLocale.Tag = "PMLocaleID"
        '
        'lblLocale
        '
        resources.ApplyResources(Me.lblLocale, "lblLocale")
        Me.lblLocale.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblLocale.Name = "lblLocale"
        '
        'txtPIN
        '
        resources.ApplyResources(Me.txtPIN, "txtPIN")
        Me.txtPIN.Name = "txtPIN"
        Me.txtPIN.Tag = "PIN"
        '
        'lblPIN
        '
        resources.ApplyResources(Me.lblPIN, "lblPIN")
        Me.lblPIN.Name = "lblPIN"
        '
        'cboUserLevel
        '
        Me.cboUserLevel.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboUserLevel.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboUserLevel.ColumnNum = 1
        Me.cboUserLevel.ColumnWidth = "121"
        Me.cboUserLevel.DisplayMember = "Text"
        Me.cboUserLevel.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboUserLevel.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboUserLevel.DropDownForeColor = System.Drawing.Color.Black
        Me.cboUserLevel.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboUserLevel.DropDownWidth = 141
        resources.ApplyResources(Me.cboUserLevel, "cboUserLevel")
        Me.cboUserLevel.GridLineColor = System.Drawing.Color.LightGray
        Me.cboUserLevel.GridLineHorizontal = False
        Me.cboUserLevel.GridLineVertical = False
        Me.cboUserLevel.LimitToList = True
        Me.cboUserLevel.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboUserLevel.ManagingFastMouseMoving = True
        Me.cboUserLevel.ManagingFastMouseMovingInterval = 30
        Me.cboUserLevel.Name = "cboUserLevel"
        Me.cboUserLevel.Tag = "UserLevel"
        '
        'lblUserLevel
        '
        resources.ApplyResources(Me.lblUserLevel, "lblUserLevel")
        Me.lblUserLevel.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblUserLevel.Name = "lblUserLevel"
        '
        'chkLeft
        '
        resources.ApplyResources(Me.chkLeft, "chkLeft")
        Me.chkLeft.Name = "chkLeft"
        Me.chkLeft.Tag = "LeftCompany"
        '
        'txtEmail
        '
        resources.ApplyResources(Me.txtEmail, "txtEmail")
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Tag = "EMail"
        '
        'lblEmail
        '
        resources.ApplyResources(Me.lblEmail, "lblEmail")
        Me.lblEmail.Name = "lblEmail"
        '
        'txtPosition
        '
        resources.ApplyResources(Me.txtPosition, "txtPosition")
        Me.txtPosition.Name = "txtPosition"
        Me.txtPosition.Tag = "Position"
        '
        'lblPosition
        '
        resources.ApplyResources(Me.lblPosition, "lblPosition")
        Me.lblPosition.Name = "lblPosition"
        '
        'txtPassword
        '
        resources.ApplyResources(Me.txtPassword, "txtPassword")
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Tag = "Password"
        '
        'lblPassword
        '
        resources.ApplyResources(Me.lblPassword, "lblPassword")
        Me.lblPassword.Name = "lblPassword"
        '
        'txtUserName
        '
        resources.ApplyResources(Me.txtUserName, "txtUserName")
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Tag = "UserName"
        '
        'lblUserName
        '
        resources.ApplyResources(Me.lblUserName, "lblUserName")
        Me.lblUserName.Name = "lblUserName"
        '
        'txtFullName
        '
        resources.ApplyResources(Me.txtFullName, "txtFullName")
        Me.txtFullName.Name = "txtFullName"
        Me.txtFullName.Tag = "FullName"
        '
        'lblFullName
        '
        resources.ApplyResources(Me.lblFullName, "lblFullName")
        Me.lblFullName.Name = "lblFullName"
        '
        'grpButtons
        '
        Me.grpButtons.Controls.Add(Me.btnSave)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpButtons, "grpButtons")
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.TabStop = False
        '
        'btnSave
        '
        Me.btnSave.BorderColor = System.Drawing.SystemColors.Control
        Me.btnSave.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnSave.Name = "btnSave"
        Me.btnSave.TabStop = False
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabStop = False
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboUser
        '
        Me.cboUser.BackColor = System.Drawing.SystemColors.Info
        Me.cboUser.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboUser.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboUser.ColumnNum = 1
        Me.cboUser.ColumnWidth = "121"
        Me.cboUser.DisplayMember = "Text"
        Me.cboUser.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboUser.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboUser.DropDownForeColor = System.Drawing.Color.Black
        Me.cboUser.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboUser.DropDownWidth = 141
        Me.cboUser.GridLineColor = System.Drawing.Color.LightGray
        Me.cboUser.GridLineHorizontal = False
        Me.cboUser.GridLineVertical = False
        Me.cboUser.LimitToList = True
        Me.cboUser.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        resources.ApplyResources(Me.cboUser, "cboUser")
        Me.cboUser.ManagingFastMouseMoving = True
        Me.cboUser.ManagingFastMouseMovingInterval = 30
        Me.cboUser.Name = "cboUser"
        '
        'tbcUsers
        '
        resources.ApplyResources(Me.tbcUsers, "tbcUsers")
        Me.tbcUsers.Controls.Add(Me.tabSetup)
        Me.tbcUsers.Controls.Add(Me.tabLogs)
        Me.tbcUsers.Name = "tbcUsers"
        Me.tbcUsers.SelectedIndex = 0
        '
        'tabSetup
        '
        Me.tabSetup.BackColor = System.Drawing.SystemColors.Control
        Me.tabSetup.Controls.Add(Me.tbcUserAccess)
        Me.tabSetup.Controls.Add(Me.lblSelectUser)
        Me.tabSetup.Controls.Add(Me.grpButtons)
        Me.tabSetup.Controls.Add(Me.cboUser)
        Me.tabSetup.Controls.Add(Me.grpDetails)
        resources.ApplyResources(Me.tabSetup, "tabSetup")
        Me.tabSetup.Name = "tabSetup"
        '
        'tbcUserAccess
        '
        resources.ApplyResources(Me.tbcUserAccess, "tbcUserAccess")
        Me.tbcUserAccess.Controls.Add(Me.tabPermissions)
        Me.tbcUserAccess.Controls.Add(Me.tabNotifications)
        Me.tbcUserAccess.Name = "tbcUserAccess"
        Me.tbcUserAccess.SelectedIndex = 0
        '
        'tabPermissions
        '
        Me.tabPermissions.Controls.Add(Me.SplitContainer)
        resources.ApplyResources(Me.tabPermissions, "tabPermissions")
        Me.tabPermissions.Name = "tabPermissions"
        Me.tabPermissions.UseVisualStyleBackColor = True
        '
        'tabNotifications
        '
        Me.tabNotifications.Controls.Add(Me.tvNotifications)
        resources.ApplyResources(Me.tabNotifications, "tabNotifications")
        Me.tabNotifications.Name = "tabNotifications"
        Me.tabNotifications.UseVisualStyleBackColor = True
        '
        'tvNotifications
        '
        resources.ApplyResources(Me.tvNotifications, "tvNotifications")
        Me.tvNotifications.CheckBoxes = True
        Me.tvNotifications.Name = "tvNotifications"
        Me.tvNotifications.ShowNodeToolTips = True
        Me.tvNotifications.ShowRootLines = False
        '
        'tabLogs
        '
        Me.tabLogs.BackColor = System.Drawing.SystemColors.Control
        Me.tabLogs.Controls.Add(Me.radLogAll)
        Me.tabLogs.Controls.Add(Me.flexLog)
        Me.tabLogs.Controls.Add(Me.radLogRecent)
        Me.tabLogs.Controls.Add(Me.radLogActive)
        resources.ApplyResources(Me.tabLogs, "tabLogs")
        Me.tabLogs.Name = "tabLogs"
        '
        'radLogAll
        '
        resources.ApplyResources(Me.radLogAll, "radLogAll")
        Me.radLogAll.Name = "radLogAll"
        Me.radLogAll.TabStop = True
        Me.radLogAll.UseVisualStyleBackColor = True
        '
        'flexLog
        '
        resources.ApplyResources(Me.flexLog, "flexLog")
        Me.flexLog.Name = "flexLog"
        Me.flexLog.Rows.Count = 0
        Me.flexLog.Rows.DefaultSize = 18
        Me.flexLog.Rows.Fixed = 0
        Me.flexLog.StyleInfo = resources.GetString("flexLog.StyleInfo")
        '
        'radLogRecent
        '
        resources.ApplyResources(Me.radLogRecent, "radLogRecent")
        Me.radLogRecent.Name = "radLogRecent"
        Me.radLogRecent.TabStop = True
        Me.radLogRecent.UseVisualStyleBackColor = True
        '
        'radLogActive
        '
        resources.ApplyResources(Me.radLogActive, "radLogActive")
        Me.radLogActive.Name = "radLogActive"
        Me.radLogActive.TabStop = True
        Me.radLogActive.UseVisualStyleBackColor = True
        '
        'frmUserAdmin
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.tbcUsers)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmUserAdmin"
        Me.ShowInTaskbar = False
        Me.SplitContainer.Panel1.ResumeLayout(False)
        Me.SplitContainer.Panel2.ResumeLayout(False)
        Me.SplitContainer.ResumeLayout(False)
        Me.grpDetails.ResumeLayout(False)
        Me.grpDetails.PerformLayout()
        Me.grpButtons.ResumeLayout(False)
        Me.tbcUsers.ResumeLayout(False)
        Me.tabSetup.ResumeLayout(False)
        Me.tbcUserAccess.ResumeLayout(False)
        Me.tabPermissions.ResumeLayout(False)
        Me.tabNotifications.ResumeLayout(False)
        Me.tabLogs.ResumeLayout(False)
        Me.tabLogs.PerformLayout()
        CType(Me.flexLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents tvKiosk As System.Windows.Forms.TreeView
    Friend WithEvents cboLocale As RentaRio.FlatComboBox
    Friend WithEvents lblLocale As System.Windows.Forms.Label
    Friend WithEvents tbcUsers As System.Windows.Forms.TabControl
    Friend WithEvents tabSetup As System.Windows.Forms.TabPage
    Friend WithEvents tabLogs As System.Windows.Forms.TabPage
    Friend WithEvents radLogRecent As System.Windows.Forms.RadioButton
    Friend WithEvents radLogActive As System.Windows.Forms.RadioButton
    Friend WithEvents flexLog As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tbcUserAccess As System.Windows.Forms.TabControl
    Friend WithEvents tabPermissions As System.Windows.Forms.TabPage
    Friend WithEvents tabNotifications As System.Windows.Forms.TabPage
    Friend WithEvents tvNotifications As System.Windows.Forms.TreeView
    Friend WithEvents txtWindowsUser As System.Windows.Forms.TextBox
    Friend WithEvents lnkWindowsUser As System.Windows.Forms.LinkLabel
    Friend WithEvents chkGroup As System.Windows.Forms.CheckBox
    Friend WithEvents cboUserGroup As RentaRio.FlatComboBox
    Friend WithEvents lblUserGroup As System.Windows.Forms.Label
    Friend WithEvents radLogAll As System.Windows.Forms.RadioButton
    Friend WithEvents lblSelectUser As System.Windows.Forms.Label
    Friend WithEvents grpDetails As System.Windows.Forms.GroupBox
    Friend WithEvents lblFullName As System.Windows.Forms.Label
    Friend WithEvents txtFullName As System.Windows.Forms.TextBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPosition As System.Windows.Forms.TextBox
    Friend WithEvents lblPosition As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents tvPermissions As System.Windows.Forms.TreeView
    Friend WithEvents chkLeft As System.Windows.Forms.CheckBox
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cboUser As RentaRio.FlatComboBox
    Friend WithEvents btnSave As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents cboUserLevel As RentaRio.FlatComboBox
    Friend WithEvents lblUserLevel As System.Windows.Forms.Label
    Friend WithEvents txtPIN As System.Windows.Forms.TextBox
    Friend WithEvents lblPIN As System.Windows.Forms.Label

End Class

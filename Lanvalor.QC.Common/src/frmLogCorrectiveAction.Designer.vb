<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogCorrectiveAction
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogCorrectiveAction))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.tlpCorrectiveAction = New System.Windows.Forms.TableLayoutPanel()
        Me.cboCAType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblCAType = New System.Windows.Forms.Label()
        Me.txtSubTitle = New System.Windows.Forms.TextBox()
        Me.lblSubTitle = New System.Windows.Forms.Label()
        Me.txtActionRequired = New System.Windows.Forms.TextBox()
        Me.lblActionRequired = New System.Windows.Forms.Label()
        Me.txtReason = New System.Windows.Forms.TextBox()
        Me.lblReason = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpReminderDate = New System.Windows.Forms.DateTimePicker()
        Me.lblDeadline = New System.Windows.Forms.Label()
        Me.dtpDeadline = New System.Windows.Forms.DateTimePicker()
        Me.lblPriority = New System.Windows.Forms.Label()
        Me.cboPriority = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblOccurred = New System.Windows.Forms.Label()
        Me.dtpOccurred = New System.Windows.Forms.DateTimePicker()
        Me.cboAssignTo = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cboLocation = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblLocation = New System.Windows.Forms.Label()
        Me.radAssignGroup = New System.Windows.Forms.RadioButton()
        Me.radAssignSupplier = New System.Windows.Forms.RadioButton()
        Me.radAssignUser = New System.Windows.Forms.RadioButton()
        Me.lblNotificationGroup = New System.Windows.Forms.Label()
        Me.tsAdmin = New System.Windows.Forms.ToolStrip()
        Me.tbtnNew = New System.Windows.Forms.ToolStripButton()
        Me.tcboCA = New System.Windows.Forms.ToolStripComboBox()
        Me.tbtnSave = New System.Windows.Forms.ToolStripButton()
        Me.tbtnAttachment = New System.Windows.Forms.ToolStripButton()
        Me.tbtnSaveClose = New System.Windows.Forms.ToolStripButton()
        Me.tbtnReview = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.tbtnClose = New System.Windows.Forms.ToolStripButton()
        Me.tbcCorrectiveAction = New System.Windows.Forms.TabControl()
        Me.tabAction = New System.Windows.Forms.TabPage()
        Me.tabComplete = New System.Windows.Forms.TabPage()
        Me.tlpCompletion = New System.Windows.Forms.TableLayoutPanel()
        Me.cboStatus = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.txtComments = New System.Windows.Forms.TextBox()
        Me.lblComments = New System.Windows.Forms.Label()
        Me.txtActionTaken = New System.Windows.Forms.TextBox()
        Me.lblActionTaken = New System.Windows.Forms.Label()
        Me.tabAuditTrail = New System.Windows.Forms.TabPage()
        Me.gridAuditTrail = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.tlpCorrectiveAction.SuspendLayout()
        CType(Me.cboCAType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboPriority, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAssignTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tsAdmin.SuspendLayout()
        Me.tbcCorrectiveAction.SuspendLayout()
        Me.tabAction.SuspendLayout()
        Me.tabComplete.SuspendLayout()
        Me.tlpCompletion.SuspendLayout()
        CType(Me.cboStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAuditTrail.SuspendLayout()
        CType(Me.gridAuditTrail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tlpCorrectiveAction
        '
        Me.tlpCorrectiveAction.ColumnCount = 4
        Me.tlpCorrectiveAction.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.004!))
        Me.tlpCorrectiveAction.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 26.66533!))
        Me.tlpCorrectiveAction.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 26.66533!))
        Me.tlpCorrectiveAction.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 26.66533!))
        Me.tlpCorrectiveAction.Controls.Add(Me.cboCAType, 1, 2)
        Me.tlpCorrectiveAction.Controls.Add(Me.lblCAType, 0, 2)
        Me.tlpCorrectiveAction.Controls.Add(Me.txtSubTitle, 1, 1)
        Me.tlpCorrectiveAction.Controls.Add(Me.lblSubTitle, 0, 1)
        Me.tlpCorrectiveAction.Controls.Add(Me.txtActionRequired, 1, 4)
        Me.tlpCorrectiveAction.Controls.Add(Me.lblActionRequired, 0, 4)
        Me.tlpCorrectiveAction.Controls.Add(Me.txtReason, 1, 3)
        Me.tlpCorrectiveAction.Controls.Add(Me.lblReason, 0, 3)
        Me.tlpCorrectiveAction.Controls.Add(Me.lblTitle, 0, 0)
        Me.tlpCorrectiveAction.Controls.Add(Me.txtTitle, 1, 0)
        Me.tlpCorrectiveAction.Controls.Add(Me.Label1, 0, 12)
        Me.tlpCorrectiveAction.Controls.Add(Me.dtpReminderDate, 1, 12)
        Me.tlpCorrectiveAction.Controls.Add(Me.lblDeadline, 0, 11)
        Me.tlpCorrectiveAction.Controls.Add(Me.dtpDeadline, 1, 11)
        Me.tlpCorrectiveAction.Controls.Add(Me.lblPriority, 0, 9)
        Me.tlpCorrectiveAction.Controls.Add(Me.cboPriority, 1, 9)
        Me.tlpCorrectiveAction.Controls.Add(Me.lblOccurred, 0, 8)
        Me.tlpCorrectiveAction.Controls.Add(Me.dtpOccurred, 1, 8)
        Me.tlpCorrectiveAction.Controls.Add(Me.cboAssignTo, 1, 7)
        Me.tlpCorrectiveAction.Controls.Add(Me.cboLocation, 1, 5)
        Me.tlpCorrectiveAction.Controls.Add(Me.lblLocation, 0, 5)
        Me.tlpCorrectiveAction.Controls.Add(Me.radAssignGroup, 3, 6)
        Me.tlpCorrectiveAction.Controls.Add(Me.radAssignSupplier, 2, 6)
        Me.tlpCorrectiveAction.Controls.Add(Me.radAssignUser, 1, 6)
        Me.tlpCorrectiveAction.Controls.Add(Me.lblNotificationGroup, 0, 6)
        Me.tlpCorrectiveAction.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpCorrectiveAction.Location = New System.Drawing.Point(3, 3)
        Me.tlpCorrectiveAction.Margin = New System.Windows.Forms.Padding(5)
        Me.tlpCorrectiveAction.Name = "tlpCorrectiveAction"
        Me.tlpCorrectiveAction.RowCount = 13
        Me.tlpCorrectiveAction.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCorrectiveAction.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCorrectiveAction.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCorrectiveAction.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCorrectiveAction.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCorrectiveAction.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCorrectiveAction.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCorrectiveAction.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCorrectiveAction.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCorrectiveAction.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCorrectiveAction.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCorrectiveAction.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCorrectiveAction.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCorrectiveAction.Size = New System.Drawing.Size(843, 495)
        Me.tlpCorrectiveAction.TabIndex = 0
        '
        'cboCAType
        '
        Me.cboCAType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpCorrectiveAction.SetColumnSpan(Me.cboCAType, 3)
        Me.cboCAType.Location = New System.Drawing.Point(171, 77)
        Me.cboCAType.Name = "cboCAType"
        Me.cboCAType.Size = New System.Drawing.Size(669, 33)
        Me.cboCAType.TabIndex = 5
        Me.cboCAType.Tag = "CorrectiveActionTypeID"
        '
        'lblCAType
        '
        Me.lblCAType.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCAType.AutoSize = True
        Me.lblCAType.Location = New System.Drawing.Point(3, 74)
        Me.lblCAType.Name = "lblCAType"
        Me.lblCAType.Size = New System.Drawing.Size(162, 39)
        Me.lblCAType.TabIndex = 4
        Me.lblCAType.Text = "Escalation"
        Me.lblCAType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSubTitle
        '
        Me.txtSubTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpCorrectiveAction.SetColumnSpan(Me.txtSubTitle, 3)
        Me.txtSubTitle.Location = New System.Drawing.Point(171, 40)
        Me.txtSubTitle.Name = "txtSubTitle"
        Me.txtSubTitle.Size = New System.Drawing.Size(669, 31)
        Me.txtSubTitle.TabIndex = 3
        Me.txtSubTitle.Tag = "CASubTitle"
        '
        'lblSubTitle
        '
        Me.lblSubTitle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSubTitle.AutoSize = True
        Me.lblSubTitle.Location = New System.Drawing.Point(3, 37)
        Me.lblSubTitle.Name = "lblSubTitle"
        Me.lblSubTitle.Size = New System.Drawing.Size(162, 37)
        Me.lblSubTitle.TabIndex = 2
        Me.lblSubTitle.Text = "Sub-title"
        Me.lblSubTitle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtActionRequired
        '
        Me.txtActionRequired.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpCorrectiveAction.SetColumnSpan(Me.txtActionRequired, 3)
        Me.txtActionRequired.Location = New System.Drawing.Point(171, 176)
        Me.txtActionRequired.Multiline = True
        Me.txtActionRequired.Name = "txtActionRequired"
        Me.txtActionRequired.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtActionRequired.Size = New System.Drawing.Size(669, 54)
        Me.txtActionRequired.TabIndex = 9
        Me.txtActionRequired.Tag = "CARequired"
        '
        'lblActionRequired
        '
        Me.lblActionRequired.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblActionRequired.AutoSize = True
        Me.lblActionRequired.Location = New System.Drawing.Point(3, 173)
        Me.lblActionRequired.Name = "lblActionRequired"
        Me.lblActionRequired.Size = New System.Drawing.Size(162, 60)
        Me.lblActionRequired.TabIndex = 8
        Me.lblActionRequired.Text = "Action required"
        Me.lblActionRequired.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtReason
        '
        Me.txtReason.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpCorrectiveAction.SetColumnSpan(Me.txtReason, 3)
        Me.txtReason.Location = New System.Drawing.Point(171, 116)
        Me.txtReason.Multiline = True
        Me.txtReason.Name = "txtReason"
        Me.txtReason.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtReason.Size = New System.Drawing.Size(669, 54)
        Me.txtReason.TabIndex = 7
        Me.txtReason.Tag = "CAReason"
        '
        'lblReason
        '
        Me.lblReason.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblReason.AutoSize = True
        Me.lblReason.Location = New System.Drawing.Point(3, 113)
        Me.lblReason.Name = "lblReason"
        Me.lblReason.Size = New System.Drawing.Size(162, 60)
        Me.lblReason.TabIndex = 6
        Me.lblReason.Text = "Reason"
        Me.lblReason.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(3, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(162, 37)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Title"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTitle
        '
        Me.txtTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpCorrectiveAction.SetColumnSpan(Me.txtTitle, 3)
        Me.txtTitle.Location = New System.Drawing.Point(171, 3)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(669, 31)
        Me.txtTitle.TabIndex = 1
        Me.txtTitle.Tag = "CATitle"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(3, 457)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(162, 38)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Reminder"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpReminderDate
        '
        Me.dtpReminderDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpCorrectiveAction.SetColumnSpan(Me.dtpReminderDate, 2)
        Me.dtpReminderDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpReminderDate.Location = New System.Drawing.Point(171, 460)
        Me.dtpReminderDate.Name = "dtpReminderDate"
        Me.dtpReminderDate.ShowCheckBox = True
        Me.dtpReminderDate.Size = New System.Drawing.Size(442, 31)
        Me.dtpReminderDate.TabIndex = 21
        Me.dtpReminderDate.Tag = "ReminderDate"
        '
        'lblDeadline
        '
        Me.lblDeadline.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDeadline.Location = New System.Drawing.Point(3, 420)
        Me.lblDeadline.Name = "lblDeadline"
        Me.lblDeadline.Size = New System.Drawing.Size(162, 37)
        Me.lblDeadline.TabIndex = 14
        Me.lblDeadline.Text = "Deadline"
        Me.lblDeadline.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpDeadline
        '
        Me.dtpDeadline.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpCorrectiveAction.SetColumnSpan(Me.dtpDeadline, 2)
        Me.dtpDeadline.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDeadline.Location = New System.Drawing.Point(171, 423)
        Me.dtpDeadline.Name = "dtpDeadline"
        Me.dtpDeadline.ShowCheckBox = True
        Me.dtpDeadline.Size = New System.Drawing.Size(442, 31)
        Me.dtpDeadline.TabIndex = 15
        Me.dtpDeadline.Tag = "DateDeadline"
        '
        'lblPriority
        '
        Me.lblPriority.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPriority.AutoSize = True
        Me.lblPriority.Location = New System.Drawing.Point(3, 381)
        Me.lblPriority.Name = "lblPriority"
        Me.lblPriority.Size = New System.Drawing.Size(162, 39)
        Me.lblPriority.TabIndex = 12
        Me.lblPriority.Text = "Priority"
        Me.lblPriority.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboPriority
        '
        Me.cboPriority.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpCorrectiveAction.SetColumnSpan(Me.cboPriority, 3)
        Me.cboPriority.Location = New System.Drawing.Point(171, 384)
        Me.cboPriority.Name = "cboPriority"
        Me.cboPriority.Size = New System.Drawing.Size(669, 33)
        Me.cboPriority.TabIndex = 13
        Me.cboPriority.Tag = "PriorityLevelID"
        '
        'lblOccurred
        '
        Me.lblOccurred.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOccurred.Location = New System.Drawing.Point(3, 344)
        Me.lblOccurred.Name = "lblOccurred"
        Me.lblOccurred.Size = New System.Drawing.Size(162, 37)
        Me.lblOccurred.TabIndex = 19
        Me.lblOccurred.Text = "Occurred"
        Me.lblOccurred.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpOccurred
        '
        Me.dtpOccurred.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpCorrectiveAction.SetColumnSpan(Me.dtpOccurred, 2)
        Me.dtpOccurred.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpOccurred.Location = New System.Drawing.Point(171, 347)
        Me.dtpOccurred.Name = "dtpOccurred"
        Me.dtpOccurred.Size = New System.Drawing.Size(442, 31)
        Me.dtpOccurred.TabIndex = 18
        Me.dtpOccurred.Tag = "DateOccurred"
        '
        'cboAssignTo
        '
        Me.cboAssignTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpCorrectiveAction.SetColumnSpan(Me.cboAssignTo, 3)
        Me.cboAssignTo.Location = New System.Drawing.Point(171, 308)
        Me.cboAssignTo.Name = "cboAssignTo"
        Me.cboAssignTo.Size = New System.Drawing.Size(669, 33)
        Me.cboAssignTo.TabIndex = 11
        Me.cboAssignTo.Tag = ""
        '
        'cboLocation
        '
        Me.cboLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpCorrectiveAction.SetColumnSpan(Me.cboLocation, 3)
        Me.cboLocation.Location = New System.Drawing.Point(171, 236)
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(669, 33)
        Me.cboLocation.TabIndex = 10
        Me.cboLocation.Tag = "LocationID"
        '
        'lblLocation
        '
        Me.lblLocation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLocation.Location = New System.Drawing.Point(3, 233)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(162, 39)
        Me.lblLocation.TabIndex = 23
        Me.lblLocation.Text = "Location"
        Me.lblLocation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'radAssignGroup
        '
        Me.radAssignGroup.AutoSize = True
        Me.radAssignGroup.Location = New System.Drawing.Point(619, 275)
        Me.radAssignGroup.Name = "radAssignGroup"
        Me.radAssignGroup.Size = New System.Drawing.Size(87, 27)
        Me.radAssignGroup.TabIndex = 16
        Me.radAssignGroup.TabStop = True
        Me.radAssignGroup.Text = "Group"
        Me.radAssignGroup.UseVisualStyleBackColor = True
        '
        'radAssignSupplier
        '
        Me.radAssignSupplier.AutoSize = True
        Me.radAssignSupplier.Location = New System.Drawing.Point(395, 275)
        Me.radAssignSupplier.Name = "radAssignSupplier"
        Me.radAssignSupplier.Size = New System.Drawing.Size(108, 27)
        Me.radAssignSupplier.TabIndex = 20
        Me.radAssignSupplier.TabStop = True
        Me.radAssignSupplier.Text = "Supplier"
        Me.radAssignSupplier.UseVisualStyleBackColor = True
        '
        'radAssignUser
        '
        Me.radAssignUser.AutoSize = True
        Me.radAssignUser.Location = New System.Drawing.Point(171, 275)
        Me.radAssignUser.Name = "radAssignUser"
        Me.radAssignUser.Size = New System.Drawing.Size(71, 27)
        Me.radAssignUser.TabIndex = 17
        Me.radAssignUser.TabStop = True
        Me.radAssignUser.Text = "User"
        Me.radAssignUser.UseVisualStyleBackColor = True
        '
        'lblNotificationGroup
        '
        Me.lblNotificationGroup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNotificationGroup.AutoSize = True
        Me.lblNotificationGroup.Location = New System.Drawing.Point(3, 272)
        Me.lblNotificationGroup.Name = "lblNotificationGroup"
        Me.tlpCorrectiveAction.SetRowSpan(Me.lblNotificationGroup, 2)
        Me.lblNotificationGroup.Size = New System.Drawing.Size(162, 72)
        Me.lblNotificationGroup.TabIndex = 10
        Me.lblNotificationGroup.Text = "Assign To"
        Me.lblNotificationGroup.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tsAdmin
        '
        Me.tsAdmin.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsAdmin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbtnNew, Me.tcboCA, Me.tbtnSave, Me.tbtnAttachment, Me.tbtnSaveClose, Me.tbtnReview, Me.toolStripSeparator, Me.tbtnClose})
        Me.tsAdmin.Location = New System.Drawing.Point(0, 0)
        Me.tsAdmin.Name = "tsAdmin"
        Me.tsAdmin.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.tsAdmin.ShowItemToolTips = False
        Me.tsAdmin.Size = New System.Drawing.Size(881, 30)
        Me.tsAdmin.TabIndex = 0
        '
        'tbtnNew
        '
        Me.tbtnNew.ForeColor = System.Drawing.Color.Black
        Me.tbtnNew.Image = My.Resources.Icons.top_new
        Me.tbtnNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnNew.Name = "tbtnNew"
        Me.tbtnNew.Size = New System.Drawing.Size(71, 27)
        Me.tbtnNew.Text = "&New"
        Me.tbtnNew.Visible = False
        '
        'tcboCA
        '
        Me.tcboCA.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tcboCA.DropDownWidth = 500
        Me.tcboCA.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.tcboCA.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tcboCA.IntegralHeight = False
        Me.tcboCA.Name = "tcboCA"
        Me.tcboCA.Size = New System.Drawing.Size(300, 30)
        Me.tcboCA.Visible = False
        '
        'tbtnSave
        '
        Me.tbtnSave.ForeColor = System.Drawing.Color.Black
        Me.tbtnSave.Image = CType(resources.GetObject("tbtnSave.Image"), System.Drawing.Image)
        Me.tbtnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnSave.Name = "tbtnSave"
        Me.tbtnSave.Size = New System.Drawing.Size(76, 27)
        Me.tbtnSave.Text = "&Save"
        '
        'tbtnAttachment
        '
        Me.tbtnAttachment.ForeColor = System.Drawing.Color.Black
        Me.tbtnAttachment.Image = CType(resources.GetObject("tbtnAttachment.Image"), System.Drawing.Image)
        Me.tbtnAttachment.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnAttachment.Name = "tbtnAttachment"
        Me.tbtnAttachment.Size = New System.Drawing.Size(148, 27)
        Me.tbtnAttachment.Text = "&Attachments"
        '
        'tbtnSaveClose
        '
        Me.tbtnSaveClose.ForeColor = System.Drawing.Color.Black
        Me.tbtnSaveClose.Image = CType(resources.GetObject("tbtnSaveClose.Image"), System.Drawing.Image)
        Me.tbtnSaveClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnSaveClose.Name = "tbtnSaveClose"
        Me.tbtnSaveClose.Size = New System.Drawing.Size(156, 27)
        Me.tbtnSaveClose.Text = "Sa&ve && Close"
        '
        'tbtnReview
        '
        Me.tbtnReview.ForeColor = System.Drawing.Color.Black
        Me.tbtnReview.Image = CType(resources.GetObject("tbtnReview.Image"), System.Drawing.Image)
        Me.tbtnReview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnReview.Name = "tbtnReview"
        Me.tbtnReview.Size = New System.Drawing.Size(98, 27)
        Me.tbtnReview.Text = "&Review"
        Me.tbtnReview.Visible = False
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 30)
        '
        'tbtnClose
        '
        Me.tbtnClose.ForeColor = System.Drawing.Color.Black
        Me.tbtnClose.Image = My.Resources.Icons.top_close
        Me.tbtnClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnClose.Name = "tbtnClose"
        Me.tbtnClose.Size = New System.Drawing.Size(82, 27)
        Me.tbtnClose.Text = "&Close"
        '
        'tbcCorrectiveAction
        '
        Me.tbcCorrectiveAction.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcCorrectiveAction.Controls.Add(Me.tabAction)
        Me.tbcCorrectiveAction.Controls.Add(Me.tabComplete)
        Me.tbcCorrectiveAction.Controls.Add(Me.tabAuditTrail)
        Me.tbcCorrectiveAction.Location = New System.Drawing.Point(12, 43)
        Me.tbcCorrectiveAction.Name = "tbcCorrectiveAction"
        Me.tbcCorrectiveAction.SelectedIndex = 0
        Me.tbcCorrectiveAction.Size = New System.Drawing.Size(857, 537)
        Me.tbcCorrectiveAction.TabIndex = 0
        '
        'tabAction
        '
        Me.tabAction.Controls.Add(Me.tlpCorrectiveAction)
        Me.tabAction.Location = New System.Drawing.Point(4, 32)
        Me.tabAction.Name = "tabAction"
        Me.tabAction.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAction.Size = New System.Drawing.Size(849, 501)
        Me.tabAction.TabIndex = 0
        Me.tabAction.Text = "Corrective Action {F1}"
        Me.tabAction.UseVisualStyleBackColor = True
        '
        'tabComplete
        '
        Me.tabComplete.Controls.Add(Me.tlpCompletion)
        Me.tabComplete.Location = New System.Drawing.Point(4, 32)
        Me.tabComplete.Name = "tabComplete"
        Me.tabComplete.Padding = New System.Windows.Forms.Padding(3)
        Me.tabComplete.Size = New System.Drawing.Size(849, 501)
        Me.tabComplete.TabIndex = 1
        Me.tabComplete.Text = "Complete {F2}"
        Me.tabComplete.UseVisualStyleBackColor = True
        '
        'tlpCompletion
        '
        Me.tlpCompletion.ColumnCount = 3
        Me.tlpCompletion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpCompletion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCompletion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.tlpCompletion.Controls.Add(Me.cboStatus, 1, 0)
        Me.tlpCompletion.Controls.Add(Me.lblStatus, 0, 0)
        Me.tlpCompletion.Controls.Add(Me.txtComments, 1, 2)
        Me.tlpCompletion.Controls.Add(Me.lblComments, 0, 2)
        Me.tlpCompletion.Controls.Add(Me.txtActionTaken, 1, 1)
        Me.tlpCompletion.Controls.Add(Me.lblActionTaken, 0, 1)
        Me.tlpCompletion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpCompletion.Location = New System.Drawing.Point(3, 3)
        Me.tlpCompletion.Margin = New System.Windows.Forms.Padding(5)
        Me.tlpCompletion.Name = "tlpCompletion"
        Me.tlpCompletion.RowCount = 4
        Me.tlpCompletion.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCompletion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCompletion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCompletion.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCompletion.Size = New System.Drawing.Size(843, 495)
        Me.tlpCompletion.TabIndex = 0
        '
        'cboStatus
        '
        Me.cboStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpCompletion.SetColumnSpan(Me.cboStatus, 2)
        Me.cboStatus.Location = New System.Drawing.Point(171, 3)
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(669, 33)
        Me.cboStatus.TabIndex = 1
        Me.cboStatus.Tag = "CAStatusID"
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(3, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(162, 39)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = "Status"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtComments
        '
        Me.txtComments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpCompletion.SetColumnSpan(Me.txtComments, 2)
        Me.txtComments.Location = New System.Drawing.Point(171, 270)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComments.Size = New System.Drawing.Size(669, 222)
        Me.txtComments.TabIndex = 5
        Me.txtComments.Tag = "Comments"
        '
        'lblComments
        '
        Me.lblComments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblComments.AutoSize = True
        Me.lblComments.Location = New System.Drawing.Point(3, 267)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.Size = New System.Drawing.Size(162, 228)
        Me.lblComments.TabIndex = 4
        Me.lblComments.Text = "Comments"
        Me.lblComments.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtActionTaken
        '
        Me.txtActionTaken.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpCompletion.SetColumnSpan(Me.txtActionTaken, 2)
        Me.txtActionTaken.Location = New System.Drawing.Point(171, 42)
        Me.txtActionTaken.Multiline = True
        Me.txtActionTaken.Name = "txtActionTaken"
        Me.txtActionTaken.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtActionTaken.Size = New System.Drawing.Size(669, 222)
        Me.txtActionTaken.TabIndex = 3
        Me.txtActionTaken.Tag = "ActionTaken"
        '
        'lblActionTaken
        '
        Me.lblActionTaken.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblActionTaken.AutoSize = True
        Me.lblActionTaken.Location = New System.Drawing.Point(3, 39)
        Me.lblActionTaken.Name = "lblActionTaken"
        Me.lblActionTaken.Size = New System.Drawing.Size(162, 228)
        Me.lblActionTaken.TabIndex = 2
        Me.lblActionTaken.Text = "Action taken"
        Me.lblActionTaken.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tabAuditTrail
        '
        Me.tabAuditTrail.Controls.Add(Me.gridAuditTrail)
        Me.tabAuditTrail.Location = New System.Drawing.Point(4, 32)
        Me.tabAuditTrail.Name = "tabAuditTrail"
        Me.tabAuditTrail.Size = New System.Drawing.Size(849, 501)
        Me.tabAuditTrail.TabIndex = 0
        Me.tabAuditTrail.Text = "Audit Trail {F3}"
        Me.tabAuditTrail.UseVisualStyleBackColor = True
        '
        'gridAuditTrail
        '
        Me.gridAuditTrail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance1.BackColor = System.Drawing.SystemColors.Window
        Appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridAuditTrail.DisplayLayout.Appearance = Appearance1
        Me.gridAuditTrail.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridAuditTrail.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance2.BorderColor = System.Drawing.SystemColors.Window
        Me.gridAuditTrail.DisplayLayout.GroupByBox.Appearance = Appearance2
        Appearance3.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridAuditTrail.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance3
        Me.gridAuditTrail.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance4.BackColor2 = System.Drawing.SystemColors.Control
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance4.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridAuditTrail.DisplayLayout.GroupByBox.PromptAppearance = Appearance4
        Me.gridAuditTrail.DisplayLayout.MaxColScrollRegions = 1
        Me.gridAuditTrail.DisplayLayout.MaxRowScrollRegions = 1
        Appearance5.BackColor = System.Drawing.SystemColors.Window
        Appearance5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridAuditTrail.DisplayLayout.Override.ActiveCellAppearance = Appearance5
        Appearance6.BackColor = System.Drawing.SystemColors.Highlight
        Appearance6.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridAuditTrail.DisplayLayout.Override.ActiveRowAppearance = Appearance6
        Me.gridAuditTrail.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridAuditTrail.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance7.BackColor = System.Drawing.SystemColors.Window
        Me.gridAuditTrail.DisplayLayout.Override.CardAreaAppearance = Appearance7
        Appearance8.BorderColor = System.Drawing.Color.Silver
        Appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridAuditTrail.DisplayLayout.Override.CellAppearance = Appearance8
        Me.gridAuditTrail.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridAuditTrail.DisplayLayout.Override.CellPadding = 0
        Appearance9.BackColor = System.Drawing.SystemColors.Control
        Appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance9.BorderColor = System.Drawing.SystemColors.Window
        Me.gridAuditTrail.DisplayLayout.Override.GroupByRowAppearance = Appearance9
        Appearance10.TextHAlignAsString = "Left"
        Me.gridAuditTrail.DisplayLayout.Override.HeaderAppearance = Appearance10
        Me.gridAuditTrail.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.gridAuditTrail.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance11.BackColor = System.Drawing.SystemColors.Window
        Appearance11.BorderColor = System.Drawing.Color.Silver
        Me.gridAuditTrail.DisplayLayout.Override.RowAppearance = Appearance11
        Me.gridAuditTrail.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance12.BackColor = System.Drawing.SystemColors.ControlLight
        Me.gridAuditTrail.DisplayLayout.Override.TemplateAddRowAppearance = Appearance12
        Me.gridAuditTrail.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridAuditTrail.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridAuditTrail.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridAuditTrail.Location = New System.Drawing.Point(0, 0)
        Me.gridAuditTrail.Name = "gridAuditTrail"
        Me.gridAuditTrail.Size = New System.Drawing.Size(849, 477)
        Me.gridAuditTrail.TabIndex = 0
        Me.gridAuditTrail.Text = "UltraGrid1"
        '
        'frmLogCorrectiveAction
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 23.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(881, 583)
        Me.Controls.Add(Me.tbcCorrectiveAction)
        Me.Controls.Add(Me.tsAdmin)
        Me.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(897, 622)
        Me.Name = "frmLogCorrectiveAction"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Log Corrective Action"
        Me.tlpCorrectiveAction.ResumeLayout(False)
        Me.tlpCorrectiveAction.PerformLayout()
        CType(Me.cboCAType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboPriority, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAssignTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboLocation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tsAdmin.ResumeLayout(False)
        Me.tsAdmin.PerformLayout()
        Me.tbcCorrectiveAction.ResumeLayout(False)
        Me.tabAction.ResumeLayout(False)
        Me.tabComplete.ResumeLayout(False)
        Me.tlpCompletion.ResumeLayout(False)
        Me.tlpCompletion.PerformLayout()
        CType(Me.cboStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAuditTrail.ResumeLayout(False)
        CType(Me.gridAuditTrail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tlpCorrectiveAction As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tsAdmin As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Public WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblActionRequired As System.Windows.Forms.Label
    Public WithEvents txtReason As System.Windows.Forms.TextBox
    Friend WithEvents lblReason As System.Windows.Forms.Label
    Public WithEvents txtActionRequired As System.Windows.Forms.TextBox
    Friend WithEvents lblNotificationGroup As System.Windows.Forms.Label
    Friend WithEvents cboAssignTo As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cboPriority As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblPriority As System.Windows.Forms.Label
    Friend WithEvents tbcCorrectiveAction As System.Windows.Forms.TabControl
    Friend WithEvents tabAction As System.Windows.Forms.TabPage
    Friend WithEvents tabComplete As System.Windows.Forms.TabPage
    Friend WithEvents lblDeadline As System.Windows.Forms.Label
    Friend WithEvents dtpDeadline As System.Windows.Forms.DateTimePicker
    Friend WithEvents tlpCompletion As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cboStatus As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Public WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents lblComments As System.Windows.Forms.Label
    Public WithEvents txtActionTaken As System.Windows.Forms.TextBox
    Friend WithEvents lblActionTaken As System.Windows.Forms.Label
    Public WithEvents txtSubTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblSubTitle As System.Windows.Forms.Label
    Friend WithEvents cboCAType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblCAType As System.Windows.Forms.Label
    Friend WithEvents radAssignGroup As System.Windows.Forms.RadioButton
    Friend WithEvents radAssignUser As System.Windows.Forms.RadioButton
    Friend WithEvents tbtnAttachment As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnSaveClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents tcboCA As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents lblOccurred As System.Windows.Forms.Label
    Friend WithEvents dtpOccurred As System.Windows.Forms.DateTimePicker
    Friend WithEvents radAssignSupplier As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtpReminderDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents tbtnReview As System.Windows.Forms.ToolStripButton
    Friend WithEvents tabAuditTrail As System.Windows.Forms.TabPage
    Friend WithEvents gridAuditTrail As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents cboLocation As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblLocation As System.Windows.Forms.Label
End Class

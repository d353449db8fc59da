<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogTask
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogTask))
        Me.tsAdmin = New System.Windows.Forms.ToolStrip()
        Me.tbtnSave = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.tbtnClose = New System.Windows.Forms.ToolStripButton()
        Me.tlpTask = New System.Windows.Forms.TableLayoutPanel()
        Me.lblComments = New System.Windows.Forms.Label()
        Me.txtComments = New System.Windows.Forms.TextBox()
        Me.lblStart = New System.Windows.Forms.Label()
        Me.dtpStart = New System.Windows.Forms.DateTimePicker()
        Me.cboStatus = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblNotificationGroup = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.cboAssignTo = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.dtpDeadline = New System.Windows.Forms.DateTimePicker()
        Me.lblDeadline = New System.Windows.Forms.Label()
        Me.tsAdmin.SuspendLayout()
        Me.tlpTask.SuspendLayout()
        CType(Me.cboStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAssignTo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsAdmin
        '
        Me.tsAdmin.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsAdmin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbtnSave, Me.toolStripSeparator, Me.tbtnClose})
        Me.tsAdmin.Location = New System.Drawing.Point(0, 0)
        Me.tsAdmin.Name = "tsAdmin"
        Me.tsAdmin.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.tsAdmin.ShowItemToolTips = False
        Me.tsAdmin.Size = New System.Drawing.Size(640, 30)
        Me.tsAdmin.TabIndex = 1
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
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 30)
        '
        'tbtnClose
        '
        Me.tbtnClose.ForeColor = System.Drawing.Color.Black
        Me.tbtnClose.Image = CType(My.Resources.Icons.top_close, System.Drawing.Image)
        Me.tbtnClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnClose.Name = "tbtnClose"
        Me.tbtnClose.Size = New System.Drawing.Size(82, 27)
        Me.tbtnClose.Text = "&Close"
        '
        'tlpTask
        '
        Me.tlpTask.ColumnCount = 3
        Me.tlpTask.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpTask.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpTask.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.tlpTask.Controls.Add(Me.lblComments, 0, 6)
        Me.tlpTask.Controls.Add(Me.txtComments, 1, 6)
        Me.tlpTask.Controls.Add(Me.lblStart, 0, 3)
        Me.tlpTask.Controls.Add(Me.dtpStart, 1, 3)
        Me.tlpTask.Controls.Add(Me.cboStatus, 1, 5)
        Me.tlpTask.Controls.Add(Me.lblStatus, 0, 5)
        Me.tlpTask.Controls.Add(Me.lblNotificationGroup, 0, 2)
        Me.tlpTask.Controls.Add(Me.txtDescription, 1, 1)
        Me.tlpTask.Controls.Add(Me.lblDescription, 0, 1)
        Me.tlpTask.Controls.Add(Me.lblTitle, 0, 0)
        Me.tlpTask.Controls.Add(Me.txtTitle, 1, 0)
        Me.tlpTask.Controls.Add(Me.cboAssignTo, 1, 2)
        Me.tlpTask.Controls.Add(Me.dtpDeadline, 1, 4)
        Me.tlpTask.Controls.Add(Me.lblDeadline, 0, 4)
        Me.tlpTask.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpTask.Location = New System.Drawing.Point(0, 30)
        Me.tlpTask.Margin = New System.Windows.Forms.Padding(5)
        Me.tlpTask.Name = "tlpTask"
        Me.tlpTask.RowCount = 7
        Me.tlpTask.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpTask.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpTask.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpTask.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpTask.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpTask.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpTask.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpTask.Size = New System.Drawing.Size(640, 523)
        Me.tlpTask.TabIndex = 2
        '
        'lblComments
        '
        Me.lblComments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblComments.AutoSize = True
        Me.lblComments.Location = New System.Drawing.Point(3, 356)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.Size = New System.Drawing.Size(122, 167)
        Me.lblComments.TabIndex = 19
        Me.lblComments.Text = "Comments"
        Me.lblComments.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtComments
        '
        Me.txtComments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpTask.SetColumnSpan(Me.txtComments, 2)
        Me.txtComments.Location = New System.Drawing.Point(131, 359)
        Me.txtComments.MinimumSize = New System.Drawing.Size(4, 30)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComments.Size = New System.Drawing.Size(506, 161)
        Me.txtComments.TabIndex = 18
        Me.txtComments.Tag = "Comments"
        '
        'lblStart
        '
        Me.lblStart.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStart.AutoSize = True
        Me.lblStart.Location = New System.Drawing.Point(3, 243)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(122, 37)
        Me.lblStart.TabIndex = 17
        Me.lblStart.Text = "Start"
        Me.lblStart.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpStart
        '
        Me.dtpStart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStart.Location = New System.Drawing.Point(131, 246)
        Me.dtpStart.Name = "dtpStart"
        Me.dtpStart.Size = New System.Drawing.Size(314, 31)
        Me.dtpStart.TabIndex = 16
        Me.dtpStart.Tag = "DateStart"
        '
        'cboStatus
        '
        Me.cboStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpTask.SetColumnSpan(Me.cboStatus, 2)
        Me.cboStatus.Location = New System.Drawing.Point(131, 320)
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(506, 33)
        Me.cboStatus.TabIndex = 13
        Me.cboStatus.Tag = "CAStatusID"
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(3, 317)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(122, 39)
        Me.lblStatus.TabIndex = 12
        Me.lblStatus.Text = "Status"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblNotificationGroup
        '
        Me.lblNotificationGroup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNotificationGroup.AutoSize = True
        Me.lblNotificationGroup.Location = New System.Drawing.Point(3, 204)
        Me.lblNotificationGroup.Name = "lblNotificationGroup"
        Me.lblNotificationGroup.Size = New System.Drawing.Size(122, 39)
        Me.lblNotificationGroup.TabIndex = 10
        Me.lblNotificationGroup.Text = "Assign To"
        Me.lblNotificationGroup.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpTask.SetColumnSpan(Me.txtDescription, 2)
        Me.txtDescription.Location = New System.Drawing.Point(131, 40)
        Me.txtDescription.MinimumSize = New System.Drawing.Size(4, 50)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDescription.Size = New System.Drawing.Size(506, 161)
        Me.txtDescription.TabIndex = 7
        Me.txtDescription.Tag = "TaskDescription"
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(3, 37)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(122, 167)
        Me.lblDescription.TabIndex = 6
        Me.lblDescription.Text = "Description"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(3, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(122, 37)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Title"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTitle
        '
        Me.txtTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpTask.SetColumnSpan(Me.txtTitle, 2)
        Me.txtTitle.Location = New System.Drawing.Point(131, 3)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(506, 31)
        Me.txtTitle.TabIndex = 1
        Me.txtTitle.Tag = "TaskTitle"
        '
        'cboAssignTo
        '
        Me.cboAssignTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpTask.SetColumnSpan(Me.cboAssignTo, 2)
        Me.cboAssignTo.Location = New System.Drawing.Point(131, 207)
        Me.cboAssignTo.Name = "cboAssignTo"
        Me.cboAssignTo.Size = New System.Drawing.Size(506, 33)
        Me.cboAssignTo.TabIndex = 11
        Me.cboAssignTo.Tag = "NotificationGroupID"
        '
        'dtpDeadline
        '
        Me.dtpDeadline.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpDeadline.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDeadline.Location = New System.Drawing.Point(131, 283)
        Me.dtpDeadline.Name = "dtpDeadline"
        Me.dtpDeadline.Size = New System.Drawing.Size(314, 31)
        Me.dtpDeadline.TabIndex = 15
        Me.dtpDeadline.Tag = "DateDeadline"
        '
        'lblDeadline
        '
        Me.lblDeadline.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDeadline.AutoSize = True
        Me.lblDeadline.Location = New System.Drawing.Point(3, 280)
        Me.lblDeadline.Name = "lblDeadline"
        Me.lblDeadline.Size = New System.Drawing.Size(122, 37)
        Me.lblDeadline.TabIndex = 14
        Me.lblDeadline.Text = "Deadline"
        Me.lblDeadline.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmLogTask
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 23.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 553)
        Me.Controls.Add(Me.tlpTask)
        Me.Controls.Add(Me.tsAdmin)
        Me.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogTask"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Log Task"
        Me.tsAdmin.ResumeLayout(False)
        Me.tsAdmin.PerformLayout()
        Me.tlpTask.ResumeLayout(False)
        Me.tlpTask.PerformLayout()
        CType(Me.cboStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAssignTo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsAdmin As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlpTask As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cboStatus As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Public WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Public WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents cboAssignTo As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents dtpDeadline As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDeadline As System.Windows.Forms.Label
    Friend WithEvents lblNotificationGroup As System.Windows.Forms.Label
    Friend WithEvents dtpStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents lblComments As System.Windows.Forms.Label
    Public WithEvents txtComments As System.Windows.Forms.TextBox

End Class

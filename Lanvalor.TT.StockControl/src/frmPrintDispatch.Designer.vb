<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintDispatch
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintDispatch))
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnPreview = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.lstCustomers = New System.Windows.Forms.CheckedListBox
        Me.lblSelect = New System.Windows.Forms.Label
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.grpSelect = New System.Windows.Forms.GroupBox
        Me.btnClearAll = New RentaRio.FlatButton
        Me.btnSelectAll = New RentaRio.FlatButton
        Me.grpButtons.SuspendLayout()
        Me.grpDates.SuspendLayout()
        Me.grpSelect.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnPreview)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(349, 3)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(99, 89)
        Me.grpButtons.TabIndex = 41
        Me.grpButtons.TabStop = False
        '
        'btnPreview
        '
        Me.btnPreview.BorderColor = System.Drawing.SystemColors.Control
        Me.btnPreview.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnPreview.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnPreview.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPreview.Location = New System.Drawing.Point(5, 8)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(90, 38)
        Me.btnPreview.TabIndex = 4
        Me.btnPreview.TabStop = False
        Me.btnPreview.Text = "Preview"
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(5, 49)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 38)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.lstCustomers)
        Me.grpDates.Controls.Add(Me.lblSelect)
        Me.grpDates.Controls.Add(Me.dtpTo)
        Me.grpDates.Controls.Add(Me.dtpFrom)
        Me.grpDates.Controls.Add(Me.lblTo)
        Me.grpDates.Controls.Add(Me.lblFrom)
        Me.grpDates.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpDates.Location = New System.Drawing.Point(2, 3)
        Me.grpDates.Name = "grpDates"
        Me.grpDates.Size = New System.Drawing.Size(340, 306)
        Me.grpDates.TabIndex = 42
        Me.grpDates.TabStop = False
        '
        'lstCustomers
        '
        Me.lstCustomers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstCustomers.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstCustomers.CheckOnClick = True
        Me.lstCustomers.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lstCustomers.Location = New System.Drawing.Point(96, 59)
        Me.lstCustomers.Name = "lstCustomers"
        Me.lstCustomers.Size = New System.Drawing.Size(237, 210)
        Me.lstCustomers.TabIndex = 46
        '
        'lblSelect
        '
        Me.lblSelect.AutoSize = True
        Me.lblSelect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSelect.Location = New System.Drawing.Point(27, 59)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(63, 13)
        Me.lblSelect.TabIndex = 13
        Me.lblSelect.Text = "Customer"
        Me.lblSelect.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(230, 20)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(103, 21)
        Me.dtpTo.TabIndex = 0
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(96, 20)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(103, 21)
        Me.dtpFrom.TabIndex = 1
        '
        'lblTo
        '
        Me.lblTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTo.Location = New System.Drawing.Point(199, 23)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(31, 14)
        Me.lblTo.TabIndex = 2
        Me.lblTo.Text = "to"
        Me.lblTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFrom
        '
        Me.lblFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblFrom.Location = New System.Drawing.Point(6, 23)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(90, 14)
        Me.lblFrom.TabIndex = 3
        Me.lblFrom.Text = "Date from"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpSelect
        '
        Me.grpSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSelect.Controls.Add(Me.btnClearAll)
        Me.grpSelect.Controls.Add(Me.btnSelectAll)
        Me.grpSelect.Location = New System.Drawing.Point(349, 170)
        Me.grpSelect.Name = "grpSelect"
        Me.grpSelect.Size = New System.Drawing.Size(99, 80)
        Me.grpSelect.TabIndex = 49
        Me.grpSelect.TabStop = False
        '
        'btnClearAll
        '
        Me.btnClearAll.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClearAll.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClearAll.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClearAll.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnClearAll.Location = New System.Drawing.Point(5, 20)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(90, 22)
        Me.btnClearAll.TabIndex = 47
        Me.btnClearAll.TabStop = False
        Me.btnClearAll.Text = "Clear all"
        '
        'btnSelectAll
        '
        Me.btnSelectAll.BorderColor = System.Drawing.SystemColors.Control
        Me.btnSelectAll.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnSelectAll.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnSelectAll.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnSelectAll.Location = New System.Drawing.Point(5, 48)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(90, 22)
        Me.btnSelectAll.TabIndex = 46
        Me.btnSelectAll.TabStop = False
        Me.btnSelectAll.Text = "Select all"
        '
        'frmPrintDispatch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(450, 282)
        Me.Controls.Add(Me.grpSelect)
        Me.Controls.Add(Me.grpDates)
        Me.Controls.Add(Me.grpButtons)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintDispatch"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dispatch Note Report"
        Me.grpButtons.ResumeLayout(False)
        Me.grpDates.ResumeLayout(False)
        Me.grpDates.PerformLayout()
        Me.grpSelect.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnPreview As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents lstCustomers As System.Windows.Forms.CheckedListBox
    Friend WithEvents grpSelect As System.Windows.Forms.GroupBox
    Friend WithEvents btnClearAll As RentaRio.FlatButton
    Friend WithEvents btnSelectAll As RentaRio.FlatButton

End Class

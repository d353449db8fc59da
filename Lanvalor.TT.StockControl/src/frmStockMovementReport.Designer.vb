<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStockMovementReport
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStockMovementReport))
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnPreview = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.lblStockCode = New System.Windows.Forms.Label
        Me.cboLocation = New RentaRio.FlatComboBox
        Me.lstStockCodes = New System.Windows.Forms.CheckedListBox
        Me.btnClearAll = New RentaRio.FlatButton
        Me.btnSelectAll = New RentaRio.FlatButton
        Me.grpSelect = New System.Windows.Forms.GroupBox
        Me.rdoStockMovementReport = New System.Windows.Forms.RadioButton
        Me.rdoStockTransferReport = New System.Windows.Forms.RadioButton
        Me.chkShowClosedStocks = New System.Windows.Forms.CheckBox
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
        Me.grpButtons.Location = New System.Drawing.Point(355, 3)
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
        Me.btnPreview.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.dtpTo)
        Me.grpDates.Controls.Add(Me.dtpFrom)
        Me.grpDates.Controls.Add(Me.lblTo)
        Me.grpDates.Controls.Add(Me.lblFrom)
        Me.grpDates.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpDates.Location = New System.Drawing.Point(5, 34)
        Me.grpDates.Name = "grpDates"
        Me.grpDates.Size = New System.Drawing.Size(334, 41)
        Me.grpDates.TabIndex = 42
        Me.grpDates.TabStop = False
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(226, 14)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(103, 21)
        Me.dtpTo.TabIndex = 0
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(92, 14)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(103, 21)
        Me.dtpFrom.TabIndex = 1
        '
        'lblTo
        '
        Me.lblTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTo.Location = New System.Drawing.Point(195, 17)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(31, 14)
        Me.lblTo.TabIndex = 2
        Me.lblTo.Text = "to"
        Me.lblTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFrom
        '
        Me.lblFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblFrom.Location = New System.Drawing.Point(7, 17)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(85, 18)
        Me.lblFrom.TabIndex = 3
        Me.lblFrom.Text = "Date from"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStockCode
        '
        Me.lblStockCode.AutoSize = True
        Me.lblStockCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblStockCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStockCode.Location = New System.Drawing.Point(7, 11)
        Me.lblStockCode.Name = "lblStockCode"
        Me.lblStockCode.Size = New System.Drawing.Size(54, 13)
        Me.lblStockCode.TabIndex = 43
        Me.lblStockCode.Text = "Location"
        Me.lblStockCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboLocation
        '
        Me.cboLocation.BorderStyle = RentaRio.FlatComboBox.BorderType.FlatBorder
        Me.cboLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLocation.ColumnNum = 1
        Me.cboLocation.ColumnWidth = "121"
        Me.cboLocation.DisplayMember = "Text"
        Me.cboLocation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLocation.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboLocation.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLocation.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboLocation.DropDownWidth = 141
        Me.cboLocation.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboLocation.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLocation.GridLineHorizontal = False
        Me.cboLocation.GridLineVertical = False
        Me.cboLocation.LimitToList = True
        Me.cboLocation.LoadingType = RentaRio.FlatComboBox.ComboDataSource.SQLRecord
        Me.cboLocation.Location = New System.Drawing.Point(91, 6)
        Me.cboLocation.ManagingFastMouseMoving = True
        Me.cboLocation.ManagingFastMouseMovingInterval = 30
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(243, 22)
        Me.cboLocation.TabIndex = 44
        Me.cboLocation.Tag = ""
        '
        'lstStockCodes
        '
        Me.lstStockCodes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.lstStockCodes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstStockCodes.CheckOnClick = True
        Me.lstStockCodes.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lstStockCodes.Location = New System.Drawing.Point(6, 140)
        Me.lstStockCodes.Name = "lstStockCodes"
        Me.lstStockCodes.Size = New System.Drawing.Size(333, 194)
        Me.lstStockCodes.TabIndex = 45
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
        Me.btnClearAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.btnSelectAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpSelect
        '
        Me.grpSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSelect.Controls.Add(Me.btnClearAll)
        Me.grpSelect.Controls.Add(Me.btnSelectAll)
        Me.grpSelect.Location = New System.Drawing.Point(355, 261)
        Me.grpSelect.Name = "grpSelect"
        Me.grpSelect.Size = New System.Drawing.Size(99, 80)
        Me.grpSelect.TabIndex = 48
        Me.grpSelect.TabStop = False
        '
        'rdoStockMovementReport
        '
        Me.rdoStockMovementReport.AutoSize = True
        Me.rdoStockMovementReport.Checked = True
        Me.rdoStockMovementReport.Location = New System.Drawing.Point(6, 117)
        Me.rdoStockMovementReport.Name = "rdoStockMovementReport"
        Me.rdoStockMovementReport.Size = New System.Drawing.Size(159, 17)
        Me.rdoStockMovementReport.TabIndex = 49
        Me.rdoStockMovementReport.TabStop = True
        Me.rdoStockMovementReport.Text = "Stock Movement report"
        Me.rdoStockMovementReport.UseVisualStyleBackColor = True
        '
        'rdoStockTransferReport
        '
        Me.rdoStockTransferReport.AutoSize = True
        Me.rdoStockTransferReport.Location = New System.Drawing.Point(180, 117)
        Me.rdoStockTransferReport.Name = "rdoStockTransferReport"
        Me.rdoStockTransferReport.Size = New System.Drawing.Size(151, 17)
        Me.rdoStockTransferReport.TabIndex = 50
        Me.rdoStockTransferReport.Text = "Stock Transfer Report"
        Me.rdoStockTransferReport.UseVisualStyleBackColor = True
        '
        'chkShowClosedStocks
        '
        Me.chkShowClosedStocks.AutoSize = True
        Me.chkShowClosedStocks.Location = New System.Drawing.Point(6, 89)
        Me.chkShowClosedStocks.Name = "chkShowClosedStocks"
        Me.chkShowClosedStocks.Size = New System.Drawing.Size(142, 17)
        Me.chkShowClosedStocks.TabIndex = 51
        Me.chkShowClosedStocks.Text = "Show Closed Stocks"
        Me.chkShowClosedStocks.UseVisualStyleBackColor = True
        '
        'frmStockMovementReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(456, 352)
        Me.Controls.Add(Me.chkShowClosedStocks)
        Me.Controls.Add(Me.rdoStockTransferReport)
        Me.Controls.Add(Me.rdoStockMovementReport)
        Me.Controls.Add(Me.grpSelect)
        Me.Controls.Add(Me.lstStockCodes)
        Me.Controls.Add(Me.lblStockCode)
        Me.Controls.Add(Me.cboLocation)
        Me.Controls.Add(Me.grpDates)
        Me.Controls.Add(Me.grpButtons)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStockMovementReport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Stock Movement Report"
        Me.grpButtons.ResumeLayout(False)
        Me.grpDates.ResumeLayout(False)
        Me.grpSelect.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnPreview As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents lblStockCode As System.Windows.Forms.Label
    Friend WithEvents cboLocation As RentaRio.FlatComboBox
    Friend WithEvents lstStockCodes As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnClearAll As RentaRio.FlatButton
    Friend WithEvents btnSelectAll As RentaRio.FlatButton
    Friend WithEvents grpSelect As System.Windows.Forms.GroupBox
    Friend WithEvents rdoStockMovementReport As System.Windows.Forms.RadioButton
    Friend WithEvents rdoStockTransferReport As System.Windows.Forms.RadioButton
    Friend WithEvents chkShowClosedStocks As System.Windows.Forms.CheckBox

End Class

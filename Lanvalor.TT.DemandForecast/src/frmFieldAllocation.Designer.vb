<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFieldAllocation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFieldAllocation))
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.cboStockCode = New RentaRio.FlatComboBox
        Me.cboSupplier = New RentaRio.FlatComboBox
        Me.lblSelect = New System.Windows.Forms.Label
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnClose = New RentaRio.FlatButton
        Me.btnFill = New RentaRio.FlatButton
        Me.flexVariety = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpeHistory = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.gbPanelHistory = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.flexHistory = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.flexFields = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tbcFieldAllocation = New System.Windows.Forms.TabControl
        Me.tabSelect = New System.Windows.Forms.TabPage
        Me.grpeAllocation = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.gbPanelAllocation = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.flexCurrent = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabAllocate = New System.Windows.Forms.TabPage
        Me.btnSave = New RentaRio.FlatButton
        Me.lblRequired = New System.Windows.Forms.Label
        Me.btnFillFields = New RentaRio.FlatButton
        Me.radStockGroup = New System.Windows.Forms.RadioButton
        Me.radStockCode = New System.Windows.Forms.RadioButton
        Me.grpDates.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        CType(Me.flexVariety, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpeHistory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpeHistory.SuspendLayout()
        Me.gbPanelHistory.SuspendLayout()
        CType(Me.flexHistory, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.flexFields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbcFieldAllocation.SuspendLayout()
        Me.tabSelect.SuspendLayout()
        CType(Me.grpeAllocation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpeAllocation.SuspendLayout()
        Me.gbPanelAllocation.SuspendLayout()
        CType(Me.flexCurrent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAllocate.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.radStockGroup)
        Me.grpDates.Controls.Add(Me.radStockCode)
        Me.grpDates.Controls.Add(Me.dtpTo)
        Me.grpDates.Controls.Add(Me.dtpFrom)
        Me.grpDates.Controls.Add(Me.lblTo)
        Me.grpDates.Controls.Add(Me.lblFrom)
        Me.grpDates.Controls.Add(Me.cboStockCode)
        Me.grpDates.Controls.Add(Me.cboSupplier)
        Me.grpDates.Controls.Add(Me.lblSelect)
        Me.grpDates.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpDates.Location = New System.Drawing.Point(2, 2)
        Me.grpDates.Name = "grpDates"
        Me.grpDates.Size = New System.Drawing.Size(376, 114)
        Me.grpDates.TabIndex = 43
        Me.grpDates.TabStop = False
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(268, 87)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(103, 21)
        Me.dtpTo.TabIndex = 20
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(134, 87)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(103, 21)
        Me.dtpFrom.TabIndex = 19
        '
        'lblTo
        '
        Me.lblTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTo.Location = New System.Drawing.Point(231, 90)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(31, 14)
        Me.lblTo.TabIndex = 18
        Me.lblTo.Text = "to"
        Me.lblTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFrom
        '
        Me.lblFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblFrom.Location = New System.Drawing.Point(29, 90)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(102, 14)
        Me.lblFrom.TabIndex = 17
        Me.lblFrom.Text = "Planted from"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboStockCode
        '
        Me.cboStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockCode.ColumnNum = 1
        Me.cboStockCode.ColumnWidth = "121"
        Me.cboStockCode.DisplayMember = "Text"
        Me.cboStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockCode.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboStockCode.DropDownWidth = 141
        Me.cboStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockCode.GridLineHorizontal = False
        Me.cboStockCode.GridLineVertical = False
        Me.cboStockCode.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboStockCode.HighlightBorderOnMouseEvents = True
        Me.cboStockCode.LimitToList = True
        Me.cboStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboStockCode.Location = New System.Drawing.Point(134, 37)
        Me.cboStockCode.ManagingFastMouseMoving = True
        Me.cboStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboStockCode.Name = "cboStockCode"
        Me.cboStockCode.NormalBorderColor = System.Drawing.Color.Black
        Me.cboStockCode.Size = New System.Drawing.Size(236, 22)
        Me.cboStockCode.TabIndex = 16
        '
        'cboSupplier
        '
        Me.cboSupplier.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboSupplier.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSupplier.ColumnNum = 1
        Me.cboSupplier.ColumnWidth = "121"
        Me.cboSupplier.DisplayMember = "Text"
        Me.cboSupplier.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSupplier.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboSupplier.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSupplier.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSupplier.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboSupplier.DropDownWidth = 141
        Me.cboSupplier.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSupplier.GridLineHorizontal = False
        Me.cboSupplier.GridLineVertical = False
        Me.cboSupplier.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboSupplier.HighlightBorderOnMouseEvents = True
        Me.cboSupplier.LimitToList = True
        Me.cboSupplier.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboSupplier.Location = New System.Drawing.Point(134, 10)
        Me.cboSupplier.ManagingFastMouseMoving = True
        Me.cboSupplier.ManagingFastMouseMovingInterval = 30
        Me.cboSupplier.Name = "cboSupplier"
        Me.cboSupplier.NormalBorderColor = System.Drawing.Color.Black
        Me.cboSupplier.Size = New System.Drawing.Size(236, 22)
        Me.cboSupplier.TabIndex = 12
        '
        'lblSelect
        '
        Me.lblSelect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSelect.Location = New System.Drawing.Point(41, 14)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(90, 14)
        Me.lblSelect.TabIndex = 8
        Me.lblSelect.Text = "Supplier"
        Me.lblSelect.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(580, 2)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(108, 53)
        Me.grpButtons.TabIndex = 42
        Me.grpButtons.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(6, 10)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(95, 38)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnFill
        '
        Me.btnFill.BorderColor = System.Drawing.SystemColors.Control
        Me.btnFill.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnFill.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnFill.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnFill.Location = New System.Drawing.Point(3, 3)
        Me.btnFill.Name = "btnFill"
        Me.btnFill.Size = New System.Drawing.Size(104, 27)
        Me.btnFill.TabIndex = 4
        Me.btnFill.TabStop = False
        Me.btnFill.Text = "Fill Plantings"
        Me.btnFill.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flexVariety
        '
        Me.flexVariety.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexVariety.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexVariety.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexVariety.Location = New System.Drawing.Point(3, 33)
        Me.flexVariety.Name = "flexVariety"
        Me.flexVariety.Rows.Count = 0
        Me.flexVariety.Rows.DefaultSize = 18
        Me.flexVariety.Rows.Fixed = 0
        Me.flexVariety.Size = New System.Drawing.Size(672, 240)
        Me.flexVariety.StyleInfo = resources.GetString("flexVariety.StyleInfo")
        Me.flexVariety.TabIndex = 41
        '
        'grpeHistory
        '
        Me.grpeHistory.Controls.Add(Me.gbPanelHistory)
        Me.grpeHistory.ExpandedSize = New System.Drawing.Size(136, 232)
        Me.grpeHistory.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.grpeHistory.Location = New System.Drawing.Point(110, 6)
        Me.grpeHistory.Name = "grpeHistory"
        Me.grpeHistory.Size = New System.Drawing.Size(356, 189)
        Me.grpeHistory.TabIndex = 45
        Me.grpeHistory.Text = "Field History"
        Me.grpeHistory.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        Me.grpeHistory.Visible = False
        '
        'gbPanelHistory
        '
        Me.gbPanelHistory.Controls.Add(Me.flexHistory)
        Me.gbPanelHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbPanelHistory.Location = New System.Drawing.Point(2, 22)
        Me.gbPanelHistory.Name = "gbPanelHistory"
        Me.gbPanelHistory.Size = New System.Drawing.Size(352, 165)
        Me.gbPanelHistory.TabIndex = 0
        '
        'flexHistory
        '
        Me.flexHistory.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexHistory.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexHistory.Location = New System.Drawing.Point(0, 0)
        Me.flexHistory.Name = "flexHistory"
        Me.flexHistory.Rows.Count = 0
        Me.flexHistory.Rows.DefaultSize = 18
        Me.flexHistory.Rows.Fixed = 0
        Me.flexHistory.Size = New System.Drawing.Size(352, 165)
        Me.flexHistory.StyleInfo = resources.GetString("flexHistory.StyleInfo")
        Me.flexHistory.TabIndex = 36
        '
        'flexFields
        '
        Me.flexFields.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexFields.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexFields.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexFields.Location = New System.Drawing.Point(0, 36)
        Me.flexFields.Name = "flexFields"
        Me.flexFields.Rows.Count = 0
        Me.flexFields.Rows.DefaultSize = 18
        Me.flexFields.Rows.Fixed = 0
        Me.flexFields.Size = New System.Drawing.Size(678, 222)
        Me.flexFields.StyleInfo = resources.GetString("flexFields.StyleInfo")
        Me.flexFields.TabIndex = 42
        '
        'tbcFieldAllocation
        '
        Me.tbcFieldAllocation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcFieldAllocation.Controls.Add(Me.tabSelect)
        Me.tbcFieldAllocation.Controls.Add(Me.tabAllocate)
        Me.tbcFieldAllocation.Location = New System.Drawing.Point(2, 122)
        Me.tbcFieldAllocation.Name = "tbcFieldAllocation"
        Me.tbcFieldAllocation.SelectedIndex = 0
        Me.tbcFieldAllocation.Size = New System.Drawing.Size(686, 302)
        Me.tbcFieldAllocation.TabIndex = 45
        '
        'tabSelect
        '
        Me.tabSelect.Controls.Add(Me.grpeAllocation)
        Me.tabSelect.Controls.Add(Me.btnFill)
        Me.tabSelect.Controls.Add(Me.flexVariety)
        Me.tabSelect.Location = New System.Drawing.Point(4, 22)
        Me.tabSelect.Name = "tabSelect"
        Me.tabSelect.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSelect.Size = New System.Drawing.Size(678, 276)
        Me.tabSelect.TabIndex = 0
        Me.tabSelect.Text = "Select plantings to allocate"
        Me.tabSelect.UseVisualStyleBackColor = True
        '
        'grpeAllocation
        '
        Me.grpeAllocation.Controls.Add(Me.gbPanelAllocation)
        Me.grpeAllocation.ExpandedSize = New System.Drawing.Size(541, 189)
        Me.grpeAllocation.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.grpeAllocation.Location = New System.Drawing.Point(113, 3)
        Me.grpeAllocation.Name = "grpeAllocation"
        Me.grpeAllocation.Size = New System.Drawing.Size(541, 189)
        Me.grpeAllocation.TabIndex = 46
        Me.grpeAllocation.Text = "Current Allocation"
        Me.grpeAllocation.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        Me.grpeAllocation.Visible = False
        '
        'gbPanelAllocation
        '
        Me.gbPanelAllocation.Controls.Add(Me.flexCurrent)
        Me.gbPanelAllocation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbPanelAllocation.Location = New System.Drawing.Point(2, 22)
        Me.gbPanelAllocation.Name = "gbPanelAllocation"
        Me.gbPanelAllocation.Size = New System.Drawing.Size(537, 165)
        Me.gbPanelAllocation.TabIndex = 0
        '
        'flexCurrent
        '
        Me.flexCurrent.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexCurrent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexCurrent.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexCurrent.Location = New System.Drawing.Point(0, 0)
        Me.flexCurrent.Name = "flexCurrent"
        Me.flexCurrent.Rows.Count = 0
        Me.flexCurrent.Rows.DefaultSize = 18
        Me.flexCurrent.Rows.Fixed = 0
        Me.flexCurrent.Size = New System.Drawing.Size(537, 165)
        Me.flexCurrent.StyleInfo = resources.GetString("flexCurrent.StyleInfo")
        Me.flexCurrent.TabIndex = 36
        '
        'tabAllocate
        '
        Me.tabAllocate.BackColor = System.Drawing.Color.Transparent
        Me.tabAllocate.Controls.Add(Me.btnSave)
        Me.tabAllocate.Controls.Add(Me.lblRequired)
        Me.tabAllocate.Controls.Add(Me.btnFillFields)
        Me.tabAllocate.Controls.Add(Me.grpeHistory)
        Me.tabAllocate.Controls.Add(Me.flexFields)
        Me.tabAllocate.Location = New System.Drawing.Point(4, 22)
        Me.tabAllocate.Name = "tabAllocate"
        Me.tabAllocate.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAllocate.Size = New System.Drawing.Size(678, 291)
        Me.tabAllocate.TabIndex = 1
        Me.tabAllocate.Text = "Allocate to Fields"
        Me.tabAllocate.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BorderColor = System.Drawing.SystemColors.Control
        Me.btnSave.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnSave.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnSave.Location = New System.Drawing.Point(543, 260)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(132, 27)
        Me.btnSave.TabIndex = 48
        Me.btnSave.TabStop = False
        Me.btnSave.Text = "Save Allocation"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRequired
        '
        Me.lblRequired.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRequired.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRequired.Location = New System.Drawing.Point(3, 261)
        Me.lblRequired.Name = "lblRequired"
        Me.lblRequired.Size = New System.Drawing.Size(461, 25)
        Me.lblRequired.TabIndex = 47
        '
        'btnFillFields
        '
        Me.btnFillFields.BorderColor = System.Drawing.SystemColors.Control
        Me.btnFillFields.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnFillFields.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnFillFields.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnFillFields.Location = New System.Drawing.Point(0, 3)
        Me.btnFillFields.Name = "btnFillFields"
        Me.btnFillFields.Size = New System.Drawing.Size(104, 27)
        Me.btnFillFields.TabIndex = 46
        Me.btnFillFields.TabStop = False
        Me.btnFillFields.Text = "Fill Fields"
        Me.btnFillFields.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'radStockGroup
        '
        Me.radStockGroup.AutoSize = True
        Me.radStockGroup.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.radStockGroup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radStockGroup.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.radStockGroup.Location = New System.Drawing.Point(0, 63)
        Me.radStockGroup.Name = "radStockGroup"
        Me.radStockGroup.Size = New System.Drawing.Size(131, 18)
        Me.radStockGroup.TabIndex = 22
        Me.radStockGroup.Text = "Stock code group"
        Me.radStockGroup.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'radStockCode
        '
        Me.radStockCode.AutoSize = True
        Me.radStockCode.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.radStockCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radStockCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.radStockCode.Location = New System.Drawing.Point(37, 39)
        Me.radStockCode.Name = "radStockCode"
        Me.radStockCode.Size = New System.Drawing.Size(94, 18)
        Me.radStockCode.TabIndex = 21
        Me.radStockCode.Text = "Stock code"
        Me.radStockCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmFieldAllocation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(690, 428)
        Me.Controls.Add(Me.tbcFieldAllocation)
        Me.Controls.Add(Me.grpDates)
        Me.Controls.Add(Me.grpButtons)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmFieldAllocation"
        Me.ShowInTaskbar = False
        Me.Text = "Demand Allocation by Field"
        Me.grpDates.ResumeLayout(False)
        Me.grpDates.PerformLayout()
        Me.grpButtons.ResumeLayout(False)
        CType(Me.flexVariety, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpeHistory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpeHistory.ResumeLayout(False)
        Me.gbPanelHistory.ResumeLayout(False)
        CType(Me.flexHistory, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.flexFields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbcFieldAllocation.ResumeLayout(False)
        Me.tabSelect.ResumeLayout(False)
        CType(Me.grpeAllocation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpeAllocation.ResumeLayout(False)
        Me.gbPanelAllocation.ResumeLayout(False)
        CType(Me.flexCurrent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAllocate.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents cboStockCode As RentaRio.FlatComboBox
    Friend WithEvents cboSupplier As RentaRio.FlatComboBox
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnFill As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents flexVariety As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents flexFields As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpeHistory As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents gbPanelHistory As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents flexHistory As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tbcFieldAllocation As System.Windows.Forms.TabControl
    Friend WithEvents tabSelect As System.Windows.Forms.TabPage
    Friend WithEvents tabAllocate As System.Windows.Forms.TabPage
    Friend WithEvents grpeAllocation As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents gbPanelAllocation As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents flexCurrent As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnFillFields As RentaRio.FlatButton
    Friend WithEvents lblRequired As System.Windows.Forms.Label
    Friend WithEvents btnSave As RentaRio.FlatButton
    Friend WithEvents radStockGroup As System.Windows.Forms.RadioButton
    Friend WithEvents radStockCode As System.Windows.Forms.RadioButton

End Class

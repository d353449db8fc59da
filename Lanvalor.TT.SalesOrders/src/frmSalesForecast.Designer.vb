Partial Class frmSalesForecast
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSalesForecast))
        Me.flexForecast = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.cboStockSubGroup = New RentaRio.FlatComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.lstCustomers = New System.Windows.Forms.CheckedListBox
        Me.cboStockCode = New RentaRio.FlatComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnFillGrid = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.grpStockCodes = New System.Windows.Forms.GroupBox
        Me.chkShowDispatchWeights = New System.Windows.Forms.CheckBox
        Me.chkShowConfirmed = New System.Windows.Forms.CheckBox
        Me.chkShowRef = New System.Windows.Forms.CheckBox
        Me.chkCustomerSpecific = New System.Windows.Forms.CheckBox
        Me.chkShowUnits = New System.Windows.Forms.CheckBox
        Me.chkShowPrices = New System.Windows.Forms.CheckBox
        Me.chkShowFinal = New System.Windows.Forms.CheckBox
        Me.chkShowInspected = New System.Windows.Forms.CheckBox
        Me.chkShowRaw = New System.Windows.Forms.CheckBox
        Me.splForecast = New System.Windows.Forms.SplitContainer
        Me.grpeInfo = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.UltraExpandableGroupBoxPanel1 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.grpSummary = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtSum = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtAvg = New System.Windows.Forms.TextBox
        Me.lblOrderRef = New System.Windows.Forms.Label
        Me.txtCount = New System.Windows.Forms.TextBox
        Me.grpTrends = New System.Windows.Forms.GroupBox
        Me.splTrends = New System.Windows.Forms.SplitContainer
        Me.flexTrends = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.chart = New C1.Win.C1Chart.C1Chart
        Me.cboTrendShow = New RentaRio.FlatComboBox
        Me.lblTrendTo = New System.Windows.Forms.Label
        Me.lblTrendFrom = New System.Windows.Forms.Label
        Me.dtpTrendTo = New System.Windows.Forms.DateTimePicker
        Me.dtpTrendFrom = New System.Windows.Forms.DateTimePicker
        Me.cboTrendOrders = New RentaRio.FlatComboBox
        Me.grpFunctions = New System.Windows.Forms.GroupBox
        Me.btnFunction = New RentaRio.FlatButton
        Me.dtpFunction = New System.Windows.Forms.DateTimePicker
        Me.cboFunctions = New RentaRio.FlatComboBox
        CType(Me.flexForecast, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDates.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        Me.grpStockCodes.SuspendLayout()
        Me.splForecast.Panel1.SuspendLayout()
        Me.splForecast.Panel2.SuspendLayout()
        Me.splForecast.SuspendLayout()
        CType(Me.grpeInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpeInfo.SuspendLayout()
        Me.UltraExpandableGroupBoxPanel1.SuspendLayout()
        Me.grpSummary.SuspendLayout()
        Me.grpTrends.SuspendLayout()
        Me.splTrends.Panel1.SuspendLayout()
        Me.splTrends.Panel2.SuspendLayout()
        Me.splTrends.SuspendLayout()
        CType(Me.flexTrends, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFunctions.SuspendLayout()
        Me.SuspendLayout()
        '
        'flexForecast
        '
        Me.flexForecast.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.MultiColumn
        Me.flexForecast.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexForecast.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexForecast.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexForecast.Location = New System.Drawing.Point(0, 0)
        Me.flexForecast.Name = "flexForecast"
        Me.flexForecast.Rows.Count = 0
        Me.flexForecast.Rows.DefaultSize = 18
        Me.flexForecast.Rows.Fixed = 0
        Me.flexForecast.Size = New System.Drawing.Size(606, 361)
        Me.flexForecast.StyleInfo = resources.GetString("flexForecast.StyleInfo")
        Me.flexForecast.TabIndex = 49
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.cboStockSubGroup)
        Me.grpDates.Controls.Add(Me.Label4)
        Me.grpDates.Controls.Add(Me.lstCustomers)
        Me.grpDates.Controls.Add(Me.cboStockCode)
        Me.grpDates.Controls.Add(Me.Label3)
        Me.grpDates.Controls.Add(Me.dtpTo)
        Me.grpDates.Controls.Add(Me.dtpFrom)
        Me.grpDates.Controls.Add(Me.lblTo)
        Me.grpDates.Controls.Add(Me.lblFrom)
        Me.grpDates.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpDates.Location = New System.Drawing.Point(3, 2)
        Me.grpDates.Name = "grpDates"
        Me.grpDates.Size = New System.Drawing.Size(356, 185)
        Me.grpDates.TabIndex = 48
        Me.grpDates.TabStop = False
        '
        'cboStockSubGroup
        '
        Me.cboStockSubGroup.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat3D
        Me.cboStockSubGroup.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockSubGroup.ColumnNum = 1
        Me.cboStockSubGroup.ColumnWidth = "121"
        Me.cboStockSubGroup.DisplayMember = "Text"
        Me.cboStockSubGroup.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockSubGroup.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockSubGroup.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockSubGroup.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownCombo
        Me.cboStockSubGroup.DropDownWidth = 141
        Me.cboStockSubGroup.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockSubGroup.GridLineHorizontal = False
        Me.cboStockSubGroup.GridLineVertical = False
        Me.cboStockSubGroup.LimitToList = True
        Me.cboStockSubGroup.LoadingType = RentaRio.FlatComboBox.ComboDataSource.FromSQL
        Me.cboStockSubGroup.Location = New System.Drawing.Point(118, 11)
        Me.cboStockSubGroup.ManagingFastMouseMoving = True
        Me.cboStockSubGroup.ManagingFastMouseMovingInterval = 30
        Me.cboStockSubGroup.Name = "cboStockSubGroup"
        Me.cboStockSubGroup.Size = New System.Drawing.Size(228, 22)
        Me.cboStockSubGroup.TabIndex = 50
        '
        'Label4
        '
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(8, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(106, 14)
        Me.Label4.TabIndex = 49
        Me.Label4.Text = "Stock Sub Group"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lstCustomers
        '
        Me.lstCustomers.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstCustomers.CheckOnClick = True
        Me.lstCustomers.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lstCustomers.Location = New System.Drawing.Point(15, 67)
        Me.lstCustomers.Name = "lstCustomers"
        Me.lstCustomers.Size = New System.Drawing.Size(331, 82)
        Me.lstCustomers.TabIndex = 48
        '
        'cboStockCode
        '
        Me.cboStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat3D
        Me.cboStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockCode.ColumnNum = 1
        Me.cboStockCode.ColumnWidth = "121"
        Me.cboStockCode.DisplayMember = "Text"
        Me.cboStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownCombo
        Me.cboStockCode.DropDownWidth = 141
        Me.cboStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockCode.GridLineHorizontal = False
        Me.cboStockCode.GridLineVertical = False
        Me.cboStockCode.LimitToList = True
        Me.cboStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.FromSQL
        Me.cboStockCode.Location = New System.Drawing.Point(118, 39)
        Me.cboStockCode.ManagingFastMouseMoving = True
        Me.cboStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboStockCode.Name = "cboStockCode"
        Me.cboStockCode.Size = New System.Drawing.Size(228, 22)
        Me.cboStockCode.TabIndex = 16
        '
        'Label3
        '
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(22, 43)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 14)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Stock Code"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(246, 155)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(100, 21)
        Me.dtpTo.TabIndex = 14
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(102, 155)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(100, 21)
        Me.dtpFrom.TabIndex = 13
        '
        'lblTo
        '
        Me.lblTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTo.Location = New System.Drawing.Point(208, 158)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(31, 14)
        Me.lblTo.TabIndex = 7
        Me.lblTo.Text = "and"
        Me.lblTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFrom
        '
        Me.lblFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblFrom.Location = New System.Drawing.Point(12, 158)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(90, 14)
        Me.lblFrom.TabIndex = 6
        Me.lblFrom.Text = "Show between"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnFillGrid)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(749, 2)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(100, 94)
        Me.grpButtons.TabIndex = 47
        Me.grpButtons.TabStop = False
        '
        'btnFillGrid
        '
        Me.btnFillGrid.BorderColor = System.Drawing.SystemColors.Control
        Me.btnFillGrid.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnFillGrid.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnFillGrid.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnFillGrid.Location = New System.Drawing.Point(10, 47)
        Me.btnFillGrid.Name = "btnFillGrid"
        Me.btnFillGrid.Size = New System.Drawing.Size(81, 38)
        Me.btnFillGrid.TabIndex = 52
        Me.btnFillGrid.TabStop = False
        Me.btnFillGrid.Text = "Fill Grid"
        Me.btnFillGrid.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(5, 11)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(89, 31)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpStockCodes
        '
        Me.grpStockCodes.Controls.Add(Me.chkShowDispatchWeights)
        Me.grpStockCodes.Controls.Add(Me.chkShowConfirmed)
        Me.grpStockCodes.Controls.Add(Me.chkShowRef)
        Me.grpStockCodes.Controls.Add(Me.chkCustomerSpecific)
        Me.grpStockCodes.Controls.Add(Me.chkShowUnits)
        Me.grpStockCodes.Controls.Add(Me.chkShowPrices)
        Me.grpStockCodes.Controls.Add(Me.chkShowFinal)
        Me.grpStockCodes.Controls.Add(Me.chkShowInspected)
        Me.grpStockCodes.Controls.Add(Me.chkShowRaw)
        Me.grpStockCodes.Location = New System.Drawing.Point(365, 2)
        Me.grpStockCodes.Name = "grpStockCodes"
        Me.grpStockCodes.Size = New System.Drawing.Size(397, 121)
        Me.grpStockCodes.TabIndex = 50
        Me.grpStockCodes.TabStop = False
        '
        'chkShowDispatchWeights
        '
        Me.chkShowDispatchWeights.AutoSize = True
        Me.chkShowDispatchWeights.Location = New System.Drawing.Point(11, 85)
        Me.chkShowDispatchWeights.Name = "chkShowDispatchWeights"
        Me.chkShowDispatchWeights.Size = New System.Drawing.Size(159, 17)
        Me.chkShowDispatchWeights.TabIndex = 8
        Me.chkShowDispatchWeights.Text = "Show Dispatch Weights"
        Me.chkShowDispatchWeights.UseVisualStyleBackColor = True
        '
        'chkShowConfirmed
        '
        Me.chkShowConfirmed.AutoSize = True
        Me.chkShowConfirmed.Location = New System.Drawing.Point(198, 66)
        Me.chkShowConfirmed.Name = "chkShowConfirmed"
        Me.chkShowConfirmed.Size = New System.Drawing.Size(121, 17)
        Me.chkShowConfirmed.TabIndex = 7
        Me.chkShowConfirmed.Text = "Show Confirmed"
        Me.chkShowConfirmed.UseVisualStyleBackColor = True
        '
        'chkShowRef
        '
        Me.chkShowRef.AutoSize = True
        Me.chkShowRef.Location = New System.Drawing.Point(11, 66)
        Me.chkShowRef.Name = "chkShowRef"
        Me.chkShowRef.Size = New System.Drawing.Size(117, 17)
        Me.chkShowRef.TabIndex = 6
        Me.chkShowRef.Text = "Show Item Refs"
        Me.chkShowRef.UseVisualStyleBackColor = True
        '
        'chkCustomerSpecific
        '
        Me.chkCustomerSpecific.AutoSize = True
        Me.chkCustomerSpecific.Location = New System.Drawing.Point(198, 46)
        Me.chkCustomerSpecific.Name = "chkCustomerSpecific"
        Me.chkCustomerSpecific.Size = New System.Drawing.Size(195, 17)
        Me.chkCustomerSpecific.TabIndex = 5
        Me.chkCustomerSpecific.Text = "Show customer products only"
        Me.chkCustomerSpecific.UseVisualStyleBackColor = True
        '
        'chkShowUnits
        '
        Me.chkShowUnits.AutoSize = True
        Me.chkShowUnits.Checked = True
        Me.chkShowUnits.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowUnits.Location = New System.Drawing.Point(198, 29)
        Me.chkShowUnits.Name = "chkShowUnits"
        Me.chkShowUnits.Size = New System.Drawing.Size(88, 17)
        Me.chkShowUnits.TabIndex = 4
        Me.chkShowUnits.Text = "Show units"
        Me.chkShowUnits.UseVisualStyleBackColor = True
        '
        'chkShowPrices
        '
        Me.chkShowPrices.AutoSize = True
        Me.chkShowPrices.Checked = True
        Me.chkShowPrices.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowPrices.Location = New System.Drawing.Point(198, 10)
        Me.chkShowPrices.Name = "chkShowPrices"
        Me.chkShowPrices.Size = New System.Drawing.Size(95, 17)
        Me.chkShowPrices.TabIndex = 3
        Me.chkShowPrices.Text = "Show prices"
        Me.chkShowPrices.UseVisualStyleBackColor = True
        '
        'chkShowFinal
        '
        Me.chkShowFinal.AutoSize = True
        Me.chkShowFinal.Checked = True
        Me.chkShowFinal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowFinal.Location = New System.Drawing.Point(11, 47)
        Me.chkShowFinal.Name = "chkShowFinal"
        Me.chkShowFinal.Size = New System.Drawing.Size(138, 17)
        Me.chkShowFinal.TabIndex = 2
        Me.chkShowFinal.Text = "Show final products"
        Me.chkShowFinal.UseVisualStyleBackColor = True
        '
        'chkShowInspected
        '
        Me.chkShowInspected.AutoSize = True
        Me.chkShowInspected.Checked = True
        Me.chkShowInspected.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowInspected.Location = New System.Drawing.Point(11, 29)
        Me.chkShowInspected.Name = "chkShowInspected"
        Me.chkShowInspected.Size = New System.Drawing.Size(186, 17)
        Me.chkShowInspected.TabIndex = 1
        Me.chkShowInspected.Text = "Show intermediate products"
        Me.chkShowInspected.UseVisualStyleBackColor = True
        '
        'chkShowRaw
        '
        Me.chkShowRaw.AutoSize = True
        Me.chkShowRaw.Checked = True
        Me.chkShowRaw.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowRaw.Location = New System.Drawing.Point(11, 11)
        Me.chkShowRaw.Name = "chkShowRaw"
        Me.chkShowRaw.Size = New System.Drawing.Size(139, 17)
        Me.chkShowRaw.TabIndex = 0
        Me.chkShowRaw.Text = "Show raw materials"
        Me.chkShowRaw.UseVisualStyleBackColor = True
        '
        'splForecast
        '
        Me.splForecast.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.splForecast.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.splForecast.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splForecast.Location = New System.Drawing.Point(3, 193)
        Me.splForecast.Name = "splForecast"
        '
        'splForecast.Panel1
        '
        Me.splForecast.Panel1.Controls.Add(Me.flexForecast)
        '
        'splForecast.Panel2
        '
        Me.splForecast.Panel2.Controls.Add(Me.grpeInfo)
        Me.splForecast.Panel2MinSize = 22
        Me.splForecast.Size = New System.Drawing.Size(846, 363)
        Me.splForecast.SplitterDistance = 608
        Me.splForecast.SplitterWidth = 6
        Me.splForecast.TabIndex = 51
        '
        'grpeInfo
        '
        Me.grpeInfo.Controls.Add(Me.UltraExpandableGroupBoxPanel1)
        Me.grpeInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpeInfo.ExpandedSize = New System.Drawing.Size(230, 361)
        Me.grpeInfo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpeInfo.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.LeftOnBorder
        Me.grpeInfo.Location = New System.Drawing.Point(0, 0)
        Me.grpeInfo.Name = "grpeInfo"
        Me.grpeInfo.Size = New System.Drawing.Size(230, 361)
        Me.grpeInfo.TabIndex = 0
        Me.grpeInfo.Text = "Supporting information"
        Me.grpeInfo.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'UltraExpandableGroupBoxPanel1
        '
        Me.UltraExpandableGroupBoxPanel1.Controls.Add(Me.grpSummary)
        Me.UltraExpandableGroupBoxPanel1.Controls.Add(Me.grpTrends)
        Me.UltraExpandableGroupBoxPanel1.Controls.Add(Me.grpFunctions)
        Me.UltraExpandableGroupBoxPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraExpandableGroupBoxPanel1.Location = New System.Drawing.Point(3, 3)
        Me.UltraExpandableGroupBoxPanel1.Name = "UltraExpandableGroupBoxPanel1"
        Me.UltraExpandableGroupBoxPanel1.Size = New System.Drawing.Size(207, 355)
        Me.UltraExpandableGroupBoxPanel1.TabIndex = 0
        '
        'grpSummary
        '
        Me.grpSummary.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSummary.Controls.Add(Me.Label2)
        Me.grpSummary.Controls.Add(Me.txtSum)
        Me.grpSummary.Controls.Add(Me.Label1)
        Me.grpSummary.Controls.Add(Me.txtAvg)
        Me.grpSummary.Controls.Add(Me.lblOrderRef)
        Me.grpSummary.Controls.Add(Me.txtCount)
        Me.grpSummary.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSummary.Location = New System.Drawing.Point(0, 82)
        Me.grpSummary.Name = "grpSummary"
        Me.grpSummary.Size = New System.Drawing.Size(207, 62)
        Me.grpSummary.TabIndex = 19
        Me.grpSummary.TabStop = False
        Me.grpSummary.Text = "Selection Summary"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(6, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(30, 12)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Sum"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSum
        '
        Me.txtSum.Enabled = False
        Me.txtSum.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.txtSum.Location = New System.Drawing.Point(50, 39)
        Me.txtSum.Name = "txtSum"
        Me.txtSum.Size = New System.Drawing.Size(43, 19)
        Me.txtSum.TabIndex = 21
        Me.txtSum.Tag = "OrderRef"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(114, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(25, 12)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Avg"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAvg
        '
        Me.txtAvg.Enabled = False
        Me.txtAvg.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.txtAvg.Location = New System.Drawing.Point(145, 14)
        Me.txtAvg.Name = "txtAvg"
        Me.txtAvg.Size = New System.Drawing.Size(43, 19)
        Me.txtAvg.TabIndex = 19
        Me.txtAvg.Tag = "OrderRef"
        '
        'lblOrderRef
        '
        Me.lblOrderRef.AutoSize = True
        Me.lblOrderRef.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.lblOrderRef.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOrderRef.Location = New System.Drawing.Point(6, 17)
        Me.lblOrderRef.Name = "lblOrderRef"
        Me.lblOrderRef.Size = New System.Drawing.Size(38, 12)
        Me.lblOrderRef.TabIndex = 18
        Me.lblOrderRef.Text = "Count"
        Me.lblOrderRef.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCount
        '
        Me.txtCount.Enabled = False
        Me.txtCount.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.txtCount.Location = New System.Drawing.Point(50, 14)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(43, 19)
        Me.txtCount.TabIndex = 17
        Me.txtCount.Tag = "OrderRef"
        '
        'grpTrends
        '
        Me.grpTrends.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpTrends.Controls.Add(Me.splTrends)
        Me.grpTrends.Controls.Add(Me.cboTrendShow)
        Me.grpTrends.Controls.Add(Me.lblTrendTo)
        Me.grpTrends.Controls.Add(Me.lblTrendFrom)
        Me.grpTrends.Controls.Add(Me.dtpTrendTo)
        Me.grpTrends.Controls.Add(Me.dtpTrendFrom)
        Me.grpTrends.Controls.Add(Me.cboTrendOrders)
        Me.grpTrends.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpTrends.Location = New System.Drawing.Point(0, 150)
        Me.grpTrends.Name = "grpTrends"
        Me.grpTrends.Size = New System.Drawing.Size(207, 202)
        Me.grpTrends.TabIndex = 1
        Me.grpTrends.TabStop = False
        Me.grpTrends.Text = "Sales Trends"
        '
        'splTrends
        '
        Me.splTrends.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.splTrends.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splTrends.Location = New System.Drawing.Point(0, 130)
        Me.splTrends.Name = "splTrends"
        Me.splTrends.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splTrends.Panel1
        '
        Me.splTrends.Panel1.Controls.Add(Me.flexTrends)
        '
        'splTrends.Panel2
        '
        Me.splTrends.Panel2.Controls.Add(Me.chart)
        Me.splTrends.Size = New System.Drawing.Size(204, 72)
        Me.splTrends.SplitterDistance = 33
        Me.splTrends.TabIndex = 53
        '
        'flexTrends
        '
        Me.flexTrends.ColumnInfo = "0,0,0,0,0,75,Columns:"
        Me.flexTrends.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexTrends.Font = New System.Drawing.Font("Verdana", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flexTrends.Location = New System.Drawing.Point(0, 0)
        Me.flexTrends.Name = "flexTrends"
        Me.flexTrends.Rows.Count = 0
        Me.flexTrends.Rows.DefaultSize = 15
        Me.flexTrends.Rows.Fixed = 0
        Me.flexTrends.Size = New System.Drawing.Size(202, 31)
        Me.flexTrends.StyleInfo = resources.GetString("flexTrends.StyleInfo")
        Me.flexTrends.TabIndex = 50
        '
        'chart
        '
        Me.chart.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chart.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chart.Location = New System.Drawing.Point(0, 0)
        Me.chart.Name = "chart"
        Me.chart.PropBag = resources.GetString("chart.PropBag")
        Me.chart.Size = New System.Drawing.Size(202, 33)
        Me.chart.TabIndex = 51
        '
        'cboTrendShow
        '
        Me.cboTrendShow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTrendShow.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat3D
        Me.cboTrendShow.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboTrendShow.ColumnNum = 1
        Me.cboTrendShow.ColumnWidth = "121"
        Me.cboTrendShow.DisplayMember = "Text"
        Me.cboTrendShow.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboTrendShow.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboTrendShow.DropDownForeColor = System.Drawing.Color.Black
        Me.cboTrendShow.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownCombo
        Me.cboTrendShow.DropDownWidth = 141
        Me.cboTrendShow.GridLineColor = System.Drawing.Color.LightGray
        Me.cboTrendShow.GridLineHorizontal = False
        Me.cboTrendShow.GridLineVertical = False
        Me.cboTrendShow.LimitToList = True
        Me.cboTrendShow.LoadingType = RentaRio.FlatComboBox.ComboDataSource.FromSQL
        Me.cboTrendShow.Location = New System.Drawing.Point(6, 48)
        Me.cboTrendShow.ManagingFastMouseMoving = True
        Me.cboTrendShow.ManagingFastMouseMovingInterval = 30
        Me.cboTrendShow.Name = "cboTrendShow"
        Me.cboTrendShow.Size = New System.Drawing.Size(195, 22)
        Me.cboTrendShow.TabIndex = 52
        '
        'lblTrendTo
        '
        Me.lblTrendTo.AutoSize = True
        Me.lblTrendTo.Location = New System.Drawing.Point(32, 107)
        Me.lblTrendTo.Name = "lblTrendTo"
        Me.lblTrendTo.Size = New System.Drawing.Size(28, 13)
        Me.lblTrendTo.TabIndex = 19
        Me.lblTrendTo.Text = "and"
        '
        'lblTrendFrom
        '
        Me.lblTrendFrom.AutoSize = True
        Me.lblTrendFrom.Location = New System.Drawing.Point(6, 80)
        Me.lblTrendFrom.Name = "lblTrendFrom"
        Me.lblTrendFrom.Size = New System.Drawing.Size(56, 13)
        Me.lblTrendFrom.TabIndex = 18
        Me.lblTrendFrom.Text = "Between"
        '
        'dtpTrendTo
        '
        Me.dtpTrendTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpTrendTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTrendTo.Location = New System.Drawing.Point(66, 103)
        Me.dtpTrendTo.Name = "dtpTrendTo"
        Me.dtpTrendTo.Size = New System.Drawing.Size(135, 21)
        Me.dtpTrendTo.TabIndex = 17
        '
        'dtpTrendFrom
        '
        Me.dtpTrendFrom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpTrendFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTrendFrom.Location = New System.Drawing.Point(66, 76)
        Me.dtpTrendFrom.Name = "dtpTrendFrom"
        Me.dtpTrendFrom.Size = New System.Drawing.Size(135, 21)
        Me.dtpTrendFrom.TabIndex = 16
        '
        'cboTrendOrders
        '
        Me.cboTrendOrders.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTrendOrders.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat3D
        Me.cboTrendOrders.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboTrendOrders.ColumnNum = 1
        Me.cboTrendOrders.ColumnWidth = "121"
        Me.cboTrendOrders.DisplayMember = "Text"
        Me.cboTrendOrders.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboTrendOrders.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboTrendOrders.DropDownForeColor = System.Drawing.Color.Black
        Me.cboTrendOrders.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownCombo
        Me.cboTrendOrders.DropDownWidth = 141
        Me.cboTrendOrders.GridLineColor = System.Drawing.Color.LightGray
        Me.cboTrendOrders.GridLineHorizontal = False
        Me.cboTrendOrders.GridLineVertical = False
        Me.cboTrendOrders.LimitToList = True
        Me.cboTrendOrders.LoadingType = RentaRio.FlatComboBox.ComboDataSource.FromSQL
        Me.cboTrendOrders.Location = New System.Drawing.Point(6, 20)
        Me.cboTrendOrders.ManagingFastMouseMoving = True
        Me.cboTrendOrders.ManagingFastMouseMovingInterval = 30
        Me.cboTrendOrders.Name = "cboTrendOrders"
        Me.cboTrendOrders.Size = New System.Drawing.Size(195, 22)
        Me.cboTrendOrders.TabIndex = 14
        '
        'grpFunctions
        '
        Me.grpFunctions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFunctions.Controls.Add(Me.btnFunction)
        Me.grpFunctions.Controls.Add(Me.dtpFunction)
        Me.grpFunctions.Controls.Add(Me.cboFunctions)
        Me.grpFunctions.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpFunctions.Location = New System.Drawing.Point(0, 0)
        Me.grpFunctions.Name = "grpFunctions"
        Me.grpFunctions.Size = New System.Drawing.Size(207, 77)
        Me.grpFunctions.TabIndex = 0
        Me.grpFunctions.TabStop = False
        Me.grpFunctions.Text = "Fill functions"
        '
        'btnFunction
        '
        Me.btnFunction.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFunction.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnFunction.BorderColor = System.Drawing.SystemColors.Control
        Me.btnFunction.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnFunction.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnFunction.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnFunction.Location = New System.Drawing.Point(147, 48)
        Me.btnFunction.Name = "btnFunction"
        Me.btnFunction.Size = New System.Drawing.Size(54, 21)
        Me.btnFunction.TabIndex = 16
        Me.btnFunction.TabStop = False
        Me.btnFunction.Text = "Go"
        Me.btnFunction.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dtpFunction
        '
        Me.dtpFunction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpFunction.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFunction.Location = New System.Drawing.Point(6, 48)
        Me.dtpFunction.Name = "dtpFunction"
        Me.dtpFunction.Size = New System.Drawing.Size(135, 21)
        Me.dtpFunction.TabIndex = 15
        '
        'cboFunctions
        '
        Me.cboFunctions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboFunctions.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat3D
        Me.cboFunctions.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboFunctions.ColumnNum = 1
        Me.cboFunctions.ColumnWidth = "121"
        Me.cboFunctions.DisplayMember = "Text"
        Me.cboFunctions.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboFunctions.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboFunctions.DropDownForeColor = System.Drawing.Color.Black
        Me.cboFunctions.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownCombo
        Me.cboFunctions.DropDownWidth = 141
        Me.cboFunctions.GridLineColor = System.Drawing.Color.LightGray
        Me.cboFunctions.GridLineHorizontal = False
        Me.cboFunctions.GridLineVertical = False
        Me.cboFunctions.LimitToList = True
        Me.cboFunctions.LoadingType = RentaRio.FlatComboBox.ComboDataSource.FromSQL
        Me.cboFunctions.Location = New System.Drawing.Point(6, 20)
        Me.cboFunctions.ManagingFastMouseMoving = True
        Me.cboFunctions.ManagingFastMouseMovingInterval = 30
        Me.cboFunctions.Name = "cboFunctions"
        Me.cboFunctions.Size = New System.Drawing.Size(195, 22)
        Me.cboFunctions.TabIndex = 13
        '
        'frmSalesForecast
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(852, 568)
        Me.Controls.Add(Me.splForecast)
        Me.Controls.Add(Me.grpStockCodes)
        Me.Controls.Add(Me.grpDates)
        Me.Controls.Add(Me.grpButtons)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmSalesForecast"
        Me.ShowInTaskbar = False
        Me.Text = "Enter Sales Forecast"
        CType(Me.flexForecast, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDates.ResumeLayout(False)
        Me.grpButtons.ResumeLayout(False)
        Me.grpStockCodes.ResumeLayout(False)
        Me.grpStockCodes.PerformLayout()
        Me.splForecast.Panel1.ResumeLayout(False)
        Me.splForecast.Panel2.ResumeLayout(False)
        Me.splForecast.ResumeLayout(False)
        CType(Me.grpeInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpeInfo.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel1.ResumeLayout(False)
        Me.grpSummary.ResumeLayout(False)
        Me.grpSummary.PerformLayout()
        Me.grpTrends.ResumeLayout(False)
        Me.grpTrends.PerformLayout()
        Me.splTrends.Panel1.ResumeLayout(False)
        Me.splTrends.Panel2.ResumeLayout(False)
        Me.splTrends.ResumeLayout(False)
        CType(Me.flexTrends, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFunctions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class

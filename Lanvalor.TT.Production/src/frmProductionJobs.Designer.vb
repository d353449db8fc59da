<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProductionJobs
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProductionJobs))
        Me.splContainer = New System.Windows.Forms.SplitContainer
        Me.lblShowStatus = New System.Windows.Forms.Label
        Me.cboShowStatus = New RentaRio.FlatComboBox
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblDateFrom = New System.Windows.Forms.Label
        Me.flexPrevious = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.flexItems = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpOrder = New System.Windows.Forms.GroupBox
        Me.chkCustomerSpecific = New System.Windows.Forms.CheckBox
        Me.lblTeam = New System.Windows.Forms.Label
        Me.cboTeam = New RentaRio.FlatComboBox
        Me.lblCustomer = New System.Windows.Forms.Label
        Me.cboCustomer = New RentaRio.FlatComboBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.cboStatus = New RentaRio.FlatComboBox
        Me.lblPriority = New System.Windows.Forms.Label
        Me.cboPriority = New RentaRio.FlatComboBox
        Me.lblDUDate = New System.Windows.Forms.Label
        Me.dtpDUDate = New System.Windows.Forms.DateTimePicker
        Me.lblDepotDate = New System.Windows.Forms.Label
        Me.dtpDepotDate = New System.Windows.Forms.DateTimePicker
        Me.lblStockCode = New System.Windows.Forms.Label
        Me.cboStockCode = New RentaRio.FlatComboBox
        Me.lblPackout = New System.Windows.Forms.Label
        Me.txtPackout = New System.Windows.Forms.TextBox
        Me.lblQuantity = New System.Windows.Forms.Label
        Me.txtQuantity = New System.Windows.Forms.TextBox
        Me.lblFinish = New System.Windows.Forms.Label
        Me.dtpFinish = New System.Windows.Forms.DateTimePicker
        Me.lblOrderRef = New System.Windows.Forms.Label
        Me.txtJobRef = New System.Windows.Forms.TextBox
        Me.lblLocation = New System.Windows.Forms.Label
        Me.cboLocation = New RentaRio.FlatComboBox
        Me.lblProductionJob = New System.Windows.Forms.Label
        Me.txtComments = New System.Windows.Forms.TextBox
        Me.lblComments = New System.Windows.Forms.Label
        Me.lblStart = New System.Windows.Forms.Label
        Me.dtpStart = New System.Windows.Forms.DateTimePicker
        Me.lblNo = New System.Windows.Forms.Label
        Me.toolStripProduction = New System.Windows.Forms.ToolStrip
        Me.tbtnNew = New System.Windows.Forms.ToolStripButton
        Me.tbtnSave = New System.Windows.Forms.ToolStripButton
        Me.tbtnPrint = New System.Windows.Forms.ToolStripButton
        Me.tbtnDelete = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tbtnCopy = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.btnCopyFromSales = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.tbtnActualStockCodeSetup = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.tbtnClose = New System.Windows.Forms.ToolStripButton
        Me.splContainer.Panel1.SuspendLayout()
        Me.splContainer.Panel2.SuspendLayout()
        Me.splContainer.SuspendLayout()
        CType(Me.flexPrevious, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.flexItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOrder.SuspendLayout()
        Me.toolStripProduction.SuspendLayout()
        Me.SuspendLayout()
        '
        'splContainer
        '
        Me.splContainer.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.splContainer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splContainer.Location = New System.Drawing.Point(0, 0)
        Me.splContainer.Name = "splContainer"
        '
        'splContainer.Panel1
        '
        Me.splContainer.Panel1.Controls.Add(Me.lblShowStatus)
        Me.splContainer.Panel1.Controls.Add(Me.cboShowStatus)
        Me.splContainer.Panel1.Controls.Add(Me.dtpTo)
        Me.splContainer.Panel1.Controls.Add(Me.dtpFrom)
        Me.splContainer.Panel1.Controls.Add(Me.lblTo)
        Me.splContainer.Panel1.Controls.Add(Me.lblDateFrom)
        Me.splContainer.Panel1.Controls.Add(Me.flexPrevious)
        '
        'splContainer.Panel2
        '
        Me.splContainer.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.splContainer.Panel2.Controls.Add(Me.flexItems)
        Me.splContainer.Panel2.Controls.Add(Me.grpOrder)
        Me.splContainer.Panel2.Controls.Add(Me.toolStripProduction)
        Me.splContainer.Size = New System.Drawing.Size(728, 448)
        Me.splContainer.SplitterDistance = 212
        Me.splContainer.SplitterWidth = 6
        Me.splContainer.TabIndex = 0
        '
        'lblShowStatus
        '
        Me.lblShowStatus.AutoSize = True
        Me.lblShowStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblShowStatus.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblShowStatus.Location = New System.Drawing.Point(-1, 94)
        Me.lblShowStatus.Name = "lblShowStatus"
        Me.lblShowStatus.Size = New System.Drawing.Size(76, 13)
        Me.lblShowStatus.TabIndex = 9
        Me.lblShowStatus.Text = "Show status"
        '
        'cboShowStatus
        '
        Me.cboShowStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboShowStatus.BorderStyle = RentaRio.FlatComboBox.BorderType.SingleBorder
        Me.cboShowStatus.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboShowStatus.ColumnNum = 1
        Me.cboShowStatus.ColumnWidth = "121"
        Me.cboShowStatus.DisplayMember = "Text"
        Me.cboShowStatus.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboShowStatus.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboShowStatus.DropDownForeColor = System.Drawing.Color.Black
        Me.cboShowStatus.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboShowStatus.DropDownWidth = 141
        Me.cboShowStatus.GridLineColor = System.Drawing.Color.LightGray
        Me.cboShowStatus.GridLineHorizontal = False
        Me.cboShowStatus.GridLineVertical = False
        Me.cboShowStatus.LimitToList = True
        Me.cboShowStatus.LoadingType = RentaRio.FlatComboBox.ComboDataSource.FromControl
        Me.cboShowStatus.Location = New System.Drawing.Point(3, 112)
        Me.cboShowStatus.ManagingFastMouseMoving = True
        Me.cboShowStatus.ManagingFastMouseMovingInterval = 30
        Me.cboShowStatus.Name = "cboShowStatus"
        Me.cboShowStatus.Size = New System.Drawing.Size(204, 22)
        Me.cboShowStatus.TabIndex = 8
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(3, 66)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(118, 21)
        Me.dtpTo.TabIndex = 3
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(3, 25)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(118, 21)
        Me.dtpFrom.TabIndex = 1
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.BackColor = System.Drawing.Color.Transparent
        Me.lblTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTo.Location = New System.Drawing.Point(0, 50)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(21, 13)
        Me.lblTo.TabIndex = 2
        Me.lblTo.Text = "To"
        '
        'lblDateFrom
        '
        Me.lblDateFrom.AutoSize = True
        Me.lblDateFrom.BackColor = System.Drawing.Color.Transparent
        Me.lblDateFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDateFrom.Location = New System.Drawing.Point(0, 9)
        Me.lblDateFrom.Name = "lblDateFrom"
        Me.lblDateFrom.Size = New System.Drawing.Size(69, 13)
        Me.lblDateFrom.TabIndex = 0
        Me.lblDateFrom.Text = "Show from"
        '
        'flexPrevious
        '
        Me.flexPrevious.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexPrevious.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexPrevious.Location = New System.Drawing.Point(0, 140)
        Me.flexPrevious.Name = "flexPrevious"
        Me.flexPrevious.Rows.Count = 0
        Me.flexPrevious.Rows.DefaultSize = 20
        Me.flexPrevious.Rows.Fixed = 0
        Me.flexPrevious.Size = New System.Drawing.Size(209, 307)
        Me.flexPrevious.StyleInfo = resources.GetString("flexPrevious.StyleInfo")
        Me.flexPrevious.TabIndex = 4
        '
        'flexItems
        '
        Me.flexItems.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexItems.Location = New System.Drawing.Point(0, 373)
        Me.flexItems.Name = "flexItems"
        Me.flexItems.Rows.Count = 0
        Me.flexItems.Rows.DefaultSize = 20
        Me.flexItems.Rows.Fixed = 0
        Me.flexItems.Size = New System.Drawing.Size(508, 73)
        Me.flexItems.StyleInfo = resources.GetString("flexItems.StyleInfo")
        Me.flexItems.TabIndex = 0
        '
        'grpOrder
        '
        Me.grpOrder.Controls.Add(Me.chkCustomerSpecific)
        Me.grpOrder.Controls.Add(Me.lblTeam)
        Me.grpOrder.Controls.Add(Me.cboTeam)
        Me.grpOrder.Controls.Add(Me.lblCustomer)
        Me.grpOrder.Controls.Add(Me.cboCustomer)
        Me.grpOrder.Controls.Add(Me.lblStatus)
        Me.grpOrder.Controls.Add(Me.cboStatus)
        Me.grpOrder.Controls.Add(Me.lblPriority)
        Me.grpOrder.Controls.Add(Me.cboPriority)
        Me.grpOrder.Controls.Add(Me.lblDUDate)
        Me.grpOrder.Controls.Add(Me.dtpDUDate)
        Me.grpOrder.Controls.Add(Me.lblDepotDate)
        Me.grpOrder.Controls.Add(Me.dtpDepotDate)
        Me.grpOrder.Controls.Add(Me.lblStockCode)
        Me.grpOrder.Controls.Add(Me.cboStockCode)
        Me.grpOrder.Controls.Add(Me.lblPackout)
        Me.grpOrder.Controls.Add(Me.txtPackout)
        Me.grpOrder.Controls.Add(Me.lblQuantity)
        Me.grpOrder.Controls.Add(Me.txtQuantity)
        Me.grpOrder.Controls.Add(Me.lblFinish)
        Me.grpOrder.Controls.Add(Me.dtpFinish)
        Me.grpOrder.Controls.Add(Me.lblOrderRef)
        Me.grpOrder.Controls.Add(Me.txtJobRef)
        Me.grpOrder.Controls.Add(Me.lblLocation)
        Me.grpOrder.Controls.Add(Me.cboLocation)
        Me.grpOrder.Controls.Add(Me.lblProductionJob)
        Me.grpOrder.Controls.Add(Me.txtComments)
        Me.grpOrder.Controls.Add(Me.lblComments)
        Me.grpOrder.Controls.Add(Me.lblStart)
        Me.grpOrder.Controls.Add(Me.dtpStart)
        Me.grpOrder.Controls.Add(Me.lblNo)
        Me.grpOrder.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpOrder.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.grpOrder.Location = New System.Drawing.Point(0, 25)
        Me.grpOrder.Name = "grpOrder"
        Me.grpOrder.Size = New System.Drawing.Size(508, 348)
        Me.grpOrder.TabIndex = 2
        Me.grpOrder.TabStop = False
        Me.grpOrder.Text = "Production Job Details"
        '
        'chkCustomerSpecific
        '
        Me.chkCustomerSpecific.AutoSize = True
        Me.chkCustomerSpecific.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkCustomerSpecific.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkCustomerSpecific.Location = New System.Drawing.Point(118, 326)
        Me.chkCustomerSpecific.Name = "chkCustomerSpecific"
        Me.chkCustomerSpecific.Size = New System.Drawing.Size(195, 17)
        Me.chkCustomerSpecific.TabIndex = 30
        Me.chkCustomerSpecific.Text = "Show customer products only"
        Me.chkCustomerSpecific.UseVisualStyleBackColor = True
        '
        'lblTeam
        '
        Me.lblTeam.AutoSize = True
        Me.lblTeam.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblTeam.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTeam.Location = New System.Drawing.Point(13, 152)
        Me.lblTeam.Name = "lblTeam"
        Me.lblTeam.Size = New System.Drawing.Size(100, 13)
        Me.lblTeam.TabIndex = 12
        Me.lblTeam.Text = "Production team"
        Me.lblTeam.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboTeam
        '
        Me.cboTeam.BorderStyle = RentaRio.FlatComboBox.BorderType.SingleBorder
        Me.cboTeam.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboTeam.ColumnNum = 1
        Me.cboTeam.ColumnWidth = "121"
        Me.cboTeam.DisplayMember = "Text"
        Me.cboTeam.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboTeam.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboTeam.DropDownForeColor = System.Drawing.Color.Black
        Me.cboTeam.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboTeam.DropDownWidth = 141
        Me.cboTeam.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboTeam.GridLineColor = System.Drawing.Color.LightGray
        Me.cboTeam.GridLineHorizontal = False
        Me.cboTeam.GridLineVertical = False
        Me.cboTeam.LimitToList = True
        Me.cboTeam.LoadingType = RentaRio.FlatComboBox.ComboDataSource.FromControl
        Me.cboTeam.Location = New System.Drawing.Point(118, 147)
        Me.cboTeam.ManagingFastMouseMoving = True
        Me.cboTeam.ManagingFastMouseMovingInterval = 30
        Me.cboTeam.Name = "cboTeam"
        Me.cboTeam.Size = New System.Drawing.Size(227, 22)
        Me.cboTeam.TabIndex = 13
        Me.cboTeam.Tag = "UserGroupID"
        '
        'lblCustomer
        '
        Me.lblCustomer.AutoSize = True
        Me.lblCustomer.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblCustomer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCustomer.Location = New System.Drawing.Point(50, 70)
        Me.lblCustomer.Name = "lblCustomer"
        Me.lblCustomer.Size = New System.Drawing.Size(63, 13)
        Me.lblCustomer.TabIndex = 4
        Me.lblCustomer.Text = "Customer"
        Me.lblCustomer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboCustomer
        '
        Me.cboCustomer.BorderStyle = RentaRio.FlatComboBox.BorderType.SingleBorder
        Me.cboCustomer.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboCustomer.ColumnNum = 1
        Me.cboCustomer.ColumnWidth = "121"
        Me.cboCustomer.DisplayMember = "Text"
        Me.cboCustomer.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboCustomer.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboCustomer.DropDownForeColor = System.Drawing.Color.Black
        Me.cboCustomer.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboCustomer.DropDownWidth = 141
        Me.cboCustomer.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboCustomer.GridLineColor = System.Drawing.Color.LightGray
        Me.cboCustomer.GridLineHorizontal = False
        Me.cboCustomer.GridLineVertical = False
        Me.cboCustomer.LimitToList = True
        Me.cboCustomer.LoadingType = RentaRio.FlatComboBox.ComboDataSource.FromControl
        Me.cboCustomer.Location = New System.Drawing.Point(118, 65)
        Me.cboCustomer.ManagingFastMouseMoving = True
        Me.cboCustomer.ManagingFastMouseMovingInterval = 30
        Me.cboCustomer.Name = "cboCustomer"
        Me.cboCustomer.Size = New System.Drawing.Size(227, 22)
        Me.cboCustomer.TabIndex = 5
        Me.cboCustomer.Tag = "CustomerID"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblStatus.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStatus.Location = New System.Drawing.Point(48, 261)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(64, 13)
        Me.lblStatus.TabIndex = 24
        Me.lblStatus.Text = "Job status"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboStatus
        '
        Me.cboStatus.BorderStyle = RentaRio.FlatComboBox.BorderType.SingleBorder
        Me.cboStatus.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStatus.ColumnNum = 1
        Me.cboStatus.ColumnWidth = "121"
        Me.cboStatus.DisplayMember = "Text"
        Me.cboStatus.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStatus.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStatus.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStatus.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboStatus.DropDownWidth = 141
        Me.cboStatus.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboStatus.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStatus.GridLineHorizontal = False
        Me.cboStatus.GridLineVertical = False
        Me.cboStatus.LimitToList = True
        Me.cboStatus.LoadingType = RentaRio.FlatComboBox.ComboDataSource.FromControl
        Me.cboStatus.Location = New System.Drawing.Point(118, 257)
        Me.cboStatus.ManagingFastMouseMoving = True
        Me.cboStatus.ManagingFastMouseMovingInterval = 30
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(153, 22)
        Me.cboStatus.TabIndex = 25
        Me.cboStatus.Tag = "JobStatus"
        '
        'lblPriority
        '
        Me.lblPriority.AutoSize = True
        Me.lblPriority.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPriority.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPriority.Location = New System.Drawing.Point(298, 261)
        Me.lblPriority.Name = "lblPriority"
        Me.lblPriority.Size = New System.Drawing.Size(48, 13)
        Me.lblPriority.TabIndex = 26
        Me.lblPriority.Text = "Priority"
        Me.lblPriority.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboPriority
        '
        Me.cboPriority.BorderStyle = RentaRio.FlatComboBox.BorderType.SingleBorder
        Me.cboPriority.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboPriority.ColumnNum = 1
        Me.cboPriority.ColumnWidth = "121"
        Me.cboPriority.DisplayMember = "Text"
        Me.cboPriority.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboPriority.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboPriority.DropDownForeColor = System.Drawing.Color.Black
        Me.cboPriority.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboPriority.DropDownWidth = 141
        Me.cboPriority.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboPriority.GridLineColor = System.Drawing.Color.LightGray
        Me.cboPriority.GridLineHorizontal = False
        Me.cboPriority.GridLineVertical = False
        Me.cboPriority.LimitToList = True
        Me.cboPriority.LoadingType = RentaRio.FlatComboBox.ComboDataSource.FromControl
        Me.cboPriority.Location = New System.Drawing.Point(352, 257)
        Me.cboPriority.ManagingFastMouseMoving = True
        Me.cboPriority.ManagingFastMouseMovingInterval = 30
        Me.cboPriority.Name = "cboPriority"
        Me.cboPriority.Size = New System.Drawing.Size(112, 22)
        Me.cboPriority.TabIndex = 27
        Me.cboPriority.Tag = "Priority"
        '
        'lblDUDate
        '
        Me.lblDUDate.AutoSize = True
        Me.lblDUDate.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblDUDate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDUDate.Location = New System.Drawing.Point(269, 234)
        Me.lblDUDate.Name = "lblDUDate"
        Me.lblDUDate.Size = New System.Drawing.Size(77, 13)
        Me.lblDUDate.TabIndex = 22
        Me.lblDUDate.Text = "Display until"
        Me.lblDUDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpDUDate
        '
        Me.dtpDUDate.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.dtpDUDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDUDate.Location = New System.Drawing.Point(352, 230)
        Me.dtpDUDate.Name = "dtpDUDate"
        Me.dtpDUDate.ShowCheckBox = True
        Me.dtpDUDate.Size = New System.Drawing.Size(112, 21)
        Me.dtpDUDate.TabIndex = 23
        Me.dtpDUDate.Tag = "DUDate"
        '
        'lblDepotDate
        '
        Me.lblDepotDate.AutoSize = True
        Me.lblDepotDate.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblDepotDate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDepotDate.Location = New System.Drawing.Point(42, 234)
        Me.lblDepotDate.Name = "lblDepotDate"
        Me.lblDepotDate.Size = New System.Drawing.Size(70, 13)
        Me.lblDepotDate.TabIndex = 20
        Me.lblDepotDate.Text = "Depot date"
        Me.lblDepotDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpDepotDate
        '
        Me.dtpDepotDate.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.dtpDepotDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDepotDate.Location = New System.Drawing.Point(118, 230)
        Me.dtpDepotDate.Name = "dtpDepotDate"
        Me.dtpDepotDate.ShowCheckBox = True
        Me.dtpDepotDate.Size = New System.Drawing.Size(112, 21)
        Me.dtpDepotDate.TabIndex = 21
        Me.dtpDepotDate.Tag = "DepotDate"
        '
        'lblStockCode
        '
        Me.lblStockCode.AutoSize = True
        Me.lblStockCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblStockCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStockCode.Location = New System.Drawing.Point(9, 180)
        Me.lblStockCode.Name = "lblStockCode"
        Me.lblStockCode.Size = New System.Drawing.Size(104, 13)
        Me.lblStockCode.TabIndex = 14
        Me.lblStockCode.Text = "Input Stock code"
        Me.lblStockCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboStockCode
        '
        Me.cboStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.SingleBorder
        Me.cboStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockCode.ColumnNum = 1
        Me.cboStockCode.ColumnWidth = "121"
        Me.cboStockCode.DisplayMember = "Text"
        Me.cboStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboStockCode.DropDownWidth = 141
        Me.cboStockCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockCode.GridLineHorizontal = False
        Me.cboStockCode.GridLineVertical = False
        Me.cboStockCode.LimitToList = True
        Me.cboStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.FromControl
        Me.cboStockCode.Location = New System.Drawing.Point(118, 175)
        Me.cboStockCode.ManagingFastMouseMoving = True
        Me.cboStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboStockCode.Name = "cboStockCode"
        Me.cboStockCode.Size = New System.Drawing.Size(227, 22)
        Me.cboStockCode.TabIndex = 15
        Me.cboStockCode.Tag = "StockCodeID"
        '
        'lblPackout
        '
        Me.lblPackout.AutoSize = True
        Me.lblPackout.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPackout.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPackout.Location = New System.Drawing.Point(218, 206)
        Me.lblPackout.Name = "lblPackout"
        Me.lblPackout.Size = New System.Drawing.Size(128, 13)
        Me.lblPackout.TabIndex = 18
        Me.lblPackout.Text = "Estimated packout %"
        Me.lblPackout.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPackout
        '
        Me.txtPackout.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.txtPackout.Location = New System.Drawing.Point(352, 203)
        Me.txtPackout.Name = "txtPackout"
        Me.txtPackout.Size = New System.Drawing.Size(75, 21)
        Me.txtPackout.TabIndex = 19
        Me.txtPackout.Tag = "Packout"
        '
        'lblQuantity
        '
        Me.lblQuantity.AutoSize = True
        Me.lblQuantity.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblQuantity.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblQuantity.Location = New System.Drawing.Point(6, 206)
        Me.lblQuantity.Name = "lblQuantity"
        Me.lblQuantity.Size = New System.Drawing.Size(107, 13)
        Me.lblQuantity.TabIndex = 16
        Me.lblQuantity.Text = "Quantity required"
        Me.lblQuantity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtQuantity
        '
        Me.txtQuantity.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.txtQuantity.Location = New System.Drawing.Point(118, 203)
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(75, 21)
        Me.txtQuantity.TabIndex = 17
        Me.txtQuantity.Tag = "Quantity"
        '
        'lblFinish
        '
        Me.lblFinish.AutoSize = True
        Me.lblFinish.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblFinish.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblFinish.Location = New System.Drawing.Point(278, 124)
        Me.lblFinish.Name = "lblFinish"
        Me.lblFinish.Size = New System.Drawing.Size(68, 13)
        Me.lblFinish.TabIndex = 10
        Me.lblFinish.Text = "Finish time"
        Me.lblFinish.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpFinish
        '
        Me.dtpFinish.CustomFormat = ""
        Me.dtpFinish.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.dtpFinish.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFinish.Location = New System.Drawing.Point(352, 120)
        Me.dtpFinish.Name = "dtpFinish"
        Me.dtpFinish.Size = New System.Drawing.Size(153, 21)
        Me.dtpFinish.TabIndex = 11
        Me.dtpFinish.Tag = "FinishTime"
        '
        'lblOrderRef
        '
        Me.lblOrderRef.AutoSize = True
        Me.lblOrderRef.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblOrderRef.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOrderRef.Location = New System.Drawing.Point(66, 96)
        Me.lblOrderRef.Name = "lblOrderRef"
        Me.lblOrderRef.Size = New System.Drawing.Size(46, 13)
        Me.lblOrderRef.TabIndex = 6
        Me.lblOrderRef.Text = "Job ref"
        Me.lblOrderRef.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtJobRef
        '
        Me.txtJobRef.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.txtJobRef.Location = New System.Drawing.Point(118, 93)
        Me.txtJobRef.Name = "txtJobRef"
        Me.txtJobRef.Size = New System.Drawing.Size(153, 21)
        Me.txtJobRef.TabIndex = 7
        Me.txtJobRef.Tag = "JobRef"
        '
        'lblLocation
        '
        Me.lblLocation.AutoSize = True
        Me.lblLocation.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblLocation.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLocation.Location = New System.Drawing.Point(59, 42)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(54, 13)
        Me.lblLocation.TabIndex = 2
        Me.lblLocation.Text = "Location"
        Me.lblLocation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboLocation
        '
        Me.cboLocation.BorderStyle = RentaRio.FlatComboBox.BorderType.SingleBorder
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
        Me.cboLocation.LoadingType = RentaRio.FlatComboBox.ComboDataSource.FromControl
        Me.cboLocation.Location = New System.Drawing.Point(118, 37)
        Me.cboLocation.ManagingFastMouseMoving = True
        Me.cboLocation.ManagingFastMouseMovingInterval = 30
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(227, 22)
        Me.cboLocation.TabIndex = 3
        Me.cboLocation.Tag = "LocationID"
        '
        'lblProductionJob
        '
        Me.lblProductionJob.AutoSize = True
        Me.lblProductionJob.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblProductionJob.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblProductionJob.Location = New System.Drawing.Point(6, 17)
        Me.lblProductionJob.Name = "lblProductionJob"
        Me.lblProductionJob.Size = New System.Drawing.Size(107, 13)
        Me.lblProductionJob.TabIndex = 0
        Me.lblProductionJob.Text = "Production job no"
        Me.lblProductionJob.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtComments
        '
        Me.txtComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComments.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.txtComments.Location = New System.Drawing.Point(118, 285)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComments.Size = New System.Drawing.Size(387, 35)
        Me.txtComments.TabIndex = 29
        Me.txtComments.Tag = "Comments"
        '
        'lblComments
        '
        Me.lblComments.AutoSize = True
        Me.lblComments.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblComments.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblComments.Location = New System.Drawing.Point(44, 288)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.Size = New System.Drawing.Size(69, 13)
        Me.lblComments.TabIndex = 28
        Me.lblComments.Text = "Comments"
        Me.lblComments.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStart
        '
        Me.lblStart.AutoSize = True
        Me.lblStart.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblStart.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStart.Location = New System.Drawing.Point(49, 124)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(64, 13)
        Me.lblStart.TabIndex = 8
        Me.lblStart.Text = "Start time"
        Me.lblStart.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpStart
        '
        Me.dtpStart.CustomFormat = ""
        Me.dtpStart.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.dtpStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStart.Location = New System.Drawing.Point(118, 120)
        Me.dtpStart.Name = "dtpStart"
        Me.dtpStart.Size = New System.Drawing.Size(153, 21)
        Me.dtpStart.TabIndex = 9
        Me.dtpStart.Tag = "StartTime"
        '
        'lblNo
        '
        Me.lblNo.AutoSize = True
        Me.lblNo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblNo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblNo.Location = New System.Drawing.Point(115, 17)
        Me.lblNo.Name = "lblNo"
        Me.lblNo.Size = New System.Drawing.Size(78, 13)
        Me.lblNo.TabIndex = 1
        Me.lblNo.Text = "(Unknown)"
        Me.lblNo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'toolStripProduction
        '
        Me.toolStripProduction.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.toolStripProduction.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolStripProduction.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbtnNew, Me.tbtnSave, Me.tbtnPrint, Me.tbtnDelete, Me.ToolStripSeparator1, Me.tbtnCopy, Me.ToolStripSeparator2, Me.btnCopyFromSales, Me.ToolStripSeparator3, Me.tbtnActualStockCodeSetup, Me.toolStripSeparator, Me.tbtnClose})
        Me.toolStripProduction.Location = New System.Drawing.Point(0, 0)
        Me.toolStripProduction.Name = "toolStripProduction"
        Me.toolStripProduction.Size = New System.Drawing.Size(508, 25)
        Me.toolStripProduction.TabIndex = 0
        '
        'tbtnNew
        '
        Me.tbtnNew.ForeColor = System.Drawing.Color.DarkGreen
        Me.tbtnNew.Image = CType(resources.GetObject("tbtnNew.Image"), System.Drawing.Image)
        Me.tbtnNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnNew.Name = "tbtnNew"
        Me.tbtnNew.Size = New System.Drawing.Size(54, 22)
        Me.tbtnNew.Text = "&New"
        '
        'tbtnSave
        '
        Me.tbtnSave.ForeColor = System.Drawing.Color.MidnightBlue
        Me.tbtnSave.Image = CType(resources.GetObject("tbtnSave.Image"), System.Drawing.Image)
        Me.tbtnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnSave.Name = "tbtnSave"
        Me.tbtnSave.Size = New System.Drawing.Size(59, 22)
        Me.tbtnSave.Text = "&Save"
        '
        'tbtnPrint
        '
        Me.tbtnPrint.Image = CType(resources.GetObject("tbtnPrint.Image"), System.Drawing.Image)
        Me.tbtnPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnPrint.Name = "tbtnPrint"
        Me.tbtnPrint.Size = New System.Drawing.Size(58, 22)
        Me.tbtnPrint.Text = "&Print"
        '
        'tbtnDelete
        '
        Me.tbtnDelete.ForeColor = System.Drawing.Color.Brown
        Me.tbtnDelete.Image = CType(resources.GetObject("tbtnDelete.Image"), System.Drawing.Image)
        Me.tbtnDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnDelete.Name = "tbtnDelete"
        Me.tbtnDelete.Size = New System.Drawing.Size(69, 22)
        Me.tbtnDelete.Text = "&Delete"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tbtnCopy
        '
        Me.tbtnCopy.ForeColor = System.Drawing.Color.MidnightBlue
        Me.tbtnCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnCopy.Name = "tbtnCopy"
        Me.tbtnCopy.Size = New System.Drawing.Size(43, 22)
        Me.tbtnCopy.Text = "&Copy"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'btnCopyFromSales
        '
        Me.btnCopyFromSales.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnCopyFromSales.ForeColor = System.Drawing.Color.BlueViolet
        Me.btnCopyFromSales.Image = CType(resources.GetObject("btnCopyFromSales.Image"), System.Drawing.Image)
        Me.btnCopyFromSales.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCopyFromSales.Name = "btnCopyFromSales"
        Me.btnCopyFromSales.Size = New System.Drawing.Size(117, 22)
        Me.btnCopyFromSales.Text = "Copy from &Sales"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tbtnActualStockCodeSetup
        '
        Me.tbtnActualStockCodeSetup.ForeColor = System.Drawing.Color.DarkGreen
        Me.tbtnActualStockCodeSetup.Image = CType(resources.GetObject("tbtnActualStockCodeSetup.Image"), System.Drawing.Image)
        Me.tbtnActualStockCodeSetup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnActualStockCodeSetup.Name = "tbtnActualStockCodeSetup"
        Me.tbtnActualStockCodeSetup.Size = New System.Drawing.Size(185, 20)
        Me.tbtnActualStockCodeSetup.Text = "Actual stock code mixes"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'tbtnClose
        '
        Me.tbtnClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbtnClose.ForeColor = System.Drawing.Color.Maroon
        Me.tbtnClose.Image = CType(resources.GetObject("tbtnClose.Image"), System.Drawing.Image)
        Me.tbtnClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnClose.Name = "tbtnClose"
        Me.tbtnClose.Size = New System.Drawing.Size(46, 17)
        Me.tbtnClose.Text = "Close"
        '
        'frmProductionJobs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(728, 448)
        Me.Controls.Add(Me.splContainer)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmProductionJobs"
        Me.ShowInTaskbar = False
        Me.Text = "Production Jobs"
        Me.splContainer.Panel1.ResumeLayout(False)
        Me.splContainer.Panel1.PerformLayout()
        Me.splContainer.Panel2.ResumeLayout(False)
        Me.splContainer.Panel2.PerformLayout()
        Me.splContainer.ResumeLayout(False)
        CType(Me.flexPrevious, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.flexItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOrder.ResumeLayout(False)
        Me.grpOrder.PerformLayout()
        Me.toolStripProduction.ResumeLayout(False)
        Me.toolStripProduction.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents splContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblDateFrom As System.Windows.Forms.Label
    Friend WithEvents flexPrevious As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents flexItems As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpOrder As System.Windows.Forms.GroupBox
    Friend WithEvents lblOrderRef As System.Windows.Forms.Label
    Friend WithEvents txtJobRef As System.Windows.Forms.TextBox
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents cboLocation As RentaRio.FlatComboBox
    Friend WithEvents lblProductionJob As System.Windows.Forms.Label
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents lblComments As System.Windows.Forms.Label
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents dtpStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblNo As System.Windows.Forms.Label
    Friend WithEvents toolStripProduction As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblFinish As System.Windows.Forms.Label
    Friend WithEvents dtpFinish As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpDepotDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblStockCode As System.Windows.Forms.Label
    Friend WithEvents cboStockCode As RentaRio.FlatComboBox
    Friend WithEvents lblPackout As System.Windows.Forms.Label
    Friend WithEvents txtPackout As System.Windows.Forms.TextBox
    Friend WithEvents lblQuantity As System.Windows.Forms.Label
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents lblDUDate As System.Windows.Forms.Label
    Friend WithEvents dtpDUDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDepotDate As System.Windows.Forms.Label
    Friend WithEvents lblPriority As System.Windows.Forms.Label
    Friend WithEvents cboPriority As RentaRio.FlatComboBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cboStatus As RentaRio.FlatComboBox
    Friend WithEvents lblCustomer As System.Windows.Forms.Label
    Friend WithEvents cboCustomer As RentaRio.FlatComboBox
    Friend WithEvents tbtnActualStockCodeSetup As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblTeam As System.Windows.Forms.Label
    Friend WithEvents cboTeam As RentaRio.FlatComboBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblShowStatus As System.Windows.Forms.Label
    Friend WithEvents cboShowStatus As RentaRio.FlatComboBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnCopyFromSales As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents chkCustomerSpecific As System.Windows.Forms.CheckBox
End Class

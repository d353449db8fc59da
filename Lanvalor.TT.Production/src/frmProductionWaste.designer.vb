<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProductionWaste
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProductionWaste))
        Me.grpLocation = New System.Windows.Forms.GroupBox
        Me.cboJob = New RentaRio.FlatComboBox
        Me.cboLine = New RentaRio.FlatComboBox
        Me.cboLocation = New RentaRio.FlatComboBox
        Me.grpOptions = New System.Windows.Forms.GroupBox
        Me.btnClear = New System.Windows.Forms.Button
        Me.chkWeigh = New System.Windows.Forms.CheckBox
        Me.grpInfo = New System.Windows.Forms.GroupBox
        Me.flexInfo = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpWaste = New System.Windows.Forms.GroupBox
        Me.tlpDetails = New System.Windows.Forms.TableLayoutPanel
        Me.lnkGrossWeight = New System.Windows.Forms.LinkLabel
        Me.lblStockCode = New System.Windows.Forms.Label
        Me.cboStockCode = New RentaRio.FlatComboBox
        Me.cboPalletType = New RentaRio.FlatComboBox
        Me.cboUnitType = New RentaRio.FlatComboBox
        Me.txtQuantity = New System.Windows.Forms.TextBox
        Me.lblUnitType = New System.Windows.Forms.Label
        Me.lblPalletType = New System.Windows.Forms.Label
        Me.txtGrossWeight = New System.Windows.Forms.TextBox
        Me.txtNetWeight = New System.Windows.Forms.TextBox
        Me.lblNetWeight = New System.Windows.Forms.Label
        Me.lblWeightUnit = New System.Windows.Forms.Label
        Me.lblNetWeightUnit = New System.Windows.Forms.Label
        Me.lblQuantity = New System.Windows.Forms.Label
        Me.btnAccept = New System.Windows.Forms.Button
        Me.grpPrevious = New System.Windows.Forms.GroupBox
        Me.btnDelete = New System.Windows.Forms.Button
        Me.flexPrevious = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.COMScales = New System.IO.Ports.SerialPort(Me.components)
        Me.grpLocation.SuspendLayout()
        Me.grpOptions.SuspendLayout()
        Me.grpInfo.SuspendLayout()
        CType(Me.flexInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpWaste.SuspendLayout()
        Me.tlpDetails.SuspendLayout()
        Me.grpPrevious.SuspendLayout()
        CType(Me.flexPrevious, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpLocation
        '
        Me.grpLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpLocation.Controls.Add(Me.cboJob)
        Me.grpLocation.Controls.Add(Me.cboLine)
        Me.grpLocation.Controls.Add(Me.cboLocation)
        Me.grpLocation.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.grpLocation.Location = New System.Drawing.Point(3, 2)
        Me.grpLocation.Name = "grpLocation"
        Me.grpLocation.Size = New System.Drawing.Size(447, 141)
        Me.grpLocation.TabIndex = 0
        Me.grpLocation.TabStop = False
        Me.grpLocation.Text = "Location / Job / Line"
        '
        'cboJob
        '
        Me.cboJob.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboJob.BorderStyle = RentaRio.FlatComboBox.BorderType.FullBorder
        Me.cboJob.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboJob.ColumnNum = 1
        Me.cboJob.ColumnWidth = "400"
        Me.cboJob.DisplayMember = "Text"
        Me.cboJob.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboJob.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboJob.DropDownForeColor = System.Drawing.Color.Black
        Me.cboJob.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownNormal
        Me.cboJob.DropDownWidth = 420
        Me.cboJob.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.cboJob.GridLineColor = System.Drawing.Color.LightGray
        Me.cboJob.GridLineHorizontal = False
        Me.cboJob.GridLineVertical = False
        Me.cboJob.LimitToList = True
        Me.cboJob.LoadingType = RentaRio.FlatComboBox.ComboDataSource.CustomLoading
        Me.cboJob.Location = New System.Drawing.Point(3, 58)
        Me.cboJob.ManagingFastMouseMoving = True
        Me.cboJob.ManagingFastMouseMovingInterval = 30
        Me.cboJob.Name = "cboJob"
        Me.cboJob.Size = New System.Drawing.Size(441, 34)
        Me.cboJob.TabIndex = 1
        '
        'cboLine
        '
        Me.cboLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboLine.BorderStyle = RentaRio.FlatComboBox.BorderType.FullBorder
        Me.cboLine.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLine.ColumnNum = 1
        Me.cboLine.ColumnWidth = "300"
        Me.cboLine.DisplayMember = "Text"
        Me.cboLine.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLine.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboLine.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLine.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownNormal
        Me.cboLine.DropDownWidth = 320
        Me.cboLine.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.cboLine.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLine.GridLineHorizontal = False
        Me.cboLine.GridLineVertical = False
        Me.cboLine.LimitToList = True
        Me.cboLine.LoadingType = RentaRio.FlatComboBox.ComboDataSource.CustomLoading
        Me.cboLine.Location = New System.Drawing.Point(3, 98)
        Me.cboLine.ManagingFastMouseMoving = True
        Me.cboLine.ManagingFastMouseMovingInterval = 30
        Me.cboLine.Name = "cboLine"
        Me.cboLine.Size = New System.Drawing.Size(441, 34)
        Me.cboLine.TabIndex = 2
        '
        'cboLocation
        '
        Me.cboLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboLocation.BorderStyle = RentaRio.FlatComboBox.BorderType.FullBorder
        Me.cboLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLocation.ColumnNum = 1
        Me.cboLocation.ColumnWidth = "300"
        Me.cboLocation.DisplayMember = "Text"
        Me.cboLocation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLocation.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboLocation.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLocation.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownNormal
        Me.cboLocation.DropDownWidth = 320
        Me.cboLocation.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.cboLocation.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLocation.GridLineHorizontal = False
        Me.cboLocation.GridLineVertical = False
        Me.cboLocation.LimitToList = True
        Me.cboLocation.LoadingType = RentaRio.FlatComboBox.ComboDataSource.CustomLoading
        Me.cboLocation.Location = New System.Drawing.Point(3, 18)
        Me.cboLocation.ManagingFastMouseMoving = True
        Me.cboLocation.ManagingFastMouseMovingInterval = 30
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(441, 34)
        Me.cboLocation.TabIndex = 0
        '
        'grpOptions
        '
        Me.grpOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpOptions.Controls.Add(Me.btnClear)
        Me.grpOptions.Controls.Add(Me.chkWeigh)
        Me.grpOptions.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.grpOptions.Location = New System.Drawing.Point(456, 2)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(261, 104)
        Me.grpOptions.TabIndex = 2
        Me.grpOptions.TabStop = False
        Me.grpOptions.Text = "Options"
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Font = New System.Drawing.Font("Verdana", 14.25!)
        Me.btnClear.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClear.Location = New System.Drawing.Point(6, 58)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(249, 37)
        Me.btnClear.TabIndex = 1
        Me.btnClear.Text = "Clear Details"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'chkWeigh
        '
        Me.chkWeigh.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkWeigh.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkWeigh.Font = New System.Drawing.Font("Verdana", 14.25!)
        Me.chkWeigh.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkWeigh.Location = New System.Drawing.Point(6, 15)
        Me.chkWeigh.Name = "chkWeigh"
        Me.chkWeigh.Size = New System.Drawing.Size(249, 37)
        Me.chkWeigh.TabIndex = 0
        Me.chkWeigh.Text = "Auto-weigh"
        Me.chkWeigh.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkWeigh.UseVisualStyleBackColor = True
        '
        'grpInfo
        '
        Me.grpInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpInfo.Controls.Add(Me.flexInfo)
        Me.grpInfo.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.grpInfo.Location = New System.Drawing.Point(456, 112)
        Me.grpInfo.Name = "grpInfo"
        Me.grpInfo.Size = New System.Drawing.Size(261, 171)
        Me.grpInfo.TabIndex = 3
        Me.grpInfo.TabStop = False
        Me.grpInfo.Text = "Production Job Info"
        '
        'flexInfo
        '
        Me.flexInfo.ColumnInfo = "0,0,0,0,0,95,Columns:"
        Me.flexInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.flexInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexInfo.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.flexInfo.Location = New System.Drawing.Point(3, 18)
        Me.flexInfo.Name = "flexInfo"
        Me.flexInfo.Rows.Count = 0
        Me.flexInfo.Rows.DefaultSize = 19
        Me.flexInfo.Rows.Fixed = 0
        Me.flexInfo.ShowCellLabels = True
        Me.flexInfo.Size = New System.Drawing.Size(255, 150)
        Me.flexInfo.StyleInfo = resources.GetString("flexInfo.StyleInfo")
        Me.flexInfo.TabIndex = 0
        '
        'grpWaste
        '
        Me.grpWaste.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpWaste.Controls.Add(Me.tlpDetails)
        Me.grpWaste.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.grpWaste.Location = New System.Drawing.Point(4, 149)
        Me.grpWaste.Name = "grpWaste"
        Me.grpWaste.Size = New System.Drawing.Size(446, 254)
        Me.grpWaste.TabIndex = 1
        Me.grpWaste.TabStop = False
        Me.grpWaste.Text = "Waste product details"
        '
        'tlpDetails
        '
        Me.tlpDetails.ColumnCount = 3
        Me.tlpDetails.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.tlpDetails.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.tlpDetails.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.tlpDetails.Controls.Add(Me.lnkGrossWeight, 0, 4)
        Me.tlpDetails.Controls.Add(Me.lblStockCode, 0, 0)
        Me.tlpDetails.Controls.Add(Me.cboStockCode, 1, 0)
        Me.tlpDetails.Controls.Add(Me.cboPalletType, 1, 3)
        Me.tlpDetails.Controls.Add(Me.cboUnitType, 1, 1)
        Me.tlpDetails.Controls.Add(Me.txtQuantity, 1, 2)
        Me.tlpDetails.Controls.Add(Me.lblUnitType, 0, 1)
        Me.tlpDetails.Controls.Add(Me.lblPalletType, 0, 3)
        Me.tlpDetails.Controls.Add(Me.txtGrossWeight, 1, 4)
        Me.tlpDetails.Controls.Add(Me.txtNetWeight, 1, 5)
        Me.tlpDetails.Controls.Add(Me.lblNetWeight, 0, 5)
        Me.tlpDetails.Controls.Add(Me.lblWeightUnit, 2, 4)
        Me.tlpDetails.Controls.Add(Me.lblNetWeightUnit, 2, 5)
        Me.tlpDetails.Controls.Add(Me.lblQuantity, 0, 2)
        Me.tlpDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpDetails.Location = New System.Drawing.Point(3, 18)
        Me.tlpDetails.Name = "tlpDetails"
        Me.tlpDetails.RowCount = 6
        Me.tlpDetails.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpDetails.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpDetails.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpDetails.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpDetails.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpDetails.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpDetails.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpDetails.Size = New System.Drawing.Size(440, 233)
        Me.tlpDetails.TabIndex = 0
        '
        'lnkGrossWeight
        '
        Me.lnkGrossWeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkGrossWeight.DisabledLinkColor = System.Drawing.SystemColors.ControlLightLight
        Me.lnkGrossWeight.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lnkGrossWeight.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lnkGrossWeight.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkGrossWeight.Location = New System.Drawing.Point(3, 160)
        Me.lnkGrossWeight.Name = "lnkGrossWeight"
        Me.lnkGrossWeight.Size = New System.Drawing.Size(174, 36)
        Me.lnkGrossWeight.TabIndex = 45
        Me.lnkGrossWeight.TabStop = True
        Me.lnkGrossWeight.Text = "Gross weight"
        Me.lnkGrossWeight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStockCode
        '
        Me.lblStockCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStockCode.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblStockCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStockCode.Location = New System.Drawing.Point(3, 0)
        Me.lblStockCode.Name = "lblStockCode"
        Me.lblStockCode.Size = New System.Drawing.Size(174, 37)
        Me.lblStockCode.TabIndex = 0
        Me.lblStockCode.Text = "Stock code"
        Me.lblStockCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboStockCode
        '
        Me.cboStockCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.FullBorder
        Me.cboStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockCode.ColumnNum = 1
        Me.tlpDetails.SetColumnSpan(Me.cboStockCode, 2)
        Me.cboStockCode.ColumnWidth = "121"
        Me.cboStockCode.DisplayMember = "Text"
        Me.cboStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownNormal
        Me.cboStockCode.DropDownWidth = 141
        Me.cboStockCode.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockCode.GridLineHorizontal = False
        Me.cboStockCode.GridLineVertical = False
        Me.cboStockCode.LimitToList = True
        Me.cboStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.CustomLoading
        Me.cboStockCode.Location = New System.Drawing.Point(183, 3)
        Me.cboStockCode.ManagingFastMouseMoving = True
        Me.cboStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboStockCode.Name = "cboStockCode"
        Me.cboStockCode.Size = New System.Drawing.Size(254, 34)
        Me.cboStockCode.TabIndex = 1
        '
        'cboPalletType
        '
        Me.cboPalletType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboPalletType.BorderStyle = RentaRio.FlatComboBox.BorderType.FullBorder
        Me.cboPalletType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboPalletType.ColumnNum = 1
        Me.tlpDetails.SetColumnSpan(Me.cboPalletType, 2)
        Me.cboPalletType.ColumnWidth = "121"
        Me.cboPalletType.DisplayMember = "Text"
        Me.cboPalletType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboPalletType.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboPalletType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboPalletType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownNormal
        Me.cboPalletType.DropDownWidth = 141
        Me.cboPalletType.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboPalletType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboPalletType.GridLineHorizontal = False
        Me.cboPalletType.GridLineVertical = False
        Me.cboPalletType.LimitToList = True
        Me.cboPalletType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.CustomLoading
        Me.cboPalletType.Location = New System.Drawing.Point(183, 123)
        Me.cboPalletType.ManagingFastMouseMoving = True
        Me.cboPalletType.ManagingFastMouseMovingInterval = 30
        Me.cboPalletType.Name = "cboPalletType"
        Me.cboPalletType.Size = New System.Drawing.Size(254, 34)
        Me.cboPalletType.TabIndex = 7
        '
        'cboUnitType
        '
        Me.cboUnitType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboUnitType.BorderStyle = RentaRio.FlatComboBox.BorderType.FullBorder
        Me.cboUnitType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboUnitType.ColumnNum = 1
        Me.tlpDetails.SetColumnSpan(Me.cboUnitType, 2)
        Me.cboUnitType.ColumnWidth = "121"
        Me.cboUnitType.DisplayMember = "Text"
        Me.cboUnitType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboUnitType.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboUnitType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboUnitType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownNormal
        Me.cboUnitType.DropDownWidth = 141
        Me.cboUnitType.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboUnitType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboUnitType.GridLineHorizontal = False
        Me.cboUnitType.GridLineVertical = False
        Me.cboUnitType.LimitToList = True
        Me.cboUnitType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.CustomLoading
        Me.cboUnitType.Location = New System.Drawing.Point(183, 43)
        Me.cboUnitType.ManagingFastMouseMoving = True
        Me.cboUnitType.ManagingFastMouseMovingInterval = 30
        Me.cboUnitType.Name = "cboUnitType"
        Me.cboUnitType.Size = New System.Drawing.Size(254, 34)
        Me.cboUnitType.TabIndex = 3
        '
        'txtQuantity
        '
        Me.txtQuantity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtQuantity.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtQuantity.Location = New System.Drawing.Point(183, 83)
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(114, 33)
        Me.txtQuantity.TabIndex = 5
        '
        'lblUnitType
        '
        Me.lblUnitType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUnitType.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblUnitType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblUnitType.Location = New System.Drawing.Point(3, 40)
        Me.lblUnitType.Name = "lblUnitType"
        Me.lblUnitType.Size = New System.Drawing.Size(174, 37)
        Me.lblUnitType.TabIndex = 2
        Me.lblUnitType.Text = "Unit type"
        Me.lblUnitType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPalletType
        '
        Me.lblPalletType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPalletType.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblPalletType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPalletType.Location = New System.Drawing.Point(3, 120)
        Me.lblPalletType.Name = "lblPalletType"
        Me.lblPalletType.Size = New System.Drawing.Size(174, 40)
        Me.lblPalletType.TabIndex = 6
        Me.lblPalletType.Text = "Pallet type"
        Me.lblPalletType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtGrossWeight
        '
        Me.txtGrossWeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGrossWeight.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtGrossWeight.Location = New System.Drawing.Point(183, 163)
        Me.txtGrossWeight.Name = "txtGrossWeight"
        Me.txtGrossWeight.Size = New System.Drawing.Size(114, 33)
        Me.txtGrossWeight.TabIndex = 9
        '
        'txtNetWeight
        '
        Me.txtNetWeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNetWeight.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtNetWeight.Location = New System.Drawing.Point(183, 203)
        Me.txtNetWeight.Name = "txtNetWeight"
        Me.txtNetWeight.Size = New System.Drawing.Size(114, 33)
        Me.txtNetWeight.TabIndex = 12
        '
        'lblNetWeight
        '
        Me.lblNetWeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNetWeight.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblNetWeight.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblNetWeight.Location = New System.Drawing.Point(3, 200)
        Me.lblNetWeight.Name = "lblNetWeight"
        Me.lblNetWeight.Size = New System.Drawing.Size(174, 40)
        Me.lblNetWeight.TabIndex = 11
        Me.lblNetWeight.Text = "Net weight"
        Me.lblNetWeight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblWeightUnit
        '
        Me.lblWeightUnit.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblWeightUnit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblWeightUnit.Location = New System.Drawing.Point(303, 160)
        Me.lblWeightUnit.Name = "lblWeightUnit"
        Me.lblWeightUnit.Size = New System.Drawing.Size(99, 40)
        Me.lblWeightUnit.TabIndex = 10
        Me.lblWeightUnit.Text = "Kgs"
        Me.lblWeightUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNetWeightUnit
        '
        Me.lblNetWeightUnit.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblNetWeightUnit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblNetWeightUnit.Location = New System.Drawing.Point(303, 200)
        Me.lblNetWeightUnit.Name = "lblNetWeightUnit"
        Me.lblNetWeightUnit.Size = New System.Drawing.Size(111, 36)
        Me.lblNetWeightUnit.TabIndex = 13
        Me.lblNetWeightUnit.Text = "Kgs"
        Me.lblNetWeightUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblQuantity
        '
        Me.lblQuantity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblQuantity.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblQuantity.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblQuantity.Location = New System.Drawing.Point(3, 80)
        Me.lblQuantity.Name = "lblQuantity"
        Me.lblQuantity.Size = New System.Drawing.Size(174, 40)
        Me.lblQuantity.TabIndex = 4
        Me.lblQuantity.Text = "No of units"
        Me.lblQuantity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.Font = New System.Drawing.Font("Verdana", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnAccept.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAccept.Location = New System.Drawing.Point(189, 409)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(261, 103)
        Me.btnAccept.TabIndex = 4
        Me.btnAccept.Text = "Log Production Waste"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'grpPrevious
        '
        Me.grpPrevious.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPrevious.Controls.Add(Me.btnDelete)
        Me.grpPrevious.Controls.Add(Me.flexPrevious)
        Me.grpPrevious.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.grpPrevious.Location = New System.Drawing.Point(456, 286)
        Me.grpPrevious.Name = "grpPrevious"
        Me.grpPrevious.Size = New System.Drawing.Size(261, 226)
        Me.grpPrevious.TabIndex = 26
        Me.grpPrevious.TabStop = False
        Me.grpPrevious.Text = "Previous Production waste records"
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Enabled = False
        Me.btnDelete.Font = New System.Drawing.Font("Verdana", 14.25!)
        Me.btnDelete.ForeColor = System.Drawing.Color.Red
        Me.btnDelete.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDelete.Location = New System.Drawing.Point(129, 181)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(129, 39)
        Me.btnDelete.TabIndex = 7
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'flexPrevious
        '
        Me.flexPrevious.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexPrevious.ColumnInfo = "0,0,0,0,0,95,Columns:"
        Me.flexPrevious.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.flexPrevious.Location = New System.Drawing.Point(3, 17)
        Me.flexPrevious.Name = "flexPrevious"
        Me.flexPrevious.Rows.Count = 0
        Me.flexPrevious.Rows.DefaultSize = 19
        Me.flexPrevious.Rows.Fixed = 0
        Me.flexPrevious.ShowCellLabels = True
        Me.flexPrevious.Size = New System.Drawing.Size(255, 158)
        Me.flexPrevious.StyleInfo = resources.GetString("flexPrevious.StyleInfo")
        Me.flexPrevious.TabIndex = 0
        '
        'frmProductionWaste
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(720, 524)
        Me.Controls.Add(Me.grpPrevious)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.grpInfo)
        Me.Controls.Add(Me.grpWaste)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.grpLocation)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmProductionWaste"
        Me.ShowInTaskbar = False
        Me.Text = "Production Waste"
        Me.grpLocation.ResumeLayout(False)
        Me.grpOptions.ResumeLayout(False)
        Me.grpInfo.ResumeLayout(False)
        CType(Me.flexInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpWaste.ResumeLayout(False)
        Me.tlpDetails.ResumeLayout(False)
        Me.tlpDetails.PerformLayout()
        Me.grpPrevious.ResumeLayout(False)
        CType(Me.flexPrevious, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpLocation As System.Windows.Forms.GroupBox
    Friend WithEvents cboLine As RentaRio.FlatComboBox
    Friend WithEvents cboLocation As RentaRio.FlatComboBox
    Friend WithEvents grpOptions As System.Windows.Forms.GroupBox
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents chkWeigh As System.Windows.Forms.CheckBox
    Friend WithEvents cboJob As RentaRio.FlatComboBox
    Friend WithEvents grpInfo As System.Windows.Forms.GroupBox
    Friend WithEvents flexInfo As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpWaste As System.Windows.Forms.GroupBox
    Friend WithEvents tlpDetails As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cboPalletType As RentaRio.FlatComboBox
    Friend WithEvents cboUnitType As RentaRio.FlatComboBox
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents lblQuantity As System.Windows.Forms.Label
    Friend WithEvents lblUnitType As System.Windows.Forms.Label
    Friend WithEvents lblPalletType As System.Windows.Forms.Label
    Friend WithEvents txtGrossWeight As System.Windows.Forms.TextBox
    Friend WithEvents txtNetWeight As System.Windows.Forms.TextBox
    Friend WithEvents lblNetWeight As System.Windows.Forms.Label
    Friend WithEvents lblWeightUnit As System.Windows.Forms.Label
    Friend WithEvents lblNetWeightUnit As System.Windows.Forms.Label
    Friend WithEvents lblStockCode As System.Windows.Forms.Label
    Friend WithEvents cboStockCode As RentaRio.FlatComboBox
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents grpPrevious As System.Windows.Forms.GroupBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents flexPrevious As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents COMScales As System.IO.Ports.SerialPort
    Friend WithEvents lnkGrossWeight As System.Windows.Forms.LinkLabel
End Class

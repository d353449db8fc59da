<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRejectCheck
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRejectCheck))
        Me.cboLocation = New RentaRio.FlatComboBox
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.lblLocation = New System.Windows.Forms.Label
        Me.lnkDeliveryNote = New System.Windows.Forms.LinkLabel
        Me.cboDeliveryNote = New RentaRio.FlatComboBox
        Me.lblSupplier = New System.Windows.Forms.Label
        Me.cboSupplier = New RentaRio.FlatComboBox
        Me.cboStockCode = New RentaRio.FlatComboBox
        Me.lblProduct = New System.Windows.Forms.Label
        Me.txtQuantity = New System.Windows.Forms.TextBox
        Me.lblQuantity = New System.Windows.Forms.Label
        Me.txtWeight = New System.Windows.Forms.TextBox
        Me.lblWeight = New System.Windows.Forms.Label
        Me.lblRejectUnit = New System.Windows.Forms.Label
        Me.flexRejects = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.lblRejects = New System.Windows.Forms.Label
        Me.cboField = New RentaRio.FlatComboBox
        Me.lblField = New System.Windows.Forms.Label
        Me.grpInfo = New System.Windows.Forms.GroupBox
        Me.flexInfo = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.lblGrossUnit = New System.Windows.Forms.Label
        Me.txtGrossWeight = New System.Windows.Forms.TextBox
        Me.lnkGrossWeight = New System.Windows.Forms.LinkLabel
        Me.cboUnitType = New RentaRio.FlatComboBox
        Me.lblUnitType = New System.Windows.Forms.Label
        Me.txtBarcode = New System.Windows.Forms.TextBox
        Me.lblBarcode = New System.Windows.Forms.Label
        Me.COMScales = New System.IO.Ports.SerialPort(Me.components)
        Me.txtSupplierRef = New System.Windows.Forms.TextBox
        Me.lblSupplierRef = New System.Windows.Forms.Label
        Me.rdoArrivalReject = New System.Windows.Forms.RadioButton
        Me.rdoProductionReject = New System.Windows.Forms.RadioButton
        Me.cboPalletType = New RentaRio.FlatComboBox
        Me.Label1 = New System.Windows.Forms.Label
        CType(Me.flexRejects, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpInfo.SuspendLayout()
        CType(Me.flexInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboLocation
        '
        Me.cboLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboLocation.BorderStyle = RentaRio.FlatComboBox.BorderType.F_ComboBorder
        Me.cboLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLocation.ColumnNum = 1
        Me.cboLocation.ColumnWidth = "121"
        Me.cboLocation.DisplayMember = "Text"
        Me.cboLocation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLocation.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboLocation.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLocation.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.F_DropDownList
        Me.cboLocation.DropDownWidth = 141
        Me.cboLocation.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.cboLocation.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLocation.GridLineHorizontal = False
        Me.cboLocation.GridLineVertical = False
        Me.cboLocation.LimitToList = True
        Me.cboLocation.LoadingType = RentaRio.FlatComboBox.ComboDataSource.F_SQL
        Me.cboLocation.Location = New System.Drawing.Point(238, 51)
        Me.cboLocation.ManagingFastMouseMoving = True
        Me.cboLocation.ManagingFastMouseMovingInterval = 30
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(433, 34)
        Me.cboLocation.TabIndex = 3
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Font = New System.Drawing.Font("Verdana", 14.25!)
        Me.btnClear.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClear.Location = New System.Drawing.Point(677, 12)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(248, 33)
        Me.btnClear.TabIndex = 24
        Me.btnClear.Text = "Clear Details"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Font = New System.Drawing.Font("Verdana", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSave.Location = New System.Drawing.Point(677, 551)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(248, 116)
        Me.btnSave.TabIndex = 26
        Me.btnSave.Text = "Enter Rejects"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'lblLocation
        '
        Me.lblLocation.AutoSize = True
        Me.lblLocation.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblLocation.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLocation.Location = New System.Drawing.Point(131, 56)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(101, 25)
        Me.lblLocation.TabIndex = 2
        Me.lblLocation.Text = "Location"
        Me.lblLocation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lnkDeliveryNote
        '
        Me.lnkDeliveryNote.AutoSize = True
        Me.lnkDeliveryNote.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lnkDeliveryNote.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lnkDeliveryNote.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkDeliveryNote.Location = New System.Drawing.Point(79, 96)
        Me.lnkDeliveryNote.Name = "lnkDeliveryNote"
        Me.lnkDeliveryNote.Size = New System.Drawing.Size(153, 25)
        Me.lnkDeliveryNote.TabIndex = 4
        Me.lnkDeliveryNote.TabStop = True
        Me.lnkDeliveryNote.Text = "Delivery note"
        Me.lnkDeliveryNote.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboDeliveryNote
        '
        Me.cboDeliveryNote.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboDeliveryNote.BorderStyle = RentaRio.FlatComboBox.BorderType.F_ComboBorder
        Me.cboDeliveryNote.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboDeliveryNote.ColumnNum = 1
        Me.cboDeliveryNote.ColumnWidth = "121"
        Me.cboDeliveryNote.DisplayMember = "Text"
        Me.cboDeliveryNote.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboDeliveryNote.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboDeliveryNote.DropDownForeColor = System.Drawing.Color.Black
        Me.cboDeliveryNote.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.F_DropDownList
        Me.cboDeliveryNote.DropDownWidth = 141
        Me.cboDeliveryNote.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboDeliveryNote.GridLineColor = System.Drawing.Color.LightGray
        Me.cboDeliveryNote.GridLineHorizontal = False
        Me.cboDeliveryNote.GridLineVertical = False
        Me.cboDeliveryNote.LimitToList = True
        Me.cboDeliveryNote.LoadingType = RentaRio.FlatComboBox.ComboDataSource.F_SQL
        Me.cboDeliveryNote.Location = New System.Drawing.Point(238, 91)
        Me.cboDeliveryNote.ManagingFastMouseMoving = True
        Me.cboDeliveryNote.ManagingFastMouseMovingInterval = 30
        Me.cboDeliveryNote.Name = "cboDeliveryNote"
        Me.cboDeliveryNote.Size = New System.Drawing.Size(433, 34)
        Me.cboDeliveryNote.TabIndex = 5
        '
        'lblSupplier
        '
        Me.lblSupplier.AutoSize = True
        Me.lblSupplier.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblSupplier.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSupplier.Location = New System.Drawing.Point(131, 136)
        Me.lblSupplier.Name = "lblSupplier"
        Me.lblSupplier.Size = New System.Drawing.Size(99, 25)
        Me.lblSupplier.TabIndex = 6
        Me.lblSupplier.Text = "Supplier"
        Me.lblSupplier.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboSupplier
        '
        Me.cboSupplier.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSupplier.BorderStyle = RentaRio.FlatComboBox.BorderType.F_ComboBorder
        Me.cboSupplier.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSupplier.ColumnNum = 1
        Me.cboSupplier.ColumnWidth = "121"
        Me.cboSupplier.DisplayMember = "Text"
        Me.cboSupplier.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSupplier.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSupplier.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSupplier.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.F_DropDownList
        Me.cboSupplier.DropDownWidth = 141
        Me.cboSupplier.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.cboSupplier.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSupplier.GridLineHorizontal = False
        Me.cboSupplier.GridLineVertical = False
        Me.cboSupplier.LimitToList = True
        Me.cboSupplier.LoadingType = RentaRio.FlatComboBox.ComboDataSource.F_SQL
        Me.cboSupplier.Location = New System.Drawing.Point(238, 131)
        Me.cboSupplier.ManagingFastMouseMoving = True
        Me.cboSupplier.ManagingFastMouseMovingInterval = 30
        Me.cboSupplier.Name = "cboSupplier"
        Me.cboSupplier.Size = New System.Drawing.Size(433, 34)
        Me.cboSupplier.TabIndex = 7
        '
        'cboStockCode
        '
        Me.cboStockCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.F_ComboBorder
        Me.cboStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockCode.ColumnNum = 1
        Me.cboStockCode.ColumnWidth = "121"
        Me.cboStockCode.DisplayMember = "Text"
        Me.cboStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.F_DropDownList
        Me.cboStockCode.DropDownWidth = 141
        Me.cboStockCode.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockCode.GridLineHorizontal = False
        Me.cboStockCode.GridLineVertical = False
        Me.cboStockCode.LimitToList = True
        Me.cboStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.F_SQL
        Me.cboStockCode.Location = New System.Drawing.Point(238, 171)
        Me.cboStockCode.ManagingFastMouseMoving = True
        Me.cboStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboStockCode.Name = "cboStockCode"
        Me.cboStockCode.Size = New System.Drawing.Size(433, 34)
        Me.cboStockCode.TabIndex = 9
        '
        'lblProduct
        '
        Me.lblProduct.AutoSize = True
        Me.lblProduct.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblProduct.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblProduct.Location = New System.Drawing.Point(105, 176)
        Me.lblProduct.Name = "lblProduct"
        Me.lblProduct.Size = New System.Drawing.Size(127, 25)
        Me.lblProduct.TabIndex = 8
        Me.lblProduct.Text = "Stock code"
        Me.lblProduct.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtQuantity
        '
        Me.txtQuantity.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtQuantity.Location = New System.Drawing.Point(238, 290)
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(114, 33)
        Me.txtQuantity.TabIndex = 13
        Me.txtQuantity.Tag = "0"
        '
        'lblQuantity
        '
        Me.lblQuantity.AutoSize = True
        Me.lblQuantity.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblQuantity.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblQuantity.Location = New System.Drawing.Point(106, 293)
        Me.lblQuantity.Name = "lblQuantity"
        Me.lblQuantity.Size = New System.Drawing.Size(126, 25)
        Me.lblQuantity.TabIndex = 12
        Me.lblQuantity.Text = "No of units"
        Me.lblQuantity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtWeight
        '
        Me.txtWeight.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtWeight.Location = New System.Drawing.Point(238, 448)
        Me.txtWeight.Name = "txtWeight"
        Me.txtWeight.Size = New System.Drawing.Size(114, 33)
        Me.txtWeight.TabIndex = 20
        Me.txtWeight.Tag = "0"
        '
        'lblWeight
        '
        Me.lblWeight.AutoSize = True
        Me.lblWeight.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblWeight.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblWeight.Location = New System.Drawing.Point(76, 451)
        Me.lblWeight.Name = "lblWeight"
        Me.lblWeight.Size = New System.Drawing.Size(156, 25)
        Me.lblWeight.TabIndex = 19
        Me.lblWeight.Text = "Reject weight" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.lblWeight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRejectUnit
        '
        Me.lblRejectUnit.AutoSize = True
        Me.lblRejectUnit.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblRejectUnit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRejectUnit.Location = New System.Drawing.Point(358, 447)
        Me.lblRejectUnit.Name = "lblRejectUnit"
        Me.lblRejectUnit.Size = New System.Drawing.Size(51, 25)
        Me.lblRejectUnit.TabIndex = 21
        Me.lblRejectUnit.Text = "Kgs"
        Me.lblRejectUnit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'flexRejects
        '
        Me.flexRejects.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexRejects.ColumnInfo = "0,0,0,0,0,140,Columns:"
        Me.flexRejects.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flexRejects.Location = New System.Drawing.Point(238, 487)
        Me.flexRejects.Name = "flexRejects"
        Me.flexRejects.Rows.Count = 0
        Me.flexRejects.Rows.DefaultSize = 28
        Me.flexRejects.Rows.Fixed = 0
        Me.flexRejects.ShowCellLabels = True
        Me.flexRejects.Size = New System.Drawing.Size(433, 184)
        Me.flexRejects.StyleInfo = resources.GetString("flexRejects.StyleInfo")
        Me.flexRejects.TabIndex = 23
        '
        'lblRejects
        '
        Me.lblRejects.AutoSize = True
        Me.lblRejects.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblRejects.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRejects.Location = New System.Drawing.Point(74, 487)
        Me.lblRejects.Name = "lblRejects"
        Me.lblRejects.Size = New System.Drawing.Size(156, 25)
        Me.lblRejects.TabIndex = 22
        Me.lblRejects.Text = "Select rejects"
        Me.lblRejects.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboField
        '
        Me.cboField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboField.BorderStyle = RentaRio.FlatComboBox.BorderType.F_ComboBorder
        Me.cboField.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboField.ColumnNum = 1
        Me.cboField.ColumnWidth = "121"
        Me.cboField.DisplayMember = "Text"
        Me.cboField.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboField.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboField.DropDownForeColor = System.Drawing.Color.Black
        Me.cboField.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.F_DropDownList
        Me.cboField.DropDownWidth = 141
        Me.cboField.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboField.GridLineColor = System.Drawing.Color.LightGray
        Me.cboField.GridLineHorizontal = False
        Me.cboField.GridLineVertical = False
        Me.cboField.LimitToList = True
        Me.cboField.LoadingType = RentaRio.FlatComboBox.ComboDataSource.F_SQL
        Me.cboField.Location = New System.Drawing.Point(238, 211)
        Me.cboField.ManagingFastMouseMoving = True
        Me.cboField.ManagingFastMouseMovingInterval = 30
        Me.cboField.Name = "cboField"
        Me.cboField.Size = New System.Drawing.Size(433, 34)
        Me.cboField.TabIndex = 11
        '
        'lblField
        '
        Me.lblField.AutoSize = True
        Me.lblField.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblField.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblField.Location = New System.Drawing.Point(134, 216)
        Me.lblField.Name = "lblField"
        Me.lblField.Size = New System.Drawing.Size(98, 25)
        Me.lblField.TabIndex = 10
        Me.lblField.Text = "Field ref"
        Me.lblField.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpInfo
        '
        Me.grpInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpInfo.Controls.Add(Me.flexInfo)
        Me.grpInfo.Location = New System.Drawing.Point(677, 51)
        Me.grpInfo.Name = "grpInfo"
        Me.grpInfo.Size = New System.Drawing.Size(248, 273)
        Me.grpInfo.TabIndex = 25
        Me.grpInfo.TabStop = False
        Me.grpInfo.Text = "Consignment Info"
        '
        'flexInfo
        '
        Me.flexInfo.ColumnInfo = "0,0,0,0,0,95,Columns:"
        Me.flexInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexInfo.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.flexInfo.Location = New System.Drawing.Point(3, 17)
        Me.flexInfo.Name = "flexInfo"
        Me.flexInfo.Rows.Count = 0
        Me.flexInfo.Rows.DefaultSize = 19
        Me.flexInfo.Rows.Fixed = 0
        Me.flexInfo.ShowCellLabels = True
        Me.flexInfo.Size = New System.Drawing.Size(242, 253)
        Me.flexInfo.StyleInfo = resources.GetString("flexInfo.StyleInfo")
        Me.flexInfo.TabIndex = 0
        '
        'lblGrossUnit
        '
        Me.lblGrossUnit.AutoSize = True
        Me.lblGrossUnit.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblGrossUnit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblGrossUnit.Location = New System.Drawing.Point(358, 408)
        Me.lblGrossUnit.Name = "lblGrossUnit"
        Me.lblGrossUnit.Size = New System.Drawing.Size(51, 25)
        Me.lblGrossUnit.TabIndex = 18
        Me.lblGrossUnit.Text = "Kgs"
        Me.lblGrossUnit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtGrossWeight
        '
        Me.txtGrossWeight.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtGrossWeight.Location = New System.Drawing.Point(238, 409)
        Me.txtGrossWeight.Name = "txtGrossWeight"
        Me.txtGrossWeight.Size = New System.Drawing.Size(114, 33)
        Me.txtGrossWeight.TabIndex = 17
        Me.txtGrossWeight.Tag = "0"
        '
        'lnkGrossWeight
        '
        Me.lnkGrossWeight.AutoSize = True
        Me.lnkGrossWeight.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lnkGrossWeight.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lnkGrossWeight.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkGrossWeight.Location = New System.Drawing.Point(83, 412)
        Me.lnkGrossWeight.Name = "lnkGrossWeight"
        Me.lnkGrossWeight.Size = New System.Drawing.Size(149, 25)
        Me.lnkGrossWeight.TabIndex = 16
        Me.lnkGrossWeight.TabStop = True
        Me.lnkGrossWeight.Text = "Gross weight"
        Me.lnkGrossWeight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboUnitType
        '
        Me.cboUnitType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboUnitType.BorderStyle = RentaRio.FlatComboBox.BorderType.F_ComboBorder
        Me.cboUnitType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboUnitType.ColumnNum = 1
        Me.cboUnitType.ColumnWidth = "121"
        Me.cboUnitType.DisplayMember = "Text"
        Me.cboUnitType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboUnitType.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboUnitType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboUnitType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.F_DropDownList
        Me.cboUnitType.DropDownWidth = 141
        Me.cboUnitType.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboUnitType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboUnitType.GridLineHorizontal = False
        Me.cboUnitType.GridLineVertical = False
        Me.cboUnitType.LimitToList = True
        Me.cboUnitType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.F_SQL
        Me.cboUnitType.Location = New System.Drawing.Point(238, 329)
        Me.cboUnitType.ManagingFastMouseMoving = True
        Me.cboUnitType.ManagingFastMouseMovingInterval = 30
        Me.cboUnitType.Name = "cboUnitType"
        Me.cboUnitType.Size = New System.Drawing.Size(433, 34)
        Me.cboUnitType.TabIndex = 15
        '
        'lblUnitType
        '
        Me.lblUnitType.AutoSize = True
        Me.lblUnitType.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblUnitType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblUnitType.Location = New System.Drawing.Point(109, 334)
        Me.lblUnitType.Name = "lblUnitType"
        Me.lblUnitType.Size = New System.Drawing.Size(123, 25)
        Me.lblUnitType.TabIndex = 14
        Me.lblUnitType.Text = "Crate type"
        Me.lblUnitType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtBarcode
        '
        Me.txtBarcode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBarcode.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtBarcode.Location = New System.Drawing.Point(238, 12)
        Me.txtBarcode.Name = "txtBarcode"
        Me.txtBarcode.Size = New System.Drawing.Size(433, 33)
        Me.txtBarcode.TabIndex = 1
        '
        'lblBarcode
        '
        Me.lblBarcode.AutoSize = True
        Me.lblBarcode.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblBarcode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblBarcode.Location = New System.Drawing.Point(134, 15)
        Me.lblBarcode.Name = "lblBarcode"
        Me.lblBarcode.Size = New System.Drawing.Size(98, 25)
        Me.lblBarcode.TabIndex = 0
        Me.lblBarcode.Text = "Barcode"
        Me.lblBarcode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'COMScales
        '
        '
        'txtSupplierRef
        '
        Me.txtSupplierRef.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtSupplierRef.Location = New System.Drawing.Point(238, 251)
        Me.txtSupplierRef.Name = "txtSupplierRef"
        Me.txtSupplierRef.Size = New System.Drawing.Size(114, 33)
        Me.txtSupplierRef.TabIndex = 28
        Me.txtSupplierRef.Tag = "0"
        '
        'lblSupplierRef
        '
        Me.lblSupplierRef.AutoSize = True
        Me.lblSupplierRef.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblSupplierRef.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSupplierRef.Location = New System.Drawing.Point(90, 254)
        Me.lblSupplierRef.Name = "lblSupplierRef"
        Me.lblSupplierRef.Size = New System.Drawing.Size(141, 25)
        Me.lblSupplierRef.TabIndex = 27
        Me.lblSupplierRef.Text = "Supplier Ref"
        Me.lblSupplierRef.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rdoArrivalReject
        '
        Me.rdoArrivalReject.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdoArrivalReject.AutoSize = True
        Me.rdoArrivalReject.Checked = True
        Me.rdoArrivalReject.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.rdoArrivalReject.Location = New System.Drawing.Point(680, 483)
        Me.rdoArrivalReject.Name = "rdoArrivalReject"
        Me.rdoArrivalReject.Size = New System.Drawing.Size(173, 29)
        Me.rdoArrivalReject.TabIndex = 29
        Me.rdoArrivalReject.TabStop = True
        Me.rdoArrivalReject.Text = "Arrival Reject"
        Me.rdoArrivalReject.UseVisualStyleBackColor = True
        '
        'rdoProductionReject
        '
        Me.rdoProductionReject.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdoProductionReject.AutoSize = True
        Me.rdoProductionReject.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.rdoProductionReject.Location = New System.Drawing.Point(680, 518)
        Me.rdoProductionReject.Name = "rdoProductionReject"
        Me.rdoProductionReject.Size = New System.Drawing.Size(223, 29)
        Me.rdoProductionReject.TabIndex = 30
        Me.rdoProductionReject.Text = "Production Reject "
        Me.rdoProductionReject.UseVisualStyleBackColor = True
        '
        'cboPalletType
        '
        Me.cboPalletType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboPalletType.BorderStyle = RentaRio.FlatComboBox.BorderType.F_ComboBorder
        Me.cboPalletType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboPalletType.ColumnNum = 1
        Me.cboPalletType.ColumnWidth = "121"
        Me.cboPalletType.DisplayMember = "Text"
        Me.cboPalletType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboPalletType.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboPalletType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboPalletType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.F_DropDownList
        Me.cboPalletType.DropDownWidth = 141
        Me.cboPalletType.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboPalletType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboPalletType.GridLineHorizontal = False
        Me.cboPalletType.GridLineVertical = False
        Me.cboPalletType.LimitToList = True
        Me.cboPalletType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.F_SQL
        Me.cboPalletType.Location = New System.Drawing.Point(238, 369)
        Me.cboPalletType.ManagingFastMouseMoving = True
        Me.cboPalletType.ManagingFastMouseMovingInterval = 30
        Me.cboPalletType.Name = "cboPalletType"
        Me.cboPalletType.Size = New System.Drawing.Size(433, 34)
        Me.cboPalletType.TabIndex = 31
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(107, 369)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(124, 25)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "Pallet type"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmRejectCheck
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(937, 679)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboPalletType)
        Me.Controls.Add(Me.rdoProductionReject)
        Me.Controls.Add(Me.rdoArrivalReject)
        Me.Controls.Add(Me.txtSupplierRef)
        Me.Controls.Add(Me.lblSupplierRef)
        Me.Controls.Add(Me.lblBarcode)
        Me.Controls.Add(Me.txtBarcode)
        Me.Controls.Add(Me.cboUnitType)
        Me.Controls.Add(Me.lblUnitType)
        Me.Controls.Add(Me.lnkGrossWeight)
        Me.Controls.Add(Me.lblGrossUnit)
        Me.Controls.Add(Me.txtGrossWeight)
        Me.Controls.Add(Me.grpInfo)
        Me.Controls.Add(Me.cboField)
        Me.Controls.Add(Me.lblField)
        Me.Controls.Add(Me.lblRejects)
        Me.Controls.Add(Me.flexRejects)
        Me.Controls.Add(Me.lblRejectUnit)
        Me.Controls.Add(Me.txtWeight)
        Me.Controls.Add(Me.lblWeight)
        Me.Controls.Add(Me.txtQuantity)
        Me.Controls.Add(Me.lblQuantity)
        Me.Controls.Add(Me.cboStockCode)
        Me.Controls.Add(Me.lblProduct)
        Me.Controls.Add(Me.lblSupplier)
        Me.Controls.Add(Me.cboSupplier)
        Me.Controls.Add(Me.lnkDeliveryNote)
        Me.Controls.Add(Me.cboDeliveryNote)
        Me.Controls.Add(Me.lblLocation)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.cboLocation)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmRejectCheck"
        Me.Text = "Reject Check"
        CType(Me.flexRejects, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpInfo.ResumeLayout(False)
        CType(Me.flexInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboLocation As RentaRio.FlatComboBox
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents lnkDeliveryNote As System.Windows.Forms.LinkLabel
    Friend WithEvents cboDeliveryNote As RentaRio.FlatComboBox
    Friend WithEvents lblSupplier As System.Windows.Forms.Label
    Friend WithEvents cboSupplier As RentaRio.FlatComboBox
    Friend WithEvents cboStockCode As RentaRio.FlatComboBox
    Friend WithEvents lblProduct As System.Windows.Forms.Label
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents lblQuantity As System.Windows.Forms.Label
    Friend WithEvents txtWeight As System.Windows.Forms.TextBox
    Friend WithEvents lblWeight As System.Windows.Forms.Label
    Friend WithEvents lblRejectUnit As System.Windows.Forms.Label
    Friend WithEvents flexRejects As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblRejects As System.Windows.Forms.Label
    Friend WithEvents cboField As RentaRio.FlatComboBox
    Friend WithEvents lblField As System.Windows.Forms.Label
    Friend WithEvents grpInfo As System.Windows.Forms.GroupBox
    Friend WithEvents flexInfo As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblGrossUnit As System.Windows.Forms.Label
    Friend WithEvents txtGrossWeight As System.Windows.Forms.TextBox
    Friend WithEvents lnkGrossWeight As System.Windows.Forms.LinkLabel
    Friend WithEvents cboUnitType As RentaRio.FlatComboBox
    Friend WithEvents lblUnitType As System.Windows.Forms.Label
    Friend WithEvents txtBarcode As System.Windows.Forms.TextBox
    Friend WithEvents lblBarcode As System.Windows.Forms.Label
    Friend WithEvents COMScales As System.IO.Ports.SerialPort
    Friend WithEvents txtSupplierRef As System.Windows.Forms.TextBox
    Friend WithEvents lblSupplierRef As System.Windows.Forms.Label
    Friend WithEvents rdoArrivalReject As System.Windows.Forms.RadioButton
    Friend WithEvents rdoProductionReject As System.Windows.Forms.RadioButton
    Friend WithEvents cboPalletType As RentaRio.FlatComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class

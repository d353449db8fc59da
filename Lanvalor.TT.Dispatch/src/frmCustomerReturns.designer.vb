<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustomerReturns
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCustomerReturns))
        Me.grpReturn = New System.Windows.Forms.GroupBox
        Me.tlpReturn = New System.Windows.Forms.TableLayoutPanel
        Me.cboStore = New RentaRio.FlatComboBox
        Me.lblScanStatus = New System.Windows.Forms.Label
        Me.lblStore = New System.Windows.Forms.Label
        Me.cboLocation = New RentaRio.FlatComboBox
        Me.lblLocation = New System.Windows.Forms.Label
        Me.lblBarcode = New System.Windows.Forms.Label
        Me.lnkCustomer = New System.Windows.Forms.LinkLabel
        Me.txtBarcode = New System.Windows.Forms.TextBox
        Me.lnkOrder = New System.Windows.Forms.LinkLabel
        Me.cboStockCode = New RentaRio.FlatComboBox
        Me.lblNetWeightUnit = New System.Windows.Forms.Label
        Me.txtNetWeight = New System.Windows.Forms.TextBox
        Me.txtGrossWeight = New System.Windows.Forms.TextBox
        Me.lblNetWeight = New System.Windows.Forms.Label
        Me.lblWeightUnit = New System.Windows.Forms.Label
        Me.lblGrossWeight = New System.Windows.Forms.Label
        Me.cboPalletType = New RentaRio.FlatComboBox
        Me.lblPalletType = New System.Windows.Forms.Label
        Me.cboOrder = New RentaRio.FlatComboBox
        Me.lblProduct = New System.Windows.Forms.Label
        Me.txtItemCount = New System.Windows.Forms.TextBox
        Me.lblItemCount = New System.Windows.Forms.Label
        Me.cboCustomer = New RentaRio.FlatComboBox
        Me.txtQuantity = New System.Windows.Forms.TextBox
        Me.cboUnitType = New RentaRio.FlatComboBox
        Me.lblQuantity = New System.Windows.Forms.Label
        Me.lblUnitType = New System.Windows.Forms.Label
        Me.chkReject = New System.Windows.Forms.CheckBox
        Me.btnAccept = New System.Windows.Forms.Button
        Me.grpOptions = New System.Windows.Forms.GroupBox
        Me.btnClear = New System.Windows.Forms.Button
        Me.chkBarcoded = New System.Windows.Forms.CheckBox
        Me.grpPrevious = New System.Windows.Forms.GroupBox
        Me.btnReprintLabel = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.flexPrevious = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpReturn.SuspendLayout()
        Me.tlpReturn.SuspendLayout()
        Me.grpOptions.SuspendLayout()
        Me.grpPrevious.SuspendLayout()
        CType(Me.flexPrevious, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpReturn
        '
        Me.grpReturn.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpReturn.Controls.Add(Me.tlpReturn)
        Me.grpReturn.Location = New System.Drawing.Point(6, 2)
        Me.grpReturn.Name = "grpReturn"
        Me.grpReturn.Size = New System.Drawing.Size(487, 593)
        Me.grpReturn.TabIndex = 0
        Me.grpReturn.TabStop = False
        Me.grpReturn.Text = "Return product details"
        '
        'tlpReturn
        '
        Me.tlpReturn.ColumnCount = 3
        Me.tlpReturn.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.tlpReturn.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.tlpReturn.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.tlpReturn.Controls.Add(Me.cboStore, 1, 12)
        Me.tlpReturn.Controls.Add(Me.lblScanStatus, 0, 1)
        Me.tlpReturn.Controls.Add(Me.lblStore, 0, 12)
        Me.tlpReturn.Controls.Add(Me.cboLocation, 1, 11)
        Me.tlpReturn.Controls.Add(Me.lblLocation, 0, 11)
        Me.tlpReturn.Controls.Add(Me.lblBarcode, 0, 0)
        Me.tlpReturn.Controls.Add(Me.lnkCustomer, 0, 2)
        Me.tlpReturn.Controls.Add(Me.txtBarcode, 1, 0)
        Me.tlpReturn.Controls.Add(Me.lnkOrder, 0, 3)
        Me.tlpReturn.Controls.Add(Me.cboStockCode, 1, 4)
        Me.tlpReturn.Controls.Add(Me.lblNetWeightUnit, 2, 10)
        Me.tlpReturn.Controls.Add(Me.txtNetWeight, 1, 10)
        Me.tlpReturn.Controls.Add(Me.txtGrossWeight, 1, 9)
        Me.tlpReturn.Controls.Add(Me.lblNetWeight, 0, 10)
        Me.tlpReturn.Controls.Add(Me.lblWeightUnit, 2, 9)
        Me.tlpReturn.Controls.Add(Me.lblGrossWeight, 0, 9)
        Me.tlpReturn.Controls.Add(Me.cboPalletType, 1, 8)
        Me.tlpReturn.Controls.Add(Me.lblPalletType, 0, 8)
        Me.tlpReturn.Controls.Add(Me.cboOrder, 1, 3)
        Me.tlpReturn.Controls.Add(Me.lblProduct, 0, 4)
        Me.tlpReturn.Controls.Add(Me.txtItemCount, 1, 7)
        Me.tlpReturn.Controls.Add(Me.lblItemCount, 0, 7)
        Me.tlpReturn.Controls.Add(Me.cboCustomer, 1, 2)
        Me.tlpReturn.Controls.Add(Me.txtQuantity, 1, 6)
        Me.tlpReturn.Controls.Add(Me.cboUnitType, 1, 5)
        Me.tlpReturn.Controls.Add(Me.lblQuantity, 0, 6)
        Me.tlpReturn.Controls.Add(Me.lblUnitType, 0, 5)
        Me.tlpReturn.Controls.Add(Me.chkReject, 1, 13)
        Me.tlpReturn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpReturn.Font = New System.Drawing.Font("Verdana", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tlpReturn.Location = New System.Drawing.Point(3, 17)
        Me.tlpReturn.Name = "tlpReturn"
        Me.tlpReturn.RowCount = 14
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpReturn.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpReturn.Size = New System.Drawing.Size(481, 573)
        Me.tlpReturn.TabIndex = 1
        '
        'cboStore
        '
        Me.cboStore.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboStore.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboStore.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStore.ColumnNum = 1
        Me.tlpReturn.SetColumnSpan(Me.cboStore, 2)
        Me.cboStore.ColumnWidth = "121"
        Me.cboStore.DisplayMember = "Text"
        Me.cboStore.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStore.DropDownBackColor = System.Drawing.Color.FromArgb(193, 210, 238)
        Me.cboStore.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStore.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboStore.DropDownWidth = 141
        Me.cboStore.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboStore.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStore.GridLineHorizontal = False
        Me.cboStore.GridLineVertical = False
        Me.cboStore.LimitToList = True
        Me.cboStore.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Items
        Me.cboStore.Location = New System.Drawing.Point(183, 472)
        Me.cboStore.ManagingFastMouseMoving = True
        Me.cboStore.ManagingFastMouseMovingInterval = 30
        Me.cboStore.Name = "cboStore"
        Me.cboStore.Size = New System.Drawing.Size(296, 34)
        Me.cboStore.TabIndex = 27
        Me.cboStore.Visible = False
        '
        'lblScanStatus
        '
        Me.lblScanStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpReturn.SetColumnSpan(Me.lblScanStatus, 3)
        Me.lblScanStatus.Font = New System.Drawing.Font("Verdana", 14.25!)
        Me.lblScanStatus.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblScanStatus.Location = New System.Drawing.Point(3, 39)
        Me.lblScanStatus.Name = "lblScanStatus"
        Me.lblScanStatus.Size = New System.Drawing.Size(476, 31)
        Me.lblScanStatus.TabIndex = 1
        Me.lblScanStatus.Text = "Waiting for scan...."
        Me.lblScanStatus.Visible = False
        '
        'lblStore
        '
        Me.lblStore.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStore.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblStore.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStore.Location = New System.Drawing.Point(3, 469)
        Me.lblStore.Name = "lblStore"
        Me.lblStore.Size = New System.Drawing.Size(174, 32)
        Me.lblStore.TabIndex = 26
        Me.lblStore.Text = "Allocate store"
        Me.lblStore.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblStore.Visible = False
        '
        'cboLocation
        '
        Me.cboLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboLocation.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLocation.ColumnNum = 1
        Me.tlpReturn.SetColumnSpan(Me.cboLocation, 2)
        Me.cboLocation.ColumnWidth = "121"
        Me.cboLocation.DisplayMember = "Text"
        Me.cboLocation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLocation.DropDownBackColor = System.Drawing.Color.FromArgb(193, 210, 238)
        Me.cboLocation.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLocation.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboLocation.DropDownWidth = 141
        Me.cboLocation.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboLocation.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLocation.GridLineHorizontal = False
        Me.cboLocation.GridLineVertical = False
        Me.cboLocation.LimitToList = True
        Me.cboLocation.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Items
        Me.cboLocation.Location = New System.Drawing.Point(183, 432)
        Me.cboLocation.ManagingFastMouseMoving = True
        Me.cboLocation.ManagingFastMouseMovingInterval = 30
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(296, 34)
        Me.cboLocation.TabIndex = 25
        '
        'lblLocation
        '
        Me.lblLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLocation.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblLocation.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLocation.Location = New System.Drawing.Point(3, 429)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(174, 40)
        Me.lblLocation.TabIndex = 24
        Me.lblLocation.Text = "Location"
        Me.lblLocation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBarcode
        '
        Me.lblBarcode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBarcode.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblBarcode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblBarcode.Location = New System.Drawing.Point(3, 0)
        Me.lblBarcode.Name = "lblBarcode"
        Me.lblBarcode.Size = New System.Drawing.Size(174, 39)
        Me.lblBarcode.TabIndex = 9
        Me.lblBarcode.Text = "Barcode"
        Me.lblBarcode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblBarcode.Visible = False
        '
        'lnkCustomer
        '
        Me.lnkCustomer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkCustomer.AutoSize = True
        Me.lnkCustomer.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lnkCustomer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lnkCustomer.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkCustomer.Location = New System.Drawing.Point(3, 70)
        Me.lnkCustomer.Name = "lnkCustomer"
        Me.lnkCustomer.Size = New System.Drawing.Size(174, 40)
        Me.lnkCustomer.TabIndex = 1
        Me.lnkCustomer.TabStop = True
        Me.lnkCustomer.Text = "Customer"
        Me.lnkCustomer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtBarcode
        '
        Me.txtBarcode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpReturn.SetColumnSpan(Me.txtBarcode, 2)
        Me.txtBarcode.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtBarcode.Location = New System.Drawing.Point(183, 3)
        Me.txtBarcode.Name = "txtBarcode"
        Me.txtBarcode.Size = New System.Drawing.Size(296, 33)
        Me.txtBarcode.TabIndex = 29
        Me.txtBarcode.Visible = False
        '
        'lnkOrder
        '
        Me.lnkOrder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkOrder.AutoSize = True
        Me.lnkOrder.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lnkOrder.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lnkOrder.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkOrder.Location = New System.Drawing.Point(3, 110)
        Me.lnkOrder.Name = "lnkOrder"
        Me.lnkOrder.Size = New System.Drawing.Size(174, 40)
        Me.lnkOrder.TabIndex = 3
        Me.lnkOrder.TabStop = True
        Me.lnkOrder.Text = "Order"
        Me.lnkOrder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboStockCode
        '
        Me.cboStockCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockCode.ColumnNum = 1
        Me.tlpReturn.SetColumnSpan(Me.cboStockCode, 2)
        Me.cboStockCode.ColumnWidth = "121"
        Me.cboStockCode.DisplayMember = "Text"
        Me.cboStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(193, 210, 238)
        Me.cboStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboStockCode.DropDownWidth = 141
        Me.cboStockCode.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockCode.GridLineHorizontal = False
        Me.cboStockCode.GridLineVertical = False
        Me.cboStockCode.LimitToList = True
        Me.cboStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Items
        Me.cboStockCode.Location = New System.Drawing.Point(183, 153)
        Me.cboStockCode.ManagingFastMouseMoving = True
        Me.cboStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboStockCode.Name = "cboStockCode"
        Me.cboStockCode.Size = New System.Drawing.Size(296, 34)
        Me.cboStockCode.TabIndex = 6
        '
        'lblNetWeightUnit
        '
        Me.lblNetWeightUnit.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblNetWeightUnit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblNetWeightUnit.Location = New System.Drawing.Point(303, 389)
        Me.lblNetWeightUnit.Name = "lblNetWeightUnit"
        Me.lblNetWeightUnit.Size = New System.Drawing.Size(111, 36)
        Me.lblNetWeightUnit.TabIndex = 21
        Me.lblNetWeightUnit.Text = "Kgs"
        Me.lblNetWeightUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNetWeight
        '
        Me.txtNetWeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNetWeight.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtNetWeight.Location = New System.Drawing.Point(183, 392)
        Me.txtNetWeight.Name = "txtNetWeight"
        Me.txtNetWeight.Size = New System.Drawing.Size(114, 33)
        Me.txtNetWeight.TabIndex = 20
        '
        'txtGrossWeight
        '
        Me.txtGrossWeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGrossWeight.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtGrossWeight.Location = New System.Drawing.Point(183, 352)
        Me.txtGrossWeight.Name = "txtGrossWeight"
        Me.txtGrossWeight.Size = New System.Drawing.Size(114, 33)
        Me.txtGrossWeight.TabIndex = 17
        '
        'lblNetWeight
        '
        Me.lblNetWeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNetWeight.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblNetWeight.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblNetWeight.Location = New System.Drawing.Point(3, 389)
        Me.lblNetWeight.Name = "lblNetWeight"
        Me.lblNetWeight.Size = New System.Drawing.Size(174, 40)
        Me.lblNetWeight.TabIndex = 19
        Me.lblNetWeight.Text = "Net weight"
        Me.lblNetWeight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblWeightUnit
        '
        Me.lblWeightUnit.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblWeightUnit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblWeightUnit.Location = New System.Drawing.Point(303, 349)
        Me.lblWeightUnit.Name = "lblWeightUnit"
        Me.lblWeightUnit.Size = New System.Drawing.Size(99, 40)
        Me.lblWeightUnit.TabIndex = 18
        Me.lblWeightUnit.Text = "Kgs"
        Me.lblWeightUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblGrossWeight
        '
        Me.lblGrossWeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGrossWeight.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblGrossWeight.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblGrossWeight.Location = New System.Drawing.Point(3, 349)
        Me.lblGrossWeight.Name = "lblGrossWeight"
        Me.lblGrossWeight.Size = New System.Drawing.Size(174, 40)
        Me.lblGrossWeight.TabIndex = 16
        Me.lblGrossWeight.Text = "Gross weight"
        Me.lblGrossWeight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboPalletType
        '
        Me.cboPalletType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboPalletType.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboPalletType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboPalletType.ColumnNum = 1
        Me.tlpReturn.SetColumnSpan(Me.cboPalletType, 2)
        Me.cboPalletType.ColumnWidth = "121"
        Me.cboPalletType.DisplayMember = "Text"
        Me.cboPalletType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboPalletType.DropDownBackColor = System.Drawing.Color.FromArgb(193, 210, 238)
        Me.cboPalletType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboPalletType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboPalletType.DropDownWidth = 141
        Me.cboPalletType.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboPalletType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboPalletType.GridLineHorizontal = False
        Me.cboPalletType.GridLineVertical = False
        Me.cboPalletType.LimitToList = True
        Me.cboPalletType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Items
        Me.cboPalletType.Location = New System.Drawing.Point(183, 312)
        Me.cboPalletType.ManagingFastMouseMoving = True
        Me.cboPalletType.ManagingFastMouseMovingInterval = 30
        Me.cboPalletType.Name = "cboPalletType"
        Me.cboPalletType.Size = New System.Drawing.Size(296, 34)
        Me.cboPalletType.TabIndex = 11
        '
        'lblPalletType
        '
        Me.lblPalletType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPalletType.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblPalletType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPalletType.Location = New System.Drawing.Point(3, 309)
        Me.lblPalletType.Name = "lblPalletType"
        Me.lblPalletType.Size = New System.Drawing.Size(174, 40)
        Me.lblPalletType.TabIndex = 10
        Me.lblPalletType.Text = "Pallet type"
        Me.lblPalletType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboOrder
        '
        Me.cboOrder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboOrder.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboOrder.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboOrder.ColumnNum = 1
        Me.tlpReturn.SetColumnSpan(Me.cboOrder, 2)
        Me.cboOrder.ColumnWidth = "121"
        Me.cboOrder.DisplayMember = "Text"
        Me.cboOrder.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboOrder.DropDownBackColor = System.Drawing.Color.FromArgb(193, 210, 238)
        Me.cboOrder.DropDownForeColor = System.Drawing.Color.Black
        Me.cboOrder.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboOrder.DropDownWidth = 141
        Me.cboOrder.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboOrder.GridLineColor = System.Drawing.Color.LightGray
        Me.cboOrder.GridLineHorizontal = False
        Me.cboOrder.GridLineVertical = False
        Me.cboOrder.LimitToList = True
        Me.cboOrder.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Items
        Me.cboOrder.Location = New System.Drawing.Point(183, 113)
        Me.cboOrder.ManagingFastMouseMoving = True
        Me.cboOrder.ManagingFastMouseMovingInterval = 30
        Me.cboOrder.Name = "cboOrder"
        Me.cboOrder.Size = New System.Drawing.Size(296, 34)
        Me.cboOrder.TabIndex = 4
        '
        'lblProduct
        '
        Me.lblProduct.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProduct.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblProduct.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblProduct.Location = New System.Drawing.Point(3, 150)
        Me.lblProduct.Name = "lblProduct"
        Me.lblProduct.Size = New System.Drawing.Size(174, 39)
        Me.lblProduct.TabIndex = 5
        Me.lblProduct.Text = "Stock code"
        Me.lblProduct.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtItemCount
        '
        Me.txtItemCount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtItemCount.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtItemCount.Location = New System.Drawing.Point(183, 272)
        Me.txtItemCount.Name = "txtItemCount"
        Me.txtItemCount.Size = New System.Drawing.Size(114, 33)
        Me.txtItemCount.TabIndex = 7
        Me.txtItemCount.Visible = False
        '
        'lblItemCount
        '
        Me.lblItemCount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblItemCount.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblItemCount.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblItemCount.Location = New System.Drawing.Point(3, 269)
        Me.lblItemCount.Name = "lblItemCount"
        Me.lblItemCount.Size = New System.Drawing.Size(174, 40)
        Me.lblItemCount.TabIndex = 6
        Me.lblItemCount.Text = "Count per unit"
        Me.lblItemCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblItemCount.Visible = False
        '
        'cboCustomer
        '
        Me.cboCustomer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboCustomer.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboCustomer.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboCustomer.ColumnNum = 1
        Me.tlpReturn.SetColumnSpan(Me.cboCustomer, 2)
        Me.cboCustomer.ColumnWidth = "121"
        Me.cboCustomer.DisplayMember = "Text"
        Me.cboCustomer.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboCustomer.DropDownBackColor = System.Drawing.Color.FromArgb(193, 210, 238)
        Me.cboCustomer.DropDownForeColor = System.Drawing.Color.Black
        Me.cboCustomer.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboCustomer.DropDownWidth = 141
        Me.cboCustomer.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboCustomer.GridLineColor = System.Drawing.Color.LightGray
        Me.cboCustomer.GridLineHorizontal = False
        Me.cboCustomer.GridLineVertical = False
        Me.cboCustomer.LimitToList = True
        Me.cboCustomer.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Items
        Me.cboCustomer.Location = New System.Drawing.Point(183, 73)
        Me.cboCustomer.ManagingFastMouseMoving = True
        Me.cboCustomer.ManagingFastMouseMovingInterval = 30
        Me.cboCustomer.Name = "cboCustomer"
        Me.cboCustomer.Size = New System.Drawing.Size(296, 34)
        Me.cboCustomer.TabIndex = 2
        '
        'txtQuantity
        '
        Me.txtQuantity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtQuantity.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtQuantity.Location = New System.Drawing.Point(183, 232)
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(114, 33)
        Me.txtQuantity.TabIndex = 5
        Me.txtQuantity.Tag = "0"
        '
        'cboUnitType
        '
        Me.cboUnitType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboUnitType.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboUnitType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboUnitType.ColumnNum = 1
        Me.tlpReturn.SetColumnSpan(Me.cboUnitType, 2)
        Me.cboUnitType.ColumnWidth = "121"
        Me.cboUnitType.DisplayMember = "Text"
        Me.cboUnitType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboUnitType.DropDownBackColor = System.Drawing.Color.FromArgb(193, 210, 238)
        Me.cboUnitType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboUnitType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboUnitType.DropDownWidth = 141
        Me.cboUnitType.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboUnitType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboUnitType.GridLineHorizontal = False
        Me.cboUnitType.GridLineVertical = False
        Me.cboUnitType.LimitToList = True
        Me.cboUnitType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Items
        Me.cboUnitType.Location = New System.Drawing.Point(183, 193)
        Me.cboUnitType.ManagingFastMouseMoving = True
        Me.cboUnitType.ManagingFastMouseMovingInterval = 30
        Me.cboUnitType.Name = "cboUnitType"
        Me.cboUnitType.Size = New System.Drawing.Size(296, 34)
        Me.cboUnitType.TabIndex = 3
        '
        'lblQuantity
        '
        Me.lblQuantity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblQuantity.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblQuantity.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblQuantity.Location = New System.Drawing.Point(3, 229)
        Me.lblQuantity.Name = "lblQuantity"
        Me.lblQuantity.Size = New System.Drawing.Size(174, 40)
        Me.lblQuantity.TabIndex = 4
        Me.lblQuantity.Text = "No of units"
        Me.lblQuantity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUnitType
        '
        Me.lblUnitType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUnitType.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblUnitType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblUnitType.Location = New System.Drawing.Point(3, 190)
        Me.lblUnitType.Name = "lblUnitType"
        Me.lblUnitType.Size = New System.Drawing.Size(174, 37)
        Me.lblUnitType.TabIndex = 2
        Me.lblUnitType.Text = "Unit type"
        Me.lblUnitType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkReject
        '
        Me.chkReject.AutoSize = True
        Me.tlpReturn.SetColumnSpan(Me.chkReject, 2)
        Me.chkReject.Location = New System.Drawing.Point(183, 511)
        Me.chkReject.Name = "chkReject"
        Me.chkReject.Size = New System.Drawing.Size(239, 29)
        Me.chkReject.TabIndex = 30
        Me.chkReject.Text = "Reject by Customer"
        Me.chkReject.UseVisualStyleBackColor = True
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.Font = New System.Drawing.Font("Verdana", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnAccept.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAccept.Location = New System.Drawing.Point(499, 479)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(248, 116)
        Me.btnAccept.TabIndex = 7
        Me.btnAccept.Text = "Receive Product"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'grpOptions
        '
        Me.grpOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpOptions.Controls.Add(Me.btnClear)
        Me.grpOptions.Controls.Add(Me.chkBarcoded)
        Me.grpOptions.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.grpOptions.Location = New System.Drawing.Point(499, 2)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(248, 95)
        Me.grpOptions.TabIndex = 8
        Me.grpOptions.TabStop = False
        Me.grpOptions.Text = "Options"
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Font = New System.Drawing.Font("Verdana", 14.25!)
        Me.btnClear.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClear.Location = New System.Drawing.Point(3, 54)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(242, 33)
        Me.btnClear.TabIndex = 3
        Me.btnClear.Text = "Clear Details"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'chkBarcoded
        '
        Me.chkBarcoded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBarcoded.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkBarcoded.Font = New System.Drawing.Font("Verdana", 14.25!)
        Me.chkBarcoded.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkBarcoded.Location = New System.Drawing.Point(3, 17)
        Me.chkBarcoded.Name = "chkBarcoded"
        Me.chkBarcoded.Size = New System.Drawing.Size(242, 33)
        Me.chkBarcoded.TabIndex = 0
        Me.chkBarcoded.Text = "Barcoded"
        Me.chkBarcoded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkBarcoded.UseVisualStyleBackColor = True
        '
        'grpPrevious
        '
        Me.grpPrevious.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPrevious.Controls.Add(Me.btnReprintLabel)
        Me.grpPrevious.Controls.Add(Me.btnDelete)
        Me.grpPrevious.Controls.Add(Me.flexPrevious)
        Me.grpPrevious.Location = New System.Drawing.Point(499, 103)
        Me.grpPrevious.Name = "grpPrevious"
        Me.grpPrevious.Size = New System.Drawing.Size(248, 370)
        Me.grpPrevious.TabIndex = 6
        Me.grpPrevious.TabStop = False
        Me.grpPrevious.Text = "Previous Returns"
        '
        'btnReprintLabel
        '
        Me.btnReprintLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReprintLabel.Font = New System.Drawing.Font("Verdana", 14.25!)
        Me.btnReprintLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnReprintLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnReprintLabel.Location = New System.Drawing.Point(6, 325)
        Me.btnReprintLabel.Name = "btnReprintLabel"
        Me.btnReprintLabel.Size = New System.Drawing.Size(109, 39)
        Me.btnReprintLabel.TabIndex = 9
        Me.btnReprintLabel.Text = "Reprint"
        Me.btnReprintLabel.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Font = New System.Drawing.Font("Verdana", 14.25!)
        Me.btnDelete.ForeColor = System.Drawing.Color.Red
        Me.btnDelete.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDelete.Location = New System.Drawing.Point(131, 325)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(111, 39)
        Me.btnDelete.TabIndex = 8
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'flexPrevious
        '
        Me.flexPrevious.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexPrevious.ColumnInfo = "0,0,0,0,0,95,Columns:"
        Me.flexPrevious.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.flexPrevious.Location = New System.Drawing.Point(3, 17)
        Me.flexPrevious.Name = "flexPrevious"
        Me.flexPrevious.Rows.Count = 0
        Me.flexPrevious.Rows.DefaultSize = 19
        Me.flexPrevious.Rows.Fixed = 0
        Me.flexPrevious.ShowCellLabels = True
        Me.flexPrevious.Size = New System.Drawing.Size(242, 302)
        Me.flexPrevious.StyleInfo = resources.GetString("flexPrevious.StyleInfo")
        Me.flexPrevious.TabIndex = 0
        '
        'frmCustomerReturns
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(759, 598)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.grpPrevious)
        Me.Controls.Add(Me.grpReturn)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmCustomerReturns"
        Me.ShowInTaskbar = False
        Me.Text = "Customer Returns"
        Me.grpReturn.ResumeLayout(False)
        Me.tlpReturn.ResumeLayout(False)
        Me.tlpReturn.PerformLayout()
        Me.grpOptions.ResumeLayout(False)
        Me.grpPrevious.ResumeLayout(False)
        CType(Me.flexPrevious, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpReturn As System.Windows.Forms.GroupBox
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents grpOptions As System.Windows.Forms.GroupBox
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents chkBarcoded As System.Windows.Forms.CheckBox
    Friend WithEvents grpPrevious As System.Windows.Forms.GroupBox
    Friend WithEvents flexPrevious As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tlpReturn As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cboStore As RentaRio.FlatComboBox
    Friend WithEvents lblScanStatus As System.Windows.Forms.Label
    Friend WithEvents lblStore As System.Windows.Forms.Label
    Friend WithEvents cboLocation As RentaRio.FlatComboBox
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents lblBarcode As System.Windows.Forms.Label
    Friend WithEvents lnkCustomer As System.Windows.Forms.LinkLabel
    Friend WithEvents txtBarcode As System.Windows.Forms.TextBox
    Friend WithEvents lnkOrder As System.Windows.Forms.LinkLabel
    Friend WithEvents cboStockCode As RentaRio.FlatComboBox
    Friend WithEvents lblNetWeightUnit As System.Windows.Forms.Label
    Friend WithEvents txtNetWeight As System.Windows.Forms.TextBox
    Friend WithEvents txtGrossWeight As System.Windows.Forms.TextBox
    Friend WithEvents lblNetWeight As System.Windows.Forms.Label
    Friend WithEvents lblWeightUnit As System.Windows.Forms.Label
    Friend WithEvents lblGrossWeight As System.Windows.Forms.Label
    Friend WithEvents cboPalletType As RentaRio.FlatComboBox
    Friend WithEvents lblPalletType As System.Windows.Forms.Label
    Friend WithEvents cboOrder As RentaRio.FlatComboBox
    Friend WithEvents lblProduct As System.Windows.Forms.Label
    Friend WithEvents txtItemCount As System.Windows.Forms.TextBox
    Friend WithEvents lblItemCount As System.Windows.Forms.Label
    Friend WithEvents cboCustomer As RentaRio.FlatComboBox
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents cboUnitType As RentaRio.FlatComboBox
    Friend WithEvents lblQuantity As System.Windows.Forms.Label
    Friend WithEvents lblUnitType As System.Windows.Forms.Label
    Friend WithEvents chkReject As System.Windows.Forms.CheckBox
    Friend WithEvents btnReprintLabel As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
End Class

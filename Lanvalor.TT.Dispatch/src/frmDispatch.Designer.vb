Imports Lanvalor.TT.StockControl
Imports Lanvalor.TT.Common

Partial Class frmDispatch
    Inherits System.Windows.Forms.Form

    'WARNING: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDispatch))
        Me.grpLocation = New System.Windows.Forms.GroupBox
        Me.cboLocation = New RentaRio.FlatComboBox
        Me.grpOptions = New System.Windows.Forms.GroupBox
        Me.chkBarcodeAutoScan = New System.Windows.Forms.CheckBox
        Me.btnPrintGDN = New System.Windows.Forms.Button
        Me.btnClear = New System.Windows.Forms.Button
        Me.chkBarcoded = New System.Windows.Forms.CheckBox
        Me.grpDispatch = New System.Windows.Forms.GroupBox
        Me.cboDispatch = New RentaRio.FlatComboBox
        Me.tbcDispatch = New System.Windows.Forms.TabControl
        Me.tabLorry = New System.Windows.Forms.TabPage
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnLookup = New System.Windows.Forms.Button
        Me.btnSaveLorry = New System.Windows.Forms.Button
        Me.chkLorryComplete = New System.Windows.Forms.CheckBox
        Me.tlpLorry = New System.Windows.Forms.TableLayoutPanel
        Me.cboArrivalAirport = New RentaRio.FlatComboBox
        Me.cboDepartureAirport = New RentaRio.FlatComboBox
        Me.lblDepartureAirport = New System.Windows.Forms.Label
        Me.lblDriver = New System.Windows.Forms.Label
        Me.lblETA = New System.Windows.Forms.Label
        Me.dtpETA = New System.Windows.Forms.DateTimePicker
        Me.lblGDN = New System.Windows.Forms.Label
        Me.txtGDN = New System.Windows.Forms.TextBox
        Me.lblLorryReg = New System.Windows.Forms.Label
        Me.lblConsignment = New System.Windows.Forms.Label
        Me.lblDispatchDate = New System.Windows.Forms.Label
        Me.dtpDispatch = New System.Windows.Forms.DateTimePicker
        Me.cboDepot = New RentaRio.FlatComboBox
        Me.lblDepot = New System.Windows.Forms.Label
        Me.txtConsignment = New System.Windows.Forms.TextBox
        Me.txtLorryReg = New System.Windows.Forms.TextBox
        Me.lblHaulier = New System.Windows.Forms.Label
        Me.cboHaulier = New RentaRio.FlatComboBox
        Me.txtDriver = New System.Windows.Forms.TextBox
        Me.txtAirlineName = New System.Windows.Forms.TextBox
        Me.txtFlightRef = New System.Windows.Forms.TextBox
        Me.txtPortodDeparture = New System.Windows.Forms.TextBox
        Me.txtPortOfArrival = New System.Windows.Forms.TextBox
        Me.lblAirlinename = New System.Windows.Forms.Label
        Me.lblFlightref = New System.Windows.Forms.Label
        Me.lblportofdeparture = New System.Windows.Forms.Label
        Me.lblportofarrival = New System.Windows.Forms.Label
        Me.lblArrivalAirport = New System.Windows.Forms.Label
        Me.tabItem = New System.Windows.Forms.TabPage
        Me.btnViewStocks = New System.Windows.Forms.Button
        Me.grpPallet = New System.Windows.Forms.GroupBox
        Me.btnGetWeights = New System.Windows.Forms.Button
        Me.txtDispatchTemp = New System.Windows.Forms.TextBox
        Me.lblDispatchTemp = New System.Windows.Forms.Label
        Me.chkAutoCalcStock = New System.Windows.Forms.CheckBox
        Me.grpRemainingPallet = New System.Windows.Forms.GroupBox
        Me.cboPalletType = New RentaRio.FlatComboBox
        Me.chkCloseStock = New System.Windows.Forms.CheckBox
        Me.cboPosition = New RentaRio.FlatComboBox
        Me.lblPosition = New System.Windows.Forms.Label
        Me.btnLogDispatch = New System.Windows.Forms.Button
        Me.flexUnits = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.lblStockQuantity = New System.Windows.Forms.Label
        Me.lblOrderQuantity = New System.Windows.Forms.Label
        Me.lblQuantityReq = New System.Windows.Forms.Label
        Me.lblQuantityStock = New System.Windows.Forms.Label
        Me.grpBarcode = New System.Windows.Forms.GroupBox
        Me.lblScanStatus = New System.Windows.Forms.Label
        Me.txtBarcode = New System.Windows.Forms.TextBox
        Me.grpSalesOrder = New System.Windows.Forms.GroupBox
        Me.btnViewStatus = New System.Windows.Forms.Button
        Me.cboSalesOrder = New RentaRio.FlatComboBox
        Me.grpStockItem = New System.Windows.Forms.GroupBox
        Me.chkFreeStock = New System.Windows.Forms.CheckBox
        Me.cboStockCode = New RentaRio.FlatComboBox
        Me.cboStockItem = New RentaRio.FlatComboBox
        Me.tabCurrent = New System.Windows.Forms.TabPage
        Me.grpUpdatePosition = New System.Windows.Forms.GroupBox
        Me.btnDispatchLabel = New System.Windows.Forms.Button
        Me.btnRemoveItem = New System.Windows.Forms.Button
        Me.btnUpdatePosition = New System.Windows.Forms.Button
        Me.cboUpdatePosition = New RentaRio.FlatComboBox
        Me.flexLorry = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.COMScales = New System.IO.Ports.SerialPort(Me.components)
        Me.grpLocation.SuspendLayout()
        Me.grpOptions.SuspendLayout()
        Me.grpDispatch.SuspendLayout()
        Me.tbcDispatch.SuspendLayout()
        Me.tabLorry.SuspendLayout()
        Me.tlpLorry.SuspendLayout()
        Me.tabItem.SuspendLayout()
        Me.grpPallet.SuspendLayout()
        Me.grpRemainingPallet.SuspendLayout()
        CType(Me.flexUnits, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBarcode.SuspendLayout()
        Me.grpSalesOrder.SuspendLayout()
        Me.grpStockItem.SuspendLayout()
        Me.tabCurrent.SuspendLayout()
        Me.grpUpdatePosition.SuspendLayout()
        CType(Me.flexLorry, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpLocation
        '
        resources.ApplyResources(Me.grpLocation, "grpLocation")
        Me.grpLocation.Controls.Add(Me.cboLocation)
        Me.grpLocation.Name = "grpLocation"
        Me.grpLocation.TabStop = False
        '
        'cboLocation
        '
        Me.cboLocation.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLocation.ColumnNum = 1
        Me.cboLocation.ColumnWidth = "121"
        Me.cboLocation.DisplayMember = "Text"
        resources.ApplyResources(Me.cboLocation, "cboLocation")
        Me.cboLocation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLocation.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboLocation.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLocation.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.MyDropDownList
        Me.cboLocation.DropDownWidth = 141
        Me.cboLocation.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLocation.GridLineHorizontal = False
        Me.cboLocation.GridLineVertical = False
        Me.cboLocation.LimitToList = True
        Me.cboLocation.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboLocation.ManagingFastMouseMoving = True
        Me.cboLocation.ManagingFastMouseMovingInterval = 30
        Me.cboLocation.Name = "cboLocation"
        '
        'grpOptions
        '
        resources.ApplyResources(Me.grpOptions, "grpOptions")
        Me.grpOptions.Controls.Add(Me.chkBarcodeAutoScan)
        Me.grpOptions.Controls.Add(Me.btnPrintGDN)
        Me.grpOptions.Controls.Add(Me.btnClear)
        Me.grpOptions.Controls.Add(Me.chkBarcoded)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.TabStop = False
        '
        'chkBarcodeAutoScan
        '
        resources.ApplyResources(Me.chkBarcodeAutoScan, "chkBarcodeAutoScan")
        Me.chkBarcodeAutoScan.Name = "chkBarcodeAutoScan"
        Me.chkBarcodeAutoScan.UseVisualStyleBackColor = True
        '
        'btnPrintGDN
        '
        resources.ApplyResources(Me.btnPrintGDN, "btnPrintGDN")
        Me.btnPrintGDN.Name = "btnPrintGDN"
        Me.btnPrintGDN.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        resources.ApplyResources(Me.btnClear, "btnClear")
        Me.btnClear.Name = "btnClear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'chkBarcoded
        '
        resources.ApplyResources(Me.chkBarcoded, "chkBarcoded")
        Me.chkBarcoded.Name = "chkBarcoded"
        Me.chkBarcoded.UseVisualStyleBackColor = True
        '
        'grpDispatch
        '
        resources.ApplyResources(Me.grpDispatch, "grpDispatch")
        Me.grpDispatch.Controls.Add(Me.cboDispatch)
        Me.grpDispatch.Name = "grpDispatch"
        Me.grpDispatch.TabStop = False
        '
        'cboDispatch
        '
        Me.cboDispatch.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboDispatch.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboDispatch.ColumnNum = 1
        Me.cboDispatch.ColumnWidth = "121"
        Me.cboDispatch.DisplayMember = "Text"
        resources.ApplyResources(Me.cboDispatch, "cboDispatch")
        Me.cboDispatch.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboDispatch.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboDispatch.DropDownForeColor = System.Drawing.Color.Black
        Me.cboDispatch.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.MyDropDownList
        Me.cboDispatch.DropDownWidth = 141
        Me.cboDispatch.GridLineColor = System.Drawing.Color.LightGray
        Me.cboDispatch.GridLineHorizontal = False
        Me.cboDispatch.GridLineVertical = False
        Me.cboDispatch.LimitToList = True
        Me.cboDispatch.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboDispatch.ManagingFastMouseMoving = True
        Me.cboDispatch.ManagingFastMouseMovingInterval = 30
        Me.cboDispatch.Name = "cboDispatch"
        '
        'tbcDispatch
        '
        resources.ApplyResources(Me.tbcDispatch, "tbcDispatch")
        Me.tbcDispatch.Controls.Add(Me.tabLorry)
        Me.tbcDispatch.Controls.Add(Me.tabItem)
        Me.tbcDispatch.Controls.Add(Me.tabCurrent)
        Me.tbcDispatch.Name = "tbcDispatch"
        Me.tbcDispatch.SelectedIndex = 0
        '
        'tabLorry
        '
        Me.tabLorry.BackColor = System.Drawing.SystemColors.Control
        Me.tabLorry.Controls.Add(Me.btnDelete)
        Me.tabLorry.Controls.Add(Me.btnLookup)
        Me.tabLorry.Controls.Add(Me.btnSaveLorry)
        Me.tabLorry.Controls.Add(Me.chkLorryComplete)
        Me.tabLorry.Controls.Add(Me.tlpLorry)
        resources.ApplyResources(Me.tabLorry, "tabLorry")
        Me.tabLorry.Name = "tabLorry"
        '
        'btnDelete
        '
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.ForeColor = System.Drawing.Color.Maroon
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnLookup
        '
        resources.ApplyResources(Me.btnLookup, "btnLookup")
        Me.btnLookup.Name = "btnLookup"
        Me.btnLookup.UseVisualStyleBackColor = True
        '
        'btnSaveLorry
        '
        resources.ApplyResources(Me.btnSaveLorry, "btnSaveLorry")
        Me.btnSaveLorry.Name = "btnSaveLorry"
        Me.btnSaveLorry.UseVisualStyleBackColor = True
        '
        'chkLorryComplete
        '
        resources.ApplyResources(Me.chkLorryComplete, "chkLorryComplete")
        Me.chkLorryComplete.Name = "chkLorryComplete"
        Me.chkLorryComplete.UseVisualStyleBackColor = True
        '
        'tlpLorry
        '
        resources.ApplyResources(Me.tlpLorry, "tlpLorry")
        Me.tlpLorry.Controls.Add(Me.cboArrivalAirport, 1, 13)
        Me.tlpLorry.Controls.Add(Me.cboDepartureAirport, 1, 12)
        Me.tlpLorry.Controls.Add(Me.lblDepartureAirport, 0, 12)
        Me.tlpLorry.Controls.Add(Me.lblDriver, 0, 7)
        Me.tlpLorry.Controls.Add(Me.lblETA, 0, 2)
        Me.tlpLorry.Controls.Add(Me.dtpETA, 1, 2)
        Me.tlpLorry.Controls.Add(Me.lblGDN, 0, 3)
        Me.tlpLorry.Controls.Add(Me.txtGDN, 1, 3)
        Me.tlpLorry.Controls.Add(Me.lblLorryReg, 0, 6)
        Me.tlpLorry.Controls.Add(Me.lblConsignment, 0, 4)
        Me.tlpLorry.Controls.Add(Me.lblDispatchDate, 0, 0)
        Me.tlpLorry.Controls.Add(Me.dtpDispatch, 1, 0)
        Me.tlpLorry.Controls.Add(Me.cboDepot, 1, 1)
        Me.tlpLorry.Controls.Add(Me.lblDepot, 0, 1)
        Me.tlpLorry.Controls.Add(Me.txtConsignment, 1, 4)
        Me.tlpLorry.Controls.Add(Me.txtLorryReg, 1, 6)
        Me.tlpLorry.Controls.Add(Me.lblHaulier, 0, 5)
        Me.tlpLorry.Controls.Add(Me.cboHaulier, 1, 5)
        Me.tlpLorry.Controls.Add(Me.txtDriver, 1, 7)
        Me.tlpLorry.Controls.Add(Me.txtAirlineName, 1, 8)
        Me.tlpLorry.Controls.Add(Me.txtFlightRef, 1, 9)
        Me.tlpLorry.Controls.Add(Me.txtPortodDeparture, 1, 10)
        Me.tlpLorry.Controls.Add(Me.txtPortOfArrival, 1, 11)
        Me.tlpLorry.Controls.Add(Me.lblAirlinename, 0, 8)
        Me.tlpLorry.Controls.Add(Me.lblFlightref, 0, 9)
        Me.tlpLorry.Controls.Add(Me.lblportofdeparture, 0, 10)
        Me.tlpLorry.Controls.Add(Me.lblportofarrival, 0, 11)
        Me.tlpLorry.Controls.Add(Me.lblArrivalAirport, 0, 13)
        Me.tlpLorry.Name = "tlpLorry"
        '
        'cboArrivalAirport
        '
        resources.ApplyResources(Me.cboArrivalAirport, "cboArrivalAirport")
        Me.cboArrivalAirport.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboArrivalAirport.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboArrivalAirport.ColumnNum = 1
        Me.cboArrivalAirport.ColumnWidth = "121"
        Me.cboArrivalAirport.DisplayMember = "Text"
        Me.cboArrivalAirport.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboArrivalAirport.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboArrivalAirport.DropDownForeColor = System.Drawing.Color.Black
        Me.cboArrivalAirport.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.MyDropDownList
        Me.cboArrivalAirport.DropDownWidth = 141
        Me.cboArrivalAirport.GridLineColor = System.Drawing.Color.LightGray
        Me.cboArrivalAirport.GridLineHorizontal = False
        Me.cboArrivalAirport.GridLineVertical = False
        Me.cboArrivalAirport.LimitToList = False
        Me.cboArrivalAirport.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboArrivalAirport.ManagingFastMouseMoving = True
        Me.cboArrivalAirport.ManagingFastMouseMovingInterval = 30
        Me.cboArrivalAirport.Name = "cboArrivalAirport"
        Me.cboArrivalAirport.Tag = "ArrivalAirport"
        '
        'cboDepartureAirport
        '
        resources.ApplyResources(Me.cboDepartureAirport, "cboDepartureAirport")
        Me.cboDepartureAirport.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboDepartureAirport.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboDepartureAirport.ColumnNum = 1
        Me.cboDepartureAirport.ColumnWidth = "121"
        Me.cboDepartureAirport.DisplayMember = "Text"
        Me.cboDepartureAirport.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboDepartureAirport.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboDepartureAirport.DropDownForeColor = System.Drawing.Color.Black
        Me.cboDepartureAirport.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.MyDropDownList
        Me.cboDepartureAirport.DropDownWidth = 141
        Me.cboDepartureAirport.GridLineColor = System.Drawing.Color.LightGray
        Me.cboDepartureAirport.GridLineHorizontal = False
        Me.cboDepartureAirport.GridLineVertical = False
        Me.cboDepartureAirport.LimitToList = False
        Me.cboDepartureAirport.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboDepartureAirport.ManagingFastMouseMoving = True
        Me.cboDepartureAirport.ManagingFastMouseMovingInterval = 30
        Me.cboDepartureAirport.Name = "cboDepartureAirport"
        Me.cboDepartureAirport.Tag = "DepartureAirport"
        '
        'lblDepartureAirport
        '
        resources.ApplyResources(Me.lblDepartureAirport, "lblDepartureAirport")
        Me.lblDepartureAirport.Name = "lblDepartureAirport"
        '
        'lblDriver
        '
        resources.ApplyResources(Me.lblDriver, "lblDriver")
        Me.lblDriver.Name = "lblDriver"
        '
        'lblETA
        '
        resources.ApplyResources(Me.lblETA, "lblETA")
        Me.lblETA.Name = "lblETA"
        '
        'dtpETA
        '
        resources.ApplyResources(Me.dtpETA, "dtpETA")
        Me.dtpETA.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpETA.Name = "dtpETA"
        Me.dtpETA.Tag = "ETA"
        '
        'lblGDN
        '
        resources.ApplyResources(Me.lblGDN, "lblGDN")
        Me.lblGDN.Name = "lblGDN"
        '
        'txtGDN
        '
        resources.ApplyResources(Me.txtGDN, "txtGDN")
        Me.txtGDN.Name = "txtGDN"
        Me.txtGDN.Tag = "GDN"
        '
        'lblLorryReg
        '
        resources.ApplyResources(Me.lblLorryReg, "lblLorryReg")
        Me.lblLorryReg.Name = "lblLorryReg"
        '
        'lblConsignment
        '
        resources.ApplyResources(Me.lblConsignment, "lblConsignment")
        Me.lblConsignment.Name = "lblConsignment"
        '
        'lblDispatchDate
        '
        resources.ApplyResources(Me.lblDispatchDate, "lblDispatchDate")
        Me.lblDispatchDate.Name = "lblDispatchDate"
        '
        'dtpDispatch
        '
        resources.ApplyResources(Me.dtpDispatch, "dtpDispatch")
        Me.dtpDispatch.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDispatch.Name = "dtpDispatch"
        Me.dtpDispatch.Tag = "DispatchDate"
        '
        'cboDepot
        '
        resources.ApplyResources(Me.cboDepot, "cboDepot")
        Me.cboDepot.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboDepot.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboDepot.ColumnNum = 1
        Me.cboDepot.ColumnWidth = "121"
        Me.cboDepot.DisplayMember = "Text"
        Me.cboDepot.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboDepot.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboDepot.DropDownForeColor = System.Drawing.Color.Black
        Me.cboDepot.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.MyDropDownList
        Me.cboDepot.DropDownWidth = 141
        Me.cboDepot.GridLineColor = System.Drawing.Color.LightGray
        Me.cboDepot.GridLineHorizontal = False
        Me.cboDepot.GridLineVertical = False
        Me.cboDepot.LimitToList = True
        Me.cboDepot.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboDepot.ManagingFastMouseMoving = True
        Me.cboDepot.ManagingFastMouseMovingInterval = 30
        Me.cboDepot.Name = "cboDepot"
        Me.cboDepot.Tag = "CustomerID"
        '
        'lblDepot
        '
        resources.ApplyResources(Me.lblDepot, "lblDepot")
        Me.lblDepot.Name = "lblDepot"
        '
        'txtConsignment
        '
        resources.ApplyResources(Me.txtConsignment, "txtConsignment")
        Me.txtConsignment.Name = "txtConsignment"
        Me.txtConsignment.Tag = "ConsignmentNo"
        '
        'txtLorryReg
        '
        resources.ApplyResources(Me.txtLorryReg, "txtLorryReg")
        Me.txtLorryReg.Name = "txtLorryReg"
        Me.txtLorryReg.Tag = "LorryReg"
        '
        'lblHaulier
        '
        resources.ApplyResources(Me.lblHaulier, "lblHaulier")
        Me.lblHaulier.Name = "lblHaulier"
        '
        'cboHaulier
        '
        resources.ApplyResources(Me.cboHaulier, "cboHaulier")
        Me.cboHaulier.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboHaulier.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboHaulier.ColumnNum = 1
        Me.cboHaulier.ColumnWidth = "121"
        Me.cboHaulier.DisplayMember = "Text"
        Me.cboHaulier.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboHaulier.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboHaulier.DropDownForeColor = System.Drawing.Color.Black
        Me.cboHaulier.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.MyDropDownList
        Me.cboHaulier.DropDownWidth = 141
        Me.cboHaulier.GridLineColor = System.Drawing.Color.LightGray
        Me.cboHaulier.GridLineHorizontal = False
        Me.cboHaulier.GridLineVertical = False
        Me.cboHaulier.LimitToList = False
        Me.cboHaulier.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboHaulier.ManagingFastMouseMoving = True
        Me.cboHaulier.ManagingFastMouseMovingInterval = 30
        Me.cboHaulier.Name = "cboHaulier"
        Me.cboHaulier.Tag = "Haulier"
        '
        'txtDriver
        '
        resources.ApplyResources(Me.txtDriver, "txtDriver")
        Me.txtDriver.Name = "txtDriver"
        Me.txtDriver.Tag = "Driver"
        '
        'txtAirlineName
        '
        resources.ApplyResources(Me.txtAirlineName, "txtAirlineName")
        Me.txtAirlineName.Name = "txtAirlineName"
        Me.txtAirlineName.Tag = "AirlineName"
        '
        'txtFlightRef
        '
        resources.ApplyResources(Me.txtFlightRef, "txtFlightRef")
        Me.txtFlightRef.Name = "txtFlightRef"
        Me.txtFlightRef.Tag = "FlightRef"
        '
        'txtPortodDeparture
        '
        resources.ApplyResources(Me.txtPortodDeparture, "txtPortodDeparture")
        Me.txtPortodDeparture.Name = "txtPortodDeparture"
        Me.txtPortodDeparture.Tag = "DeparturePort"
        '
        'txtPortOfArrival
        '
        resources.ApplyResources(Me.txtPortOfArrival, "txtPortOfArrival")
        Me.txtPortOfArrival.Name = "txtPortOfArrival"
        Me.txtPortOfArrival.Tag = "ArrivalPort"
        '
        'lblAirlinename
        '
        resources.ApplyResources(Me.lblAirlinename, "lblAirlinename")
        Me.lblAirlinename.Name = "lblAirlinename"
        '
        'lblFlightref
        '
        resources.ApplyResources(Me.lblFlightref, "lblFlightref")
        Me.lblFlightref.Name = "lblFlightref"
        '
        'lblportofdeparture
        '
        resources.ApplyResources(Me.lblportofdeparture, "lblportofdeparture")
        Me.lblportofdeparture.Name = "lblportofdeparture"
        '
        'lblportofarrival
        '
        resources.ApplyResources(Me.lblportofarrival, "lblportofarrival")
        Me.lblportofarrival.Name = "lblportofarrival"
        '
        'lblArrivalAirport
        '
        resources.ApplyResources(Me.lblArrivalAirport, "lblArrivalAirport")
        Me.lblArrivalAirport.Name = "lblArrivalAirport"
        '
        'tabItem
        '
        Me.tabItem.BackColor = System.Drawing.SystemColors.Control
        Me.tabItem.Controls.Add(Me.btnViewStocks)
        Me.tabItem.Controls.Add(Me.grpPallet)
        Me.tabItem.Controls.Add(Me.grpBarcode)
        Me.tabItem.Controls.Add(Me.grpSalesOrder)
        Me.tabItem.Controls.Add(Me.grpStockItem)
        resources.ApplyResources(Me.tabItem, "tabItem")
        Me.tabItem.Name = "tabItem"
        '
        'btnViewStocks
        '
        resources.ApplyResources(Me.btnViewStocks, "btnViewStocks")
        Me.btnViewStocks.Name = "btnViewStocks"
        Me.btnViewStocks.UseVisualStyleBackColor = True
        '
        'grpPallet
        '
        resources.ApplyResources(Me.grpPallet, "grpPallet")
        Me.grpPallet.Controls.Add(Me.btnGetWeights)
        Me.grpPallet.Controls.Add(Me.txtDispatchTemp)
        Me.grpPallet.Controls.Add(Me.lblDispatchTemp)
        Me.grpPallet.Controls.Add(Me.chkAutoCalcStock)
        Me.grpPallet.Controls.Add(Me.grpRemainingPallet)
        Me.grpPallet.Controls.Add(Me.chkCloseStock)
        Me.grpPallet.Controls.Add(Me.cboPosition)
        Me.grpPallet.Controls.Add(Me.lblPosition)
        Me.grpPallet.Controls.Add(Me.btnLogDispatch)
        Me.grpPallet.Controls.Add(Me.flexUnits)
        Me.grpPallet.Controls.Add(Me.lblStockQuantity)
        Me.grpPallet.Controls.Add(Me.lblOrderQuantity)
        Me.grpPallet.Controls.Add(Me.lblQuantityReq)
        Me.grpPallet.Controls.Add(Me.lblQuantityStock)
        Me.grpPallet.Name = "grpPallet"
        Me.grpPallet.TabStop = False
        '
        'btnGetWeights
        '
        resources.ApplyResources(Me.btnGetWeights, "btnGetWeights")
        Me.btnGetWeights.Name = "btnGetWeights"
        Me.btnGetWeights.UseVisualStyleBackColor = True
        '
        'txtDispatchTemp
        '
        resources.ApplyResources(Me.txtDispatchTemp, "txtDispatchTemp")
        Me.txtDispatchTemp.Name = "txtDispatchTemp"
        Me.txtDispatchTemp.Tag = "DispatchTemp"
        '
        'lblDispatchTemp
        '
        resources.ApplyResources(Me.lblDispatchTemp, "lblDispatchTemp")
        Me.lblDispatchTemp.Name = "lblDispatchTemp"
        '
        'chkAutoCalcStock
        '
        resources.ApplyResources(Me.chkAutoCalcStock, "chkAutoCalcStock")
        Me.chkAutoCalcStock.Name = "chkAutoCalcStock"
        Me.chkAutoCalcStock.UseVisualStyleBackColor = True
        '
        'grpRemainingPallet
        '
        resources.ApplyResources(Me.grpRemainingPallet, "grpRemainingPallet")
        Me.grpRemainingPallet.Controls.Add(Me.cboPalletType)
        Me.grpRemainingPallet.Name = "grpRemainingPallet"
        Me.grpRemainingPallet.TabStop = False
        '
        'cboPalletType
        '
        resources.ApplyResources(Me.cboPalletType, "cboPalletType")
        Me.cboPalletType.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboPalletType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboPalletType.ColumnNum = 1
        Me.cboPalletType.ColumnWidth = "121"
        Me.cboPalletType.DisplayMember = "Text"
        Me.cboPalletType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboPalletType.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboPalletType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboPalletType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.MyDropDownList
        Me.cboPalletType.DropDownWidth = 141
        Me.cboPalletType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboPalletType.GridLineHorizontal = False
        Me.cboPalletType.GridLineVertical = False
        Me.cboPalletType.LimitToList = True
        Me.cboPalletType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboPalletType.ManagingFastMouseMoving = True
        Me.cboPalletType.ManagingFastMouseMovingInterval = 30
        Me.cboPalletType.Name = "cboPalletType"
        '
        'chkCloseStock
        '
        resources.ApplyResources(Me.chkCloseStock, "chkCloseStock")
        Me.chkCloseStock.Name = "chkCloseStock"
        Me.chkCloseStock.UseVisualStyleBackColor = True
        '
        'cboPosition
        '
        resources.ApplyResources(Me.cboPosition, "cboPosition")
        Me.cboPosition.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboPosition.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboPosition.ColumnNum = 1
        Me.cboPosition.ColumnWidth = "121"
        Me.cboPosition.DisplayMember = "Text"
        Me.cboPosition.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboPosition.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboPosition.DropDownForeColor = System.Drawing.Color.Black
        Me.cboPosition.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.MyDropDownList
        Me.cboPosition.DropDownWidth = 83
        Me.cboPosition.GridLineColor = System.Drawing.Color.LightGray
        Me.cboPosition.GridLineHorizontal = False
        Me.cboPosition.GridLineVertical = False
        Me.cboPosition.LimitToList = True
        Me.cboPosition.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboPosition.ManagingFastMouseMoving = True
        Me.cboPosition.ManagingFastMouseMovingInterval = 30
        Me.cboPosition.Name = "cboPosition"
        '
        'lblPosition
        '
        resources.ApplyResources(Me.lblPosition, "lblPosition")
        Me.lblPosition.Name = "lblPosition"
        '
        'btnLogDispatch
        '
        resources.ApplyResources(Me.btnLogDispatch, "btnLogDispatch")
        Me.btnLogDispatch.Name = "btnLogDispatch"
        Me.btnLogDispatch.UseVisualStyleBackColor = True
        '
        'flexUnits
        '
        resources.ApplyResources(Me.flexUnits, "flexUnits")
        Me.flexUnits.Name = "flexUnits"
        Me.flexUnits.Rows.Count = 0
        Me.flexUnits.Rows.DefaultSize = 27
        Me.flexUnits.Rows.Fixed = 0
        Me.flexUnits.StyleInfo = resources.GetString("flexUnits.StyleInfo")
        '
        'lblStockQuantity
        '
        resources.ApplyResources(Me.lblStockQuantity, "lblStockQuantity")
        Me.lblStockQuantity.Name = "lblStockQuantity"
        '
        'lblOrderQuantity
        '
        resources.ApplyResources(Me.lblOrderQuantity, "lblOrderQuantity")
        Me.lblOrderQuantity.Name = "lblOrderQuantity"
        '
        'lblQuantityReq
        '
        resources.ApplyResources(Me.lblQuantityReq, "lblQuantityReq")
        Me.lblQuantityReq.Name = "lblQuantityReq"
        '
        'lblQuantityStock
        '
        resources.ApplyResources(Me.lblQuantityStock, "lblQuantityStock")
        Me.lblQuantityStock.Name = "lblQuantityStock"
        '
        'grpBarcode
        '
        Me.grpBarcode.Controls.Add(Me.lblScanStatus)
        Me.grpBarcode.Controls.Add(Me.txtBarcode)
        resources.ApplyResources(Me.grpBarcode, "grpBarcode")
        Me.grpBarcode.Name = "grpBarcode"
        Me.grpBarcode.TabStop = False
        '
        'lblScanStatus
        '
        resources.ApplyResources(Me.lblScanStatus, "lblScanStatus")
        Me.lblScanStatus.Name = "lblScanStatus"
        '
        'txtBarcode
        '
        resources.ApplyResources(Me.txtBarcode, "txtBarcode")
        Me.txtBarcode.Name = "txtBarcode"
        '
        'grpSalesOrder
        '
        resources.ApplyResources(Me.grpSalesOrder, "grpSalesOrder")
        Me.grpSalesOrder.Controls.Add(Me.btnViewStatus)
        Me.grpSalesOrder.Controls.Add(Me.cboSalesOrder)
        Me.grpSalesOrder.Name = "grpSalesOrder"
        Me.grpSalesOrder.TabStop = False
        '
        'btnViewStatus
        '
        resources.ApplyResources(Me.btnViewStatus, "btnViewStatus")
        Me.btnViewStatus.Name = "btnViewStatus"
        Me.btnViewStatus.UseVisualStyleBackColor = True
        '
        'cboSalesOrder
        '
        resources.ApplyResources(Me.cboSalesOrder, "cboSalesOrder")
        Me.cboSalesOrder.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboSalesOrder.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSalesOrder.ColumnNum = 1
        Me.cboSalesOrder.ColumnWidth = "121"
        Me.cboSalesOrder.DisplayMember = "Text"
        Me.cboSalesOrder.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSalesOrder.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSalesOrder.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSalesOrder.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.MyDropDownList
        Me.cboSalesOrder.DropDownWidth = 141
        Me.cboSalesOrder.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSalesOrder.GridLineHorizontal = False
        Me.cboSalesOrder.GridLineVertical = False
        Me.cboSalesOrder.LimitToList = True
        Me.cboSalesOrder.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboSalesOrder.ManagingFastMouseMoving = True
        Me.cboSalesOrder.ManagingFastMouseMovingInterval = 30
        Me.cboSalesOrder.Name = "cboSalesOrder"
        '
        'grpStockItem
        '
        resources.ApplyResources(Me.grpStockItem, "grpStockItem")
        Me.grpStockItem.Controls.Add(Me.chkFreeStock)
        Me.grpStockItem.Controls.Add(Me.cboStockCode)
        Me.grpStockItem.Controls.Add(Me.cboStockItem)
        Me.grpStockItem.Name = "grpStockItem"
        Me.grpStockItem.TabStop = False
        '
        'chkFreeStock
        '
        resources.ApplyResources(Me.chkFreeStock, "chkFreeStock")
        Me.chkFreeStock.Name = "chkFreeStock"
        Me.chkFreeStock.UseVisualStyleBackColor = True
        '
        'cboStockCode
        '
        resources.ApplyResources(Me.cboStockCode, "cboStockCode")
        Me.cboStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockCode.ColumnNum = 1
        Me.cboStockCode.ColumnWidth = "400"
        Me.cboStockCode.DisplayMember = "Text"
        Me.cboStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.MyDropDownList
        Me.cboStockCode.DropDownWidth = 440
        Me.cboStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockCode.GridLineHorizontal = False
        Me.cboStockCode.GridLineVertical = False
        Me.cboStockCode.LimitToList = True
        Me.cboStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboStockCode.ManagingFastMouseMoving = True
        Me.cboStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboStockCode.Name = "cboStockCode"
        '
        'cboStockItem
        '
        resources.ApplyResources(Me.cboStockItem, "cboStockItem")
        Me.cboStockItem.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboStockItem.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockItem.ColumnNum = 1
        Me.cboStockItem.ColumnWidth = "400"
        Me.cboStockItem.DisplayMember = "Text"
        Me.cboStockItem.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockItem.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockItem.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockItem.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.MyDropDownList
        Me.cboStockItem.DropDownWidth = 440
        Me.cboStockItem.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockItem.GridLineHorizontal = False
        Me.cboStockItem.GridLineVertical = False
        Me.cboStockItem.LimitToList = True
        Me.cboStockItem.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboStockItem.ManagingFastMouseMoving = True
        Me.cboStockItem.ManagingFastMouseMovingInterval = 30
        Me.cboStockItem.Name = "cboStockItem"
        '
        'tabCurrent
        '
        Me.tabCurrent.BackColor = System.Drawing.SystemColors.Control
        Me.tabCurrent.Controls.Add(Me.grpUpdatePosition)
        Me.tabCurrent.Controls.Add(Me.flexLorry)
        resources.ApplyResources(Me.tabCurrent, "tabCurrent")
        Me.tabCurrent.Name = "tabCurrent"
        '
        'grpUpdatePosition
        '
        resources.ApplyResources(Me.grpUpdatePosition, "grpUpdatePosition")
        Me.grpUpdatePosition.Controls.Add(Me.btnDispatchLabel)
        Me.grpUpdatePosition.Controls.Add(Me.btnRemoveItem)
        Me.grpUpdatePosition.Controls.Add(Me.btnUpdatePosition)
        Me.grpUpdatePosition.Controls.Add(Me.cboUpdatePosition)
        Me.grpUpdatePosition.Name = "grpUpdatePosition"
        Me.grpUpdatePosition.TabStop = False
        '
        'btnDispatchLabel
        '
        resources.ApplyResources(Me.btnDispatchLabel, "btnDispatchLabel")
        Me.btnDispatchLabel.Name = "btnDispatchLabel"
        Me.btnDispatchLabel.UseVisualStyleBackColor = True
        '
        'btnRemoveItem
        '
        resources.ApplyResources(Me.btnRemoveItem, "btnRemoveItem")
        Me.btnRemoveItem.Name = "btnRemoveItem"
        Me.btnRemoveItem.UseVisualStyleBackColor = True
        '
        'btnUpdatePosition
        '
        resources.ApplyResources(Me.btnUpdatePosition, "btnUpdatePosition")
        Me.btnUpdatePosition.Name = "btnUpdatePosition"
        Me.btnUpdatePosition.UseVisualStyleBackColor = True
        '
        'cboUpdatePosition
        '
        Me.cboUpdatePosition.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboUpdatePosition.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboUpdatePosition.ColumnNum = 1
        Me.cboUpdatePosition.ColumnWidth = "140"
        Me.cboUpdatePosition.DisplayMember = "Text"
        Me.cboUpdatePosition.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboUpdatePosition.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboUpdatePosition.DropDownForeColor = System.Drawing.Color.Black
        Me.cboUpdatePosition.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.MyDropDownList
        Me.cboUpdatePosition.DropDownWidth = 160
        resources.ApplyResources(Me.cboUpdatePosition, "cboUpdatePosition")
        Me.cboUpdatePosition.GridLineColor = System.Drawing.Color.LightGray
        Me.cboUpdatePosition.GridLineHorizontal = False
        Me.cboUpdatePosition.GridLineVertical = False
        Me.cboUpdatePosition.LimitToList = True
        Me.cboUpdatePosition.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboUpdatePosition.ManagingFastMouseMoving = True
        Me.cboUpdatePosition.ManagingFastMouseMovingInterval = 30
        Me.cboUpdatePosition.Name = "cboUpdatePosition"
        '
        'flexLorry
        '
        resources.ApplyResources(Me.flexLorry, "flexLorry")
        Me.flexLorry.Name = "flexLorry"
        Me.flexLorry.Rows.Count = 0
        Me.flexLorry.Rows.DefaultSize = 25
        Me.flexLorry.Rows.Fixed = 0
        Me.flexLorry.StyleInfo = resources.GetString("flexLorry.StyleInfo")
        '
        'frmDispatch
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tbcDispatch)
        Me.Controls.Add(Me.grpDispatch)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.grpLocation)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmDispatch"
        Me.ShowInTaskbar = False
        Me.grpLocation.ResumeLayout(False)
        Me.grpOptions.ResumeLayout(False)
        Me.grpDispatch.ResumeLayout(False)
        Me.tbcDispatch.ResumeLayout(False)
        Me.tabLorry.ResumeLayout(False)
        Me.tlpLorry.ResumeLayout(False)
        Me.tlpLorry.PerformLayout()
        Me.tabItem.ResumeLayout(False)
        Me.grpPallet.ResumeLayout(False)
        Me.grpPallet.PerformLayout()
        Me.grpRemainingPallet.ResumeLayout(False)
        CType(Me.flexUnits, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBarcode.ResumeLayout(False)
        Me.grpBarcode.PerformLayout()
        Me.grpSalesOrder.ResumeLayout(False)
        Me.grpStockItem.ResumeLayout(False)
        Me.tabCurrent.ResumeLayout(False)
        Me.grpUpdatePosition.ResumeLayout(False)
        CType(Me.flexLorry, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class

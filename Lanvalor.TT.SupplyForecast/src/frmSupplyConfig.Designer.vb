<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSupplyConfig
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSupplyConfig))
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnClose = New RentaRio.FlatButton
        Me.tbcDemand = New System.Windows.Forms.TabControl
        Me.tabAdd = New System.Windows.Forms.TabPage
        Me.grpCopy = New System.Windows.Forms.GroupBox
        Me.btnCopyDemand = New RentaRio.FlatButton
        Me.btnCopy = New RentaRio.FlatButton
        Me.lblCopyRegion = New System.Windows.Forms.Label
        Me.cboCopyRegion = New RentaRio.FlatComboBox
        Me.lblCopyStockCode = New System.Windows.Forms.Label
        Me.cboCopyStockCode = New RentaRio.FlatComboBox
        Me.grpForecast = New System.Windows.Forms.GroupBox
        Me.lblPlantDensity = New System.Windows.Forms.Label
        Me.txtPlantDensity = New System.Windows.Forms.TextBox
        Me.lblHarvestDuration = New System.Windows.Forms.Label
        Me.txtHarvestDuration = New System.Windows.Forms.TextBox
        Me.btnSave = New RentaRio.FlatButton
        Me.lblYieldPerHa = New System.Windows.Forms.Label
        Me.txtYieldPerHa = New System.Windows.Forms.TextBox
        Me.lblYieldUnit = New System.Windows.Forms.Label
        Me.lblYieldPerUnit = New System.Windows.Forms.Label
        Me.txtYieldPerUnit = New System.Windows.Forms.TextBox
        Me.cboYieldUnit = New RentaRio.FlatComboBox
        Me.lblWastePer = New System.Windows.Forms.Label
        Me.txtWastePer = New System.Windows.Forms.TextBox
        Me.lblHarvestPer = New System.Windows.Forms.Label
        Me.txtHarvestPer = New System.Windows.Forms.TextBox
        Me.lblCropDuration = New System.Windows.Forms.Label
        Me.txtCropDuration = New System.Windows.Forms.TextBox
        Me.lblPlantWeekTo = New System.Windows.Forms.Label
        Me.lblPlantWeekFrom = New System.Windows.Forms.Label
        Me.txtPlantEnd = New System.Windows.Forms.TextBox
        Me.txtPlantStart = New System.Windows.Forms.TextBox
        Me.grpStockCodes = New System.Windows.Forms.GroupBox
        Me.lstStockCodes = New System.Windows.Forms.CheckedListBox
        Me.radPlantedCrop = New System.Windows.Forms.RadioButton
        Me.radDrilledCrop = New System.Windows.Forms.RadioButton
        Me.grpRegions = New System.Windows.Forms.GroupBox
        Me.tvRegions = New System.Windows.Forms.TreeView
        Me.tadEdit = New System.Windows.Forms.TabPage
        Me.splForecast = New System.Windows.Forms.SplitContainer
        Me.flexSupplyEdit = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpeHarvest = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.UltraExpandableGroupBoxPanel2 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.btnCopyToAll = New RentaRio.FlatButton
        Me.btnCopyPreviousHarvest = New RentaRio.FlatButton
        Me.flexHarvest = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btnClearRow = New RentaRio.FlatButton
        Me.lblRegion = New System.Windows.Forms.Label
        Me.cboSelectRegion = New RentaRio.FlatComboBox
        Me.lblStockCode = New System.Windows.Forms.Label
        Me.cboSelectStockCode = New RentaRio.FlatComboBox
        Me.UltraExpandableGroupBoxPanel1 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.grpButtons.SuspendLayout()
        Me.tbcDemand.SuspendLayout()
        Me.tabAdd.SuspendLayout()
        Me.grpCopy.SuspendLayout()
        Me.grpForecast.SuspendLayout()
        Me.grpStockCodes.SuspendLayout()
        Me.grpRegions.SuspendLayout()
        Me.tadEdit.SuspendLayout()
        Me.splForecast.Panel1.SuspendLayout()
        Me.splForecast.Panel2.SuspendLayout()
        Me.splForecast.SuspendLayout()
        CType(Me.flexSupplyEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpeHarvest, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpeHarvest.SuspendLayout()
        Me.UltraExpandableGroupBoxPanel2.SuspendLayout()
        CType(Me.flexHarvest, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(633, 2)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(103, 53)
        Me.grpButtons.TabIndex = 0
        Me.grpButtons.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(5, 11)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(95, 38)
        Me.btnClose.TabIndex = 0
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        '
        'tbcDemand
        '
        Me.tbcDemand.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcDemand.Controls.Add(Me.tabAdd)
        Me.tbcDemand.Controls.Add(Me.tadEdit)
        Me.tbcDemand.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tbcDemand.Location = New System.Drawing.Point(3, 39)
        Me.tbcDemand.Name = "tbcDemand"
        Me.tbcDemand.SelectedIndex = 0
        Me.tbcDemand.Size = New System.Drawing.Size(737, 586)
        Me.tbcDemand.TabIndex = 1
        '
        'tabAdd
        '
        Me.tabAdd.Controls.Add(Me.grpCopy)
        Me.tabAdd.Controls.Add(Me.grpForecast)
        Me.tabAdd.Controls.Add(Me.grpStockCodes)
        Me.tabAdd.Controls.Add(Me.grpRegions)
        Me.tabAdd.ForeColor = System.Drawing.Color.MidnightBlue
        Me.tabAdd.Location = New System.Drawing.Point(4, 22)
        Me.tabAdd.Name = "tabAdd"
        Me.tabAdd.Size = New System.Drawing.Size(729, 560)
        Me.tabAdd.TabIndex = 0
        Me.tabAdd.Text = "Add multiple data"
        '
        'grpCopy
        '
        Me.grpCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpCopy.Controls.Add(Me.btnCopyDemand)
        Me.grpCopy.Controls.Add(Me.btnCopy)
        Me.grpCopy.Controls.Add(Me.lblCopyRegion)
        Me.grpCopy.Controls.Add(Me.cboCopyRegion)
        Me.grpCopy.Controls.Add(Me.lblCopyStockCode)
        Me.grpCopy.Controls.Add(Me.cboCopyStockCode)
        Me.grpCopy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpCopy.Location = New System.Drawing.Point(8, 484)
        Me.grpCopy.Name = "grpCopy"
        Me.grpCopy.Size = New System.Drawing.Size(653, 73)
        Me.grpCopy.TabIndex = 0
        Me.grpCopy.TabStop = False
        Me.grpCopy.Text = "Copy harvest forecast from"
        '
        'btnCopyDemand
        '
        Me.btnCopyDemand.BorderColor = System.Drawing.SystemColors.Control
        Me.btnCopyDemand.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnCopyDemand.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnCopyDemand.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnCopyDemand.Location = New System.Drawing.Point(355, 44)
        Me.btnCopyDemand.Name = "btnCopyDemand"
        Me.btnCopyDemand.Size = New System.Drawing.Size(184, 22)
        Me.btnCopyDemand.TabIndex = 5
        Me.btnCopyDemand.TabStop = False
        Me.btnCopyDemand.Text = "Copy from demand config"
        '
        'btnCopy
        '
        Me.btnCopy.BorderColor = System.Drawing.SystemColors.Control
        Me.btnCopy.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnCopy.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnCopy.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnCopy.Location = New System.Drawing.Point(355, 16)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(184, 22)
        Me.btnCopy.TabIndex = 4
        Me.btnCopy.TabStop = False
        Me.btnCopy.Text = "Copy from selected region"
        '
        'lblCopyRegion
        '
        Me.lblCopyRegion.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblCopyRegion.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCopyRegion.Location = New System.Drawing.Point(35, 48)
        Me.lblCopyRegion.Name = "lblCopyRegion"
        Me.lblCopyRegion.Size = New System.Drawing.Size(48, 15)
        Me.lblCopyRegion.TabIndex = 2
        Me.lblCopyRegion.Text = "Region"
        Me.lblCopyRegion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboCopyRegion
        '
        Me.cboCopyRegion.BorderStyle = RentaRio.FlatComboBox.BorderType.FlatBorder
        Me.cboCopyRegion.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboCopyRegion.ColumnNum = 1
        Me.cboCopyRegion.ColumnWidth = "121"
        Me.cboCopyRegion.DisplayMember = "Text"
        Me.cboCopyRegion.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboCopyRegion.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboCopyRegion.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboCopyRegion.DropDownForeColor = System.Drawing.Color.Black
        Me.cboCopyRegion.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboCopyRegion.DropDownWidth = 141
        Me.cboCopyRegion.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboCopyRegion.GridLineColor = System.Drawing.Color.LightGray
        Me.cboCopyRegion.GridLineHorizontal = False
        Me.cboCopyRegion.GridLineVertical = False
        Me.cboCopyRegion.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboCopyRegion.HighlightBorderOnMouseEvents = True
        Me.cboCopyRegion.LimitToList = True
        Me.cboCopyRegion.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboCopyRegion.Location = New System.Drawing.Point(88, 44)
        Me.cboCopyRegion.ManagingFastMouseMoving = True
        Me.cboCopyRegion.ManagingFastMouseMovingInterval = 30
        Me.cboCopyRegion.Name = "cboCopyRegion"
        Me.cboCopyRegion.NormalBorderColor = System.Drawing.Color.Black
        Me.cboCopyRegion.Size = New System.Drawing.Size(261, 22)
        Me.cboCopyRegion.TabIndex = 3
        '
        'lblCopyStockCode
        '
        Me.lblCopyStockCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblCopyStockCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCopyStockCode.Location = New System.Drawing.Point(8, 20)
        Me.lblCopyStockCode.Name = "lblCopyStockCode"
        Me.lblCopyStockCode.Size = New System.Drawing.Size(79, 15)
        Me.lblCopyStockCode.TabIndex = 0
        Me.lblCopyStockCode.Text = "Stock Code"
        Me.lblCopyStockCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboCopyStockCode
        '
        Me.cboCopyStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.FlatBorder
        Me.cboCopyStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboCopyStockCode.ColumnNum = 1
        Me.cboCopyStockCode.ColumnWidth = "121"
        Me.cboCopyStockCode.DisplayMember = "Text"
        Me.cboCopyStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboCopyStockCode.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboCopyStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboCopyStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboCopyStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboCopyStockCode.DropDownWidth = 141
        Me.cboCopyStockCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboCopyStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboCopyStockCode.GridLineHorizontal = False
        Me.cboCopyStockCode.GridLineVertical = False
        Me.cboCopyStockCode.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboCopyStockCode.HighlightBorderOnMouseEvents = True
        Me.cboCopyStockCode.LimitToList = True
        Me.cboCopyStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboCopyStockCode.Location = New System.Drawing.Point(88, 16)
        Me.cboCopyStockCode.ManagingFastMouseMoving = True
        Me.cboCopyStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboCopyStockCode.Name = "cboCopyStockCode"
        Me.cboCopyStockCode.NormalBorderColor = System.Drawing.Color.Black
        Me.cboCopyStockCode.Size = New System.Drawing.Size(261, 22)
        Me.cboCopyStockCode.TabIndex = 1
        '
        'grpForecast
        '
        Me.grpForecast.Controls.Add(Me.lblPlantDensity)
        Me.grpForecast.Controls.Add(Me.txtPlantDensity)
        Me.grpForecast.Controls.Add(Me.lblHarvestDuration)
        Me.grpForecast.Controls.Add(Me.txtHarvestDuration)
        Me.grpForecast.Controls.Add(Me.btnSave)
        Me.grpForecast.Controls.Add(Me.lblYieldPerHa)
        Me.grpForecast.Controls.Add(Me.txtYieldPerHa)
        Me.grpForecast.Controls.Add(Me.lblYieldUnit)
        Me.grpForecast.Controls.Add(Me.lblYieldPerUnit)
        Me.grpForecast.Controls.Add(Me.txtYieldPerUnit)
        Me.grpForecast.Controls.Add(Me.cboYieldUnit)
        Me.grpForecast.Controls.Add(Me.lblWastePer)
        Me.grpForecast.Controls.Add(Me.txtWastePer)
        Me.grpForecast.Controls.Add(Me.lblHarvestPer)
        Me.grpForecast.Controls.Add(Me.txtHarvestPer)
        Me.grpForecast.Controls.Add(Me.lblCropDuration)
        Me.grpForecast.Controls.Add(Me.txtCropDuration)
        Me.grpForecast.Controls.Add(Me.lblPlantWeekTo)
        Me.grpForecast.Controls.Add(Me.lblPlantWeekFrom)
        Me.grpForecast.Controls.Add(Me.txtPlantEnd)
        Me.grpForecast.Controls.Add(Me.txtPlantStart)
        Me.grpForecast.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpForecast.Location = New System.Drawing.Point(8, 230)
        Me.grpForecast.Name = "grpForecast"
        Me.grpForecast.Size = New System.Drawing.Size(653, 160)
        Me.grpForecast.TabIndex = 3
        Me.grpForecast.TabStop = False
        Me.grpForecast.Text = "Harvest forecast data"
        '
        'lblPlantDensity
        '
        Me.lblPlantDensity.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPlantDensity.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPlantDensity.Location = New System.Drawing.Point(106, 51)
        Me.lblPlantDensity.Name = "lblPlantDensity"
        Me.lblPlantDensity.Size = New System.Drawing.Size(146, 15)
        Me.lblPlantDensity.TabIndex = 6
        Me.lblPlantDensity.Text = "Planting density (/ha)"
        Me.lblPlantDensity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPlantDensity
        '
        Me.txtPlantDensity.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPlantDensity.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.txtPlantDensity.Location = New System.Drawing.Point(256, 48)
        Me.txtPlantDensity.Name = "txtPlantDensity"
        Me.txtPlantDensity.Size = New System.Drawing.Size(53, 21)
        Me.txtPlantDensity.TabIndex = 7
        '
        'lblHarvestDuration
        '
        Me.lblHarvestDuration.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblHarvestDuration.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblHarvestDuration.Location = New System.Drawing.Point(336, 132)
        Me.lblHarvestDuration.Name = "lblHarvestDuration"
        Me.lblHarvestDuration.Size = New System.Drawing.Size(146, 15)
        Me.lblHarvestDuration.TabIndex = 18
        Me.lblHarvestDuration.Text = "Harvest duration (days)"
        Me.lblHarvestDuration.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtHarvestDuration
        '
        Me.txtHarvestDuration.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHarvestDuration.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.txtHarvestDuration.Location = New System.Drawing.Point(486, 129)
        Me.txtHarvestDuration.Name = "txtHarvestDuration"
        Me.txtHarvestDuration.Size = New System.Drawing.Size(53, 21)
        Me.txtHarvestDuration.TabIndex = 19
        '
        'btnSave
        '
        Me.btnSave.BorderColor = System.Drawing.SystemColors.Control
        Me.btnSave.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnSave.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnSave.Location = New System.Drawing.Point(552, 113)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(95, 37)
        Me.btnSave.TabIndex = 20
        Me.btnSave.TabStop = False
        Me.btnSave.Text = "Save"
        '
        'lblYieldPerHa
        '
        Me.lblYieldPerHa.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblYieldPerHa.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblYieldPerHa.Location = New System.Drawing.Point(104, 132)
        Me.lblYieldPerHa.Name = "lblYieldPerHa"
        Me.lblYieldPerHa.Size = New System.Drawing.Size(146, 15)
        Me.lblYieldPerHa.TabIndex = 16
        Me.lblYieldPerHa.Text = "Target yield (Kgs/ha)"
        Me.lblYieldPerHa.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtYieldPerHa
        '
        Me.txtYieldPerHa.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtYieldPerHa.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.txtYieldPerHa.Location = New System.Drawing.Point(256, 129)
        Me.txtYieldPerHa.Name = "txtYieldPerHa"
        Me.txtYieldPerHa.Size = New System.Drawing.Size(53, 21)
        Me.txtYieldPerHa.TabIndex = 17
        '
        'lblYieldUnit
        '
        Me.lblYieldUnit.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblYieldUnit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblYieldUnit.Location = New System.Drawing.Point(316, 105)
        Me.lblYieldUnit.Name = "lblYieldUnit"
        Me.lblYieldUnit.Size = New System.Drawing.Size(48, 15)
        Me.lblYieldUnit.TabIndex = 14
        Me.lblYieldUnit.Text = "Kgs per"
        Me.lblYieldUnit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblYieldPerUnit
        '
        Me.lblYieldPerUnit.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblYieldPerUnit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblYieldPerUnit.Location = New System.Drawing.Point(104, 105)
        Me.lblYieldPerUnit.Name = "lblYieldPerUnit"
        Me.lblYieldPerUnit.Size = New System.Drawing.Size(146, 15)
        Me.lblYieldPerUnit.TabIndex = 12
        Me.lblYieldPerUnit.Text = "Target yield"
        Me.lblYieldPerUnit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtYieldPerUnit
        '
        Me.txtYieldPerUnit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtYieldPerUnit.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.txtYieldPerUnit.Location = New System.Drawing.Point(256, 102)
        Me.txtYieldPerUnit.Name = "txtYieldPerUnit"
        Me.txtYieldPerUnit.Size = New System.Drawing.Size(53, 21)
        Me.txtYieldPerUnit.TabIndex = 13
        '
        'cboYieldUnit
        '
        Me.cboYieldUnit.BorderStyle = RentaRio.FlatComboBox.BorderType.FlatBorder
        Me.cboYieldUnit.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboYieldUnit.ColumnNum = 1
        Me.cboYieldUnit.ColumnWidth = "121"
        Me.cboYieldUnit.DisplayMember = "Text"
        Me.cboYieldUnit.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboYieldUnit.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboYieldUnit.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboYieldUnit.DropDownForeColor = System.Drawing.Color.Black
        Me.cboYieldUnit.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboYieldUnit.DropDownWidth = 141
        Me.cboYieldUnit.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboYieldUnit.GridLineColor = System.Drawing.Color.LightGray
        Me.cboYieldUnit.GridLineHorizontal = False
        Me.cboYieldUnit.GridLineVertical = False
        Me.cboYieldUnit.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboYieldUnit.HighlightBorderOnMouseEvents = True
        Me.cboYieldUnit.LimitToList = True
        Me.cboYieldUnit.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboYieldUnit.Location = New System.Drawing.Point(368, 101)
        Me.cboYieldUnit.ManagingFastMouseMoving = True
        Me.cboYieldUnit.ManagingFastMouseMovingInterval = 30
        Me.cboYieldUnit.Name = "cboYieldUnit"
        Me.cboYieldUnit.NormalBorderColor = System.Drawing.Color.Black
        Me.cboYieldUnit.Size = New System.Drawing.Size(62, 22)
        Me.cboYieldUnit.TabIndex = 15
        '
        'lblWastePer
        '
        Me.lblWastePer.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblWastePer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblWastePer.Location = New System.Drawing.Point(336, 78)
        Me.lblWastePer.Name = "lblWastePer"
        Me.lblWastePer.Size = New System.Drawing.Size(146, 15)
        Me.lblWastePer.TabIndex = 10
        Me.lblWastePer.Text = "Post harvest waste %"
        Me.lblWastePer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtWastePer
        '
        Me.txtWastePer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWastePer.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.txtWastePer.Location = New System.Drawing.Point(486, 75)
        Me.txtWastePer.Name = "txtWastePer"
        Me.txtWastePer.Size = New System.Drawing.Size(53, 21)
        Me.txtWastePer.TabIndex = 11
        Me.txtWastePer.Text = "0"
        '
        'lblHarvestPer
        '
        Me.lblHarvestPer.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblHarvestPer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblHarvestPer.Location = New System.Drawing.Point(104, 78)
        Me.lblHarvestPer.Name = "lblHarvestPer"
        Me.lblHarvestPer.Size = New System.Drawing.Size(146, 15)
        Me.lblHarvestPer.TabIndex = 8
        Me.lblHarvestPer.Text = "Target harvest/cut %"
        Me.lblHarvestPer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtHarvestPer
        '
        Me.txtHarvestPer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHarvestPer.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.txtHarvestPer.Location = New System.Drawing.Point(256, 75)
        Me.txtHarvestPer.Name = "txtHarvestPer"
        Me.txtHarvestPer.Size = New System.Drawing.Size(53, 21)
        Me.txtHarvestPer.TabIndex = 9
        Me.txtHarvestPer.Text = "100"
        '
        'lblCropDuration
        '
        Me.lblCropDuration.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblCropDuration.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCropDuration.Location = New System.Drawing.Point(334, 26)
        Me.lblCropDuration.Name = "lblCropDuration"
        Me.lblCropDuration.Size = New System.Drawing.Size(146, 15)
        Me.lblCropDuration.TabIndex = 4
        Me.lblCropDuration.Text = "Crop duration (days)"
        Me.lblCropDuration.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCropDuration
        '
        Me.txtCropDuration.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCropDuration.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.txtCropDuration.Location = New System.Drawing.Point(486, 23)
        Me.txtCropDuration.Name = "txtCropDuration"
        Me.txtCropDuration.Size = New System.Drawing.Size(53, 21)
        Me.txtCropDuration.TabIndex = 5
        '
        'lblPlantWeekTo
        '
        Me.lblPlantWeekTo.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPlantWeekTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPlantWeekTo.Location = New System.Drawing.Point(224, 24)
        Me.lblPlantWeekTo.Name = "lblPlantWeekTo"
        Me.lblPlantWeekTo.Size = New System.Drawing.Size(23, 15)
        Me.lblPlantWeekTo.TabIndex = 2
        Me.lblPlantWeekTo.Text = "to"
        Me.lblPlantWeekTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPlantWeekFrom
        '
        Me.lblPlantWeekFrom.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPlantWeekFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPlantWeekFrom.Location = New System.Drawing.Point(16, 24)
        Me.lblPlantWeekFrom.Name = "lblPlantWeekFrom"
        Me.lblPlantWeekFrom.Size = New System.Drawing.Size(140, 15)
        Me.lblPlantWeekFrom.TabIndex = 0
        Me.lblPlantWeekFrom.Text = "From drill week no"
        Me.lblPlantWeekFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPlantEnd
        '
        Me.txtPlantEnd.AcceptsReturn = True
        Me.txtPlantEnd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPlantEnd.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.txtPlantEnd.Location = New System.Drawing.Point(256, 21)
        Me.txtPlantEnd.Name = "txtPlantEnd"
        Me.txtPlantEnd.Size = New System.Drawing.Size(53, 21)
        Me.txtPlantEnd.TabIndex = 3
        Me.txtPlantEnd.Text = "53"
        '
        'txtPlantStart
        '
        Me.txtPlantStart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPlantStart.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.txtPlantStart.Location = New System.Drawing.Point(168, 21)
        Me.txtPlantStart.Name = "txtPlantStart"
        Me.txtPlantStart.Size = New System.Drawing.Size(53, 21)
        Me.txtPlantStart.TabIndex = 1
        Me.txtPlantStart.Text = "1"
        '
        'grpStockCodes
        '
        Me.grpStockCodes.Controls.Add(Me.lstStockCodes)
        Me.grpStockCodes.Controls.Add(Me.radPlantedCrop)
        Me.grpStockCodes.Controls.Add(Me.radDrilledCrop)
        Me.grpStockCodes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpStockCodes.Location = New System.Drawing.Point(8, 8)
        Me.grpStockCodes.Name = "grpStockCodes"
        Me.grpStockCodes.Size = New System.Drawing.Size(304, 222)
        Me.grpStockCodes.TabIndex = 0
        Me.grpStockCodes.TabStop = False
        Me.grpStockCodes.Text = "Select stock codes"
        '
        'lstStockCodes
        '
        Me.lstStockCodes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstStockCodes.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lstStockCodes.Location = New System.Drawing.Point(7, 41)
        Me.lstStockCodes.Name = "lstStockCodes"
        Me.lstStockCodes.Size = New System.Drawing.Size(288, 178)
        Me.lstStockCodes.TabIndex = 2
        '
        'radPlantedCrop
        '
        Me.radPlantedCrop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radPlantedCrop.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.radPlantedCrop.ForeColor = System.Drawing.SystemColors.WindowText
        Me.radPlantedCrop.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.radPlantedCrop.Location = New System.Drawing.Point(136, 18)
        Me.radPlantedCrop.Name = "radPlantedCrop"
        Me.radPlantedCrop.Size = New System.Drawing.Size(158, 20)
        Me.radPlantedCrop.TabIndex = 1
        Me.radPlantedCrop.Text = "Transplanted crops"
        '
        'radDrilledCrop
        '
        Me.radDrilledCrop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radDrilledCrop.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.radDrilledCrop.ForeColor = System.Drawing.SystemColors.WindowText
        Me.radDrilledCrop.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.radDrilledCrop.Location = New System.Drawing.Point(7, 18)
        Me.radDrilledCrop.Name = "radDrilledCrop"
        Me.radDrilledCrop.Size = New System.Drawing.Size(117, 20)
        Me.radDrilledCrop.TabIndex = 0
        Me.radDrilledCrop.Text = "Drilled crops"
        '
        'grpRegions
        '
        Me.grpRegions.Controls.Add(Me.tvRegions)
        Me.grpRegions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpRegions.Location = New System.Drawing.Point(358, 8)
        Me.grpRegions.Name = "grpRegions"
        Me.grpRegions.Size = New System.Drawing.Size(303, 222)
        Me.grpRegions.TabIndex = 1
        Me.grpRegions.TabStop = False
        Me.grpRegions.Text = "Select regions"
        '
        'tvRegions
        '
        Me.tvRegions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvRegions.CheckBoxes = True
        Me.tvRegions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvRegions.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.tvRegions.Location = New System.Drawing.Point(3, 17)
        Me.tvRegions.Name = "tvRegions"
        Me.tvRegions.Size = New System.Drawing.Size(297, 202)
        Me.tvRegions.TabIndex = 0
        '
        'tadEdit
        '
        Me.tadEdit.Controls.Add(Me.splForecast)
        Me.tadEdit.Controls.Add(Me.btnClearRow)
        Me.tadEdit.Controls.Add(Me.lblRegion)
        Me.tadEdit.Controls.Add(Me.cboSelectRegion)
        Me.tadEdit.Controls.Add(Me.lblStockCode)
        Me.tadEdit.Controls.Add(Me.cboSelectStockCode)
        Me.tadEdit.ForeColor = System.Drawing.Color.MidnightBlue
        Me.tadEdit.Location = New System.Drawing.Point(4, 22)
        Me.tadEdit.Name = "tadEdit"
        Me.tadEdit.Size = New System.Drawing.Size(729, 560)
        Me.tadEdit.TabIndex = 1
        Me.tadEdit.Text = "Edit forecast data"
        '
        'splForecast
        '
        Me.splForecast.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.splForecast.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.splForecast.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splForecast.Location = New System.Drawing.Point(0, 34)
        Me.splForecast.Name = "splForecast"
        '
        'splForecast.Panel1
        '
        Me.splForecast.Panel1.Controls.Add(Me.flexSupplyEdit)
        '
        'splForecast.Panel2
        '
        Me.splForecast.Panel2.Controls.Add(Me.grpeHarvest)
        Me.splForecast.Panel2Collapsed = True
        Me.splForecast.Size = New System.Drawing.Size(725, 495)
        Me.splForecast.SplitterDistance = 692
        Me.splForecast.SplitterWidth = 6
        Me.splForecast.TabIndex = 30
        '
        'flexSupplyEdit
        '
        Me.flexSupplyEdit.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexSupplyEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexSupplyEdit.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexSupplyEdit.Location = New System.Drawing.Point(0, 0)
        Me.flexSupplyEdit.Name = "flexSupplyEdit"
        Me.flexSupplyEdit.Rows.Count = 0
        Me.flexSupplyEdit.Rows.DefaultSize = 18
        Me.flexSupplyEdit.Rows.Fixed = 0
        Me.flexSupplyEdit.Size = New System.Drawing.Size(723, 493)
        Me.flexSupplyEdit.StyleInfo = resources.GetString("flexSupplyEdit.StyleInfo")
        Me.flexSupplyEdit.TabIndex = 28
        '
        'grpeHarvest
        '
        Me.grpeHarvest.Controls.Add(Me.UltraExpandableGroupBoxPanel2)
        Me.grpeHarvest.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpeHarvest.ExpandedSize = New System.Drawing.Size(94, 98)
        Me.grpeHarvest.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.grpeHarvest.ForeColor = System.Drawing.Color.MidnightBlue
        Me.grpeHarvest.HeaderPosition = CType(4, Infragistics.Win.Misc.GroupBoxHeaderPosition)
        Me.grpeHarvest.Location = New System.Drawing.Point(0, 0)
        Me.grpeHarvest.Name = "grpeHarvest"
        Me.grpeHarvest.Size = New System.Drawing.Size(94, 98)
        Me.grpeHarvest.TabIndex = 37
        Me.grpeHarvest.Text = "Multiple harvests"
        Me.grpeHarvest.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'UltraExpandableGroupBoxPanel2
        '
        Me.UltraExpandableGroupBoxPanel2.Controls.Add(Me.btnCopyToAll)
        Me.UltraExpandableGroupBoxPanel2.Controls.Add(Me.btnCopyPreviousHarvest)
        Me.UltraExpandableGroupBoxPanel2.Controls.Add(Me.flexHarvest)
        Me.UltraExpandableGroupBoxPanel2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExpandableGroupBoxPanel2.Name = "UltraExpandableGroupBoxPanel2"
        Me.UltraExpandableGroupBoxPanel2.Size = New System.Drawing.Size(189, 487)
        Me.UltraExpandableGroupBoxPanel2.TabIndex = 0
        Me.UltraExpandableGroupBoxPanel2.Visible = False
        '
        'btnCopyToAll
        '
        Me.btnCopyToAll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopyToAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnCopyToAll.BorderColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnCopyToAll.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnCopyToAll.Location = New System.Drawing.Point(0, 459)
        Me.btnCopyToAll.Name = "btnCopyToAll"
        Me.btnCopyToAll.Size = New System.Drawing.Size(186, 25)
        Me.btnCopyToAll.TabIndex = 38
        Me.btnCopyToAll.TabStop = False
        Me.btnCopyToAll.Text = "Copy to all weeks"
        '
        'btnCopyPreviousHarvest
        '
        Me.btnCopyPreviousHarvest.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopyPreviousHarvest.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnCopyPreviousHarvest.BorderColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnCopyPreviousHarvest.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnCopyPreviousHarvest.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnCopyPreviousHarvest.ForeColor = System.Drawing.Color.Black
        Me.btnCopyPreviousHarvest.Location = New System.Drawing.Point(0, 0)
        Me.btnCopyPreviousHarvest.Name = "btnCopyPreviousHarvest"
        Me.btnCopyPreviousHarvest.Size = New System.Drawing.Size(186, 21)
        Me.btnCopyPreviousHarvest.TabIndex = 37
        Me.btnCopyPreviousHarvest.TabStop = False
        Me.btnCopyPreviousHarvest.Text = "Copy from previous week"
        '
        'flexHarvest
        '
        Me.flexHarvest.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexHarvest.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexHarvest.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexHarvest.Location = New System.Drawing.Point(0, 27)
        Me.flexHarvest.Name = "flexHarvest"
        Me.flexHarvest.Rows.Count = 0
        Me.flexHarvest.Rows.DefaultSize = 18
        Me.flexHarvest.Rows.Fixed = 0
        Me.flexHarvest.Size = New System.Drawing.Size(189, 426)
        Me.flexHarvest.StyleInfo = resources.GetString("flexHarvest.StyleInfo")
        Me.flexHarvest.TabIndex = 36
        '
        'btnClearRow
        '
        Me.btnClearRow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClearRow.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClearRow.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClearRow.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClearRow.ForeColor = System.Drawing.Color.Maroon
        Me.btnClearRow.Location = New System.Drawing.Point(0, 535)
        Me.btnClearRow.Name = "btnClearRow"
        Me.btnClearRow.Size = New System.Drawing.Size(95, 20)
        Me.btnClearRow.TabIndex = 29
        Me.btnClearRow.TabStop = False
        Me.btnClearRow.Text = "Clear row"
        '
        'lblRegion
        '
        Me.lblRegion.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblRegion.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRegion.Location = New System.Drawing.Point(352, 10)
        Me.lblRegion.Name = "lblRegion"
        Me.lblRegion.Size = New System.Drawing.Size(48, 15)
        Me.lblRegion.TabIndex = 27
        Me.lblRegion.Text = "Region"
        Me.lblRegion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboSelectRegion
        '
        Me.cboSelectRegion.BorderStyle = RentaRio.FlatComboBox.BorderType.Mouseover_User_Defined
        Me.cboSelectRegion.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSelectRegion.ColumnNum = 1
        Me.cboSelectRegion.ColumnWidth = "121"
        Me.cboSelectRegion.DisplayMember = "Text"
        Me.cboSelectRegion.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSelectRegion.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSelectRegion.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSelectRegion.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboSelectRegion.DropDownWidth = 141
        Me.cboSelectRegion.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboSelectRegion.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSelectRegion.GridLineHorizontal = False
        Me.cboSelectRegion.GridLineVertical = False
        Me.cboSelectRegion.LimitToList = True
        Me.cboSelectRegion.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboSelectRegion.Location = New System.Drawing.Point(408, 6)
        Me.cboSelectRegion.ManagingFastMouseMoving = True
        Me.cboSelectRegion.ManagingFastMouseMovingInterval = 30
        Me.cboSelectRegion.Name = "cboSelectRegion"
        Me.cboSelectRegion.Size = New System.Drawing.Size(231, 22)
        Me.cboSelectRegion.TabIndex = 25
        '
        'lblStockCode
        '
        Me.lblStockCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblStockCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStockCode.Location = New System.Drawing.Point(7, 10)
        Me.lblStockCode.Name = "lblStockCode"
        Me.lblStockCode.Size = New System.Drawing.Size(79, 15)
        Me.lblStockCode.TabIndex = 26
        Me.lblStockCode.Text = "Stock Code"
        Me.lblStockCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboSelectStockCode
        '
        Me.cboSelectStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.Mouseover_User_Defined
        Me.cboSelectStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSelectStockCode.ColumnNum = 1
        Me.cboSelectStockCode.ColumnWidth = "121"
        Me.cboSelectStockCode.DisplayMember = "Text"
        Me.cboSelectStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSelectStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSelectStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSelectStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboSelectStockCode.DropDownWidth = 141
        Me.cboSelectStockCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboSelectStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSelectStockCode.GridLineHorizontal = False
        Me.cboSelectStockCode.GridLineVertical = False
        Me.cboSelectStockCode.LimitToList = True
        Me.cboSelectStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboSelectStockCode.Location = New System.Drawing.Point(87, 6)
        Me.cboSelectStockCode.ManagingFastMouseMoving = True
        Me.cboSelectStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboSelectStockCode.Name = "cboSelectStockCode"
        Me.cboSelectStockCode.Size = New System.Drawing.Size(231, 22)
        Me.cboSelectStockCode.TabIndex = 24
        '
        'UltraExpandableGroupBoxPanel1
        '
        Me.UltraExpandableGroupBoxPanel1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExpandableGroupBoxPanel1.Name = "UltraExpandableGroupBoxPanel1"
        Me.UltraExpandableGroupBoxPanel1.Size = New System.Drawing.Size(200, 100)
        Me.UltraExpandableGroupBoxPanel1.TabIndex = 0
        Me.UltraExpandableGroupBoxPanel1.Visible = False
        '
        'frmSupplyConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(744, 628)
        Me.Controls.Add(Me.grpButtons)
        Me.Controls.Add(Me.tbcDemand)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmSupplyConfig"
        Me.ShowInTaskbar = False
        Me.Text = "Supply Forecast Configuration"
        Me.grpButtons.ResumeLayout(False)
        Me.tbcDemand.ResumeLayout(False)
        Me.tabAdd.ResumeLayout(False)
        Me.grpCopy.ResumeLayout(False)
        Me.grpForecast.ResumeLayout(False)
        Me.grpForecast.PerformLayout()
        Me.grpStockCodes.ResumeLayout(False)
        Me.grpRegions.ResumeLayout(False)
        Me.tadEdit.ResumeLayout(False)
        Me.splForecast.Panel1.ResumeLayout(False)
        Me.splForecast.Panel2.ResumeLayout(False)
        Me.splForecast.ResumeLayout(False)
        CType(Me.flexSupplyEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpeHarvest, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpeHarvest.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel2.ResumeLayout(False)
        CType(Me.flexHarvest, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents tbcDemand As System.Windows.Forms.TabControl
    Friend WithEvents tabAdd As System.Windows.Forms.TabPage
    Friend WithEvents grpCopy As System.Windows.Forms.GroupBox
    Friend WithEvents btnCopy As RentaRio.FlatButton
    Friend WithEvents lblCopyRegion As System.Windows.Forms.Label
    Friend WithEvents cboCopyRegion As RentaRio.FlatComboBox
    Friend WithEvents lblCopyStockCode As System.Windows.Forms.Label
    Friend WithEvents cboCopyStockCode As RentaRio.FlatComboBox
    Friend WithEvents grpForecast As System.Windows.Forms.GroupBox
    Friend WithEvents lblHarvestDuration As System.Windows.Forms.Label
    Friend WithEvents txtHarvestDuration As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As RentaRio.FlatButton
    Friend WithEvents lblYieldPerHa As System.Windows.Forms.Label
    Friend WithEvents txtYieldPerHa As System.Windows.Forms.TextBox
    Friend WithEvents lblYieldUnit As System.Windows.Forms.Label
    Friend WithEvents lblYieldPerUnit As System.Windows.Forms.Label
    Friend WithEvents txtYieldPerUnit As System.Windows.Forms.TextBox
    Friend WithEvents cboYieldUnit As RentaRio.FlatComboBox
    Friend WithEvents lblWastePer As System.Windows.Forms.Label
    Friend WithEvents txtWastePer As System.Windows.Forms.TextBox
    Friend WithEvents lblHarvestPer As System.Windows.Forms.Label
    Friend WithEvents txtHarvestPer As System.Windows.Forms.TextBox
    Friend WithEvents lblCropDuration As System.Windows.Forms.Label
    Friend WithEvents txtCropDuration As System.Windows.Forms.TextBox
    Friend WithEvents lblPlantWeekTo As System.Windows.Forms.Label
    Friend WithEvents lblPlantWeekFrom As System.Windows.Forms.Label
    Friend WithEvents txtPlantEnd As System.Windows.Forms.TextBox
    Friend WithEvents txtPlantStart As System.Windows.Forms.TextBox
    Friend WithEvents grpStockCodes As System.Windows.Forms.GroupBox
    Friend WithEvents lstStockCodes As System.Windows.Forms.CheckedListBox
    Friend WithEvents radPlantedCrop As System.Windows.Forms.RadioButton
    Friend WithEvents radDrilledCrop As System.Windows.Forms.RadioButton
    Friend WithEvents grpRegions As System.Windows.Forms.GroupBox
    Friend WithEvents tvRegions As System.Windows.Forms.TreeView
    Friend WithEvents tadEdit As System.Windows.Forms.TabPage
    Friend WithEvents btnClearRow As RentaRio.FlatButton
    Friend WithEvents flexSupplyEdit As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblRegion As System.Windows.Forms.Label
    Friend WithEvents cboSelectRegion As RentaRio.FlatComboBox
    Friend WithEvents lblStockCode As System.Windows.Forms.Label
    Friend WithEvents cboSelectStockCode As RentaRio.FlatComboBox
    Friend WithEvents btnCopyDemand As RentaRio.FlatButton
    Friend WithEvents splForecast As System.Windows.Forms.SplitContainer
    Friend WithEvents UltraExpandableGroupBoxPanel1 As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents grpeHarvest As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents UltraExpandableGroupBoxPanel2 As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents flexHarvest As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnCopyPreviousHarvest As RentaRio.FlatButton
    Friend WithEvents lblPlantDensity As System.Windows.Forms.Label
    Friend WithEvents txtPlantDensity As System.Windows.Forms.TextBox
    Friend WithEvents btnCopyToAll As RentaRio.FlatButton
End Class

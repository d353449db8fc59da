<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDemandConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDemandConfig))
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnClose = New RentaRio.FlatButton
        Me.tbcDemand = New System.Windows.Forms.TabControl
        Me.tabAdd = New System.Windows.Forms.TabPage
        Me.grpCopy = New System.Windows.Forms.GroupBox
        Me.btnCopy = New RentaRio.FlatButton
        Me.lblCopyRegion = New System.Windows.Forms.Label
        Me.cboCopyRegion = New RentaRio.FlatComboBox
        Me.lblCopyStockCode = New System.Windows.Forms.Label
        Me.cboCopyStockCode = New RentaRio.FlatComboBox
        Me.grpForecast = New System.Windows.Forms.GroupBox
        Me.lblBedWidth = New System.Windows.Forms.Label
        Me.txtBedWidth = New System.Windows.Forms.TextBox
        Me.lblCountPerTray = New System.Windows.Forms.Label
        Me.txtCountPerTray = New System.Windows.Forms.TextBox
        Me.lblPlantLoss = New System.Windows.Forms.Label
        Me.txtPlantLoss = New System.Windows.Forms.TextBox
        Me.lblHarvestDuration = New System.Windows.Forms.Label
        Me.txtHarvestDuration = New System.Windows.Forms.TextBox
        Me.btnSave = New RentaRio.FlatButton
        Me.lblYieldPerHa = New System.Windows.Forms.Label
        Me.txtYieldPerHa = New System.Windows.Forms.TextBox
        Me.lblYieldUnit = New System.Windows.Forms.Label
        Me.lblYieldPerUnit = New System.Windows.Forms.Label
        Me.txtYieldPerUnit = New System.Windows.Forms.TextBox
        Me.cboYieldUnit = New RentaRio.FlatComboBox
        Me.lblPlantDensity = New System.Windows.Forms.Label
        Me.txtPlantDensity = New System.Windows.Forms.TextBox
        Me.lblDrillWidth = New System.Windows.Forms.Label
        Me.txtDrillWidth = New System.Windows.Forms.TextBox
        Me.lblWastePer = New System.Windows.Forms.Label
        Me.txtWastePer = New System.Windows.Forms.TextBox
        Me.lblHarvestPer = New System.Windows.Forms.Label
        Me.txtHarvestPer = New System.Windows.Forms.TextBox
        Me.lblPlantDuration = New System.Windows.Forms.Label
        Me.txtPlantDuration = New System.Windows.Forms.TextBox
        Me.lblCropDuration = New System.Windows.Forms.Label
        Me.txtCropDuration = New System.Windows.Forms.TextBox
        Me.lblHarvestWeekTo = New System.Windows.Forms.Label
        Me.lblHarvestWeekFrom = New System.Windows.Forms.Label
        Me.txtHarvestEnd = New System.Windows.Forms.TextBox
        Me.txtHarvestStart = New System.Windows.Forms.TextBox
        Me.grpStockCodes = New System.Windows.Forms.GroupBox
        Me.lstStockCodes = New System.Windows.Forms.CheckedListBox
        Me.radPlantedCrop = New System.Windows.Forms.RadioButton
        Me.radDrilledCrop = New System.Windows.Forms.RadioButton
        Me.grpRegions = New System.Windows.Forms.GroupBox
        Me.tvRegions = New System.Windows.Forms.TreeView
        Me.tadEdit = New System.Windows.Forms.TabPage
        Me.btnClearRow = New RentaRio.FlatButton
        Me.flexDemandEdit = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.lblRegion = New System.Windows.Forms.Label
        Me.cboSelectRegion = New RentaRio.FlatComboBox
        Me.lblStockCode = New System.Windows.Forms.Label
        Me.cboSelectStockCode = New RentaRio.FlatComboBox
        Me.grpButtons.SuspendLayout()
        Me.tbcDemand.SuspendLayout()
        Me.tabAdd.SuspendLayout()
        Me.grpCopy.SuspendLayout()
        Me.grpForecast.SuspendLayout()
        Me.grpStockCodes.SuspendLayout()
        Me.grpRegions.SuspendLayout()
        Me.tadEdit.SuspendLayout()
        CType(Me.flexDemandEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpButtons
        '
        resources.ApplyResources(Me.grpButtons, "grpButtons")
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabStop = False
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbcDemand
        '
        resources.ApplyResources(Me.tbcDemand, "tbcDemand")
        Me.tbcDemand.Controls.Add(Me.tabAdd)
        Me.tbcDemand.Controls.Add(Me.tadEdit)
        Me.tbcDemand.Name = "tbcDemand"
        Me.tbcDemand.SelectedIndex = 0
        '
        'tabAdd
        '
        Me.tabAdd.Controls.Add(Me.grpCopy)
        Me.tabAdd.Controls.Add(Me.grpForecast)
        Me.tabAdd.Controls.Add(Me.grpStockCodes)
        Me.tabAdd.Controls.Add(Me.grpRegions)
        Me.tabAdd.ForeColor = System.Drawing.Color.MidnightBlue
        resources.ApplyResources(Me.tabAdd, "tabAdd")
        Me.tabAdd.Name = "tabAdd"
        '
        'grpCopy
        '
        resources.ApplyResources(Me.grpCopy, "grpCopy")
        Me.grpCopy.Controls.Add(Me.btnCopy)
        Me.grpCopy.Controls.Add(Me.lblCopyRegion)
        Me.grpCopy.Controls.Add(Me.cboCopyRegion)
        Me.grpCopy.Controls.Add(Me.lblCopyStockCode)
        Me.grpCopy.Controls.Add(Me.cboCopyStockCode)
        Me.grpCopy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpCopy.Name = "grpCopy"
        Me.grpCopy.TabStop = False
        '
        'btnCopy
        '
        Me.btnCopy.BorderColor = System.Drawing.SystemColors.Control
        Me.btnCopy.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnCopy, "btnCopy")
        Me.btnCopy.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.TabStop = False
        Me.btnCopy.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCopyRegion
        '
        resources.ApplyResources(Me.lblCopyRegion, "lblCopyRegion")
        Me.lblCopyRegion.Name = "lblCopyRegion"
        '
        'cboCopyRegion
        '
        Me.cboCopyRegion.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboCopyRegion.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboCopyRegion.ColumnNum = 1
        Me.cboCopyRegion.ColumnWidth = "121"
        Me.cboCopyRegion.DisplayMember = "Text"
        Me.cboCopyRegion.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboCopyRegion.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboCopyRegion.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboCopyRegion.DropDownForeColor = System.Drawing.Color.Black
        Me.cboCopyRegion.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboCopyRegion.DropDownWidth = 141
        resources.ApplyResources(Me.cboCopyRegion, "cboCopyRegion")
        Me.cboCopyRegion.GridLineColor = System.Drawing.Color.LightGray
        Me.cboCopyRegion.GridLineHorizontal = False
        Me.cboCopyRegion.GridLineVertical = False
        Me.cboCopyRegion.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboCopyRegion.HighlightBorderOnMouseEvents = True
        Me.cboCopyRegion.LimitToList = True
        Me.cboCopyRegion.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Normal
        Me.cboCopyRegion.ManagingFastMouseMoving = True
        Me.cboCopyRegion.ManagingFastMouseMovingInterval = 30
        Me.cboCopyRegion.Name = "cboCopyRegion"
        Me.cboCopyRegion.NormalBorderColor = System.Drawing.Color.Black
        '
        'lblCopyStockCode
        '
        resources.ApplyResources(Me.lblCopyStockCode, "lblCopyStockCode")
        Me.lblCopyStockCode.Name = "lblCopyStockCode"
        '
        'cboCopyStockCode
        '
        Me.cboCopyStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboCopyStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboCopyStockCode.ColumnNum = 1
        Me.cboCopyStockCode.ColumnWidth = "121"
        Me.cboCopyStockCode.DisplayMember = "Text"
        Me.cboCopyStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboCopyStockCode.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboCopyStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboCopyStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboCopyStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboCopyStockCode.DropDownWidth = 141
        resources.ApplyResources(Me.cboCopyStockCode, "cboCopyStockCode")
        Me.cboCopyStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboCopyStockCode.GridLineHorizontal = False
        Me.cboCopyStockCode.GridLineVertical = False
        Me.cboCopyStockCode.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboCopyStockCode.HighlightBorderOnMouseEvents = True
        Me.cboCopyStockCode.LimitToList = True
        Me.cboCopyStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Normal
        Me.cboCopyStockCode.ManagingFastMouseMoving = True
        Me.cboCopyStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboCopyStockCode.Name = "cboCopyStockCode"
        Me.cboCopyStockCode.NormalBorderColor = System.Drawing.Color.Black
        '
        'grpForecast
        '
        Me.grpForecast.Controls.Add(Me.lblBedWidth)
        Me.grpForecast.Controls.Add(Me.txtBedWidth)
        Me.grpForecast.Controls.Add(Me.lblCountPerTray)
        Me.grpForecast.Controls.Add(Me.txtCountPerTray)
        Me.grpForecast.Controls.Add(Me.lblPlantLoss)
        Me.grpForecast.Controls.Add(Me.txtPlantLoss)
        Me.grpForecast.Controls.Add(Me.lblHarvestDuration)
        Me.grpForecast.Controls.Add(Me.txtHarvestDuration)
        Me.grpForecast.Controls.Add(Me.btnSave)
        Me.grpForecast.Controls.Add(Me.lblYieldPerHa)
        Me.grpForecast.Controls.Add(Me.txtYieldPerHa)
        Me.grpForecast.Controls.Add(Me.lblYieldUnit)
        Me.grpForecast.Controls.Add(Me.lblYieldPerUnit)
        Me.grpForecast.Controls.Add(Me.txtYieldPerUnit)
        Me.grpForecast.Controls.Add(Me.cboYieldUnit)
        Me.grpForecast.Controls.Add(Me.lblPlantDensity)
        Me.grpForecast.Controls.Add(Me.txtPlantDensity)
        Me.grpForecast.Controls.Add(Me.lblDrillWidth)
        Me.grpForecast.Controls.Add(Me.txtDrillWidth)
        Me.grpForecast.Controls.Add(Me.lblWastePer)
        Me.grpForecast.Controls.Add(Me.txtWastePer)
        Me.grpForecast.Controls.Add(Me.lblHarvestPer)
        Me.grpForecast.Controls.Add(Me.txtHarvestPer)
        Me.grpForecast.Controls.Add(Me.lblPlantDuration)
        Me.grpForecast.Controls.Add(Me.txtPlantDuration)
        Me.grpForecast.Controls.Add(Me.lblCropDuration)
        Me.grpForecast.Controls.Add(Me.txtCropDuration)
        Me.grpForecast.Controls.Add(Me.lblHarvestWeekTo)
        Me.grpForecast.Controls.Add(Me.lblHarvestWeekFrom)
        Me.grpForecast.Controls.Add(Me.txtHarvestEnd)
        Me.grpForecast.Controls.Add(Me.txtHarvestStart)
        Me.grpForecast.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpForecast, "grpForecast")
        Me.grpForecast.Name = "grpForecast"
        Me.grpForecast.TabStop = False
        '
        'lblBedWidth
        '
        resources.ApplyResources(Me.lblBedWidth, "lblBedWidth")
        Me.lblBedWidth.Name = "lblBedWidth"
        '
        'txtBedWidth
        '
        Me.txtBedWidth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtBedWidth, "txtBedWidth")
        Me.txtBedWidth.Name = "txtBedWidth"
        '
        'lblCountPerTray
        '
        resources.ApplyResources(Me.lblCountPerTray, "lblCountPerTray")
        Me.lblCountPerTray.Name = "lblCountPerTray"
        '
        'txtCountPerTray
        '
        Me.txtCountPerTray.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtCountPerTray, "txtCountPerTray")
        Me.txtCountPerTray.Name = "txtCountPerTray"
        '
        'lblPlantLoss
        '
        resources.ApplyResources(Me.lblPlantLoss, "lblPlantLoss")
        Me.lblPlantLoss.Name = "lblPlantLoss"
        '
        'txtPlantLoss
        '
        Me.txtPlantLoss.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtPlantLoss, "txtPlantLoss")
        Me.txtPlantLoss.Name = "txtPlantLoss"
        '
        'lblHarvestDuration
        '
        resources.ApplyResources(Me.lblHarvestDuration, "lblHarvestDuration")
        Me.lblHarvestDuration.Name = "lblHarvestDuration"
        '
        'txtHarvestDuration
        '
        Me.txtHarvestDuration.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtHarvestDuration, "txtHarvestDuration")
        Me.txtHarvestDuration.Name = "txtHarvestDuration"
        '
        'btnSave
        '
        Me.btnSave.BorderColor = System.Drawing.SystemColors.Control
        Me.btnSave.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnSave.Name = "btnSave"
        Me.btnSave.TabStop = False
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblYieldPerHa
        '
        resources.ApplyResources(Me.lblYieldPerHa, "lblYieldPerHa")
        Me.lblYieldPerHa.Name = "lblYieldPerHa"
        '
        'txtYieldPerHa
        '
        Me.txtYieldPerHa.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtYieldPerHa, "txtYieldPerHa")
        Me.txtYieldPerHa.Name = "txtYieldPerHa"
        '
        'lblYieldUnit
        '
        resources.ApplyResources(Me.lblYieldUnit, "lblYieldUnit")
        Me.lblYieldUnit.Name = "lblYieldUnit"
        '
        'lblYieldPerUnit
        '
        resources.ApplyResources(Me.lblYieldPerUnit, "lblYieldPerUnit")
        Me.lblYieldPerUnit.Name = "lblYieldPerUnit"
        '
        'txtYieldPerUnit
        '
        Me.txtYieldPerUnit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtYieldPerUnit, "txtYieldPerUnit")
        Me.txtYieldPerUnit.Name = "txtYieldPerUnit"
        '
        'cboYieldUnit
        '
        Me.cboYieldUnit.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboYieldUnit.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboYieldUnit.ColumnNum = 1
        Me.cboYieldUnit.ColumnWidth = "121"
        Me.cboYieldUnit.DisplayMember = "Text"
        Me.cboYieldUnit.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboYieldUnit.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboYieldUnit.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboYieldUnit.DropDownForeColor = System.Drawing.Color.Black
        Me.cboYieldUnit.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboYieldUnit.DropDownWidth = 141
        resources.ApplyResources(Me.cboYieldUnit, "cboYieldUnit")
        Me.cboYieldUnit.GridLineColor = System.Drawing.Color.LightGray
        Me.cboYieldUnit.GridLineHorizontal = False
        Me.cboYieldUnit.GridLineVertical = False
        Me.cboYieldUnit.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboYieldUnit.HighlightBorderOnMouseEvents = True
        Me.cboYieldUnit.LimitToList = True
        Me.cboYieldUnit.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Normal
        Me.cboYieldUnit.ManagingFastMouseMoving = True
        Me.cboYieldUnit.ManagingFastMouseMovingInterval = 30
        Me.cboYieldUnit.Name = "cboYieldUnit"
        Me.cboYieldUnit.NormalBorderColor = System.Drawing.Color.Black
        '
        'lblPlantDensity
        '
        resources.ApplyResources(Me.lblPlantDensity, "lblPlantDensity")
        Me.lblPlantDensity.Name = "lblPlantDensity"
        '
        'txtPlantDensity
        '
        Me.txtPlantDensity.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtPlantDensity, "txtPlantDensity")
        Me.txtPlantDensity.Name = "txtPlantDensity"
        '
        'lblDrillWidth
        '
        resources.ApplyResources(Me.lblDrillWidth, "lblDrillWidth")
        Me.lblDrillWidth.Name = "lblDrillWidth"
        '
        'txtDrillWidth
        '
        Me.txtDrillWidth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtDrillWidth, "txtDrillWidth")
        Me.txtDrillWidth.Name = "txtDrillWidth"
        '
        'lblWastePer
        '
        resources.ApplyResources(Me.lblWastePer, "lblWastePer")
        Me.lblWastePer.Name = "lblWastePer"
        '
        'txtWastePer
        '
        Me.txtWastePer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtWastePer, "txtWastePer")
        Me.txtWastePer.Name = "txtWastePer"
        '
        'lblHarvestPer
        '
        resources.ApplyResources(Me.lblHarvestPer, "lblHarvestPer")
        Me.lblHarvestPer.Name = "lblHarvestPer"
        '
        'txtHarvestPer
        '
        Me.txtHarvestPer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtHarvestPer, "txtHarvestPer")
        Me.txtHarvestPer.Name = "txtHarvestPer"
        '
        'lblPlantDuration
        '
        resources.ApplyResources(Me.lblPlantDuration, "lblPlantDuration")
        Me.lblPlantDuration.Name = "lblPlantDuration"
        '
        'txtPlantDuration
        '
        Me.txtPlantDuration.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtPlantDuration, "txtPlantDuration")
        Me.txtPlantDuration.Name = "txtPlantDuration"
        '
        'lblCropDuration
        '
        resources.ApplyResources(Me.lblCropDuration, "lblCropDuration")
        Me.lblCropDuration.Name = "lblCropDuration"
        '
        'txtCropDuration
        '
        Me.txtCropDuration.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtCropDuration, "txtCropDuration")
        Me.txtCropDuration.Name = "txtCropDuration"
        '
        'lblHarvestWeekTo
        '
        resources.ApplyResources(Me.lblHarvestWeekTo, "lblHarvestWeekTo")
        Me.lblHarvestWeekTo.Name = "lblHarvestWeekTo"
        '
        'lblHarvestWeekFrom
        '
        resources.ApplyResources(Me.lblHarvestWeekFrom, "lblHarvestWeekFrom")
        Me.lblHarvestWeekFrom.Name = "lblHarvestWeekFrom"
        '
        'txtHarvestEnd
        '
        Me.txtHarvestEnd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtHarvestEnd, "txtHarvestEnd")
        Me.txtHarvestEnd.Name = "txtHarvestEnd"
        '
        'txtHarvestStart
        '
        Me.txtHarvestStart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtHarvestStart, "txtHarvestStart")
        Me.txtHarvestStart.Name = "txtHarvestStart"
        '
        'grpStockCodes
        '
        Me.grpStockCodes.Controls.Add(Me.lstStockCodes)
        Me.grpStockCodes.Controls.Add(Me.radPlantedCrop)
        Me.grpStockCodes.Controls.Add(Me.radDrilledCrop)
        Me.grpStockCodes.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpStockCodes, "grpStockCodes")
        Me.grpStockCodes.Name = "grpStockCodes"
        Me.grpStockCodes.TabStop = False
        '
        'lstStockCodes
        '
        Me.lstStockCodes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lstStockCodes, "lstStockCodes")
        Me.lstStockCodes.Name = "lstStockCodes"
        '
        'radPlantedCrop
        '
        resources.ApplyResources(Me.radPlantedCrop, "radPlantedCrop")
        Me.radPlantedCrop.ForeColor = System.Drawing.SystemColors.WindowText
        Me.radPlantedCrop.Name = "radPlantedCrop"
        '
        'radDrilledCrop
        '
        resources.ApplyResources(Me.radDrilledCrop, "radDrilledCrop")
        Me.radDrilledCrop.ForeColor = System.Drawing.SystemColors.WindowText
        Me.radDrilledCrop.Name = "radDrilledCrop"
        '
        'grpRegions
        '
        Me.grpRegions.Controls.Add(Me.tvRegions)
        Me.grpRegions.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpRegions, "grpRegions")
        Me.grpRegions.Name = "grpRegions"
        Me.grpRegions.TabStop = False
        '
        'tvRegions
        '
        Me.tvRegions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvRegions.CheckBoxes = True
        resources.ApplyResources(Me.tvRegions, "tvRegions")
        Me.tvRegions.Name = "tvRegions"
        '
        'tadEdit
        '
        Me.tadEdit.Controls.Add(Me.btnClearRow)
        Me.tadEdit.Controls.Add(Me.flexDemandEdit)
        Me.tadEdit.Controls.Add(Me.lblRegion)
        Me.tadEdit.Controls.Add(Me.cboSelectRegion)
        Me.tadEdit.Controls.Add(Me.lblStockCode)
        Me.tadEdit.Controls.Add(Me.cboSelectStockCode)
        Me.tadEdit.ForeColor = System.Drawing.Color.MidnightBlue
        resources.ApplyResources(Me.tadEdit, "tadEdit")
        Me.tadEdit.Name = "tadEdit"
        '
        'btnClearRow
        '
        resources.ApplyResources(Me.btnClearRow, "btnClearRow")
        Me.btnClearRow.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClearRow.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClearRow.ForeColor = System.Drawing.Color.Maroon
        Me.btnClearRow.Name = "btnClearRow"
        Me.btnClearRow.TabStop = False
        Me.btnClearRow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flexDemandEdit
        '
        resources.ApplyResources(Me.flexDemandEdit, "flexDemandEdit")
        Me.flexDemandEdit.Name = "flexDemandEdit"
        Me.flexDemandEdit.Rows.Count = 0
        Me.flexDemandEdit.Rows.DefaultSize = 18
        Me.flexDemandEdit.Rows.Fixed = 0
        Me.flexDemandEdit.StyleInfo = resources.GetString("flexDemandEdit.StyleInfo")
        '
        'lblRegion
        '
        resources.ApplyResources(Me.lblRegion, "lblRegion")
        Me.lblRegion.Name = "lblRegion"
        '
        'cboSelectRegion
        '
        Me.cboSelectRegion.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboSelectRegion.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSelectRegion.ColumnNum = 1
        Me.cboSelectRegion.ColumnWidth = "121"
        Me.cboSelectRegion.DisplayMember = "Text"
        Me.cboSelectRegion.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSelectRegion.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboSelectRegion.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSelectRegion.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSelectRegion.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboSelectRegion.DropDownWidth = 141
        resources.ApplyResources(Me.cboSelectRegion, "cboSelectRegion")
        Me.cboSelectRegion.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSelectRegion.GridLineHorizontal = False
        Me.cboSelectRegion.GridLineVertical = False
        Me.cboSelectRegion.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboSelectRegion.HighlightBorderOnMouseEvents = True
        Me.cboSelectRegion.LimitToList = True
        Me.cboSelectRegion.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Normal
        Me.cboSelectRegion.ManagingFastMouseMoving = True
        Me.cboSelectRegion.ManagingFastMouseMovingInterval = 30
        Me.cboSelectRegion.Name = "cboSelectRegion"
        Me.cboSelectRegion.NormalBorderColor = System.Drawing.Color.Black
        '
        'lblStockCode
        '
        resources.ApplyResources(Me.lblStockCode, "lblStockCode")
        Me.lblStockCode.Name = "lblStockCode"
        '
        'cboSelectStockCode
        '
        Me.cboSelectStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboSelectStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSelectStockCode.ColumnNum = 1
        Me.cboSelectStockCode.ColumnWidth = "121"
        Me.cboSelectStockCode.DisplayMember = "Text"
        Me.cboSelectStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSelectStockCode.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboSelectStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSelectStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSelectStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboSelectStockCode.DropDownWidth = 141
        resources.ApplyResources(Me.cboSelectStockCode, "cboSelectStockCode")
        Me.cboSelectStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSelectStockCode.GridLineHorizontal = False
        Me.cboSelectStockCode.GridLineVertical = False
        Me.cboSelectStockCode.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboSelectStockCode.HighlightBorderOnMouseEvents = True
        Me.cboSelectStockCode.LimitToList = True
        Me.cboSelectStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Normal
        Me.cboSelectStockCode.ManagingFastMouseMoving = True
        Me.cboSelectStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboSelectStockCode.Name = "cboSelectStockCode"
        Me.cboSelectStockCode.NormalBorderColor = System.Drawing.Color.Black
        '
        'frmDemandConfig
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.grpButtons)
        Me.Controls.Add(Me.tbcDemand)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmDemandConfig"
        Me.ShowInTaskbar = False
        Me.grpButtons.ResumeLayout(False)
        Me.tbcDemand.ResumeLayout(False)
        Me.tabAdd.ResumeLayout(False)
        Me.grpCopy.ResumeLayout(False)
        Me.grpForecast.ResumeLayout(False)
        Me.grpForecast.PerformLayout()
        Me.grpStockCodes.ResumeLayout(False)
        Me.grpRegions.ResumeLayout(False)
        Me.tadEdit.ResumeLayout(False)
        CType(Me.flexDemandEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents tbcDemand As System.Windows.Forms.TabControl
    Friend WithEvents tabAdd As System.Windows.Forms.TabPage
    Friend WithEvents tadEdit As System.Windows.Forms.TabPage
    Friend WithEvents grpStockCodes As System.Windows.Forms.GroupBox
    Friend WithEvents radPlantedCrop As System.Windows.Forms.RadioButton
    Friend WithEvents radDrilledCrop As System.Windows.Forms.RadioButton
    Friend WithEvents lstStockCodes As System.Windows.Forms.CheckedListBox
    Friend WithEvents grpRegions As System.Windows.Forms.GroupBox
    Friend WithEvents tvRegions As System.Windows.Forms.TreeView
    Friend WithEvents grpForecast As System.Windows.Forms.GroupBox
    Friend WithEvents txtHarvestStart As System.Windows.Forms.TextBox
    Friend WithEvents txtHarvestEnd As System.Windows.Forms.TextBox
    Friend WithEvents lblHarvestWeekFrom As System.Windows.Forms.Label
    Friend WithEvents lblHarvestWeekTo As System.Windows.Forms.Label
    Friend WithEvents txtCropDuration As System.Windows.Forms.TextBox
    Friend WithEvents lblCropDuration As System.Windows.Forms.Label
    Friend WithEvents txtPlantDuration As System.Windows.Forms.TextBox
    Friend WithEvents lblPlantDuration As System.Windows.Forms.Label
    Friend WithEvents lblHarvestPer As System.Windows.Forms.Label
    Friend WithEvents txtHarvestPer As System.Windows.Forms.TextBox
    Friend WithEvents lblWastePer As System.Windows.Forms.Label
    Friend WithEvents txtWastePer As System.Windows.Forms.TextBox
    Friend WithEvents lblDrillWidth As System.Windows.Forms.Label
    Friend WithEvents txtDrillWidth As System.Windows.Forms.TextBox
    Friend WithEvents lblPlantDensity As System.Windows.Forms.Label
    Friend WithEvents txtPlantDensity As System.Windows.Forms.TextBox
    Friend WithEvents cboYieldUnit As RentaRio.FlatComboBox
    Friend WithEvents lblYieldPerUnit As System.Windows.Forms.Label
    Friend WithEvents txtYieldPerUnit As System.Windows.Forms.TextBox
    Friend WithEvents lblYieldUnit As System.Windows.Forms.Label
    Friend WithEvents lblYieldPerHa As System.Windows.Forms.Label
    Friend WithEvents txtYieldPerHa As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As RentaRio.FlatButton
    Friend WithEvents grpCopy As System.Windows.Forms.GroupBox
    Friend WithEvents lblCopyStockCode As System.Windows.Forms.Label
    Friend WithEvents cboCopyStockCode As RentaRio.FlatComboBox
    Friend WithEvents lblCopyRegion As System.Windows.Forms.Label
    Friend WithEvents cboCopyRegion As RentaRio.FlatComboBox
    Friend WithEvents btnCopy As RentaRio.FlatButton
    Friend WithEvents lblRegion As System.Windows.Forms.Label
    Friend WithEvents cboSelectRegion As RentaRio.FlatComboBox
    Friend WithEvents lblStockCode As System.Windows.Forms.Label
    Friend WithEvents cboSelectStockCode As RentaRio.FlatComboBox
    Friend WithEvents lblHarvestDuration As System.Windows.Forms.Label
    Friend WithEvents txtHarvestDuration As System.Windows.Forms.TextBox
    Friend WithEvents lblCountPerTray As System.Windows.Forms.Label
    Friend WithEvents txtCountPerTray As System.Windows.Forms.TextBox
    Friend WithEvents lblPlantLoss As System.Windows.Forms.Label
    Friend WithEvents txtPlantLoss As System.Windows.Forms.TextBox
    Friend WithEvents btnClearRow As RentaRio.FlatButton
    Friend WithEvents lblBedWidth As System.Windows.Forms.Label
    Friend WithEvents txtBedWidth As System.Windows.Forms.TextBox
    Friend WithEvents flexDemandEdit As C1.Win.C1FlexGrid.C1FlexGrid
End Class

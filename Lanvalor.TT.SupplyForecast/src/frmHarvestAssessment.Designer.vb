<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHarvestAssessment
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHarvestAssessment))
        Me.grpField = New System.Windows.Forms.GroupBox
        Me.lblPropEHD = New System.Windows.Forms.Label
        Me.lbllProposedSafeharvest = New System.Windows.Forms.Label
        Me.rdoCurrent = New System.Windows.Forms.RadioButton
        Me.rdoPrevious = New System.Windows.Forms.RadioButton
        Me.lblPlantDensity = New System.Windows.Forms.Label
        Me.lblSeedRate = New System.Windows.Forms.Label
        Me.lblEHD = New System.Windows.Forms.Label
        Me.lblSafeHarvest = New System.Windows.Forms.Label
        Me.lblCrop = New System.Windows.Forms.Label
        Me.cboCrop = New RentaRio.FlatComboBox
        Me.lblField = New System.Windows.Forms.Label
        Me.cboField = New RentaRio.FlatComboBox
        Me.lblSupplier = New System.Windows.Forms.Label
        Me.cboSupplier = New RentaRio.FlatComboBox
        Me.flexPrevious = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpAssessment = New System.Windows.Forms.GroupBox
        Me.cboGrowthStage = New RentaRio.FlatComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblStockCodeUnit = New System.Windows.Forms.Label
        Me.chkLogNew = New System.Windows.Forms.CheckBox
        Me.cboYieldUnit = New RentaRio.FlatComboBox
        Me.txtTotalYield = New System.Windows.Forms.TextBox
        Me.lblTotalYield = New System.Windows.Forms.Label
        Me.txtEstYield = New System.Windows.Forms.TextBox
        Me.lblEstYield = New System.Windows.Forms.Label
        Me.cboQuality = New RentaRio.FlatComboBox
        Me.lblQuality = New System.Windows.Forms.Label
        Me.lblTargetCut = New System.Windows.Forms.Label
        Me.numTargetCut = New System.Windows.Forms.NumericUpDown
        Me.lblComments = New System.Windows.Forms.Label
        Me.txtComments = New System.Windows.Forms.TextBox
        Me.lblStockCode = New System.Windows.Forms.Label
        Me.cboStockCode = New RentaRio.FlatComboBox
        Me.lblDuration = New System.Windows.Forms.Label
        Me.numDuration = New System.Windows.Forms.NumericUpDown
        Me.lblHarvestFinish = New System.Windows.Forms.Label
        Me.dtpFinish = New System.Windows.Forms.DateTimePicker
        Me.lblHarvestStart = New System.Windows.Forms.Label
        Me.dtpStart = New System.Windows.Forms.DateTimePicker
        Me.lblHarvestWeek = New System.Windows.Forms.Label
        Me.cboHarvestWeek = New RentaRio.FlatComboBox
        Me.toolStripConsignment = New System.Windows.Forms.ToolStrip
        Me.tbtnNew = New System.Windows.Forms.ToolStripButton
        Me.tbtnSave = New System.Windows.Forms.ToolStripButton
        Me.tbtnDelete = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.tbtnClose = New System.Windows.Forms.ToolStripButton
        Me.grpField.SuspendLayout()
        CType(Me.flexPrevious, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAssessment.SuspendLayout()
        CType(Me.numTargetCut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numDuration, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.toolStripConsignment.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpField
        '
        Me.grpField.Controls.Add(Me.lblPropEHD)
        Me.grpField.Controls.Add(Me.lbllProposedSafeharvest)
        Me.grpField.Controls.Add(Me.rdoCurrent)
        Me.grpField.Controls.Add(Me.rdoPrevious)
        Me.grpField.Controls.Add(Me.lblPlantDensity)
        Me.grpField.Controls.Add(Me.lblSeedRate)
        Me.grpField.Controls.Add(Me.lblEHD)
        Me.grpField.Controls.Add(Me.lblSafeHarvest)
        Me.grpField.Controls.Add(Me.lblCrop)
        Me.grpField.Controls.Add(Me.cboCrop)
        Me.grpField.Controls.Add(Me.lblField)
        Me.grpField.Controls.Add(Me.cboField)
        Me.grpField.Controls.Add(Me.lblSupplier)
        Me.grpField.Controls.Add(Me.cboSupplier)
        Me.grpField.Location = New System.Drawing.Point(3, 29)
        Me.grpField.Name = "grpField"
        Me.grpField.Size = New System.Drawing.Size(371, 186)
        Me.grpField.TabIndex = 2
        Me.grpField.TabStop = False
        Me.grpField.Text = "Select Field"
        '
        'lblPropEHD
        '
        Me.lblPropEHD.AutoSize = True
        Me.lblPropEHD.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPropEHD.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPropEHD.Location = New System.Drawing.Point(5, 142)
        Me.lblPropEHD.Name = "lblPropEHD"
        Me.lblPropEHD.Size = New System.Drawing.Size(136, 13)
        Me.lblPropEHD.TabIndex = 11
        Me.lblPropEHD.Text = "Proposed harvest date"
        Me.lblPropEHD.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbllProposedSafeharvest
        '
        Me.lbllProposedSafeharvest.AutoSize = True
        Me.lbllProposedSafeharvest.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lbllProposedSafeharvest.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbllProposedSafeharvest.Location = New System.Drawing.Point(143, 142)
        Me.lbllProposedSafeharvest.Name = "lbllProposedSafeharvest"
        Me.lbllProposedSafeharvest.Size = New System.Drawing.Size(46, 13)
        Me.lbllProposedSafeharvest.TabIndex = 12
        Me.lbllProposedSafeharvest.Text = "(None)"
        Me.lbllProposedSafeharvest.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rdoCurrent
        '
        Me.rdoCurrent.AutoSize = True
        Me.rdoCurrent.Checked = True
        Me.rdoCurrent.Location = New System.Drawing.Point(120, 71)
        Me.rdoCurrent.Name = "rdoCurrent"
        Me.rdoCurrent.Size = New System.Drawing.Size(74, 17)
        Me.rdoCurrent.TabIndex = 10
        Me.rdoCurrent.TabStop = True
        Me.rdoCurrent.Text = "Currrent"
        Me.rdoCurrent.UseVisualStyleBackColor = True
        '
        'rdoPrevious
        '
        Me.rdoPrevious.AutoSize = True
        Me.rdoPrevious.Location = New System.Drawing.Point(291, 71)
        Me.rdoPrevious.Name = "rdoPrevious"
        Me.rdoPrevious.Size = New System.Drawing.Size(74, 17)
        Me.rdoPrevious.TabIndex = 9
        Me.rdoPrevious.Text = "Previous"
        Me.rdoPrevious.UseVisualStyleBackColor = True
        '
        'lblPlantDensity
        '
        Me.lblPlantDensity.AutoSize = True
        Me.lblPlantDensity.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPlantDensity.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPlantDensity.Location = New System.Drawing.Point(59, 167)
        Me.lblPlantDensity.Name = "lblPlantDensity"
        Me.lblPlantDensity.Size = New System.Drawing.Size(82, 13)
        Me.lblPlantDensity.TabIndex = 7
        Me.lblPlantDensity.Text = "Plant Density"
        Me.lblPlantDensity.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSeedRate
        '
        Me.lblSeedRate.AutoSize = True
        Me.lblSeedRate.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblSeedRate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSeedRate.Location = New System.Drawing.Point(143, 167)
        Me.lblSeedRate.Name = "lblSeedRate"
        Me.lblSeedRate.Size = New System.Drawing.Size(46, 13)
        Me.lblSeedRate.TabIndex = 8
        Me.lblSeedRate.Text = "(None)"
        Me.lblSeedRate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEHD
        '
        Me.lblEHD.AutoSize = True
        Me.lblEHD.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblEHD.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblEHD.Location = New System.Drawing.Point(32, 118)
        Me.lblEHD.Name = "lblEHD"
        Me.lblEHD.Size = New System.Drawing.Size(109, 13)
        Me.lblEHD.TabIndex = 5
        Me.lblEHD.Text = "Safe harvest date"
        Me.lblEHD.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSafeHarvest
        '
        Me.lblSafeHarvest.AutoSize = True
        Me.lblSafeHarvest.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblSafeHarvest.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSafeHarvest.Location = New System.Drawing.Point(143, 118)
        Me.lblSafeHarvest.Name = "lblSafeHarvest"
        Me.lblSafeHarvest.Size = New System.Drawing.Size(46, 13)
        Me.lblSafeHarvest.TabIndex = 6
        Me.lblSafeHarvest.Text = "(None)"
        Me.lblSafeHarvest.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCrop
        '
        Me.lblCrop.AutoSize = True
        Me.lblCrop.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblCrop.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCrop.Location = New System.Drawing.Point(79, 98)
        Me.lblCrop.Name = "lblCrop"
        Me.lblCrop.Size = New System.Drawing.Size(35, 13)
        Me.lblCrop.TabIndex = 3
        Me.lblCrop.Text = "Crop"
        Me.lblCrop.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboCrop
        '
        Me.cboCrop.BorderStyle = RentaRio.FlatComboBox.BorderType.Simple
        Me.cboCrop.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboCrop.ColumnNum = 1
        Me.cboCrop.ColumnWidth = "121"
        Me.cboCrop.DisplayMember = "Text"
        Me.cboCrop.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboCrop.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboCrop.DropDownForeColor = System.Drawing.Color.Black
        Me.cboCrop.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.None
        Me.cboCrop.DropDownWidth = 350
        Me.cboCrop.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboCrop.GridLineColor = System.Drawing.Color.LightGray
        Me.cboCrop.GridLineHorizontal = False
        Me.cboCrop.GridLineVertical = False
        Me.cboCrop.LimitToList = True
        Me.cboCrop.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboCrop.Location = New System.Drawing.Point(120, 93)
        Me.cboCrop.ManagingFastMouseMoving = True
        Me.cboCrop.ManagingFastMouseMovingInterval = 30
        Me.cboCrop.Name = "cboCrop"
        Me.cboCrop.Size = New System.Drawing.Size(243, 22)
        Me.cboCrop.TabIndex = 4
        Me.cboCrop.Tag = ""
        '
        'lblField
        '
        Me.lblField.AutoSize = True
        Me.lblField.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblField.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblField.Location = New System.Drawing.Point(81, 48)
        Me.lblField.Name = "lblField"
        Me.lblField.Size = New System.Drawing.Size(33, 13)
        Me.lblField.TabIndex = 1
        Me.lblField.Text = "Field"
        Me.lblField.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboField
        '
        Me.cboField.BorderStyle = RentaRio.FlatComboBox.BorderType.Simple
        Me.cboField.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboField.ColumnNum = 1
        Me.cboField.ColumnWidth = "121"
        Me.cboField.DisplayMember = "Text"
        Me.cboField.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboField.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboField.DropDownForeColor = System.Drawing.Color.Black
        Me.cboField.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.None
        Me.cboField.DropDownWidth = 141
        Me.cboField.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboField.GridLineColor = System.Drawing.Color.LightGray
        Me.cboField.GridLineHorizontal = False
        Me.cboField.GridLineVertical = False
        Me.cboField.LimitToList = True
        Me.cboField.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboField.Location = New System.Drawing.Point(120, 43)
        Me.cboField.ManagingFastMouseMoving = True
        Me.cboField.ManagingFastMouseMovingInterval = 30
        Me.cboField.Name = "cboField"
        Me.cboField.Size = New System.Drawing.Size(243, 22)
        Me.cboField.TabIndex = 2
        Me.cboField.Tag = ""
        '
        'lblSupplier
        '
        Me.lblSupplier.AutoSize = True
        Me.lblSupplier.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblSupplier.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSupplier.Location = New System.Drawing.Point(60, 19)
        Me.lblSupplier.Name = "lblSupplier"
        Me.lblSupplier.Size = New System.Drawing.Size(54, 13)
        Me.lblSupplier.TabIndex = 0
        Me.lblSupplier.Text = "Supplier"
        Me.lblSupplier.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboSupplier
        '
        Me.cboSupplier.BorderStyle = RentaRio.FlatComboBox.BorderType.Simple
        Me.cboSupplier.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSupplier.ColumnNum = 1
        Me.cboSupplier.ColumnWidth = "121"
        Me.cboSupplier.DisplayMember = "Text"
        Me.cboSupplier.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSupplier.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSupplier.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSupplier.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.None
        Me.cboSupplier.DropDownWidth = 141
        Me.cboSupplier.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboSupplier.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSupplier.GridLineHorizontal = False
        Me.cboSupplier.GridLineVertical = False
        Me.cboSupplier.LimitToList = True
        Me.cboSupplier.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboSupplier.Location = New System.Drawing.Point(120, 14)
        Me.cboSupplier.ManagingFastMouseMoving = True
        Me.cboSupplier.ManagingFastMouseMovingInterval = 30
        Me.cboSupplier.Name = "cboSupplier"
        Me.cboSupplier.Size = New System.Drawing.Size(243, 22)
        Me.cboSupplier.TabIndex = 0
        Me.cboSupplier.Tag = ""
        '
        'flexPrevious
        '
        Me.flexPrevious.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flexPrevious.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexPrevious.Location = New System.Drawing.Point(3, 458)
        Me.flexPrevious.Name = "flexPrevious"
        Me.flexPrevious.Rows.Count = 0
        Me.flexPrevious.Rows.DefaultSize = 20
        Me.flexPrevious.Rows.Fixed = 0
        Me.flexPrevious.Size = New System.Drawing.Size(702, 124)
        Me.flexPrevious.StyleInfo = resources.GetString("flexPrevious.StyleInfo")
        Me.flexPrevious.TabIndex = 0
        '
        'grpAssessment
        '
        Me.grpAssessment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpAssessment.Controls.Add(Me.cboGrowthStage)
        Me.grpAssessment.Controls.Add(Me.Label1)
        Me.grpAssessment.Controls.Add(Me.lblStockCodeUnit)
        Me.grpAssessment.Controls.Add(Me.chkLogNew)
        Me.grpAssessment.Controls.Add(Me.cboYieldUnit)
        Me.grpAssessment.Controls.Add(Me.txtTotalYield)
        Me.grpAssessment.Controls.Add(Me.lblTotalYield)
        Me.grpAssessment.Controls.Add(Me.txtEstYield)
        Me.grpAssessment.Controls.Add(Me.lblEstYield)
        Me.grpAssessment.Controls.Add(Me.cboQuality)
        Me.grpAssessment.Controls.Add(Me.lblQuality)
        Me.grpAssessment.Controls.Add(Me.lblTargetCut)
        Me.grpAssessment.Controls.Add(Me.numTargetCut)
        Me.grpAssessment.Controls.Add(Me.lblComments)
        Me.grpAssessment.Controls.Add(Me.txtComments)
        Me.grpAssessment.Controls.Add(Me.lblStockCode)
        Me.grpAssessment.Controls.Add(Me.cboStockCode)
        Me.grpAssessment.Controls.Add(Me.lblDuration)
        Me.grpAssessment.Controls.Add(Me.numDuration)
        Me.grpAssessment.Controls.Add(Me.lblHarvestFinish)
        Me.grpAssessment.Controls.Add(Me.dtpFinish)
        Me.grpAssessment.Controls.Add(Me.lblHarvestStart)
        Me.grpAssessment.Controls.Add(Me.dtpStart)
        Me.grpAssessment.Controls.Add(Me.lblHarvestWeek)
        Me.grpAssessment.Controls.Add(Me.cboHarvestWeek)
        Me.grpAssessment.Location = New System.Drawing.Point(6, 218)
        Me.grpAssessment.Name = "grpAssessment"
        Me.grpAssessment.Size = New System.Drawing.Size(702, 234)
        Me.grpAssessment.TabIndex = 0
        Me.grpAssessment.TabStop = False
        Me.grpAssessment.Text = "Harvest assessment"
        '
        'cboGrowthStage
        '
        Me.cboGrowthStage.BorderStyle = RentaRio.FlatComboBox.BorderType.Simple
        Me.cboGrowthStage.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboGrowthStage.ColumnNum = 1
        Me.cboGrowthStage.ColumnWidth = "121"
        Me.cboGrowthStage.DisplayMember = "Text"
        Me.cboGrowthStage.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboGrowthStage.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboGrowthStage.DropDownForeColor = System.Drawing.Color.Black
        Me.cboGrowthStage.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.None
        Me.cboGrowthStage.DropDownWidth = 121
        Me.cboGrowthStage.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboGrowthStage.GridLineColor = System.Drawing.Color.LightGray
        Me.cboGrowthStage.GridLineHorizontal = False
        Me.cboGrowthStage.GridLineVertical = False
        Me.cboGrowthStage.LimitToList = False
        Me.cboGrowthStage.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboGrowthStage.Location = New System.Drawing.Point(462, 127)
        Me.cboGrowthStage.ManagingFastMouseMoving = True
        Me.cboGrowthStage.ManagingFastMouseMovingInterval = 30
        Me.cboGrowthStage.MaxDropDownItems = 20
        Me.cboGrowthStage.Name = "cboGrowthStage"
        Me.cboGrowthStage.Size = New System.Drawing.Size(93, 22)
        Me.cboGrowthStage.TabIndex = 22
        Me.cboGrowthStage.Tag = "GrowthStage"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(371, 130)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Growth Stage"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStockCodeUnit
        '
        Me.lblStockCodeUnit.AutoSize = True
        Me.lblStockCodeUnit.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblStockCodeUnit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStockCodeUnit.Location = New System.Drawing.Point(561, 76)
        Me.lblStockCodeUnit.Name = "lblStockCodeUnit"
        Me.lblStockCodeUnit.Size = New System.Drawing.Size(28, 13)
        Me.lblStockCodeUnit.TabIndex = 16
        Me.lblStockCodeUnit.Text = "unit"
        Me.lblStockCodeUnit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkLogNew
        '
        Me.chkLogNew.AutoSize = True
        Me.chkLogNew.Checked = True
        Me.chkLogNew.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLogNew.Location = New System.Drawing.Point(120, 157)
        Me.chkLogNew.Name = "chkLogNew"
        Me.chkLogNew.Size = New System.Drawing.Size(139, 17)
        Me.chkLogNew.TabIndex = 19
        Me.chkLogNew.Text = "Log as new assessment"
        Me.chkLogNew.UseVisualStyleBackColor = True
        '
        'cboYieldUnit
        '
        Me.cboYieldUnit.BorderStyle = RentaRio.FlatComboBox.BorderType.Simple
        Me.cboYieldUnit.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboYieldUnit.ColumnNum = 1
        Me.cboYieldUnit.ColumnWidth = "121"
        Me.cboYieldUnit.DisplayMember = "Text"
        Me.cboYieldUnit.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboYieldUnit.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboYieldUnit.DropDownForeColor = System.Drawing.Color.Black
        Me.cboYieldUnit.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.None
        Me.cboYieldUnit.DropDownWidth = 121
        Me.cboYieldUnit.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboYieldUnit.GridLineColor = System.Drawing.Color.LightGray
        Me.cboYieldUnit.GridLineHorizontal = False
        Me.cboYieldUnit.GridLineVertical = False
        Me.cboYieldUnit.LimitToList = True
        Me.cboYieldUnit.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboYieldUnit.Location = New System.Drawing.Point(564, 47)
        Me.cboYieldUnit.ManagingFastMouseMoving = True
        Me.cboYieldUnit.ManagingFastMouseMovingInterval = 30
        Me.cboYieldUnit.Name = "cboYieldUnit"
        Me.cboYieldUnit.Size = New System.Drawing.Size(75, 22)
        Me.cboYieldUnit.TabIndex = 13
        Me.cboYieldUnit.Tag = "UnitID"
        '
        'txtTotalYield
        '
        Me.txtTotalYield.Location = New System.Drawing.Point(462, 73)
        Me.txtTotalYield.Name = "txtTotalYield"
        Me.txtTotalYield.Size = New System.Drawing.Size(93, 21)
        Me.txtTotalYield.TabIndex = 15
        Me.txtTotalYield.Tag = ""
        '
        'lblTotalYield
        '
        Me.lblTotalYield.AutoSize = True
        Me.lblTotalYield.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblTotalYield.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTotalYield.Location = New System.Drawing.Point(390, 76)
        Me.lblTotalYield.Name = "lblTotalYield"
        Me.lblTotalYield.Size = New System.Drawing.Size(66, 13)
        Me.lblTotalYield.TabIndex = 14
        Me.lblTotalYield.Text = "Total yield"
        Me.lblTotalYield.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEstYield
        '
        Me.txtEstYield.Location = New System.Drawing.Point(462, 47)
        Me.txtEstYield.Name = "txtEstYield"
        Me.txtEstYield.Size = New System.Drawing.Size(93, 21)
        Me.txtEstYield.TabIndex = 12
        Me.txtEstYield.Tag = "YieldPerUnit"
        '
        'lblEstYield
        '
        Me.lblEstYield.AutoSize = True
        Me.lblEstYield.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblEstYield.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblEstYield.Location = New System.Drawing.Point(397, 50)
        Me.lblEstYield.Name = "lblEstYield"
        Me.lblEstYield.Size = New System.Drawing.Size(59, 13)
        Me.lblEstYield.TabIndex = 11
        Me.lblEstYield.Text = "Est. yield"
        Me.lblEstYield.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboQuality
        '
        Me.cboQuality.BorderStyle = RentaRio.FlatComboBox.BorderType.Simple
        Me.cboQuality.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboQuality.ColumnNum = 1
        Me.cboQuality.ColumnWidth = "121"
        Me.cboQuality.DisplayMember = "Text"
        Me.cboQuality.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboQuality.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboQuality.DropDownForeColor = System.Drawing.Color.Black
        Me.cboQuality.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.None
        Me.cboQuality.DropDownWidth = 121
        Me.cboQuality.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboQuality.GridLineColor = System.Drawing.Color.LightGray
        Me.cboQuality.GridLineHorizontal = False
        Me.cboQuality.GridLineVertical = False
        Me.cboQuality.LimitToList = True
        Me.cboQuality.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboQuality.Location = New System.Drawing.Point(462, 99)
        Me.cboQuality.ManagingFastMouseMoving = True
        Me.cboQuality.ManagingFastMouseMovingInterval = 30
        Me.cboQuality.Name = "cboQuality"
        Me.cboQuality.Size = New System.Drawing.Size(93, 22)
        Me.cboQuality.TabIndex = 18
        Me.cboQuality.Tag = "QAScore"
        '
        'lblQuality
        '
        Me.lblQuality.AutoSize = True
        Me.lblQuality.Location = New System.Drawing.Point(409, 102)
        Me.lblQuality.Name = "lblQuality"
        Me.lblQuality.Size = New System.Drawing.Size(47, 13)
        Me.lblQuality.TabIndex = 17
        Me.lblQuality.Text = "Quality"
        Me.lblQuality.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTargetCut
        '
        Me.lblTargetCut.AutoSize = True
        Me.lblTargetCut.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblTargetCut.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTargetCut.Location = New System.Drawing.Point(375, 24)
        Me.lblTargetCut.Name = "lblTargetCut"
        Me.lblTargetCut.Size = New System.Drawing.Size(81, 13)
        Me.lblTargetCut.TabIndex = 9
        Me.lblTargetCut.Text = "Target cut %"
        Me.lblTargetCut.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'numTargetCut
        '
        Me.numTargetCut.Location = New System.Drawing.Point(462, 22)
        Me.numTargetCut.Name = "numTargetCut"
        Me.numTargetCut.Size = New System.Drawing.Size(66, 21)
        Me.numTargetCut.TabIndex = 10
        Me.numTargetCut.Tag = "TargetCut"
        '
        'lblComments
        '
        Me.lblComments.AutoSize = True
        Me.lblComments.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblComments.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblComments.Location = New System.Drawing.Point(45, 180)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.Size = New System.Drawing.Size(69, 13)
        Me.lblComments.TabIndex = 1
        Me.lblComments.Text = "Comments"
        Me.lblComments.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtComments
        '
        Me.txtComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComments.Location = New System.Drawing.Point(120, 180)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComments.Size = New System.Drawing.Size(573, 48)
        Me.txtComments.TabIndex = 20
        Me.txtComments.Tag = "AssessmentComments"
        '
        'lblStockCode
        '
        Me.lblStockCode.AutoSize = True
        Me.lblStockCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblStockCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStockCode.Location = New System.Drawing.Point(44, 133)
        Me.lblStockCode.Name = "lblStockCode"
        Me.lblStockCode.Size = New System.Drawing.Size(70, 13)
        Me.lblStockCode.TabIndex = 7
        Me.lblStockCode.Text = "Stock code"
        Me.lblStockCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboStockCode
        '
        Me.cboStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.Simple
        Me.cboStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockCode.ColumnNum = 1
        Me.cboStockCode.ColumnWidth = "121"
        Me.cboStockCode.DisplayMember = "Text"
        Me.cboStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.None
        Me.cboStockCode.DropDownWidth = 350
        Me.cboStockCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockCode.GridLineHorizontal = False
        Me.cboStockCode.GridLineVertical = False
        Me.cboStockCode.LimitToList = True
        Me.cboStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboStockCode.Location = New System.Drawing.Point(120, 128)
        Me.cboStockCode.ManagingFastMouseMoving = True
        Me.cboStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboStockCode.Name = "cboStockCode"
        Me.cboStockCode.Size = New System.Drawing.Size(243, 22)
        Me.cboStockCode.TabIndex = 8
        Me.cboStockCode.Tag = "StockCodeID"
        '
        'lblDuration
        '
        Me.lblDuration.AutoSize = True
        Me.lblDuration.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblDuration.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDuration.Location = New System.Drawing.Point(12, 76)
        Me.lblDuration.Name = "lblDuration"
        Me.lblDuration.Size = New System.Drawing.Size(102, 13)
        Me.lblDuration.TabIndex = 5
        Me.lblDuration.Text = "Harvest duration"
        Me.lblDuration.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'numDuration
        '
        Me.numDuration.Location = New System.Drawing.Point(120, 74)
        Me.numDuration.Name = "numDuration"
        Me.numDuration.Size = New System.Drawing.Size(66, 21)
        Me.numDuration.TabIndex = 4
        '
        'lblHarvestFinish
        '
        Me.lblHarvestFinish.AutoSize = True
        Me.lblHarvestFinish.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblHarvestFinish.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblHarvestFinish.Location = New System.Drawing.Point(32, 105)
        Me.lblHarvestFinish.Name = "lblHarvestFinish"
        Me.lblHarvestFinish.Size = New System.Drawing.Size(82, 13)
        Me.lblHarvestFinish.TabIndex = 5
        Me.lblHarvestFinish.Text = "Est. end date"
        Me.lblHarvestFinish.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpFinish
        '
        Me.dtpFinish.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFinish.Location = New System.Drawing.Point(120, 101)
        Me.dtpFinish.Name = "dtpFinish"
        Me.dtpFinish.Size = New System.Drawing.Size(107, 21)
        Me.dtpFinish.TabIndex = 6
        Me.dtpFinish.Tag = "EndDate"
        '
        'lblHarvestStart
        '
        Me.lblHarvestStart.AutoSize = True
        Me.lblHarvestStart.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblHarvestStart.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblHarvestStart.Location = New System.Drawing.Point(10, 52)
        Me.lblHarvestStart.Name = "lblHarvestStart"
        Me.lblHarvestStart.Size = New System.Drawing.Size(104, 13)
        Me.lblHarvestStart.TabIndex = 2
        Me.lblHarvestStart.Text = "Est. harvest date"
        Me.lblHarvestStart.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpStart
        '
        Me.dtpStart.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpStart.Location = New System.Drawing.Point(120, 48)
        Me.dtpStart.Name = "dtpStart"
        Me.dtpStart.Size = New System.Drawing.Size(107, 21)
        Me.dtpStart.TabIndex = 3
        Me.dtpStart.Tag = "AssessmentDate"
        '
        'lblHarvestWeek
        '
        Me.lblHarvestWeek.AutoSize = True
        Me.lblHarvestWeek.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblHarvestWeek.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblHarvestWeek.Location = New System.Drawing.Point(29, 25)
        Me.lblHarvestWeek.Name = "lblHarvestWeek"
        Me.lblHarvestWeek.Size = New System.Drawing.Size(85, 13)
        Me.lblHarvestWeek.TabIndex = 0
        Me.lblHarvestWeek.Text = "Harvest week"
        Me.lblHarvestWeek.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboHarvestWeek
        '
        Me.cboHarvestWeek.BorderStyle = RentaRio.FlatComboBox.BorderType.Simple
        Me.cboHarvestWeek.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboHarvestWeek.ColumnNum = 1
        Me.cboHarvestWeek.ColumnWidth = "121"
        Me.cboHarvestWeek.DisplayMember = "Text"
        Me.cboHarvestWeek.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboHarvestWeek.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboHarvestWeek.DropDownForeColor = System.Drawing.Color.Black
        Me.cboHarvestWeek.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.None
        Me.cboHarvestWeek.DropDownWidth = 66
        Me.cboHarvestWeek.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboHarvestWeek.GridLineColor = System.Drawing.Color.LightGray
        Me.cboHarvestWeek.GridLineHorizontal = False
        Me.cboHarvestWeek.GridLineVertical = False
        Me.cboHarvestWeek.LimitToList = True
        Me.cboHarvestWeek.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboHarvestWeek.Location = New System.Drawing.Point(120, 20)
        Me.cboHarvestWeek.ManagingFastMouseMoving = True
        Me.cboHarvestWeek.ManagingFastMouseMovingInterval = 30
        Me.cboHarvestWeek.Name = "cboHarvestWeek"
        Me.cboHarvestWeek.Size = New System.Drawing.Size(66, 22)
        Me.cboHarvestWeek.TabIndex = 1
        Me.cboHarvestWeek.Tag = ""
        '
        'toolStripConsignment
        '
        Me.toolStripConsignment.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.toolStripConsignment.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolStripConsignment.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbtnNew, Me.tbtnSave, Me.tbtnDelete, Me.toolStripSeparator, Me.tbtnClose})
        Me.toolStripConsignment.Location = New System.Drawing.Point(0, 0)
        Me.toolStripConsignment.Name = "toolStripConsignment"
        Me.toolStripConsignment.Size = New System.Drawing.Size(708, 25)
        Me.toolStripConsignment.TabIndex = 0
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
        'tbtnDelete
        '
        Me.tbtnDelete.ForeColor = System.Drawing.Color.Brown
        Me.tbtnDelete.Image = CType(resources.GetObject("tbtnDelete.Image"), System.Drawing.Image)
        Me.tbtnDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnDelete.Name = "tbtnDelete"
        Me.tbtnDelete.Size = New System.Drawing.Size(69, 22)
        Me.tbtnDelete.Text = "&Delete"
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
        Me.tbtnClose.Size = New System.Drawing.Size(46, 22)
        Me.tbtnClose.Text = "Close"
        '
        'frmHarvestAssessment
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(708, 585)
        Me.Controls.Add(Me.grpField)
        Me.Controls.Add(Me.toolStripConsignment)
        Me.Controls.Add(Me.grpAssessment)
        Me.Controls.Add(Me.flexPrevious)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHarvestAssessment"
        Me.ShowInTaskbar = False
        Me.Text = "Harvest Assessment"
        Me.grpField.ResumeLayout(False)
        Me.grpField.PerformLayout()
        CType(Me.flexPrevious, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAssessment.ResumeLayout(False)
        Me.grpAssessment.PerformLayout()
        CType(Me.numTargetCut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numDuration, System.ComponentModel.ISupportInitialize).EndInit()
        Me.toolStripConsignment.ResumeLayout(False)
        Me.toolStripConsignment.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpField As System.Windows.Forms.GroupBox
    Friend WithEvents lblCrop As System.Windows.Forms.Label
    Friend WithEvents cboCrop As RentaRio.FlatComboBox
    Friend WithEvents lblField As System.Windows.Forms.Label
    Friend WithEvents cboField As RentaRio.FlatComboBox
    Friend WithEvents lblSupplier As System.Windows.Forms.Label
    Friend WithEvents cboSupplier As RentaRio.FlatComboBox
    Friend WithEvents flexPrevious As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpAssessment As System.Windows.Forms.GroupBox
    Friend WithEvents toolStripConsignment As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblHarvestWeek As System.Windows.Forms.Label
    Friend WithEvents cboHarvestWeek As RentaRio.FlatComboBox
    Friend WithEvents lblHarvestFinish As System.Windows.Forms.Label
    Friend WithEvents dtpFinish As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblHarvestStart As System.Windows.Forms.Label
    Friend WithEvents dtpStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblStockCode As System.Windows.Forms.Label
    Friend WithEvents cboStockCode As RentaRio.FlatComboBox
    Friend WithEvents lblDuration As System.Windows.Forms.Label
    Friend WithEvents numDuration As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblTargetCut As System.Windows.Forms.Label
    Friend WithEvents numTargetCut As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblComments As System.Windows.Forms.Label
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents cboQuality As RentaRio.FlatComboBox
    Friend WithEvents lblQuality As System.Windows.Forms.Label
    Friend WithEvents txtTotalYield As System.Windows.Forms.TextBox
    Friend WithEvents lblTotalYield As System.Windows.Forms.Label
    Friend WithEvents txtEstYield As System.Windows.Forms.TextBox
    Friend WithEvents lblEstYield As System.Windows.Forms.Label
    Friend WithEvents cboYieldUnit As RentaRio.FlatComboBox
    Friend WithEvents chkLogNew As System.Windows.Forms.CheckBox
    Friend WithEvents lblStockCodeUnit As System.Windows.Forms.Label
    Friend WithEvents lblSafeHarvest As System.Windows.Forms.Label
    Friend WithEvents lblEHD As System.Windows.Forms.Label
    Friend WithEvents lblPlantDensity As System.Windows.Forms.Label
    Friend WithEvents lblSeedRate As System.Windows.Forms.Label
    Friend WithEvents cboGrowthStage As RentaRio.FlatComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rdoCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents rdoPrevious As System.Windows.Forms.RadioButton
    Friend WithEvents lblPropEHD As System.Windows.Forms.Label
    Friend WithEvents lbllProposedSafeharvest As System.Windows.Forms.Label
End Class

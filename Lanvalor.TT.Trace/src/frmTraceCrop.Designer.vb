<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTraceCrop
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTraceCrop))
        Me.grpField = New System.Windows.Forms.GroupBox
        Me.lblField = New System.Windows.Forms.Label
        Me.cboField = New RentaRio.FlatComboBox
        Me.lblSupplier = New System.Windows.Forms.Label
        Me.cboSupplier = New RentaRio.FlatComboBox
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnClose = New RentaRio.FlatButton
        Me.tbcTrace = New System.Windows.Forms.TabControl
        Me.tpgCrops = New System.Windows.Forms.TabPage
        Me.btnClearAll = New RentaRio.FlatButton
        Me.btnSelectAll = New RentaRio.FlatButton
        Me.btnTrace = New RentaRio.FlatButton
        Me.flexSelect = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgApplications = New System.Windows.Forms.TabPage
        Me.flexApplications = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgAllocation = New System.Windows.Forms.TabPage
        Me.flexHarvestAllocation = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgIntake = New System.Windows.Forms.TabPage
        Me.flexIntake = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgArrivalQA = New System.Windows.Forms.TabPage
        Me.flexArrivalQA = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgQAActions = New System.Windows.Forms.TabPage
        Me.flexQAActions = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgProductionIn = New System.Windows.Forms.TabPage
        Me.flexProductionIn = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgProductionOut = New System.Windows.Forms.TabPage
        Me.flexProductionOut = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgDispatch = New System.Windows.Forms.TabPage
        Me.flexDispatch = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.txtStockCodes = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.grpField.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        Me.tbcTrace.SuspendLayout()
        Me.tpgCrops.SuspendLayout()
        CType(Me.flexSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgApplications.SuspendLayout()
        CType(Me.flexApplications, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgAllocation.SuspendLayout()
        CType(Me.flexHarvestAllocation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgIntake.SuspendLayout()
        CType(Me.flexIntake, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgArrivalQA.SuspendLayout()
        CType(Me.flexArrivalQA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgQAActions.SuspendLayout()
        CType(Me.flexQAActions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgProductionIn.SuspendLayout()
        CType(Me.flexProductionIn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgProductionOut.SuspendLayout()
        CType(Me.flexProductionOut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgDispatch.SuspendLayout()
        CType(Me.flexDispatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpField
        '
        Me.grpField.Controls.Add(Me.lblField)
        Me.grpField.Controls.Add(Me.cboField)
        Me.grpField.Controls.Add(Me.lblSupplier)
        Me.grpField.Controls.Add(Me.cboSupplier)
        Me.grpField.Location = New System.Drawing.Point(2, 2)
        Me.grpField.Name = "grpField"
        Me.grpField.Size = New System.Drawing.Size(324, 79)
        Me.grpField.TabIndex = 6
        Me.grpField.TabStop = False
        Me.grpField.Text = "Select Field"
        '
        'lblField
        '
        Me.lblField.AutoSize = True
        Me.lblField.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblField.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblField.Location = New System.Drawing.Point(33, 53)
        Me.lblField.Name = "lblField"
        Me.lblField.Size = New System.Drawing.Size(33, 13)
        Me.lblField.TabIndex = 18
        Me.lblField.Text = "Field"
        Me.lblField.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboField
        '
        Me.cboField.BorderStyle = RentaRio.FlatComboBox.BorderType.[single]
        Me.cboField.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboField.ColumnNum = CType(1, Long)
        Me.cboField.ColumnWidth = "121"
        Me.cboField.DisplayMember = "Text"
        Me.cboField.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboField.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboField.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboField.DropDownForeColor = System.Drawing.Color.Black
        Me.cboField.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboField.DropDownWidth = 141
        Me.cboField.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboField.GridLineColor = System.Drawing.Color.LightGray
        Me.cboField.GridLineHorizontal = False
        Me.cboField.GridLineVertical = False
        Me.cboField.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboField.HighlightBorderOnMouseEvents = True
        Me.cboField.LimitToList = True
        Me.cboField.LoadingType = RentaRio.FlatComboBox.ComboDataSource.NotSet
        Me.cboField.Location = New System.Drawing.Point(72, 48)
        Me.cboField.ManagingFastMouseMoving = True
        Me.cboField.ManagingFastMouseMovingInterval = 30
        Me.cboField.Name = "cboField"
        Me.cboField.NormalBorderColor = System.Drawing.Color.Black
        Me.cboField.Size = New System.Drawing.Size(243, 22)
        Me.cboField.TabIndex = 17
        Me.cboField.Tag = ""
        '
        'lblSupplier
        '
        Me.lblSupplier.AutoSize = True
        Me.lblSupplier.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblSupplier.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSupplier.Location = New System.Drawing.Point(12, 25)
        Me.lblSupplier.Name = "lblSupplier"
        Me.lblSupplier.Size = New System.Drawing.Size(54, 13)
        Me.lblSupplier.TabIndex = 14
        Me.lblSupplier.Text = "Supplier"
        Me.lblSupplier.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboSupplier
        '
        Me.cboSupplier.BorderStyle = RentaRio.FlatComboBox.BorderType.[single]
        Me.cboSupplier.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSupplier.ColumnNum = CType(1, Long)
        Me.cboSupplier.ColumnWidth = "121"
        Me.cboSupplier.DisplayMember = "Text"
        Me.cboSupplier.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSupplier.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboSupplier.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSupplier.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSupplier.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboSupplier.DropDownWidth = 141
        Me.cboSupplier.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboSupplier.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSupplier.GridLineHorizontal = False
        Me.cboSupplier.GridLineVertical = False
        Me.cboSupplier.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboSupplier.HighlightBorderOnMouseEvents = True
        Me.cboSupplier.LimitToList = True
        Me.cboSupplier.LoadingType = RentaRio.FlatComboBox.ComboDataSource.NotSet
        Me.cboSupplier.Location = New System.Drawing.Point(72, 20)
        Me.cboSupplier.ManagingFastMouseMoving = True
        Me.cboSupplier.ManagingFastMouseMovingInterval = 30
        Me.cboSupplier.Name = "cboSupplier"
        Me.cboSupplier.NormalBorderColor = System.Drawing.Color.Black
        Me.cboSupplier.Size = New System.Drawing.Size(243, 22)
        Me.cboSupplier.TabIndex = 13
        Me.cboSupplier.Tag = ""
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(572, 2)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(103, 55)
        Me.grpButtons.TabIndex = 8
        Me.grpButtons.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(6, 11)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(91, 37)
        Me.btnClose.TabIndex = 1
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbcTrace
        '
        Me.tbcTrace.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcTrace.Controls.Add(Me.tpgCrops)
        Me.tbcTrace.Controls.Add(Me.tpgApplications)
        Me.tbcTrace.Controls.Add(Me.tpgAllocation)
        Me.tbcTrace.Controls.Add(Me.tpgIntake)
        Me.tbcTrace.Controls.Add(Me.tpgArrivalQA)
        Me.tbcTrace.Controls.Add(Me.tpgQAActions)
        Me.tbcTrace.Controls.Add(Me.tpgProductionIn)
        Me.tbcTrace.Controls.Add(Me.tpgProductionOut)
        Me.tbcTrace.Controls.Add(Me.tpgDispatch)
        Me.tbcTrace.Location = New System.Drawing.Point(2, 87)
        Me.tbcTrace.Name = "tbcTrace"
        Me.tbcTrace.SelectedIndex = 0
        Me.tbcTrace.Size = New System.Drawing.Size(673, 302)
        Me.tbcTrace.TabIndex = 9
        '
        'tpgCrops
        '
        Me.tpgCrops.BackColor = System.Drawing.Color.Transparent
        Me.tpgCrops.Controls.Add(Me.btnClearAll)
        Me.tpgCrops.Controls.Add(Me.btnSelectAll)
        Me.tpgCrops.Controls.Add(Me.btnTrace)
        Me.tpgCrops.Controls.Add(Me.flexSelect)
        Me.tpgCrops.Location = New System.Drawing.Point(4, 22)
        Me.tpgCrops.Name = "tpgCrops"
        Me.tpgCrops.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgCrops.Size = New System.Drawing.Size(665, 276)
        Me.tpgCrops.TabIndex = 0
        Me.tpgCrops.Text = "Select crops"
        Me.tpgCrops.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearAll.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClearAll.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClearAll.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClearAll.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnClearAll.Location = New System.Drawing.Point(571, 219)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(91, 22)
        Me.btnClearAll.TabIndex = 4
        Me.btnClearAll.TabStop = False
        Me.btnClearAll.Text = "Clear all"
        Me.btnClearAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.BorderColor = System.Drawing.SystemColors.Control
        Me.btnSelectAll.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnSelectAll.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnSelectAll.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnSelectAll.Location = New System.Drawing.Point(571, 247)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(91, 22)
        Me.btnSelectAll.TabIndex = 3
        Me.btnSelectAll.TabStop = False
        Me.btnSelectAll.Text = "Select all"
        Me.btnSelectAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnTrace
        '
        Me.btnTrace.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTrace.BorderColor = System.Drawing.SystemColors.Control
        Me.btnTrace.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnTrace.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnTrace.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnTrace.Location = New System.Drawing.Point(571, 6)
        Me.btnTrace.Name = "btnTrace"
        Me.btnTrace.Size = New System.Drawing.Size(91, 37)
        Me.btnTrace.TabIndex = 2
        Me.btnTrace.TabStop = False
        Me.btnTrace.Text = "Trace"
        Me.btnTrace.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flexSelect
        '
        Me.flexSelect.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexSelect.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexSelect.Location = New System.Drawing.Point(0, 0)
        Me.flexSelect.Name = "flexSelect"
        Me.flexSelect.Rows.Count = 0
        Me.flexSelect.Rows.DefaultSize = 20
        Me.flexSelect.Rows.Fixed = 0
        Me.flexSelect.Size = New System.Drawing.Size(565, 276)
        Me.flexSelect.StyleInfo = resources.GetString("flexSelect.StyleInfo")
        Me.flexSelect.TabIndex = 0
        '
        'tpgApplications
        '
        Me.tpgApplications.Controls.Add(Me.flexApplications)
        Me.tpgApplications.Location = New System.Drawing.Point(4, 22)
        Me.tpgApplications.Name = "tpgApplications"
        Me.tpgApplications.Size = New System.Drawing.Size(665, 276)
        Me.tpgApplications.TabIndex = 5
        Me.tpgApplications.Text = "Field History"
        Me.tpgApplications.UseVisualStyleBackColor = True
        '
        'flexApplications
        '
        Me.flexApplications.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexApplications.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexApplications.Location = New System.Drawing.Point(1, 2)
        Me.flexApplications.Name = "flexApplications"
        Me.flexApplications.Rows.Count = 0
        Me.flexApplications.Rows.DefaultSize = 20
        Me.flexApplications.Rows.Fixed = 0
        Me.flexApplications.Size = New System.Drawing.Size(663, 273)
        Me.flexApplications.StyleInfo = resources.GetString("flexApplications.StyleInfo")
        Me.flexApplications.TabIndex = 3
        '
        'tpgAllocation
        '
        Me.tpgAllocation.Controls.Add(Me.flexHarvestAllocation)
        Me.tpgAllocation.Location = New System.Drawing.Point(4, 22)
        Me.tpgAllocation.Name = "tpgAllocation"
        Me.tpgAllocation.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgAllocation.Size = New System.Drawing.Size(665, 276)
        Me.tpgAllocation.TabIndex = 1
        Me.tpgAllocation.Text = "Harvest allocation"
        Me.tpgAllocation.UseVisualStyleBackColor = True
        '
        'flexHarvestAllocation
        '
        Me.flexHarvestAllocation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexHarvestAllocation.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexHarvestAllocation.Location = New System.Drawing.Point(1, 2)
        Me.flexHarvestAllocation.Name = "flexHarvestAllocation"
        Me.flexHarvestAllocation.Rows.Count = 0
        Me.flexHarvestAllocation.Rows.DefaultSize = 20
        Me.flexHarvestAllocation.Rows.Fixed = 0
        Me.flexHarvestAllocation.Size = New System.Drawing.Size(663, 273)
        Me.flexHarvestAllocation.StyleInfo = resources.GetString("flexHarvestAllocation.StyleInfo")
        Me.flexHarvestAllocation.TabIndex = 2
        '
        'tpgIntake
        '
        Me.tpgIntake.Controls.Add(Me.flexIntake)
        Me.tpgIntake.Location = New System.Drawing.Point(4, 22)
        Me.tpgIntake.Name = "tpgIntake"
        Me.tpgIntake.Size = New System.Drawing.Size(665, 276)
        Me.tpgIntake.TabIndex = 2
        Me.tpgIntake.Text = "Goods Intake"
        Me.tpgIntake.UseVisualStyleBackColor = True
        '
        'flexIntake
        '
        Me.flexIntake.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexIntake.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexIntake.Location = New System.Drawing.Point(1, 2)
        Me.flexIntake.Name = "flexIntake"
        Me.flexIntake.Rows.Count = 0
        Me.flexIntake.Rows.DefaultSize = 20
        Me.flexIntake.Rows.Fixed = 0
        Me.flexIntake.Size = New System.Drawing.Size(663, 273)
        Me.flexIntake.StyleInfo = resources.GetString("flexIntake.StyleInfo")
        Me.flexIntake.TabIndex = 2
        '
        'tpgArrivalQA
        '
        Me.tpgArrivalQA.Controls.Add(Me.flexArrivalQA)
        Me.tpgArrivalQA.Location = New System.Drawing.Point(4, 22)
        Me.tpgArrivalQA.Name = "tpgArrivalQA"
        Me.tpgArrivalQA.Size = New System.Drawing.Size(665, 276)
        Me.tpgArrivalQA.TabIndex = 3
        Me.tpgArrivalQA.Text = "Arrival QA"
        Me.tpgArrivalQA.UseVisualStyleBackColor = True
        '
        'flexArrivalQA
        '
        Me.flexArrivalQA.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexArrivalQA.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexArrivalQA.Location = New System.Drawing.Point(1, 2)
        Me.flexArrivalQA.Name = "flexArrivalQA"
        Me.flexArrivalQA.Rows.Count = 0
        Me.flexArrivalQA.Rows.DefaultSize = 20
        Me.flexArrivalQA.Rows.Fixed = 0
        Me.flexArrivalQA.Size = New System.Drawing.Size(663, 273)
        Me.flexArrivalQA.StyleInfo = resources.GetString("flexArrivalQA.StyleInfo")
        Me.flexArrivalQA.TabIndex = 3
        '
        'tpgQAActions
        '
        Me.tpgQAActions.Controls.Add(Me.flexQAActions)
        Me.tpgQAActions.Location = New System.Drawing.Point(4, 22)
        Me.tpgQAActions.Name = "tpgQAActions"
        Me.tpgQAActions.Size = New System.Drawing.Size(665, 276)
        Me.tpgQAActions.TabIndex = 6
        Me.tpgQAActions.Text = "QA Actions"
        Me.tpgQAActions.UseVisualStyleBackColor = True
        '
        'flexQAActions
        '
        Me.flexQAActions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexQAActions.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexQAActions.Location = New System.Drawing.Point(1, 2)
        Me.flexQAActions.Name = "flexQAActions"
        Me.flexQAActions.Rows.Count = 0
        Me.flexQAActions.Rows.DefaultSize = 20
        Me.flexQAActions.Rows.Fixed = 0
        Me.flexQAActions.Size = New System.Drawing.Size(663, 273)
        Me.flexQAActions.StyleInfo = resources.GetString("flexQAActions.StyleInfo")
        Me.flexQAActions.TabIndex = 4
        '
        'tpgProductionIn
        '
        Me.tpgProductionIn.Controls.Add(Me.flexProductionIn)
        Me.tpgProductionIn.Location = New System.Drawing.Point(4, 22)
        Me.tpgProductionIn.Name = "tpgProductionIn"
        Me.tpgProductionIn.Size = New System.Drawing.Size(665, 276)
        Me.tpgProductionIn.TabIndex = 7
        Me.tpgProductionIn.Text = "Production input"
        Me.tpgProductionIn.UseVisualStyleBackColor = True
        '
        'flexProductionIn
        '
        Me.flexProductionIn.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexProductionIn.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexProductionIn.Location = New System.Drawing.Point(1, 2)
        Me.flexProductionIn.Name = "flexProductionIn"
        Me.flexProductionIn.Rows.Count = 0
        Me.flexProductionIn.Rows.DefaultSize = 20
        Me.flexProductionIn.Rows.Fixed = 0
        Me.flexProductionIn.Size = New System.Drawing.Size(663, 273)
        Me.flexProductionIn.StyleInfo = resources.GetString("flexProductionIn.StyleInfo")
        Me.flexProductionIn.TabIndex = 4
        '
        'tpgProductionOut
        '
        Me.tpgProductionOut.Controls.Add(Me.flexProductionOut)
        Me.tpgProductionOut.Location = New System.Drawing.Point(4, 22)
        Me.tpgProductionOut.Name = "tpgProductionOut"
        Me.tpgProductionOut.Size = New System.Drawing.Size(665, 276)
        Me.tpgProductionOut.TabIndex = 8
        Me.tpgProductionOut.Text = "Production output"
        Me.tpgProductionOut.UseVisualStyleBackColor = True
        '
        'flexProductionOut
        '
        Me.flexProductionOut.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexProductionOut.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexProductionOut.Location = New System.Drawing.Point(1, 2)
        Me.flexProductionOut.Name = "flexProductionOut"
        Me.flexProductionOut.Rows.Count = 0
        Me.flexProductionOut.Rows.DefaultSize = 20
        Me.flexProductionOut.Rows.Fixed = 0
        Me.flexProductionOut.Size = New System.Drawing.Size(663, 273)
        Me.flexProductionOut.StyleInfo = resources.GetString("flexProductionOut.StyleInfo")
        Me.flexProductionOut.TabIndex = 4
        '
        'tpgDispatch
        '
        Me.tpgDispatch.Controls.Add(Me.flexDispatch)
        Me.tpgDispatch.Location = New System.Drawing.Point(4, 22)
        Me.tpgDispatch.Name = "tpgDispatch"
        Me.tpgDispatch.Size = New System.Drawing.Size(665, 276)
        Me.tpgDispatch.TabIndex = 4
        Me.tpgDispatch.Text = "Dispatch"
        Me.tpgDispatch.UseVisualStyleBackColor = True
        '
        'flexDispatch
        '
        Me.flexDispatch.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexDispatch.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexDispatch.Location = New System.Drawing.Point(1, 2)
        Me.flexDispatch.Name = "flexDispatch"
        Me.flexDispatch.Rows.Count = 0
        Me.flexDispatch.Rows.DefaultSize = 20
        Me.flexDispatch.Rows.Fixed = 0
        Me.flexDispatch.Size = New System.Drawing.Size(663, 273)
        Me.flexDispatch.StyleInfo = resources.GetString("flexDispatch.StyleInfo")
        Me.flexDispatch.TabIndex = 4
        '
        'txtStockCodes
        '
        Me.txtStockCodes.Location = New System.Drawing.Point(332, 18)
        Me.txtStockCodes.Multiline = True
        Me.txtStockCodes.Name = "txtStockCodes"
        Me.txtStockCodes.ReadOnly = True
        Me.txtStockCodes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtStockCodes.Size = New System.Drawing.Size(201, 63)
        Me.txtStockCodes.TabIndex = 16
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(329, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Selected Items:"
        '
        'frmTraceCrop
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(677, 390)
        Me.Controls.Add(Me.txtStockCodes)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbcTrace)
        Me.Controls.Add(Me.grpButtons)
        Me.Controls.Add(Me.grpField)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmTraceCrop"
        Me.ShowInTaskbar = False
        Me.Text = "Trace Crop"
        Me.grpField.ResumeLayout(False)
        Me.grpField.PerformLayout()
        Me.grpButtons.ResumeLayout(False)
        Me.tbcTrace.ResumeLayout(False)
        Me.tpgCrops.ResumeLayout(False)
        CType(Me.flexSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgApplications.ResumeLayout(False)
        CType(Me.flexApplications, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgAllocation.ResumeLayout(False)
        CType(Me.flexHarvestAllocation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgIntake.ResumeLayout(False)
        CType(Me.flexIntake, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgArrivalQA.ResumeLayout(False)
        CType(Me.flexArrivalQA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgQAActions.ResumeLayout(False)
        CType(Me.flexQAActions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgProductionIn.ResumeLayout(False)
        CType(Me.flexProductionIn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgProductionOut.ResumeLayout(False)
        CType(Me.flexProductionOut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgDispatch.ResumeLayout(False)
        CType(Me.flexDispatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpField As System.Windows.Forms.GroupBox
    Friend WithEvents lblField As System.Windows.Forms.Label
    Friend WithEvents cboField As RentaRio.FlatComboBox
    Friend WithEvents lblSupplier As System.Windows.Forms.Label
    Friend WithEvents cboSupplier As RentaRio.FlatComboBox
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents tbcTrace As System.Windows.Forms.TabControl
    Friend WithEvents tpgCrops As System.Windows.Forms.TabPage
    Friend WithEvents tpgAllocation As System.Windows.Forms.TabPage
    Friend WithEvents btnTrace As RentaRio.FlatButton
    Friend WithEvents flexSelect As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnSelectAll As RentaRio.FlatButton
    Friend WithEvents btnClearAll As RentaRio.FlatButton
    Friend WithEvents tpgIntake As System.Windows.Forms.TabPage
    Friend WithEvents flexIntake As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgArrivalQA As System.Windows.Forms.TabPage
    Friend WithEvents flexArrivalQA As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgDispatch As System.Windows.Forms.TabPage
    Friend WithEvents flexHarvestAllocation As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents flexDispatch As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgApplications As System.Windows.Forms.TabPage
    Friend WithEvents flexApplications As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgQAActions As System.Windows.Forms.TabPage
    Friend WithEvents flexQAActions As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgProductionIn As System.Windows.Forms.TabPage
    Friend WithEvents flexProductionIn As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgProductionOut As System.Windows.Forms.TabPage
    Friend WithEvents flexProductionOut As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents txtStockCodes As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class

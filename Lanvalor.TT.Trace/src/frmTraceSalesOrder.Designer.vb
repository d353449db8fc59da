<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTraceSalesOrder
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTraceSalesOrder))
        Me.grpButtons = New System.Windows.Forms.GroupBox()
        Me.btnExportTrace = New RentaRio.FlatButton()
        Me.btnReport = New RentaRio.FlatButton()
        Me.btnClose = New RentaRio.FlatButton()
        Me.grpOrder = New System.Windows.Forms.GroupBox()
        Me.lblOrder = New System.Windows.Forms.Label()
        Me.cboOrder = New RentaRio.FlatComboBox()
        Me.lblCustomer = New System.Windows.Forms.Label()
        Me.cboCustomer = New RentaRio.FlatComboBox()
        Me.tpgAllocation = New System.Windows.Forms.TabPage()
        Me.flexHarvestAllocation = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpgIntake = New System.Windows.Forms.TabPage()
        Me.flexIntake = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpgArrivalQA = New System.Windows.Forms.TabPage()
        Me.flexArrivalQA = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpgQA = New System.Windows.Forms.TabPage()
        Me.flexQAActions = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpgProductionIn = New System.Windows.Forms.TabPage()
        Me.flexProductionIn = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpgProductionOut = New System.Windows.Forms.TabPage()
        Me.flexProductionOut = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpgDispatch = New System.Windows.Forms.TabPage()
        Me.flexDispatch = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpgSalesItems = New System.Windows.Forms.TabPage()
        Me.btnClearAll = New RentaRio.FlatButton()
        Me.btnSelectAll = New RentaRio.FlatButton()
        Me.btnTrace = New RentaRio.FlatButton()
        Me.flexSelect = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tbcTrace = New System.Windows.Forms.TabControl()
        Me.tpgAdjustments = New System.Windows.Forms.TabPage()
        Me.flexAdjustments = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpgFieldDetails = New System.Windows.Forms.TabPage()
        Me.btnTraceCrops = New RentaRio.FlatButton()
        Me.flexFieldDetails = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpgFieldHistory = New System.Windows.Forms.TabPage()
        Me.flexFieldHistory = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblStockCodes = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtStockCodes = New System.Windows.Forms.TextBox()
        Me.grpButtons.SuspendLayout()
        Me.grpOrder.SuspendLayout()
        Me.tpgAllocation.SuspendLayout()
        CType(Me.flexHarvestAllocation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgIntake.SuspendLayout()
        CType(Me.flexIntake, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgArrivalQA.SuspendLayout()
        CType(Me.flexArrivalQA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgQA.SuspendLayout()
        CType(Me.flexQAActions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgProductionIn.SuspendLayout()
        CType(Me.flexProductionIn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgProductionOut.SuspendLayout()
        CType(Me.flexProductionOut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgDispatch.SuspendLayout()
        CType(Me.flexDispatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgSalesItems.SuspendLayout()
        CType(Me.flexSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbcTrace.SuspendLayout()
        Me.tpgAdjustments.SuspendLayout()
        CType(Me.flexAdjustments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgFieldDetails.SuspendLayout()
        CType(Me.flexFieldDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgFieldHistory.SuspendLayout()
        CType(Me.flexFieldHistory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnExportTrace)
        Me.grpButtons.Controls.Add(Me.btnReport)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(565, 0)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(300, 55)
        Me.grpButtons.TabIndex = 10
        Me.grpButtons.TabStop = False
        '
        'btnExportTrace
        '
        Me.btnExportTrace.BorderColor = System.Drawing.SystemColors.Control
        Me.btnExportTrace.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnExportTrace.Enabled = False
        Me.btnExportTrace.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportTrace.ForeColor = System.Drawing.Color.Green
        Me.btnExportTrace.Location = New System.Drawing.Point(6, 12)
        Me.btnExportTrace.Name = "btnExportTrace"
        Me.btnExportTrace.Size = New System.Drawing.Size(87, 37)
        Me.btnExportTrace.TabIndex = 6
        Me.btnExportTrace.TabStop = False
        Me.btnExportTrace.Text = "Export to Excel"
        '
        'btnReport
        '
        Me.btnReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReport.BorderColor = System.Drawing.SystemColors.Control
        Me.btnReport.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnReport.Enabled = False
        Me.btnReport.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnReport.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnReport.Location = New System.Drawing.Point(99, 12)
        Me.btnReport.Name = "btnReport"
        Me.btnReport.Size = New System.Drawing.Size(91, 37)
        Me.btnReport.TabIndex = 3
        Me.btnReport.TabStop = False
        Me.btnReport.Text = "Trace Report"
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(199, 12)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(91, 37)
        Me.btnClose.TabIndex = 1
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        '
        'grpOrder
        '
        Me.grpOrder.Controls.Add(Me.lblOrder)
        Me.grpOrder.Controls.Add(Me.cboOrder)
        Me.grpOrder.Controls.Add(Me.lblCustomer)
        Me.grpOrder.Controls.Add(Me.cboCustomer)
        Me.grpOrder.Location = New System.Drawing.Point(1, 0)
        Me.grpOrder.Name = "grpOrder"
        Me.grpOrder.Size = New System.Drawing.Size(342, 82)
        Me.grpOrder.TabIndex = 9
        Me.grpOrder.TabStop = False
        Me.grpOrder.Text = "Select Order"
        '
        'lblOrder
        '
        Me.lblOrder.AutoSize = True
        Me.lblOrder.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblOrder.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOrder.Location = New System.Drawing.Point(9, 54)
        Me.lblOrder.Name = "lblOrder"
        Me.lblOrder.Size = New System.Drawing.Size(75, 13)
        Me.lblOrder.TabIndex = 18
        Me.lblOrder.Text = "Sales Order"
        Me.lblOrder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboOrder
        '
        Me.cboOrder.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboOrder.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboOrder.ColumnNum = CType(1, Long)
        Me.cboOrder.ColumnWidth = "121"
        Me.cboOrder.DisplayMember = "Text"
        Me.cboOrder.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboOrder.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboOrder.DropDownForeColor = System.Drawing.Color.Black
        Me.cboOrder.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboOrder.DropDownWidth = 141
        Me.cboOrder.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboOrder.GridLineColor = System.Drawing.Color.LightGray
        Me.cboOrder.GridLineHorizontal = False
        Me.cboOrder.GridLineVertical = False
        Me.cboOrder.LimitToList = True
        Me.cboOrder.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboOrder.Location = New System.Drawing.Point(90, 49)
        Me.cboOrder.ManagingFastMouseMoving = True
        Me.cboOrder.ManagingFastMouseMovingInterval = 30
        Me.cboOrder.Name = "cboOrder"
        Me.cboOrder.Size = New System.Drawing.Size(243, 22)
        Me.cboOrder.TabIndex = 17
        Me.cboOrder.Tag = ""
        '
        'lblCustomer
        '
        Me.lblCustomer.AutoSize = True
        Me.lblCustomer.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblCustomer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCustomer.Location = New System.Drawing.Point(21, 26)
        Me.lblCustomer.Name = "lblCustomer"
        Me.lblCustomer.Size = New System.Drawing.Size(63, 13)
        Me.lblCustomer.TabIndex = 14
        Me.lblCustomer.Text = "Customer"
        Me.lblCustomer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboCustomer
        '
        Me.cboCustomer.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboCustomer.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboCustomer.ColumnNum = CType(1, Long)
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
        Me.cboCustomer.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboCustomer.Location = New System.Drawing.Point(90, 21)
        Me.cboCustomer.ManagingFastMouseMoving = True
        Me.cboCustomer.ManagingFastMouseMovingInterval = 30
        Me.cboCustomer.Name = "cboCustomer"
        Me.cboCustomer.Size = New System.Drawing.Size(243, 22)
        Me.cboCustomer.TabIndex = 13
        Me.cboCustomer.Tag = ""
        '
        'tpgAllocation
        '
        Me.tpgAllocation.Controls.Add(Me.flexHarvestAllocation)
        Me.tpgAllocation.Location = New System.Drawing.Point(4, 22)
        Me.tpgAllocation.Name = "tpgAllocation"
        Me.tpgAllocation.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgAllocation.Size = New System.Drawing.Size(857, 307)
        Me.tpgAllocation.TabIndex = 1
        Me.tpgAllocation.Text = "Harvest Allocation"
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
        Me.flexHarvestAllocation.Size = New System.Drawing.Size(824, 280)
        Me.flexHarvestAllocation.StyleInfo = resources.GetString("flexHarvestAllocation.StyleInfo")
        Me.flexHarvestAllocation.TabIndex = 2
        '
        'tpgIntake
        '
        Me.tpgIntake.Controls.Add(Me.flexIntake)
        Me.tpgIntake.Location = New System.Drawing.Point(4, 22)
        Me.tpgIntake.Name = "tpgIntake"
        Me.tpgIntake.Size = New System.Drawing.Size(857, 307)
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
        Me.flexIntake.Size = New System.Drawing.Size(850, 229)
        Me.flexIntake.StyleInfo = resources.GetString("flexIntake.StyleInfo")
        Me.flexIntake.TabIndex = 2
        '
        'tpgArrivalQA
        '
        Me.tpgArrivalQA.Controls.Add(Me.flexArrivalQA)
        Me.tpgArrivalQA.Location = New System.Drawing.Point(4, 22)
        Me.tpgArrivalQA.Name = "tpgArrivalQA"
        Me.tpgArrivalQA.Size = New System.Drawing.Size(857, 307)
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
        Me.flexArrivalQA.Size = New System.Drawing.Size(681, 229)
        Me.flexArrivalQA.StyleInfo = resources.GetString("flexArrivalQA.StyleInfo")
        Me.flexArrivalQA.TabIndex = 3
        '
        'tpgQA
        '
        Me.tpgQA.Controls.Add(Me.flexQAActions)
        Me.tpgQA.Location = New System.Drawing.Point(4, 22)
        Me.tpgQA.Name = "tpgQA"
        Me.tpgQA.Size = New System.Drawing.Size(857, 307)
        Me.tpgQA.TabIndex = 7
        Me.tpgQA.Text = "QA Actions"
        Me.tpgQA.UseVisualStyleBackColor = True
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
        Me.flexQAActions.Size = New System.Drawing.Size(681, 229)
        Me.flexQAActions.StyleInfo = resources.GetString("flexQAActions.StyleInfo")
        Me.flexQAActions.TabIndex = 4
        '
        'tpgProductionIn
        '
        Me.tpgProductionIn.Controls.Add(Me.flexProductionIn)
        Me.tpgProductionIn.Location = New System.Drawing.Point(4, 22)
        Me.tpgProductionIn.Name = "tpgProductionIn"
        Me.tpgProductionIn.Size = New System.Drawing.Size(857, 307)
        Me.tpgProductionIn.TabIndex = 6
        Me.tpgProductionIn.Text = "Production Input"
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
        Me.flexProductionIn.Size = New System.Drawing.Size(681, 229)
        Me.flexProductionIn.StyleInfo = resources.GetString("flexProductionIn.StyleInfo")
        Me.flexProductionIn.TabIndex = 5
        '
        'tpgProductionOut
        '
        Me.tpgProductionOut.Controls.Add(Me.flexProductionOut)
        Me.tpgProductionOut.Location = New System.Drawing.Point(4, 22)
        Me.tpgProductionOut.Name = "tpgProductionOut"
        Me.tpgProductionOut.Size = New System.Drawing.Size(857, 307)
        Me.tpgProductionOut.TabIndex = 5
        Me.tpgProductionOut.Text = "Production Output"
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
        Me.flexProductionOut.Size = New System.Drawing.Size(681, 229)
        Me.flexProductionOut.StyleInfo = resources.GetString("flexProductionOut.StyleInfo")
        Me.flexProductionOut.TabIndex = 5
        '
        'tpgDispatch
        '
        Me.tpgDispatch.Controls.Add(Me.flexDispatch)
        Me.tpgDispatch.Location = New System.Drawing.Point(4, 22)
        Me.tpgDispatch.Name = "tpgDispatch"
        Me.tpgDispatch.Size = New System.Drawing.Size(857, 307)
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
        Me.flexDispatch.Size = New System.Drawing.Size(855, 304)
        Me.flexDispatch.StyleInfo = resources.GetString("flexDispatch.StyleInfo")
        Me.flexDispatch.TabIndex = 4
        '
        'tpgSalesItems
        '
        Me.tpgSalesItems.BackColor = System.Drawing.Color.Transparent
        Me.tpgSalesItems.Controls.Add(Me.btnClearAll)
        Me.tpgSalesItems.Controls.Add(Me.btnSelectAll)
        Me.tpgSalesItems.Controls.Add(Me.btnTrace)
        Me.tpgSalesItems.Controls.Add(Me.flexSelect)
        Me.tpgSalesItems.Location = New System.Drawing.Point(4, 22)
        Me.tpgSalesItems.Name = "tpgSalesItems"
        Me.tpgSalesItems.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgSalesItems.Size = New System.Drawing.Size(856, 307)
        Me.tpgSalesItems.TabIndex = 0
        Me.tpgSalesItems.Text = "Select items"
        Me.tpgSalesItems.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearAll.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClearAll.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClearAll.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClearAll.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnClearAll.Location = New System.Drawing.Point(762, 250)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(91, 22)
        Me.btnClearAll.TabIndex = 4
        Me.btnClearAll.TabStop = False
        Me.btnClearAll.Text = "Clear all"
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.BorderColor = System.Drawing.SystemColors.Control
        Me.btnSelectAll.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnSelectAll.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnSelectAll.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnSelectAll.Location = New System.Drawing.Point(762, 278)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(91, 22)
        Me.btnSelectAll.TabIndex = 3
        Me.btnSelectAll.TabStop = False
        Me.btnSelectAll.Text = "Select all"
        '
        'btnTrace
        '
        Me.btnTrace.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTrace.BorderColor = System.Drawing.SystemColors.Control
        Me.btnTrace.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnTrace.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnTrace.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnTrace.Location = New System.Drawing.Point(762, 6)
        Me.btnTrace.Name = "btnTrace"
        Me.btnTrace.Size = New System.Drawing.Size(91, 37)
        Me.btnTrace.TabIndex = 2
        Me.btnTrace.TabStop = False
        Me.btnTrace.Text = "Trace"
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
        Me.flexSelect.Size = New System.Drawing.Size(756, 307)
        Me.flexSelect.StyleInfo = resources.GetString("flexSelect.StyleInfo")
        Me.flexSelect.TabIndex = 0
        '
        'tbcTrace
        '
        Me.tbcTrace.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcTrace.Controls.Add(Me.tpgSalesItems)
        Me.tbcTrace.Controls.Add(Me.tpgDispatch)
        Me.tbcTrace.Controls.Add(Me.tpgProductionOut)
        Me.tbcTrace.Controls.Add(Me.tpgProductionIn)
        Me.tbcTrace.Controls.Add(Me.tpgAdjustments)
        Me.tbcTrace.Controls.Add(Me.tpgQA)
        Me.tbcTrace.Controls.Add(Me.tpgArrivalQA)
        Me.tbcTrace.Controls.Add(Me.tpgIntake)
        Me.tbcTrace.Controls.Add(Me.tpgAllocation)
        Me.tbcTrace.Controls.Add(Me.tpgFieldDetails)
        Me.tbcTrace.Controls.Add(Me.tpgFieldHistory)
        Me.tbcTrace.Location = New System.Drawing.Point(-1, 88)
        Me.tbcTrace.Name = "tbcTrace"
        Me.tbcTrace.SelectedIndex = 0
        Me.tbcTrace.Size = New System.Drawing.Size(865, 333)
        Me.tbcTrace.TabIndex = 11
        '
        'tpgAdjustments
        '
        Me.tpgAdjustments.Controls.Add(Me.flexAdjustments)
        Me.tpgAdjustments.Location = New System.Drawing.Point(4, 22)
        Me.tpgAdjustments.Name = "tpgAdjustments"
        Me.tpgAdjustments.Size = New System.Drawing.Size(857, 307)
        Me.tpgAdjustments.TabIndex = 9
        Me.tpgAdjustments.Text = "Stock Adjustments"
        Me.tpgAdjustments.UseVisualStyleBackColor = True
        '
        'flexAdjustments
        '
        Me.flexAdjustments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexAdjustments.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexAdjustments.Location = New System.Drawing.Point(1, 2)
        Me.flexAdjustments.Name = "flexAdjustments"
        Me.flexAdjustments.Rows.Count = 0
        Me.flexAdjustments.Rows.DefaultSize = 20
        Me.flexAdjustments.Rows.Fixed = 0
        Me.flexAdjustments.Size = New System.Drawing.Size(681, 229)
        Me.flexAdjustments.StyleInfo = resources.GetString("flexAdjustments.StyleInfo")
        Me.flexAdjustments.TabIndex = 5
        '
        'tpgFieldDetails
        '
        Me.tpgFieldDetails.BackColor = System.Drawing.Color.Transparent
        Me.tpgFieldDetails.Controls.Add(Me.btnTraceCrops)
        Me.tpgFieldDetails.Controls.Add(Me.flexFieldDetails)
        Me.tpgFieldDetails.Location = New System.Drawing.Point(4, 22)
        Me.tpgFieldDetails.Name = "tpgFieldDetails"
        Me.tpgFieldDetails.Size = New System.Drawing.Size(856, 307)
        Me.tpgFieldDetails.TabIndex = 8
        Me.tpgFieldDetails.Text = "Field Details"
        Me.tpgFieldDetails.UseVisualStyleBackColor = True
        '
        'btnTraceCrops
        '
        Me.btnTraceCrops.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTraceCrops.BorderColor = System.Drawing.SystemColors.Control
        Me.btnTraceCrops.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnTraceCrops.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnTraceCrops.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnTraceCrops.Location = New System.Drawing.Point(589, 3)
        Me.btnTraceCrops.Name = "btnTraceCrops"
        Me.btnTraceCrops.Size = New System.Drawing.Size(91, 37)
        Me.btnTraceCrops.TabIndex = 4
        Me.btnTraceCrops.TabStop = False
        Me.btnTraceCrops.Text = "Trace Crops"
        '
        'flexFieldDetails
        '
        Me.flexFieldDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexFieldDetails.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexFieldDetails.Location = New System.Drawing.Point(1, 2)
        Me.flexFieldDetails.Name = "flexFieldDetails"
        Me.flexFieldDetails.Rows.Count = 0
        Me.flexFieldDetails.Rows.DefaultSize = 20
        Me.flexFieldDetails.Rows.Fixed = 0
        Me.flexFieldDetails.Size = New System.Drawing.Size(582, 229)
        Me.flexFieldDetails.StyleInfo = resources.GetString("flexFieldDetails.StyleInfo")
        Me.flexFieldDetails.TabIndex = 3
        '
        'tpgFieldHistory
        '
        Me.tpgFieldHistory.Controls.Add(Me.flexFieldHistory)
        Me.tpgFieldHistory.Location = New System.Drawing.Point(4, 22)
        Me.tpgFieldHistory.Name = "tpgFieldHistory"
        Me.tpgFieldHistory.Size = New System.Drawing.Size(856, 307)
        Me.tpgFieldHistory.TabIndex = 10
        Me.tpgFieldHistory.Text = "Field History"
        Me.tpgFieldHistory.UseVisualStyleBackColor = True
        '
        'flexFieldHistory
        '
        Me.flexFieldHistory.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexFieldHistory.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexFieldHistory.Location = New System.Drawing.Point(1, 2)
        Me.flexFieldHistory.Name = "flexFieldHistory"
        Me.flexFieldHistory.Rows.Count = 0
        Me.flexFieldHistory.Rows.DefaultSize = 20
        Me.flexFieldHistory.Rows.Fixed = 0
        Me.flexFieldHistory.Size = New System.Drawing.Size(680, 229)
        Me.flexFieldHistory.StyleInfo = resources.GetString("flexFieldHistory.StyleInfo")
        Me.flexFieldHistory.TabIndex = 3
        '
        'lblStockCodes
        '
        Me.lblStockCodes.Location = New System.Drawing.Point(749, 58)
        Me.lblStockCodes.Name = "lblStockCodes"
        Me.lblStockCodes.Size = New System.Drawing.Size(201, 56)
        Me.lblStockCodes.TabIndex = 12
        Me.lblStockCodes.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(349, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Selected Items:"
        '
        'txtStockCodes
        '
        Me.txtStockCodes.Location = New System.Drawing.Point(352, 19)
        Me.txtStockCodes.Multiline = True
        Me.txtStockCodes.Name = "txtStockCodes"
        Me.txtStockCodes.ReadOnly = True
        Me.txtStockCodes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtStockCodes.Size = New System.Drawing.Size(201, 63)
        Me.txtStockCodes.TabIndex = 14
        '
        'frmTraceSalesOrder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(867, 425)
        Me.Controls.Add(Me.txtStockCodes)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblStockCodes)
        Me.Controls.Add(Me.tbcTrace)
        Me.Controls.Add(Me.grpButtons)
        Me.Controls.Add(Me.grpOrder)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmTraceSalesOrder"
        Me.ShowInTaskbar = False
        Me.Text = "Trace Sales Order"
        Me.grpButtons.ResumeLayout(False)
        Me.grpOrder.ResumeLayout(False)
        Me.grpOrder.PerformLayout()
        Me.tpgAllocation.ResumeLayout(False)
        CType(Me.flexHarvestAllocation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgIntake.ResumeLayout(False)
        CType(Me.flexIntake, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgArrivalQA.ResumeLayout(False)
        CType(Me.flexArrivalQA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgQA.ResumeLayout(False)
        CType(Me.flexQAActions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgProductionIn.ResumeLayout(False)
        CType(Me.flexProductionIn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgProductionOut.ResumeLayout(False)
        CType(Me.flexProductionOut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgDispatch.ResumeLayout(False)
        CType(Me.flexDispatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgSalesItems.ResumeLayout(False)
        CType(Me.flexSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbcTrace.ResumeLayout(False)
        Me.tpgAdjustments.ResumeLayout(False)
        CType(Me.flexAdjustments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgFieldDetails.ResumeLayout(False)
        CType(Me.flexFieldDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgFieldHistory.ResumeLayout(False)
        CType(Me.flexFieldHistory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents grpOrder As System.Windows.Forms.GroupBox
    Friend WithEvents lblOrder As System.Windows.Forms.Label
    Friend WithEvents cboOrder As RentaRio.FlatComboBox
    Friend WithEvents lblCustomer As System.Windows.Forms.Label
    Friend WithEvents cboCustomer As RentaRio.FlatComboBox
    Friend WithEvents tpgAllocation As System.Windows.Forms.TabPage
    Friend WithEvents flexHarvestAllocation As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgIntake As System.Windows.Forms.TabPage
    Friend WithEvents flexIntake As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgArrivalQA As System.Windows.Forms.TabPage
    Friend WithEvents flexArrivalQA As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgQA As System.Windows.Forms.TabPage
    Friend WithEvents flexQAActions As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgProductionIn As System.Windows.Forms.TabPage
    Friend WithEvents flexProductionIn As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgProductionOut As System.Windows.Forms.TabPage
    Friend WithEvents flexProductionOut As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgDispatch As System.Windows.Forms.TabPage
    Friend WithEvents flexDispatch As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgSalesItems As System.Windows.Forms.TabPage
    Friend WithEvents btnClearAll As RentaRio.FlatButton
    Friend WithEvents btnSelectAll As RentaRio.FlatButton
    Friend WithEvents btnTrace As RentaRio.FlatButton
    Friend WithEvents flexSelect As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tbcTrace As System.Windows.Forms.TabControl
    Friend WithEvents tpgFieldDetails As System.Windows.Forms.TabPage
    Friend WithEvents flexFieldDetails As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnTraceCrops As RentaRio.FlatButton
    Friend WithEvents btnReport As RentaRio.FlatButton
    Friend WithEvents tpgAdjustments As System.Windows.Forms.TabPage
    Friend WithEvents flexAdjustments As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgFieldHistory As System.Windows.Forms.TabPage
    Friend WithEvents flexFieldHistory As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnExportTrace As RentaRio.FlatButton
    Friend WithEvents lblStockCodes As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtStockCodes As System.Windows.Forms.TextBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTracePackCode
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTracePackCode))
        Me.tbcTrace = New System.Windows.Forms.TabControl
        Me.tpgItems = New System.Windows.Forms.TabPage
        Me.btnClearAll = New RentaRio.FlatButton
        Me.btnSelectAll = New RentaRio.FlatButton
        Me.btnTrace = New RentaRio.FlatButton
        Me.flexSelect = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgDispatch = New System.Windows.Forms.TabPage
        Me.flexDispatch = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgProductionOut = New System.Windows.Forms.TabPage
        Me.flexProductionOut = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgProductionIn = New System.Windows.Forms.TabPage
        Me.flexProductionIn = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgQA = New System.Windows.Forms.TabPage
        Me.flexQAActions = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgAdjustments = New System.Windows.Forms.TabPage
        Me.flexAdjustments = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgIntake = New System.Windows.Forms.TabPage
        Me.flexIntake = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgAllocation = New System.Windows.Forms.TabPage
        Me.flexHarvestAllocation = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgFieldDetails = New System.Windows.Forms.TabPage
        Me.flexFieldDetails = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgFieldHistory = New System.Windows.Forms.TabPage
        Me.flexFieldHistory = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnExportTrace = New RentaRio.FlatButton
        Me.btnGetData = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.grpConsignment = New System.Windows.Forms.GroupBox
        Me.lblDUDate = New System.Windows.Forms.Label
        Me.lblPackCode = New System.Windows.Forms.Label
        Me.lblStockCode = New System.Windows.Forms.Label
        Me.cboStockCode = New RentaRio.FlatComboBox
        Me.dtpDUDate = New System.Windows.Forms.DateTimePicker
        Me.txtPackCode = New System.Windows.Forms.TextBox
        Me.rdoProduct_DUdate = New System.Windows.Forms.RadioButton
        Me.rdoPackCode = New System.Windows.Forms.RadioButton
        Me.tbcTrace.SuspendLayout()
        Me.tpgItems.SuspendLayout()
        CType(Me.flexSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgDispatch.SuspendLayout()
        CType(Me.flexDispatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgProductionOut.SuspendLayout()
        CType(Me.flexProductionOut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgProductionIn.SuspendLayout()
        CType(Me.flexProductionIn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgQA.SuspendLayout()
        CType(Me.flexQAActions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgAdjustments.SuspendLayout()
        CType(Me.flexAdjustments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgIntake.SuspendLayout()
        CType(Me.flexIntake, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgAllocation.SuspendLayout()
        CType(Me.flexHarvestAllocation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgFieldDetails.SuspendLayout()
        CType(Me.flexFieldDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgFieldHistory.SuspendLayout()
        CType(Me.flexFieldHistory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpButtons.SuspendLayout()
        Me.grpConsignment.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbcTrace
        '
        Me.tbcTrace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbcTrace.Controls.Add(Me.tpgItems)
        Me.tbcTrace.Controls.Add(Me.tpgDispatch)
        Me.tbcTrace.Controls.Add(Me.tpgProductionOut)
        Me.tbcTrace.Controls.Add(Me.tpgProductionIn)
        Me.tbcTrace.Controls.Add(Me.tpgQA)
        Me.tbcTrace.Controls.Add(Me.tpgAdjustments)
        Me.tbcTrace.Controls.Add(Me.tpgIntake)
        Me.tbcTrace.Controls.Add(Me.tpgAllocation)
        Me.tbcTrace.Controls.Add(Me.tpgFieldDetails)
        Me.tbcTrace.Controls.Add(Me.tpgFieldHistory)
        Me.tbcTrace.Location = New System.Drawing.Point(2, 135)
        Me.tbcTrace.Name = "tbcTrace"
        Me.tbcTrace.SelectedIndex = 0
        Me.tbcTrace.Size = New System.Drawing.Size(713, 377)
        Me.tbcTrace.TabIndex = 14
        '
        'tpgItems
        '
        Me.tpgItems.BackColor = System.Drawing.Color.Transparent
        Me.tpgItems.Controls.Add(Me.btnClearAll)
        Me.tpgItems.Controls.Add(Me.btnSelectAll)
        Me.tpgItems.Controls.Add(Me.btnTrace)
        Me.tpgItems.Controls.Add(Me.flexSelect)
        Me.tpgItems.Location = New System.Drawing.Point(4, 22)
        Me.tpgItems.Name = "tpgItems"
        Me.tpgItems.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgItems.Size = New System.Drawing.Size(705, 351)
        Me.tpgItems.TabIndex = 0
        Me.tpgItems.Text = "Select items"
        Me.tpgItems.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearAll.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClearAll.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClearAll.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClearAll.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnClearAll.Location = New System.Drawing.Point(614, 294)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(86, 22)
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
        Me.btnSelectAll.Location = New System.Drawing.Point(614, 322)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(86, 22)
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
        Me.btnTrace.Location = New System.Drawing.Point(614, 6)
        Me.btnTrace.Name = "btnTrace"
        Me.btnTrace.Size = New System.Drawing.Size(86, 37)
        Me.btnTrace.TabIndex = 2
        Me.btnTrace.TabStop = False
        Me.btnTrace.Text = "Trace"
        Me.btnTrace.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flexSelect
        '
        Me.flexSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flexSelect.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexSelect.Location = New System.Drawing.Point(0, 0)
        Me.flexSelect.Name = "flexSelect"
        Me.flexSelect.Rows.Count = 0
        Me.flexSelect.Rows.DefaultSize = 18
        Me.flexSelect.Rows.Fixed = 0
        Me.flexSelect.Size = New System.Drawing.Size(608, 351)
        Me.flexSelect.StyleInfo = resources.GetString("flexSelect.StyleInfo")
        Me.flexSelect.TabIndex = 0
        '
        'tpgDispatch
        '
        Me.tpgDispatch.Controls.Add(Me.flexDispatch)
        Me.tpgDispatch.Location = New System.Drawing.Point(4, 22)
        Me.tpgDispatch.Name = "tpgDispatch"
        Me.tpgDispatch.Size = New System.Drawing.Size(705, 308)
        Me.tpgDispatch.TabIndex = 4
        Me.tpgDispatch.Text = "Dispatch"
        Me.tpgDispatch.UseVisualStyleBackColor = True
        '
        'flexDispatch
        '
        Me.flexDispatch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flexDispatch.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexDispatch.Location = New System.Drawing.Point(1, 2)
        Me.flexDispatch.Name = "flexDispatch"
        Me.flexDispatch.Rows.Count = 0
        Me.flexDispatch.Rows.DefaultSize = 18
        Me.flexDispatch.Rows.Fixed = 0
        Me.flexDispatch.Size = New System.Drawing.Size(701, 303)
        Me.flexDispatch.StyleInfo = resources.GetString("flexDispatch.StyleInfo")
        Me.flexDispatch.TabIndex = 4
        '
        'tpgProductionOut
        '
        Me.tpgProductionOut.Controls.Add(Me.flexProductionOut)
        Me.tpgProductionOut.Location = New System.Drawing.Point(4, 22)
        Me.tpgProductionOut.Name = "tpgProductionOut"
        Me.tpgProductionOut.Size = New System.Drawing.Size(705, 308)
        Me.tpgProductionOut.TabIndex = 5
        Me.tpgProductionOut.Text = "Production Output"
        Me.tpgProductionOut.UseVisualStyleBackColor = True
        '
        'flexProductionOut
        '
        Me.flexProductionOut.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flexProductionOut.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexProductionOut.Location = New System.Drawing.Point(1, 2)
        Me.flexProductionOut.Name = "flexProductionOut"
        Me.flexProductionOut.Rows.Count = 0
        Me.flexProductionOut.Rows.DefaultSize = 18
        Me.flexProductionOut.Rows.Fixed = 0
        Me.flexProductionOut.Size = New System.Drawing.Size(701, 303)
        Me.flexProductionOut.StyleInfo = resources.GetString("flexProductionOut.StyleInfo")
        Me.flexProductionOut.TabIndex = 5
        '
        'tpgProductionIn
        '
        Me.tpgProductionIn.Controls.Add(Me.flexProductionIn)
        Me.tpgProductionIn.Location = New System.Drawing.Point(4, 22)
        Me.tpgProductionIn.Name = "tpgProductionIn"
        Me.tpgProductionIn.Size = New System.Drawing.Size(705, 308)
        Me.tpgProductionIn.TabIndex = 6
        Me.tpgProductionIn.Text = "Production Input"
        Me.tpgProductionIn.UseVisualStyleBackColor = True
        '
        'flexProductionIn
        '
        Me.flexProductionIn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flexProductionIn.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexProductionIn.Location = New System.Drawing.Point(1, 2)
        Me.flexProductionIn.Name = "flexProductionIn"
        Me.flexProductionIn.Rows.Count = 0
        Me.flexProductionIn.Rows.DefaultSize = 18
        Me.flexProductionIn.Rows.Fixed = 0
        Me.flexProductionIn.Size = New System.Drawing.Size(701, 303)
        Me.flexProductionIn.StyleInfo = resources.GetString("flexProductionIn.StyleInfo")
        Me.flexProductionIn.TabIndex = 5
        '
        'tpgQA
        '
        Me.tpgQA.Controls.Add(Me.flexQAActions)
        Me.tpgQA.Location = New System.Drawing.Point(4, 22)
        Me.tpgQA.Name = "tpgQA"
        Me.tpgQA.Size = New System.Drawing.Size(705, 308)
        Me.tpgQA.TabIndex = 7
        Me.tpgQA.Text = "QA Actions"
        Me.tpgQA.UseVisualStyleBackColor = True
        '
        'flexQAActions
        '
        Me.flexQAActions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flexQAActions.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexQAActions.Location = New System.Drawing.Point(1, 2)
        Me.flexQAActions.Name = "flexQAActions"
        Me.flexQAActions.Rows.Count = 0
        Me.flexQAActions.Rows.DefaultSize = 18
        Me.flexQAActions.Rows.Fixed = 0
        Me.flexQAActions.Size = New System.Drawing.Size(701, 303)
        Me.flexQAActions.StyleInfo = resources.GetString("flexQAActions.StyleInfo")
        Me.flexQAActions.TabIndex = 4
        '
        'tpgAdjustments
        '
        Me.tpgAdjustments.Controls.Add(Me.flexAdjustments)
        Me.tpgAdjustments.Location = New System.Drawing.Point(4, 22)
        Me.tpgAdjustments.Name = "tpgAdjustments"
        Me.tpgAdjustments.Size = New System.Drawing.Size(705, 308)
        Me.tpgAdjustments.TabIndex = 9
        Me.tpgAdjustments.Text = "Stock Adjustments"
        Me.tpgAdjustments.UseVisualStyleBackColor = True
        '
        'flexAdjustments
        '
        Me.flexAdjustments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flexAdjustments.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexAdjustments.Location = New System.Drawing.Point(1, 2)
        Me.flexAdjustments.Name = "flexAdjustments"
        Me.flexAdjustments.Rows.Count = 0
        Me.flexAdjustments.Rows.DefaultSize = 18
        Me.flexAdjustments.Rows.Fixed = 0
        Me.flexAdjustments.Size = New System.Drawing.Size(701, 303)
        Me.flexAdjustments.StyleInfo = resources.GetString("flexAdjustments.StyleInfo")
        Me.flexAdjustments.TabIndex = 5
        '
        'tpgIntake
        '
        Me.tpgIntake.Controls.Add(Me.flexIntake)
        Me.tpgIntake.Location = New System.Drawing.Point(4, 22)
        Me.tpgIntake.Name = "tpgIntake"
        Me.tpgIntake.Size = New System.Drawing.Size(705, 308)
        Me.tpgIntake.TabIndex = 2
        Me.tpgIntake.Text = "Goods Intake"
        Me.tpgIntake.UseVisualStyleBackColor = True
        '
        'flexIntake
        '
        Me.flexIntake.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flexIntake.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexIntake.Location = New System.Drawing.Point(1, 2)
        Me.flexIntake.Name = "flexIntake"
        Me.flexIntake.Rows.Count = 0
        Me.flexIntake.Rows.DefaultSize = 18
        Me.flexIntake.Rows.Fixed = 0
        Me.flexIntake.Size = New System.Drawing.Size(701, 303)
        Me.flexIntake.StyleInfo = resources.GetString("flexIntake.StyleInfo")
        Me.flexIntake.TabIndex = 2
        '
        'tpgAllocation
        '
        Me.tpgAllocation.Controls.Add(Me.flexHarvestAllocation)
        Me.tpgAllocation.Location = New System.Drawing.Point(4, 22)
        Me.tpgAllocation.Name = "tpgAllocation"
        Me.tpgAllocation.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgAllocation.Size = New System.Drawing.Size(705, 308)
        Me.tpgAllocation.TabIndex = 1
        Me.tpgAllocation.Text = "Harvest Allocation"
        Me.tpgAllocation.UseVisualStyleBackColor = True
        '
        'flexHarvestAllocation
        '
        Me.flexHarvestAllocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flexHarvestAllocation.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexHarvestAllocation.Location = New System.Drawing.Point(1, 2)
        Me.flexHarvestAllocation.Name = "flexHarvestAllocation"
        Me.flexHarvestAllocation.Rows.Count = 0
        Me.flexHarvestAllocation.Rows.DefaultSize = 18
        Me.flexHarvestAllocation.Rows.Fixed = 0
        Me.flexHarvestAllocation.Size = New System.Drawing.Size(701, 303)
        Me.flexHarvestAllocation.StyleInfo = resources.GetString("flexHarvestAllocation.StyleInfo")
        Me.flexHarvestAllocation.TabIndex = 2
        '
        'tpgFieldDetails
        '
        Me.tpgFieldDetails.BackColor = System.Drawing.Color.Transparent
        Me.tpgFieldDetails.Controls.Add(Me.flexFieldDetails)
        Me.tpgFieldDetails.Location = New System.Drawing.Point(4, 22)
        Me.tpgFieldDetails.Name = "tpgFieldDetails"
        Me.tpgFieldDetails.Size = New System.Drawing.Size(705, 308)
        Me.tpgFieldDetails.TabIndex = 8
        Me.tpgFieldDetails.Text = "Field Details"
        Me.tpgFieldDetails.UseVisualStyleBackColor = True
        '
        'flexFieldDetails
        '
        Me.flexFieldDetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flexFieldDetails.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexFieldDetails.Location = New System.Drawing.Point(1, 2)
        Me.flexFieldDetails.Name = "flexFieldDetails"
        Me.flexFieldDetails.Rows.Count = 0
        Me.flexFieldDetails.Rows.DefaultSize = 18
        Me.flexFieldDetails.Rows.Fixed = 0
        Me.flexFieldDetails.Size = New System.Drawing.Size(701, 303)
        Me.flexFieldDetails.StyleInfo = resources.GetString("flexFieldDetails.StyleInfo")
        Me.flexFieldDetails.TabIndex = 3
        '
        'tpgFieldHistory
        '
        Me.tpgFieldHistory.Controls.Add(Me.flexFieldHistory)
        Me.tpgFieldHistory.Location = New System.Drawing.Point(4, 22)
        Me.tpgFieldHistory.Name = "tpgFieldHistory"
        Me.tpgFieldHistory.Size = New System.Drawing.Size(705, 308)
        Me.tpgFieldHistory.TabIndex = 10
        Me.tpgFieldHistory.Text = "Field History"
        Me.tpgFieldHistory.UseVisualStyleBackColor = True
        '
        'flexFieldHistory
        '
        Me.flexFieldHistory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flexFieldHistory.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexFieldHistory.Location = New System.Drawing.Point(2, 2)
        Me.flexFieldHistory.Name = "flexFieldHistory"
        Me.flexFieldHistory.Rows.Count = 0
        Me.flexFieldHistory.Rows.DefaultSize = 18
        Me.flexFieldHistory.Rows.Fixed = 0
        Me.flexFieldHistory.Size = New System.Drawing.Size(701, 303)
        Me.flexFieldHistory.StyleInfo = resources.GetString("flexFieldHistory.StyleInfo")
        Me.flexFieldHistory.TabIndex = 4
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnExportTrace)
        Me.grpButtons.Controls.Add(Me.btnGetData)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(440, 2)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(275, 55)
        Me.grpButtons.TabIndex = 13
        Me.grpButtons.TabStop = False
        '
        'btnExportTrace
        '
        Me.btnExportTrace.BorderColor = System.Drawing.SystemColors.Control
        Me.btnExportTrace.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnExportTrace.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportTrace.ForeColor = System.Drawing.Color.Green
        Me.btnExportTrace.Location = New System.Drawing.Point(6, 11)
        Me.btnExportTrace.Name = "btnExportTrace"
        Me.btnExportTrace.Size = New System.Drawing.Size(87, 37)
        Me.btnExportTrace.TabIndex = 5
        Me.btnExportTrace.TabStop = False
        Me.btnExportTrace.Text = "Export to Excel"
        Me.btnExportTrace.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnGetData
        '
        Me.btnGetData.BorderColor = System.Drawing.SystemColors.Control
        Me.btnGetData.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnGetData.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnGetData.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnGetData.Location = New System.Drawing.Point(93, 11)
        Me.btnGetData.Name = "btnGetData"
        Me.btnGetData.Size = New System.Drawing.Size(87, 37)
        Me.btnGetData.TabIndex = 3
        Me.btnGetData.TabStop = False
        Me.btnGetData.Text = "Get Data"
        Me.btnGetData.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(180, 11)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(87, 37)
        Me.btnClose.TabIndex = 1
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpConsignment
        '
        Me.grpConsignment.Controls.Add(Me.lblDUDate)
        Me.grpConsignment.Controls.Add(Me.lblPackCode)
        Me.grpConsignment.Controls.Add(Me.lblStockCode)
        Me.grpConsignment.Controls.Add(Me.cboStockCode)
        Me.grpConsignment.Controls.Add(Me.dtpDUDate)
        Me.grpConsignment.Controls.Add(Me.txtPackCode)
        Me.grpConsignment.Controls.Add(Me.rdoProduct_DUdate)
        Me.grpConsignment.Controls.Add(Me.rdoPackCode)
        Me.grpConsignment.Location = New System.Drawing.Point(2, 2)
        Me.grpConsignment.Name = "grpConsignment"
        Me.grpConsignment.Size = New System.Drawing.Size(387, 127)
        Me.grpConsignment.TabIndex = 12
        Me.grpConsignment.TabStop = False
        Me.grpConsignment.Text = "Select Product"
        '
        'lblDUDate
        '
        Me.lblDUDate.AutoSize = True
        Me.lblDUDate.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblDUDate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDUDate.Location = New System.Drawing.Point(34, 74)
        Me.lblDUDate.Name = "lblDUDate"
        Me.lblDUDate.Size = New System.Drawing.Size(55, 13)
        Me.lblDUDate.TabIndex = 24
        Me.lblDUDate.Text = "DU Date"
        Me.lblDUDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblDUDate.Visible = False
        '
        'lblPackCode
        '
        Me.lblPackCode.AutoSize = True
        Me.lblPackCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblPackCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPackCode.Location = New System.Drawing.Point(21, 46)
        Me.lblPackCode.Name = "lblPackCode"
        Me.lblPackCode.Size = New System.Drawing.Size(68, 13)
        Me.lblPackCode.TabIndex = 23
        Me.lblPackCode.Text = "Pack Code"
        Me.lblPackCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStockCode
        '
        Me.lblStockCode.AutoSize = True
        Me.lblStockCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblStockCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStockCode.Location = New System.Drawing.Point(16, 102)
        Me.lblStockCode.Name = "lblStockCode"
        Me.lblStockCode.Size = New System.Drawing.Size(73, 13)
        Me.lblStockCode.TabIndex = 21
        Me.lblStockCode.Text = "Stock Code"
        Me.lblStockCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblStockCode.Visible = False
        '
        'cboStockCode
        '
        Me.cboStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.FlatBorder
        Me.cboStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockCode.ColumnNum = 1
        Me.cboStockCode.ColumnWidth = "121"
        Me.cboStockCode.DisplayMember = "Text"
        Me.cboStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboStockCode.DropDownWidth = 141
        Me.cboStockCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockCode.GridLineHorizontal = False
        Me.cboStockCode.GridLineVertical = False
        Me.cboStockCode.LimitToList = True
        Me.cboStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboStockCode.Location = New System.Drawing.Point(95, 97)
        Me.cboStockCode.ManagingFastMouseMoving = True
        Me.cboStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboStockCode.Name = "cboStockCode"
        Me.cboStockCode.Size = New System.Drawing.Size(286, 22)
        Me.cboStockCode.TabIndex = 22
        Me.cboStockCode.Visible = False
        '
        'dtpDUDate
        '
        Me.dtpDUDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDUDate.Location = New System.Drawing.Point(95, 70)
        Me.dtpDUDate.Name = "dtpDUDate"
        Me.dtpDUDate.Size = New System.Drawing.Size(107, 21)
        Me.dtpDUDate.TabIndex = 20
        Me.dtpDUDate.Tag = "AssessmentDate"
        Me.dtpDUDate.Visible = False
        '
        'txtPackCode
        '
        Me.txtPackCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPackCode.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPackCode.Location = New System.Drawing.Point(95, 43)
        Me.txtPackCode.Name = "txtPackCode"
        Me.txtPackCode.Size = New System.Drawing.Size(158, 21)
        Me.txtPackCode.TabIndex = 19
        '
        'rdoProduct_DUdate
        '
        Me.rdoProduct_DUdate.AutoSize = True
        Me.rdoProduct_DUdate.Location = New System.Drawing.Point(196, 20)
        Me.rdoProduct_DUdate.Name = "rdoProduct_DUdate"
        Me.rdoProduct_DUdate.Size = New System.Drawing.Size(127, 17)
        Me.rdoProduct_DUdate.TabIndex = 15
        Me.rdoProduct_DUdate.Text = "Product / DU date"
        Me.rdoProduct_DUdate.UseVisualStyleBackColor = True
        '
        'rdoPackCode
        '
        Me.rdoPackCode.AutoSize = True
        Me.rdoPackCode.Checked = True
        Me.rdoPackCode.Location = New System.Drawing.Point(17, 20)
        Me.rdoPackCode.Name = "rdoPackCode"
        Me.rdoPackCode.Size = New System.Drawing.Size(86, 17)
        Me.rdoPackCode.TabIndex = 16
        Me.rdoPackCode.TabStop = True
        Me.rdoPackCode.Text = "Pack Code"
        Me.rdoPackCode.UseVisualStyleBackColor = True
        '
        'frmTracePackCode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(719, 515)
        Me.Controls.Add(Me.tbcTrace)
        Me.Controls.Add(Me.grpButtons)
        Me.Controls.Add(Me.grpConsignment)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmTracePackCode"
        Me.Text = "Trace Pack Code"
        Me.tbcTrace.ResumeLayout(False)
        Me.tpgItems.ResumeLayout(False)
        CType(Me.flexSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgDispatch.ResumeLayout(False)
        CType(Me.flexDispatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgProductionOut.ResumeLayout(False)
        CType(Me.flexProductionOut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgProductionIn.ResumeLayout(False)
        CType(Me.flexProductionIn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgQA.ResumeLayout(False)
        CType(Me.flexQAActions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgAdjustments.ResumeLayout(False)
        CType(Me.flexAdjustments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgIntake.ResumeLayout(False)
        CType(Me.flexIntake, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgAllocation.ResumeLayout(False)
        CType(Me.flexHarvestAllocation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgFieldDetails.ResumeLayout(False)
        CType(Me.flexFieldDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgFieldHistory.ResumeLayout(False)
        CType(Me.flexFieldHistory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpButtons.ResumeLayout(False)
        Me.grpConsignment.ResumeLayout(False)
        Me.grpConsignment.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbcTrace As System.Windows.Forms.TabControl
    Friend WithEvents tpgItems As System.Windows.Forms.TabPage
    Friend WithEvents btnClearAll As RentaRio.FlatButton
    Friend WithEvents btnSelectAll As RentaRio.FlatButton
    Friend WithEvents btnTrace As RentaRio.FlatButton
    Friend WithEvents flexSelect As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgDispatch As System.Windows.Forms.TabPage
    Friend WithEvents flexDispatch As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgProductionOut As System.Windows.Forms.TabPage
    Friend WithEvents flexProductionOut As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgProductionIn As System.Windows.Forms.TabPage
    Friend WithEvents flexProductionIn As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgAdjustments As System.Windows.Forms.TabPage
    Friend WithEvents flexAdjustments As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgQA As System.Windows.Forms.TabPage
    Friend WithEvents flexQAActions As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgIntake As System.Windows.Forms.TabPage
    Friend WithEvents flexIntake As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgAllocation As System.Windows.Forms.TabPage
    Friend WithEvents flexHarvestAllocation As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgFieldDetails As System.Windows.Forms.TabPage
    Friend WithEvents flexFieldDetails As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnGetData As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents grpConsignment As System.Windows.Forms.GroupBox
    Friend WithEvents tpgFieldHistory As System.Windows.Forms.TabPage
    Friend WithEvents flexFieldHistory As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnExportTrace As RentaRio.FlatButton
    Friend WithEvents rdoProduct_DUdate As System.Windows.Forms.RadioButton
    Friend WithEvents rdoPackCode As System.Windows.Forms.RadioButton
    Friend WithEvents txtPackCode As System.Windows.Forms.TextBox
    Friend WithEvents dtpDUDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblStockCode As System.Windows.Forms.Label
    Friend WithEvents cboStockCode As RentaRio.FlatComboBox
    Friend WithEvents lblPackCode As System.Windows.Forms.Label
    Friend WithEvents lblDUDate As System.Windows.Forms.Label
End Class

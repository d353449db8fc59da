<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTraceBarcode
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTraceBarcode))
        Me.grpBarcode = New System.Windows.Forms.GroupBox
        Me.btnPrintLabel = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.txtBarcode = New System.Windows.Forms.TextBox
        Me.btnTrace = New RentaRio.FlatButton
        Me.btnExportTrace = New RentaRio.FlatButton
        Me.flexLabel = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tbcLabel = New System.Windows.Forms.TabControl
        Me.tpgLabel = New System.Windows.Forms.TabPage
        Me.tpgMovements = New System.Windows.Forms.TabPage
        Me.flexMovements = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgLinked = New System.Windows.Forms.TabPage
        Me.flexLinked = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tbpSourceStockCodes = New System.Windows.Forms.TabPage
        Me.flexSourceStockCodes = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgTrace = New System.Windows.Forms.TabPage
        Me.btnPrintTrace = New RentaRio.FlatButton
        Me.tbcTrace = New System.Windows.Forms.TabControl
        Me.tabDispatch = New System.Windows.Forms.TabPage
        Me.flexDispatch = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabOrderAllocation = New System.Windows.Forms.TabPage
        Me.flexOrderAllocation = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabProductionOut = New System.Windows.Forms.TabPage
        Me.flexProductionOut = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabProductionIn = New System.Windows.Forms.TabPage
        Me.flexProductionIn = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabQAActions = New System.Windows.Forms.TabPage
        Me.flexQA = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabAdjustments = New System.Windows.Forms.TabPage
        Me.flexAdjustments = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabIntake = New System.Windows.Forms.TabPage
        Me.flexIntake = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabHarvestAllocation = New System.Windows.Forms.TabPage
        Me.flexAllocation = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabFields = New System.Windows.Forms.TabPage
        Me.flexFields = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabApps = New System.Windows.Forms.TabPage
        Me.flexApps = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabRejects = New System.Windows.Forms.TabPage
        Me.flexRejects = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpBarcode.SuspendLayout()
        CType(Me.flexLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbcLabel.SuspendLayout()
        Me.tpgLabel.SuspendLayout()
        Me.tpgMovements.SuspendLayout()
        CType(Me.flexMovements, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgLinked.SuspendLayout()
        CType(Me.flexLinked, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpSourceStockCodes.SuspendLayout()
        CType(Me.flexSourceStockCodes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgTrace.SuspendLayout()
        Me.tbcTrace.SuspendLayout()
        Me.tabDispatch.SuspendLayout()
        CType(Me.flexDispatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabOrderAllocation.SuspendLayout()
        CType(Me.flexOrderAllocation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabProductionOut.SuspendLayout()
        CType(Me.flexProductionOut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabProductionIn.SuspendLayout()
        CType(Me.flexProductionIn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabQAActions.SuspendLayout()
        CType(Me.flexQA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAdjustments.SuspendLayout()
        CType(Me.flexAdjustments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabIntake.SuspendLayout()
        CType(Me.flexIntake, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabHarvestAllocation.SuspendLayout()
        CType(Me.flexAllocation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabFields.SuspendLayout()
        CType(Me.flexFields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabApps.SuspendLayout()
        CType(Me.flexApps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabRejects.SuspendLayout()
        CType(Me.flexRejects, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpBarcode
        '
        Me.grpBarcode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBarcode.Controls.Add(Me.btnPrintLabel)
        Me.grpBarcode.Controls.Add(Me.btnClose)
        Me.grpBarcode.Controls.Add(Me.txtBarcode)
        Me.grpBarcode.Controls.Add(Me.btnTrace)
        Me.grpBarcode.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpBarcode.Location = New System.Drawing.Point(3, 3)
        Me.grpBarcode.Name = "grpBarcode"
        Me.grpBarcode.Size = New System.Drawing.Size(638, 60)
        Me.grpBarcode.TabIndex = 0
        Me.grpBarcode.TabStop = False
        Me.grpBarcode.Text = "Scan barcode"
        '
        'btnPrintLabel
        '
        Me.btnPrintLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrintLabel.BorderColor = System.Drawing.SystemColors.Control
        Me.btnPrintLabel.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnPrintLabel.Enabled = False
        Me.btnPrintLabel.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrintLabel.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPrintLabel.Location = New System.Drawing.Point(501, 22)
        Me.btnPrintLabel.Name = "btnPrintLabel"
        Me.btnPrintLabel.Size = New System.Drawing.Size(70, 31)
        Me.btnPrintLabel.TabIndex = 3
        Me.btnPrintLabel.TabStop = False
        Me.btnPrintLabel.Text = "Print label"
        Me.btnPrintLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(571, 22)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(62, 31)
        Me.btnClose.TabIndex = 2
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtBarcode
        '
        Me.txtBarcode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBarcode.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBarcode.Location = New System.Drawing.Point(6, 22)
        Me.txtBarcode.Name = "txtBarcode"
        Me.txtBarcode.Size = New System.Drawing.Size(426, 31)
        Me.txtBarcode.TabIndex = 1
        '
        'btnTrace
        '
        Me.btnTrace.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTrace.BorderColor = System.Drawing.SystemColors.Control
        Me.btnTrace.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnTrace.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTrace.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnTrace.Location = New System.Drawing.Point(438, 22)
        Me.btnTrace.Name = "btnTrace"
        Me.btnTrace.Size = New System.Drawing.Size(57, 31)
        Me.btnTrace.TabIndex = 0
        Me.btnTrace.TabStop = False
        Me.btnTrace.Text = "Trace"
        Me.btnTrace.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnExportTrace
        '
        Me.btnExportTrace.BorderColor = System.Drawing.SystemColors.Control
        Me.btnExportTrace.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnExportTrace.Enabled = False
        Me.btnExportTrace.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportTrace.ForeColor = System.Drawing.Color.Green
        Me.btnExportTrace.Location = New System.Drawing.Point(3, 2)
        Me.btnExportTrace.Name = "btnExportTrace"
        Me.btnExportTrace.Size = New System.Drawing.Size(82, 31)
        Me.btnExportTrace.TabIndex = 4
        Me.btnExportTrace.TabStop = False
        Me.btnExportTrace.Text = "Export full trace"
        Me.btnExportTrace.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flexLabel
        '
        Me.flexLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexLabel.ColumnInfo = "0,0,0,0,0,105,Columns:"
        Me.flexLabel.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flexLabel.Location = New System.Drawing.Point(0, 0)
        Me.flexLabel.Name = "flexLabel"
        Me.flexLabel.Rows.Count = 0
        Me.flexLabel.Rows.DefaultSize = 21
        Me.flexLabel.Rows.Fixed = 0
        Me.flexLabel.Size = New System.Drawing.Size(630, 314)
        Me.flexLabel.StyleInfo = resources.GetString("flexLabel.StyleInfo")
        Me.flexLabel.TabIndex = 1
        '
        'tbcLabel
        '
        Me.tbcLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcLabel.Controls.Add(Me.tpgLabel)
        Me.tbcLabel.Controls.Add(Me.tpgMovements)
        Me.tbcLabel.Controls.Add(Me.tpgLinked)
        Me.tbcLabel.Controls.Add(Me.tpgTrace)
        Me.tbcLabel.Controls.Add(Me.tbpSourceStockCodes)
        Me.tbcLabel.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbcLabel.Location = New System.Drawing.Point(3, 69)
        Me.tbcLabel.Name = "tbcLabel"
        Me.tbcLabel.SelectedIndex = 0
        Me.tbcLabel.Size = New System.Drawing.Size(638, 343)
        Me.tbcLabel.TabIndex = 2
        '
        'tpgLabel
        '
        Me.tpgLabel.Controls.Add(Me.flexLabel)
        Me.tpgLabel.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpgLabel.Location = New System.Drawing.Point(4, 25)
        Me.tpgLabel.Name = "tpgLabel"
        Me.tpgLabel.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgLabel.Size = New System.Drawing.Size(630, 314)
        Me.tpgLabel.TabIndex = 0
        Me.tpgLabel.Text = "Label details"
        Me.tpgLabel.UseVisualStyleBackColor = True
        '
        'tpgMovements
        '
        Me.tpgMovements.Controls.Add(Me.flexMovements)
        Me.tpgMovements.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpgMovements.Location = New System.Drawing.Point(4, 25)
        Me.tpgMovements.Name = "tpgMovements"
        Me.tpgMovements.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgMovements.Size = New System.Drawing.Size(630, 314)
        Me.tpgMovements.TabIndex = 1
        Me.tpgMovements.Text = "Stock movements"
        Me.tpgMovements.UseVisualStyleBackColor = True
        '
        'flexMovements
        '
        Me.flexMovements.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexMovements.ColumnInfo = "0,0,0,0,0,105,Columns:"
        Me.flexMovements.Cursor = System.Windows.Forms.Cursors.Default
        Me.flexMovements.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flexMovements.Location = New System.Drawing.Point(0, 0)
        Me.flexMovements.Name = "flexMovements"
        Me.flexMovements.Rows.Count = 0
        Me.flexMovements.Rows.DefaultSize = 21
        Me.flexMovements.Rows.Fixed = 0
        Me.flexMovements.Size = New System.Drawing.Size(626, 311)
        Me.flexMovements.StyleInfo = resources.GetString("flexMovements.StyleInfo")
        Me.flexMovements.TabIndex = 2
        '
        'tpgLinked
        '
        Me.tpgLinked.Controls.Add(Me.flexLinked)
        Me.tpgLinked.Location = New System.Drawing.Point(4, 25)
        Me.tpgLinked.Name = "tpgLinked"
        Me.tpgLinked.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgLinked.Size = New System.Drawing.Size(630, 314)
        Me.tpgLinked.TabIndex = 3
        Me.tpgLinked.Text = "Linked barcodes"
        Me.tpgLinked.UseVisualStyleBackColor = True
        '
        'flexLinked
        '
        Me.flexLinked.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexLinked.ColumnInfo = "0,0,0,0,0,105,Columns:"
        Me.flexLinked.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flexLinked.Location = New System.Drawing.Point(0, 0)
        Me.flexLinked.Name = "flexLinked"
        Me.flexLinked.Rows.Count = 0
        Me.flexLinked.Rows.DefaultSize = 21
        Me.flexLinked.Rows.Fixed = 0
        Me.flexLinked.Size = New System.Drawing.Size(627, 311)
        Me.flexLinked.StyleInfo = resources.GetString("flexLinked.StyleInfo")
        Me.flexLinked.TabIndex = 4
        Me.flexLinked.Tag = "QRY_Trace_BarcodeLinked"
        '
        'tbpSourceStockCodes
        '
        Me.tbpSourceStockCodes.Controls.Add(Me.flexSourceStockCodes)
        Me.tbpSourceStockCodes.Location = New System.Drawing.Point(4, 25)
        Me.tbpSourceStockCodes.Name = "tbpSourceStockCodes"
        Me.tbpSourceStockCodes.Size = New System.Drawing.Size(630, 314)
        Me.tbpSourceStockCodes.TabIndex = 5
        Me.tbpSourceStockCodes.Text = "Source Stock Codes"
        Me.tbpSourceStockCodes.UseVisualStyleBackColor = True
        '
        'flexSourceStockCodes
        '
        Me.flexSourceStockCodes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexSourceStockCodes.ColumnInfo = "0,0,0,0,0,105,Columns:"
        Me.flexSourceStockCodes.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flexSourceStockCodes.Location = New System.Drawing.Point(2, 2)
        Me.flexSourceStockCodes.Name = "flexSourceStockCodes"
        Me.flexSourceStockCodes.Rows.Count = 0
        Me.flexSourceStockCodes.Rows.DefaultSize = 21
        Me.flexSourceStockCodes.Rows.Fixed = 0
        Me.flexSourceStockCodes.Size = New System.Drawing.Size(627, 311)
        Me.flexSourceStockCodes.StyleInfo = resources.GetString("flexSourceStockCodes.StyleInfo")
        Me.flexSourceStockCodes.TabIndex = 5
        Me.flexSourceStockCodes.Tag = "QRY_Trace_BarcodeSourceStockCodes"
        '
        'tpgTrace
        '
        Me.tpgTrace.Controls.Add(Me.btnPrintTrace)
        Me.tpgTrace.Controls.Add(Me.btnExportTrace)
        Me.tpgTrace.Controls.Add(Me.tbcTrace)
        Me.tpgTrace.Location = New System.Drawing.Point(4, 25)
        Me.tpgTrace.Name = "tpgTrace"
        Me.tpgTrace.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgTrace.Size = New System.Drawing.Size(630, 314)
        Me.tpgTrace.TabIndex = 4
        Me.tpgTrace.Text = "Full trace"
        Me.tpgTrace.UseVisualStyleBackColor = True
        '
        'btnPrintTrace
        '
        Me.btnPrintTrace.BorderColor = System.Drawing.SystemColors.Control
        Me.btnPrintTrace.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnPrintTrace.Enabled = False
        Me.btnPrintTrace.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrintTrace.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPrintTrace.Location = New System.Drawing.Point(91, 2)
        Me.btnPrintTrace.Name = "btnPrintTrace"
        Me.btnPrintTrace.Size = New System.Drawing.Size(82, 31)
        Me.btnPrintTrace.TabIndex = 5
        Me.btnPrintTrace.TabStop = False
        Me.btnPrintTrace.Text = "Print Trace Report"
        Me.btnPrintTrace.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbcTrace
        '
        Me.tbcTrace.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcTrace.Controls.Add(Me.tabDispatch)
        Me.tbcTrace.Controls.Add(Me.tabOrderAllocation)
        Me.tbcTrace.Controls.Add(Me.tabProductionOut)
        Me.tbcTrace.Controls.Add(Me.tabProductionIn)
        Me.tbcTrace.Controls.Add(Me.tabQAActions)
        Me.tbcTrace.Controls.Add(Me.tabAdjustments)
        Me.tbcTrace.Controls.Add(Me.tabIntake)
        Me.tbcTrace.Controls.Add(Me.tabHarvestAllocation)
        Me.tbcTrace.Controls.Add(Me.tabFields)
        Me.tbcTrace.Controls.Add(Me.tabApps)
        Me.tbcTrace.Controls.Add(Me.tabRejects)
        Me.tbcTrace.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbcTrace.Location = New System.Drawing.Point(3, 37)
        Me.tbcTrace.Name = "tbcTrace"
        Me.tbcTrace.SelectedIndex = 0
        Me.tbcTrace.Size = New System.Drawing.Size(626, 274)
        Me.tbcTrace.TabIndex = 0
        '
        'tabDispatch
        '
        Me.tabDispatch.Controls.Add(Me.flexDispatch)
        Me.tabDispatch.Location = New System.Drawing.Point(4, 22)
        Me.tabDispatch.Name = "tabDispatch"
        Me.tabDispatch.Padding = New System.Windows.Forms.Padding(3)
        Me.tabDispatch.Size = New System.Drawing.Size(618, 248)
        Me.tabDispatch.TabIndex = 1
        Me.tabDispatch.Text = "Dispatch"
        Me.tabDispatch.UseVisualStyleBackColor = True
        '
        'flexDispatch
        '
        Me.flexDispatch.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexDispatch.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexDispatch.Location = New System.Drawing.Point(0, 0)
        Me.flexDispatch.Name = "flexDispatch"
        Me.flexDispatch.Rows.Count = 0
        Me.flexDispatch.Rows.DefaultSize = 20
        Me.flexDispatch.Rows.Fixed = 0
        Me.flexDispatch.Size = New System.Drawing.Size(619, 248)
        Me.flexDispatch.StyleInfo = resources.GetString("flexDispatch.StyleInfo")
        Me.flexDispatch.TabIndex = 4
        Me.flexDispatch.Tag = "QRY_Trace_BarcodeDispatch"
        '
        'tabOrderAllocation
        '
        Me.tabOrderAllocation.Controls.Add(Me.flexOrderAllocation)
        Me.tabOrderAllocation.Location = New System.Drawing.Point(4, 22)
        Me.tabOrderAllocation.Name = "tabOrderAllocation"
        Me.tabOrderAllocation.Size = New System.Drawing.Size(618, 248)
        Me.tabOrderAllocation.TabIndex = 9
        Me.tabOrderAllocation.Text = "Order Allocation"
        Me.tabOrderAllocation.UseVisualStyleBackColor = True
        '
        'flexOrderAllocation
        '
        Me.flexOrderAllocation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexOrderAllocation.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexOrderAllocation.Location = New System.Drawing.Point(0, 0)
        Me.flexOrderAllocation.Name = "flexOrderAllocation"
        Me.flexOrderAllocation.Rows.Count = 0
        Me.flexOrderAllocation.Rows.DefaultSize = 20
        Me.flexOrderAllocation.Rows.Fixed = 0
        Me.flexOrderAllocation.Size = New System.Drawing.Size(619, 248)
        Me.flexOrderAllocation.StyleInfo = resources.GetString("flexOrderAllocation.StyleInfo")
        Me.flexOrderAllocation.TabIndex = 5
        Me.flexOrderAllocation.Tag = "QRY_Trace_BarcodeOrderAllocation"
        '
        'tabProductionOut
        '
        Me.tabProductionOut.Controls.Add(Me.flexProductionOut)
        Me.tabProductionOut.Location = New System.Drawing.Point(4, 22)
        Me.tabProductionOut.Name = "tabProductionOut"
        Me.tabProductionOut.Padding = New System.Windows.Forms.Padding(3)
        Me.tabProductionOut.Size = New System.Drawing.Size(618, 248)
        Me.tabProductionOut.TabIndex = 2
        Me.tabProductionOut.Text = "Production output"
        Me.tabProductionOut.UseVisualStyleBackColor = True
        '
        'flexProductionOut
        '
        Me.flexProductionOut.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexProductionOut.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexProductionOut.Location = New System.Drawing.Point(0, 0)
        Me.flexProductionOut.Name = "flexProductionOut"
        Me.flexProductionOut.Rows.Count = 0
        Me.flexProductionOut.Rows.DefaultSize = 20
        Me.flexProductionOut.Rows.Fixed = 0
        Me.flexProductionOut.Size = New System.Drawing.Size(619, 248)
        Me.flexProductionOut.StyleInfo = resources.GetString("flexProductionOut.StyleInfo")
        Me.flexProductionOut.TabIndex = 5
        Me.flexProductionOut.Tag = "QRY_Trace_BarcodeProductionOut"
        '
        'tabProductionIn
        '
        Me.tabProductionIn.Controls.Add(Me.flexProductionIn)
        Me.tabProductionIn.Location = New System.Drawing.Point(4, 22)
        Me.tabProductionIn.Name = "tabProductionIn"
        Me.tabProductionIn.Size = New System.Drawing.Size(618, 248)
        Me.tabProductionIn.TabIndex = 3
        Me.tabProductionIn.Text = "Production input"
        Me.tabProductionIn.UseVisualStyleBackColor = True
        '
        'flexProductionIn
        '
        Me.flexProductionIn.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexProductionIn.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexProductionIn.Location = New System.Drawing.Point(0, 0)
        Me.flexProductionIn.Name = "flexProductionIn"
        Me.flexProductionIn.Rows.Count = 0
        Me.flexProductionIn.Rows.DefaultSize = 20
        Me.flexProductionIn.Rows.Fixed = 0
        Me.flexProductionIn.Size = New System.Drawing.Size(619, 248)
        Me.flexProductionIn.StyleInfo = resources.GetString("flexProductionIn.StyleInfo")
        Me.flexProductionIn.TabIndex = 5
        Me.flexProductionIn.Tag = "QRY_Trace_BarcodeProductionIn"
        '
        'tabQAActions
        '
        Me.tabQAActions.Controls.Add(Me.flexQA)
        Me.tabQAActions.Location = New System.Drawing.Point(4, 22)
        Me.tabQAActions.Name = "tabQAActions"
        Me.tabQAActions.Padding = New System.Windows.Forms.Padding(3)
        Me.tabQAActions.Size = New System.Drawing.Size(618, 248)
        Me.tabQAActions.TabIndex = 0
        Me.tabQAActions.Text = "QA Actions"
        Me.tabQAActions.UseVisualStyleBackColor = True
        '
        'flexQA
        '
        Me.flexQA.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexQA.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexQA.Location = New System.Drawing.Point(-1, 0)
        Me.flexQA.Name = "flexQA"
        Me.flexQA.Rows.Count = 0
        Me.flexQA.Rows.DefaultSize = 20
        Me.flexQA.Rows.Fixed = 0
        Me.flexQA.Size = New System.Drawing.Size(619, 248)
        Me.flexQA.StyleInfo = resources.GetString("flexQA.StyleInfo")
        Me.flexQA.TabIndex = 3
        Me.flexQA.Tag = "QRY_Trace_BarcodeQA"
        '
        'tabAdjustments
        '
        Me.tabAdjustments.Controls.Add(Me.flexAdjustments)
        Me.tabAdjustments.Location = New System.Drawing.Point(4, 22)
        Me.tabAdjustments.Name = "tabAdjustments"
        Me.tabAdjustments.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAdjustments.Size = New System.Drawing.Size(618, 248)
        Me.tabAdjustments.TabIndex = 4
        Me.tabAdjustments.Text = "Stock adjustments"
        Me.tabAdjustments.UseVisualStyleBackColor = True
        '
        'flexAdjustments
        '
        Me.flexAdjustments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexAdjustments.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexAdjustments.Location = New System.Drawing.Point(0, 0)
        Me.flexAdjustments.Name = "flexAdjustments"
        Me.flexAdjustments.Rows.Count = 0
        Me.flexAdjustments.Rows.DefaultSize = 20
        Me.flexAdjustments.Rows.Fixed = 0
        Me.flexAdjustments.Size = New System.Drawing.Size(619, 248)
        Me.flexAdjustments.StyleInfo = resources.GetString("flexAdjustments.StyleInfo")
        Me.flexAdjustments.TabIndex = 4
        Me.flexAdjustments.Tag = "QRY_Trace_BarcodeAdjustments"
        '
        'tabIntake
        '
        Me.tabIntake.Controls.Add(Me.flexIntake)
        Me.tabIntake.Location = New System.Drawing.Point(4, 22)
        Me.tabIntake.Name = "tabIntake"
        Me.tabIntake.Size = New System.Drawing.Size(618, 248)
        Me.tabIntake.TabIndex = 5
        Me.tabIntake.Text = "Goods Intake"
        Me.tabIntake.UseVisualStyleBackColor = True
        '
        'flexIntake
        '
        Me.flexIntake.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexIntake.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexIntake.Location = New System.Drawing.Point(0, 0)
        Me.flexIntake.Name = "flexIntake"
        Me.flexIntake.Rows.Count = 0
        Me.flexIntake.Rows.DefaultSize = 20
        Me.flexIntake.Rows.Fixed = 0
        Me.flexIntake.Size = New System.Drawing.Size(619, 248)
        Me.flexIntake.StyleInfo = resources.GetString("flexIntake.StyleInfo")
        Me.flexIntake.TabIndex = 5
        Me.flexIntake.Tag = "QRY_Trace_BarcodeIntake"
        '
        'tabHarvestAllocation
        '
        Me.tabHarvestAllocation.Controls.Add(Me.flexAllocation)
        Me.tabHarvestAllocation.Location = New System.Drawing.Point(4, 22)
        Me.tabHarvestAllocation.Name = "tabHarvestAllocation"
        Me.tabHarvestAllocation.Size = New System.Drawing.Size(618, 248)
        Me.tabHarvestAllocation.TabIndex = 6
        Me.tabHarvestAllocation.Text = "Harvest allocation"
        Me.tabHarvestAllocation.UseVisualStyleBackColor = True
        '
        'flexAllocation
        '
        Me.flexAllocation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexAllocation.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexAllocation.Location = New System.Drawing.Point(0, 0)
        Me.flexAllocation.Name = "flexAllocation"
        Me.flexAllocation.Rows.Count = 0
        Me.flexAllocation.Rows.DefaultSize = 20
        Me.flexAllocation.Rows.Fixed = 0
        Me.flexAllocation.Size = New System.Drawing.Size(619, 248)
        Me.flexAllocation.StyleInfo = resources.GetString("flexAllocation.StyleInfo")
        Me.flexAllocation.TabIndex = 6
        Me.flexAllocation.Tag = "QRY_Trace_BarcodeAllocation"
        '
        'tabFields
        '
        Me.tabFields.Controls.Add(Me.flexFields)
        Me.tabFields.Location = New System.Drawing.Point(4, 22)
        Me.tabFields.Name = "tabFields"
        Me.tabFields.Size = New System.Drawing.Size(618, 248)
        Me.tabFields.TabIndex = 7
        Me.tabFields.Text = "Field details"
        Me.tabFields.UseVisualStyleBackColor = True
        '
        'flexFields
        '
        Me.flexFields.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexFields.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexFields.Location = New System.Drawing.Point(0, 0)
        Me.flexFields.Name = "flexFields"
        Me.flexFields.Rows.Count = 0
        Me.flexFields.Rows.DefaultSize = 20
        Me.flexFields.Rows.Fixed = 0
        Me.flexFields.Size = New System.Drawing.Size(619, 248)
        Me.flexFields.StyleInfo = resources.GetString("flexFields.StyleInfo")
        Me.flexFields.TabIndex = 7
        Me.flexFields.TabStop = False
        Me.flexFields.Tag = "QRY_Trace_BarcodeFieldDetails"
        '
        'tabApps
        '
        Me.tabApps.Controls.Add(Me.flexApps)
        Me.tabApps.Location = New System.Drawing.Point(4, 22)
        Me.tabApps.Name = "tabApps"
        Me.tabApps.Size = New System.Drawing.Size(618, 248)
        Me.tabApps.TabIndex = 8
        Me.tabApps.Text = "Field History"
        Me.tabApps.UseVisualStyleBackColor = True
        '
        'flexApps
        '
        Me.flexApps.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexApps.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexApps.Location = New System.Drawing.Point(0, 0)
        Me.flexApps.Name = "flexApps"
        Me.flexApps.Rows.Count = 0
        Me.flexApps.Rows.DefaultSize = 20
        Me.flexApps.Rows.Fixed = 0
        Me.flexApps.Size = New System.Drawing.Size(619, 248)
        Me.flexApps.StyleInfo = resources.GetString("flexApps.StyleInfo")
        Me.flexApps.TabIndex = 8
        Me.flexApps.TabStop = False
        Me.flexApps.Tag = "QRY_Trace_BarcodeFieldHistory"
        '
        'tabRejects
        '
        Me.tabRejects.Controls.Add(Me.flexRejects)
        Me.tabRejects.Location = New System.Drawing.Point(4, 22)
        Me.tabRejects.Name = "tabRejects"
        Me.tabRejects.Size = New System.Drawing.Size(618, 248)
        Me.tabRejects.TabIndex = 10
        Me.tabRejects.Text = "Rejects"
        Me.tabRejects.UseVisualStyleBackColor = True
        '
        'flexRejects
        '
        Me.flexRejects.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexRejects.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexRejects.Location = New System.Drawing.Point(0, 0)
        Me.flexRejects.Name = "flexRejects"
        Me.flexRejects.Rows.Count = 0
        Me.flexRejects.Rows.DefaultSize = 20
        Me.flexRejects.Rows.Fixed = 0
        Me.flexRejects.Size = New System.Drawing.Size(619, 248)
        Me.flexRejects.StyleInfo = resources.GetString("flexRejects.StyleInfo")
        Me.flexRejects.TabIndex = 9
        Me.flexRejects.TabStop = False
        Me.flexRejects.Tag = "QRY_Trace_BarcodeRejects"
        '
        'frmTraceBarcode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(645, 416)
        Me.Controls.Add(Me.tbcLabel)
        Me.Controls.Add(Me.grpBarcode)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmTraceBarcode"
        Me.ShowInTaskbar = False
        Me.Text = "Trace Barcode"
        Me.grpBarcode.ResumeLayout(False)
        Me.grpBarcode.PerformLayout()
        CType(Me.flexLabel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbcLabel.ResumeLayout(False)
        Me.tpgLabel.ResumeLayout(False)
        Me.tpgMovements.ResumeLayout(False)
        CType(Me.flexMovements, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgLinked.ResumeLayout(False)
        CType(Me.flexLinked, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpSourceStockCodes.ResumeLayout(False)
        CType(Me.flexSourceStockCodes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgTrace.ResumeLayout(False)
        Me.tbcTrace.ResumeLayout(False)
        Me.tabDispatch.ResumeLayout(False)
        CType(Me.flexDispatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabOrderAllocation.ResumeLayout(False)
        CType(Me.flexOrderAllocation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabProductionOut.ResumeLayout(False)
        CType(Me.flexProductionOut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabProductionIn.ResumeLayout(False)
        CType(Me.flexProductionIn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabQAActions.ResumeLayout(False)
        CType(Me.flexQA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAdjustments.ResumeLayout(False)
        CType(Me.flexAdjustments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabIntake.ResumeLayout(False)
        CType(Me.flexIntake, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabHarvestAllocation.ResumeLayout(False)
        CType(Me.flexAllocation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabFields.ResumeLayout(False)
        CType(Me.flexFields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabApps.ResumeLayout(False)
        CType(Me.flexApps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabRejects.ResumeLayout(False)
        CType(Me.flexRejects, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpBarcode As System.Windows.Forms.GroupBox
    Friend WithEvents txtBarcode As System.Windows.Forms.TextBox
    Friend WithEvents btnTrace As RentaRio.FlatButton
    Friend WithEvents flexLabel As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents tbcLabel As System.Windows.Forms.TabControl
    Friend WithEvents tpgLabel As System.Windows.Forms.TabPage
    Friend WithEvents tpgMovements As System.Windows.Forms.TabPage
    Friend WithEvents flexMovements As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents flexQA As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgLinked As System.Windows.Forms.TabPage
    Friend WithEvents flexLinked As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnPrintLabel As RentaRio.FlatButton
    Friend WithEvents tpgTrace As System.Windows.Forms.TabPage
    Friend WithEvents tbcTrace As System.Windows.Forms.TabControl
    Friend WithEvents tabQAActions As System.Windows.Forms.TabPage
    Friend WithEvents tabDispatch As System.Windows.Forms.TabPage
    Friend WithEvents flexDispatch As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tabProductionOut As System.Windows.Forms.TabPage
    Friend WithEvents flexProductionOut As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tabProductionIn As System.Windows.Forms.TabPage
    Friend WithEvents flexProductionIn As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tabAdjustments As System.Windows.Forms.TabPage
    Friend WithEvents flexAdjustments As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tabIntake As System.Windows.Forms.TabPage
    Friend WithEvents flexIntake As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tabHarvestAllocation As System.Windows.Forms.TabPage
    Friend WithEvents flexAllocation As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tabFields As System.Windows.Forms.TabPage
    Friend WithEvents flexFields As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnExportTrace As RentaRio.FlatButton
    Friend WithEvents btnPrintTrace As RentaRio.FlatButton
    Friend WithEvents tabApps As System.Windows.Forms.TabPage
    Friend WithEvents flexApps As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tabOrderAllocation As System.Windows.Forms.TabPage
    Friend WithEvents flexOrderAllocation As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tabRejects As System.Windows.Forms.TabPage
    Friend WithEvents flexRejects As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tbpSourceStockCodes As System.Windows.Forms.TabPage
    Friend WithEvents flexSourceStockCodes As C1.Win.C1FlexGrid.C1FlexGrid
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSupplierGrowthCurve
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSupplierGrowthCurve))
        Me.tbcGC = New System.Windows.Forms.TabControl
        Me.tpgGrid = New System.Windows.Forms.TabPage
        Me.flexGC = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgChart = New System.Windows.Forms.TabPage
        Me.chartGC = New C1.Win.C1Chart.C1Chart
        Me.grpSelect = New System.Windows.Forms.GroupBox
        Me.lblStockCode = New System.Windows.Forms.Label
        Me.cboSelectStockCode = New RentaRio.FlatComboBox
        Me.cboSelectSupplier = New RentaRio.FlatComboBox
        Me.lblSupplier = New System.Windows.Forms.Label
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnPrint = New RentaRio.FlatButton
        Me.btnFill = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.tbcGC.SuspendLayout()
        Me.tpgGrid.SuspendLayout()
        CType(Me.flexGC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgChart.SuspendLayout()
        CType(Me.chartGC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSelect.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbcGC
        '
        Me.tbcGC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbcGC.Controls.Add(Me.tpgGrid)
        Me.tbcGC.Controls.Add(Me.tpgChart)
        Me.tbcGC.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tbcGC.Location = New System.Drawing.Point(3, 94)
        Me.tbcGC.Name = "tbcGC"
        Me.tbcGC.SelectedIndex = 0
        Me.tbcGC.Size = New System.Drawing.Size(624, 214)
        Me.tbcGC.TabIndex = 37
        '
        'tpgGrid
        '
        Me.tpgGrid.Controls.Add(Me.flexGC)
        Me.tpgGrid.Location = New System.Drawing.Point(4, 22)
        Me.tpgGrid.Name = "tpgGrid"
        Me.tpgGrid.Size = New System.Drawing.Size(616, 188)
        Me.tpgGrid.TabIndex = 0
        Me.tpgGrid.Text = "Data"
        '
        'flexGC
        '
        Me.flexGC.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexGC.Cursor = System.Windows.Forms.Cursors.Default
        Me.flexGC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexGC.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexGC.Location = New System.Drawing.Point(0, 0)
        Me.flexGC.Name = "flexGC"
        Me.flexGC.Rows.Count = 0
        Me.flexGC.Rows.DefaultSize = 18
        Me.flexGC.Rows.Fixed = 0
        Me.flexGC.Size = New System.Drawing.Size(616, 188)
        Me.flexGC.StyleInfo = resources.GetString("flexGC.StyleInfo")
        Me.flexGC.TabIndex = 0
        '
        'tpgChart
        '
        Me.tpgChart.Controls.Add(Me.chartGC)
        Me.tpgChart.Location = New System.Drawing.Point(4, 22)
        Me.tpgChart.Name = "tpgChart"
        Me.tpgChart.Size = New System.Drawing.Size(616, 188)
        Me.tpgChart.TabIndex = 1
        Me.tpgChart.Text = "Chart"
        '
        'chartGC
        '
        Me.chartGC.BackColor = System.Drawing.Color.White
        Me.chartGC.DataSource = Nothing
        Me.chartGC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chartGC.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chartGC.Location = New System.Drawing.Point(0, 0)
        Me.chartGC.Name = "chartGC"
        Me.chartGC.PropBag = resources.GetString("chartGC.PropBag")
        Me.chartGC.Size = New System.Drawing.Size(616, 188)
        Me.chartGC.TabIndex = 0
        '
        'grpSelect
        '
        Me.grpSelect.Controls.Add(Me.dtpTo)
        Me.grpSelect.Controls.Add(Me.dtpFrom)
        Me.grpSelect.Controls.Add(Me.lblTo)
        Me.grpSelect.Controls.Add(Me.lblFrom)
        Me.grpSelect.Controls.Add(Me.lblStockCode)
        Me.grpSelect.Controls.Add(Me.cboSelectStockCode)
        Me.grpSelect.Controls.Add(Me.cboSelectSupplier)
        Me.grpSelect.Controls.Add(Me.lblSupplier)
        Me.grpSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSelect.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.grpSelect.ForeColor = System.Drawing.Color.MidnightBlue
        Me.grpSelect.Location = New System.Drawing.Point(3, 2)
        Me.grpSelect.Name = "grpSelect"
        Me.grpSelect.Size = New System.Drawing.Size(356, 86)
        Me.grpSelect.TabIndex = 36
        Me.grpSelect.TabStop = False
        Me.grpSelect.Text = "Select"
        '
        'lblStockCode
        '
        Me.lblStockCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblStockCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStockCode.Location = New System.Drawing.Point(25, 16)
        Me.lblStockCode.Name = "lblStockCode"
        Me.lblStockCode.Size = New System.Drawing.Size(79, 15)
        Me.lblStockCode.TabIndex = 30
        Me.lblStockCode.Text = "Stock Code"
        Me.lblStockCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboSelectStockCode
        '
        Me.cboSelectStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.CustomBorder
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
        Me.cboSelectStockCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboSelectStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSelectStockCode.GridLineHorizontal = False
        Me.cboSelectStockCode.GridLineVertical = False
        Me.cboSelectStockCode.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboSelectStockCode.HighlightBorderOnMouseEvents = True
        Me.cboSelectStockCode.LimitToList = True
        Me.cboSelectStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboSelectStockCode.Location = New System.Drawing.Point(110, 12)
        Me.cboSelectStockCode.ManagingFastMouseMoving = True
        Me.cboSelectStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboSelectStockCode.Name = "cboSelectStockCode"
        Me.cboSelectStockCode.NormalBorderColor = System.Drawing.Color.Black
        Me.cboSelectStockCode.Size = New System.Drawing.Size(237, 22)
        Me.cboSelectStockCode.TabIndex = 28
        '
        'cboSelectSupplier
        '
        Me.cboSelectSupplier.BorderStyle = RentaRio.FlatComboBox.BorderType.CustomBorder
        Me.cboSelectSupplier.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSelectSupplier.ColumnNum = 1
        Me.cboSelectSupplier.ColumnWidth = "121"
        Me.cboSelectSupplier.DisplayMember = "Text"
        Me.cboSelectSupplier.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSelectSupplier.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboSelectSupplier.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSelectSupplier.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSelectSupplier.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboSelectSupplier.DropDownWidth = 141
        Me.cboSelectSupplier.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboSelectSupplier.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSelectSupplier.GridLineHorizontal = False
        Me.cboSelectSupplier.GridLineVertical = False
        Me.cboSelectSupplier.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboSelectSupplier.HighlightBorderOnMouseEvents = True
        Me.cboSelectSupplier.LimitToList = True
        Me.cboSelectSupplier.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboSelectSupplier.Location = New System.Drawing.Point(110, 36)
        Me.cboSelectSupplier.ManagingFastMouseMoving = True
        Me.cboSelectSupplier.ManagingFastMouseMovingInterval = 30
        Me.cboSelectSupplier.Name = "cboSelectSupplier"
        Me.cboSelectSupplier.NormalBorderColor = System.Drawing.Color.Black
        Me.cboSelectSupplier.Size = New System.Drawing.Size(237, 22)
        Me.cboSelectSupplier.TabIndex = 29
        '
        'lblSupplier
        '
        Me.lblSupplier.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblSupplier.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSupplier.Location = New System.Drawing.Point(28, 38)
        Me.lblSupplier.Name = "lblSupplier"
        Me.lblSupplier.Size = New System.Drawing.Size(76, 18)
        Me.lblSupplier.TabIndex = 31
        Me.lblSupplier.Text = "Supplier"
        Me.lblSupplier.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnPrint)
        Me.grpButtons.Controls.Add(Me.btnFill)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(387, 2)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(240, 50)
        Me.grpButtons.TabIndex = 35
        Me.grpButtons.TabStop = False
        '
        'btnPrint
        '
        Me.btnPrint.BorderColor = System.Drawing.SystemColors.Control
        Me.btnPrint.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnPrint.Enabled = False
        Me.btnPrint.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnPrint.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPrint.Location = New System.Drawing.Point(76, 9)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(80, 38)
        Me.btnPrint.TabIndex = 5
        Me.btnPrint.TabStop = False
        Me.btnPrint.Text = "Print Chart"
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnFill
        '
        Me.btnFill.BorderColor = System.Drawing.SystemColors.Control
        Me.btnFill.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnFill.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnFill.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnFill.Location = New System.Drawing.Point(4, 9)
        Me.btnFill.Name = "btnFill"
        Me.btnFill.Size = New System.Drawing.Size(72, 38)
        Me.btnFill.TabIndex = 4
        Me.btnFill.TabStop = False
        Me.btnFill.Text = "Get Data"
        Me.btnFill.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(156, 9)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 38)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dtpTo
        '
        Me.dtpTo.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(244, 59)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(103, 21)
        Me.dtpTo.TabIndex = 35
        '
        'dtpFrom
        '
        Me.dtpFrom.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(110, 59)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(103, 21)
        Me.dtpFrom.TabIndex = 34
        '
        'lblTo
        '
        Me.lblTo.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTo.Location = New System.Drawing.Point(207, 62)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(31, 14)
        Me.lblTo.TabIndex = 33
        Me.lblTo.Text = "to"
        Me.lblTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFrom
        '
        Me.lblFrom.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblFrom.Location = New System.Drawing.Point(2, 62)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(102, 14)
        Me.lblFrom.TabIndex = 32
        Me.lblFrom.Text = "Harvested from"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmSupplierGrowthCurve
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(632, 310)
        Me.Controls.Add(Me.tbcGC)
        Me.Controls.Add(Me.grpSelect)
        Me.Controls.Add(Me.grpButtons)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmSupplierGrowthCurve"
        Me.ShowInTaskbar = False
        Me.Text = "View Supplier Growth Curve"
        Me.tbcGC.ResumeLayout(False)
        Me.tpgGrid.ResumeLayout(False)
        CType(Me.flexGC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgChart.ResumeLayout(False)
        CType(Me.chartGC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSelect.ResumeLayout(False)
        Me.grpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbcGC As System.Windows.Forms.TabControl
    Friend WithEvents tpgGrid As System.Windows.Forms.TabPage
    Friend WithEvents flexGC As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgChart As System.Windows.Forms.TabPage
    Friend WithEvents chartGC As C1.Win.C1Chart.C1Chart
    Friend WithEvents grpSelect As System.Windows.Forms.GroupBox
    Friend WithEvents lblStockCode As System.Windows.Forms.Label
    Friend WithEvents cboSelectStockCode As RentaRio.FlatComboBox
    Friend WithEvents cboSelectSupplier As RentaRio.FlatComboBox
    Friend WithEvents lblSupplier As System.Windows.Forms.Label
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnPrint As RentaRio.FlatButton
    Friend WithEvents btnFill As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSupplyGrowthCurve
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSupplyGrowthCurve))
        Me.tbcGC = New System.Windows.Forms.TabControl
        Me.tpgGrid = New System.Windows.Forms.TabPage
        Me.flexGC = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgChart = New System.Windows.Forms.TabPage
        Me.chartGC = New C1.Win.C1Chart.C1Chart
        Me.grpSelect = New System.Windows.Forms.GroupBox
        Me.lblStockCode = New System.Windows.Forms.Label
        Me.cboSelectStockCode = New RentaRio.FlatComboBox
        Me.cboSelectRegion = New RentaRio.FlatComboBox
        Me.lblRegion = New System.Windows.Forms.Label
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnPrint = New RentaRio.FlatButton
        Me.btnFill = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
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
        Me.tbcGC.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcGC.Controls.Add(Me.tpgGrid)
        Me.tbcGC.Controls.Add(Me.tpgChart)
        Me.tbcGC.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tbcGC.Location = New System.Drawing.Point(3, 72)
        Me.tbcGC.Name = "tbcGC"
        Me.tbcGC.SelectedIndex = 0
        Me.tbcGC.Size = New System.Drawing.Size(663, 317)
        Me.tbcGC.TabIndex = 37
        '
        'tpgGrid
        '
        Me.tpgGrid.Controls.Add(Me.flexGC)
        Me.tpgGrid.Location = New System.Drawing.Point(4, 22)
        Me.tpgGrid.Name = "tpgGrid"
        Me.tpgGrid.Size = New System.Drawing.Size(655, 291)
        Me.tpgGrid.TabIndex = 0
        Me.tpgGrid.Text = "Data"
        '
        'flexGC
        '
        Me.flexGC.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexGC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexGC.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexGC.Location = New System.Drawing.Point(0, 0)
        Me.flexGC.Name = "flexGC"
        Me.flexGC.Rows.Count = 0
        Me.flexGC.Rows.DefaultSize = 18
        Me.flexGC.Rows.Fixed = 0
        Me.flexGC.Size = New System.Drawing.Size(655, 291)
        Me.flexGC.StyleInfo = resources.GetString("flexGC.StyleInfo")
        Me.flexGC.TabIndex = 0
        '
        'tpgChart
        '
        Me.tpgChart.Controls.Add(Me.chartGC)
        Me.tpgChart.Location = New System.Drawing.Point(4, 22)
        Me.tpgChart.Name = "tpgChart"
        Me.tpgChart.Size = New System.Drawing.Size(655, 291)
        Me.tpgChart.TabIndex = 1
        Me.tpgChart.Text = "Chart"
        '
        'chartGC
        '
        Me.chartGC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chartGC.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.chartGC.Location = New System.Drawing.Point(0, 0)
        Me.chartGC.Name = "chartGC"
        Me.chartGC.PropBag = resources.GetString("chartGC.PropBag")
        Me.chartGC.Size = New System.Drawing.Size(655, 291)
        Me.chartGC.TabIndex = 0
        '
        'grpSelect
        '
        Me.grpSelect.Controls.Add(Me.lblStockCode)
        Me.grpSelect.Controls.Add(Me.cboSelectStockCode)
        Me.grpSelect.Controls.Add(Me.cboSelectRegion)
        Me.grpSelect.Controls.Add(Me.lblRegion)
        Me.grpSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSelect.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.grpSelect.ForeColor = System.Drawing.Color.MidnightBlue
        Me.grpSelect.Location = New System.Drawing.Point(3, 2)
        Me.grpSelect.Name = "grpSelect"
        Me.grpSelect.Size = New System.Drawing.Size(338, 64)
        Me.grpSelect.TabIndex = 36
        Me.grpSelect.TabStop = False
        Me.grpSelect.Text = "Select"
        '
        'lblStockCode
        '
        Me.lblStockCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblStockCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStockCode.Location = New System.Drawing.Point(20, 16)
        Me.lblStockCode.Name = "lblStockCode"
        Me.lblStockCode.Size = New System.Drawing.Size(79, 15)
        Me.lblStockCode.TabIndex = 30
        Me.lblStockCode.Text = "Stock Code"
        Me.lblStockCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboSelectStockCode
        '
        Me.cboSelectStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.FLAT
        Me.cboSelectStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSelectStockCode.ColumnNum = 1
        Me.cboSelectStockCode.ColumnWidth = "121"
        Me.cboSelectStockCode.DisplayMember = "Text"
        Me.cboSelectStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSelectStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSelectStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSelectStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboSelectStockCode.DropDownWidth = 141
        Me.cboSelectStockCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboSelectStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSelectStockCode.GridLineHorizontal = False
        Me.cboSelectStockCode.GridLineVertical = False
        Me.cboSelectStockCode.LimitToList = True
        Me.cboSelectStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.ListSource
        Me.cboSelectStockCode.Location = New System.Drawing.Point(100, 12)
        Me.cboSelectStockCode.ManagingFastMouseMoving = True
        Me.cboSelectStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboSelectStockCode.Name = "cboSelectStockCode"
        Me.cboSelectStockCode.Size = New System.Drawing.Size(231, 22)
        Me.cboSelectStockCode.TabIndex = 28
        '
        'cboSelectRegion
        '
        Me.cboSelectRegion.BorderStyle = RentaRio.FlatComboBox.BorderType.FLAT
        Me.cboSelectRegion.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSelectRegion.ColumnNum = 1
        Me.cboSelectRegion.ColumnWidth = "121"
        Me.cboSelectRegion.DisplayMember = "Text"
        Me.cboSelectRegion.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSelectRegion.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSelectRegion.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSelectRegion.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboSelectRegion.DropDownWidth = 141
        Me.cboSelectRegion.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboSelectRegion.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSelectRegion.GridLineHorizontal = False
        Me.cboSelectRegion.GridLineVertical = False
        Me.cboSelectRegion.LimitToList = True
        Me.cboSelectRegion.LoadingType = RentaRio.FlatComboBox.ComboDataSource.ListSource
        Me.cboSelectRegion.Location = New System.Drawing.Point(100, 36)
        Me.cboSelectRegion.ManagingFastMouseMoving = True
        Me.cboSelectRegion.ManagingFastMouseMovingInterval = 30
        Me.cboSelectRegion.Name = "cboSelectRegion"
        Me.cboSelectRegion.Size = New System.Drawing.Size(231, 22)
        Me.cboSelectRegion.TabIndex = 29
        '
        'lblRegion
        '
        Me.lblRegion.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblRegion.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRegion.Location = New System.Drawing.Point(51, 40)
        Me.lblRegion.Name = "lblRegion"
        Me.lblRegion.Size = New System.Drawing.Size(48, 15)
        Me.lblRegion.TabIndex = 31
        Me.lblRegion.Text = "Region"
        Me.lblRegion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnPrint)
        Me.grpButtons.Controls.Add(Me.btnFill)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(426, 2)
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
        'frmSupplyGrowthCurve
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(669, 392)
        Me.Controls.Add(Me.tbcGC)
        Me.Controls.Add(Me.grpSelect)
        Me.Controls.Add(Me.grpButtons)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmSupplyGrowthCurve"
        Me.Text = "View Supply Growth Curve"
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
    Friend WithEvents grpSelect As System.Windows.Forms.GroupBox
    Friend WithEvents lblStockCode As System.Windows.Forms.Label
    Friend WithEvents cboSelectStockCode As RentaRio.FlatComboBox
    Friend WithEvents cboSelectRegion As RentaRio.FlatComboBox
    Friend WithEvents lblRegion As System.Windows.Forms.Label
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnPrint As RentaRio.FlatButton
    Friend WithEvents btnFill As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents chartGC As C1.Win.C1Chart.C1Chart
End Class

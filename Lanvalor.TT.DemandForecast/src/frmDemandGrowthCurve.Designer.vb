<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDemandGrowthCurve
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

    Friend WithEvents lblRegion As System.Windows.Forms.Label
    Friend WithEvents cboSelectRegion As RentaRio.FlatComboBox
    Friend WithEvents lblStockCode As System.Windows.Forms.Label
    Friend WithEvents cboSelectStockCode As RentaRio.FlatComboBox
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnFill As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents grpSelect As System.Windows.Forms.GroupBox
    Friend WithEvents tbcGC As System.Windows.Forms.TabControl
    Friend WithEvents tpgGrid As System.Windows.Forms.TabPage
    Friend WithEvents tpgChart As System.Windows.Forms.TabPage
    Friend WithEvents flexGC As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents chartGC As C1.Win.C1Chart.C1Chart
    Friend WithEvents dtpStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblHarvestStart As System.Windows.Forms.Label
    Friend WithEvents btnPrint As RentaRio.FlatButton

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDemandGrowthCurve))
        Me.lblRegion = New System.Windows.Forms.Label
        Me.cboSelectRegion = New RentaRio.FlatComboBox
        Me.lblStockCode = New System.Windows.Forms.Label
        Me.cboSelectStockCode = New RentaRio.FlatComboBox
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnPrint = New RentaRio.FlatButton
        Me.btnFill = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.grpSelect = New System.Windows.Forms.GroupBox
        Me.dtpStart = New System.Windows.Forms.DateTimePicker
        Me.lblHarvestStart = New System.Windows.Forms.Label
        Me.tbcGC = New System.Windows.Forms.TabControl
        Me.tpgGrid = New System.Windows.Forms.TabPage
        Me.flexGC = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpgChart = New System.Windows.Forms.TabPage
        Me.chartGC = New C1.Win.C1Chart.C1Chart
        Me.grpButtons.SuspendLayout()
        Me.grpSelect.SuspendLayout()
        Me.tbcGC.SuspendLayout()
        Me.tpgGrid.SuspendLayout()
        CType(Me.flexGC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgChart.SuspendLayout()
        CType(Me.chartGC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.cboSelectRegion.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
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
        Me.cboSelectStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboSelectStockCode.ManagingFastMouseMoving = True
        Me.cboSelectStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboSelectStockCode.Name = "cboSelectStockCode"
        Me.cboSelectStockCode.NormalBorderColor = System.Drawing.Color.Black
        '
        'grpButtons
        '
        resources.ApplyResources(Me.grpButtons, "grpButtons")
        Me.grpButtons.Controls.Add(Me.btnPrint)
        Me.grpButtons.Controls.Add(Me.btnFill)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.TabStop = False
        '
        'btnPrint
        '
        Me.btnPrint.BorderColor = System.Drawing.SystemColors.Control
        Me.btnPrint.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnPrint, "btnPrint")
        Me.btnPrint.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.TabStop = False
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnFill
        '
        Me.btnFill.BorderColor = System.Drawing.SystemColors.Control
        Me.btnFill.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnFill, "btnFill")
        Me.btnFill.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnFill.Name = "btnFill"
        Me.btnFill.TabStop = False
        Me.btnFill.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        'grpSelect
        '
        Me.grpSelect.Controls.Add(Me.dtpStart)
        Me.grpSelect.Controls.Add(Me.lblHarvestStart)
        Me.grpSelect.Controls.Add(Me.lblStockCode)
        Me.grpSelect.Controls.Add(Me.cboSelectStockCode)
        Me.grpSelect.Controls.Add(Me.cboSelectRegion)
        Me.grpSelect.Controls.Add(Me.lblRegion)
        Me.grpSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpSelect, "grpSelect")
        Me.grpSelect.ForeColor = System.Drawing.Color.MidnightBlue
        Me.grpSelect.Name = "grpSelect"
        Me.grpSelect.TabStop = False
        '
        'dtpStart
        '
        resources.ApplyResources(Me.dtpStart, "dtpStart")
        Me.dtpStart.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpStart.Name = "dtpStart"
        '
        'lblHarvestStart
        '
        resources.ApplyResources(Me.lblHarvestStart, "lblHarvestStart")
        Me.lblHarvestStart.Name = "lblHarvestStart"
        '
        'tbcGC
        '
        resources.ApplyResources(Me.tbcGC, "tbcGC")
        Me.tbcGC.Controls.Add(Me.tpgGrid)
        Me.tbcGC.Controls.Add(Me.tpgChart)
        Me.tbcGC.Name = "tbcGC"
        Me.tbcGC.SelectedIndex = 0
        '
        'tpgGrid
        '
        Me.tpgGrid.Controls.Add(Me.flexGC)
        resources.ApplyResources(Me.tpgGrid, "tpgGrid")
        Me.tpgGrid.Name = "tpgGrid"
        '
        'flexGC
        '
        resources.ApplyResources(Me.flexGC, "flexGC")
        Me.flexGC.Name = "flexGC"
        Me.flexGC.Rows.Count = 0
        Me.flexGC.Rows.DefaultSize = 18
        Me.flexGC.Rows.Fixed = 0
        Me.flexGC.StyleInfo = resources.GetString("flexGC.StyleInfo")
        '
        'tpgChart
        '
        Me.tpgChart.Controls.Add(Me.chartGC)
        resources.ApplyResources(Me.tpgChart, "tpgChart")
        Me.tpgChart.Name = "tpgChart"
        '
        'chartGC
        '
        Me.chartGC.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.chartGC, "chartGC")
        Me.chartGC.Name = "chartGC"
        Me.chartGC.PropBag = resources.GetString("chartGC.PropBag")
        '
        'frmDemandGrowthCurve
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.tbcGC)
        Me.Controls.Add(Me.grpSelect)
        Me.Controls.Add(Me.grpButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmDemandGrowthCurve"
        Me.ShowInTaskbar = False
        Me.grpButtons.ResumeLayout(False)
        Me.grpSelect.ResumeLayout(False)
        Me.tbcGC.ResumeLayout(False)
        Me.tpgGrid.ResumeLayout(False)
        CType(Me.flexGC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgChart.ResumeLayout(False)
        CType(Me.chartGC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmForecastvActual
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents flexForecast As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents cboWeekTo As RentaRio.FlatComboBox
    Friend WithEvents cboWeekFrom As RentaRio.FlatComboBox
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents chkShowCustomerStocks As System.Windows.Forms.CheckBox
    Friend WithEvents lstCustomers As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnClearAll As RentaRio.FlatButton
    Friend WithEvents btnSelectAll As RentaRio.FlatButton
    Friend WithEvents btnFillGrid As RentaRio.FlatButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSum As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAvg As System.Windows.Forms.TextBox
    Friend WithEvents lblOrderRef As System.Windows.Forms.Label
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents cboGroupBy As RentaRio.FlatComboBox
    Friend WithEvents lblGroupBy As System.Windows.Forms.Label
    Friend WithEvents chkShowSummaries As System.Windows.Forms.CheckBox
    Friend WithEvents cboYearTo As RentaRio.FlatComboBox
    Friend WithEvents cboYearFrom As RentaRio.FlatComboBox
    Friend WithEvents cboShowByWeek As System.Windows.Forms.RadioButton
    Friend WithEvents cboShowByMonth As System.Windows.Forms.RadioButton
    Friend WithEvents tbcGC As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents tpgChart As System.Windows.Forms.TabPage
    Friend WithEvents chartGC As C1.Win.C1Chart.C1Chart
    Friend WithEvents btnPrint As RentaRio.FlatButton
    Friend WithEvents grpChartSeries As System.Windows.Forms.GroupBox
    Friend WithEvents chkASTYAccepted As System.Windows.Forms.CheckBox
    Friend WithEvents chkRejected As System.Windows.Forms.CheckBox
    Friend WithEvents chkAccepted As System.Windows.Forms.CheckBox
    Friend WithEvents chkDispatched As System.Windows.Forms.CheckBox
    Friend WithEvents chkConfirmed As System.Windows.Forms.CheckBox
    Friend WithEvents chkProvisional As System.Windows.Forms.CheckBox
    Friend WithEvents chkAvailable As System.Windows.Forms.CheckBox
    Friend WithEvents chkProgram As System.Windows.Forms.CheckBox
    Friend WithEvents cboChartType As RentaRio.FlatComboBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmForecastvActual))
        Me.flexForecast = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.grpDates = New System.Windows.Forms.GroupBox()
        Me.cboYearTo = New RentaRio.FlatComboBox()
        Me.cboYearFrom = New RentaRio.FlatComboBox()
        Me.btnClearAll = New RentaRio.FlatButton()
        Me.btnSelectAll = New RentaRio.FlatButton()
        Me.lstCustomers = New System.Windows.Forms.CheckedListBox()
        Me.cboWeekTo = New RentaRio.FlatComboBox()
        Me.cboWeekFrom = New RentaRio.FlatComboBox()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.grpButtons = New System.Windows.Forms.GroupBox()
        Me.btnPrint = New RentaRio.FlatButton()
        Me.btnFillGrid = New RentaRio.FlatButton()
        Me.btnClose = New RentaRio.FlatButton()
        Me.chkShowCustomerStocks = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSum = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtAvg = New System.Windows.Forms.TextBox()
        Me.lblOrderRef = New System.Windows.Forms.Label()
        Me.txtCount = New System.Windows.Forms.TextBox()
        Me.cboGroupBy = New RentaRio.FlatComboBox()
        Me.lblGroupBy = New System.Windows.Forms.Label()
        Me.chkShowSummaries = New System.Windows.Forms.CheckBox()
        Me.cboShowByWeek = New System.Windows.Forms.RadioButton()
        Me.cboShowByMonth = New System.Windows.Forms.RadioButton()
        Me.tbcGC = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.tpgChart = New System.Windows.Forms.TabPage()
        Me.chartGC = New C1.Win.C1Chart.C1Chart()
        Me.grpChartSeries = New System.Windows.Forms.GroupBox()
        Me.cboChartType = New RentaRio.FlatComboBox()
        Me.chkASTYAccepted = New System.Windows.Forms.CheckBox()
        Me.chkRejected = New System.Windows.Forms.CheckBox()
        Me.chkAccepted = New System.Windows.Forms.CheckBox()
        Me.chkDispatched = New System.Windows.Forms.CheckBox()
        Me.chkConfirmed = New System.Windows.Forms.CheckBox()
        Me.chkProvisional = New System.Windows.Forms.CheckBox()
        Me.chkAvailable = New System.Windows.Forms.CheckBox()
        Me.chkProgram = New System.Windows.Forms.CheckBox()
        CType(Me.flexForecast, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDates.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tbcGC.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.tpgChart.SuspendLayout()
        CType(Me.chartGC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpChartSeries.SuspendLayout()
        Me.SuspendLayout()
        '
        'flexForecast
        '
        Me.flexForecast.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.flexForecast, "flexForecast")
        Me.flexForecast.Name = "flexForecast"
        Me.flexForecast.Rows.Count = 0
        Me.flexForecast.Rows.DefaultSize = 18
        Me.flexForecast.Rows.Fixed = 0
        Me.flexForecast.StyleInfo = resources.GetString("flexForecast.StyleInfo")
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.cboYearTo)
        Me.grpDates.Controls.Add(Me.cboYearFrom)
        Me.grpDates.Controls.Add(Me.btnClearAll)
        Me.grpDates.Controls.Add(Me.btnSelectAll)
        Me.grpDates.Controls.Add(Me.lstCustomers)
        Me.grpDates.Controls.Add(Me.cboWeekTo)
        Me.grpDates.Controls.Add(Me.cboWeekFrom)
        Me.grpDates.Controls.Add(Me.lblTo)
        Me.grpDates.Controls.Add(Me.lblFrom)
        Me.grpDates.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpDates, "grpDates")
        Me.grpDates.Name = "grpDates"
        Me.grpDates.TabStop = False
        '
        'cboYearTo
        '
        Me.cboYearTo.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboYearTo.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboYearTo.ColumnNum = 1
        Me.cboYearTo.ColumnWidth = "121"
        Me.cboYearTo.DisplayMember = "Text"
        Me.cboYearTo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboYearTo.DropDownBackColor = System.Drawing.Color.FromArgb(193, 210, 238)
        Me.cboYearTo.DropDownForeColor = System.Drawing.Color.Black
        Me.cboYearTo.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboYearTo.DropDownWidth = 141
        Me.cboYearTo.GridLineColor = System.Drawing.Color.LightGray
        Me.cboYearTo.GridLineHorizontal = False
        Me.cboYearTo.GridLineVertical = False
        Me.cboYearTo.LimitToList = True
        Me.cboYearTo.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        resources.ApplyResources(Me.cboYearTo, "cboYearTo")
        Me.cboYearTo.ManagingFastMouseMoving = True
        Me.cboYearTo.ManagingFastMouseMovingInterval = 30
        Me.cboYearTo.Name = "cboYearTo"
        '
        'cboYearFrom
        '
        Me.cboYearFrom.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboYearFrom.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboYearFrom.ColumnNum = 1
        Me.cboYearFrom.ColumnWidth = "121"
        Me.cboYearFrom.DisplayMember = "Text"
        Me.cboYearFrom.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboYearFrom.DropDownBackColor = System.Drawing.Color.FromArgb(193, 210, 238)
        Me.cboYearFrom.DropDownForeColor = System.Drawing.Color.Black
        Me.cboYearFrom.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboYearFrom.DropDownWidth = 141
        Me.cboYearFrom.GridLineColor = System.Drawing.Color.LightGray
        Me.cboYearFrom.GridLineHorizontal = False
        Me.cboYearFrom.GridLineVertical = False
        Me.cboYearFrom.LimitToList = True
        Me.cboYearFrom.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        resources.ApplyResources(Me.cboYearFrom, "cboYearFrom")
        Me.cboYearFrom.ManagingFastMouseMoving = True
        Me.cboYearFrom.ManagingFastMouseMovingInterval = 30
        Me.cboYearFrom.Name = "cboYearFrom"
        '
        'btnClearAll
        '
        Me.btnClearAll.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClearAll.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnClearAll, "btnClearAll")
        Me.btnClearAll.ForeColor = System.Drawing.Color.MediumBlue
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.TabStop = False
        Me.btnClearAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSelectAll
        '
        Me.btnSelectAll.BorderColor = System.Drawing.SystemColors.Control
        Me.btnSelectAll.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnSelectAll, "btnSelectAll")
        Me.btnSelectAll.ForeColor = System.Drawing.Color.Maroon
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.TabStop = False
        Me.btnSelectAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lstCustomers
        '
        Me.lstCustomers.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstCustomers.CheckOnClick = True
        resources.ApplyResources(Me.lstCustomers, "lstCustomers")
        Me.lstCustomers.Name = "lstCustomers"
        '
        'cboWeekTo
        '
        Me.cboWeekTo.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboWeekTo.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboWeekTo.ColumnNum = 1
        Me.cboWeekTo.ColumnWidth = "121"
        Me.cboWeekTo.DisplayMember = "Text"
        Me.cboWeekTo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboWeekTo.DropDownBackColor = System.Drawing.Color.FromArgb(193, 210, 238)
        Me.cboWeekTo.DropDownForeColor = System.Drawing.Color.Black
        Me.cboWeekTo.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboWeekTo.DropDownWidth = 141
        Me.cboWeekTo.GridLineColor = System.Drawing.Color.LightGray
        Me.cboWeekTo.GridLineHorizontal = False
        Me.cboWeekTo.GridLineVertical = False
        Me.cboWeekTo.LimitToList = True
        Me.cboWeekTo.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        resources.ApplyResources(Me.cboWeekTo, "cboWeekTo")
        Me.cboWeekTo.ManagingFastMouseMoving = True
        Me.cboWeekTo.ManagingFastMouseMovingInterval = 30
        Me.cboWeekTo.Name = "cboWeekTo"
        '
        'cboWeekFrom
        '
        Me.cboWeekFrom.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboWeekFrom.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboWeekFrom.ColumnNum = 1
        Me.cboWeekFrom.ColumnWidth = "121"
        Me.cboWeekFrom.DisplayMember = "Text"
        Me.cboWeekFrom.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboWeekFrom.DropDownBackColor = System.Drawing.Color.FromArgb(193, 210, 238)
        Me.cboWeekFrom.DropDownForeColor = System.Drawing.Color.Black
        Me.cboWeekFrom.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboWeekFrom.DropDownWidth = 141
        Me.cboWeekFrom.GridLineColor = System.Drawing.Color.LightGray
        Me.cboWeekFrom.GridLineHorizontal = False
        Me.cboWeekFrom.GridLineVertical = False
        Me.cboWeekFrom.LimitToList = True
        Me.cboWeekFrom.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        resources.ApplyResources(Me.cboWeekFrom, "cboWeekFrom")
        Me.cboWeekFrom.ManagingFastMouseMoving = True
        Me.cboWeekFrom.ManagingFastMouseMovingInterval = 30
        Me.cboWeekFrom.Name = "cboWeekFrom"
        '
        'lblTo
        '
        resources.ApplyResources(Me.lblTo, "lblTo")
        Me.lblTo.Name = "lblTo"
        '
        'lblFrom
        '
        resources.ApplyResources(Me.lblFrom, "lblFrom")
        Me.lblFrom.Name = "lblFrom"
        '
        'grpButtons
        '
        resources.ApplyResources(Me.grpButtons, "grpButtons")
        Me.grpButtons.Controls.Add(Me.btnPrint)
        Me.grpButtons.Controls.Add(Me.btnFillGrid)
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
        'btnFillGrid
        '
        Me.btnFillGrid.BorderColor = System.Drawing.SystemColors.Control
        Me.btnFillGrid.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnFillGrid, "btnFillGrid")
        Me.btnFillGrid.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnFillGrid.Name = "btnFillGrid"
        Me.btnFillGrid.TabStop = False
        Me.btnFillGrid.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        'chkShowCustomerStocks
        '
        resources.ApplyResources(Me.chkShowCustomerStocks, "chkShowCustomerStocks")
        Me.chkShowCustomerStocks.Name = "chkShowCustomerStocks"
        Me.chkShowCustomerStocks.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtSum)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtAvg)
        Me.GroupBox1.Controls.Add(Me.lblOrderRef)
        Me.GroupBox1.Controls.Add(Me.txtCount)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'txtSum
        '
        resources.ApplyResources(Me.txtSum, "txtSum")
        Me.txtSum.Name = "txtSum"
        Me.txtSum.Tag = "OrderRef"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'txtAvg
        '
        resources.ApplyResources(Me.txtAvg, "txtAvg")
        Me.txtAvg.Name = "txtAvg"
        Me.txtAvg.Tag = "OrderRef"
        '
        'lblOrderRef
        '
        resources.ApplyResources(Me.lblOrderRef, "lblOrderRef")
        Me.lblOrderRef.Name = "lblOrderRef"
        '
        'txtCount
        '
        resources.ApplyResources(Me.txtCount, "txtCount")
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Tag = "OrderRef"
        '
        'cboGroupBy
        '
        Me.cboGroupBy.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboGroupBy.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboGroupBy.ColumnNum = 1
        Me.cboGroupBy.ColumnWidth = "121"
        Me.cboGroupBy.DisplayMember = "Text"
        Me.cboGroupBy.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboGroupBy.DropDownBackColor = System.Drawing.Color.FromArgb(193, 210, 238)
        Me.cboGroupBy.DropDownForeColor = System.Drawing.Color.Black
        Me.cboGroupBy.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboGroupBy.DropDownWidth = 141
        Me.cboGroupBy.GridLineColor = System.Drawing.Color.LightGray
        Me.cboGroupBy.GridLineHorizontal = False
        Me.cboGroupBy.GridLineVertical = False
        Me.cboGroupBy.LimitToList = True
        Me.cboGroupBy.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        resources.ApplyResources(Me.cboGroupBy, "cboGroupBy")
        Me.cboGroupBy.ManagingFastMouseMoving = True
        Me.cboGroupBy.ManagingFastMouseMovingInterval = 30
        Me.cboGroupBy.Name = "cboGroupBy"
        '
        'lblGroupBy
        '
        resources.ApplyResources(Me.lblGroupBy, "lblGroupBy")
        Me.lblGroupBy.Name = "lblGroupBy"
        '
        'chkShowSummaries
        '
        resources.ApplyResources(Me.chkShowSummaries, "chkShowSummaries")
        Me.chkShowSummaries.Name = "chkShowSummaries"
        Me.chkShowSummaries.UseVisualStyleBackColor = True
        '
        'cboShowByWeek
        '
        resources.ApplyResources(Me.cboShowByWeek, "cboShowByWeek")
        Me.cboShowByWeek.Checked = True
        Me.cboShowByWeek.Name = "cboShowByWeek"
        Me.cboShowByWeek.TabStop = True
        Me.cboShowByWeek.UseVisualStyleBackColor = True
        '
        'cboShowByMonth
        '
        resources.ApplyResources(Me.cboShowByMonth, "cboShowByMonth")
        Me.cboShowByMonth.Name = "cboShowByMonth"
        Me.cboShowByMonth.UseVisualStyleBackColor = True
        '
        'tbcGC
        '
        resources.ApplyResources(Me.tbcGC, "tbcGC")
        Me.tbcGC.Controls.Add(Me.TabPage1)
        Me.tbcGC.Controls.Add(Me.tpgChart)
        Me.tbcGC.Name = "tbcGC"
        Me.tbcGC.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.flexForecast)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'tpgChart
        '
        Me.tpgChart.Controls.Add(Me.chartGC)
        resources.ApplyResources(Me.tpgChart, "tpgChart")
        Me.tpgChart.Name = "tpgChart"
        Me.tpgChart.UseVisualStyleBackColor = True
        '
        'chartGC
        '
        Me.chartGC.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.chartGC, "chartGC")
        Me.chartGC.Name = "chartGC"
        Me.chartGC.PropBag = resources.GetString("chartGC.PropBag")
        '
        'grpChartSeries
        '
        Me.grpChartSeries.Controls.Add(Me.cboChartType)
        Me.grpChartSeries.Controls.Add(Me.chkASTYAccepted)
        Me.grpChartSeries.Controls.Add(Me.chkRejected)
        Me.grpChartSeries.Controls.Add(Me.chkAccepted)
        Me.grpChartSeries.Controls.Add(Me.chkDispatched)
        Me.grpChartSeries.Controls.Add(Me.chkConfirmed)
        Me.grpChartSeries.Controls.Add(Me.chkProvisional)
        Me.grpChartSeries.Controls.Add(Me.chkAvailable)
        Me.grpChartSeries.Controls.Add(Me.chkProgram)
        resources.ApplyResources(Me.grpChartSeries, "grpChartSeries")
        Me.grpChartSeries.Name = "grpChartSeries"
        Me.grpChartSeries.TabStop = False
        '
        'cboChartType
        '
        Me.cboChartType.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboChartType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboChartType.ColumnNum = 1
        Me.cboChartType.ColumnWidth = "121"
        Me.cboChartType.DisplayMember = "Text"
        Me.cboChartType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboChartType.DropDownBackColor = System.Drawing.Color.FromArgb(193, 210, 238)
        Me.cboChartType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboChartType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboChartType.DropDownWidth = 141
        Me.cboChartType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboChartType.GridLineHorizontal = False
        Me.cboChartType.GridLineVertical = False
        Me.cboChartType.LimitToList = True
        Me.cboChartType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        resources.ApplyResources(Me.cboChartType, "cboChartType")
        Me.cboChartType.ManagingFastMouseMoving = True
        Me.cboChartType.ManagingFastMouseMovingInterval = 30
        Me.cboChartType.Name = "cboChartType"
        '
        'chkASTYAccepted
        '
        resources.ApplyResources(Me.chkASTYAccepted, "chkASTYAccepted")
        Me.chkASTYAccepted.Name = "chkASTYAccepted"
        Me.chkASTYAccepted.Tag = "11;ASTY Accepted"
        Me.chkASTYAccepted.UseVisualStyleBackColor = True
        '
        'chkRejected
        '
        resources.ApplyResources(Me.chkRejected, "chkRejected")
        Me.chkRejected.Name = "chkRejected"
        Me.chkRejected.Tag = "10;Rejected"
        Me.chkRejected.UseVisualStyleBackColor = True
        '
        'chkAccepted
        '
        resources.ApplyResources(Me.chkAccepted, "chkAccepted")
        Me.chkAccepted.Name = "chkAccepted"
        Me.chkAccepted.Tag = "9;Accepted"
        Me.chkAccepted.UseVisualStyleBackColor = True
        '
        'chkDispatched
        '
        resources.ApplyResources(Me.chkDispatched, "chkDispatched")
        Me.chkDispatched.Name = "chkDispatched"
        Me.chkDispatched.Tag = "8;Dispatched"
        Me.chkDispatched.UseVisualStyleBackColor = True
        '
        'chkConfirmed
        '
        resources.ApplyResources(Me.chkConfirmed, "chkConfirmed")
        Me.chkConfirmed.Name = "chkConfirmed"
        Me.chkConfirmed.Tag = "7;Confirmed"
        Me.chkConfirmed.UseVisualStyleBackColor = True
        '
        'chkProvisional
        '
        resources.ApplyResources(Me.chkProvisional, "chkProvisional")
        Me.chkProvisional.Checked = True
        Me.chkProvisional.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkProvisional.Name = "chkProvisional"
        Me.chkProvisional.Tag = "6;Provisional"
        Me.chkProvisional.UseVisualStyleBackColor = True
        '
        'chkAvailable
        '
        resources.ApplyResources(Me.chkAvailable, "chkAvailable")
        Me.chkAvailable.Checked = True
        Me.chkAvailable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAvailable.Name = "chkAvailable"
        Me.chkAvailable.Tag = "2;Available"
        Me.chkAvailable.UseVisualStyleBackColor = True
        '
        'chkProgram
        '
        resources.ApplyResources(Me.chkProgram, "chkProgram")
        Me.chkProgram.Checked = True
        Me.chkProgram.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkProgram.Name = "chkProgram"
        Me.chkProgram.Tag = "0;Program"
        Me.chkProgram.UseVisualStyleBackColor = True
        '
        'frmForecastvActual
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpChartSeries)
        Me.Controls.Add(Me.tbcGC)
        Me.Controls.Add(Me.cboShowByMonth)
        Me.Controls.Add(Me.cboShowByWeek)
        Me.Controls.Add(Me.chkShowSummaries)
        Me.Controls.Add(Me.lblGroupBy)
        Me.Controls.Add(Me.cboGroupBy)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkShowCustomerStocks)
        Me.Controls.Add(Me.grpDates)
        Me.Controls.Add(Me.grpButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmForecastvActual"
        Me.ShowInTaskbar = False
        CType(Me.flexForecast, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDates.ResumeLayout(False)
        Me.grpButtons.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tbcGC.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.tpgChart.ResumeLayout(False)
        CType(Me.chartGC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpChartSeries.ResumeLayout(False)
        Me.grpChartSeries.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class

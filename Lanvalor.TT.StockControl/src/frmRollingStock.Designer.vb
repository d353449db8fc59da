<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRollingStock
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRollingStock))
        Me.flexStock = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.grpDates = New System.Windows.Forms.GroupBox()
        Me.radOuterUnit = New System.Windows.Forms.RadioButton()
        Me.radInnerUnit = New System.Windows.Forms.RadioButton()
        Me.radProductUnit = New System.Windows.Forms.RadioButton()
        Me.cboLocation = New RentaRio.FlatComboBox()
        Me.lblLocation = New System.Windows.Forms.Label()
        Me.grpButtons = New System.Windows.Forms.GroupBox()
        Me.btnFill = New RentaRio.FlatButton()
        Me.btnClose = New RentaRio.FlatButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.numDispatchDays = New System.Windows.Forms.NumericUpDown()
        Me.numExpectedDays = New System.Windows.Forms.NumericUpDown()
        Me.lblDispatch = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.numArrivedDays = New System.Windows.Forms.NumericUpDown()
        Me.chkHideClosedStocks = New System.Windows.Forms.CheckBox()
        Me.splForecast = New System.Windows.Forms.SplitContainer()
        Me.flexDetail = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.flexStock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDates.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numDispatchDays, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numExpectedDays, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numArrivedDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splForecast.Panel1.SuspendLayout()
        Me.splForecast.Panel2.SuspendLayout()
        Me.splForecast.SuspendLayout()
        CType(Me.flexDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'flexStock
        '
        Me.flexStock.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexStock.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexStock.Location = New System.Drawing.Point(0, 0)
        Me.flexStock.Name = "flexStock"
        Me.flexStock.Rows.Count = 0
        Me.flexStock.Rows.DefaultSize = 20
        Me.flexStock.Rows.Fixed = 0
        Me.flexStock.Size = New System.Drawing.Size(772, 223)
        Me.flexStock.StyleInfo = resources.GetString("flexStock.StyleInfo")
        Me.flexStock.TabIndex = 37
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.radOuterUnit)
        Me.grpDates.Controls.Add(Me.radInnerUnit)
        Me.grpDates.Controls.Add(Me.radProductUnit)
        Me.grpDates.Controls.Add(Me.cboLocation)
        Me.grpDates.Controls.Add(Me.lblLocation)
        Me.grpDates.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpDates.Location = New System.Drawing.Point(3, 7)
        Me.grpDates.Name = "grpDates"
        Me.grpDates.Size = New System.Drawing.Size(407, 64)
        Me.grpDates.TabIndex = 36
        Me.grpDates.TabStop = False
        '
        'radOuterUnit
        '
        Me.radOuterUnit.AutoSize = True
        Me.radOuterUnit.Location = New System.Drawing.Point(312, 41)
        Me.radOuterUnit.Name = "radOuterUnit"
        Me.radOuterUnit.Size = New System.Drawing.Size(82, 17)
        Me.radOuterUnit.TabIndex = 16
        Me.radOuterUnit.Text = "Outer unit"
        Me.radOuterUnit.UseVisualStyleBackColor = True
        '
        'radInnerUnit
        '
        Me.radInnerUnit.AutoSize = True
        Me.radInnerUnit.Location = New System.Drawing.Point(225, 41)
        Me.radInnerUnit.Name = "radInnerUnit"
        Me.radInnerUnit.Size = New System.Drawing.Size(81, 17)
        Me.radInnerUnit.TabIndex = 15
        Me.radInnerUnit.Text = "Inner unit"
        Me.radInnerUnit.UseVisualStyleBackColor = True
        '
        'radProductUnit
        '
        Me.radProductUnit.AutoSize = True
        Me.radProductUnit.Location = New System.Drawing.Point(126, 41)
        Me.radProductUnit.Name = "radProductUnit"
        Me.radProductUnit.Size = New System.Drawing.Size(93, 17)
        Me.radProductUnit.TabIndex = 14
        Me.radProductUnit.Text = "Product unit"
        Me.radProductUnit.UseVisualStyleBackColor = True
        '
        'cboLocation
        '
        Me.cboLocation.BorderStyle = RentaRio.FlatComboBox.BorderType.StandardBorder
        Me.cboLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLocation.ColumnNum = 1
        Me.cboLocation.ColumnWidth = "121"
        Me.cboLocation.DisplayMember = "Text"
        Me.cboLocation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLocation.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboLocation.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLocation.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.StandardList
        Me.cboLocation.DropDownWidth = 141
        Me.cboLocation.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLocation.GridLineHorizontal = False
        Me.cboLocation.GridLineVertical = False
        Me.cboLocation.LimitToList = True
        Me.cboLocation.LoadingType = RentaRio.FlatComboBox.ComboDataSource.CustomList
        Me.cboLocation.Location = New System.Drawing.Point(126, 13)
        Me.cboLocation.ManagingFastMouseMoving = True
        Me.cboLocation.ManagingFastMouseMovingInterval = 30
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(268, 22)
        Me.cboLocation.TabIndex = 13
        '
        'lblLocation
        '
        Me.lblLocation.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLocation.Location = New System.Drawing.Point(6, 17)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(105, 14)
        Me.lblLocation.TabIndex = 6
        Me.lblLocation.Text = "Location"
        Me.lblLocation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnFill)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(544, 7)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(233, 49)
        Me.grpButtons.TabIndex = 38
        Me.grpButtons.TabStop = False
        '
        'btnFill
        '
        Me.btnFill.BorderColor = System.Drawing.SystemColors.Control
        Me.btnFill.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnFill.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnFill.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnFill.Location = New System.Drawing.Point(6, 9)
        Me.btnFill.Name = "btnFill"
        Me.btnFill.Size = New System.Drawing.Size(105, 38)
        Me.btnFill.TabIndex = 4
        Me.btnFill.TabStop = False
        Me.btnFill.Text = "Fill Grid"
        Me.btnFill.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(116, 9)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(111, 38)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.numDispatchDays)
        Me.GroupBox1.Controls.Add(Me.numExpectedDays)
        Me.GroupBox1.Controls.Add(Me.lblDispatch)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.numArrivedDays)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(416, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(122, 99)
        Me.GroupBox1.TabIndex = 39
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Days"
        '
        'numDispatchDays
        '
        Me.numDispatchDays.Location = New System.Drawing.Point(71, 71)
        Me.numDispatchDays.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numDispatchDays.Name = "numDispatchDays"
        Me.numDispatchDays.Size = New System.Drawing.Size(41, 21)
        Me.numDispatchDays.TabIndex = 11
        Me.numDispatchDays.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'numExpectedDays
        '
        Me.numExpectedDays.Location = New System.Drawing.Point(71, 44)
        Me.numExpectedDays.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numExpectedDays.Name = "numExpectedDays"
        Me.numExpectedDays.Size = New System.Drawing.Size(41, 21)
        Me.numExpectedDays.TabIndex = 10
        Me.numExpectedDays.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'lblDispatch
        '
        Me.lblDispatch.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDispatch.Location = New System.Drawing.Point(6, 73)
        Me.lblDispatch.Name = "lblDispatch"
        Me.lblDispatch.Size = New System.Drawing.Size(59, 12)
        Me.lblDispatch.TabIndex = 9
        Me.lblDispatch.Text = "Dispatched"
        Me.lblDispatch.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(6, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 12)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Expected"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(6, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Arrived"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'numArrivedDays
        '
        Me.numArrivedDays.Location = New System.Drawing.Point(71, 17)
        Me.numArrivedDays.Maximum = New Decimal(New Integer() {350, 0, 0, 0})
        Me.numArrivedDays.Name = "numArrivedDays"
        Me.numArrivedDays.Size = New System.Drawing.Size(41, 21)
        Me.numArrivedDays.TabIndex = 0
        Me.numArrivedDays.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'chkHideClosedStocks
        '
        Me.chkHideClosedStocks.AutoSize = True
        Me.chkHideClosedStocks.Location = New System.Drawing.Point(12, 80)
        Me.chkHideClosedStocks.Name = "chkHideClosedStocks"
        Me.chkHideClosedStocks.Size = New System.Drawing.Size(136, 17)
        Me.chkHideClosedStocks.TabIndex = 40
        Me.chkHideClosedStocks.Text = "Hide Closed Stocks"
        Me.chkHideClosedStocks.UseVisualStyleBackColor = True
        '
        'splForecast
        '
        Me.splForecast.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.splForecast.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.splForecast.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splForecast.Location = New System.Drawing.Point(3, 112)
        Me.splForecast.Name = "splForecast"
        Me.splForecast.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splForecast.Panel1
        '
        Me.splForecast.Panel1.Controls.Add(Me.flexStock)
        '
        'splForecast.Panel2
        '
        Me.splForecast.Panel2.Controls.Add(Me.flexDetail)
        Me.splForecast.Size = New System.Drawing.Size(774, 332)
        Me.splForecast.SplitterDistance = 225
        Me.splForecast.SplitterWidth = 6
        Me.splForecast.TabIndex = 41
        '
        'flexDetail
        '
        Me.flexDetail.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexDetail.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexDetail.Location = New System.Drawing.Point(0, 0)
        Me.flexDetail.Name = "flexDetail"
        Me.flexDetail.Rows.Count = 0
        Me.flexDetail.Rows.DefaultSize = 20
        Me.flexDetail.Rows.Fixed = 0
        Me.flexDetail.Size = New System.Drawing.Size(772, 99)
        Me.flexDetail.StyleInfo = resources.GetString("flexDetail.StyleInfo")
        Me.flexDetail.TabIndex = 32
        '
        'frmRollingStock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 446)
        Me.Controls.Add(Me.splForecast)
        Me.Controls.Add(Me.chkHideClosedStocks)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpButtons)
        Me.Controls.Add(Me.grpDates)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmRollingStock"
        Me.ShowInTaskbar = False
        Me.Text = "View Rolling Stock"
        CType(Me.flexStock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDates.ResumeLayout(False)
        Me.grpDates.PerformLayout()
        Me.grpButtons.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.numDispatchDays, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numExpectedDays, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numArrivedDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splForecast.Panel1.ResumeLayout(False)
        Me.splForecast.Panel2.ResumeLayout(False)
        Me.splForecast.ResumeLayout(False)
        CType(Me.flexDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents flexStock As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents cboLocation As RentaRio.FlatComboBox
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnFill As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents radProductUnit As System.Windows.Forms.RadioButton
    Friend WithEvents radOuterUnit As System.Windows.Forms.RadioButton
    Friend WithEvents radInnerUnit As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents numDispatchDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents numExpectedDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDispatch As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents numArrivedDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkHideClosedStocks As System.Windows.Forms.CheckBox
    Friend WithEvents splForecast As System.Windows.Forms.SplitContainer
    Friend WithEvents flexDetail As C1.Win.C1FlexGrid.C1FlexGrid
End Class

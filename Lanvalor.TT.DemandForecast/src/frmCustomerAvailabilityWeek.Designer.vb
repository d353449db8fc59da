<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustomerAvailabilityWeek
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCustomerAvailabilityWeek))
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.cboWeekTo = New RentaRio.FlatComboBox
        Me.cboWeekFrom = New RentaRio.FlatComboBox
        Me.cboCustomer = New RentaRio.FlatComboBox
        Me.lblSelect = New System.Windows.Forms.Label
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnFill = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.flexDemand = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpStockCodes = New System.Windows.Forms.GroupBox
        Me.chkCustomerSpecific = New System.Windows.Forms.CheckBox
        Me.chkShowUnits = New System.Windows.Forms.CheckBox
        Me.chkShowFinal = New System.Windows.Forms.CheckBox
        Me.chkShowInspected = New System.Windows.Forms.CheckBox
        Me.chkShowRaw = New System.Windows.Forms.CheckBox
        Me.grpDates.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        CType(Me.flexDemand, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpStockCodes.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.cboWeekTo)
        Me.grpDates.Controls.Add(Me.cboWeekFrom)
        Me.grpDates.Controls.Add(Me.cboCustomer)
        Me.grpDates.Controls.Add(Me.lblSelect)
        Me.grpDates.Controls.Add(Me.lblTo)
        Me.grpDates.Controls.Add(Me.lblFrom)
        Me.grpDates.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpDates.Location = New System.Drawing.Point(3, 3)
        Me.grpDates.Name = "grpDates"
        Me.grpDates.Size = New System.Drawing.Size(356, 75)
        Me.grpDates.TabIndex = 34
        Me.grpDates.TabStop = False
        '
        'cboWeekTo
        '
        Me.cboWeekTo.BorderStyle = RentaRio.FlatComboBox.BorderType.twoPixel
        Me.cboWeekTo.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboWeekTo.ColumnNum = 1
        Me.cboWeekTo.ColumnWidth = "121"
        Me.cboWeekTo.DisplayMember = "Text"
        Me.cboWeekTo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboWeekTo.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboWeekTo.DropDownForeColor = System.Drawing.Color.Black
        Me.cboWeekTo.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.list
        Me.cboWeekTo.DropDownWidth = 141
        Me.cboWeekTo.GridLineColor = System.Drawing.Color.LightGray
        Me.cboWeekTo.GridLineHorizontal = False
        Me.cboWeekTo.GridLineVertical = False
        Me.cboWeekTo.LimitToList = True
        Me.cboWeekTo.LoadingType = RentaRio.FlatComboBox.ComboDataSource.custom
        Me.cboWeekTo.Location = New System.Drawing.Point(239, 16)
        Me.cboWeekTo.ManagingFastMouseMoving = True
        Me.cboWeekTo.ManagingFastMouseMovingInterval = 30
        Me.cboWeekTo.Name = "cboWeekTo"
        Me.cboWeekTo.Size = New System.Drawing.Size(106, 22)
        Me.cboWeekTo.TabIndex = 14
        '
        'cboWeekFrom
        '
        Me.cboWeekFrom.BorderStyle = RentaRio.FlatComboBox.BorderType.twoPixel
        Me.cboWeekFrom.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboWeekFrom.ColumnNum = 1
        Me.cboWeekFrom.ColumnWidth = "121"
        Me.cboWeekFrom.DisplayMember = "Text"
        Me.cboWeekFrom.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboWeekFrom.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboWeekFrom.DropDownForeColor = System.Drawing.Color.Black
        Me.cboWeekFrom.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.list
        Me.cboWeekFrom.DropDownWidth = 141
        Me.cboWeekFrom.GridLineColor = System.Drawing.Color.LightGray
        Me.cboWeekFrom.GridLineHorizontal = False
        Me.cboWeekFrom.GridLineVertical = False
        Me.cboWeekFrom.LimitToList = True
        Me.cboWeekFrom.LoadingType = RentaRio.FlatComboBox.ComboDataSource.custom
        Me.cboWeekFrom.Location = New System.Drawing.Point(102, 16)
        Me.cboWeekFrom.ManagingFastMouseMoving = True
        Me.cboWeekFrom.ManagingFastMouseMovingInterval = 30
        Me.cboWeekFrom.Name = "cboWeekFrom"
        Me.cboWeekFrom.Size = New System.Drawing.Size(106, 22)
        Me.cboWeekFrom.TabIndex = 13
        '
        'cboCustomer
        '
        Me.cboCustomer.BorderStyle = RentaRio.FlatComboBox.BorderType.twoPixel
        Me.cboCustomer.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboCustomer.ColumnNum = 1
        Me.cboCustomer.ColumnWidth = "121"
        Me.cboCustomer.DisplayMember = "Text"
        Me.cboCustomer.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboCustomer.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboCustomer.DropDownForeColor = System.Drawing.Color.Black
        Me.cboCustomer.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.list
        Me.cboCustomer.DropDownWidth = 141
        Me.cboCustomer.GridLineColor = System.Drawing.Color.LightGray
        Me.cboCustomer.GridLineHorizontal = False
        Me.cboCustomer.GridLineVertical = False
        Me.cboCustomer.LimitToList = True
        Me.cboCustomer.LoadingType = RentaRio.FlatComboBox.ComboDataSource.custom
        Me.cboCustomer.Location = New System.Drawing.Point(102, 44)
        Me.cboCustomer.ManagingFastMouseMoving = True
        Me.cboCustomer.ManagingFastMouseMovingInterval = 30
        Me.cboCustomer.Name = "cboCustomer"
        Me.cboCustomer.Size = New System.Drawing.Size(243, 22)
        Me.cboCustomer.TabIndex = 12
        '
        'lblSelect
        '
        Me.lblSelect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSelect.Location = New System.Drawing.Point(8, 48)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(90, 14)
        Me.lblSelect.TabIndex = 8
        Me.lblSelect.Text = "Customer"
        Me.lblSelect.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTo
        '
        Me.lblTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTo.Location = New System.Drawing.Point(208, 20)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(31, 14)
        Me.lblTo.TabIndex = 7
        Me.lblTo.Text = "and"
        Me.lblTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFrom
        '
        Me.lblFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblFrom.Location = New System.Drawing.Point(12, 20)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(90, 14)
        Me.lblFrom.TabIndex = 6
        Me.lblFrom.Text = "Show between"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnFill)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(729, 3)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(200, 53)
        Me.grpButtons.TabIndex = 33
        Me.grpButtons.TabStop = False
        '
        'btnFill
        '
        Me.btnFill.BorderColor = System.Drawing.SystemColors.Control
        Me.btnFill.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnFill.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnFill.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnFill.Location = New System.Drawing.Point(5, 10)
        Me.btnFill.Name = "btnFill"
        Me.btnFill.Size = New System.Drawing.Size(95, 38)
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
        Me.btnClose.Location = New System.Drawing.Point(100, 10)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(95, 38)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flexDemand
        '
        Me.flexDemand.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexDemand.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexDemand.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexDemand.Location = New System.Drawing.Point(3, 84)
        Me.flexDemand.Name = "flexDemand"
        Me.flexDemand.Rows.Count = 0
        Me.flexDemand.Rows.DefaultSize = 18
        Me.flexDemand.Rows.Fixed = 0
        Me.flexDemand.Size = New System.Drawing.Size(926, 327)
        Me.flexDemand.StyleInfo = resources.GetString("flexDemand.StyleInfo")
        Me.flexDemand.TabIndex = 32
        '
        'grpStockCodes
        '
        Me.grpStockCodes.Controls.Add(Me.chkCustomerSpecific)
        Me.grpStockCodes.Controls.Add(Me.chkShowUnits)
        Me.grpStockCodes.Controls.Add(Me.chkShowFinal)
        Me.grpStockCodes.Controls.Add(Me.chkShowInspected)
        Me.grpStockCodes.Controls.Add(Me.chkShowRaw)
        Me.grpStockCodes.Location = New System.Drawing.Point(365, 3)
        Me.grpStockCodes.Name = "grpStockCodes"
        Me.grpStockCodes.Size = New System.Drawing.Size(358, 75)
        Me.grpStockCodes.TabIndex = 51
        Me.grpStockCodes.TabStop = False
        '
        'chkCustomerSpecific
        '
        Me.chkCustomerSpecific.AutoSize = True
        Me.chkCustomerSpecific.Location = New System.Drawing.Point(156, 47)
        Me.chkCustomerSpecific.Name = "chkCustomerSpecific"
        Me.chkCustomerSpecific.Size = New System.Drawing.Size(195, 17)
        Me.chkCustomerSpecific.TabIndex = 5
        Me.chkCustomerSpecific.Text = "Show customer products only"
        Me.chkCustomerSpecific.UseVisualStyleBackColor = True
        '
        'chkShowUnits
        '
        Me.chkShowUnits.AutoSize = True
        Me.chkShowUnits.Checked = True
        Me.chkShowUnits.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowUnits.Location = New System.Drawing.Point(156, 11)
        Me.chkShowUnits.Name = "chkShowUnits"
        Me.chkShowUnits.Size = New System.Drawing.Size(88, 17)
        Me.chkShowUnits.TabIndex = 4
        Me.chkShowUnits.Text = "Show units"
        Me.chkShowUnits.UseVisualStyleBackColor = True
        '
        'chkShowFinal
        '
        Me.chkShowFinal.AutoSize = True
        Me.chkShowFinal.Checked = True
        Me.chkShowFinal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowFinal.Location = New System.Drawing.Point(11, 47)
        Me.chkShowFinal.Name = "chkShowFinal"
        Me.chkShowFinal.Size = New System.Drawing.Size(138, 17)
        Me.chkShowFinal.TabIndex = 2
        Me.chkShowFinal.Text = "Show final products"
        Me.chkShowFinal.UseVisualStyleBackColor = True
        '
        'chkShowInspected
        '
        Me.chkShowInspected.AutoSize = True
        Me.chkShowInspected.Checked = True
        Me.chkShowInspected.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowInspected.Location = New System.Drawing.Point(11, 29)
        Me.chkShowInspected.Name = "chkShowInspected"
        Me.chkShowInspected.Size = New System.Drawing.Size(186, 17)
        Me.chkShowInspected.TabIndex = 1
        Me.chkShowInspected.Text = "Show intermediate products"
        Me.chkShowInspected.UseVisualStyleBackColor = True
        '
        'chkShowRaw
        '
        Me.chkShowRaw.AutoSize = True
        Me.chkShowRaw.Checked = True
        Me.chkShowRaw.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowRaw.Location = New System.Drawing.Point(11, 11)
        Me.chkShowRaw.Name = "chkShowRaw"
        Me.chkShowRaw.Size = New System.Drawing.Size(139, 17)
        Me.chkShowRaw.TabIndex = 0
        Me.chkShowRaw.Text = "Show raw materials"
        Me.chkShowRaw.UseVisualStyleBackColor = True
        '
        'frmCustomerAvailabilityWeek
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(932, 414)
        Me.Controls.Add(Me.grpStockCodes)
        Me.Controls.Add(Me.grpDates)
        Me.Controls.Add(Me.grpButtons)
        Me.Controls.Add(Me.flexDemand)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmCustomerAvailabilityWeek"
        Me.ShowInTaskbar = False
        Me.Text = "Enter Weekly Customer Availability by Customer"
        Me.grpDates.ResumeLayout(False)
        Me.grpButtons.ResumeLayout(False)
        CType(Me.flexDemand, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpStockCodes.ResumeLayout(False)
        Me.grpStockCodes.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents cboWeekTo As RentaRio.FlatComboBox
    Friend WithEvents cboWeekFrom As RentaRio.FlatComboBox
    Friend WithEvents cboCustomer As RentaRio.FlatComboBox
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnFill As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents flexDemand As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpStockCodes As System.Windows.Forms.GroupBox
    Friend WithEvents chkCustomerSpecific As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowUnits As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowFinal As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowInspected As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowRaw As System.Windows.Forms.CheckBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustomerAvailability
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCustomerAvailability))
		Me.flexForecast = New C1.Win.C1FlexGrid.C1FlexGrid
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
		CType(Me.flexForecast, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.grpDates.SuspendLayout()
		Me.grpButtons.SuspendLayout()
		Me.SuspendLayout()
		'
		'flexForecast
		'
		Me.flexForecast.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.flexForecast.ColumnInfo = "0,0,0,0,0,90,Columns:"
		Me.flexForecast.Font = New System.Drawing.Font("Verdana", 8.25!)
		Me.flexForecast.Location = New System.Drawing.Point(3, 79)
		Me.flexForecast.Name = "flexForecast"
		Me.flexForecast.Rows.Count = 0
		Me.flexForecast.Rows.DefaultSize = 18
		Me.flexForecast.Rows.Fixed = 0
		Me.flexForecast.Size = New System.Drawing.Size(603, 292)
		Me.flexForecast.StyleInfo = resources.GetString("flexForecast.StyleInfo")
		Me.flexForecast.TabIndex = 40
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
		Me.grpDates.Size = New System.Drawing.Size(356, 70)
		Me.grpDates.TabIndex = 39
		Me.grpDates.TabStop = False
		'
		'cboWeekTo
		'
		Me.cboWeekTo.BorderStyle = RentaRio.FlatComboBox.BorderType.ThinDotted
		Me.cboWeekTo.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
		Me.cboWeekTo.ColumnNum = 1
		Me.cboWeekTo.ColumnWidth = "121"
		Me.cboWeekTo.DisplayMember = "Text"
		Me.cboWeekTo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
		Me.cboWeekTo.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
		Me.cboWeekTo.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
		Me.cboWeekTo.DropDownForeColor = System.Drawing.Color.Black
		Me.cboWeekTo.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
		Me.cboWeekTo.DropDownWidth = 141
		Me.cboWeekTo.GridLineColor = System.Drawing.Color.LightGray
		Me.cboWeekTo.GridLineHorizontal = False
		Me.cboWeekTo.GridLineVertical = False
		Me.cboWeekTo.HighlightBorderColor = System.Drawing.Color.Blue
		Me.cboWeekTo.HighlightBorderOnMouseEvents = True
		Me.cboWeekTo.LimitToList = True
		Me.cboWeekTo.LoadingType = RentaRio.FlatComboBox.ComboDataSource.CustomCommand
		Me.cboWeekTo.Location = New System.Drawing.Point(240, 42)
		Me.cboWeekTo.ManagingFastMouseMoving = True
		Me.cboWeekTo.ManagingFastMouseMovingInterval = 30
		Me.cboWeekTo.Name = "cboWeekTo"
		Me.cboWeekTo.NormalBorderColor = System.Drawing.Color.Black
		Me.cboWeekTo.Size = New System.Drawing.Size(106, 22)
		Me.cboWeekTo.TabIndex = 14
		'
		'cboWeekFrom
		'
		Me.cboWeekFrom.BorderStyle = RentaRio.FlatComboBox.BorderType.ThinDotted
		Me.cboWeekFrom.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
		Me.cboWeekFrom.ColumnNum = 1
		Me.cboWeekFrom.ColumnWidth = "121"
		Me.cboWeekFrom.DisplayMember = "Text"
		Me.cboWeekFrom.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
		Me.cboWeekFrom.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
		Me.cboWeekFrom.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
		Me.cboWeekFrom.DropDownForeColor = System.Drawing.Color.Black
		Me.cboWeekFrom.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
		Me.cboWeekFrom.DropDownWidth = 141
		Me.cboWeekFrom.GridLineColor = System.Drawing.Color.LightGray
		Me.cboWeekFrom.GridLineHorizontal = False
		Me.cboWeekFrom.GridLineVertical = False
		Me.cboWeekFrom.HighlightBorderColor = System.Drawing.Color.Blue
		Me.cboWeekFrom.HighlightBorderOnMouseEvents = True
		Me.cboWeekFrom.LimitToList = True
		Me.cboWeekFrom.LoadingType = RentaRio.FlatComboBox.ComboDataSource.CustomCommand
		Me.cboWeekFrom.Location = New System.Drawing.Point(102, 42)
		Me.cboWeekFrom.ManagingFastMouseMoving = True
		Me.cboWeekFrom.ManagingFastMouseMovingInterval = 30
		Me.cboWeekFrom.Name = "cboWeekFrom"
		Me.cboWeekFrom.NormalBorderColor = System.Drawing.Color.Black
		Me.cboWeekFrom.Size = New System.Drawing.Size(106, 22)
		Me.cboWeekFrom.TabIndex = 13
		'
		'cboCustomer
		'
		Me.cboCustomer.BorderStyle = RentaRio.FlatComboBox.BorderType.ThinDotted
		Me.cboCustomer.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
		Me.cboCustomer.ColumnNum = 1
		Me.cboCustomer.ColumnWidth = "121"
		Me.cboCustomer.DisplayMember = "Text"
		Me.cboCustomer.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
		Me.cboCustomer.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
		Me.cboCustomer.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
		Me.cboCustomer.DropDownForeColor = System.Drawing.Color.Black
		Me.cboCustomer.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
		Me.cboCustomer.DropDownWidth = 141
		Me.cboCustomer.GridLineColor = System.Drawing.Color.LightGray
		Me.cboCustomer.GridLineHorizontal = False
		Me.cboCustomer.GridLineVertical = False
		Me.cboCustomer.HighlightBorderColor = System.Drawing.Color.Blue
		Me.cboCustomer.HighlightBorderOnMouseEvents = True
		Me.cboCustomer.LimitToList = True
		Me.cboCustomer.LoadingType = RentaRio.FlatComboBox.ComboDataSource.CustomCommand
		Me.cboCustomer.Location = New System.Drawing.Point(102, 14)
		Me.cboCustomer.ManagingFastMouseMoving = True
		Me.cboCustomer.ManagingFastMouseMovingInterval = 30
		Me.cboCustomer.Name = "cboCustomer"
		Me.cboCustomer.NormalBorderColor = System.Drawing.Color.Black
		Me.cboCustomer.Size = New System.Drawing.Size(244, 22)
		Me.cboCustomer.TabIndex = 12
		'
		'lblSelect
		'
		Me.lblSelect.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.lblSelect.Location = New System.Drawing.Point(8, 18)
		Me.lblSelect.Name = "lblSelect"
		Me.lblSelect.Size = New System.Drawing.Size(90, 14)
		Me.lblSelect.TabIndex = 8
		Me.lblSelect.Text = "Customer"
		Me.lblSelect.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'lblTo
		'
		Me.lblTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.lblTo.Location = New System.Drawing.Point(208, 46)
		Me.lblTo.Name = "lblTo"
		Me.lblTo.Size = New System.Drawing.Size(31, 14)
		Me.lblTo.TabIndex = 7
		Me.lblTo.Text = "and"
		Me.lblTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'lblFrom
		'
		Me.lblFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.lblFrom.Location = New System.Drawing.Point(12, 46)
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
		Me.grpButtons.Location = New System.Drawing.Point(410, 3)
		Me.grpButtons.Name = "grpButtons"
		Me.grpButtons.Size = New System.Drawing.Size(196, 48)
		Me.grpButtons.TabIndex = 38
		Me.grpButtons.TabStop = False
		'
		'btnFill
		'
		Me.btnFill.BorderColor = System.Drawing.SystemColors.Control
		Me.btnFill.DialogResult = System.Windows.Forms.DialogResult.None
		Me.btnFill.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
		Me.btnFill.ForeColor = System.Drawing.Color.DarkMagenta
		Me.btnFill.Location = New System.Drawing.Point(6, 11)
		Me.btnFill.Name = "btnFill"
		Me.btnFill.Size = New System.Drawing.Size(89, 31)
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
		Me.btnClose.Location = New System.Drawing.Point(101, 11)
		Me.btnClose.Name = "btnClose"
		Me.btnClose.Size = New System.Drawing.Size(89, 31)
		Me.btnClose.TabIndex = 3
		Me.btnClose.TabStop = False
		Me.btnClose.Text = "Close"
		Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'frmCustomerAvailability
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(609, 372)
		Me.Controls.Add(Me.flexForecast)
		Me.Controls.Add(Me.grpDates)
		Me.Controls.Add(Me.grpButtons)
		Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.Name = "frmCustomerAvailability"
		Me.ShowInTaskbar = False
		Me.Text = "View Customer Availability"
		CType(Me.flexForecast, System.ComponentModel.ISupportInitialize).EndInit()
		Me.grpDates.ResumeLayout(False)
		Me.grpButtons.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents flexForecast As C1.Win.C1FlexGrid.C1FlexGrid
	Friend WithEvents grpDates As System.Windows.Forms.GroupBox
	Friend WithEvents cboWeekTo As RentaRio.FlatComboBox
	Friend WithEvents cboWeekFrom As RentaRio.FlatComboBox
	Friend WithEvents cboCustomer As RentaRio.FlatComboBox
	Friend WithEvents lblSelect As System.Windows.Forms.Label
	Friend WithEvents lblTo As System.Windows.Forms.Label
	Friend WithEvents lblFrom As System.Windows.Forms.Label
	Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
	Friend WithEvents btnClose As RentaRio.FlatButton
	Friend WithEvents btnFill As RentaRio.FlatButton
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdjustStockMulti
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdjustStockMulti))
        Me.tbcAdjustment = New System.Windows.Forms.TabControl
        Me.tabTransfer = New System.Windows.Forms.TabPage
        Me.txtTransferReason = New System.Windows.Forms.TextBox
        Me.lblTransferReason = New System.Windows.Forms.Label
        Me.btnTransfer = New RentaRio.FlatButton
        Me.cboNewLocation = New RentaRio.FlatComboBox
        Me.lblNewLocation = New System.Windows.Forms.Label
        Me.tabClose = New System.Windows.Forms.TabPage
        Me.btnCloseStock = New RentaRio.FlatButton
        Me.txtCloseReason = New System.Windows.Forms.TextBox
        Me.lblCloseReason = New System.Windows.Forms.Label
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.cboStockCode = New RentaRio.FlatComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboStockType = New RentaRio.FlatComboBox
        Me.cboLocation = New RentaRio.FlatComboBox
        Me.lblStockType = New System.Windows.Forms.Label
        Me.lblLocation = New System.Windows.Forms.Label
        Me.flexStock = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btnGo = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.tbcAdjustment.SuspendLayout()
        Me.tabTransfer.SuspendLayout()
        Me.tabClose.SuspendLayout()
        Me.grpDates.SuspendLayout()
        CType(Me.flexStock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbcAdjustment
        '
        Me.tbcAdjustment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcAdjustment.Controls.Add(Me.tabTransfer)
        Me.tbcAdjustment.Controls.Add(Me.tabClose)
        Me.tbcAdjustment.Location = New System.Drawing.Point(3, 366)
        Me.tbcAdjustment.Name = "tbcAdjustment"
        Me.tbcAdjustment.SelectedIndex = 0
        Me.tbcAdjustment.Size = New System.Drawing.Size(761, 172)
        Me.tbcAdjustment.TabIndex = 4
        '
        'tabTransfer
        '
        Me.tabTransfer.Controls.Add(Me.txtTransferReason)
        Me.tabTransfer.Controls.Add(Me.lblTransferReason)
        Me.tabTransfer.Controls.Add(Me.btnTransfer)
        Me.tabTransfer.Controls.Add(Me.cboNewLocation)
        Me.tabTransfer.Controls.Add(Me.lblNewLocation)
        Me.tabTransfer.Location = New System.Drawing.Point(4, 22)
        Me.tabTransfer.Name = "tabTransfer"
        Me.tabTransfer.Padding = New System.Windows.Forms.Padding(3)
        Me.tabTransfer.Size = New System.Drawing.Size(753, 146)
        Me.tabTransfer.TabIndex = 1
        Me.tabTransfer.Text = "Transfer stock"
        Me.tabTransfer.UseVisualStyleBackColor = True
        '
        'txtTransferReason
        '
        Me.txtTransferReason.Location = New System.Drawing.Point(107, 34)
        Me.txtTransferReason.Name = "txtTransferReason"
        Me.txtTransferReason.Size = New System.Drawing.Size(335, 21)
        Me.txtTransferReason.TabIndex = 21
        '
        'lblTransferReason
        '
        Me.lblTransferReason.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTransferReason.Location = New System.Drawing.Point(8, 34)
        Me.lblTransferReason.Name = "lblTransferReason"
        Me.lblTransferReason.Size = New System.Drawing.Size(93, 21)
        Me.lblTransferReason.TabIndex = 20
        Me.lblTransferReason.Text = "Reason"
        Me.lblTransferReason.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnTransfer
        '
        Me.btnTransfer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTransfer.BorderColor = System.Drawing.SystemColors.Control
        Me.btnTransfer.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnTransfer.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTransfer.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTransfer.Location = New System.Drawing.Point(644, 6)
        Me.btnTransfer.Name = "btnTransfer"
        Me.btnTransfer.Size = New System.Drawing.Size(104, 31)
        Me.btnTransfer.TabIndex = 16
        Me.btnTransfer.TabStop = False
        Me.btnTransfer.Text = "Transfer"
        Me.btnTransfer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboNewLocation
        '
        Me.cboNewLocation.BorderStyle = RentaRio.FlatComboBox.BorderType.Custom_Dark
        Me.cboNewLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboNewLocation.ColumnNum = CType(1, Long)
        Me.cboNewLocation.ColumnWidth = "121"
        Me.cboNewLocation.DisplayMember = "Text"
        Me.cboNewLocation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboNewLocation.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboNewLocation.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboNewLocation.DropDownForeColor = System.Drawing.Color.Black
        Me.cboNewLocation.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Custom_Style_Dropdown_List
        Me.cboNewLocation.DropDownWidth = 141
        Me.cboNewLocation.GridLineColor = System.Drawing.Color.LightGray
        Me.cboNewLocation.GridLineHorizontal = False
        Me.cboNewLocation.GridLineVertical = False
        Me.cboNewLocation.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboNewLocation.HighlightBorderOnMouseEvents = True
        Me.cboNewLocation.LimitToList = True
        Me.cboNewLocation.LoadingType = RentaRio.FlatComboBox.ComboDataSource.SQL
        Me.cboNewLocation.Location = New System.Drawing.Point(107, 6)
        Me.cboNewLocation.ManagingFastMouseMoving = True
        Me.cboNewLocation.ManagingFastMouseMovingInterval = 30
        Me.cboNewLocation.Name = "cboNewLocation"
        Me.cboNewLocation.NormalBorderColor = System.Drawing.Color.Black
        Me.cboNewLocation.Size = New System.Drawing.Size(335, 22)
        Me.cboNewLocation.TabIndex = 15
        '
        'lblNewLocation
        '
        Me.lblNewLocation.Location = New System.Drawing.Point(8, 6)
        Me.lblNewLocation.Name = "lblNewLocation"
        Me.lblNewLocation.Size = New System.Drawing.Size(93, 22)
        Me.lblNewLocation.TabIndex = 0
        Me.lblNewLocation.Text = "New location"
        Me.lblNewLocation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tabClose
        '
        Me.tabClose.Controls.Add(Me.btnCloseStock)
        Me.tabClose.Controls.Add(Me.txtCloseReason)
        Me.tabClose.Controls.Add(Me.lblCloseReason)
        Me.tabClose.Location = New System.Drawing.Point(4, 22)
        Me.tabClose.Name = "tabClose"
        Me.tabClose.Size = New System.Drawing.Size(753, 146)
        Me.tabClose.TabIndex = 3
        Me.tabClose.Text = "Close stock"
        Me.tabClose.UseVisualStyleBackColor = True
        '
        'btnCloseStock
        '
        Me.btnCloseStock.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCloseStock.BorderColor = System.Drawing.SystemColors.Control
        Me.btnCloseStock.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnCloseStock.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCloseStock.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnCloseStock.Location = New System.Drawing.Point(648, 12)
        Me.btnCloseStock.Name = "btnCloseStock"
        Me.btnCloseStock.Size = New System.Drawing.Size(100, 31)
        Me.btnCloseStock.TabIndex = 21
        Me.btnCloseStock.TabStop = False
        Me.btnCloseStock.Text = "Close Stock"
        Me.btnCloseStock.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtCloseReason
        '
        Me.txtCloseReason.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCloseReason.Location = New System.Drawing.Point(107, 12)
        Me.txtCloseReason.Name = "txtCloseReason"
        Me.txtCloseReason.Size = New System.Drawing.Size(535, 21)
        Me.txtCloseReason.TabIndex = 22
        '
        'lblCloseReason
        '
        Me.lblCloseReason.Location = New System.Drawing.Point(8, 12)
        Me.lblCloseReason.Name = "lblCloseReason"
        Me.lblCloseReason.Size = New System.Drawing.Size(93, 21)
        Me.lblCloseReason.TabIndex = 20
        Me.lblCloseReason.Text = "Reason"
        Me.lblCloseReason.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.cboStockCode)
        Me.grpDates.Controls.Add(Me.Label1)
        Me.grpDates.Controls.Add(Me.cboStockType)
        Me.grpDates.Controls.Add(Me.cboLocation)
        Me.grpDates.Controls.Add(Me.lblStockType)
        Me.grpDates.Controls.Add(Me.lblLocation)
        Me.grpDates.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpDates.Location = New System.Drawing.Point(3, 3)
        Me.grpDates.Name = "grpDates"
        Me.grpDates.Size = New System.Drawing.Size(395, 99)
        Me.grpDates.TabIndex = 35
        Me.grpDates.TabStop = False
        '
        'cboStockCode
        '
        Me.cboStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.Custom_Light
        Me.cboStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockCode.ColumnNum = CType(1, Long)
        Me.cboStockCode.ColumnWidth = "121"
        Me.cboStockCode.DisplayMember = "Text"
        Me.cboStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Custom_Style_Dropdown_List
        Me.cboStockCode.DropDownWidth = 141
        Me.cboStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockCode.GridLineHorizontal = False
        Me.cboStockCode.GridLineVertical = False
        Me.cboStockCode.LimitToList = True
        Me.cboStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.SQL
        Me.cboStockCode.Location = New System.Drawing.Point(111, 69)
        Me.cboStockCode.ManagingFastMouseMoving = True
        Me.cboStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboStockCode.Name = "cboStockCode"
        Me.cboStockCode.Size = New System.Drawing.Size(274, 22)
        Me.cboStockCode.TabIndex = 17
        '
        'Label1
        '
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(9, 71)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(102, 18)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Stock Code"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboStockType
        '
        Me.cboStockType.BorderStyle = RentaRio.FlatComboBox.BorderType.Custom_Light
        Me.cboStockType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockType.ColumnNum = CType(1, Long)
        Me.cboStockType.ColumnWidth = "121"
        Me.cboStockType.DisplayMember = "Text"
        Me.cboStockType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockType.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Custom_Style_Dropdown_List
        Me.cboStockType.DropDownWidth = 141
        Me.cboStockType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockType.GridLineHorizontal = False
        Me.cboStockType.GridLineVertical = False
        Me.cboStockType.LimitToList = True
        Me.cboStockType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.SQL
        Me.cboStockType.Location = New System.Drawing.Point(111, 41)
        Me.cboStockType.ManagingFastMouseMoving = True
        Me.cboStockType.ManagingFastMouseMovingInterval = 30
        Me.cboStockType.Name = "cboStockType"
        Me.cboStockType.Size = New System.Drawing.Size(274, 22)
        Me.cboStockType.TabIndex = 14
        '
        'cboLocation
        '
        Me.cboLocation.BorderStyle = RentaRio.FlatComboBox.BorderType.Custom_Light
        Me.cboLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLocation.ColumnNum = CType(1, Long)
        Me.cboLocation.ColumnWidth = "121"
        Me.cboLocation.DisplayMember = "Text"
        Me.cboLocation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLocation.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboLocation.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLocation.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Custom_Style_Dropdown_List
        Me.cboLocation.DropDownWidth = 141
        Me.cboLocation.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLocation.GridLineHorizontal = False
        Me.cboLocation.GridLineVertical = False
        Me.cboLocation.LimitToList = True
        Me.cboLocation.LoadingType = RentaRio.FlatComboBox.ComboDataSource.SQL
        Me.cboLocation.Location = New System.Drawing.Point(111, 13)
        Me.cboLocation.ManagingFastMouseMoving = True
        Me.cboLocation.ManagingFastMouseMovingInterval = 30
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(274, 22)
        Me.cboLocation.TabIndex = 13
        '
        'lblStockType
        '
        Me.lblStockType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStockType.Location = New System.Drawing.Point(9, 43)
        Me.lblStockType.Name = "lblStockType"
        Me.lblStockType.Size = New System.Drawing.Size(102, 18)
        Me.lblStockType.TabIndex = 7
        Me.lblStockType.Text = "Stock type"
        Me.lblStockType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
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
        'flexStock
        '
        Me.flexStock.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexStock.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexStock.Location = New System.Drawing.Point(3, 125)
        Me.flexStock.Name = "flexStock"
        Me.flexStock.Rows.Count = 0
        Me.flexStock.Rows.DefaultSize = 20
        Me.flexStock.Rows.Fixed = 0
        Me.flexStock.Size = New System.Drawing.Size(761, 235)
        Me.flexStock.StyleInfo = resources.GetString("flexStock.StyleInfo")
        Me.flexStock.TabIndex = 36
        '
        'btnGo
        '
        Me.btnGo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGo.BorderColor = System.Drawing.SystemColors.Control
        Me.btnGo.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnGo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGo.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnGo.Location = New System.Drawing.Point(6, 50)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(83, 31)
        Me.btnGo.TabIndex = 37
        Me.btnGo.TabStop = False
        Me.btnGo.Text = "GO"
        Me.btnGo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(6, 13)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(83, 31)
        Me.btnClose.TabIndex = 38
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.Controls.Add(Me.btnGo)
        Me.grpButtons.Location = New System.Drawing.Point(668, 3)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(96, 89)
        Me.grpButtons.TabIndex = 39
        Me.grpButtons.TabStop = False
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Location = New System.Drawing.Point(4, 104)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(79, 17)
        Me.chkSelectAll.TabIndex = 40
        Me.chkSelectAll.Text = "Select All"
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'frmAdjustStockMulti
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(767, 541)
        Me.Controls.Add(Me.chkSelectAll)
        Me.Controls.Add(Me.grpButtons)
        Me.Controls.Add(Me.tbcAdjustment)
        Me.Controls.Add(Me.flexStock)
        Me.Controls.Add(Me.grpDates)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmAdjustStockMulti"
        Me.ShowInTaskbar = False
        Me.Text = "Adjust multi stock"
        Me.tbcAdjustment.ResumeLayout(False)
        Me.tabTransfer.ResumeLayout(False)
        Me.tabTransfer.PerformLayout()
        Me.tabClose.ResumeLayout(False)
        Me.tabClose.PerformLayout()
        Me.grpDates.ResumeLayout(False)
        CType(Me.flexStock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblNewLocation As System.Windows.Forms.Label
    Friend WithEvents cboNewLocation As RentaRio.FlatComboBox
    Friend WithEvents tbcAdjustment As System.Windows.Forms.TabControl
    Friend WithEvents tabTransfer As System.Windows.Forms.TabPage
    Friend WithEvents tabClose As System.Windows.Forms.TabPage
    Friend WithEvents btnTransfer As RentaRio.FlatButton
    Friend WithEvents btnCloseStock As RentaRio.FlatButton
    Friend WithEvents txtCloseReason As System.Windows.Forms.TextBox
    Friend WithEvents lblCloseReason As System.Windows.Forms.Label
    Friend WithEvents txtTransferReason As System.Windows.Forms.TextBox
    Friend WithEvents lblTransferReason As System.Windows.Forms.Label
    Friend WithEvents flexStock As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents cboStockType As RentaRio.FlatComboBox
    Friend WithEvents cboLocation As RentaRio.FlatComboBox
    Friend WithEvents lblStockType As System.Windows.Forms.Label
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents cboStockCode As RentaRio.FlatComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnGo As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
End Class

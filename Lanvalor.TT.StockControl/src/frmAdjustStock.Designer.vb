Partial Class frmAdjustStock
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdjustStock))
        Me.tbcStock = New System.Windows.Forms.TabControl
        Me.tabAdjust = New System.Windows.Forms.TabPage
        Me.tbcAdjustment = New System.Windows.Forms.TabControl
        Me.tabQuantities = New System.Windows.Forms.TabPage
        Me.flexItems = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btnAdjust = New RentaRio.FlatButton
        Me.txtReason = New System.Windows.Forms.TextBox
        Me.lblReason = New System.Windows.Forms.Label
        Me.tabTransfer = New System.Windows.Forms.TabPage
        Me.txtGrossWeight = New System.Windows.Forms.TextBox
        Me.lnkGrossWeight = New System.Windows.Forms.LinkLabel
        Me.cboTfrSplitpalletType = New RentaRio.FlatComboBox
        Me.lblSplitPalletType = New System.Windows.Forms.Label
        Me.chkTransferWholePallet = New System.Windows.Forms.CheckBox
        Me.flexTransfer = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.txtRef = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtTransferReason = New System.Windows.Forms.TextBox
        Me.lblTransferReason = New System.Windows.Forms.Label
        Me.btnTransfer = New RentaRio.FlatButton
        Me.cboNewLocation = New RentaRio.FlatComboBox
        Me.lblNewLocation = New System.Windows.Forms.Label
        Me.tabCodes = New System.Windows.Forms.TabPage
        Me.btnAdjustCodes = New RentaRio.FlatButton
        Me.txtCodeReason = New System.Windows.Forms.TextBox
        Me.lblCodeReason = New System.Windows.Forms.Label
        Me.flexCodes = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabSplit = New System.Windows.Forms.TabPage
        Me.btnSplit = New RentaRio.FlatButton
        Me.cboSplitPalletType = New RentaRio.FlatComboBox
        Me.lblSplitPallet = New System.Windows.Forms.Label
        Me.flexSplit = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabClose = New System.Windows.Forms.TabPage
        Me.btnCloseStock = New RentaRio.FlatButton
        Me.txtCloseReason = New System.Windows.Forms.TextBox
        Me.lblCloseReason = New System.Windows.Forms.Label
        Me.grpLabel = New System.Windows.Forms.GroupBox
        Me.flexLabel = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpBarcode = New System.Windows.Forms.GroupBox
        Me.btnPrintLabel = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.txtBarcode = New System.Windows.Forms.TextBox
        Me.btnGo = New RentaRio.FlatButton
        Me.tabFind = New System.Windows.Forms.TabPage
        Me.btnFillGrid = New RentaRio.FlatButton
        Me.flexStock = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblDateFrom = New System.Windows.Forms.Label
        Me.chkClosed = New System.Windows.Forms.CheckBox
        Me.cboStockType = New RentaRio.FlatComboBox
        Me.cboLocation = New RentaRio.FlatComboBox
        Me.lblStockType = New System.Windows.Forms.Label
        Me.lblLocation = New System.Windows.Forms.Label
        Me.COMScales = New System.IO.Ports.SerialPort(Me.components)
        Me.tbcStock.SuspendLayout()
        Me.tabAdjust.SuspendLayout()
        Me.tbcAdjustment.SuspendLayout()
        Me.tabQuantities.SuspendLayout()
        CType(Me.flexItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabTransfer.SuspendLayout()
        CType(Me.flexTransfer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabCodes.SuspendLayout()
        CType(Me.flexCodes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSplit.SuspendLayout()
        CType(Me.flexSplit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabClose.SuspendLayout()
        Me.grpLabel.SuspendLayout()
        CType(Me.flexLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBarcode.SuspendLayout()
        Me.tabFind.SuspendLayout()
        CType(Me.flexStock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDates.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbcStock
        '
        Me.tbcStock.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcStock.Controls.Add(Me.tabAdjust)
        Me.tbcStock.Controls.Add(Me.tabFind)
        Me.tbcStock.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbcStock.Location = New System.Drawing.Point(2, 3)
        Me.tbcStock.Name = "tbcStock"
        Me.tbcStock.SelectedIndex = 0
        Me.tbcStock.Size = New System.Drawing.Size(709, 438)
        Me.tbcStock.TabIndex = 0
        '
        'tabAdjust
        '
        Me.tabAdjust.BackColor = System.Drawing.SystemColors.Control
        Me.tabAdjust.Controls.Add(Me.tbcAdjustment)
        Me.tabAdjust.Controls.Add(Me.grpLabel)
        Me.tabAdjust.Controls.Add(Me.grpBarcode)
        Me.tabAdjust.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabAdjust.Location = New System.Drawing.Point(4, 22)
        Me.tabAdjust.Name = "tabAdjust"
        Me.tabAdjust.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAdjust.Size = New System.Drawing.Size(701, 412)
        Me.tabAdjust.TabIndex = 0
        Me.tabAdjust.Text = "Adjust stock"
        '
        'tbcAdjustment
        '
        Me.tbcAdjustment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcAdjustment.Controls.Add(Me.tabQuantities)
        Me.tbcAdjustment.Controls.Add(Me.tabTransfer)
        Me.tbcAdjustment.Controls.Add(Me.tabCodes)
        Me.tbcAdjustment.Controls.Add(Me.tabSplit)
        Me.tbcAdjustment.Controls.Add(Me.tabClose)
        Me.tbcAdjustment.Location = New System.Drawing.Point(6, 201)
        Me.tbcAdjustment.Name = "tbcAdjustment"
        Me.tbcAdjustment.SelectedIndex = 0
        Me.tbcAdjustment.Size = New System.Drawing.Size(688, 208)
        Me.tbcAdjustment.TabIndex = 4
        '
        'tabQuantities
        '
        Me.tabQuantities.Controls.Add(Me.flexItems)
        Me.tabQuantities.Controls.Add(Me.btnAdjust)
        Me.tabQuantities.Controls.Add(Me.txtReason)
        Me.tabQuantities.Controls.Add(Me.lblReason)
        Me.tabQuantities.Location = New System.Drawing.Point(4, 22)
        Me.tabQuantities.Name = "tabQuantities"
        Me.tabQuantities.Padding = New System.Windows.Forms.Padding(3)
        Me.tabQuantities.Size = New System.Drawing.Size(680, 182)
        Me.tabQuantities.TabIndex = 0
        Me.tabQuantities.Text = "Adjust quantities"
        Me.tabQuantities.UseVisualStyleBackColor = True
        '
        'flexItems
        '
        Me.flexItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexItems.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexItems.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flexItems.Location = New System.Drawing.Point(3, 3)
        Me.flexItems.Name = "flexItems"
        Me.flexItems.Rows.Count = 0
        Me.flexItems.Rows.DefaultSize = 18
        Me.flexItems.Rows.Fixed = 0
        Me.flexItems.Size = New System.Drawing.Size(677, 139)
        Me.flexItems.StyleInfo = resources.GetString("flexItems.StyleInfo")
        Me.flexItems.TabIndex = 3
        '
        'btnAdjust
        '
        Me.btnAdjust.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdjust.BorderColor = System.Drawing.SystemColors.Control
        Me.btnAdjust.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnAdjust.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdjust.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnAdjust.Location = New System.Drawing.Point(577, 148)
        Me.btnAdjust.Name = "btnAdjust"
        Me.btnAdjust.Size = New System.Drawing.Size(100, 31)
        Me.btnAdjust.TabIndex = 5
        Me.btnAdjust.TabStop = False
        Me.btnAdjust.Text = "Adjust"
        Me.btnAdjust.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtReason
        '
        Me.txtReason.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReason.Location = New System.Drawing.Point(107, 148)
        Me.txtReason.Name = "txtReason"
        Me.txtReason.Size = New System.Drawing.Size(464, 21)
        Me.txtReason.TabIndex = 16
        '
        'lblReason
        '
        Me.lblReason.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblReason.Location = New System.Drawing.Point(8, 148)
        Me.lblReason.Name = "lblReason"
        Me.lblReason.Size = New System.Drawing.Size(93, 21)
        Me.lblReason.TabIndex = 1
        Me.lblReason.Text = "Reason"
        Me.lblReason.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tabTransfer
        '
        Me.tabTransfer.Controls.Add(Me.txtGrossWeight)
        Me.tabTransfer.Controls.Add(Me.lnkGrossWeight)
        Me.tabTransfer.Controls.Add(Me.cboTfrSplitpalletType)
        Me.tabTransfer.Controls.Add(Me.lblSplitPalletType)
        Me.tabTransfer.Controls.Add(Me.chkTransferWholePallet)
        Me.tabTransfer.Controls.Add(Me.flexTransfer)
        Me.tabTransfer.Controls.Add(Me.txtRef)
        Me.tabTransfer.Controls.Add(Me.Label1)
        Me.tabTransfer.Controls.Add(Me.txtTransferReason)
        Me.tabTransfer.Controls.Add(Me.lblTransferReason)
        Me.tabTransfer.Controls.Add(Me.btnTransfer)
        Me.tabTransfer.Controls.Add(Me.cboNewLocation)
        Me.tabTransfer.Controls.Add(Me.lblNewLocation)
        Me.tabTransfer.Location = New System.Drawing.Point(4, 22)
        Me.tabTransfer.Name = "tabTransfer"
        Me.tabTransfer.Padding = New System.Windows.Forms.Padding(3)
        Me.tabTransfer.Size = New System.Drawing.Size(680, 182)
        Me.tabTransfer.TabIndex = 1
        Me.tabTransfer.Text = "Transfer stock"
        Me.tabTransfer.UseVisualStyleBackColor = True
        '
        'txtGrossWeight
        '
        Me.txtGrossWeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGrossWeight.Location = New System.Drawing.Point(359, 151)
        Me.txtGrossWeight.Name = "txtGrossWeight"
        Me.txtGrossWeight.Size = New System.Drawing.Size(114, 21)
        Me.txtGrossWeight.TabIndex = 29
        '
        'lnkGrossWeight
        '
        Me.lnkGrossWeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkGrossWeight.AutoSize = True
        Me.lnkGrossWeight.Location = New System.Drawing.Point(359, 131)
        Me.lnkGrossWeight.Name = "lnkGrossWeight"
        Me.lnkGrossWeight.Size = New System.Drawing.Size(83, 13)
        Me.lnkGrossWeight.TabIndex = 28
        Me.lnkGrossWeight.TabStop = True
        Me.lnkGrossWeight.Text = "Gross Weight"
        '
        'cboTfrSplitpalletType
        '
        Me.cboTfrSplitpalletType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTfrSplitpalletType.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboTfrSplitpalletType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboTfrSplitpalletType.ColumnNum = 1
        Me.cboTfrSplitpalletType.ColumnWidth = "121"
        Me.cboTfrSplitpalletType.DisplayMember = "Text"
        Me.cboTfrSplitpalletType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboTfrSplitpalletType.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboTfrSplitpalletType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboTfrSplitpalletType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Simple
        Me.cboTfrSplitpalletType.DropDownWidth = 141
        Me.cboTfrSplitpalletType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboTfrSplitpalletType.GridLineHorizontal = False
        Me.cboTfrSplitpalletType.GridLineVertical = False
        Me.cboTfrSplitpalletType.LimitToList = True
        Me.cboTfrSplitpalletType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.SystemData
        Me.cboTfrSplitpalletType.Location = New System.Drawing.Point(107, 61)
        Me.cboTfrSplitpalletType.ManagingFastMouseMoving = True
        Me.cboTfrSplitpalletType.ManagingFastMouseMovingInterval = 30
        Me.cboTfrSplitpalletType.Name = "cboTfrSplitpalletType"
        Me.cboTfrSplitpalletType.Size = New System.Drawing.Size(370, 22)
        Me.cboTfrSplitpalletType.TabIndex = 27
        Me.cboTfrSplitpalletType.Visible = False
        '
        'lblSplitPalletType
        '
        Me.lblSplitPalletType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSplitPalletType.AutoSize = True
        Me.lblSplitPalletType.Location = New System.Drawing.Point(8, 66)
        Me.lblSplitPalletType.Name = "lblSplitPalletType"
        Me.lblSplitPalletType.Size = New System.Drawing.Size(96, 13)
        Me.lblSplitPalletType.TabIndex = 26
        Me.lblSplitPalletType.Text = "Split pallet type"
        Me.lblSplitPalletType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSplitPalletType.Visible = False
        '
        'chkTransferWholePallet
        '
        Me.chkTransferWholePallet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkTransferWholePallet.AutoSize = True
        Me.chkTransferWholePallet.Checked = True
        Me.chkTransferWholePallet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTransferWholePallet.Location = New System.Drawing.Point(526, 11)
        Me.chkTransferWholePallet.Name = "chkTransferWholePallet"
        Me.chkTransferWholePallet.Size = New System.Drawing.Size(148, 17)
        Me.chkTransferWholePallet.TabIndex = 25
        Me.chkTransferWholePallet.Text = "Transfer Whole Pallet"
        Me.chkTransferWholePallet.UseVisualStyleBackColor = True
        '
        'flexTransfer
        '
        Me.flexTransfer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexTransfer.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexTransfer.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flexTransfer.Location = New System.Drawing.Point(2, 89)
        Me.flexTransfer.Name = "flexTransfer"
        Me.flexTransfer.Rows.Count = 0
        Me.flexTransfer.Rows.DefaultSize = 18
        Me.flexTransfer.Rows.Fixed = 0
        Me.flexTransfer.Size = New System.Drawing.Size(348, 87)
        Me.flexTransfer.StyleInfo = resources.GetString("flexTransfer.StyleInfo")
        Me.flexTransfer.TabIndex = 24
        Me.flexTransfer.Visible = False
        '
        'txtRef
        '
        Me.txtRef.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRef.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRef.Location = New System.Drawing.Point(317, 34)
        Me.txtRef.MaxLength = 50
        Me.txtRef.Name = "txtRef"
        Me.txtRef.Size = New System.Drawing.Size(160, 21)
        Me.txtRef.TabIndex = 23
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(273, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 21)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Ref"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTransferReason
        '
        Me.txtTransferReason.Location = New System.Drawing.Point(107, 34)
        Me.txtTransferReason.Name = "txtTransferReason"
        Me.txtTransferReason.Size = New System.Drawing.Size(160, 21)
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
        Me.btnTransfer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTransfer.BorderColor = System.Drawing.SystemColors.Control
        Me.btnTransfer.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnTransfer.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTransfer.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTransfer.Location = New System.Drawing.Point(574, 145)
        Me.btnTransfer.Name = "btnTransfer"
        Me.btnTransfer.Size = New System.Drawing.Size(100, 31)
        Me.btnTransfer.TabIndex = 16
        Me.btnTransfer.TabStop = False
        Me.btnTransfer.Text = "Transfer"
        Me.btnTransfer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboNewLocation
        '
        Me.cboNewLocation.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboNewLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboNewLocation.ColumnNum = 1
        Me.cboNewLocation.ColumnWidth = "121"
        Me.cboNewLocation.DisplayMember = "Text"
        Me.cboNewLocation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboNewLocation.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboNewLocation.DropDownForeColor = System.Drawing.Color.Black
        Me.cboNewLocation.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Simple
        Me.cboNewLocation.DropDownWidth = 141
        Me.cboNewLocation.GridLineColor = System.Drawing.Color.LightGray
        Me.cboNewLocation.GridLineHorizontal = False
        Me.cboNewLocation.GridLineVertical = False
        Me.cboNewLocation.LimitToList = True
        Me.cboNewLocation.LoadingType = RentaRio.FlatComboBox.ComboDataSource.SystemData
        Me.cboNewLocation.Location = New System.Drawing.Point(107, 6)
        Me.cboNewLocation.ManagingFastMouseMoving = True
        Me.cboNewLocation.ManagingFastMouseMovingInterval = 30
        Me.cboNewLocation.Name = "cboNewLocation"
        Me.cboNewLocation.Size = New System.Drawing.Size(370, 22)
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
        'tabCodes
        '
        Me.tabCodes.Controls.Add(Me.btnAdjustCodes)
        Me.tabCodes.Controls.Add(Me.txtCodeReason)
        Me.tabCodes.Controls.Add(Me.lblCodeReason)
        Me.tabCodes.Controls.Add(Me.flexCodes)
        Me.tabCodes.Location = New System.Drawing.Point(4, 22)
        Me.tabCodes.Name = "tabCodes"
        Me.tabCodes.Size = New System.Drawing.Size(680, 182)
        Me.tabCodes.TabIndex = 2
        Me.tabCodes.Text = "Adjust stock codes"
        Me.tabCodes.UseVisualStyleBackColor = True
        '
        'btnAdjustCodes
        '
        Me.btnAdjustCodes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdjustCodes.BorderColor = System.Drawing.SystemColors.Control
        Me.btnAdjustCodes.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnAdjustCodes.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdjustCodes.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnAdjustCodes.Location = New System.Drawing.Point(577, 144)
        Me.btnAdjustCodes.Name = "btnAdjustCodes"
        Me.btnAdjustCodes.Size = New System.Drawing.Size(100, 31)
        Me.btnAdjustCodes.TabIndex = 18
        Me.btnAdjustCodes.TabStop = False
        Me.btnAdjustCodes.Text = "Adjust"
        Me.btnAdjustCodes.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtCodeReason
        '
        Me.txtCodeReason.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCodeReason.Location = New System.Drawing.Point(107, 144)
        Me.txtCodeReason.Name = "txtCodeReason"
        Me.txtCodeReason.Size = New System.Drawing.Size(464, 21)
        Me.txtCodeReason.TabIndex = 19
        '
        'lblCodeReason
        '
        Me.lblCodeReason.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCodeReason.Location = New System.Drawing.Point(8, 144)
        Me.lblCodeReason.Name = "lblCodeReason"
        Me.lblCodeReason.Size = New System.Drawing.Size(93, 21)
        Me.lblCodeReason.TabIndex = 17
        Me.lblCodeReason.Text = "Reason"
        Me.lblCodeReason.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'flexCodes
        '
        Me.flexCodes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexCodes.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexCodes.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flexCodes.Location = New System.Drawing.Point(3, 3)
        Me.flexCodes.Name = "flexCodes"
        Me.flexCodes.Rows.Count = 0
        Me.flexCodes.Rows.DefaultSize = 18
        Me.flexCodes.Rows.Fixed = 0
        Me.flexCodes.Size = New System.Drawing.Size(677, 135)
        Me.flexCodes.StyleInfo = resources.GetString("flexCodes.StyleInfo")
        Me.flexCodes.TabIndex = 4
        '
        'tabSplit
        '
        Me.tabSplit.Controls.Add(Me.btnSplit)
        Me.tabSplit.Controls.Add(Me.cboSplitPalletType)
        Me.tabSplit.Controls.Add(Me.lblSplitPallet)
        Me.tabSplit.Controls.Add(Me.flexSplit)
        Me.tabSplit.Location = New System.Drawing.Point(4, 22)
        Me.tabSplit.Name = "tabSplit"
        Me.tabSplit.Size = New System.Drawing.Size(680, 182)
        Me.tabSplit.TabIndex = 4
        Me.tabSplit.Text = "Split pallet"
        Me.tabSplit.UseVisualStyleBackColor = True
        '
        'btnSplit
        '
        Me.btnSplit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSplit.BorderColor = System.Drawing.SystemColors.Control
        Me.btnSplit.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnSplit.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSplit.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnSplit.Location = New System.Drawing.Point(577, 148)
        Me.btnSplit.Name = "btnSplit"
        Me.btnSplit.Size = New System.Drawing.Size(100, 31)
        Me.btnSplit.TabIndex = 18
        Me.btnSplit.TabStop = False
        Me.btnSplit.Text = "Split pallet"
        Me.btnSplit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboSplitPalletType
        '
        Me.cboSplitPalletType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSplitPalletType.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboSplitPalletType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSplitPalletType.ColumnNum = 1
        Me.cboSplitPalletType.ColumnWidth = "121"
        Me.cboSplitPalletType.DisplayMember = "Text"
        Me.cboSplitPalletType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSplitPalletType.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSplitPalletType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSplitPalletType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Simple
        Me.cboSplitPalletType.DropDownWidth = 141
        Me.cboSplitPalletType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSplitPalletType.GridLineHorizontal = False
        Me.cboSplitPalletType.GridLineVertical = False
        Me.cboSplitPalletType.LimitToList = True
        Me.cboSplitPalletType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.SystemData
        Me.cboSplitPalletType.Location = New System.Drawing.Point(113, 148)
        Me.cboSplitPalletType.ManagingFastMouseMoving = True
        Me.cboSplitPalletType.ManagingFastMouseMovingInterval = 30
        Me.cboSplitPalletType.Name = "cboSplitPalletType"
        Me.cboSplitPalletType.Size = New System.Drawing.Size(458, 22)
        Me.cboSplitPalletType.TabIndex = 17
        '
        'lblSplitPallet
        '
        Me.lblSplitPallet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSplitPallet.AutoSize = True
        Me.lblSplitPallet.Location = New System.Drawing.Point(14, 153)
        Me.lblSplitPallet.Name = "lblSplitPallet"
        Me.lblSplitPallet.Size = New System.Drawing.Size(96, 13)
        Me.lblSplitPallet.TabIndex = 16
        Me.lblSplitPallet.Text = "Split pallet type"
        Me.lblSplitPallet.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'flexSplit
        '
        Me.flexSplit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexSplit.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexSplit.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flexSplit.Location = New System.Drawing.Point(2, 3)
        Me.flexSplit.Name = "flexSplit"
        Me.flexSplit.Rows.Count = 0
        Me.flexSplit.Rows.DefaultSize = 18
        Me.flexSplit.Rows.Fixed = 0
        Me.flexSplit.Size = New System.Drawing.Size(677, 139)
        Me.flexSplit.StyleInfo = resources.GetString("flexSplit.StyleInfo")
        Me.flexSplit.TabIndex = 4
        '
        'tabClose
        '
        Me.tabClose.Controls.Add(Me.btnCloseStock)
        Me.tabClose.Controls.Add(Me.txtCloseReason)
        Me.tabClose.Controls.Add(Me.lblCloseReason)
        Me.tabClose.Location = New System.Drawing.Point(4, 22)
        Me.tabClose.Name = "tabClose"
        Me.tabClose.Size = New System.Drawing.Size(680, 182)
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
        Me.btnCloseStock.Location = New System.Drawing.Point(577, 12)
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
        Me.txtCloseReason.Size = New System.Drawing.Size(464, 21)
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
        'grpLabel
        '
        Me.grpLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpLabel.Controls.Add(Me.flexLabel)
        Me.grpLabel.Location = New System.Drawing.Point(6, 72)
        Me.grpLabel.Name = "grpLabel"
        Me.grpLabel.Size = New System.Drawing.Size(688, 123)
        Me.grpLabel.TabIndex = 2
        Me.grpLabel.TabStop = False
        Me.grpLabel.Text = "Label details"
        '
        'flexLabel
        '
        Me.flexLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexLabel.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexLabel.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flexLabel.Location = New System.Drawing.Point(6, 20)
        Me.flexLabel.Name = "flexLabel"
        Me.flexLabel.Rows.Count = 0
        Me.flexLabel.Rows.DefaultSize = 18
        Me.flexLabel.Rows.Fixed = 0
        Me.flexLabel.Size = New System.Drawing.Size(677, 97)
        Me.flexLabel.StyleInfo = resources.GetString("flexLabel.StyleInfo")
        Me.flexLabel.TabIndex = 2
        '
        'grpBarcode
        '
        Me.grpBarcode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBarcode.Controls.Add(Me.btnPrintLabel)
        Me.grpBarcode.Controls.Add(Me.btnClose)
        Me.grpBarcode.Controls.Add(Me.txtBarcode)
        Me.grpBarcode.Controls.Add(Me.btnGo)
        Me.grpBarcode.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpBarcode.Location = New System.Drawing.Point(6, 6)
        Me.grpBarcode.Name = "grpBarcode"
        Me.grpBarcode.Size = New System.Drawing.Size(689, 60)
        Me.grpBarcode.TabIndex = 1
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
        Me.btnPrintLabel.Location = New System.Drawing.Point(547, 22)
        Me.btnPrintLabel.Name = "btnPrintLabel"
        Me.btnPrintLabel.Size = New System.Drawing.Size(63, 31)
        Me.btnPrintLabel.TabIndex = 4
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
        Me.btnClose.Location = New System.Drawing.Point(609, 22)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(72, 31)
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
        Me.txtBarcode.Size = New System.Drawing.Size(475, 31)
        Me.txtBarcode.TabIndex = 1
        '
        'btnGo
        '
        Me.btnGo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGo.BorderColor = System.Drawing.SystemColors.Control
        Me.btnGo.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnGo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGo.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnGo.Location = New System.Drawing.Point(487, 22)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(58, 31)
        Me.btnGo.TabIndex = 0
        Me.btnGo.TabStop = False
        Me.btnGo.Text = "GO"
        Me.btnGo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tabFind
        '
        Me.tabFind.BackColor = System.Drawing.SystemColors.Control
        Me.tabFind.Controls.Add(Me.btnFillGrid)
        Me.tabFind.Controls.Add(Me.flexStock)
        Me.tabFind.Controls.Add(Me.grpDates)
        Me.tabFind.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabFind.Location = New System.Drawing.Point(4, 22)
        Me.tabFind.Name = "tabFind"
        Me.tabFind.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFind.Size = New System.Drawing.Size(701, 412)
        Me.tabFind.TabIndex = 1
        Me.tabFind.Text = "Find product"
        '
        'btnFillGrid
        '
        Me.btnFillGrid.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFillGrid.BorderColor = System.Drawing.SystemColors.Control
        Me.btnFillGrid.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnFillGrid.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFillGrid.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnFillGrid.Location = New System.Drawing.Point(600, 20)
        Me.btnFillGrid.Name = "btnFillGrid"
        Me.btnFillGrid.Size = New System.Drawing.Size(76, 31)
        Me.btnFillGrid.TabIndex = 36
        Me.btnFillGrid.TabStop = False
        Me.btnFillGrid.Text = "Fill Grid"
        Me.btnFillGrid.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flexStock
        '
        Me.flexStock.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexStock.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexStock.Location = New System.Drawing.Point(5, 105)
        Me.flexStock.Name = "flexStock"
        Me.flexStock.Rows.Count = 0
        Me.flexStock.Rows.DefaultSize = 20
        Me.flexStock.Rows.Fixed = 0
        Me.flexStock.Size = New System.Drawing.Size(693, 304)
        Me.flexStock.StyleInfo = resources.GetString("flexStock.StyleInfo")
        Me.flexStock.TabIndex = 35
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.dtpTo)
        Me.grpDates.Controls.Add(Me.dtpFrom)
        Me.grpDates.Controls.Add(Me.lblTo)
        Me.grpDates.Controls.Add(Me.lblDateFrom)
        Me.grpDates.Controls.Add(Me.chkClosed)
        Me.grpDates.Controls.Add(Me.cboStockType)
        Me.grpDates.Controls.Add(Me.cboLocation)
        Me.grpDates.Controls.Add(Me.lblStockType)
        Me.grpDates.Controls.Add(Me.lblLocation)
        Me.grpDates.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpDates.Location = New System.Drawing.Point(3, 3)
        Me.grpDates.Name = "grpDates"
        Me.grpDates.Size = New System.Drawing.Size(469, 96)
        Me.grpDates.TabIndex = 34
        Me.grpDates.TabStop = False
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(337, 69)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(118, 21)
        Me.dtpTo.TabIndex = 19
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(186, 69)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(118, 21)
        Me.dtpFrom.TabIndex = 17
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.BackColor = System.Drawing.Color.Transparent
        Me.lblTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTo.Location = New System.Drawing.Point(310, 75)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(21, 13)
        Me.lblTo.TabIndex = 18
        Me.lblTo.Text = "To"
        '
        'lblDateFrom
        '
        Me.lblDateFrom.AutoSize = True
        Me.lblDateFrom.BackColor = System.Drawing.Color.Transparent
        Me.lblDateFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDateFrom.Location = New System.Drawing.Point(155, 70)
        Me.lblDateFrom.Name = "lblDateFrom"
        Me.lblDateFrom.Size = New System.Drawing.Size(0, 13)
        Me.lblDateFrom.TabIndex = 16
        '
        'chkClosed
        '
        Me.chkClosed.AutoSize = True
        Me.chkClosed.Location = New System.Drawing.Point(12, 73)
        Me.chkClosed.Name = "chkClosed"
        Me.chkClosed.Size = New System.Drawing.Size(168, 17)
        Me.chkClosed.TabIndex = 15
        Me.chkClosed.Text = "Show closed stocks from"
        Me.chkClosed.UseVisualStyleBackColor = True
        '
        'cboStockType
        '
        Me.cboStockType.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboStockType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockType.ColumnNum = 1
        Me.cboStockType.ColumnWidth = "121"
        Me.cboStockType.DisplayMember = "Text"
        Me.cboStockType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockType.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Simple
        Me.cboStockType.DropDownWidth = 141
        Me.cboStockType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockType.GridLineHorizontal = False
        Me.cboStockType.GridLineVertical = False
        Me.cboStockType.LimitToList = True
        Me.cboStockType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.SystemData
        Me.cboStockType.Location = New System.Drawing.Point(82, 41)
        Me.cboStockType.ManagingFastMouseMoving = True
        Me.cboStockType.ManagingFastMouseMovingInterval = 30
        Me.cboStockType.Name = "cboStockType"
        Me.cboStockType.Size = New System.Drawing.Size(373, 22)
        Me.cboStockType.TabIndex = 14
        '
        'cboLocation
        '
        Me.cboLocation.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLocation.ColumnNum = 1
        Me.cboLocation.ColumnWidth = "121"
        Me.cboLocation.DisplayMember = "Text"
        Me.cboLocation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLocation.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboLocation.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLocation.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Simple
        Me.cboLocation.DropDownWidth = 141
        Me.cboLocation.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLocation.GridLineHorizontal = False
        Me.cboLocation.GridLineVertical = False
        Me.cboLocation.LimitToList = True
        Me.cboLocation.LoadingType = RentaRio.FlatComboBox.ComboDataSource.SystemData
        Me.cboLocation.Location = New System.Drawing.Point(82, 13)
        Me.cboLocation.ManagingFastMouseMoving = True
        Me.cboLocation.ManagingFastMouseMovingInterval = 30
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(373, 22)
        Me.cboLocation.TabIndex = 13
        '
        'lblStockType
        '
        Me.lblStockType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStockType.Location = New System.Drawing.Point(9, 43)
        Me.lblStockType.Name = "lblStockType"
        Me.lblStockType.Size = New System.Drawing.Size(67, 18)
        Me.lblStockType.TabIndex = 7
        Me.lblStockType.Text = "Stock type"
        Me.lblStockType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLocation
        '
        Me.lblLocation.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLocation.Location = New System.Drawing.Point(6, 17)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(70, 14)
        Me.lblLocation.TabIndex = 6
        Me.lblLocation.Text = "Location"
        Me.lblLocation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmAdjustStock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(712, 444)
        Me.Controls.Add(Me.tbcStock)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmAdjustStock"
        Me.ShowInTaskbar = False
        Me.Text = "Adjust stock"
        Me.tbcStock.ResumeLayout(False)
        Me.tabAdjust.ResumeLayout(False)
        Me.tbcAdjustment.ResumeLayout(False)
        Me.tabQuantities.ResumeLayout(False)
        Me.tabQuantities.PerformLayout()
        CType(Me.flexItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabTransfer.ResumeLayout(False)
        Me.tabTransfer.PerformLayout()
        CType(Me.flexTransfer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCodes.ResumeLayout(False)
        Me.tabCodes.PerformLayout()
        CType(Me.flexCodes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSplit.ResumeLayout(False)
        Me.tabSplit.PerformLayout()
        CType(Me.flexSplit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabClose.ResumeLayout(False)
        Me.tabClose.PerformLayout()
        Me.grpLabel.ResumeLayout(False)
        CType(Me.flexLabel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBarcode.ResumeLayout(False)
        Me.grpBarcode.PerformLayout()
        Me.tabFind.ResumeLayout(False)
        CType(Me.flexStock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDates.ResumeLayout(False)
        Me.grpDates.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustomerStock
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCustomerStock))
        Me.grpOrder = New System.Windows.Forms.GroupBox
        Me.chkShowCustomer = New System.Windows.Forms.CheckBox
        Me.rdoInvoicingView = New System.Windows.Forms.RadioButton
        Me.lblOrder = New System.Windows.Forms.LinkLabel
        Me.rdoWeightReturnsView = New System.Windows.Forms.RadioButton
        Me.btnFillGrid = New RentaRio.FlatButton
        Me.lblInvoiceNumber = New System.Windows.Forms.Label
        Me.cboInvoiceNumber = New RentaRio.FlatComboBox
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblDateFrom = New System.Windows.Forms.Label
        Me.cboOrder = New RentaRio.FlatComboBox
        Me.lblCustomer = New System.Windows.Forms.Label
        Me.cboCustomer = New RentaRio.FlatComboBox
        Me.btnClose = New RentaRio.FlatButton
        Me.flexItems = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.grpeInfo = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.UltraExpandableGroupBoxPanel1 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.flexHistory = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.chkShowUninvoiced = New System.Windows.Forms.CheckBox
        Me.grpOrder.SuspendLayout()
        CType(Me.flexItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.grpeInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpeInfo.SuspendLayout()
        Me.UltraExpandableGroupBoxPanel1.SuspendLayout()
        CType(Me.flexHistory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpOrder
        '
        Me.grpOrder.Controls.Add(Me.chkShowUninvoiced)
        Me.grpOrder.Controls.Add(Me.chkShowCustomer)
        Me.grpOrder.Controls.Add(Me.rdoInvoicingView)
        Me.grpOrder.Controls.Add(Me.lblOrder)
        Me.grpOrder.Controls.Add(Me.rdoWeightReturnsView)
        Me.grpOrder.Controls.Add(Me.btnFillGrid)
        Me.grpOrder.Controls.Add(Me.lblInvoiceNumber)
        Me.grpOrder.Controls.Add(Me.cboInvoiceNumber)
        Me.grpOrder.Controls.Add(Me.dtpTo)
        Me.grpOrder.Controls.Add(Me.dtpFrom)
        Me.grpOrder.Controls.Add(Me.lblTo)
        Me.grpOrder.Controls.Add(Me.lblDateFrom)
        Me.grpOrder.Controls.Add(Me.cboOrder)
        Me.grpOrder.Controls.Add(Me.lblCustomer)
        Me.grpOrder.Controls.Add(Me.cboCustomer)
        Me.grpOrder.Location = New System.Drawing.Point(12, 2)
        Me.grpOrder.Name = "grpOrder"
        Me.grpOrder.Size = New System.Drawing.Size(538, 164)
        Me.grpOrder.TabIndex = 46
        Me.grpOrder.TabStop = False
        Me.grpOrder.Text = "Select Order"
        '
        'chkShowCustomer
        '
        Me.chkShowCustomer.AutoSize = True
        Me.chkShowCustomer.Checked = True
        Me.chkShowCustomer.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowCustomer.Enabled = False
        Me.chkShowCustomer.Location = New System.Drawing.Point(389, 76)
        Me.chkShowCustomer.Name = "chkShowCustomer"
        Me.chkShowCustomer.Size = New System.Drawing.Size(117, 17)
        Me.chkShowCustomer.TabIndex = 56
        Me.chkShowCustomer.Text = "Show Customer"
        Me.chkShowCustomer.UseVisualStyleBackColor = True
        '
        'rdoInvoicingView
        '
        Me.rdoInvoicingView.AutoSize = True
        Me.rdoInvoicingView.Location = New System.Drawing.Point(389, 48)
        Me.rdoInvoicingView.Name = "rdoInvoicingView"
        Me.rdoInvoicingView.Size = New System.Drawing.Size(108, 17)
        Me.rdoInvoicingView.TabIndex = 51
        Me.rdoInvoicingView.Text = "Invoicing View"
        Me.rdoInvoicingView.UseVisualStyleBackColor = True
        '
        'lblOrder
        '
        Me.lblOrder.AutoSize = True
        Me.lblOrder.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblOrder.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOrder.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lblOrder.Location = New System.Drawing.Point(51, 108)
        Me.lblOrder.Name = "lblOrder"
        Me.lblOrder.Size = New System.Drawing.Size(75, 13)
        Me.lblOrder.TabIndex = 55
        Me.lblOrder.TabStop = True
        Me.lblOrder.Text = "Sales Order"
        Me.lblOrder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rdoWeightReturnsView
        '
        Me.rdoWeightReturnsView.AutoSize = True
        Me.rdoWeightReturnsView.Checked = True
        Me.rdoWeightReturnsView.Location = New System.Drawing.Point(389, 24)
        Me.rdoWeightReturnsView.Name = "rdoWeightReturnsView"
        Me.rdoWeightReturnsView.Size = New System.Drawing.Size(143, 17)
        Me.rdoWeightReturnsView.TabIndex = 50
        Me.rdoWeightReturnsView.TabStop = True
        Me.rdoWeightReturnsView.Text = "Weight Returns View"
        Me.rdoWeightReturnsView.UseVisualStyleBackColor = True
        '
        'btnFillGrid
        '
        Me.btnFillGrid.BorderColor = System.Drawing.SystemColors.Control
        Me.btnFillGrid.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnFillGrid.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnFillGrid.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnFillGrid.Location = New System.Drawing.Point(451, 121)
        Me.btnFillGrid.Name = "btnFillGrid"
        Me.btnFillGrid.Size = New System.Drawing.Size(81, 32)
        Me.btnFillGrid.TabIndex = 54
        Me.btnFillGrid.TabStop = False
        Me.btnFillGrid.Text = "Fill Grid"
        Me.btnFillGrid.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblInvoiceNumber
        '
        Me.lblInvoiceNumber.AutoSize = True
        Me.lblInvoiceNumber.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblInvoiceNumber.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblInvoiceNumber.Location = New System.Drawing.Point(28, 136)
        Me.lblInvoiceNumber.Name = "lblInvoiceNumber"
        Me.lblInvoiceNumber.Size = New System.Drawing.Size(98, 13)
        Me.lblInvoiceNumber.TabIndex = 24
        Me.lblInvoiceNumber.Text = "Invoice Number"
        Me.lblInvoiceNumber.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboInvoiceNumber
        '
        Me.cboInvoiceNumber.BorderStyle = CType(0, RentaRio.FlatComboBox.BorderType)
        Me.cboInvoiceNumber.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboInvoiceNumber.ColumnNum = 1
        Me.cboInvoiceNumber.ColumnWidth = "121"
        Me.cboInvoiceNumber.DisplayMember = "Text"
        Me.cboInvoiceNumber.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboInvoiceNumber.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboInvoiceNumber.DropDownForeColor = System.Drawing.Color.Black
        Me.cboInvoiceNumber.DropDownStyle = CType(0, RentaRio.FlatComboBox.CustomDropDownStyle)
        Me.cboInvoiceNumber.DropDownWidth = 141
        Me.cboInvoiceNumber.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboInvoiceNumber.GridLineColor = System.Drawing.Color.LightGray
        Me.cboInvoiceNumber.GridLineHorizontal = False
        Me.cboInvoiceNumber.GridLineVertical = False
        Me.cboInvoiceNumber.LimitToList = True
        Me.cboInvoiceNumber.LoadingType = CType(0, RentaRio.FlatComboBox.ComboDataSource)
        Me.cboInvoiceNumber.Location = New System.Drawing.Point(132, 131)
        Me.cboInvoiceNumber.ManagingFastMouseMoving = True
        Me.cboInvoiceNumber.ManagingFastMouseMovingInterval = 30
        Me.cboInvoiceNumber.Name = "cboInvoiceNumber"
        Me.cboInvoiceNumber.Size = New System.Drawing.Size(243, 22)
        Me.cboInvoiceNumber.TabIndex = 23
        Me.cboInvoiceNumber.Tag = ""
        '
        'dtpTo
        '
        Me.dtpTo.CustomFormat = ""
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(132, 76)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(104, 21)
        Me.dtpTo.TabIndex = 22
        '
        'dtpFrom
        '
        Me.dtpFrom.CustomFormat = ""
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(132, 49)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(104, 21)
        Me.dtpFrom.TabIndex = 20
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.BackColor = System.Drawing.Color.Transparent
        Me.lblTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTo.Location = New System.Drawing.Point(22, 80)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(104, 13)
        Me.lblTo.TabIndex = 21
        Me.lblTo.Text = "Date Required to"
        '
        'lblDateFrom
        '
        Me.lblDateFrom.AutoSize = True
        Me.lblDateFrom.BackColor = System.Drawing.Color.Transparent
        Me.lblDateFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDateFrom.Location = New System.Drawing.Point(6, 53)
        Me.lblDateFrom.Name = "lblDateFrom"
        Me.lblDateFrom.Size = New System.Drawing.Size(120, 13)
        Me.lblDateFrom.TabIndex = 19
        Me.lblDateFrom.Text = "Date Required from"
        '
        'cboOrder
        '
        Me.cboOrder.BorderStyle = CType(0, RentaRio.FlatComboBox.BorderType)
        Me.cboOrder.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboOrder.ColumnNum = 1
        Me.cboOrder.ColumnWidth = "121"
        Me.cboOrder.DisplayMember = "Text"
        Me.cboOrder.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboOrder.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboOrder.DropDownForeColor = System.Drawing.Color.Black
        Me.cboOrder.DropDownStyle = CType(0, RentaRio.FlatComboBox.CustomDropDownStyle)
        Me.cboOrder.DropDownWidth = 141
        Me.cboOrder.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboOrder.GridLineColor = System.Drawing.Color.LightGray
        Me.cboOrder.GridLineHorizontal = False
        Me.cboOrder.GridLineVertical = False
        Me.cboOrder.LimitToList = True
        Me.cboOrder.LoadingType = CType(0, RentaRio.FlatComboBox.ComboDataSource)
        Me.cboOrder.Location = New System.Drawing.Point(132, 103)
        Me.cboOrder.ManagingFastMouseMoving = True
        Me.cboOrder.ManagingFastMouseMovingInterval = 30
        Me.cboOrder.Name = "cboOrder"
        Me.cboOrder.Size = New System.Drawing.Size(243, 22)
        Me.cboOrder.TabIndex = 17
        Me.cboOrder.Tag = ""
        '
        'lblCustomer
        '
        Me.lblCustomer.AutoSize = True
        Me.lblCustomer.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblCustomer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCustomer.Location = New System.Drawing.Point(63, 26)
        Me.lblCustomer.Name = "lblCustomer"
        Me.lblCustomer.Size = New System.Drawing.Size(63, 13)
        Me.lblCustomer.TabIndex = 14
        Me.lblCustomer.Text = "Customer"
        Me.lblCustomer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboCustomer
        '
        Me.cboCustomer.BorderStyle = CType(0, RentaRio.FlatComboBox.BorderType)
        Me.cboCustomer.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboCustomer.ColumnNum = 1
        Me.cboCustomer.ColumnWidth = "121"
        Me.cboCustomer.DisplayMember = "Text"
        Me.cboCustomer.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboCustomer.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboCustomer.DropDownForeColor = System.Drawing.Color.Black
        Me.cboCustomer.DropDownStyle = CType(0, RentaRio.FlatComboBox.CustomDropDownStyle)
        Me.cboCustomer.DropDownWidth = 141
        Me.cboCustomer.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboCustomer.GridLineColor = System.Drawing.Color.LightGray
        Me.cboCustomer.GridLineHorizontal = False
        Me.cboCustomer.GridLineVertical = False
        Me.cboCustomer.LimitToList = True
        Me.cboCustomer.LoadingType = CType(0, RentaRio.FlatComboBox.ComboDataSource)
        Me.cboCustomer.Location = New System.Drawing.Point(132, 21)
        Me.cboCustomer.ManagingFastMouseMoving = True
        Me.cboCustomer.ManagingFastMouseMovingInterval = 30
        Me.cboCustomer.Name = "cboCustomer"
        Me.cboCustomer.Size = New System.Drawing.Size(243, 22)
        Me.cboCustomer.TabIndex = 13
        Me.cboCustomer.Tag = ""
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(581, 12)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(108, 38)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flexItems
        '
        Me.flexItems.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flexItems.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexItems.Location = New System.Drawing.Point(0, 0)
        Me.flexItems.Name = "flexItems"
        Me.flexItems.Rows.Count = 0
        Me.flexItems.Rows.DefaultSize = 20
        Me.flexItems.Rows.Fixed = 0
        Me.flexItems.Size = New System.Drawing.Size(647, 297)
        Me.flexItems.StyleInfo = resources.GetString("flexItems.StyleInfo")
        Me.flexItems.TabIndex = 48
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 172)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.flexItems)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grpeInfo)
        Me.SplitContainer1.Size = New System.Drawing.Size(684, 299)
        Me.SplitContainer1.SplitterDistance = 649
        Me.SplitContainer1.SplitterWidth = 6
        Me.SplitContainer1.TabIndex = 49
        '
        'grpeInfo
        '
        Me.grpeInfo.Controls.Add(Me.UltraExpandableGroupBoxPanel1)
        Me.grpeInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpeInfo.ExpandedSize = New System.Drawing.Size(27, 297)
        Me.grpeInfo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpeInfo.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.RightOnBorder
        Me.grpeInfo.Location = New System.Drawing.Point(0, 0)
        Me.grpeInfo.Name = "grpeInfo"
        Me.grpeInfo.Size = New System.Drawing.Size(27, 297)
        Me.grpeInfo.TabIndex = 1
        Me.grpeInfo.Text = "Item history"
        Me.grpeInfo.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.VisualStudio2005
        '
        'UltraExpandableGroupBoxPanel1
        '
        Me.UltraExpandableGroupBoxPanel1.Controls.Add(Me.flexHistory)
        Me.UltraExpandableGroupBoxPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraExpandableGroupBoxPanel1.Location = New System.Drawing.Point(3, 3)
        Me.UltraExpandableGroupBoxPanel1.Name = "UltraExpandableGroupBoxPanel1"
        Me.UltraExpandableGroupBoxPanel1.Size = New System.Drawing.Size(4, 291)
        Me.UltraExpandableGroupBoxPanel1.TabIndex = 0
        '
        'flexHistory
        '
        Me.flexHistory.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexHistory.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flexHistory.Location = New System.Drawing.Point(0, 0)
        Me.flexHistory.Name = "flexHistory"
        Me.flexHistory.Rows.Count = 0
        Me.flexHistory.Rows.DefaultSize = 18
        Me.flexHistory.Rows.Fixed = 0
        Me.flexHistory.Size = New System.Drawing.Size(4, 291)
        Me.flexHistory.StyleInfo = resources.GetString("flexHistory.StyleInfo")
        Me.flexHistory.TabIndex = 49
        '
        'chkShowUninvoiced
        '
        Me.chkShowUninvoiced.AutoSize = True
        Me.chkShowUninvoiced.Enabled = False
        Me.chkShowUninvoiced.Location = New System.Drawing.Point(389, 98)
        Me.chkShowUninvoiced.Name = "chkShowUninvoiced"
        Me.chkShowUninvoiced.Size = New System.Drawing.Size(129, 17)
        Me.chkShowUninvoiced.TabIndex = 57
        Me.chkShowUninvoiced.Text = "Show Un Invoiced"
        Me.chkShowUninvoiced.UseVisualStyleBackColor = True
        '
        'frmCustomerStock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(701, 483)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.grpOrder)
        Me.Controls.Add(Me.btnClose)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmCustomerStock"
        Me.ShowInTaskbar = False
        Me.Text = "Customer Stocks"
        Me.grpOrder.ResumeLayout(False)
        Me.grpOrder.PerformLayout()
        CType(Me.flexItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.grpeInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpeInfo.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel1.ResumeLayout(False)
        CType(Me.flexHistory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpOrder As System.Windows.Forms.GroupBox
    Friend WithEvents cboOrder As RentaRio.FlatComboBox
    Friend WithEvents lblCustomer As System.Windows.Forms.Label
    Friend WithEvents cboCustomer As RentaRio.FlatComboBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents flexItems As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblDateFrom As System.Windows.Forms.Label
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents grpeInfo As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents UltraExpandableGroupBoxPanel1 As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents flexHistory As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents rdoWeightReturnsView As System.Windows.Forms.RadioButton
    Friend WithEvents rdoInvoicingView As System.Windows.Forms.RadioButton
    Friend WithEvents lblInvoiceNumber As System.Windows.Forms.Label
    Friend WithEvents cboInvoiceNumber As RentaRio.FlatComboBox
    Friend WithEvents btnFillGrid As RentaRio.FlatButton
    Friend WithEvents lblOrder As System.Windows.Forms.LinkLabel
    Friend WithEvents chkShowCustomer As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowUninvoiced As System.Windows.Forms.CheckBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAllocateStock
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAllocateStock))
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnClose = New RentaRio.FlatButton
        Me.grpOrder = New System.Windows.Forms.GroupBox
        Me.lblOrder = New System.Windows.Forms.Label
        Me.cboOrder = New RentaRio.FlatComboBox
        Me.lblCustomer = New System.Windows.Forms.Label
        Me.cboCustomer = New RentaRio.FlatComboBox
        Me.splAllocate = New System.Windows.Forms.SplitContainer
        Me.flexItems = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tbcAllocateStock = New System.Windows.Forms.TabControl
        Me.tabAllocate = New System.Windows.Forms.TabPage
        Me.grpAllocate = New System.Windows.Forms.GroupBox
        Me.chkAllocateAll = New System.Windows.Forms.CheckBox
        Me.btnAllocate = New RentaRio.FlatButton
        Me.lblQuantity = New System.Windows.Forms.Label
        Me.txtQuantity = New System.Windows.Forms.TextBox
        Me.flexAllocate = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabCurrent = New System.Windows.Forms.TabPage
        Me.btnPrintLabel = New RentaRio.FlatButton
        Me.flexCurrent = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpButtons.SuspendLayout()
        Me.grpOrder.SuspendLayout()
        Me.splAllocate.Panel1.SuspendLayout()
        Me.splAllocate.Panel2.SuspendLayout()
        Me.splAllocate.SuspendLayout()
        CType(Me.flexItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbcAllocateStock.SuspendLayout()
        Me.tabAllocate.SuspendLayout()
        Me.grpAllocate.SuspendLayout()
        CType(Me.flexAllocate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabCurrent.SuspendLayout()
        CType(Me.flexCurrent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(513, 2)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(120, 49)
        Me.grpButtons.TabIndex = 44
        Me.grpButtons.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(6, 10)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(108, 38)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpOrder
        '
        Me.grpOrder.Controls.Add(Me.lblOrder)
        Me.grpOrder.Controls.Add(Me.cboOrder)
        Me.grpOrder.Controls.Add(Me.lblCustomer)
        Me.grpOrder.Controls.Add(Me.cboCustomer)
        Me.grpOrder.Location = New System.Drawing.Point(3, 2)
        Me.grpOrder.Name = "grpOrder"
        Me.grpOrder.Size = New System.Drawing.Size(342, 82)
        Me.grpOrder.TabIndex = 45
        Me.grpOrder.TabStop = False
        Me.grpOrder.Text = "Select Order"
        '
        'lblOrder
        '
        Me.lblOrder.AutoSize = True
        Me.lblOrder.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblOrder.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOrder.Location = New System.Drawing.Point(9, 54)
        Me.lblOrder.Name = "lblOrder"
        Me.lblOrder.Size = New System.Drawing.Size(75, 13)
        Me.lblOrder.TabIndex = 18
        Me.lblOrder.Text = "Sales Order"
        Me.lblOrder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboOrder
        '
        Me.cboOrder.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboOrder.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboOrder.ColumnNum = 1
        Me.cboOrder.ColumnWidth = "121"
        Me.cboOrder.DisplayMember = "Text"
        Me.cboOrder.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboOrder.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboOrder.DropDownForeColor = System.Drawing.Color.Black
        Me.cboOrder.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.SimpleCombo
        Me.cboOrder.DropDownWidth = 141
        Me.cboOrder.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboOrder.GridLineColor = System.Drawing.Color.LightGray
        Me.cboOrder.GridLineHorizontal = False
        Me.cboOrder.GridLineVertical = False
        Me.cboOrder.LimitToList = True
        Me.cboOrder.LoadingType = RentaRio.FlatComboBox.ComboDataSource.SharedList
        Me.cboOrder.Location = New System.Drawing.Point(90, 49)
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
        Me.lblCustomer.Location = New System.Drawing.Point(21, 26)
        Me.lblCustomer.Name = "lblCustomer"
        Me.lblCustomer.Size = New System.Drawing.Size(63, 13)
        Me.lblCustomer.TabIndex = 14
        Me.lblCustomer.Text = "Customer"
        Me.lblCustomer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboCustomer
        '
        Me.cboCustomer.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboCustomer.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboCustomer.ColumnNum = 1
        Me.cboCustomer.ColumnWidth = "121"
        Me.cboCustomer.DisplayMember = "Text"
        Me.cboCustomer.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboCustomer.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboCustomer.DropDownForeColor = System.Drawing.Color.Black
        Me.cboCustomer.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.SimpleCombo
        Me.cboCustomer.DropDownWidth = 141
        Me.cboCustomer.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboCustomer.GridLineColor = System.Drawing.Color.LightGray
        Me.cboCustomer.GridLineHorizontal = False
        Me.cboCustomer.GridLineVertical = False
        Me.cboCustomer.LimitToList = True
        Me.cboCustomer.LoadingType = RentaRio.FlatComboBox.ComboDataSource.SharedList
        Me.cboCustomer.Location = New System.Drawing.Point(90, 21)
        Me.cboCustomer.ManagingFastMouseMoving = True
        Me.cboCustomer.ManagingFastMouseMovingInterval = 30
        Me.cboCustomer.Name = "cboCustomer"
        Me.cboCustomer.Size = New System.Drawing.Size(243, 22)
        Me.cboCustomer.TabIndex = 13
        Me.cboCustomer.Tag = ""
        '
        'splAllocate
        '
        Me.splAllocate.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.splAllocate.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.splAllocate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splAllocate.Location = New System.Drawing.Point(3, 90)
        Me.splAllocate.Name = "splAllocate"
        Me.splAllocate.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splAllocate.Panel1
        '
        Me.splAllocate.Panel1.Controls.Add(Me.flexItems)
        '
        'splAllocate.Panel2
        '
        Me.splAllocate.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.splAllocate.Panel2.Controls.Add(Me.tbcAllocateStock)
        Me.splAllocate.Size = New System.Drawing.Size(629, 348)
        Me.splAllocate.SplitterDistance = 89
        Me.splAllocate.SplitterWidth = 6
        Me.splAllocate.TabIndex = 46
        '
        'flexItems
        '
        Me.flexItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexItems.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexItems.Location = New System.Drawing.Point(0, 0)
        Me.flexItems.Name = "flexItems"
        Me.flexItems.Rows.Count = 0
        Me.flexItems.Rows.DefaultSize = 20
        Me.flexItems.Rows.Fixed = 0
        Me.flexItems.Size = New System.Drawing.Size(627, 87)
        Me.flexItems.StyleInfo = resources.GetString("flexItems.StyleInfo")
        Me.flexItems.TabIndex = 35
        '
        'tbcAllocateStock
        '
        Me.tbcAllocateStock.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcAllocateStock.Controls.Add(Me.tabAllocate)
        Me.tbcAllocateStock.Controls.Add(Me.tabCurrent)
        Me.tbcAllocateStock.Location = New System.Drawing.Point(3, 3)
        Me.tbcAllocateStock.Name = "tbcAllocateStock"
        Me.tbcAllocateStock.SelectedIndex = 0
        Me.tbcAllocateStock.Size = New System.Drawing.Size(624, 245)
        Me.tbcAllocateStock.TabIndex = 0
        '
        'tabAllocate
        '
        Me.tabAllocate.BackColor = System.Drawing.SystemColors.Control
        Me.tabAllocate.Controls.Add(Me.grpAllocate)
        Me.tabAllocate.Controls.Add(Me.flexAllocate)
        Me.tabAllocate.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabAllocate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tabAllocate.Location = New System.Drawing.Point(4, 22)
        Me.tabAllocate.Name = "tabAllocate"
        Me.tabAllocate.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAllocate.Size = New System.Drawing.Size(616, 219)
        Me.tabAllocate.TabIndex = 0
        Me.tabAllocate.Text = "Allocate stock"
        '
        'grpAllocate
        '
        Me.grpAllocate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpAllocate.Controls.Add(Me.chkAllocateAll)
        Me.grpAllocate.Controls.Add(Me.btnAllocate)
        Me.grpAllocate.Controls.Add(Me.lblQuantity)
        Me.grpAllocate.Controls.Add(Me.txtQuantity)
        Me.grpAllocate.Location = New System.Drawing.Point(453, 0)
        Me.grpAllocate.Name = "grpAllocate"
        Me.grpAllocate.Size = New System.Drawing.Size(159, 107)
        Me.grpAllocate.TabIndex = 38
        Me.grpAllocate.TabStop = False
        Me.grpAllocate.Text = "Allocate"
        Me.grpAllocate.Visible = False
        '
        'chkAllocateAll
        '
        Me.chkAllocateAll.AutoSize = True
        Me.chkAllocateAll.Location = New System.Drawing.Point(6, 21)
        Me.chkAllocateAll.Name = "chkAllocateAll"
        Me.chkAllocateAll.Size = New System.Drawing.Size(143, 17)
        Me.chkAllocateAll.TabIndex = 21
        Me.chkAllocateAll.Text = "Allocate whole pallet"
        Me.chkAllocateAll.UseVisualStyleBackColor = True
        '
        'btnAllocate
        '
        Me.btnAllocate.BackColor = System.Drawing.Color.Transparent
        Me.btnAllocate.BorderColor = System.Drawing.SystemColors.Control
        Me.btnAllocate.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnAllocate.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnAllocate.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnAllocate.Location = New System.Drawing.Point(18, 79)
        Me.btnAllocate.Name = "btnAllocate"
        Me.btnAllocate.Size = New System.Drawing.Size(108, 24)
        Me.btnAllocate.TabIndex = 20
        Me.btnAllocate.TabStop = False
        Me.btnAllocate.Text = "Allocate stock"
        Me.btnAllocate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblQuantity
        '
        Me.lblQuantity.AutoSize = True
        Me.lblQuantity.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblQuantity.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblQuantity.Location = New System.Drawing.Point(3, 55)
        Me.lblQuantity.Name = "lblQuantity"
        Me.lblQuantity.Size = New System.Drawing.Size(55, 13)
        Me.lblQuantity.TabIndex = 19
        Me.lblQuantity.Text = "Quantity"
        Me.lblQuantity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtQuantity
        '
        Me.txtQuantity.Location = New System.Drawing.Point(64, 52)
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(62, 21)
        Me.txtQuantity.TabIndex = 0
        '
        'flexAllocate
        '
        Me.flexAllocate.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexAllocate.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexAllocate.Cursor = System.Windows.Forms.Cursors.Default
        Me.flexAllocate.Location = New System.Drawing.Point(1, 0)
        Me.flexAllocate.Name = "flexAllocate"
        Me.flexAllocate.Rows.Count = 0
        Me.flexAllocate.Rows.DefaultSize = 20
        Me.flexAllocate.Rows.Fixed = 0
        Me.flexAllocate.Size = New System.Drawing.Size(446, 219)
        Me.flexAllocate.StyleInfo = resources.GetString("flexAllocate.StyleInfo")
        Me.flexAllocate.TabIndex = 37
        '
        'tabCurrent
        '
        Me.tabCurrent.BackColor = System.Drawing.SystemColors.Control
        Me.tabCurrent.Controls.Add(Me.btnPrintLabel)
        Me.tabCurrent.Controls.Add(Me.flexCurrent)
        Me.tabCurrent.Location = New System.Drawing.Point(4, 22)
        Me.tabCurrent.Name = "tabCurrent"
        Me.tabCurrent.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCurrent.Size = New System.Drawing.Size(616, 219)
        Me.tabCurrent.TabIndex = 1
        Me.tabCurrent.Text = "Current allocation"
        '
        'btnPrintLabel
        '
        Me.btnPrintLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrintLabel.BackColor = System.Drawing.Color.Transparent
        Me.btnPrintLabel.BorderColor = System.Drawing.SystemColors.Control
        Me.btnPrintLabel.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnPrintLabel.Enabled = False
        Me.btnPrintLabel.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnPrintLabel.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPrintLabel.Location = New System.Drawing.Point(0, 195)
        Me.btnPrintLabel.Name = "btnPrintLabel"
        Me.btnPrintLabel.Size = New System.Drawing.Size(108, 24)
        Me.btnPrintLabel.TabIndex = 37
        Me.btnPrintLabel.TabStop = False
        Me.btnPrintLabel.Text = "Print label"
        Me.btnPrintLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flexCurrent
        '
        Me.flexCurrent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexCurrent.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexCurrent.Cursor = System.Windows.Forms.Cursors.Default
        Me.flexCurrent.Location = New System.Drawing.Point(0, 0)
        Me.flexCurrent.Name = "flexCurrent"
        Me.flexCurrent.Rows.Count = 0
        Me.flexCurrent.Rows.DefaultSize = 20
        Me.flexCurrent.Rows.Fixed = 0
        Me.flexCurrent.Size = New System.Drawing.Size(616, 189)
        Me.flexCurrent.StyleInfo = resources.GetString("flexCurrent.StyleInfo")
        Me.flexCurrent.TabIndex = 36
        '
        'frmAllocateStock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(635, 439)
        Me.Controls.Add(Me.splAllocate)
        Me.Controls.Add(Me.grpOrder)
        Me.Controls.Add(Me.grpButtons)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmAllocateStock"
        Me.ShowInTaskbar = False
        Me.Text = "Allocate Stocks"
        Me.grpButtons.ResumeLayout(False)
        Me.grpOrder.ResumeLayout(False)
        Me.grpOrder.PerformLayout()
        Me.splAllocate.Panel1.ResumeLayout(False)
        Me.splAllocate.Panel2.ResumeLayout(False)
        Me.splAllocate.ResumeLayout(False)
        CType(Me.flexItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbcAllocateStock.ResumeLayout(False)
        Me.tabAllocate.ResumeLayout(False)
        Me.grpAllocate.ResumeLayout(False)
        Me.grpAllocate.PerformLayout()
        CType(Me.flexAllocate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCurrent.ResumeLayout(False)
        CType(Me.flexCurrent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents grpOrder As System.Windows.Forms.GroupBox
    Friend WithEvents lblOrder As System.Windows.Forms.Label
    Friend WithEvents cboOrder As RentaRio.FlatComboBox
    Friend WithEvents lblCustomer As System.Windows.Forms.Label
    Friend WithEvents cboCustomer As RentaRio.FlatComboBox
    Friend WithEvents splAllocate As System.Windows.Forms.SplitContainer
    Friend WithEvents flexItems As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tbcAllocateStock As System.Windows.Forms.TabControl
    Friend WithEvents tabAllocate As System.Windows.Forms.TabPage
    Friend WithEvents tabCurrent As System.Windows.Forms.TabPage
    Friend WithEvents flexCurrent As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents flexAllocate As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpAllocate As System.Windows.Forms.GroupBox
    Friend WithEvents btnAllocate As RentaRio.FlatButton
    Friend WithEvents lblQuantity As System.Windows.Forms.Label
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents btnPrintLabel As RentaRio.FlatButton
    Friend WithEvents chkAllocateAll As System.Windows.Forms.CheckBox
End Class

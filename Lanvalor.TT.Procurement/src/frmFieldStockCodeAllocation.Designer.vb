<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFieldStockCodeAllocation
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFieldStockCodeAllocation))
        Me.grpSelect = New System.Windows.Forms.GroupBox
        Me.lblVariety = New System.Windows.Forms.Label
        Me.cboVariety = New RentaRio.FlatComboBox
        Me.lblCrop = New System.Windows.Forms.Label
        Me.cboCrop = New RentaRio.FlatComboBox
        Me.lblSupplier = New System.Windows.Forms.Label
        Me.cboSupplier = New RentaRio.FlatComboBox
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnClose = New RentaRio.FlatButton
        Me.flexSelect = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpAllocate = New System.Windows.Forms.GroupBox
        Me.btnClearAll = New RentaRio.FlatButton
        Me.btnSelectAll = New RentaRio.FlatButton
        Me.btnAllocate = New RentaRio.FlatButton
        Me.lblStockCode = New System.Windows.Forms.Label
        Me.cboStockCode = New RentaRio.FlatComboBox
        Me.btnSelectUnallocated = New RentaRio.FlatButton
        Me.grpSelect.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        CType(Me.flexSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAllocate.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpSelect
        '
        Me.grpSelect.Controls.Add(Me.lblVariety)
        Me.grpSelect.Controls.Add(Me.cboVariety)
        Me.grpSelect.Controls.Add(Me.lblCrop)
        Me.grpSelect.Controls.Add(Me.cboCrop)
        Me.grpSelect.Controls.Add(Me.lblSupplier)
        Me.grpSelect.Controls.Add(Me.cboSupplier)
        Me.grpSelect.Location = New System.Drawing.Point(1, 2)
        Me.grpSelect.Name = "grpSelect"
        Me.grpSelect.Size = New System.Drawing.Size(324, 107)
        Me.grpSelect.TabIndex = 7
        Me.grpSelect.TabStop = False
        Me.grpSelect.Text = "Select Crop"
        '
        'lblVariety
        '
        Me.lblVariety.AutoSize = True
        Me.lblVariety.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblVariety.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblVariety.Location = New System.Drawing.Point(18, 81)
        Me.lblVariety.Name = "lblVariety"
        Me.lblVariety.Size = New System.Drawing.Size(48, 13)
        Me.lblVariety.TabIndex = 20
        Me.lblVariety.Text = "Variety"
        Me.lblVariety.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboVariety
        '
        Me.cboVariety.BorderStyle = RentaRio.FlatComboBox.BorderType.DefaultBorder
        Me.cboVariety.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboVariety.ColumnNum = 1
        Me.cboVariety.ColumnWidth = "121"
        Me.cboVariety.DisplayMember = "Text"
        Me.cboVariety.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboVariety.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboVariety.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboVariety.DropDownForeColor = System.Drawing.Color.Black
        Me.cboVariety.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Auto
        Me.cboVariety.DropDownWidth = 141
        Me.cboVariety.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboVariety.GridLineColor = System.Drawing.Color.LightGray
        Me.cboVariety.GridLineHorizontal = False
        Me.cboVariety.GridLineVertical = False
        Me.cboVariety.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboVariety.HighlightBorderOnMouseEvents = True
        Me.cboVariety.LimitToList = True
        Me.cboVariety.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboVariety.Location = New System.Drawing.Point(72, 76)
        Me.cboVariety.ManagingFastMouseMoving = True
        Me.cboVariety.ManagingFastMouseMovingInterval = 30
        Me.cboVariety.Name = "cboVariety"
        Me.cboVariety.NormalBorderColor = System.Drawing.Color.Black
        Me.cboVariety.Size = New System.Drawing.Size(243, 22)
        Me.cboVariety.TabIndex = 19
        Me.cboVariety.Tag = ""
        '
        'lblCrop
        '
        Me.lblCrop.AutoSize = True
        Me.lblCrop.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblCrop.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCrop.Location = New System.Drawing.Point(31, 53)
        Me.lblCrop.Name = "lblCrop"
        Me.lblCrop.Size = New System.Drawing.Size(35, 13)
        Me.lblCrop.TabIndex = 18
        Me.lblCrop.Text = "Crop"
        Me.lblCrop.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboCrop
        '
        Me.cboCrop.BorderStyle = RentaRio.FlatComboBox.BorderType.DefaultBorder
        Me.cboCrop.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboCrop.ColumnNum = 1
        Me.cboCrop.ColumnWidth = "121"
        Me.cboCrop.DisplayMember = "Text"
        Me.cboCrop.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboCrop.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboCrop.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboCrop.DropDownForeColor = System.Drawing.Color.Black
        Me.cboCrop.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Auto
        Me.cboCrop.DropDownWidth = 141
        Me.cboCrop.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboCrop.GridLineColor = System.Drawing.Color.LightGray
        Me.cboCrop.GridLineHorizontal = False
        Me.cboCrop.GridLineVertical = False
        Me.cboCrop.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboCrop.HighlightBorderOnMouseEvents = True
        Me.cboCrop.LimitToList = True
        Me.cboCrop.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboCrop.Location = New System.Drawing.Point(72, 48)
        Me.cboCrop.ManagingFastMouseMoving = True
        Me.cboCrop.ManagingFastMouseMovingInterval = 30
        Me.cboCrop.Name = "cboCrop"
        Me.cboCrop.NormalBorderColor = System.Drawing.Color.Black
        Me.cboCrop.Size = New System.Drawing.Size(243, 22)
        Me.cboCrop.TabIndex = 17
        Me.cboCrop.Tag = ""
        '
        'lblSupplier
        '
        Me.lblSupplier.AutoSize = True
        Me.lblSupplier.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblSupplier.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSupplier.Location = New System.Drawing.Point(12, 25)
        Me.lblSupplier.Name = "lblSupplier"
        Me.lblSupplier.Size = New System.Drawing.Size(54, 13)
        Me.lblSupplier.TabIndex = 14
        Me.lblSupplier.Text = "Supplier"
        Me.lblSupplier.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboSupplier
        '
        Me.cboSupplier.BorderStyle = RentaRio.FlatComboBox.BorderType.DefaultBorder
        Me.cboSupplier.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSupplier.ColumnNum = 1
        Me.cboSupplier.ColumnWidth = "121"
        Me.cboSupplier.DisplayMember = "Text"
        Me.cboSupplier.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSupplier.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboSupplier.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSupplier.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSupplier.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Auto
        Me.cboSupplier.DropDownWidth = 141
        Me.cboSupplier.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboSupplier.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSupplier.GridLineHorizontal = False
        Me.cboSupplier.GridLineVertical = False
        Me.cboSupplier.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboSupplier.HighlightBorderOnMouseEvents = True
        Me.cboSupplier.LimitToList = True
        Me.cboSupplier.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboSupplier.Location = New System.Drawing.Point(72, 20)
        Me.cboSupplier.ManagingFastMouseMoving = True
        Me.cboSupplier.ManagingFastMouseMovingInterval = 30
        Me.cboSupplier.Name = "cboSupplier"
        Me.cboSupplier.NormalBorderColor = System.Drawing.Color.Black
        Me.cboSupplier.Size = New System.Drawing.Size(243, 22)
        Me.cboSupplier.TabIndex = 13
        Me.cboSupplier.Tag = ""
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(473, 2)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(103, 55)
        Me.grpButtons.TabIndex = 9
        Me.grpButtons.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(6, 11)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(91, 37)
        Me.btnClose.TabIndex = 1
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flexSelect
        '
        Me.flexSelect.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexSelect.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexSelect.Location = New System.Drawing.Point(6, 20)
        Me.flexSelect.Name = "flexSelect"
        Me.flexSelect.Rows.Count = 0
        Me.flexSelect.Rows.DefaultSize = 18
        Me.flexSelect.Rows.Fixed = 0
        Me.flexSelect.Size = New System.Drawing.Size(466, 230)
        Me.flexSelect.StyleInfo = resources.GetString("flexSelect.StyleInfo")
        Me.flexSelect.TabIndex = 10
        '
        'grpAllocate
        '
        Me.grpAllocate.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpAllocate.Controls.Add(Me.btnSelectUnallocated)
        Me.grpAllocate.Controls.Add(Me.btnClearAll)
        Me.grpAllocate.Controls.Add(Me.btnSelectAll)
        Me.grpAllocate.Controls.Add(Me.btnAllocate)
        Me.grpAllocate.Controls.Add(Me.lblStockCode)
        Me.grpAllocate.Controls.Add(Me.cboStockCode)
        Me.grpAllocate.Controls.Add(Me.flexSelect)
        Me.grpAllocate.Location = New System.Drawing.Point(1, 115)
        Me.grpAllocate.Name = "grpAllocate"
        Me.grpAllocate.Size = New System.Drawing.Size(575, 284)
        Me.grpAllocate.TabIndex = 11
        Me.grpAllocate.TabStop = False
        Me.grpAllocate.Text = "Allocate crops"
        '
        'btnClearAll
        '
        Me.btnClearAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearAll.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClearAll.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClearAll.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClearAll.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnClearAll.Location = New System.Drawing.Point(478, 20)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(91, 22)
        Me.btnClearAll.TabIndex = 23
        Me.btnClearAll.TabStop = False
        Me.btnClearAll.Text = "Clear all"
        Me.btnClearAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.BorderColor = System.Drawing.SystemColors.Control
        Me.btnSelectAll.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnSelectAll.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnSelectAll.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnSelectAll.Location = New System.Drawing.Point(478, 48)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(91, 22)
        Me.btnSelectAll.TabIndex = 22
        Me.btnSelectAll.TabStop = False
        Me.btnSelectAll.Text = "Select all"
        Me.btnSelectAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAllocate
        '
        Me.btnAllocate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAllocate.BorderColor = System.Drawing.SystemColors.Control
        Me.btnAllocate.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnAllocate.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnAllocate.ForeColor = System.Drawing.Color.ForestGreen
        Me.btnAllocate.Location = New System.Drawing.Point(396, 256)
        Me.btnAllocate.Name = "btnAllocate"
        Me.btnAllocate.Size = New System.Drawing.Size(91, 22)
        Me.btnAllocate.TabIndex = 21
        Me.btnAllocate.TabStop = False
        Me.btnAllocate.Text = "Allocate"
        Me.btnAllocate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStockCode
        '
        Me.lblStockCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStockCode.AutoSize = True
        Me.lblStockCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblStockCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStockCode.Location = New System.Drawing.Point(4, 261)
        Me.lblStockCode.Name = "lblStockCode"
        Me.lblStockCode.Size = New System.Drawing.Size(137, 13)
        Me.lblStockCode.TabIndex = 20
        Me.lblStockCode.Text = "Allocate to Stock Code"
        Me.lblStockCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboStockCode
        '
        Me.cboStockCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.DefaultBorder
        Me.cboStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockCode.ColumnNum = 1
        Me.cboStockCode.ColumnWidth = "121"
        Me.cboStockCode.DisplayMember = "Text"
        Me.cboStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockCode.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Auto
        Me.cboStockCode.DropDownWidth = 141
        Me.cboStockCode.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockCode.GridLineHorizontal = False
        Me.cboStockCode.GridLineVertical = False
        Me.cboStockCode.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboStockCode.HighlightBorderOnMouseEvents = True
        Me.cboStockCode.LimitToList = True
        Me.cboStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboStockCode.Location = New System.Drawing.Point(147, 256)
        Me.cboStockCode.ManagingFastMouseMoving = True
        Me.cboStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboStockCode.Name = "cboStockCode"
        Me.cboStockCode.NormalBorderColor = System.Drawing.Color.Black
        Me.cboStockCode.Size = New System.Drawing.Size(243, 22)
        Me.cboStockCode.TabIndex = 19
        Me.cboStockCode.Tag = ""
        '
        'btnSelectUnallocated
        '
        Me.btnSelectUnallocated.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectUnallocated.BorderColor = System.Drawing.SystemColors.Control
        Me.btnSelectUnallocated.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnSelectUnallocated.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnSelectUnallocated.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnSelectUnallocated.Location = New System.Drawing.Point(478, 76)
        Me.btnSelectUnallocated.Name = "btnSelectUnallocated"
        Me.btnSelectUnallocated.Size = New System.Drawing.Size(91, 30)
        Me.btnSelectUnallocated.TabIndex = 24
        Me.btnSelectUnallocated.TabStop = False
        Me.btnSelectUnallocated.Text = "Select all unallocated"
        Me.btnSelectUnallocated.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmFieldStockCodeAllocation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(578, 405)
        Me.Controls.Add(Me.grpAllocate)
        Me.Controls.Add(Me.grpButtons)
        Me.Controls.Add(Me.grpSelect)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmFieldStockCodeAllocation"
        Me.Text = "Allocate Fields to Stock Codes"
        Me.grpSelect.ResumeLayout(False)
        Me.grpSelect.PerformLayout()
        Me.grpButtons.ResumeLayout(False)
        CType(Me.flexSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAllocate.ResumeLayout(False)
        Me.grpAllocate.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpSelect As System.Windows.Forms.GroupBox
    Friend WithEvents lblCrop As System.Windows.Forms.Label
    Friend WithEvents cboCrop As RentaRio.FlatComboBox
    Friend WithEvents lblSupplier As System.Windows.Forms.Label
    Friend WithEvents cboSupplier As RentaRio.FlatComboBox
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents lblVariety As System.Windows.Forms.Label
    Friend WithEvents cboVariety As RentaRio.FlatComboBox
    Friend WithEvents flexSelect As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpAllocate As System.Windows.Forms.GroupBox
    Friend WithEvents lblStockCode As System.Windows.Forms.Label
    Friend WithEvents cboStockCode As RentaRio.FlatComboBox
    Friend WithEvents btnAllocate As RentaRio.FlatButton
    Friend WithEvents btnClearAll As RentaRio.FlatButton
    Friend WithEvents btnSelectAll As RentaRio.FlatButton
    Friend WithEvents btnSelectUnallocated As RentaRio.FlatButton
End Class

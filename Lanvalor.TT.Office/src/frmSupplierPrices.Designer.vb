<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSupplierPrices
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSupplierPrices))
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnDelete = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.tbcStockCodes = New System.Windows.Forms.TabControl
        Me.tabRaw = New System.Windows.Forms.TabPage
        Me.flexRaw = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabVarieties = New System.Windows.Forms.TabPage
        Me.flexVariety = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.cboSupplier = New RentaRio.FlatComboBox
        Me.lblSelect = New System.Windows.Forms.Label
        Me.grpButtons.SuspendLayout()
        Me.tbcStockCodes.SuspendLayout()
        Me.tabRaw.SuspendLayout()
        CType(Me.flexRaw, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabVarieties.SuspendLayout()
        CType(Me.flexVariety, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnDelete)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(393, 3)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(105, 88)
        Me.grpButtons.TabIndex = 5
        Me.grpButtons.TabStop = False
        '
        'btnDelete
        '
        Me.btnDelete.BorderColor = System.Drawing.SystemColors.Control
        Me.btnDelete.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnDelete.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnDelete.ForeColor = System.Drawing.Color.Red
        Me.btnDelete.Location = New System.Drawing.Point(5, 48)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(95, 37)
        Me.btnDelete.TabIndex = 5
        Me.btnDelete.TabStop = False
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(5, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(95, 37)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbcStockCodes
        '
        Me.tbcStockCodes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcStockCodes.Controls.Add(Me.tabRaw)
        Me.tbcStockCodes.Controls.Add(Me.tabVarieties)
        Me.tbcStockCodes.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tbcStockCodes.Location = New System.Drawing.Point(2, 43)
        Me.tbcStockCodes.Name = "tbcStockCodes"
        Me.tbcStockCodes.SelectedIndex = 0
        Me.tbcStockCodes.Size = New System.Drawing.Size(384, 200)
        Me.tbcStockCodes.TabIndex = 8
        '
        'tabRaw
        '
        Me.tabRaw.Controls.Add(Me.flexRaw)
        Me.tabRaw.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.tabRaw.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tabRaw.Location = New System.Drawing.Point(4, 22)
        Me.tabRaw.Name = "tabRaw"
        Me.tabRaw.Size = New System.Drawing.Size(376, 174)
        Me.tabRaw.TabIndex = 0
        Me.tabRaw.Text = "Raw materials"
        Me.tabRaw.UseVisualStyleBackColor = True
        '
        'flexRaw
        '
        Me.flexRaw.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexRaw.Cursor = System.Windows.Forms.Cursors.Default
        Me.flexRaw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexRaw.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexRaw.Location = New System.Drawing.Point(0, 0)
        Me.flexRaw.Name = "flexRaw"
        Me.flexRaw.Rows.Count = 0
        Me.flexRaw.Rows.DefaultSize = 18
        Me.flexRaw.Rows.Fixed = 0
        Me.flexRaw.Size = New System.Drawing.Size(376, 174)
        Me.flexRaw.StyleInfo = resources.GetString("flexRaw.StyleInfo")
        Me.flexRaw.TabIndex = 5
        Me.flexRaw.Tag = "PM_SupplierPrice"
        '
        'tabVarieties
        '
        Me.tabVarieties.Controls.Add(Me.flexVariety)
        Me.tabVarieties.Location = New System.Drawing.Point(4, 22)
        Me.tabVarieties.Name = "tabVarieties"
        Me.tabVarieties.Padding = New System.Windows.Forms.Padding(3)
        Me.tabVarieties.Size = New System.Drawing.Size(376, 174)
        Me.tabVarieties.TabIndex = 3
        Me.tabVarieties.Text = "Varieties"
        Me.tabVarieties.UseVisualStyleBackColor = True
        '
        'flexVariety
        '
        Me.flexVariety.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexVariety.Cursor = System.Windows.Forms.Cursors.Default
        Me.flexVariety.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexVariety.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexVariety.Location = New System.Drawing.Point(3, 3)
        Me.flexVariety.Name = "flexVariety"
        Me.flexVariety.Rows.Count = 0
        Me.flexVariety.Rows.DefaultSize = 18
        Me.flexVariety.Rows.Fixed = 0
        Me.flexVariety.Size = New System.Drawing.Size(370, 168)
        Me.flexVariety.StyleInfo = resources.GetString("flexVariety.StyleInfo")
        Me.flexVariety.TabIndex = 11
        Me.flexVariety.Tag = "PM_SupplierPrice"
        '
        'cboSupplier
        '
        Me.cboSupplier.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboSupplier.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSupplier.ColumnNum = 1
        Me.cboSupplier.ColumnWidth = "121"
        Me.cboSupplier.DisplayMember = "Text"
        Me.cboSupplier.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSupplier.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboSupplier.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSupplier.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSupplier.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Simple
        Me.cboSupplier.DropDownWidth = 141
        Me.cboSupplier.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSupplier.GridLineHorizontal = False
        Me.cboSupplier.GridLineVertical = False
        Me.cboSupplier.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboSupplier.HighlightBorderOnMouseEvents = True
        Me.cboSupplier.LimitToList = True
        Me.cboSupplier.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboSupplier.Location = New System.Drawing.Point(98, 11)
        Me.cboSupplier.ManagingFastMouseMoving = True
        Me.cboSupplier.ManagingFastMouseMovingInterval = 30
        Me.cboSupplier.Name = "cboSupplier"
        Me.cboSupplier.NormalBorderColor = System.Drawing.Color.Black
        Me.cboSupplier.Size = New System.Drawing.Size(284, 22)
        Me.cboSupplier.TabIndex = 14
        '
        'lblSelect
        '
        Me.lblSelect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSelect.Location = New System.Drawing.Point(5, 15)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(90, 14)
        Me.lblSelect.TabIndex = 13
        Me.lblSelect.Text = "Supplier"
        Me.lblSelect.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmSupplierPrices
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(510, 250)
        Me.Controls.Add(Me.cboSupplier)
        Me.Controls.Add(Me.lblSelect)
        Me.Controls.Add(Me.tbcStockCodes)
        Me.Controls.Add(Me.grpButtons)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmSupplierPrices"
        Me.ShowInTaskbar = False
        Me.Text = "Supplier Price List"
        Me.grpButtons.ResumeLayout(False)
        Me.tbcStockCodes.ResumeLayout(False)
        Me.tabRaw.ResumeLayout(False)
        CType(Me.flexRaw, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabVarieties.ResumeLayout(False)
        CType(Me.flexVariety, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnDelete As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents tbcStockCodes As System.Windows.Forms.TabControl
    Friend WithEvents tabRaw As System.Windows.Forms.TabPage
    Friend WithEvents flexRaw As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tabVarieties As System.Windows.Forms.TabPage
    Friend WithEvents flexVariety As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cboSupplier As RentaRio.FlatComboBox
    Friend WithEvents lblSelect As System.Windows.Forms.Label
End Class

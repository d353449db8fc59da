<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustomerPrices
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCustomerPrices))
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnDelete = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.cboCustomer = New RentaRio.FlatComboBox
        Me.lblSelect = New System.Windows.Forms.Label
        Me.flexRaw = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpButtons.SuspendLayout()
        CType(Me.flexRaw, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnDelete)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(496, 3)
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
        'cboCustomer
        '
        Me.cboCustomer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboCustomer.BorderStyle = RentaRio.FlatComboBox.BorderType.Office2000
        Me.cboCustomer.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboCustomer.ColumnNum = 1
        Me.cboCustomer.ColumnWidth = "121"
        Me.cboCustomer.DisplayMember = "Text"
        Me.cboCustomer.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboCustomer.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboCustomer.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboCustomer.DropDownForeColor = System.Drawing.Color.Black
        Me.cboCustomer.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Normal
        Me.cboCustomer.DropDownWidth = 141
        Me.cboCustomer.GridLineColor = System.Drawing.Color.LightGray
        Me.cboCustomer.GridLineHorizontal = False
        Me.cboCustomer.GridLineVertical = False
        Me.cboCustomer.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboCustomer.HighlightBorderOnMouseEvents = True
        Me.cboCustomer.LimitToList = True
        Me.cboCustomer.LoadingType = RentaRio.FlatComboBox.ComboDataSource.SQLDatabase
        Me.cboCustomer.Location = New System.Drawing.Point(98, 11)
        Me.cboCustomer.ManagingFastMouseMoving = True
        Me.cboCustomer.ManagingFastMouseMovingInterval = 30
        Me.cboCustomer.Name = "cboCustomer"
        Me.cboCustomer.NormalBorderColor = System.Drawing.Color.Black
        Me.cboCustomer.Size = New System.Drawing.Size(385, 22)
        Me.cboCustomer.TabIndex = 14
        '
        'lblSelect
        '
        Me.lblSelect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSelect.Location = New System.Drawing.Point(5, 15)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(83, 14)
        Me.lblSelect.TabIndex = 13
        Me.lblSelect.Text = "Customer"
        Me.lblSelect.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'flexRaw
        '
        Me.flexRaw.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexRaw.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexRaw.Cursor = System.Windows.Forms.Cursors.Default
        Me.flexRaw.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexRaw.Location = New System.Drawing.Point(18, 99)
        Me.flexRaw.Name = "flexRaw"
        Me.flexRaw.Rows.Count = 0
        Me.flexRaw.Rows.DefaultSize = 18
        Me.flexRaw.Rows.Fixed = 0
        Me.flexRaw.Size = New System.Drawing.Size(583, 284)
        Me.flexRaw.StyleInfo = resources.GetString("flexRaw.StyleInfo")
        Me.flexRaw.TabIndex = 15
        Me.flexRaw.Tag = "PM_CustomerPrice"
        '
        'frmCustomerPrices
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(613, 395)
        Me.Controls.Add(Me.flexRaw)
        Me.Controls.Add(Me.cboCustomer)
        Me.Controls.Add(Me.lblSelect)
        Me.Controls.Add(Me.grpButtons)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmCustomerPrices"
        Me.ShowInTaskbar = False
        Me.Text = "Customer Price List"
        Me.grpButtons.ResumeLayout(False)
        CType(Me.flexRaw, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnDelete As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents cboCustomer As RentaRio.FlatComboBox
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents flexRaw As C1.Win.C1FlexGrid.C1FlexGrid
End Class

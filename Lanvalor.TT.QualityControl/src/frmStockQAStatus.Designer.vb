<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStockQAStatus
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStockQAStatus))
        Me.cboLocation = New RentaRio.FlatComboBox
        Me.lblLocation = New System.Windows.Forms.Label
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnClose = New RentaRio.FlatButton
        Me.btnPreviewQAReport = New RentaRio.FlatButton
        Me.flexStock = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpAction = New System.Windows.Forms.GroupBox
        Me.txtQuantity = New System.Windows.Forms.TextBox
        Me.lblQuantity = New System.Windows.Forms.Label
        Me.btnUpdateStock = New RentaRio.FlatButton
        Me.lblReason = New System.Windows.Forms.Label
        Me.txtComments = New System.Windows.Forms.TextBox
        Me.cboAction = New RentaRio.FlatComboBox
        Me.lblAction = New System.Windows.Forms.Label
        Me.cboQAStatus = New RentaRio.FlatComboBox
        Me.lblQAStatus = New System.Windows.Forms.Label
        Me.cboStockType = New RentaRio.FlatComboBox
        Me.lblStockType = New System.Windows.Forms.Label
        Me.grpButtons.SuspendLayout()
        CType(Me.flexStock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAction.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboLocation
        '
        Me.cboLocation.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLocation.ColumnNum = 1
        Me.cboLocation.ColumnWidth = "121"
        Me.cboLocation.DisplayMember = "Text"
        Me.cboLocation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLocation.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Int32), CType(CType(210, Byte), Int32), CType(CType(238, Byte), Int32))
        Me.cboLocation.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLocation.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboLocation.DropDownWidth = 141
        Me.cboLocation.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLocation.GridLineHorizontal = False
        Me.cboLocation.GridLineVertical = False
        Me.cboLocation.LimitToList = True
        Me.cboLocation.LoadingType = RentaRio.FlatComboBox.ComboDataSource.forCombobox
        Me.cboLocation.Location = New System.Drawing.Point(114, 10)
        Me.cboLocation.ManagingFastMouseMoving = True
        Me.cboLocation.ManagingFastMouseMovingInterval = 30
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(259, 22)
        Me.cboLocation.TabIndex = 1
        '
        'lblLocation
        '
        Me.lblLocation.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLocation.Location = New System.Drawing.Point(3, 14)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(105, 14)
        Me.lblLocation.TabIndex = 0
        Me.lblLocation.Text = "Location"
        Me.lblLocation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnPreviewQAReport)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(473, 1)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(121, 94)
        Me.grpButtons.TabIndex = 4
        Me.grpButtons.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(6, 9)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(109, 38)
        Me.btnClose.TabIndex = 0
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnPreviewQAReport
        '
        Me.btnPreviewQAReport.BorderColor = System.Drawing.SystemColors.Control
        Me.btnPreviewQAReport.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnPreviewQAReport.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnPreviewQAReport.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPreviewQAReport.Location = New System.Drawing.Point(6, 49)
        Me.btnPreviewQAReport.Name = "btnPreviewQAReport"
        Me.btnPreviewQAReport.Size = New System.Drawing.Size(109, 38)
        Me.btnPreviewQAReport.TabIndex = 1
        Me.btnPreviewQAReport.TabStop = False
        Me.btnPreviewQAReport.Text = "View QA Report"
        Me.btnPreviewQAReport.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flexStock
        '
        Me.flexStock.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexStock.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexStock.Location = New System.Drawing.Point(6, 101)
        Me.flexStock.Name = "flexStock"
        Me.flexStock.Rows.Count = 0
        Me.flexStock.Rows.DefaultSize = 18
        Me.flexStock.Rows.Fixed = 0
        Me.flexStock.Size = New System.Drawing.Size(588, 219)
        Me.flexStock.StyleInfo = resources.GetString("flexStock.StyleInfo")
        Me.flexStock.TabIndex = 2
        '
        'grpAction
        '
        Me.grpAction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpAction.Controls.Add(Me.txtQuantity)
        Me.grpAction.Controls.Add(Me.lblQuantity)
        Me.grpAction.Controls.Add(Me.btnUpdateStock)
        Me.grpAction.Controls.Add(Me.lblReason)
        Me.grpAction.Controls.Add(Me.txtComments)
        Me.grpAction.Controls.Add(Me.cboAction)
        Me.grpAction.Controls.Add(Me.lblAction)
        Me.grpAction.Location = New System.Drawing.Point(6, 326)
        Me.grpAction.Name = "grpAction"
        Me.grpAction.Size = New System.Drawing.Size(588, 133)
        Me.grpAction.TabIndex = 3
        Me.grpAction.TabStop = False
        Me.grpAction.Text = "Update QA Status"
        Me.grpAction.Visible = False
        '
        'txtQuantity
        '
        Me.txtQuantity.Location = New System.Drawing.Point(121, 102)
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(98, 21)
        Me.txtQuantity.TabIndex = 5
        Me.txtQuantity.Visible = False
        '
        'lblQuantity
        '
        Me.lblQuantity.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblQuantity.Location = New System.Drawing.Point(6, 102)
        Me.lblQuantity.Name = "lblQuantity"
        Me.lblQuantity.Size = New System.Drawing.Size(109, 21)
        Me.lblQuantity.TabIndex = 4
        Me.lblQuantity.Text = "Quantity to reject"
        Me.lblQuantity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblQuantity.Visible = False
        '
        'btnUpdateStock
        '
        Me.btnUpdateStock.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdateStock.BorderColor = System.Drawing.SystemColors.Control
        Me.btnUpdateStock.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnUpdateStock.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpdateStock.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnUpdateStock.Location = New System.Drawing.Point(437, 102)
        Me.btnUpdateStock.Name = "btnUpdateStock"
        Me.btnUpdateStock.Size = New System.Drawing.Size(145, 25)
        Me.btnUpdateStock.TabIndex = 6
        Me.btnUpdateStock.TabStop = False
        Me.btnUpdateStock.Text = "Update stock"
        Me.btnUpdateStock.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblReason
        '
        Me.lblReason.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblReason.Location = New System.Drawing.Point(10, 50)
        Me.lblReason.Name = "lblReason"
        Me.lblReason.Size = New System.Drawing.Size(105, 27)
        Me.lblReason.TabIndex = 2
        Me.lblReason.Text = "Reason for change"
        Me.lblReason.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtComments
        '
        Me.txtComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComments.Location = New System.Drawing.Point(121, 48)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.Size = New System.Drawing.Size(461, 49)
        Me.txtComments.TabIndex = 3
        '
        'cboAction
        '
        Me.cboAction.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboAction.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboAction.ColumnNum = 1
        Me.cboAction.ColumnWidth = "121"
        Me.cboAction.DisplayMember = "Text"
        Me.cboAction.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboAction.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Int32), CType(CType(210, Byte), Int32), CType(CType(238, Byte), Int32))
        Me.cboAction.DropDownForeColor = System.Drawing.Color.Black
        Me.cboAction.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboAction.DropDownWidth = 141
        Me.cboAction.GridLineColor = System.Drawing.Color.LightGray
        Me.cboAction.GridLineHorizontal = False
        Me.cboAction.GridLineVertical = False
        Me.cboAction.LimitToList = True
        Me.cboAction.LoadingType = RentaRio.FlatComboBox.ComboDataSource.forCombobox
        Me.cboAction.Location = New System.Drawing.Point(121, 20)
        Me.cboAction.ManagingFastMouseMoving = True
        Me.cboAction.ManagingFastMouseMovingInterval = 30
        Me.cboAction.Name = "cboAction"
        Me.cboAction.Size = New System.Drawing.Size(259, 22)
        Me.cboAction.TabIndex = 1
        '
        'lblAction
        '
        Me.lblAction.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblAction.Location = New System.Drawing.Point(10, 24)
        Me.lblAction.Name = "lblAction"
        Me.lblAction.Size = New System.Drawing.Size(105, 14)
        Me.lblAction.TabIndex = 0
        Me.lblAction.Text = "Action"
        Me.lblAction.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboQAStatus
        '
        Me.cboQAStatus.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboQAStatus.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboQAStatus.ColumnNum = 1
        Me.cboQAStatus.ColumnWidth = "121"
        Me.cboQAStatus.DisplayMember = "Text"
        Me.cboQAStatus.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboQAStatus.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Int32), CType(CType(210, Byte), Int32), CType(CType(238, Byte), Int32))
        Me.cboQAStatus.DropDownForeColor = System.Drawing.Color.Black
        Me.cboQAStatus.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboQAStatus.DropDownWidth = 141
        Me.cboQAStatus.GridLineColor = System.Drawing.Color.LightGray
        Me.cboQAStatus.GridLineHorizontal = False
        Me.cboQAStatus.GridLineVertical = False
        Me.cboQAStatus.LimitToList = True
        Me.cboQAStatus.LoadingType = RentaRio.FlatComboBox.ComboDataSource.forCombobox
        Me.cboQAStatus.Location = New System.Drawing.Point(114, 38)
        Me.cboQAStatus.ManagingFastMouseMoving = True
        Me.cboQAStatus.ManagingFastMouseMovingInterval = 30
        Me.cboQAStatus.Name = "cboQAStatus"
        Me.cboQAStatus.Size = New System.Drawing.Size(259, 22)
        Me.cboQAStatus.TabIndex = 1
        '
        'lblQAStatus
        '
        Me.lblQAStatus.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblQAStatus.Location = New System.Drawing.Point(3, 41)
        Me.lblQAStatus.Name = "lblQAStatus"
        Me.lblQAStatus.Size = New System.Drawing.Size(105, 14)
        Me.lblQAStatus.TabIndex = 0
        Me.lblQAStatus.Text = "QA Status"
        Me.lblQAStatus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboStockType
        '
        Me.cboStockType.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboStockType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockType.ColumnNum = 1
        Me.cboStockType.ColumnWidth = "121"
        Me.cboStockType.DisplayMember = "Text"
        Me.cboStockType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockType.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Int32), CType(CType(210, Byte), Int32), CType(CType(238, Byte), Int32))
        Me.cboStockType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboStockType.DropDownWidth = 141
        Me.cboStockType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockType.GridLineHorizontal = False
        Me.cboStockType.GridLineVertical = False
        Me.cboStockType.LimitToList = True
        Me.cboStockType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.forCombobox
        Me.cboStockType.Location = New System.Drawing.Point(114, 66)
        Me.cboStockType.ManagingFastMouseMoving = True
        Me.cboStockType.ManagingFastMouseMovingInterval = 30
        Me.cboStockType.Name = "cboStockType"
        Me.cboStockType.Size = New System.Drawing.Size(259, 22)
        Me.cboStockType.TabIndex = 1
        '
        'lblStockType
        '
        Me.lblStockType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStockType.Location = New System.Drawing.Point(3, 66)
        Me.lblStockType.Name = "lblStockType"
        Me.lblStockType.Size = New System.Drawing.Size(105, 14)
        Me.lblStockType.TabIndex = 0
        Me.lblStockType.Text = "Stock Type"
        Me.lblStockType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmStockQAStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(595, 462)
        Me.Controls.Add(Me.grpAction)
        Me.Controls.Add(Me.flexStock)
        Me.Controls.Add(Me.grpButtons)
        Me.Controls.Add(Me.cboStockType)
        Me.Controls.Add(Me.cboQAStatus)
        Me.Controls.Add(Me.cboLocation)
        Me.Controls.Add(Me.lblStockType)
        Me.Controls.Add(Me.lblQAStatus)
        Me.Controls.Add(Me.lblLocation)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmStockQAStatus"
        Me.ShowInTaskbar = False
        Me.Text = "Stock QA Status"
        Me.grpButtons.ResumeLayout(False)
        CType(Me.flexStock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAction.ResumeLayout(False)
        Me.grpAction.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboLocation As RentaRio.FlatComboBox
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents flexStock As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpAction As System.Windows.Forms.GroupBox
    Friend WithEvents cboAction As RentaRio.FlatComboBox
    Friend WithEvents lblAction As System.Windows.Forms.Label
    Friend WithEvents btnUpdateStock As RentaRio.FlatButton
    Friend WithEvents lblReason As System.Windows.Forms.Label
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents lblQuantity As System.Windows.Forms.Label
    Friend WithEvents cboQAStatus As RentaRio.FlatComboBox
    Friend WithEvents lblQAStatus As System.Windows.Forms.Label
    Friend WithEvents cboStockType As RentaRio.FlatComboBox
    Friend WithEvents lblStockType As System.Windows.Forms.Label
    Friend WithEvents btnPreviewQAReport As RentaRio.FlatButton
End Class

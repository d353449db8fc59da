<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintCurrentStock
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintCurrentStock))
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnPreview = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.lblLocation = New System.Windows.Forms.Label
        Me.cboStockType = New RentaRio.FlatComboBox
        Me.lblStockType = New System.Windows.Forms.Label
        Me.radSummary = New System.Windows.Forms.RadioButton
        Me.radDetail = New System.Windows.Forms.RadioButton
        Me.lstLocations = New System.Windows.Forms.CheckedListBox
        Me.grpSelect = New System.Windows.Forms.GroupBox
        Me.btnClearAll = New RentaRio.FlatButton
        Me.btnSelectAll = New RentaRio.FlatButton
        Me.grpButtons.SuspendLayout()
        Me.grpSelect.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpButtons
        '
        Me.grpButtons.Controls.Add(Me.btnPreview)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(320, 2)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(99, 89)
        Me.grpButtons.TabIndex = 40
        Me.grpButtons.TabStop = False
        '
        'btnPreview
        '
        Me.btnPreview.BorderColor = System.Drawing.SystemColors.Control
        Me.btnPreview.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnPreview.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnPreview.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPreview.Location = New System.Drawing.Point(5, 8)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(90, 38)
        Me.btnPreview.TabIndex = 4
        Me.btnPreview.TabStop = False
        Me.btnPreview.Text = "Preview"
        Me.btnPreview.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(5, 49)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 38)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLocation
        '
        Me.lblLocation.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLocation.Location = New System.Drawing.Point(9, 6)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(105, 14)
        Me.lblLocation.TabIndex = 41
        Me.lblLocation.Text = "Select location"
        Me.lblLocation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboStockType
        '
        Me.cboStockType.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboStockType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockType.ColumnNum = 1
        Me.cboStockType.ColumnWidth = "121"
        Me.cboStockType.DisplayMember = "Text"
        Me.cboStockType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockType.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.PlainStyle
        Me.cboStockType.DropDownWidth = 141
        Me.cboStockType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockType.GridLineHorizontal = False
        Me.cboStockType.GridLineVertical = False
        Me.cboStockType.LimitToList = True
        Me.cboStockType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboStockType.Location = New System.Drawing.Point(12, 210)
        Me.cboStockType.ManagingFastMouseMoving = True
        Me.cboStockType.ManagingFastMouseMovingInterval = 30
        Me.cboStockType.Name = "cboStockType"
        Me.cboStockType.Size = New System.Drawing.Size(302, 22)
        Me.cboStockType.TabIndex = 44
        '
        'lblStockType
        '
        Me.lblStockType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStockType.Location = New System.Drawing.Point(12, 189)
        Me.lblStockType.Name = "lblStockType"
        Me.lblStockType.Size = New System.Drawing.Size(102, 18)
        Me.lblStockType.TabIndex = 43
        Me.lblStockType.Text = "Stock type"
        Me.lblStockType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'radSummary
        '
        Me.radSummary.AutoSize = True
        Me.radSummary.Location = New System.Drawing.Point(12, 238)
        Me.radSummary.Name = "radSummary"
        Me.radSummary.Size = New System.Drawing.Size(115, 17)
        Me.radSummary.TabIndex = 45
        Me.radSummary.TabStop = True
        Me.radSummary.Text = "Stock summary"
        Me.radSummary.UseVisualStyleBackColor = True
        '
        'radDetail
        '
        Me.radDetail.AutoSize = True
        Me.radDetail.Location = New System.Drawing.Point(208, 238)
        Me.radDetail.Name = "radDetail"
        Me.radDetail.Size = New System.Drawing.Size(106, 17)
        Me.radDetail.TabIndex = 46
        Me.radDetail.TabStop = True
        Me.radDetail.Text = "Stock detailed"
        Me.radDetail.UseVisualStyleBackColor = True
        '
        'lstLocations
        '
        Me.lstLocations.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstLocations.CheckOnClick = True
        Me.lstLocations.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lstLocations.Location = New System.Drawing.Point(12, 24)
        Me.lstLocations.Name = "lstLocations"
        Me.lstLocations.Size = New System.Drawing.Size(302, 162)
        Me.lstLocations.TabIndex = 47
        '
        'grpSelect
        '
        Me.grpSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSelect.Controls.Add(Me.btnClearAll)
        Me.grpSelect.Controls.Add(Me.btnSelectAll)
        Me.grpSelect.Location = New System.Drawing.Point(320, 106)
        Me.grpSelect.Name = "grpSelect"
        Me.grpSelect.Size = New System.Drawing.Size(99, 80)
        Me.grpSelect.TabIndex = 49
        Me.grpSelect.TabStop = False
        '
        'btnClearAll
        '
        Me.btnClearAll.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClearAll.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClearAll.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClearAll.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnClearAll.Location = New System.Drawing.Point(5, 20)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(90, 22)
        Me.btnClearAll.TabIndex = 47
        Me.btnClearAll.TabStop = False
        Me.btnClearAll.Text = "Clear all"
        Me.btnClearAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSelectAll
        '
        Me.btnSelectAll.BorderColor = System.Drawing.SystemColors.Control
        Me.btnSelectAll.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnSelectAll.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnSelectAll.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnSelectAll.Location = New System.Drawing.Point(5, 48)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(90, 22)
        Me.btnSelectAll.TabIndex = 46
        Me.btnSelectAll.TabStop = False
        Me.btnSelectAll.Text = "Select all"
        Me.btnSelectAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmPrintCurrentStock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(431, 262)
        Me.Controls.Add(Me.grpSelect)
        Me.Controls.Add(Me.lstLocations)
        Me.Controls.Add(Me.radDetail)
        Me.Controls.Add(Me.radSummary)
        Me.Controls.Add(Me.cboStockType)
        Me.Controls.Add(Me.lblStockType)
        Me.Controls.Add(Me.lblLocation)
        Me.Controls.Add(Me.grpButtons)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintCurrentStock"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Current Stock Report"
        Me.grpButtons.ResumeLayout(False)
        Me.grpSelect.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnPreview As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents cboStockType As RentaRio.FlatComboBox
    Friend WithEvents lblStockType As System.Windows.Forms.Label
    Friend WithEvents radSummary As System.Windows.Forms.RadioButton
    Friend WithEvents radDetail As System.Windows.Forms.RadioButton
    Friend WithEvents lstLocations As System.Windows.Forms.CheckedListBox
    Friend WithEvents grpSelect As System.Windows.Forms.GroupBox
    Friend WithEvents btnClearAll As RentaRio.FlatButton
    Friend WithEvents btnSelectAll As RentaRio.FlatButton
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintFieldProduction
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintFieldProduction))
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnPreview = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.grpSelect = New System.Windows.Forms.GroupBox
        Me.radCroppingPackout = New System.Windows.Forms.RadioButton
        Me.radFieldProduction = New System.Windows.Forms.RadioButton
        Me.lblStockCode = New System.Windows.Forms.Label
        Me.cboStockCode = New RentaRio.FlatComboBox
        Me.lblField = New System.Windows.Forms.Label
        Me.cboField = New RentaRio.FlatComboBox
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.lblSupplier = New System.Windows.Forms.Label
        Me.cboSupplier = New RentaRio.FlatComboBox
        Me.radFieldStock = New System.Windows.Forms.RadioButton
        Me.grpButtons.SuspendLayout()
        Me.grpSelect.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpButtons
        '
        Me.grpButtons.Controls.Add(Me.btnPreview)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(329, 3)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(99, 89)
        Me.grpButtons.TabIndex = 43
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
        'grpSelect
        '
        Me.grpSelect.Controls.Add(Me.radFieldStock)
        Me.grpSelect.Controls.Add(Me.radCroppingPackout)
        Me.grpSelect.Controls.Add(Me.radFieldProduction)
        Me.grpSelect.Controls.Add(Me.lblStockCode)
        Me.grpSelect.Controls.Add(Me.cboStockCode)
        Me.grpSelect.Controls.Add(Me.lblField)
        Me.grpSelect.Controls.Add(Me.cboField)
        Me.grpSelect.Controls.Add(Me.dtpTo)
        Me.grpSelect.Controls.Add(Me.dtpFrom)
        Me.grpSelect.Controls.Add(Me.lblTo)
        Me.grpSelect.Controls.Add(Me.lblFrom)
        Me.grpSelect.Controls.Add(Me.lblSupplier)
        Me.grpSelect.Controls.Add(Me.cboSupplier)
        Me.grpSelect.Location = New System.Drawing.Point(2, 3)
        Me.grpSelect.Name = "grpSelect"
        Me.grpSelect.Size = New System.Drawing.Size(321, 204)
        Me.grpSelect.TabIndex = 44
        Me.grpSelect.TabStop = False
        '
        'radCroppingPackout
        '
        Me.radCroppingPackout.AutoSize = True
        Me.radCroppingPackout.Location = New System.Drawing.Point(83, 177)
        Me.radCroppingPackout.Name = "radCroppingPackout"
        Me.radCroppingPackout.Size = New System.Drawing.Size(168, 17)
        Me.radCroppingPackout.TabIndex = 36
        Me.radCroppingPackout.Text = "Cropping Packout Report"
        Me.radCroppingPackout.UseVisualStyleBackColor = True
        '
        'radFieldProduction
        '
        Me.radFieldProduction.AutoSize = True
        Me.radFieldProduction.Checked = True
        Me.radFieldProduction.Location = New System.Drawing.Point(83, 131)
        Me.radFieldProduction.Name = "radFieldProduction"
        Me.radFieldProduction.Size = New System.Drawing.Size(236, 17)
        Me.radFieldProduction.TabIndex = 35
        Me.radFieldProduction.TabStop = True
        Me.radFieldProduction.Text = "Field Production Report by QA Status"
        Me.radFieldProduction.UseVisualStyleBackColor = True
        '
        'lblStockCode
        '
        Me.lblStockCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStockCode.Location = New System.Drawing.Point(4, 103)
        Me.lblStockCode.Name = "lblStockCode"
        Me.lblStockCode.Size = New System.Drawing.Size(73, 22)
        Me.lblStockCode.TabIndex = 34
        Me.lblStockCode.Text = "Stock code"
        Me.lblStockCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboStockCode
        '
        Me.cboStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockCode.ColumnNum = 1
        Me.cboStockCode.ColumnWidth = "121"
        Me.cboStockCode.DisplayMember = "Text"
        Me.cboStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Default
        Me.cboStockCode.DropDownWidth = 141
        Me.cboStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockCode.GridLineHorizontal = False
        Me.cboStockCode.GridLineVertical = False
        Me.cboStockCode.LimitToList = True
        Me.cboStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboStockCode.Location = New System.Drawing.Point(83, 103)
        Me.cboStockCode.ManagingFastMouseMoving = True
        Me.cboStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboStockCode.Name = "cboStockCode"
        Me.cboStockCode.Size = New System.Drawing.Size(232, 22)
        Me.cboStockCode.TabIndex = 33
        '
        'lblField
        '
        Me.lblField.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblField.Location = New System.Drawing.Point(10, 75)
        Me.lblField.Name = "lblField"
        Me.lblField.Size = New System.Drawing.Size(67, 22)
        Me.lblField.TabIndex = 32
        Me.lblField.Text = "Field"
        Me.lblField.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboField
        '
        Me.cboField.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboField.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboField.ColumnNum = 1
        Me.cboField.ColumnWidth = "121"
        Me.cboField.DisplayMember = "Text"
        Me.cboField.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboField.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboField.DropDownForeColor = System.Drawing.Color.Black
        Me.cboField.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Default
        Me.cboField.DropDownWidth = 141
        Me.cboField.GridLineColor = System.Drawing.Color.LightGray
        Me.cboField.GridLineHorizontal = False
        Me.cboField.GridLineVertical = False
        Me.cboField.LimitToList = True
        Me.cboField.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboField.Location = New System.Drawing.Point(83, 75)
        Me.cboField.ManagingFastMouseMoving = True
        Me.cboField.ManagingFastMouseMovingInterval = 30
        Me.cboField.Name = "cboField"
        Me.cboField.Size = New System.Drawing.Size(232, 22)
        Me.cboField.TabIndex = 31
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTo.Location = New System.Drawing.Point(213, 48)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(102, 21)
        Me.dtpTo.TabIndex = 30
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(83, 48)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(102, 21)
        Me.dtpFrom.TabIndex = 29
        '
        'lblTo
        '
        Me.lblTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTo.Location = New System.Drawing.Point(186, 51)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(21, 18)
        Me.lblTo.TabIndex = 28
        Me.lblTo.Text = "to"
        Me.lblTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFrom
        '
        Me.lblFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblFrom.Location = New System.Drawing.Point(1, 51)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(79, 18)
        Me.lblFrom.TabIndex = 27
        Me.lblFrom.Text = "Date from"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSupplier
        '
        Me.lblSupplier.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSupplier.Location = New System.Drawing.Point(10, 20)
        Me.lblSupplier.Name = "lblSupplier"
        Me.lblSupplier.Size = New System.Drawing.Size(67, 22)
        Me.lblSupplier.TabIndex = 26
        Me.lblSupplier.Text = "Supplier"
        Me.lblSupplier.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboSupplier
        '
        Me.cboSupplier.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboSupplier.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSupplier.ColumnNum = 1
        Me.cboSupplier.ColumnWidth = "121"
        Me.cboSupplier.DisplayMember = "Text"
        Me.cboSupplier.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSupplier.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSupplier.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSupplier.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Default
        Me.cboSupplier.DropDownWidth = 141
        Me.cboSupplier.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSupplier.GridLineHorizontal = False
        Me.cboSupplier.GridLineVertical = False
        Me.cboSupplier.LimitToList = True
        Me.cboSupplier.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboSupplier.Location = New System.Drawing.Point(83, 20)
        Me.cboSupplier.ManagingFastMouseMoving = True
        Me.cboSupplier.ManagingFastMouseMovingInterval = 30
        Me.cboSupplier.Name = "cboSupplier"
        Me.cboSupplier.Size = New System.Drawing.Size(232, 22)
        Me.cboSupplier.TabIndex = 25
        '
        'radFieldStock
        '
        Me.radFieldStock.AutoSize = True
        Me.radFieldStock.Location = New System.Drawing.Point(83, 154)
        Me.radFieldStock.Name = "radFieldStock"
        Me.radFieldStock.Size = New System.Drawing.Size(192, 17)
        Me.radFieldStock.TabIndex = 37
        Me.radFieldStock.Text = "Field Stock Movement Report"
        Me.radFieldStock.UseVisualStyleBackColor = True
        '
        'frmPrintFieldProduction
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(433, 213)
        Me.Controls.Add(Me.grpSelect)
        Me.Controls.Add(Me.grpButtons)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintFieldProduction"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Field Production Report"
        Me.grpButtons.ResumeLayout(False)
        Me.grpSelect.ResumeLayout(False)
        Me.grpSelect.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnPreview As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents grpSelect As System.Windows.Forms.GroupBox
    Friend WithEvents lblSupplier As System.Windows.Forms.Label
    Friend WithEvents cboSupplier As RentaRio.FlatComboBox
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents lblField As System.Windows.Forms.Label
    Friend WithEvents cboField As RentaRio.FlatComboBox
    Friend WithEvents lblStockCode As System.Windows.Forms.Label
    Friend WithEvents cboStockCode As RentaRio.FlatComboBox
    Friend WithEvents radCroppingPackout As System.Windows.Forms.RadioButton
    Friend WithEvents radFieldProduction As System.Windows.Forms.RadioButton
    Friend WithEvents radFieldStock As System.Windows.Forms.RadioButton
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewSalesForecast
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewSalesForecast))
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.cboSelect = New RentaRio.FlatComboBox
        Me.cboFilterBy = New RentaRio.FlatComboBox
        Me.lblFilter = New System.Windows.Forms.Label
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.cboGroupBy = New RentaRio.FlatComboBox
        Me.lblGroup = New System.Windows.Forms.Label
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnClose = New RentaRio.FlatButton
        Me.flexForecast = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.rdoQuantity = New System.Windows.Forms.RadioButton
        Me.rdoUnitQuantity = New System.Windows.Forms.RadioButton
        Me.grpDates.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        CType(Me.flexForecast, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.cboSelect)
        Me.grpDates.Controls.Add(Me.cboFilterBy)
        Me.grpDates.Controls.Add(Me.lblFilter)
        Me.grpDates.Controls.Add(Me.dtpTo)
        Me.grpDates.Controls.Add(Me.dtpFrom)
        Me.grpDates.Controls.Add(Me.cboGroupBy)
        Me.grpDates.Controls.Add(Me.lblGroup)
        Me.grpDates.Controls.Add(Me.lblTo)
        Me.grpDates.Controls.Add(Me.lblFrom)
        Me.grpDates.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpDates.Location = New System.Drawing.Point(3, 3)
        Me.grpDates.Name = "grpDates"
        Me.grpDates.Size = New System.Drawing.Size(356, 96)
        Me.grpDates.TabIndex = 0
        Me.grpDates.TabStop = False
        '
        'cboSelect
        '
        Me.cboSelect.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboSelect.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSelect.ColumnNum = 1
        Me.cboSelect.ColumnWidth = "121"
        Me.cboSelect.DisplayMember = "Text"
        Me.cboSelect.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSelect.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSelect.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSelect.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Standard
        Me.cboSelect.DropDownWidth = 141
        Me.cboSelect.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSelect.GridLineHorizontal = False
        Me.cboSelect.GridLineVertical = False
        Me.cboSelect.LimitToList = True
        Me.cboSelect.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboSelect.Location = New System.Drawing.Point(112, 68)
        Me.cboSelect.ManagingFastMouseMoving = True
        Me.cboSelect.ManagingFastMouseMovingInterval = 30
        Me.cboSelect.Name = "cboSelect"
        Me.cboSelect.Size = New System.Drawing.Size(238, 22)
        Me.cboSelect.TabIndex = 8
        '
        'cboFilterBy
        '
        Me.cboFilterBy.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboFilterBy.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboFilterBy.ColumnNum = 1
        Me.cboFilterBy.ColumnWidth = "121"
        Me.cboFilterBy.DisplayMember = "Text"
        Me.cboFilterBy.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboFilterBy.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboFilterBy.DropDownForeColor = System.Drawing.Color.Black
        Me.cboFilterBy.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Standard
        Me.cboFilterBy.DropDownWidth = 141
        Me.cboFilterBy.GridLineColor = System.Drawing.Color.LightGray
        Me.cboFilterBy.GridLineHorizontal = False
        Me.cboFilterBy.GridLineVertical = False
        Me.cboFilterBy.LimitToList = True
        Me.cboFilterBy.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboFilterBy.Location = New System.Drawing.Point(231, 40)
        Me.cboFilterBy.ManagingFastMouseMoving = True
        Me.cboFilterBy.ManagingFastMouseMovingInterval = 30
        Me.cboFilterBy.Name = "cboFilterBy"
        Me.cboFilterBy.Size = New System.Drawing.Size(119, 22)
        Me.cboFilterBy.TabIndex = 6
        '
        'lblFilter
        '
        Me.lblFilter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblFilter.Location = New System.Drawing.Point(1, 68)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(105, 18)
        Me.lblFilter.TabIndex = 7
        Me.lblFilter.Text = "Select"
        Me.lblFilter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(250, 13)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(100, 21)
        Me.dtpTo.TabIndex = 3
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(112, 13)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(100, 21)
        Me.dtpFrom.TabIndex = 1
        '
        'cboGroupBy
        '
        Me.cboGroupBy.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboGroupBy.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboGroupBy.ColumnNum = 1
        Me.cboGroupBy.ColumnWidth = "121"
        Me.cboGroupBy.DisplayMember = "Text"
        Me.cboGroupBy.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboGroupBy.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboGroupBy.DropDownForeColor = System.Drawing.Color.Black
        Me.cboGroupBy.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Standard
        Me.cboGroupBy.DropDownWidth = 141
        Me.cboGroupBy.GridLineColor = System.Drawing.Color.LightGray
        Me.cboGroupBy.GridLineHorizontal = False
        Me.cboGroupBy.GridLineVertical = False
        Me.cboGroupBy.LimitToList = True
        Me.cboGroupBy.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboGroupBy.Location = New System.Drawing.Point(112, 40)
        Me.cboGroupBy.ManagingFastMouseMoving = True
        Me.cboGroupBy.ManagingFastMouseMovingInterval = 30
        Me.cboGroupBy.Name = "cboGroupBy"
        Me.cboGroupBy.Size = New System.Drawing.Size(113, 22)
        Me.cboGroupBy.TabIndex = 5
        '
        'lblGroup
        '
        Me.lblGroup.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblGroup.Location = New System.Drawing.Point(16, 44)
        Me.lblGroup.Name = "lblGroup"
        Me.lblGroup.Size = New System.Drawing.Size(90, 14)
        Me.lblGroup.TabIndex = 4
        Me.lblGroup.Text = "Show"
        Me.lblGroup.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTo
        '
        Me.lblTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTo.Location = New System.Drawing.Point(213, 16)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(31, 14)
        Me.lblTo.TabIndex = 2
        Me.lblTo.Text = "and"
        Me.lblTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFrom
        '
        Me.lblFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblFrom.Location = New System.Drawing.Point(16, 16)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(90, 14)
        Me.lblFrom.TabIndex = 0
        Me.lblFrom.Text = "Show between"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(562, 3)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(100, 48)
        Me.grpButtons.TabIndex = 2
        Me.grpButtons.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(5, 11)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(89, 31)
        Me.btnClose.TabIndex = 0
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flexForecast
        '
        Me.flexForecast.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexForecast.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexForecast.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexForecast.Location = New System.Drawing.Point(3, 105)
        Me.flexForecast.Name = "flexForecast"
        Me.flexForecast.Rows.Count = 0
        Me.flexForecast.Rows.DefaultSize = 18
        Me.flexForecast.Rows.Fixed = 0
        Me.flexForecast.Size = New System.Drawing.Size(659, 244)
        Me.flexForecast.StyleInfo = resources.GetString("flexForecast.StyleInfo")
        Me.flexForecast.TabIndex = 1
        '
        'rdoQuantity
        '
        Me.rdoQuantity.AutoSize = True
        Me.rdoQuantity.Checked = True
        Me.rdoQuantity.Location = New System.Drawing.Point(387, 20)
        Me.rdoQuantity.Name = "rdoQuantity"
        Me.rdoQuantity.Size = New System.Drawing.Size(108, 17)
        Me.rdoQuantity.TabIndex = 3
        Me.rdoQuantity.TabStop = True
        Me.rdoQuantity.Text = "Show Quantity"
        Me.rdoQuantity.UseVisualStyleBackColor = True
        '
        'rdoUnitQuantity
        '
        Me.rdoUnitQuantity.AutoSize = True
        Me.rdoUnitQuantity.Location = New System.Drawing.Point(387, 44)
        Me.rdoUnitQuantity.Name = "rdoUnitQuantity"
        Me.rdoUnitQuantity.Size = New System.Drawing.Size(134, 17)
        Me.rdoUnitQuantity.TabIndex = 4
        Me.rdoUnitQuantity.Text = "Show Unit Quantity"
        Me.rdoUnitQuantity.UseVisualStyleBackColor = True
        '
        'frmViewSalesForecast
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(665, 352)
        Me.Controls.Add(Me.rdoUnitQuantity)
        Me.Controls.Add(Me.rdoQuantity)
        Me.Controls.Add(Me.flexForecast)
        Me.Controls.Add(Me.grpDates)
        Me.Controls.Add(Me.grpButtons)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmViewSalesForecast"
        Me.Text = "View Sales Forecast"
        Me.grpDates.ResumeLayout(False)
        Me.grpButtons.ResumeLayout(False)
        CType(Me.flexForecast, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboGroupBy As RentaRio.FlatComboBox
    Friend WithEvents lblGroup As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents flexForecast As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cboSelect As RentaRio.FlatComboBox
    Friend WithEvents cboFilterBy As RentaRio.FlatComboBox
    Friend WithEvents lblFilter As System.Windows.Forms.Label
    Friend WithEvents rdoQuantity As System.Windows.Forms.RadioButton
    Friend WithEvents rdoUnitQuantity As System.Windows.Forms.RadioButton
End Class

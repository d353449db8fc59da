<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWeightPerformanceReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWeightPerformanceReport))
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.chkOnlyShowExported = New System.Windows.Forms.CheckBox
        Me.radStockCode = New System.Windows.Forms.RadioButton
        Me.lblSelect = New System.Windows.Forms.Label
        Me.radRegion = New System.Windows.Forms.RadioButton
        Me.cboSelect = New RentaRio.FlatComboBox
        Me.radOverallSummary = New System.Windows.Forms.RadioButton
        Me.radSupplier = New System.Windows.Forms.RadioButton
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnClose = New RentaRio.FlatButton
        Me.btnPreview = New RentaRio.FlatButton
        Me.radByGRN = New System.Windows.Forms.RadioButton
        Me.grpDates.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.radByGRN)
        Me.grpDates.Controls.Add(Me.chkOnlyShowExported)
        Me.grpDates.Controls.Add(Me.radStockCode)
        Me.grpDates.Controls.Add(Me.lblSelect)
        Me.grpDates.Controls.Add(Me.radRegion)
        Me.grpDates.Controls.Add(Me.cboSelect)
        Me.grpDates.Controls.Add(Me.radOverallSummary)
        Me.grpDates.Controls.Add(Me.radSupplier)
        Me.grpDates.Controls.Add(Me.dtpTo)
        Me.grpDates.Controls.Add(Me.dtpFrom)
        Me.grpDates.Controls.Add(Me.lblTo)
        Me.grpDates.Controls.Add(Me.lblFrom)
        Me.grpDates.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpDates, "grpDates")
        Me.grpDates.Name = "grpDates"
        Me.grpDates.TabStop = False
        '
        'chkOnlyShowExported
        '
        resources.ApplyResources(Me.chkOnlyShowExported, "chkOnlyShowExported")
        Me.chkOnlyShowExported.Name = "chkOnlyShowExported"
        Me.chkOnlyShowExported.UseVisualStyleBackColor = True
        '
        'radStockCode
        '
        resources.ApplyResources(Me.radStockCode, "radStockCode")
        Me.radStockCode.Name = "radStockCode"
        Me.radStockCode.TabStop = True
        Me.radStockCode.UseVisualStyleBackColor = True
        '
        'lblSelect
        '
        resources.ApplyResources(Me.lblSelect, "lblSelect")
        Me.lblSelect.Name = "lblSelect"
        '
        'radRegion
        '
        resources.ApplyResources(Me.radRegion, "radRegion")
        Me.radRegion.Name = "radRegion"
        Me.radRegion.TabStop = True
        Me.radRegion.UseVisualStyleBackColor = True
        '
        'cboSelect
        '
        Me.cboSelect.BorderStyle = RentaRio.FlatComboBox.BorderType.[Single]
        Me.cboSelect.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSelect.ColumnNum = 1
        Me.cboSelect.ColumnWidth = "121"
        Me.cboSelect.DisplayMember = "Text"
        Me.cboSelect.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSelect.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSelect.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSelect.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboSelect.DropDownWidth = 141
        Me.cboSelect.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSelect.GridLineHorizontal = False
        Me.cboSelect.GridLineVertical = False
        Me.cboSelect.LimitToList = True
        Me.cboSelect.LoadingType = RentaRio.FlatComboBox.ComboDataSource.SQL
        resources.ApplyResources(Me.cboSelect, "cboSelect")
        Me.cboSelect.ManagingFastMouseMoving = True
        Me.cboSelect.ManagingFastMouseMovingInterval = 30
        Me.cboSelect.Name = "cboSelect"
        '
        'radOverallSummary
        '
        resources.ApplyResources(Me.radOverallSummary, "radOverallSummary")
        Me.radOverallSummary.Name = "radOverallSummary"
        Me.radOverallSummary.TabStop = True
        Me.radOverallSummary.UseVisualStyleBackColor = True
        '
        'radSupplier
        '
        resources.ApplyResources(Me.radSupplier, "radSupplier")
        Me.radSupplier.Name = "radSupplier"
        Me.radSupplier.TabStop = True
        Me.radSupplier.UseVisualStyleBackColor = True
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpTo, "dtpTo")
        Me.dtpTo.Name = "dtpTo"
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpFrom, "dtpFrom")
        Me.dtpFrom.Name = "dtpFrom"
        '
        'lblTo
        '
        resources.ApplyResources(Me.lblTo, "lblTo")
        Me.lblTo.Name = "lblTo"
        '
        'lblFrom
        '
        resources.ApplyResources(Me.lblFrom, "lblFrom")
        Me.lblFrom.Name = "lblFrom"
        '
        'grpButtons
        '
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.Controls.Add(Me.btnPreview)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpButtons, "grpButtons")
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabStop = False
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnPreview
        '
        Me.btnPreview.BorderColor = System.Drawing.SystemColors.Control
        Me.btnPreview.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnPreview, "btnPreview")
        Me.btnPreview.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.TabStop = False
        Me.btnPreview.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'radByGRN
        '
        resources.ApplyResources(Me.radByGRN, "radByGRN")
        Me.radByGRN.Name = "radByGRN"
        Me.radByGRN.TabStop = True
        Me.radByGRN.UseVisualStyleBackColor = True
        '
        'frmWeightPerformanceReport
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpDates)
        Me.Controls.Add(Me.grpButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWeightPerformanceReport"
        Me.ShowInTaskbar = False
        Me.grpDates.ResumeLayout(False)
        Me.grpDates.PerformLayout()
        Me.grpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnPreview As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents radOverallSummary As System.Windows.Forms.RadioButton
    Friend WithEvents radSupplier As System.Windows.Forms.RadioButton
    Friend WithEvents cboSelect As RentaRio.FlatComboBox
    Friend WithEvents radRegion As System.Windows.Forms.RadioButton
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents radStockCode As System.Windows.Forms.RadioButton
    Friend WithEvents chkOnlyShowExported As System.Windows.Forms.CheckBox
    Friend WithEvents radByGRN As System.Windows.Forms.RadioButton
End Class

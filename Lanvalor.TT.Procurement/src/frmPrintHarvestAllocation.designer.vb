<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintHarvestAllocation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintHarvestAllocation))
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.cboConsignment = New RentaRio.FlatComboBox
        Me.lblConsignment = New System.Windows.Forms.Label
        Me.radBarcodes = New System.Windows.Forms.RadioButton
        Me.radHarvestAllocation = New System.Windows.Forms.RadioButton
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.cboHarvestCrew = New RentaRio.FlatComboBox
        Me.lblSelect = New System.Windows.Forms.Label
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnPrint = New RentaRio.FlatButton
        Me.btnPreview = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.PrintDialog = New System.Windows.Forms.PrintDialog
        Me.radHarvestSummary = New System.Windows.Forms.RadioButton
        Me.grpDates.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.radHarvestSummary)
        Me.grpDates.Controls.Add(Me.cboConsignment)
        Me.grpDates.Controls.Add(Me.lblConsignment)
        Me.grpDates.Controls.Add(Me.radBarcodes)
        Me.grpDates.Controls.Add(Me.radHarvestAllocation)
        Me.grpDates.Controls.Add(Me.dtpTo)
        Me.grpDates.Controls.Add(Me.dtpFrom)
        Me.grpDates.Controls.Add(Me.cboHarvestCrew)
        Me.grpDates.Controls.Add(Me.lblSelect)
        Me.grpDates.Controls.Add(Me.lblTo)
        Me.grpDates.Controls.Add(Me.lblFrom)
        Me.grpDates.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpDates, "grpDates")
        Me.grpDates.Name = "grpDates"
        Me.grpDates.TabStop = False
        '
        'cboConsignment
        '
        Me.cboConsignment.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboConsignment.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboConsignment.ColumnNum = 1
        Me.cboConsignment.ColumnWidth = "121"
        Me.cboConsignment.DisplayMember = "Text"
        Me.cboConsignment.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboConsignment.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboConsignment.DropDownForeColor = System.Drawing.Color.Black
        Me.cboConsignment.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Standard
        Me.cboConsignment.DropDownWidth = 141
        Me.cboConsignment.GridLineColor = System.Drawing.Color.LightGray
        Me.cboConsignment.GridLineHorizontal = False
        Me.cboConsignment.GridLineVertical = False
        Me.cboConsignment.LimitToList = True
        Me.cboConsignment.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Collection
        resources.ApplyResources(Me.cboConsignment, "cboConsignment")
        Me.cboConsignment.ManagingFastMouseMoving = True
        Me.cboConsignment.ManagingFastMouseMovingInterval = 30
        Me.cboConsignment.Name = "cboConsignment"
        '
        'lblConsignment
        '
        resources.ApplyResources(Me.lblConsignment, "lblConsignment")
        Me.lblConsignment.Name = "lblConsignment"
        '
        'radBarcodes
        '
        resources.ApplyResources(Me.radBarcodes, "radBarcodes")
        Me.radBarcodes.Name = "radBarcodes"
        Me.radBarcodes.TabStop = True
        Me.radBarcodes.UseVisualStyleBackColor = True
        '
        'radHarvestAllocation
        '
        resources.ApplyResources(Me.radHarvestAllocation, "radHarvestAllocation")
        Me.radHarvestAllocation.Name = "radHarvestAllocation"
        Me.radHarvestAllocation.TabStop = True
        Me.radHarvestAllocation.UseVisualStyleBackColor = True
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
        'cboHarvestCrew
        '
        Me.cboHarvestCrew.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboHarvestCrew.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboHarvestCrew.ColumnNum = 1
        Me.cboHarvestCrew.ColumnWidth = "121"
        Me.cboHarvestCrew.DisplayMember = "Text"
        Me.cboHarvestCrew.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboHarvestCrew.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboHarvestCrew.DropDownForeColor = System.Drawing.Color.Black
        Me.cboHarvestCrew.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Standard
        Me.cboHarvestCrew.DropDownWidth = 141
        Me.cboHarvestCrew.GridLineColor = System.Drawing.Color.LightGray
        Me.cboHarvestCrew.GridLineHorizontal = False
        Me.cboHarvestCrew.GridLineVertical = False
        Me.cboHarvestCrew.LimitToList = True
        Me.cboHarvestCrew.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Collection
        resources.ApplyResources(Me.cboHarvestCrew, "cboHarvestCrew")
        Me.cboHarvestCrew.ManagingFastMouseMoving = True
        Me.cboHarvestCrew.ManagingFastMouseMovingInterval = 30
        Me.cboHarvestCrew.Name = "cboHarvestCrew"
        '
        'lblSelect
        '
        resources.ApplyResources(Me.lblSelect, "lblSelect")
        Me.lblSelect.Name = "lblSelect"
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
        Me.grpButtons.Controls.Add(Me.btnPrint)
        Me.grpButtons.Controls.Add(Me.btnPreview)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpButtons, "grpButtons")
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.TabStop = False
        '
        'btnPrint
        '
        Me.btnPrint.BorderColor = System.Drawing.SystemColors.Control
        Me.btnPrint.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnPrint, "btnPrint")
        Me.btnPrint.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.TabStop = False
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        'PrintDialog
        '
        Me.PrintDialog.UseEXDialog = True
        '
        'radHarvestSummary
        '
        resources.ApplyResources(Me.radHarvestSummary, "radHarvestSummary")
        Me.radHarvestSummary.Name = "radHarvestSummary"
        Me.radHarvestSummary.TabStop = True
        Me.radHarvestSummary.UseVisualStyleBackColor = True
        '
        'frmPrintHarvestAllocation
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpDates)
        Me.Controls.Add(Me.grpButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintHarvestAllocation"
        Me.ShowInTaskbar = False
        Me.grpDates.ResumeLayout(False)
        Me.grpDates.PerformLayout()
        Me.grpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboHarvestCrew As RentaRio.FlatComboBox
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnPreview As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents radHarvestAllocation As System.Windows.Forms.RadioButton
    Friend WithEvents radBarcodes As System.Windows.Forms.RadioButton
    Friend WithEvents cboConsignment As RentaRio.FlatComboBox
    Friend WithEvents lblConsignment As System.Windows.Forms.Label
    Friend WithEvents btnPrint As RentaRio.FlatButton
    Friend WithEvents PrintDialog As System.Windows.Forms.PrintDialog
    Friend WithEvents radHarvestSummary As System.Windows.Forms.RadioButton
End Class

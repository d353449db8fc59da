<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintConsignments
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintConsignments))
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnPreview = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.cboConsignment = New RentaRio.FlatComboBox
        Me.lblConsignment = New System.Windows.Forms.Label
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.cboSupplier = New RentaRio.FlatComboBox
        Me.lblSelect = New System.Windows.Forms.Label
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.radBarcodes = New System.Windows.Forms.RadioButton
        Me.radConsignmentReport = New System.Windows.Forms.RadioButton
        Me.grpButtons.SuspendLayout()
        Me.grpDates.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpButtons
        '
        Me.grpButtons.Controls.Add(Me.btnPreview)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpButtons, "grpButtons")
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.TabStop = False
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
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.radBarcodes)
        Me.grpDates.Controls.Add(Me.radConsignmentReport)
        Me.grpDates.Controls.Add(Me.cboConsignment)
        Me.grpDates.Controls.Add(Me.lblConsignment)
        Me.grpDates.Controls.Add(Me.dtpTo)
        Me.grpDates.Controls.Add(Me.dtpFrom)
        Me.grpDates.Controls.Add(Me.cboSupplier)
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
        Me.cboConsignment.BorderStyle = RentaRio.FlatComboBox.BorderType.BlackThin
        Me.cboConsignment.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboConsignment.ColumnNum = 1
        Me.cboConsignment.ColumnWidth = "121"
        Me.cboConsignment.DisplayMember = "Text"
        Me.cboConsignment.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboConsignment.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboConsignment.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboConsignment.DropDownForeColor = System.Drawing.Color.Black
        Me.cboConsignment.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboConsignment.DropDownWidth = 141
        Me.cboConsignment.GridLineColor = System.Drawing.Color.LightGray
        Me.cboConsignment.GridLineHorizontal = False
        Me.cboConsignment.GridLineVertical = False
        Me.cboConsignment.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboConsignment.HighlightBorderOnMouseEvents = True
        Me.cboConsignment.LimitToList = True
        Me.cboConsignment.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        resources.ApplyResources(Me.cboConsignment, "cboConsignment")
        Me.cboConsignment.ManagingFastMouseMoving = True
        Me.cboConsignment.ManagingFastMouseMovingInterval = 30
        Me.cboConsignment.Name = "cboConsignment"
        Me.cboConsignment.NormalBorderColor = System.Drawing.Color.Black
        '
        'lblConsignment
        '
        resources.ApplyResources(Me.lblConsignment, "lblConsignment")
        Me.lblConsignment.Name = "lblConsignment"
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
        'cboSupplier
        '
        Me.cboSupplier.BorderStyle = RentaRio.FlatComboBox.BorderType.BlackThin
        Me.cboSupplier.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSupplier.ColumnNum = 1
        Me.cboSupplier.ColumnWidth = "121"
        Me.cboSupplier.DisplayMember = "Text"
        Me.cboSupplier.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSupplier.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboSupplier.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSupplier.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSupplier.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboSupplier.DropDownWidth = 141
        Me.cboSupplier.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSupplier.GridLineHorizontal = False
        Me.cboSupplier.GridLineVertical = False
        Me.cboSupplier.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboSupplier.HighlightBorderOnMouseEvents = True
        Me.cboSupplier.LimitToList = True
        Me.cboSupplier.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        resources.ApplyResources(Me.cboSupplier, "cboSupplier")
        Me.cboSupplier.ManagingFastMouseMoving = True
        Me.cboSupplier.ManagingFastMouseMovingInterval = 30
        Me.cboSupplier.Name = "cboSupplier"
        Me.cboSupplier.NormalBorderColor = System.Drawing.Color.Black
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
        'radBarcodes
        '
        resources.ApplyResources(Me.radBarcodes, "radBarcodes")
        Me.radBarcodes.Name = "radBarcodes"
        Me.radBarcodes.TabStop = True
        Me.radBarcodes.UseVisualStyleBackColor = True
        '
        'radConsignmentReport
        '
        resources.ApplyResources(Me.radConsignmentReport, "radConsignmentReport")
        Me.radConsignmentReport.Name = "radConsignmentReport"
        Me.radConsignmentReport.TabStop = True
        Me.radConsignmentReport.UseVisualStyleBackColor = True
        '
        'frmPrintConsignments
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpDates)
        Me.Controls.Add(Me.grpButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintConsignments"
        Me.ShowInTaskbar = False
        Me.grpButtons.ResumeLayout(False)
        Me.grpDates.ResumeLayout(False)
        Me.grpDates.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnPreview As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboSupplier As RentaRio.FlatComboBox
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents cboConsignment As RentaRio.FlatComboBox
    Friend WithEvents lblConsignment As System.Windows.Forms.Label
    Friend WithEvents radBarcodes As System.Windows.Forms.RadioButton
    Friend WithEvents radConsignmentReport As System.Windows.Forms.RadioButton
End Class

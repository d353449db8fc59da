<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintSupplierRejection
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.cboSupplier = New RentaRio.FlatComboBox
        Me.lblSelect = New System.Windows.Forms.Label
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnPreview = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.lstActions = New System.Windows.Forms.CheckedListBox
        Me.lblQAActions = New System.Windows.Forms.Label
        Me.grpDates.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.lblQAActions)
        Me.grpDates.Controls.Add(Me.lstActions)
        Me.grpDates.Controls.Add(Me.dtpTo)
        Me.grpDates.Controls.Add(Me.dtpFrom)
        Me.grpDates.Controls.Add(Me.cboSupplier)
        Me.grpDates.Controls.Add(Me.lblSelect)
        Me.grpDates.Controls.Add(Me.lblTo)
        Me.grpDates.Controls.Add(Me.lblFrom)
        Me.grpDates.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpDates.Location = New System.Drawing.Point(2, 1)
        Me.grpDates.Name = "grpDates"
        Me.grpDates.Size = New System.Drawing.Size(339, 129)
        Me.grpDates.TabIndex = 0
        Me.grpDates.TabStop = False
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(225, 44)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(103, 21)
        Me.dtpTo.TabIndex = 5
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(91, 44)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(103, 21)
        Me.dtpFrom.TabIndex = 3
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
        Me.cboSupplier.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Flat
        Me.cboSupplier.DropDownWidth = 141
        Me.cboSupplier.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSupplier.GridLineHorizontal = False
        Me.cboSupplier.GridLineVertical = False
        Me.cboSupplier.LimitToList = True
        Me.cboSupplier.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Loading
        Me.cboSupplier.Location = New System.Drawing.Point(91, 16)
        Me.cboSupplier.ManagingFastMouseMoving = True
        Me.cboSupplier.ManagingFastMouseMovingInterval = 30
        Me.cboSupplier.Name = "cboSupplier"
        Me.cboSupplier.Size = New System.Drawing.Size(236, 22)
        Me.cboSupplier.TabIndex = 1
        '
        'lblSelect
        '
        Me.lblSelect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSelect.Location = New System.Drawing.Point(4, 18)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(83, 18)
        Me.lblSelect.TabIndex = 0
        Me.lblSelect.Text = "Supplier"
        Me.lblSelect.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTo
        '
        Me.lblTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTo.Location = New System.Drawing.Point(194, 47)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(31, 14)
        Me.lblTo.TabIndex = 4
        Me.lblTo.Text = "to"
        Me.lblTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFrom
        '
        Me.lblFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblFrom.Location = New System.Drawing.Point(1, 47)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(90, 14)
        Me.lblFrom.TabIndex = 2
        Me.lblFrom.Text = "Date from"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpButtons
        '
        Me.grpButtons.Controls.Add(Me.btnPreview)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(347, 1)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(101, 89)
        Me.grpButtons.TabIndex = 1
        Me.grpButtons.TabStop = False
        '
        'btnPreview
        '
        Me.btnPreview.BorderColor = System.Drawing.SystemColors.Control
        Me.btnPreview.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnPreview.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnPreview.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPreview.Location = New System.Drawing.Point(4, 8)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(95, 38)
        Me.btnPreview.TabIndex = 0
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
        Me.btnClose.Location = New System.Drawing.Point(4, 49)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(95, 38)
        Me.btnClose.TabIndex = 1
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lstActions
        '
        Me.lstActions.FormattingEnabled = True
        Me.lstActions.Location = New System.Drawing.Point(91, 71)
        Me.lstActions.Name = "lstActions"
        Me.lstActions.Size = New System.Drawing.Size(236, 52)
        Me.lstActions.TabIndex = 6
        '
        'lblQAActions
        '
        Me.lblQAActions.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblQAActions.Location = New System.Drawing.Point(1, 71)
        Me.lblQAActions.Name = "lblQAActions"
        Me.lblQAActions.Size = New System.Drawing.Size(90, 14)
        Me.lblQAActions.TabIndex = 7
        Me.lblQAActions.Text = "Show actions"
        Me.lblQAActions.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmPrintSupplierRejection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(454, 137)
        Me.Controls.Add(Me.grpDates)
        Me.Controls.Add(Me.grpButtons)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintSupplierRejection"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Print Raw Material Rejection"
        Me.grpDates.ResumeLayout(False)
        Me.grpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboSupplier As RentaRio.FlatComboBox
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnPreview As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents lblQAActions As System.Windows.Forms.Label
    Friend WithEvents lstActions As System.Windows.Forms.CheckedListBox

End Class

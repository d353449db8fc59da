<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintCADetail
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintCADetail))
        Me.tlpReport = New System.Windows.Forms.TableLayoutPanel()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.lblSelect = New System.Windows.Forms.Label()
        Me.cboSelect = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.lblDateFrom = New System.Windows.Forms.Label()
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblDateTo = New System.Windows.Forms.Label()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.radGroup = New System.Windows.Forms.RadioButton()
        Me.radUser = New System.Windows.Forms.RadioButton()
        Me.chkOutstandingOnly = New System.Windows.Forms.CheckBox()
        Me.radSupplier = New System.Windows.Forms.RadioButton()
        Me.tlpReport.SuspendLayout()
        CType(Me.cboSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tlpReport
        '
        Me.tlpReport.ColumnCount = 4
        Me.tlpReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpReport.Controls.Add(Me.lblFilter, 0, 2)
        Me.tlpReport.Controls.Add(Me.dtpFrom, 1, 0)
        Me.tlpReport.Controls.Add(Me.lblDateFrom, 0, 0)
        Me.tlpReport.Controls.Add(Me.btnPreview, 3, 0)
        Me.tlpReport.Controls.Add(Me.btnClose, 3, 2)
        Me.tlpReport.Controls.Add(Me.lblDateTo, 0, 1)
        Me.tlpReport.Controls.Add(Me.dtpTo, 1, 1)
        Me.tlpReport.Controls.Add(Me.radGroup, 1, 2)
        Me.tlpReport.Controls.Add(Me.radUser, 2, 2)
        Me.tlpReport.Controls.Add(Me.chkOutstandingOnly, 1, 5)
        Me.tlpReport.Controls.Add(Me.cboSelect, 1, 4)
        Me.tlpReport.Controls.Add(Me.radSupplier, 1, 3)
        Me.tlpReport.Controls.Add(Me.lblSelect, 0, 4)
        Me.tlpReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpReport.Location = New System.Drawing.Point(0, 0)
        Me.tlpReport.Name = "tlpReport"
        Me.tlpReport.RowCount = 6
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.Size = New System.Drawing.Size(434, 162)
        Me.tlpReport.TabIndex = 1
        '
        'lblFilter
        '
        Me.lblFilter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Location = New System.Drawing.Point(3, 55)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(102, 23)
        Me.lblFilter.TabIndex = 34
        Me.lblFilter.Text = "Filter"
        Me.lblFilter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSelect
        '
        Me.lblSelect.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSelect.AutoSize = True
        Me.lblSelect.Location = New System.Drawing.Point(3, 110)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(102, 28)
        Me.lblSelect.TabIndex = 33
        Me.lblSelect.Text = "Select"
        Me.lblSelect.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboSelect
        '
        Me.cboSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpReport.SetColumnSpan(Me.cboSelect, 2)
        Me.cboSelect.Location = New System.Drawing.Point(111, 113)
        Me.cboSelect.Name = "cboSelect"
        Me.cboSelect.Size = New System.Drawing.Size(210, 22)
        Me.cboSelect.TabIndex = 32
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(111, 3)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.RightToLeftLayout = True
        Me.dtpFrom.Size = New System.Drawing.Size(102, 21)
        Me.dtpFrom.TabIndex = 30
        '
        'lblDateFrom
        '
        Me.lblDateFrom.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDateFrom.AutoSize = True
        Me.lblDateFrom.Location = New System.Drawing.Point(3, 0)
        Me.lblDateFrom.Name = "lblDateFrom"
        Me.lblDateFrom.Size = New System.Drawing.Size(102, 27)
        Me.lblDateFrom.TabIndex = 28
        Me.lblDateFrom.Text = "Date from"
        Me.lblDateFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnPreview
        '
        Me.btnPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPreview.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPreview.Image = CType(resources.GetObject("btnPreview.Image"), System.Drawing.Image)
        Me.btnPreview.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPreview.Location = New System.Drawing.Point(327, 3)
        Me.btnPreview.Name = "btnPreview"
        Me.tlpReport.SetRowSpan(Me.btnPreview, 2)
        Me.btnPreview.Size = New System.Drawing.Size(104, 49)
        Me.btnPreview.TabIndex = 11
        Me.btnPreview.Text = "Preview"
        Me.btnPreview.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPreview.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(327, 58)
        Me.btnClose.Name = "btnClose"
        Me.tlpReport.SetRowSpan(Me.btnClose, 2)
        Me.btnClose.Size = New System.Drawing.Size(104, 49)
        Me.btnClose.TabIndex = 12
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblDateTo
        '
        Me.lblDateTo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDateTo.AutoSize = True
        Me.lblDateTo.Location = New System.Drawing.Point(3, 27)
        Me.lblDateTo.Name = "lblDateTo"
        Me.lblDateTo.Size = New System.Drawing.Size(102, 28)
        Me.lblDateTo.TabIndex = 29
        Me.lblDateTo.Text = "Date to"
        Me.lblDateTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(111, 30)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(102, 21)
        Me.dtpTo.TabIndex = 31
        '
        'radGroup
        '
        Me.radGroup.AutoSize = True
        Me.radGroup.Location = New System.Drawing.Point(111, 58)
        Me.radGroup.Name = "radGroup"
        Me.radGroup.Size = New System.Drawing.Size(60, 17)
        Me.radGroup.TabIndex = 35
        Me.radGroup.TabStop = True
        Me.radGroup.Text = "Group"
        Me.radGroup.UseVisualStyleBackColor = True
        '
        'radUser
        '
        Me.radUser.AutoSize = True
        Me.radUser.Location = New System.Drawing.Point(219, 58)
        Me.radUser.Name = "radUser"
        Me.radUser.Size = New System.Drawing.Size(51, 17)
        Me.radUser.TabIndex = 36
        Me.radUser.TabStop = True
        Me.radUser.Text = "User"
        Me.radUser.UseVisualStyleBackColor = True
        '
        'chkOutstandingOnly
        '
        Me.chkOutstandingOnly.AutoSize = True
        Me.chkOutstandingOnly.Checked = True
        Me.chkOutstandingOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tlpReport.SetColumnSpan(Me.chkOutstandingOnly, 2)
        Me.chkOutstandingOnly.Location = New System.Drawing.Point(111, 141)
        Me.chkOutstandingOnly.Name = "chkOutstandingOnly"
        Me.chkOutstandingOnly.Size = New System.Drawing.Size(155, 17)
        Me.chkOutstandingOnly.TabIndex = 37
        Me.chkOutstandingOnly.Text = "Show outstanding only"
        Me.chkOutstandingOnly.UseVisualStyleBackColor = True
        '
        'radSupplier
        '
        Me.radSupplier.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.radSupplier.AutoSize = True
        Me.radSupplier.Location = New System.Drawing.Point(111, 85)
        Me.radSupplier.Name = "radSupplier"
        Me.radSupplier.Size = New System.Drawing.Size(72, 17)
        Me.radSupplier.TabIndex = 38
        Me.radSupplier.TabStop = True
        Me.radSupplier.Text = "Supplier"
        Me.radSupplier.UseVisualStyleBackColor = True
        '
        'frmPrintCADetail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(434, 162)
        Me.Controls.Add(Me.tlpReport)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintCADetail"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Corrective Action Report"
        Me.tlpReport.ResumeLayout(False)
        Me.tlpReport.PerformLayout()
        CType(Me.cboSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpReport As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents cboSelect As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDateFrom As System.Windows.Forms.Label
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblDateTo As System.Windows.Forms.Label
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblFilter As System.Windows.Forms.Label
    Friend WithEvents radGroup As System.Windows.Forms.RadioButton
    Friend WithEvents radUser As System.Windows.Forms.RadioButton
    Friend WithEvents chkOutstandingOnly As System.Windows.Forms.CheckBox
    Friend WithEvents radSupplier As System.Windows.Forms.RadioButton
End Class

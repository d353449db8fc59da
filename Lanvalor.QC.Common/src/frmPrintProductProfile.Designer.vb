<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintProductProfile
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintProductProfile))
        Me.tlpReport = New System.Windows.Forms.TableLayoutPanel()
        Me.lblNumRejections = New System.Windows.Forms.Label()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.lblDateFrom = New System.Windows.Forms.Label()
        Me.lblDateTo = New System.Windows.Forms.Label()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.lblReportOn = New System.Windows.Forms.Label()
        Me.cboReportOn = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cboPeriodFrom = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cboPeriodTo = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblPeriodFrom = New System.Windows.Forms.Label()
        Me.lblPeriodTo = New System.Windows.Forms.Label()
        Me.chkUsePeriod = New System.Windows.Forms.CheckBox()
        Me.lblProduct = New System.Windows.Forms.Label()
        Me.numRejections = New System.Windows.Forms.NumericUpDown()
        Me.cboProduct = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblAssessmentTypes = New System.Windows.Forms.Label()
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.uxAssessmentTypes = New Lanvalor.QC.Common.ctlAssessmentTypeSelect()
        Me.uxReportFilter = New Lanvalor.QC.Common.ctlReportFilter()
        Me.tlpReport.SuspendLayout()
        CType(Me.cboReportOn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboPeriodFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboPeriodTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numRejections, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboProduct, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tlpReport
        '
        Me.tlpReport.AutoSize = True
        Me.tlpReport.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpReport.ColumnCount = 4
        Me.tlpReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpReport.Controls.Add(Me.lblNumRejections, 0, 7)
        Me.tlpReport.Controls.Add(Me.dtpFrom, 1, 3)
        Me.tlpReport.Controls.Add(Me.lblDateFrom, 0, 3)
        Me.tlpReport.Controls.Add(Me.lblDateTo, 0, 4)
        Me.tlpReport.Controls.Add(Me.dtpTo, 1, 4)
        Me.tlpReport.Controls.Add(Me.lblReportOn, 0, 5)
        Me.tlpReport.Controls.Add(Me.cboReportOn, 1, 5)
        Me.tlpReport.Controls.Add(Me.cboPeriodFrom, 1, 1)
        Me.tlpReport.Controls.Add(Me.cboPeriodTo, 1, 2)
        Me.tlpReport.Controls.Add(Me.lblPeriodFrom, 0, 1)
        Me.tlpReport.Controls.Add(Me.lblPeriodTo, 0, 2)
        Me.tlpReport.Controls.Add(Me.chkUsePeriod, 1, 0)
        Me.tlpReport.Controls.Add(Me.lblProduct, 0, 6)
        Me.tlpReport.Controls.Add(Me.numRejections, 1, 7)
        Me.tlpReport.Controls.Add(Me.cboProduct, 1, 6)
        Me.tlpReport.Controls.Add(Me.lblAssessmentTypes, 0, 8)
        Me.tlpReport.Controls.Add(Me.uxAssessmentTypes, 1, 8)
        Me.tlpReport.Controls.Add(Me.uxReportFilter, 0, 9)
        Me.tlpReport.Controls.Add(Me.btnPreview, 3, 2)
        Me.tlpReport.Controls.Add(Me.btnClose, 3, 4)
        Me.tlpReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpReport.Location = New System.Drawing.Point(0, 0)
        Me.tlpReport.Name = "tlpReport"
        Me.tlpReport.RowCount = 10
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.Size = New System.Drawing.Size(621, 343)
        Me.tlpReport.TabIndex = 2
        '
        'lblNumRejections
        '
        Me.lblNumRejections.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNumRejections.AutoSize = True
        Me.lblNumRejections.Location = New System.Drawing.Point(3, 190)
        Me.lblNumRejections.Name = "lblNumRejections"
        Me.lblNumRejections.Size = New System.Drawing.Size(104, 27)
        Me.lblNumRejections.TabIndex = 33
        Me.lblNumRejections.Text = "No of Rejections"
        Me.lblNumRejections.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(113, 82)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(113, 21)
        Me.dtpFrom.TabIndex = 30
        '
        'lblDateFrom
        '
        Me.lblDateFrom.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDateFrom.AutoSize = True
        Me.lblDateFrom.Location = New System.Drawing.Point(3, 79)
        Me.lblDateFrom.Name = "lblDateFrom"
        Me.lblDateFrom.Size = New System.Drawing.Size(104, 28)
        Me.lblDateFrom.TabIndex = 28
        Me.lblDateFrom.Text = "Date from"
        Me.lblDateFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDateTo
        '
        Me.lblDateTo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDateTo.AutoSize = True
        Me.lblDateTo.Location = New System.Drawing.Point(3, 107)
        Me.lblDateTo.Name = "lblDateTo"
        Me.lblDateTo.Size = New System.Drawing.Size(104, 27)
        Me.lblDateTo.TabIndex = 29
        Me.lblDateTo.Text = "Date to"
        Me.lblDateTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(113, 110)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(113, 21)
        Me.dtpTo.TabIndex = 31
        '
        'lblReportOn
        '
        Me.lblReportOn.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblReportOn.AutoSize = True
        Me.lblReportOn.Location = New System.Drawing.Point(3, 134)
        Me.lblReportOn.Name = "lblReportOn"
        Me.lblReportOn.Size = New System.Drawing.Size(104, 28)
        Me.lblReportOn.TabIndex = 36
        Me.lblReportOn.Text = "Report on"
        Me.lblReportOn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboReportOn
        '
        Me.cboReportOn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboReportOn.Location = New System.Drawing.Point(113, 137)
        Me.cboReportOn.Name = "cboReportOn"
        Me.cboReportOn.Size = New System.Drawing.Size(240, 22)
        Me.cboReportOn.TabIndex = 37
        '
        'cboPeriodFrom
        '
        Me.cboPeriodFrom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboPeriodFrom.Enabled = False
        Me.cboPeriodFrom.Location = New System.Drawing.Point(113, 26)
        Me.cboPeriodFrom.Name = "cboPeriodFrom"
        Me.cboPeriodFrom.Size = New System.Drawing.Size(240, 22)
        Me.cboPeriodFrom.TabIndex = 38
        Me.cboPeriodFrom.Visible = False
        '
        'cboPeriodTo
        '
        Me.cboPeriodTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboPeriodTo.Enabled = False
        Me.cboPeriodTo.Location = New System.Drawing.Point(113, 54)
        Me.cboPeriodTo.Name = "cboPeriodTo"
        Me.cboPeriodTo.Size = New System.Drawing.Size(240, 22)
        Me.cboPeriodTo.TabIndex = 39
        Me.cboPeriodTo.Visible = False
        '
        'lblPeriodFrom
        '
        Me.lblPeriodFrom.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPeriodFrom.AutoSize = True
        Me.lblPeriodFrom.Location = New System.Drawing.Point(3, 23)
        Me.lblPeriodFrom.Name = "lblPeriodFrom"
        Me.lblPeriodFrom.Size = New System.Drawing.Size(104, 28)
        Me.lblPeriodFrom.TabIndex = 40
        Me.lblPeriodFrom.Text = "Period from"
        Me.lblPeriodFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPeriodFrom.Visible = False
        '
        'lblPeriodTo
        '
        Me.lblPeriodTo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPeriodTo.AutoSize = True
        Me.lblPeriodTo.Location = New System.Drawing.Point(3, 51)
        Me.lblPeriodTo.Name = "lblPeriodTo"
        Me.lblPeriodTo.Size = New System.Drawing.Size(104, 28)
        Me.lblPeriodTo.TabIndex = 41
        Me.lblPeriodTo.Text = "Period to"
        Me.lblPeriodTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPeriodTo.Visible = False
        '
        'chkUsePeriod
        '
        Me.chkUsePeriod.AutoSize = True
        Me.chkUsePeriod.Location = New System.Drawing.Point(113, 3)
        Me.chkUsePeriod.Name = "chkUsePeriod"
        Me.chkUsePeriod.Size = New System.Drawing.Size(129, 17)
        Me.chkUsePeriod.TabIndex = 42
        Me.chkUsePeriod.Text = "Use Report Period"
        Me.chkUsePeriod.UseVisualStyleBackColor = True
        Me.chkUsePeriod.Visible = False
        '
        'lblProduct
        '
        Me.lblProduct.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProduct.AutoSize = True
        Me.lblProduct.Location = New System.Drawing.Point(3, 162)
        Me.lblProduct.Name = "lblProduct"
        Me.lblProduct.Size = New System.Drawing.Size(104, 28)
        Me.lblProduct.TabIndex = 46
        Me.lblProduct.Text = "Product"
        Me.lblProduct.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'numRejections
        '
        Me.numRejections.Location = New System.Drawing.Point(113, 193)
        Me.numRejections.Name = "numRejections"
        Me.numRejections.Size = New System.Drawing.Size(59, 21)
        Me.numRejections.TabIndex = 52
        Me.numRejections.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'cboProduct
        '
        Me.cboProduct.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboProduct.Location = New System.Drawing.Point(113, 165)
        Me.cboProduct.Name = "cboProduct"
        Me.cboProduct.Size = New System.Drawing.Size(240, 22)
        Me.cboProduct.TabIndex = 53
        '
        'lblAssessmentTypes
        '
        Me.lblAssessmentTypes.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblAssessmentTypes.AutoSize = True
        Me.lblAssessmentTypes.Location = New System.Drawing.Point(3, 260)
        Me.lblAssessmentTypes.Name = "lblAssessmentTypes"
        Me.lblAssessmentTypes.Size = New System.Drawing.Size(104, 13)
        Me.lblAssessmentTypes.TabIndex = 55
        Me.lblAssessmentTypes.Text = "Assessment type"
        '
        'btnPreview
        '
        Me.btnPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPreview.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPreview.Image = CType(resources.GetObject("btnPreview.Image"), System.Drawing.Image)
        Me.btnPreview.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPreview.Location = New System.Drawing.Point(489, 54)
        Me.btnPreview.Name = "btnPreview"
        Me.tlpReport.SetRowSpan(Me.btnPreview, 2)
        Me.btnPreview.Size = New System.Drawing.Size(131, 50)
        Me.btnPreview.TabIndex = 11
        Me.btnPreview.Text = "Preview"
        Me.btnPreview.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPreview.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(489, 110)
        Me.btnClose.Name = "btnClose"
        Me.tlpReport.SetRowSpan(Me.btnClose, 2)
        Me.btnClose.Size = New System.Drawing.Size(131, 49)
        Me.btnClose.TabIndex = 12
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'uxAssessmentTypes
        '
        Me.uxAssessmentTypes.AllowedAssessmentTypesCommand = Nothing
        Me.uxAssessmentTypes.AssessmentTypeID = 0
        Me.uxAssessmentTypes.AssessmentTypeIDs = CType(resources.GetObject("uxAssessmentTypes.AssessmentTypeIDs"), System.Collections.Generic.List(Of Integer))
        Me.uxAssessmentTypes.BackColor = System.Drawing.SystemColors.ControlDark
        Me.uxAssessmentTypes.IsMultipleSelect = True
        Me.uxAssessmentTypes.IsUsingReportingAssessmentCommand = False
        Me.uxAssessmentTypes.Location = New System.Drawing.Point(113, 220)
        Me.uxAssessmentTypes.Name = "uxAssessmentTypes"
        Me.uxAssessmentTypes.Size = New System.Drawing.Size(240, 94)
        Me.uxAssessmentTypes.TabIndex = 56
        '
        'uxReportFilter
        '
        Me.uxReportFilter.CenterColumnWidth = 350.0!
        Me.uxReportFilter.CheckBoxStyle = Infragistics.Win.CheckStyle.CheckBox
        Me.tlpReport.SetColumnSpan(Me.uxReportFilter, 4)
        Me.uxReportFilter.IsAssigned = False
        Me.uxReportFilter.IsExpanded = True
        Me.uxReportFilter.IsUserExpandable = True
        Me.uxReportFilter.LeftColumnAlign = System.Windows.Forms.AnchorStyles.Left
        Me.uxReportFilter.LeftColumnWidth = 140.0!
        Me.uxReportFilter.Location = New System.Drawing.Point(3, 320)
        Me.uxReportFilter.Name = "uxReportFilter"
        Me.uxReportFilter.NumberOfTiers = 2
        Me.uxReportFilter.ReportFilterType = Lanvalor.QC.Common.ReportFilterType.Response
        Me.uxReportFilter.Size = New System.Drawing.Size(617, 185)
        Me.uxReportFilter.TabIndex = 57
        '
        'frmPrintProductProfile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(621, 343)
        Me.Controls.Add(Me.tlpReport)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintProductProfile"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Product Profile Report"
        Me.tlpReport.ResumeLayout(False)
        Me.tlpReport.PerformLayout()
        CType(Me.cboReportOn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboPeriodFrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboPeriodTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numRejections, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboProduct, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tlpReport As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblNumRejections As System.Windows.Forms.Label
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDateFrom As System.Windows.Forms.Label
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblDateTo As System.Windows.Forms.Label
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblReportOn As System.Windows.Forms.Label
    Friend WithEvents cboReportOn As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cboPeriodFrom As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cboPeriodTo As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblPeriodFrom As System.Windows.Forms.Label
    Friend WithEvents lblPeriodTo As System.Windows.Forms.Label
    Friend WithEvents chkUsePeriod As System.Windows.Forms.CheckBox
    Friend WithEvents lblProduct As System.Windows.Forms.Label
    Friend WithEvents numRejections As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboProduct As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblAssessmentTypes As System.Windows.Forms.Label
    Friend WithEvents uxAssessmentTypes As Lanvalor.QC.Common.ctlAssessmentTypeSelect
    Friend WithEvents uxReportFilter As Lanvalor.QC.Common.ctlReportFilter
End Class

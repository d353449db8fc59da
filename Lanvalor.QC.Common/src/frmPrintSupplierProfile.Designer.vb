<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintSupplierProfile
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintSupplierProfile))
        Me.tlpReport = New System.Windows.Forms.TableLayoutPanel()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.lblDateFrom = New System.Windows.Forms.Label()
        Me.cboSupplier = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblSupplier = New System.Windows.Forms.Label()
        Me.lblDateTo = New System.Windows.Forms.Label()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.lblAssessmentType = New System.Windows.Forms.Label()
        Me.numRejections = New System.Windows.Forms.NumericUpDown()
        Me.lblNumRejections = New System.Windows.Forms.Label()
        Me.uxAssessmentTypes = New Lanvalor.QC.Common.ctlAssessmentTypeSelect()
        Me.uxReportFilter = New Lanvalor.QC.Common.ctlReportFilter()
        Me.tlpReport.SuspendLayout()
        CType(Me.cboSupplier, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numRejections, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tlpReport
        '
        Me.tlpReport.AutoSize = True
        Me.tlpReport.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpReport.ColumnCount = 3
        Me.tlpReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpReport.Controls.Add(Me.lblNumRejections, 0, 4)
        Me.tlpReport.Controls.Add(Me.dtpFrom, 1, 0)
        Me.tlpReport.Controls.Add(Me.lblDateFrom, 0, 0)
        Me.tlpReport.Controls.Add(Me.cboSupplier, 1, 2)
        Me.tlpReport.Controls.Add(Me.btnPreview, 2, 0)
        Me.tlpReport.Controls.Add(Me.btnClose, 2, 2)
        Me.tlpReport.Controls.Add(Me.lblSupplier, 0, 2)
        Me.tlpReport.Controls.Add(Me.lblDateTo, 0, 1)
        Me.tlpReport.Controls.Add(Me.dtpTo, 1, 1)
        Me.tlpReport.Controls.Add(Me.numRejections, 1, 4)
        Me.tlpReport.Controls.Add(Me.lblAssessmentType, 0, 3)
        Me.tlpReport.Controls.Add(Me.uxAssessmentTypes, 1, 3)
        Me.tlpReport.Controls.Add(Me.uxReportFilter, 0, 5)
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
        Me.tlpReport.Size = New System.Drawing.Size(611, 237)
        Me.tlpReport.TabIndex = 1
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(119, 3)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(113, 21)
        Me.dtpFrom.TabIndex = 1
        '
        'lblDateFrom
        '
        Me.lblDateFrom.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDateFrom.AutoSize = True
        Me.lblDateFrom.Location = New System.Drawing.Point(3, 0)
        Me.lblDateFrom.Name = "lblDateFrom"
        Me.lblDateFrom.Size = New System.Drawing.Size(110, 27)
        Me.lblDateFrom.TabIndex = 0
        Me.lblDateFrom.Text = "Date from"
        Me.lblDateFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboSupplier
        '
        Me.cboSupplier.Location = New System.Drawing.Point(119, 58)
        Me.cboSupplier.Name = "cboSupplier"
        Me.cboSupplier.Size = New System.Drawing.Size(249, 22)
        Me.cboSupplier.TabIndex = 5
        '
        'btnPreview
        '
        Me.btnPreview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPreview.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPreview.Image = CType(resources.GetObject("btnPreview.Image"), System.Drawing.Image)
        Me.btnPreview.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPreview.Location = New System.Drawing.Point(473, 3)
        Me.btnPreview.Name = "btnPreview"
        Me.tlpReport.SetRowSpan(Me.btnPreview, 2)
        Me.btnPreview.Size = New System.Drawing.Size(138, 49)
        Me.btnPreview.TabIndex = 19
        Me.btnPreview.Text = "Preview"
        Me.btnPreview.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPreview.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(473, 58)
        Me.btnClose.Name = "btnClose"
        Me.tlpReport.SetRowSpan(Me.btnClose, 2)
        Me.btnClose.Size = New System.Drawing.Size(138, 49)
        Me.btnClose.TabIndex = 18
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblSupplier
        '
        Me.lblSupplier.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSupplier.AutoSize = True
        Me.lblSupplier.Location = New System.Drawing.Point(3, 55)
        Me.lblSupplier.Name = "lblSupplier"
        Me.lblSupplier.Size = New System.Drawing.Size(110, 28)
        Me.lblSupplier.TabIndex = 4
        Me.lblSupplier.Text = "Supplier"
        Me.lblSupplier.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDateTo
        '
        Me.lblDateTo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDateTo.AutoSize = True
        Me.lblDateTo.Location = New System.Drawing.Point(3, 27)
        Me.lblDateTo.Name = "lblDateTo"
        Me.lblDateTo.Size = New System.Drawing.Size(110, 28)
        Me.lblDateTo.TabIndex = 2
        Me.lblDateTo.Text = "Date to"
        Me.lblDateTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(119, 30)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(113, 21)
        Me.dtpTo.TabIndex = 3
        '
        'lblAssessmentType
        '
        Me.lblAssessmentType.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblAssessmentType.AutoSize = True
        Me.lblAssessmentType.Location = New System.Drawing.Point(3, 126)
        Me.lblAssessmentType.Name = "lblAssessmentType"
        Me.lblAssessmentType.Size = New System.Drawing.Size(110, 13)
        Me.lblAssessmentType.TabIndex = 12
        Me.lblAssessmentType.Text = "Assessment types"
        Me.lblAssessmentType.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'numRejections
        '
        Me.numRejections.Location = New System.Drawing.Point(119, 186)
        Me.numRejections.Name = "numRejections"
        Me.numRejections.Size = New System.Drawing.Size(59, 21)
        Me.numRejections.TabIndex = 15
        Me.numRejections.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'lblNumRejections
        '
        Me.lblNumRejections.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblNumRejections.AutoSize = True
        Me.lblNumRejections.Location = New System.Drawing.Point(9, 190)
        Me.lblNumRejections.Name = "lblNumRejections"
        Me.lblNumRejections.Size = New System.Drawing.Size(104, 13)
        Me.lblNumRejections.TabIndex = 14
        Me.lblNumRejections.Text = "No. of Rejections"
        Me.lblNumRejections.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'uxAssessmentTypes
        '
        Me.uxAssessmentTypes.AllowedAssessmentTypesCommand = Nothing
        Me.uxAssessmentTypes.AssessmentTypeID = 0
        Me.uxAssessmentTypes.AssessmentTypeIDs = CType(resources.GetObject("uxAssessmentTypes.AssessmentTypeIDs"), System.Collections.Generic.List(Of Integer))
        Me.uxAssessmentTypes.BackColor = System.Drawing.SystemColors.ControlDark
        Me.uxAssessmentTypes.IsMultipleSelect = True
        Me.uxAssessmentTypes.IsUsingReportingAssessmentCommand = False
        Me.uxAssessmentTypes.Location = New System.Drawing.Point(119, 86)
        Me.uxAssessmentTypes.Name = "uxAssessmentTypes"
        Me.uxAssessmentTypes.Size = New System.Drawing.Size(249, 94)
        Me.uxAssessmentTypes.TabIndex = 20
        '
        'uxReportFilter
        '
        Me.uxReportFilter.CenterColumnWidth = 350.0!
        Me.uxReportFilter.CheckBoxStyle = Infragistics.Win.CheckStyle.CheckBox
        Me.tlpReport.SetColumnSpan(Me.uxReportFilter, 3)
        Me.uxReportFilter.IsAssigned = False
        Me.uxReportFilter.IsExpanded = True
        Me.uxReportFilter.IsUserExpandable = True
        Me.uxReportFilter.LeftColumnAlign = System.Windows.Forms.AnchorStyles.Left
        Me.uxReportFilter.LeftColumnWidth = 140.0!
        Me.uxReportFilter.Location = New System.Drawing.Point(3, 213)
        Me.uxReportFilter.Name = "uxReportFilter"
        Me.uxReportFilter.NumberOfTiers = 2
        Me.uxReportFilter.ReportFilterContent = Nothing
        Me.uxReportFilter.ReportFilterType = Lanvalor.QC.Common.ReportFilterType.Response
        Me.uxReportFilter.Size = New System.Drawing.Size(608, 225)
        Me.uxReportFilter.TabIndex = 21
        '
        'frmPrintSupplierProfile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(611, 237)
        Me.Controls.Add(Me.tlpReport)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintSupplierProfile"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Supplier Profile Report"
        Me.tlpReport.ResumeLayout(False)
        Me.tlpReport.PerformLayout()
        CType(Me.cboSupplier, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numRejections, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tlpReport As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDateFrom As System.Windows.Forms.Label
    Friend WithEvents cboSupplier As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblSupplier As System.Windows.Forms.Label
    Friend WithEvents lblDateTo As System.Windows.Forms.Label
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblAssessmentType As System.Windows.Forms.Label
    Friend WithEvents lblNumRejections As System.Windows.Forms.Label
    Friend WithEvents numRejections As System.Windows.Forms.NumericUpDown
    Friend WithEvents uxAssessmentTypes As Lanvalor.QC.Common.ctlAssessmentTypeSelect
    Friend WithEvents uxReportFilter As Lanvalor.QC.Common.ctlReportFilter
End Class

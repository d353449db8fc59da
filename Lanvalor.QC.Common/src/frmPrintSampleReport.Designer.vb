<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintSampleReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintSampleReport))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblDateFrom = New System.Windows.Forms.Label()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.clbQuestions = New System.Windows.Forms.CheckedListBox()
        Me.btnRemoveAll = New System.Windows.Forms.Button()
        Me.lblQuestions = New System.Windows.Forms.Label()
        Me.lblAssessment = New System.Windows.Forms.Label()
        Me.cboAssessment = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblType = New System.Windows.Forms.Label()
        Me.cboType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblDateTo = New System.Windows.Forms.Label()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.uxReportFilter = New Lanvalor.QC.Common.ctlReportFilter()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.cboAssessment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.cboAssessment, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblAssessment, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.cboType, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblType, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblQuestions, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.dtpTo, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblDateTo, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblDateFrom, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.dtpFrom, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnPreview, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSelectAll, 2, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.btnRemoveAll, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.btnClose, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.uxReportFilter, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.clbQuestions, 1, 4)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(1, 2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 7
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(605, 325)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'lblDateFrom
        '
        Me.lblDateFrom.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDateFrom.AutoSize = True
        Me.lblDateFrom.Location = New System.Drawing.Point(3, 0)
        Me.lblDateFrom.Name = "lblDateFrom"
        Me.lblDateFrom.Size = New System.Drawing.Size(104, 27)
        Me.lblDateFrom.TabIndex = 24
        Me.lblDateFrom.Text = "Date from"
        Me.lblDateFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(113, 3)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(166, 21)
        Me.dtpFrom.TabIndex = 25
        '
        'btnPreview
        '
        Me.btnPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPreview.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPreview.Image = CType(resources.GetObject("btnPreview.Image"), System.Drawing.Image)
        Me.btnPreview.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPreview.Location = New System.Drawing.Point(490, 10)
        Me.btnPreview.Name = "btnPreview"
        Me.TableLayoutPanel1.SetRowSpan(Me.btnPreview, 2)
        Me.btnPreview.Size = New System.Drawing.Size(112, 41)
        Me.btnPreview.TabIndex = 29
        Me.btnPreview.Text = "Preview"
        Me.btnPreview.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPreview.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.ForeColor = System.Drawing.Color.Green
        Me.btnSelectAll.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSelectAll.Location = New System.Drawing.Point(358, 267)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(102, 28)
        Me.btnSelectAll.TabIndex = 42
        Me.btnSelectAll.Text = "Select all"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'clbQuestions
        '
        Me.clbQuestions.FormattingEnabled = True
        Me.clbQuestions.Location = New System.Drawing.Point(113, 113)
        Me.clbQuestions.Name = "clbQuestions"
        Me.clbQuestions.Size = New System.Drawing.Size(239, 148)
        Me.clbQuestions.TabIndex = 40
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveAll.ForeColor = System.Drawing.Color.Maroon
        Me.btnRemoveAll.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnRemoveAll.Location = New System.Drawing.Point(358, 233)
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.Size = New System.Drawing.Size(102, 28)
        Me.btnRemoveAll.TabIndex = 41
        Me.btnRemoveAll.Text = "Remove all"
        Me.btnRemoveAll.UseVisualStyleBackColor = True
        '
        'lblQuestions
        '
        Me.lblQuestions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblQuestions.AutoSize = True
        Me.lblQuestions.Location = New System.Drawing.Point(3, 110)
        Me.lblQuestions.Name = "lblQuestions"
        Me.lblQuestions.Size = New System.Drawing.Size(104, 154)
        Me.lblQuestions.TabIndex = 39
        Me.lblQuestions.Text = "Questions"
        Me.lblQuestions.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAssessment
        '
        Me.lblAssessment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAssessment.AutoSize = True
        Me.lblAssessment.Location = New System.Drawing.Point(3, 82)
        Me.lblAssessment.Name = "lblAssessment"
        Me.lblAssessment.Size = New System.Drawing.Size(104, 28)
        Me.lblAssessment.TabIndex = 31
        Me.lblAssessment.Text = "Assessment"
        Me.lblAssessment.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboAssessment
        '
        Me.cboAssessment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAssessment.Location = New System.Drawing.Point(113, 85)
        Me.cboAssessment.Name = "cboAssessment"
        Me.cboAssessment.Size = New System.Drawing.Size(239, 22)
        Me.cboAssessment.TabIndex = 32
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(490, 57)
        Me.btnClose.Name = "btnClose"
        Me.TableLayoutPanel1.SetRowSpan(Me.btnClose, 2)
        Me.btnClose.Size = New System.Drawing.Size(112, 41)
        Me.btnClose.TabIndex = 28
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblType
        '
        Me.lblType.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(3, 54)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(104, 28)
        Me.lblType.TabIndex = 30
        Me.lblType.Text = "Assessment type"
        Me.lblType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboType
        '
        Me.cboType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboType.Location = New System.Drawing.Point(113, 57)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(239, 22)
        Me.cboType.TabIndex = 33
        '
        'lblDateTo
        '
        Me.lblDateTo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDateTo.AutoSize = True
        Me.lblDateTo.Location = New System.Drawing.Point(3, 27)
        Me.lblDateTo.Name = "lblDateTo"
        Me.lblDateTo.Size = New System.Drawing.Size(104, 27)
        Me.lblDateTo.TabIndex = 26
        Me.lblDateTo.Text = "Date to"
        Me.lblDateTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(113, 30)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(166, 21)
        Me.dtpTo.TabIndex = 27
        '
        'uxReportFilter
        '
        Me.uxReportFilter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uxReportFilter.CenterColumnWidth = 350.0!
        Me.uxReportFilter.CheckBoxStyle = Infragistics.Win.CheckStyle.CheckBox
        Me.TableLayoutPanel1.SetColumnSpan(Me.uxReportFilter, 3)
        Me.uxReportFilter.IsAssigned = False
        Me.uxReportFilter.IsExpanded = True
        Me.uxReportFilter.IsUserExpandable = True
        Me.uxReportFilter.LeftColumnAlign = System.Windows.Forms.AnchorStyles.Left
        Me.uxReportFilter.LeftColumnWidth = 140.0!
        Me.uxReportFilter.Location = New System.Drawing.Point(3, 301)
        Me.uxReportFilter.Name = "uxReportFilter"
        Me.uxReportFilter.NumberOfTiers = 2
        Me.uxReportFilter.ReportFilterContent = Nothing
        Me.uxReportFilter.ReportFilterType = Lanvalor.QC.Common.ReportFilterType.Response
        Me.uxReportFilter.Size = New System.Drawing.Size(599, 21)
        Me.uxReportFilter.TabIndex = 43
        '
        'frmPrintSampleReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(607, 326)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintSampleReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sample Report"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.cboAssessment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblDateFrom As System.Windows.Forms.Label
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents cboAssessment As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblAssessment As System.Windows.Forms.Label
    Friend WithEvents cboType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents lblQuestions As System.Windows.Forms.Label
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDateTo As System.Windows.Forms.Label
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnRemoveAll As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents uxReportFilter As Lanvalor.QC.Common.ctlReportFilter
    Friend WithEvents clbQuestions As System.Windows.Forms.CheckedListBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintHotsheet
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintHotsheet))
        Me.tlpReport = New System.Windows.Forms.TableLayoutPanel()
        Me.dtpHotsheet = New System.Windows.Forms.DateTimePicker()
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.uxReportFilter = New Lanvalor.QC.Common.ctlReportFilter()
        Me.tlpReport.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpReport
        '
        Me.tlpReport.AutoSize = True
        Me.tlpReport.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpReport.ColumnCount = 3
        Me.tlpReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpReport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpReport.Controls.Add(Me.dtpHotsheet, 1, 1)
        Me.tlpReport.Controls.Add(Me.btnPreview, 2, 0)
        Me.tlpReport.Controls.Add(Me.btnClose, 2, 2)
        Me.tlpReport.Controls.Add(Me.lblDate, 0, 1)
        Me.tlpReport.Controls.Add(Me.uxReportFilter, 0, 4)
        Me.tlpReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpReport.Location = New System.Drawing.Point(0, 0)
        Me.tlpReport.Name = "tlpReport"
        Me.tlpReport.RowCount = 5
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpReport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpReport.Size = New System.Drawing.Size(375, 138)
        Me.tlpReport.TabIndex = 1
        '
        'dtpHotsheet
        '
        Me.dtpHotsheet.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpHotsheet.Location = New System.Drawing.Point(96, 31)
        Me.dtpHotsheet.Name = "dtpHotsheet"
        Me.dtpHotsheet.Size = New System.Drawing.Size(171, 21)
        Me.dtpHotsheet.TabIndex = 30
        '
        'btnPreview
        '
        Me.btnPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPreview.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPreview.Image = CType(resources.GetObject("btnPreview.Image"), System.Drawing.Image)
        Me.btnPreview.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPreview.Location = New System.Drawing.Point(283, 3)
        Me.btnPreview.Name = "btnPreview"
        Me.tlpReport.SetRowSpan(Me.btnPreview, 2)
        Me.btnPreview.Size = New System.Drawing.Size(89, 49)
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
        Me.btnClose.Location = New System.Drawing.Point(283, 58)
        Me.btnClose.Name = "btnClose"
        Me.tlpReport.SetRowSpan(Me.btnClose, 2)
        Me.btnClose.Size = New System.Drawing.Size(89, 49)
        Me.btnClose.TabIndex = 12
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblDate
        '
        Me.lblDate.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDate.AutoSize = True
        Me.lblDate.Location = New System.Drawing.Point(3, 28)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(87, 27)
        Me.lblDate.TabIndex = 13
        Me.lblDate.Text = "Hotsheet date"
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'uxReportFilter
        '
        Me.uxReportFilter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uxReportFilter.CenterColumnWidth = 300.0!
        Me.uxReportFilter.CheckBoxStyle = Infragistics.Win.CheckStyle.Standard
        Me.tlpReport.SetColumnSpan(Me.uxReportFilter, 3)
        Me.uxReportFilter.IsAssigned = False
        Me.uxReportFilter.IsExpanded = True
        Me.uxReportFilter.IsUserExpandable = True
        Me.uxReportFilter.LeftColumnAlign = System.Windows.Forms.AnchorStyles.Left
        Me.uxReportFilter.LeftColumnWidth = 120.0!
        Me.uxReportFilter.Location = New System.Drawing.Point(3, 113)
        Me.uxReportFilter.Name = "uxReportFilter"
        Me.uxReportFilter.NumberOfTiers = 2
        Me.uxReportFilter.ReportFilterContent = Nothing
        Me.uxReportFilter.ReportFilterSpec = Nothing
        Me.uxReportFilter.ReportFilterType = Lanvalor.QC.Common.ReportFilterType.Response
        Me.uxReportFilter.Size = New System.Drawing.Size(369, 185)
        Me.uxReportFilter.TabIndex = 50
        '
        'frmPrintHotsheet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(375, 138)
        Me.Controls.Add(Me.tlpReport)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintHotsheet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Hotsheet Report"
        Me.tlpReport.ResumeLayout(False)
        Me.tlpReport.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tlpReport As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents dtpHotsheet As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents uxReportFilter As Lanvalor.QC.Common.ctlReportFilter
End Class

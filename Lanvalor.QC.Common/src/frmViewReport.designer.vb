<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewReport))
        Me.toolStripReports = New System.Windows.Forms.ToolStrip
        Me.btnReportFirst = New System.Windows.Forms.ToolStripButton
        Me.btnReportPrevious = New System.Windows.Forms.ToolStripButton
        Me.lblPage = New System.Windows.Forms.ToolStripLabel
        Me.txtPage = New System.Windows.Forms.ToolStripTextBox
        Me.lblPageCount = New System.Windows.Forms.ToolStripLabel
        Me.btnReportNext = New System.Windows.Forms.ToolStripButton
        Me.btnReportLast = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.btnReportSetup = New System.Windows.Forms.ToolStripButton
        Me.btnReportPrint = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.btnReportExport = New System.Windows.Forms.ToolStripButton
        Me.btnReportEmail = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.btnReportZoom = New System.Windows.Forms.ToolStripSplitButton
        Me.Zoom_400 = New System.Windows.Forms.ToolStripMenuItem
        Me.Zoom_300 = New System.Windows.Forms.ToolStripMenuItem
        Me.Zoom_200 = New System.Windows.Forms.ToolStripMenuItem
        Me.Zoom_150 = New System.Windows.Forms.ToolStripMenuItem
        Me.Zoom_100 = New System.Windows.Forms.ToolStripMenuItem
        Me.Zoom_75 = New System.Windows.Forms.ToolStripMenuItem
        Me.Zoom_50 = New System.Windows.Forms.ToolStripMenuItem
        Me.Zoom_FullPage = New System.Windows.Forms.ToolStripMenuItem
        Me.Zoom_TwoPages = New System.Windows.Forms.ToolStripMenuItem
        Me.Zoom_Thumbnails = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.btnReportClose = New System.Windows.Forms.ToolStripButton
        Me.PrintPreview = New System.Windows.Forms.PrintPreviewControl
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.PrintReport = New System.Windows.Forms.PrintDialog
        Me.PageSetupDialog = New System.Windows.Forms.PageSetupDialog
        Me.toolStripReports.SuspendLayout()
        Me.SuspendLayout()
        '
        'toolStripReports
        '
        Me.toolStripReports.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnReportFirst, Me.btnReportPrevious, Me.lblPage, Me.txtPage, Me.lblPageCount, Me.btnReportNext, Me.btnReportLast, Me.ToolStripSeparator1, Me.btnReportSetup, Me.btnReportPrint, Me.ToolStripSeparator3, Me.btnReportExport, Me.btnReportEmail, Me.ToolStripSeparator4, Me.btnReportZoom, Me.ToolStripSeparator2, Me.btnReportClose})
        Me.toolStripReports.Location = New System.Drawing.Point(0, 0)
        Me.toolStripReports.Name = "toolStripReports"
        Me.toolStripReports.Size = New System.Drawing.Size(687, 25)
        Me.toolStripReports.TabIndex = 1
        Me.toolStripReports.Text = "ToolStrip1"
        '
        'btnReportFirst
        '
        Me.btnReportFirst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnReportFirst.Image = CType(resources.GetObject("btnReportFirst.Image"), System.Drawing.Image)
        Me.btnReportFirst.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnReportFirst.Name = "btnReportFirst"
        Me.btnReportFirst.Size = New System.Drawing.Size(23, 22)
        Me.btnReportFirst.Text = "First"
        '
        'btnReportPrevious
        '
        Me.btnReportPrevious.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnReportPrevious.Image = CType(resources.GetObject("btnReportPrevious.Image"), System.Drawing.Image)
        Me.btnReportPrevious.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnReportPrevious.Name = "btnReportPrevious"
        Me.btnReportPrevious.Size = New System.Drawing.Size(23, 22)
        Me.btnReportPrevious.Text = "Previous"
        '
        'lblPage
        '
        Me.lblPage.Name = "lblPage"
        Me.lblPage.Size = New System.Drawing.Size(60, 22)
        Me.lblPage.Text = "Go to page"
        '
        'txtPage
        '
        Me.txtPage.Name = "txtPage"
        Me.txtPage.Size = New System.Drawing.Size(50, 25)
        Me.txtPage.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblPageCount
        '
        Me.lblPageCount.Name = "lblPageCount"
        Me.lblPageCount.Size = New System.Drawing.Size(26, 22)
        Me.lblPageCount.Text = "of 1"
        '
        'btnReportNext
        '
        Me.btnReportNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnReportNext.Image = CType(resources.GetObject("btnReportNext.Image"), System.Drawing.Image)
        Me.btnReportNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnReportNext.Name = "btnReportNext"
        Me.btnReportNext.Size = New System.Drawing.Size(23, 22)
        Me.btnReportNext.Text = "Next"
        '
        'btnReportLast
        '
        Me.btnReportLast.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnReportLast.Image = CType(resources.GetObject("btnReportLast.Image"), System.Drawing.Image)
        Me.btnReportLast.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnReportLast.Name = "btnReportLast"
        Me.btnReportLast.Size = New System.Drawing.Size(23, 22)
        Me.btnReportLast.Text = "Last"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btnReportSetup
        '
        Me.btnReportSetup.Image = CType(resources.GetObject("btnReportSetup.Image"), System.Drawing.Image)
        Me.btnReportSetup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnReportSetup.Name = "btnReportSetup"
        Me.btnReportSetup.Size = New System.Drawing.Size(80, 22)
        Me.btnReportSetup.Text = "Print Setup"
        '
        'btnReportPrint
        '
        Me.btnReportPrint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnReportPrint.Image = CType(resources.GetObject("btnReportPrint.Image"), System.Drawing.Image)
        Me.btnReportPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnReportPrint.Name = "btnReportPrint"
        Me.btnReportPrint.Size = New System.Drawing.Size(54, 22)
        Me.btnReportPrint.Text = "Print"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'btnReportExport
        '
        Me.btnReportExport.Image = CType(resources.GetObject("btnReportExport.Image"), System.Drawing.Image)
        Me.btnReportExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnReportExport.Name = "btnReportExport"
        Me.btnReportExport.Size = New System.Drawing.Size(59, 22)
        Me.btnReportExport.Text = "Export"
        '
        'btnReportEmail
        '
        Me.btnReportEmail.Image = CType(resources.GetObject("btnReportEmail.Image"), System.Drawing.Image)
        Me.btnReportEmail.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnReportEmail.Name = "btnReportEmail"
        Me.btnReportEmail.Size = New System.Drawing.Size(55, 22)
        Me.btnReportEmail.Text = "E-mail"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'btnReportZoom
        '
        Me.btnReportZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Zoom_400, Me.Zoom_300, Me.Zoom_200, Me.Zoom_150, Me.Zoom_100, Me.Zoom_75, Me.Zoom_50, Me.Zoom_FullPage, Me.Zoom_TwoPages, Me.Zoom_Thumbnails})
        Me.btnReportZoom.Image = CType(resources.GetObject("btnReportZoom.Image"), System.Drawing.Image)
        Me.btnReportZoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnReportZoom.Name = "btnReportZoom"
        Me.btnReportZoom.Size = New System.Drawing.Size(65, 22)
        Me.btnReportZoom.Text = "Zoom"
        '
        'Zoom_400
        '
        Me.Zoom_400.Name = "Zoom_400"
        Me.Zoom_400.Size = New System.Drawing.Size(138, 22)
        Me.Zoom_400.Tag = "400"
        Me.Zoom_400.Text = "400%"
        '
        'Zoom_300
        '
        Me.Zoom_300.Name = "Zoom_300"
        Me.Zoom_300.Size = New System.Drawing.Size(138, 22)
        Me.Zoom_300.Tag = "300"
        Me.Zoom_300.Text = "300%"
        '
        'Zoom_200
        '
        Me.Zoom_200.Name = "Zoom_200"
        Me.Zoom_200.Size = New System.Drawing.Size(138, 22)
        Me.Zoom_200.Tag = "200"
        Me.Zoom_200.Text = "200%"
        '
        'Zoom_150
        '
        Me.Zoom_150.Name = "Zoom_150"
        Me.Zoom_150.Size = New System.Drawing.Size(138, 22)
        Me.Zoom_150.Tag = "150"
        Me.Zoom_150.Text = "150%"
        '
        'Zoom_100
        '
        Me.Zoom_100.Name = "Zoom_100"
        Me.Zoom_100.Size = New System.Drawing.Size(138, 22)
        Me.Zoom_100.Tag = "100"
        Me.Zoom_100.Text = "100%"
        '
        'Zoom_75
        '
        Me.Zoom_75.Name = "Zoom_75"
        Me.Zoom_75.Size = New System.Drawing.Size(138, 22)
        Me.Zoom_75.Tag = "75"
        Me.Zoom_75.Text = "75%"
        '
        'Zoom_50
        '
        Me.Zoom_50.Name = "Zoom_50"
        Me.Zoom_50.Size = New System.Drawing.Size(138, 22)
        Me.Zoom_50.Tag = "50"
        Me.Zoom_50.Text = "50%"
        '
        'Zoom_FullPage
        '
        Me.Zoom_FullPage.Name = "Zoom_FullPage"
        Me.Zoom_FullPage.Size = New System.Drawing.Size(138, 22)
        Me.Zoom_FullPage.Tag = "1"
        Me.Zoom_FullPage.Text = "Full page"
        '
        'Zoom_TwoPages
        '
        Me.Zoom_TwoPages.Name = "Zoom_TwoPages"
        Me.Zoom_TwoPages.Size = New System.Drawing.Size(138, 22)
        Me.Zoom_TwoPages.Tag = "2"
        Me.Zoom_TwoPages.Text = "Two pages"
        '
        'Zoom_Thumbnails
        '
        Me.Zoom_Thumbnails.Name = "Zoom_Thumbnails"
        Me.Zoom_Thumbnails.Size = New System.Drawing.Size(138, 22)
        Me.Zoom_Thumbnails.Tag = "-1"
        Me.Zoom_Thumbnails.Text = "Thumbnails"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'btnReportClose
        '
        Me.btnReportClose.Image = CType(resources.GetObject("btnReportClose.Image"), System.Drawing.Image)
        Me.btnReportClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnReportClose.Name = "btnReportClose"
        Me.btnReportClose.Size = New System.Drawing.Size(53, 22)
        Me.btnReportClose.Text = "Close"
        '
        'PrintPreview
        '
        Me.PrintPreview.BackColor = System.Drawing.Color.LightSlateGray
        Me.PrintPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrintPreview.Location = New System.Drawing.Point(0, 25)
        Me.PrintPreview.Name = "PrintPreview"
        Me.PrintPreview.Size = New System.Drawing.Size(687, 407)
        Me.PrintPreview.TabIndex = 2
        '
        'PrintReport
        '
        Me.PrintReport.UseEXDialog = True
        '
        'frmViewReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(687, 432)
        Me.Controls.Add(Me.PrintPreview)
        Me.Controls.Add(Me.toolStripReports)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmViewReport"
        Me.Text = "View Report"
        Me.toolStripReports.ResumeLayout(False)
        Me.toolStripReports.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents toolStripReports As System.Windows.Forms.ToolStrip
    Friend WithEvents btnReportFirst As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnReportPrevious As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblPage As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtPage As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents lblPageCount As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btnReportNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnReportLast As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnReportSetup As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnReportPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnReportExport As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnReportEmail As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnReportZoom As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents Zoom_400 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zoom_300 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zoom_200 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zoom_150 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zoom_100 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zoom_75 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zoom_50 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zoom_FullPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zoom_TwoPages As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zoom_Thumbnails As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnReportClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrintPreview As System.Windows.Forms.PrintPreviewControl
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents PrintReport As System.Windows.Forms.PrintDialog
    Friend WithEvents PageSetupDialog As System.Windows.Forms.PageSetupDialog

End Class

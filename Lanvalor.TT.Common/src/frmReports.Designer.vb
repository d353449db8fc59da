Imports System.Drawing.Printing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReports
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReports))
        Me.toolStripReports = New System.Windows.Forms.ToolStrip()
        Me.btnReportFirst = New System.Windows.Forms.ToolStripButton()
        Me.btnReportPrevious = New System.Windows.Forms.ToolStripButton()
        Me.lblPage = New System.Windows.Forms.ToolStripLabel()
        Me.txtPage = New System.Windows.Forms.ToolStripTextBox()
        Me.lblPageCount = New System.Windows.Forms.ToolStripLabel()
        Me.btnReportNext = New System.Windows.Forms.ToolStripButton()
        Me.btnReportLast = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnReportSetup = New System.Windows.Forms.ToolStripButton()
        Me.btnReportPrint = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnReportExport = New System.Windows.Forms.ToolStripButton()
        Me.btnReportEmail = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnReportZoom = New System.Windows.Forms.ToolStripSplitButton()
        Me.Zoom_400 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zoom_300 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zoom_200 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zoom_150 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zoom_100 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zoom_75 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zoom_50 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zoom_FullPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zoom_TwoPages = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zoom_Thumbnails = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnReportClose = New System.Windows.Forms.ToolStripButton()
        Me.PageSetupDialog = New System.Windows.Forms.PageSetupDialog()
        Me.PrintReport = New System.Windows.Forms.PrintDialog()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.PrintPreview = New System.Windows.Forms.PrintPreviewControl()
        Me.Report = New C1.C1Report.C1Report()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.toolStripReports.SuspendLayout()
        CType(Me.Report, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'toolStripReports
        '
        Me.toolStripReports.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnReportFirst, Me.btnReportPrevious, Me.lblPage, Me.txtPage, Me.lblPageCount, Me.btnReportNext, Me.btnReportLast, Me.ToolStripSeparator1, Me.btnReportSetup, Me.btnReportPrint, Me.ToolStripSeparator3, Me.btnReportExport, Me.btnReportEmail, Me.ToolStripSeparator4, Me.btnReportZoom, Me.ToolStripSeparator2, Me.btnReportClose})
        resources.ApplyResources(Me.toolStripReports, "toolStripReports")
        Me.toolStripReports.Name = "toolStripReports"
        '
        'btnReportFirst
        '
        Me.btnReportFirst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.btnReportFirst, "btnReportFirst")
        Me.btnReportFirst.Name = "btnReportFirst"
        '
        'btnReportPrevious
        '
        Me.btnReportPrevious.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.btnReportPrevious, "btnReportPrevious")
        Me.btnReportPrevious.Name = "btnReportPrevious"
        '
        'lblPage
        '
        Me.lblPage.Name = "lblPage"
        resources.ApplyResources(Me.lblPage, "lblPage")
        '
        'txtPage
        '
        Me.txtPage.Name = "txtPage"
        resources.ApplyResources(Me.txtPage, "txtPage")
        '
        'lblPageCount
        '
        Me.lblPageCount.Name = "lblPageCount"
        resources.ApplyResources(Me.lblPageCount, "lblPageCount")
        '
        'btnReportNext
        '
        Me.btnReportNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.btnReportNext, "btnReportNext")
        Me.btnReportNext.Name = "btnReportNext"
        '
        'btnReportLast
        '
        Me.btnReportLast.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.btnReportLast, "btnReportLast")
        Me.btnReportLast.Name = "btnReportLast"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'btnReportSetup
        '
        resources.ApplyResources(Me.btnReportSetup, "btnReportSetup")
        Me.btnReportSetup.Name = "btnReportSetup"
        '
        'btnReportPrint
        '
        resources.ApplyResources(Me.btnReportPrint, "btnReportPrint")
        Me.btnReportPrint.Name = "btnReportPrint"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'btnReportExport
        '
        resources.ApplyResources(Me.btnReportExport, "btnReportExport")
        Me.btnReportExport.Name = "btnReportExport"
        '
        'btnReportEmail
        '
        resources.ApplyResources(Me.btnReportEmail, "btnReportEmail")
        Me.btnReportEmail.Name = "btnReportEmail"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'btnReportZoom
        '
        Me.btnReportZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Zoom_400, Me.Zoom_300, Me.Zoom_200, Me.Zoom_150, Me.Zoom_100, Me.Zoom_75, Me.Zoom_50, Me.Zoom_FullPage, Me.Zoom_TwoPages, Me.Zoom_Thumbnails})
        resources.ApplyResources(Me.btnReportZoom, "btnReportZoom")
        Me.btnReportZoom.Name = "btnReportZoom"
        '
        'Zoom_400
        '
        Me.Zoom_400.Name = "Zoom_400"
        resources.ApplyResources(Me.Zoom_400, "Zoom_400")
        Me.Zoom_400.Tag = "400"
        '
        'Zoom_300
        '
        Me.Zoom_300.Name = "Zoom_300"
        resources.ApplyResources(Me.Zoom_300, "Zoom_300")
        Me.Zoom_300.Tag = "300"
        '
        'Zoom_200
        '
        Me.Zoom_200.Name = "Zoom_200"
        resources.ApplyResources(Me.Zoom_200, "Zoom_200")
        Me.Zoom_200.Tag = "200"
        '
        'Zoom_150
        '
        Me.Zoom_150.Name = "Zoom_150"
        resources.ApplyResources(Me.Zoom_150, "Zoom_150")
        Me.Zoom_150.Tag = "150"
        '
        'Zoom_100
        '
        Me.Zoom_100.Name = "Zoom_100"
        resources.ApplyResources(Me.Zoom_100, "Zoom_100")
        Me.Zoom_100.Tag = "100"
        '
        'Zoom_75
        '
        Me.Zoom_75.Name = "Zoom_75"
        resources.ApplyResources(Me.Zoom_75, "Zoom_75")
        Me.Zoom_75.Tag = "75"
        '
        'Zoom_50
        '
        Me.Zoom_50.Name = "Zoom_50"
        resources.ApplyResources(Me.Zoom_50, "Zoom_50")
        Me.Zoom_50.Tag = "50"
        '
        'Zoom_FullPage
        '
        Me.Zoom_FullPage.Name = "Zoom_FullPage"
        resources.ApplyResources(Me.Zoom_FullPage, "Zoom_FullPage")
        Me.Zoom_FullPage.Tag = "1"
        '
        'Zoom_TwoPages
        '
        Me.Zoom_TwoPages.Name = "Zoom_TwoPages"
        resources.ApplyResources(Me.Zoom_TwoPages, "Zoom_TwoPages")
        Me.Zoom_TwoPages.Tag = "2"
        '
        'Zoom_Thumbnails
        '
        Me.Zoom_Thumbnails.Name = "Zoom_Thumbnails"
        resources.ApplyResources(Me.Zoom_Thumbnails, "Zoom_Thumbnails")
        Me.Zoom_Thumbnails.Tag = "-1"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'btnReportClose
        '
        resources.ApplyResources(Me.btnReportClose, "btnReportClose")
        Me.btnReportClose.Name = "btnReportClose"
        '
        'PrintReport
        '
        Me.PrintReport.UseEXDialog = True
        '
        'PrintPreview
        '
        Me.PrintPreview.BackColor = System.Drawing.Color.LightSlateGray
        resources.ApplyResources(Me.PrintPreview, "PrintPreview")
        Me.PrintPreview.Name = "PrintPreview"
        '
        'Report
        '
        Me.Report.ReportDefinition = resources.GetString("Report.ReportDefinition")
        Me.Report.ReportName = "C1Report1"
        '
        'frmReports
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PrintPreview)
        Me.Controls.Add(Me.toolStripReports)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmReports"
        Me.toolStripReports.ResumeLayout(False)
        Me.toolStripReports.PerformLayout()
        CType(Me.Report, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents toolStripReports As System.Windows.Forms.ToolStrip
    Friend WithEvents PageSetupDialog As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PrintReport As System.Windows.Forms.PrintDialog
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents PrintPreview As System.Windows.Forms.PrintPreviewControl
    Friend WithEvents btnReportFirst As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnReportPrevious As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnReportNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnReportLast As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnReportSetup As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnReportPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnReportExport As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnReportClose As System.Windows.Forms.ToolStripButton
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
    Friend WithEvents lblPage As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtPage As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents lblPageCount As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btnReportEmail As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Report As C1.C1Report.C1Report
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
End Class

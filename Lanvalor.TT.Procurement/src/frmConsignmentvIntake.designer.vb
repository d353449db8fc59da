<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConsignmentvIntake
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConsignmentvIntake))
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.grpButtons = New System.Windows.Forms.GroupBox()
        Me.btnFill = New RentaRio.FlatButton()
        Me.btnClose = New RentaRio.FlatButton()
        Me.splView = New System.Windows.Forms.SplitContainer()
        Me.flexSummary = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.flexDetail = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnExport = New RentaRio.FlatButton()
        Me.grpButtons.SuspendLayout()
        Me.splView.Panel1.SuspendLayout()
        Me.splView.Panel2.SuspendLayout()
        Me.splView.SuspendLayout()
        CType(Me.flexSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.flexDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(242, 12)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(103, 21)
        Me.dtpTo.TabIndex = 18
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(108, 12)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(103, 21)
        Me.dtpFrom.TabIndex = 17
        '
        'lblTo
        '
        Me.lblTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTo.Location = New System.Drawing.Point(205, 15)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(31, 14)
        Me.lblTo.TabIndex = 16
        Me.lblTo.Text = "to"
        Me.lblTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFrom
        '
        Me.lblFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblFrom.Location = New System.Drawing.Point(3, 15)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(102, 14)
        Me.lblFrom.TabIndex = 15
        Me.lblFrom.Text = "Required from"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnExport)
        Me.grpButtons.Controls.Add(Me.btnFill)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(506, 2)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(308, 53)
        Me.grpButtons.TabIndex = 37
        Me.grpButtons.TabStop = False
        '
        'btnFill
        '
        Me.btnFill.BorderColor = System.Drawing.SystemColors.Control
        Me.btnFill.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnFill.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnFill.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnFill.Location = New System.Drawing.Point(5, 10)
        Me.btnFill.Name = "btnFill"
        Me.btnFill.Size = New System.Drawing.Size(95, 38)
        Me.btnFill.TabIndex = 4
        Me.btnFill.TabStop = False
        Me.btnFill.Text = "Fill Grid"
        Me.btnFill.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(100, 10)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(95, 38)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'splView
        '
        Me.splView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.splView.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.splView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splView.Location = New System.Drawing.Point(6, 61)
        Me.splView.Name = "splView"
        Me.splView.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splView.Panel1
        '
        Me.splView.Panel1.Controls.Add(Me.flexSummary)
        '
        'splView.Panel2
        '
        Me.splView.Panel2.Controls.Add(Me.flexDetail)
        Me.splView.Size = New System.Drawing.Size(809, 415)
        Me.splView.SplitterDistance = 313
        Me.splView.SplitterWidth = 6
        Me.splView.TabIndex = 44
        '
        'flexSummary
        '
        Me.flexSummary.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexSummary.Location = New System.Drawing.Point(0, 0)
        Me.flexSummary.Name = "flexSummary"
        Me.flexSummary.Rows.Count = 0
        Me.flexSummary.Rows.DefaultSize = 20
        Me.flexSummary.Rows.Fixed = 0
        Me.flexSummary.Size = New System.Drawing.Size(807, 311)
        Me.flexSummary.StyleInfo = resources.GetString("flexSummary.StyleInfo")
        Me.flexSummary.TabIndex = 35
        '
        'flexDetail
        '
        Me.flexDetail.ColumnInfo = "0,0,0,0,0,100,Columns:"
        Me.flexDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexDetail.Location = New System.Drawing.Point(0, 0)
        Me.flexDetail.Name = "flexDetail"
        Me.flexDetail.Rows.Count = 0
        Me.flexDetail.Rows.DefaultSize = 20
        Me.flexDetail.Rows.Fixed = 0
        Me.flexDetail.Size = New System.Drawing.Size(807, 94)
        Me.flexDetail.StyleInfo = resources.GetString("flexDetail.StyleInfo")
        Me.flexDetail.TabIndex = 37
        '
        'btnExport
        '
        Me.btnExport.BorderColor = System.Drawing.SystemColors.Control
        Me.btnExport.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnExport.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnExport.ForeColor = System.Drawing.Color.Green
        Me.btnExport.Location = New System.Drawing.Point(201, 10)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(95, 38)
        Me.btnExport.TabIndex = 5
        Me.btnExport.TabStop = False
        Me.btnExport.Text = "Export"
        Me.btnExport.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmConsignmentvIntake
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(818, 479)
        Me.Controls.Add(Me.splView)
        Me.Controls.Add(Me.grpButtons)
        Me.Controls.Add(Me.dtpTo)
        Me.Controls.Add(Me.dtpFrom)
        Me.Controls.Add(Me.lblTo)
        Me.Controls.Add(Me.lblFrom)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmConsignmentvIntake"
        Me.ShowInTaskbar = False
        Me.Text = "View Consignment v Intake"
        Me.grpButtons.ResumeLayout(False)
        Me.splView.Panel1.ResumeLayout(False)
        Me.splView.Panel2.ResumeLayout(False)
        Me.splView.ResumeLayout(False)
        CType(Me.flexSummary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.flexDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnFill As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents splView As System.Windows.Forms.SplitContainer
    Friend WithEvents flexSummary As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents flexDetail As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnExport As RentaRio.FlatButton
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHarvestReasonAdmin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHarvestReasonAdmin))
        Me.grpReasons = New System.Windows.Forms.GroupBox
        Me.flexReasons = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnClose = New RentaRio.FlatButton
        Me.grpReasons.SuspendLayout()
        CType(Me.flexReasons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpReasons
        '
        Me.grpReasons.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpReasons.Controls.Add(Me.flexReasons)
        Me.grpReasons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpReasons.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.grpReasons.ForeColor = System.Drawing.Color.MidnightBlue
        Me.grpReasons.Location = New System.Drawing.Point(12, 12)
        Me.grpReasons.Name = "grpReasons"
        Me.grpReasons.Size = New System.Drawing.Size(578, 402)
        Me.grpReasons.TabIndex = 8
        Me.grpReasons.TabStop = False
        Me.grpReasons.Text = "Non-harvested reasons"
        '
        'flexReasons
        '
        Me.flexReasons.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexReasons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexReasons.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexReasons.Location = New System.Drawing.Point(3, 17)
        Me.flexReasons.Name = "flexReasons"
        Me.flexReasons.Rows.Count = 0
        Me.flexReasons.Rows.DefaultSize = 18
        Me.flexReasons.Rows.Fixed = 0
        Me.flexReasons.Size = New System.Drawing.Size(572, 382)
        Me.flexReasons.StyleInfo = resources.GetString("flexReasons.StyleInfo")
        Me.flexReasons.TabIndex = 5
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(596, 12)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(120, 50)
        Me.grpButtons.TabIndex = 7
        Me.grpButtons.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(2, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(111, 37)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmHarvestReasonAdmin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(728, 426)
        Me.Controls.Add(Me.grpReasons)
        Me.Controls.Add(Me.grpButtons)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmHarvestReasonAdmin"
        Me.ShowInTaskbar = False
        Me.Text = "Harvest Reason Admin"
        Me.grpReasons.ResumeLayout(False)
        CType(Me.flexReasons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpReasons As System.Windows.Forms.GroupBox
    Friend WithEvents flexReasons As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
End Class

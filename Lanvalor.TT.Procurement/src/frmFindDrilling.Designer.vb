<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFindDrilling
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFindDrilling))
        Me.flexConsignments = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.flexConsignments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'flexConsignments
        '
        Me.flexConsignments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flexConsignments.ColumnInfo = "0,0,0,0,0,95,Columns:"
        Me.flexConsignments.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.flexConsignments.Location = New System.Drawing.Point(1, 1)
        Me.flexConsignments.Name = "flexConsignments"
        Me.flexConsignments.Rows.Count = 0
        Me.flexConsignments.Rows.DefaultSize = 19
        Me.flexConsignments.Rows.Fixed = 0
        Me.flexConsignments.Size = New System.Drawing.Size(694, 364)
        Me.flexConsignments.StyleInfo = resources.GetString("flexConsignments.StyleInfo")
        Me.flexConsignments.TabIndex = 2
        '
        'frmFindDrilling
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(696, 368)
        Me.Controls.Add(Me.flexConsignments)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFindDrilling"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Find Harvest Allocation"
        CType(Me.flexConsignments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents flexConsignments As C1.Win.C1FlexGrid.C1FlexGrid
End Class

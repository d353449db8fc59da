<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFindSalesDispatch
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFindSalesDispatch))
        Me.flexOrders = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.flexOrders, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'flexOrders
        '
        Me.flexOrders.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flexOrders.ColumnInfo = "0,0,0,0,0,95,Columns:"
        Me.flexOrders.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.flexOrders.Location = New System.Drawing.Point(2, 2)
        Me.flexOrders.Name = "flexOrders"
        Me.flexOrders.Rows.Count = 0
        Me.flexOrders.Rows.DefaultSize = 19
        Me.flexOrders.Rows.Fixed = 0
        Me.flexOrders.Size = New System.Drawing.Size(678, 340)
        Me.flexOrders.StyleInfo = resources.GetString("flexOrders.StyleInfo")
        Me.flexOrders.TabIndex = 3
        '
        'frmFindSalesDispatch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 345)
        Me.Controls.Add(Me.flexOrders)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFindSalesDispatch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Find Sales Order / Dispatch"
        CType(Me.flexOrders, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents flexOrders As C1.Win.C1FlexGrid.C1FlexGrid
End Class

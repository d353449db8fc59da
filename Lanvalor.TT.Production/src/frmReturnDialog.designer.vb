<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReturnDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReturnDialog))
        Me.btnConfirm = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblStockItem = New System.Windows.Forms.Label
        Me.lblBarCode = New System.Windows.Forms.Label
        Me.flexUnits = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.flexUnits, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnConfirm
        '
        Me.btnConfirm.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConfirm.Font = New System.Drawing.Font("Verdana", 14.25!)
        Me.btnConfirm.ForeColor = System.Drawing.Color.Blue
        Me.btnConfirm.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnConfirm.Location = New System.Drawing.Point(406, 240)
        Me.btnConfirm.Name = "btnConfirm"
        Me.btnConfirm.Size = New System.Drawing.Size(109, 39)
        Me.btnConfirm.TabIndex = 8
        Me.btnConfirm.Text = "Confirm"
        Me.btnConfirm.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 14.25!)
        Me.btnCancel.ForeColor = System.Drawing.Color.Black
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.Location = New System.Drawing.Point(291, 240)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(109, 39)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblStockItem
        '
        Me.lblStockItem.Font = New System.Drawing.Font("Verdana", 14.0!)
        Me.lblStockItem.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStockItem.Location = New System.Drawing.Point(12, 9)
        Me.lblStockItem.Name = "lblStockItem"
        Me.lblStockItem.Size = New System.Drawing.Size(94, 37)
        Me.lblStockItem.TabIndex = 12
        Me.lblStockItem.Text = "Barcode"
        Me.lblStockItem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBarCode
        '
        Me.lblBarCode.Font = New System.Drawing.Font("Verdana", 14.0!)
        Me.lblBarCode.ForeColor = System.Drawing.Color.Blue
        Me.lblBarCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblBarCode.Location = New System.Drawing.Point(118, 9)
        Me.lblBarCode.Name = "lblBarCode"
        Me.lblBarCode.Size = New System.Drawing.Size(224, 37)
        Me.lblBarCode.TabIndex = 12
        Me.lblBarCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'flexUnits
        '
        Me.flexUnits.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexUnits.ColumnInfo = "0,0,0,0,0,135,Columns:"
        Me.flexUnits.Font = New System.Drawing.Font("Verdana", 14.0!)
        Me.flexUnits.Location = New System.Drawing.Point(16, 45)
        Me.flexUnits.Name = "flexUnits"
        Me.flexUnits.Rows.Count = 0
        Me.flexUnits.Rows.DefaultSize = 27
        Me.flexUnits.Rows.Fixed = 0
        Me.flexUnits.Size = New System.Drawing.Size(499, 189)
        Me.flexUnits.StyleInfo = resources.GetString("flexUnits.StyleInfo")
        Me.flexUnits.TabIndex = 13
        '
        'frmReturnDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(527, 291)
        Me.Controls.Add(Me.flexUnits)
        Me.Controls.Add(Me.lblBarCode)
        Me.Controls.Add(Me.lblStockItem)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnConfirm)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReturnDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Confirm Returned Quantity"
        CType(Me.flexUnits, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnConfirm As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblStockItem As System.Windows.Forms.Label
    Friend WithEvents lblBarCode As System.Windows.Forms.Label
    Friend WithEvents flexUnits As C1.Win.C1FlexGrid.C1FlexGrid
End Class

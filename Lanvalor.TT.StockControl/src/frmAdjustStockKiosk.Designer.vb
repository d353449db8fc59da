<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdjustStockKiosk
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdjustStockKiosk))
        Me.grpBarcode = New System.Windows.Forms.GroupBox
        Me.lblScanStatus = New System.Windows.Forms.Label
        Me.txtBarcode = New System.Windows.Forms.TextBox
        Me.grpLabel = New System.Windows.Forms.GroupBox
        Me.flexLabel = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpOptions = New System.Windows.Forms.GroupBox
        Me.btnPrintLabel = New System.Windows.Forms.Button
        Me.grpAdjust = New System.Windows.Forms.GroupBox
        Me.flexAdjust = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btnAdjust = New System.Windows.Forms.Button
        Me.grpReason = New System.Windows.Forms.GroupBox
        Me.txtReason = New System.Windows.Forms.TextBox
        Me.grpBarcode.SuspendLayout()
        Me.grpLabel.SuspendLayout()
        CType(Me.flexLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOptions.SuspendLayout()
        Me.grpAdjust.SuspendLayout()
        CType(Me.flexAdjust, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpReason.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpBarcode
        '
        Me.grpBarcode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBarcode.Controls.Add(Me.lblScanStatus)
        Me.grpBarcode.Controls.Add(Me.txtBarcode)
        Me.grpBarcode.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.grpBarcode.Location = New System.Drawing.Point(12, 12)
        Me.grpBarcode.Name = "grpBarcode"
        Me.grpBarcode.Size = New System.Drawing.Size(356, 89)
        Me.grpBarcode.TabIndex = 7
        Me.grpBarcode.TabStop = False
        Me.grpBarcode.Text = "Label"
        '
        'lblScanStatus
        '
        Me.lblScanStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblScanStatus.Font = New System.Drawing.Font("Verdana", 14.25!)
        Me.lblScanStatus.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblScanStatus.Location = New System.Drawing.Point(3, 53)
        Me.lblScanStatus.Name = "lblScanStatus"
        Me.lblScanStatus.Size = New System.Drawing.Size(350, 31)
        Me.lblScanStatus.TabIndex = 1
        Me.lblScanStatus.Text = "Waiting for scan...."
        '
        'txtBarcode
        '
        Me.txtBarcode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBarcode.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtBarcode.Location = New System.Drawing.Point(3, 17)
        Me.txtBarcode.Name = "txtBarcode"
        Me.txtBarcode.Size = New System.Drawing.Size(350, 33)
        Me.txtBarcode.TabIndex = 0
        '
        'grpLabel
        '
        Me.grpLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpLabel.Controls.Add(Me.flexLabel)
        Me.grpLabel.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpLabel.Location = New System.Drawing.Point(12, 107)
        Me.grpLabel.Name = "grpLabel"
        Me.grpLabel.Size = New System.Drawing.Size(356, 281)
        Me.grpLabel.TabIndex = 8
        Me.grpLabel.TabStop = False
        Me.grpLabel.Text = "Label details"
        '
        'flexLabel
        '
        Me.flexLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexLabel.ColumnInfo = "0,0,0,0,0,95,Columns:"
        Me.flexLabel.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flexLabel.Location = New System.Drawing.Point(6, 20)
        Me.flexLabel.Name = "flexLabel"
        Me.flexLabel.Rows.Count = 0
        Me.flexLabel.Rows.DefaultSize = 19
        Me.flexLabel.Rows.Fixed = 0
        Me.flexLabel.Size = New System.Drawing.Size(345, 255)
        Me.flexLabel.StyleInfo = resources.GetString("flexLabel.StyleInfo")
        Me.flexLabel.TabIndex = 2
        '
        'grpOptions
        '
        Me.grpOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpOptions.Controls.Add(Me.btnPrintLabel)
        Me.grpOptions.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.grpOptions.Location = New System.Drawing.Point(374, 12)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(248, 89)
        Me.grpOptions.TabIndex = 9
        Me.grpOptions.TabStop = False
        Me.grpOptions.Text = "Options"
        '
        'btnPrintLabel
        '
        Me.btnPrintLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrintLabel.Font = New System.Drawing.Font("Verdana", 14.25!)
        Me.btnPrintLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPrintLabel.Location = New System.Drawing.Point(6, 21)
        Me.btnPrintLabel.Name = "btnPrintLabel"
        Me.btnPrintLabel.Size = New System.Drawing.Size(236, 33)
        Me.btnPrintLabel.TabIndex = 1
        Me.btnPrintLabel.Text = "Print Label"
        Me.btnPrintLabel.UseVisualStyleBackColor = True
        '
        'grpAdjust
        '
        Me.grpAdjust.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpAdjust.Controls.Add(Me.flexAdjust)
        Me.grpAdjust.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpAdjust.Location = New System.Drawing.Point(12, 394)
        Me.grpAdjust.Name = "grpAdjust"
        Me.grpAdjust.Size = New System.Drawing.Size(610, 148)
        Me.grpAdjust.TabIndex = 10
        Me.grpAdjust.TabStop = False
        Me.grpAdjust.Text = "Adjust stock batch"
        '
        'flexAdjust
        '
        Me.flexAdjust.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexAdjust.ColumnInfo = "0,0,0,0,0,140,Columns:"
        Me.flexAdjust.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flexAdjust.Location = New System.Drawing.Point(6, 20)
        Me.flexAdjust.Name = "flexAdjust"
        Me.flexAdjust.Rows.Count = 0
        Me.flexAdjust.Rows.DefaultSize = 28
        Me.flexAdjust.Rows.Fixed = 0
        Me.flexAdjust.Size = New System.Drawing.Size(599, 122)
        Me.flexAdjust.StyleInfo = resources.GetString("flexAdjust.StyleInfo")
        Me.flexAdjust.TabIndex = 2
        '
        'btnAdjust
        '
        Me.btnAdjust.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdjust.Font = New System.Drawing.Font("Verdana", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdjust.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAdjust.Location = New System.Drawing.Point(374, 548)
        Me.btnAdjust.Name = "btnAdjust"
        Me.btnAdjust.Size = New System.Drawing.Size(248, 87)
        Me.btnAdjust.TabIndex = 11
        Me.btnAdjust.Text = "Adjust Stock"
        Me.btnAdjust.UseVisualStyleBackColor = True
        '
        'grpReason
        '
        Me.grpReason.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpReason.Controls.Add(Me.txtReason)
        Me.grpReason.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.grpReason.Location = New System.Drawing.Point(12, 548)
        Me.grpReason.Name = "grpReason"
        Me.grpReason.Size = New System.Drawing.Size(356, 65)
        Me.grpReason.TabIndex = 12
        Me.grpReason.TabStop = False
        Me.grpReason.Text = "Reason for adjustment"
        '
        'txtReason
        '
        Me.txtReason.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReason.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReason.Location = New System.Drawing.Point(6, 21)
        Me.txtReason.Name = "txtReason"
        Me.txtReason.Size = New System.Drawing.Size(344, 31)
        Me.txtReason.TabIndex = 0
        '
        'frmAdjustStockKiosk
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(634, 647)
        Me.Controls.Add(Me.grpReason)
        Me.Controls.Add(Me.btnAdjust)
        Me.Controls.Add(Me.grpAdjust)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.grpLabel)
        Me.Controls.Add(Me.grpBarcode)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmAdjustStockKiosk"
        Me.Text = "Adjust Stock"
        Me.grpBarcode.ResumeLayout(False)
        Me.grpBarcode.PerformLayout()
        Me.grpLabel.ResumeLayout(False)
        CType(Me.flexLabel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOptions.ResumeLayout(False)
        Me.grpAdjust.ResumeLayout(False)
        CType(Me.flexAdjust, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpReason.ResumeLayout(False)
        Me.grpReason.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpBarcode As System.Windows.Forms.GroupBox
    Friend WithEvents lblScanStatus As System.Windows.Forms.Label
    Friend WithEvents txtBarcode As System.Windows.Forms.TextBox
    Friend WithEvents grpLabel As System.Windows.Forms.GroupBox
    Friend WithEvents flexLabel As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpOptions As System.Windows.Forms.GroupBox
    Friend WithEvents btnPrintLabel As System.Windows.Forms.Button
    Friend WithEvents grpAdjust As System.Windows.Forms.GroupBox
    Friend WithEvents flexAdjust As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnAdjust As System.Windows.Forms.Button
    Friend WithEvents grpReason As System.Windows.Forms.GroupBox
    Friend WithEvents txtReason As System.Windows.Forms.TextBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlReportGroupBy
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.lblGroupBy = New System.Windows.Forms.Label()
        Me.uxGroupBy = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.tlpGroupBy = New System.Windows.Forms.TableLayoutPanel()
        Me.lblGroupBy2 = New System.Windows.Forms.Label()
        Me.uxGroupBy2 = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        CType(Me.uxGroupBy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpGroupBy.SuspendLayout()
        CType(Me.uxGroupBy2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblGroupBy
        '
        Me.lblGroupBy.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblGroupBy.AutoSize = True
        Me.lblGroupBy.Location = New System.Drawing.Point(48, 10)
        Me.lblGroupBy.Name = "lblGroupBy"
        Me.lblGroupBy.Size = New System.Drawing.Size(51, 13)
        Me.lblGroupBy.TabIndex = 47
        Me.lblGroupBy.Text = "Group By"
        '
        'uxGroupBy
        '
        Me.uxGroupBy.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uxGroupBy.Location = New System.Drawing.Point(105, 6)
        Me.uxGroupBy.Name = "uxGroupBy"
        Me.uxGroupBy.Size = New System.Drawing.Size(353, 21)
        Me.uxGroupBy.TabIndex = 48
        '
        'tlpGroupBy
        '
        Me.tlpGroupBy.ColumnCount = 2
        Me.tlpGroupBy.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 102.0!))
        Me.tlpGroupBy.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 359.0!))
        Me.tlpGroupBy.Controls.Add(Me.lblGroupBy2, 0, 1)
        Me.tlpGroupBy.Controls.Add(Me.uxGroupBy2, 0, 1)
        Me.tlpGroupBy.Controls.Add(Me.lblGroupBy, 0, 0)
        Me.tlpGroupBy.Controls.Add(Me.uxGroupBy, 1, 0)
        Me.tlpGroupBy.Location = New System.Drawing.Point(3, 3)
        Me.tlpGroupBy.Name = "tlpGroupBy"
        Me.tlpGroupBy.RowCount = 2
        Me.tlpGroupBy.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpGroupBy.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.tlpGroupBy.Size = New System.Drawing.Size(461, 70)
        Me.tlpGroupBy.TabIndex = 49
        '
        'lblGroupBy2
        '
        Me.lblGroupBy2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblGroupBy2.AutoSize = True
        Me.lblGroupBy2.Location = New System.Drawing.Point(4, 45)
        Me.lblGroupBy2.Name = "lblGroupBy2"
        Me.lblGroupBy2.Size = New System.Drawing.Size(95, 13)
        Me.lblGroupBy2.TabIndex = 49
        Me.lblGroupBy2.Text = "Group By (2nd tier)"
        '
        'uxGroupBy2
        '
        Me.uxGroupBy2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uxGroupBy2.CausesValidation = False
        Me.uxGroupBy2.Location = New System.Drawing.Point(105, 41)
        Me.uxGroupBy2.Name = "uxGroupBy2"
        Me.uxGroupBy2.Size = New System.Drawing.Size(353, 21)
        Me.uxGroupBy2.TabIndex = 50
        '
        'ctlReportGroupBy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tlpGroupBy)
        Me.Name = "ctlReportGroupBy"
        Me.Size = New System.Drawing.Size(471, 79)
        CType(Me.uxGroupBy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpGroupBy.ResumeLayout(False)
        Me.tlpGroupBy.PerformLayout()
        CType(Me.uxGroupBy2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblGroupBy As Label
    Friend WithEvents uxGroupBy As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents tlpGroupBy As TableLayoutPanel
    Friend WithEvents lblGroupBy2 As Label
    Friend WithEvents uxGroupBy2 As Infragistics.Win.UltraWinEditors.UltraComboEditor
End Class

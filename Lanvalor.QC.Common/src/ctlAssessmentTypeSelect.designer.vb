<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlAssessmentTypeSelect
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
        Me.lstAssessmentType = New System.Windows.Forms.CheckedListBox()
        Me.cboAssessmentType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        CType(Me.cboAssessmentType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstAssessmentType
        '
        Me.lstAssessmentType.CheckOnClick = True
        Me.lstAssessmentType.Dock = System.Windows.Forms.DockStyle.Top
        Me.lstAssessmentType.FormattingEnabled = True
        Me.lstAssessmentType.IntegralHeight = False
        Me.lstAssessmentType.Location = New System.Drawing.Point(0, 0)
        Me.lstAssessmentType.Name = "lstAssessmentType"
        Me.lstAssessmentType.ScrollAlwaysVisible = True
        Me.lstAssessmentType.Size = New System.Drawing.Size(280, 94)
        Me.lstAssessmentType.TabIndex = 0
        Me.lstAssessmentType.Visible = False
        '
        'cboAssessmentType
        '
        Me.cboAssessmentType.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboAssessmentType.Location = New System.Drawing.Point(0, 94)
        Me.cboAssessmentType.Name = "cboAssessmentType"
        Me.cboAssessmentType.Size = New System.Drawing.Size(280, 21)
        Me.cboAssessmentType.TabIndex = 2
        '
        'ctlAssessmentTypeSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Controls.Add(Me.cboAssessmentType)
        Me.Controls.Add(Me.lstAssessmentType)
        Me.Name = "ctlAssessmentTypeSelect"
        Me.Size = New System.Drawing.Size(280, 159)
        CType(Me.cboAssessmentType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstAssessmentType As System.Windows.Forms.CheckedListBox
    Friend WithEvents cboAssessmentType As Infragistics.Win.UltraWinEditors.UltraComboEditor

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEULA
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEULA))
        Me.AgreeButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.AgreeCheckBox = New System.Windows.Forms.CheckBox()
        Me.EULARichTextBox = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'AgreeButton
        '
        Me.AgreeButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.AgreeButton.Enabled = False
        Me.AgreeButton.Location = New System.Drawing.Point(17, 416)
        Me.AgreeButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.AgreeButton.Name = "AgreeButton"
        Me.AgreeButton.Size = New System.Drawing.Size(100, 28)
        Me.AgreeButton.TabIndex = 1
        Me.AgreeButton.Text = "I Agree"
        Me.AgreeButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(509, 416)
        Me.CancelButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(100, 28)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'AgreeCheckBox
        '
        Me.AgreeCheckBox.AutoSize = True
        Me.AgreeCheckBox.Enabled = False
        Me.AgreeCheckBox.Location = New System.Drawing.Point(17, 388)
        Me.AgreeCheckBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.AgreeCheckBox.Name = "AgreeCheckBox"
        Me.AgreeCheckBox.Size = New System.Drawing.Size(271, 21)
        Me.AgreeCheckBox.TabIndex = 3
        Me.AgreeCheckBox.Text = "I have read the agreement and accept"
        Me.AgreeCheckBox.UseVisualStyleBackColor = True
        '
        'EULARichTextBox
        '
        Me.EULARichTextBox.Location = New System.Drawing.Point(17, 15)
        Me.EULARichTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.EULARichTextBox.Name = "EULARichTextBox"
        Me.EULARichTextBox.ReadOnly = True
        Me.EULARichTextBox.Size = New System.Drawing.Size(591, 365)
        Me.EULARichTextBox.TabIndex = 4
        Me.EULARichTextBox.Text = ""
        '
        'frmEULA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(625, 459)
        Me.Controls.Add(Me.EULARichTextBox)
        Me.Controls.Add(Me.AgreeCheckBox)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.AgreeButton)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEULA"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "End User Licence Agreement"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents AgreeButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents AgreeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents EULARichTextBox As System.Windows.Forms.RichTextBox
End Class

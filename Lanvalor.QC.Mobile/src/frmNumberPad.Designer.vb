<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNumberPad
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNumberPad))
        Me.tlpKeypad = New System.Windows.Forms.TableLayoutPanel()
        Me.btn_Enter = New System.Windows.Forms.Button()
        Me.btn_DP = New System.Windows.Forms.Button()
        Me.btn_0 = New System.Windows.Forms.Button()
        Me.btn_Del = New System.Windows.Forms.Button()
        Me.btn_9 = New System.Windows.Forms.Button()
        Me.btn_8 = New System.Windows.Forms.Button()
        Me.btn_7 = New System.Windows.Forms.Button()
        Me.btn_6 = New System.Windows.Forms.Button()
        Me.btn_5 = New System.Windows.Forms.Button()
        Me.btn_4 = New System.Windows.Forms.Button()
        Me.btn_3 = New System.Windows.Forms.Button()
        Me.btn_2 = New System.Windows.Forms.Button()
        Me.btn_1 = New System.Windows.Forms.Button()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.tlpKeypad.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpKeypad
        '
        Me.tlpKeypad.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpKeypad.ColumnCount = 3
        Me.tlpKeypad.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpKeypad.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.tlpKeypad.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.tlpKeypad.Controls.Add(Me.btn_Enter, 0, 5)
        Me.tlpKeypad.Controls.Add(Me.btn_DP, 2, 4)
        Me.tlpKeypad.Controls.Add(Me.btn_0, 1, 4)
        Me.tlpKeypad.Controls.Add(Me.btn_Del, 0, 4)
        Me.tlpKeypad.Controls.Add(Me.btn_9, 2, 3)
        Me.tlpKeypad.Controls.Add(Me.btn_8, 1, 3)
        Me.tlpKeypad.Controls.Add(Me.btn_7, 0, 3)
        Me.tlpKeypad.Controls.Add(Me.btn_6, 2, 2)
        Me.tlpKeypad.Controls.Add(Me.btn_5, 1, 2)
        Me.tlpKeypad.Controls.Add(Me.btn_4, 0, 2)
        Me.tlpKeypad.Controls.Add(Me.btn_3, 2, 1)
        Me.tlpKeypad.Controls.Add(Me.btn_2, 1, 1)
        Me.tlpKeypad.Controls.Add(Me.btn_1, 0, 1)
        Me.tlpKeypad.Controls.Add(Me.txtValue, 0, 0)
        Me.tlpKeypad.Location = New System.Drawing.Point(4, 4)
        Me.tlpKeypad.Margin = New System.Windows.Forms.Padding(6)
        Me.tlpKeypad.Name = "tlpKeypad"
        Me.tlpKeypad.RowCount = 6
        Me.tlpKeypad.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpKeypad.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpKeypad.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpKeypad.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpKeypad.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpKeypad.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpKeypad.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpKeypad.Size = New System.Drawing.Size(285, 419)
        Me.tlpKeypad.TabIndex = 0
        '
        'btn_Enter
        '
        Me.tlpKeypad.SetColumnSpan(Me.btn_Enter, 3)
        Me.btn_Enter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_Enter.ForeColor = System.Drawing.Color.Green
        Me.btn_Enter.Location = New System.Drawing.Point(6, 349)
        Me.btn_Enter.Margin = New System.Windows.Forms.Padding(6)
        Me.btn_Enter.Name = "btn_Enter"
        Me.btn_Enter.Size = New System.Drawing.Size(273, 64)
        Me.btn_Enter.TabIndex = 13
        Me.btn_Enter.Text = "&Enter"
        Me.btn_Enter.UseVisualStyleBackColor = True
        '
        'btn_DP
        '
        Me.btn_DP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_DP.Location = New System.Drawing.Point(195, 273)
        Me.btn_DP.Margin = New System.Windows.Forms.Padding(6)
        Me.btn_DP.Name = "btn_DP"
        Me.btn_DP.Size = New System.Drawing.Size(84, 64)
        Me.btn_DP.TabIndex = 12
        Me.btn_DP.Text = "."
        Me.btn_DP.UseVisualStyleBackColor = True
        '
        'btn_0
        '
        Me.btn_0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_0.Location = New System.Drawing.Point(100, 273)
        Me.btn_0.Margin = New System.Windows.Forms.Padding(6)
        Me.btn_0.Name = "btn_0"
        Me.btn_0.Size = New System.Drawing.Size(83, 64)
        Me.btn_0.TabIndex = 11
        Me.btn_0.Text = "0"
        Me.btn_0.UseVisualStyleBackColor = True
        '
        'btn_Del
        '
        Me.btn_Del.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_Del.ForeColor = System.Drawing.Color.Maroon
        Me.btn_Del.Location = New System.Drawing.Point(6, 273)
        Me.btn_Del.Margin = New System.Windows.Forms.Padding(6)
        Me.btn_Del.Name = "btn_Del"
        Me.btn_Del.Size = New System.Drawing.Size(82, 64)
        Me.btn_Del.TabIndex = 10
        Me.btn_Del.Text = "C"
        Me.btn_Del.UseVisualStyleBackColor = True
        '
        'btn_9
        '
        Me.btn_9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_9.Location = New System.Drawing.Point(195, 197)
        Me.btn_9.Margin = New System.Windows.Forms.Padding(6)
        Me.btn_9.Name = "btn_9"
        Me.btn_9.Size = New System.Drawing.Size(84, 64)
        Me.btn_9.TabIndex = 9
        Me.btn_9.Text = "9"
        Me.btn_9.UseVisualStyleBackColor = True
        '
        'btn_8
        '
        Me.btn_8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_8.Location = New System.Drawing.Point(100, 197)
        Me.btn_8.Margin = New System.Windows.Forms.Padding(6)
        Me.btn_8.Name = "btn_8"
        Me.btn_8.Size = New System.Drawing.Size(83, 64)
        Me.btn_8.TabIndex = 8
        Me.btn_8.Text = "8"
        Me.btn_8.UseVisualStyleBackColor = True
        '
        'btn_7
        '
        Me.btn_7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_7.Location = New System.Drawing.Point(6, 197)
        Me.btn_7.Margin = New System.Windows.Forms.Padding(6)
        Me.btn_7.Name = "btn_7"
        Me.btn_7.Size = New System.Drawing.Size(82, 64)
        Me.btn_7.TabIndex = 7
        Me.btn_7.Text = "7"
        Me.btn_7.UseVisualStyleBackColor = True
        '
        'btn_6
        '
        Me.btn_6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_6.Location = New System.Drawing.Point(195, 121)
        Me.btn_6.Margin = New System.Windows.Forms.Padding(6)
        Me.btn_6.Name = "btn_6"
        Me.btn_6.Size = New System.Drawing.Size(84, 64)
        Me.btn_6.TabIndex = 6
        Me.btn_6.Text = "6"
        Me.btn_6.UseVisualStyleBackColor = True
        '
        'btn_5
        '
        Me.btn_5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_5.Location = New System.Drawing.Point(100, 121)
        Me.btn_5.Margin = New System.Windows.Forms.Padding(6)
        Me.btn_5.Name = "btn_5"
        Me.btn_5.Size = New System.Drawing.Size(83, 64)
        Me.btn_5.TabIndex = 5
        Me.btn_5.Text = "5"
        Me.btn_5.UseVisualStyleBackColor = True
        '
        'btn_4
        '
        Me.btn_4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_4.Location = New System.Drawing.Point(6, 121)
        Me.btn_4.Margin = New System.Windows.Forms.Padding(6)
        Me.btn_4.Name = "btn_4"
        Me.btn_4.Size = New System.Drawing.Size(82, 64)
        Me.btn_4.TabIndex = 4
        Me.btn_4.Text = "4"
        Me.btn_4.UseVisualStyleBackColor = True
        '
        'btn_3
        '
        Me.btn_3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_3.Location = New System.Drawing.Point(195, 45)
        Me.btn_3.Margin = New System.Windows.Forms.Padding(6)
        Me.btn_3.Name = "btn_3"
        Me.btn_3.Size = New System.Drawing.Size(84, 64)
        Me.btn_3.TabIndex = 2
        Me.btn_3.Text = "3"
        Me.btn_3.UseVisualStyleBackColor = True
        '
        'btn_2
        '
        Me.btn_2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_2.Location = New System.Drawing.Point(100, 45)
        Me.btn_2.Margin = New System.Windows.Forms.Padding(6)
        Me.btn_2.Name = "btn_2"
        Me.btn_2.Size = New System.Drawing.Size(83, 64)
        Me.btn_2.TabIndex = 1
        Me.btn_2.Text = "2"
        Me.btn_2.UseVisualStyleBackColor = True
        '
        'btn_1
        '
        Me.btn_1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_1.Location = New System.Drawing.Point(6, 45)
        Me.btn_1.Margin = New System.Windows.Forms.Padding(6)
        Me.btn_1.Name = "btn_1"
        Me.btn_1.Size = New System.Drawing.Size(82, 64)
        Me.btn_1.TabIndex = 0
        Me.btn_1.Text = "1"
        Me.btn_1.UseVisualStyleBackColor = True
        '
        'txtValue
        '
        Me.tlpKeypad.SetColumnSpan(Me.txtValue, 3)
        Me.txtValue.Location = New System.Drawing.Point(3, 3)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(279, 33)
        Me.txtValue.TabIndex = 14
        '
        'frmNumberPad
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(13.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(291, 426)
        Me.Controls.Add(Me.tlpKeypad)
        Me.Font = New System.Drawing.Font("Verdana", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNumberPad"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Number Keypad"
        Me.tlpKeypad.ResumeLayout(False)
        Me.tlpKeypad.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btn_1 As System.Windows.Forms.Button
    Friend WithEvents btn_3 As System.Windows.Forms.Button
    Friend WithEvents btn_2 As System.Windows.Forms.Button
    Public WithEvents tlpKeypad As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btn_4 As System.Windows.Forms.Button
    Friend WithEvents btn_Enter As System.Windows.Forms.Button
    Friend WithEvents btn_DP As System.Windows.Forms.Button
    Friend WithEvents btn_0 As System.Windows.Forms.Button
    Friend WithEvents btn_Del As System.Windows.Forms.Button
    Friend WithEvents btn_9 As System.Windows.Forms.Button
    Friend WithEvents btn_8 As System.Windows.Forms.Button
    Friend WithEvents btn_7 As System.Windows.Forms.Button
    Friend WithEvents btn_6 As System.Windows.Forms.Button
    Friend WithEvents btn_5 As System.Windows.Forms.Button
    Public WithEvents txtValue As System.Windows.Forms.TextBox
End Class

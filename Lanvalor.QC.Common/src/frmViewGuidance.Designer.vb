<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewGuidance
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewGuidance))
        Me.browser = New System.Windows.Forms.WebBrowser
        Me.txtGuidance = New System.Windows.Forms.TextBox
        Me.splGuidance = New System.Windows.Forms.SplitContainer
        Me.btnClose = New System.Windows.Forms.Button
        Me.tlpGuidance = New System.Windows.Forms.TableLayoutPanel
        Me.splGuidance.Panel1.SuspendLayout()
        Me.splGuidance.Panel2.SuspendLayout()
        Me.splGuidance.SuspendLayout()
        Me.tlpGuidance.SuspendLayout()
        Me.SuspendLayout()
        '
        'browser
        '
        Me.browser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.browser.Location = New System.Drawing.Point(0, 0)
        Me.browser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.browser.Name = "browser"
        Me.browser.Size = New System.Drawing.Size(578, 484)
        Me.browser.TabIndex = 0
        '
        'txtGuidance
        '
        Me.txtGuidance.BackColor = System.Drawing.SystemColors.Info
        Me.txtGuidance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtGuidance.Location = New System.Drawing.Point(0, 0)
        Me.txtGuidance.Multiline = True
        Me.txtGuidance.Name = "txtGuidance"
        Me.txtGuidance.ReadOnly = True
        Me.txtGuidance.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtGuidance.Size = New System.Drawing.Size(192, 484)
        Me.txtGuidance.TabIndex = 0
        '
        'splGuidance
        '
        Me.splGuidance.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.splGuidance.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.splGuidance.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tlpGuidance.SetColumnSpan(Me.splGuidance, 2)
        Me.splGuidance.Location = New System.Drawing.Point(3, 3)
        Me.splGuidance.Name = "splGuidance"
        '
        'splGuidance.Panel1
        '
        Me.splGuidance.Panel1.Controls.Add(Me.txtGuidance)
        '
        'splGuidance.Panel2
        '
        Me.splGuidance.Panel2.Controls.Add(Me.browser)
        Me.splGuidance.Size = New System.Drawing.Size(780, 486)
        Me.splGuidance.SplitterDistance = 194
        Me.splGuidance.SplitterWidth = 6
        Me.splGuidance.TabIndex = 2
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(671, 495)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(112, 32)
        Me.btnClose.TabIndex = 8
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'tlpGuidance
        '
        Me.tlpGuidance.ColumnCount = 2
        Me.tlpGuidance.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 85.0!))
        Me.tlpGuidance.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.tlpGuidance.Controls.Add(Me.btnClose, 1, 1)
        Me.tlpGuidance.Controls.Add(Me.splGuidance, 0, 0)
        Me.tlpGuidance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpGuidance.Location = New System.Drawing.Point(0, 0)
        Me.tlpGuidance.Name = "tlpGuidance"
        Me.tlpGuidance.RowCount = 2
        Me.tlpGuidance.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 93.0!))
        Me.tlpGuidance.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.0!))
        Me.tlpGuidance.Size = New System.Drawing.Size(786, 530)
        Me.tlpGuidance.TabIndex = 9
        '
        'frmViewGuidance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(786, 530)
        Me.Controls.Add(Me.tlpGuidance)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmViewGuidance"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "View Guidance"
        Me.splGuidance.Panel1.ResumeLayout(False)
        Me.splGuidance.Panel1.PerformLayout()
        Me.splGuidance.Panel2.ResumeLayout(False)
        Me.splGuidance.ResumeLayout(False)
        Me.tlpGuidance.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents browser As System.Windows.Forms.WebBrowser
    Friend WithEvents txtGuidance As System.Windows.Forms.TextBox
    Friend WithEvents splGuidance As System.Windows.Forms.SplitContainer
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents tlpGuidance As System.Windows.Forms.TableLayoutPanel
End Class

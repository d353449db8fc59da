<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSync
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSync))
        Me.pbarSync = New System.Windows.Forms.ProgressBar()
        Me.txtSyncLog = New System.Windows.Forms.TextBox()
        Me.tlpSync = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpSync.SuspendLayout()
        Me.SuspendLayout()
        '
        'pbarSync
        '
        Me.pbarSync.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.tlpSync.SetColumnSpan(Me.pbarSync, 3)
        Me.pbarSync.Location = New System.Drawing.Point(6, 391)
        Me.pbarSync.Margin = New System.Windows.Forms.Padding(6)
        Me.pbarSync.Name = "pbarSync"
        Me.pbarSync.Size = New System.Drawing.Size(802, 46)
        Me.pbarSync.TabIndex = 3
        '
        'txtSyncLog
        '
        Me.txtSyncLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSyncLog.BackColor = System.Drawing.SystemColors.Info
        Me.tlpSync.SetColumnSpan(Me.txtSyncLog, 3)
        Me.txtSyncLog.Location = New System.Drawing.Point(6, 6)
        Me.txtSyncLog.Margin = New System.Windows.Forms.Padding(6)
        Me.txtSyncLog.Multiline = True
        Me.txtSyncLog.Name = "txtSyncLog"
        Me.txtSyncLog.ReadOnly = True
        Me.txtSyncLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSyncLog.Size = New System.Drawing.Size(802, 372)
        Me.txtSyncLog.TabIndex = 2
        '
        'tlpSync
        '
        Me.tlpSync.ColumnCount = 3
        Me.tlpSync.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpSync.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.tlpSync.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpSync.Controls.Add(Me.pbarSync, 0, 2)
        Me.tlpSync.Controls.Add(Me.txtSyncLog, 0, 1)
        Me.tlpSync.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpSync.Location = New System.Drawing.Point(0, 0)
        Me.tlpSync.Margin = New System.Windows.Forms.Padding(6)
        Me.tlpSync.Name = "tlpSync"
        Me.tlpSync.RowCount = 3
        Me.tlpSync.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpSync.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpSync.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.tlpSync.Size = New System.Drawing.Size(814, 445)
        Me.tlpSync.TabIndex = 6
        '
        'frmSync
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(13.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(814, 445)
        Me.Controls.Add(Me.tlpSync)
        Me.Font = New System.Drawing.Font("Verdana", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSync"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lanvalor QC Data Sync"
        Me.tlpSync.ResumeLayout(False)
        Me.tlpSync.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pbarSync As System.Windows.Forms.ProgressBar
    Friend WithEvents txtSyncLog As System.Windows.Forms.TextBox
    Friend WithEvents tlpSync As System.Windows.Forms.TableLayoutPanel
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCorrectiveActionUpdate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCorrectiveActionUpdate))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblComments = New System.Windows.Forms.Label()
        Me.cboStatus = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblActionTaken = New System.Windows.Forms.Label()
        Me.txtActionTaken = New System.Windows.Forms.TextBox()
        Me.txtComments = New System.Windows.Forms.TextBox()
        Me.tsAdmin = New System.Windows.Forms.ToolStrip()
        Me.tbtnSave = New System.Windows.Forms.ToolStripButton()
        Me.tbtnSaveClose = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.tbtnClose = New System.Windows.Forms.ToolStripButton()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.cboStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tsAdmin.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 19.43262!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 80.56738!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblComments, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.cboStatus, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStatus, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblActionTaken, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.txtActionTaken, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.txtComments, 1, 2)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 41)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(874, 507)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'lblComments
        '
        Me.lblComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblComments.AutoSize = True
        Me.lblComments.BackColor = System.Drawing.Color.Transparent
        Me.lblComments.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComments.Location = New System.Drawing.Point(3, 273)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.Size = New System.Drawing.Size(163, 234)
        Me.lblComments.TabIndex = 6
        Me.lblComments.Text = "Comments"
        Me.lblComments.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboStatus
        '
        Me.cboStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboStatus.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboStatus.Location = New System.Drawing.Point(172, 3)
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(699, 33)
        Me.cboStatus.TabIndex = 3
        Me.cboStatus.Tag = "CAStatusID"
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblStatus.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(3, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(163, 39)
        Me.lblStatus.TabIndex = 2
        Me.lblStatus.Text = "Status"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblActionTaken
        '
        Me.lblActionTaken.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblActionTaken.AutoSize = True
        Me.lblActionTaken.BackColor = System.Drawing.Color.Transparent
        Me.lblActionTaken.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActionTaken.Location = New System.Drawing.Point(3, 39)
        Me.lblActionTaken.Name = "lblActionTaken"
        Me.lblActionTaken.Size = New System.Drawing.Size(163, 234)
        Me.lblActionTaken.TabIndex = 4
        Me.lblActionTaken.Text = "Action taken"
        Me.lblActionTaken.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtActionTaken
        '
        Me.txtActionTaken.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtActionTaken.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtActionTaken.Location = New System.Drawing.Point(172, 42)
        Me.txtActionTaken.Multiline = True
        Me.txtActionTaken.Name = "txtActionTaken"
        Me.txtActionTaken.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtActionTaken.Size = New System.Drawing.Size(699, 228)
        Me.txtActionTaken.TabIndex = 5
        Me.txtActionTaken.Tag = "ActionTaken"
        '
        'txtComments
        '
        Me.txtComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtComments.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComments.Location = New System.Drawing.Point(172, 276)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComments.Size = New System.Drawing.Size(699, 228)
        Me.txtComments.TabIndex = 7
        Me.txtComments.Tag = "Comments"
        '
        'tsAdmin
        '
        Me.tsAdmin.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsAdmin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbtnSave, Me.tbtnSaveClose, Me.toolStripSeparator, Me.tbtnClose})
        Me.tsAdmin.Location = New System.Drawing.Point(0, 0)
        Me.tsAdmin.Name = "tsAdmin"
        Me.tsAdmin.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.tsAdmin.ShowItemToolTips = False
        Me.tsAdmin.Size = New System.Drawing.Size(874, 30)
        Me.tsAdmin.TabIndex = 1
        '
        'tbtnSave
        '
        Me.tbtnSave.ForeColor = System.Drawing.Color.Black
        Me.tbtnSave.Image = CType(resources.GetObject("tbtnSave.Image"), System.Drawing.Image)
        Me.tbtnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnSave.Name = "tbtnSave"
        Me.tbtnSave.Size = New System.Drawing.Size(76, 27)
        Me.tbtnSave.Text = "&Save"
        '
        'tbtnSaveClose
        '
        Me.tbtnSaveClose.ForeColor = System.Drawing.Color.Black
        Me.tbtnSaveClose.Image = CType(resources.GetObject("tbtnSaveClose.Image"), System.Drawing.Image)
        Me.tbtnSaveClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnSaveClose.Name = "tbtnSaveClose"
        Me.tbtnSaveClose.Size = New System.Drawing.Size(156, 27)
        Me.tbtnSaveClose.Text = "Sa&ve && Close"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 30)
        '
        'tbtnClose
        '
        Me.tbtnClose.ForeColor = System.Drawing.Color.Black
        Me.tbtnClose.Image = My.Resources.Icons.top_close
        Me.tbtnClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnClose.Name = "tbtnClose"
        Me.tbtnClose.Size = New System.Drawing.Size(82, 27)
        Me.tbtnClose.Text = "&Close"
        '
        'frmCorrectiveActionUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(874, 549)
        Me.Controls.Add(Me.tsAdmin)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCorrectiveActionUpdate"
        Me.Text = "Corrective Action Update"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.cboStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tsAdmin.ResumeLayout(False)
        Me.tsAdmin.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cboStatus As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblActionTaken As System.Windows.Forms.Label
    Public WithEvents txtActionTaken As System.Windows.Forms.TextBox
    Friend WithEvents lblComments As System.Windows.Forms.Label
    Public WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents tsAdmin As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnSaveClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnClose As System.Windows.Forms.ToolStripButton
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAttachments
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAttachments))
        Me.tsAdmin = New System.Windows.Forms.ToolStrip()
        Me.tbtnNew = New System.Windows.Forms.ToolStripButton()
        Me.tbtnSave = New System.Windows.Forms.ToolStripButton()
        Me.tbtnView = New System.Windows.Forms.ToolStripButton()
        Me.tbtnDelete = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.tbtnClose = New System.Windows.Forms.ToolStripButton()
        Me.gridAttachment = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.tsAdmin.SuspendLayout()
        CType(Me.gridAttachment, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsAdmin
        '
        Me.tsAdmin.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsAdmin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbtnNew, Me.tbtnSave, Me.tbtnView, Me.tbtnDelete, Me.toolStripSeparator, Me.tbtnClose})
        Me.tsAdmin.Location = New System.Drawing.Point(0, 0)
        Me.tsAdmin.Name = "tsAdmin"
        Me.tsAdmin.ShowItemToolTips = False
        Me.tsAdmin.Size = New System.Drawing.Size(620, 25)
        Me.tsAdmin.TabIndex = 7
        '
        'tbtnNew
        '
        Me.tbtnNew.ForeColor = System.Drawing.Color.Black
        Me.tbtnNew.Image = My.Resources.Icons.top_new
        Me.tbtnNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnNew.Name = "tbtnNew"
        Me.tbtnNew.Size = New System.Drawing.Size(68, 22)
        Me.tbtnNew.Text = "&New"
        '
        'tbtnSave
        '
        Me.tbtnSave.ForeColor = System.Drawing.Color.Black
        Me.tbtnSave.Image = CType(resources.GetObject("tbtnSave.Image"), System.Drawing.Image)
        Me.tbtnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnSave.Name = "tbtnSave"
        Me.tbtnSave.Size = New System.Drawing.Size(71, 22)
        Me.tbtnSave.Text = "&Save"
        Me.tbtnSave.Visible = False
        '
        'tbtnView
        '
        Me.tbtnView.ForeColor = System.Drawing.Color.Black
        Me.tbtnView.Image = CType(resources.GetObject("tbtnView.Image"), System.Drawing.Image)
        Me.tbtnView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnView.Name = "tbtnView"
        Me.tbtnView.Size = New System.Drawing.Size(178, 22)
        Me.tbtnView.Text = "&View Attachment"
        '
        'tbtnDelete
        '
        Me.tbtnDelete.ForeColor = System.Drawing.Color.Black
        Me.tbtnDelete.Image = CType(resources.GetObject("tbtnDelete.Image"), System.Drawing.Image)
        Me.tbtnDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnDelete.Name = "tbtnDelete"
        Me.tbtnDelete.Size = New System.Drawing.Size(85, 22)
        Me.tbtnDelete.Text = "&Delete"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'tbtnClose
        '
        Me.tbtnClose.ForeColor = System.Drawing.Color.Black
        Me.tbtnClose.Image = My.Resources.Icons.top_close
        Me.tbtnClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnClose.Name = "tbtnClose"
        Me.tbtnClose.Size = New System.Drawing.Size(75, 22)
        Me.tbtnClose.Text = "&Close"
        '
        'gridAttachment
        '
        Me.gridAttachment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gridAttachment.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridAttachment.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridAttachment.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridAttachment.DisplayLayout.MaxColScrollRegions = 1
        Me.gridAttachment.DisplayLayout.MaxRowScrollRegions = 1
        Me.gridAttachment.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridAttachment.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridAttachment.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridAttachment.DisplayLayout.Override.CellPadding = 0
        Me.gridAttachment.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.gridAttachment.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.XPThemed
        Me.gridAttachment.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridAttachment.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridAttachment.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridAttachment.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridAttachment.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridAttachment.Location = New System.Drawing.Point(13, 42)
        Me.gridAttachment.Margin = New System.Windows.Forms.Padding(4)
        Me.gridAttachment.Name = "gridAttachment"
        Me.gridAttachment.Size = New System.Drawing.Size(594, 243)
        Me.gridAttachment.TabIndex = 13
        Me.gridAttachment.Text = "Users"
        '
        'frmAttachments
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(620, 298)
        Me.Controls.Add(Me.gridAttachment)
        Me.Controls.Add(Me.tsAdmin)
        Me.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAttachments"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Attachments"
        Me.tsAdmin.ResumeLayout(False)
        Me.tsAdmin.PerformLayout()
        CType(Me.gridAttachment, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsAdmin As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents gridAttachment As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tbtnView As System.Windows.Forms.ToolStripButton
End Class

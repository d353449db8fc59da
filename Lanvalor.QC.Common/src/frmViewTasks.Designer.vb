<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewTasks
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewTasks))
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance108 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.tsView = New System.Windows.Forms.ToolStrip()
        Me.tbtnRefresh = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.tbtnClose = New System.Windows.Forms.ToolStripButton()
        Me.tlpTasks = New System.Windows.Forms.TableLayoutPanel()
        Me.gridTasks = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.cboView = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.tsView.SuspendLayout()
        Me.tlpTasks.SuspendLayout()
        CType(Me.gridTasks, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsView
        '
        Me.tsView.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbtnRefresh, Me.ToolStripSeparator, Me.tbtnClose})
        Me.tsView.Location = New System.Drawing.Point(0, 0)
        Me.tsView.Name = "tsView"
        Me.tsView.ShowItemToolTips = False
        Me.tsView.Size = New System.Drawing.Size(570, 25)
        Me.tsView.TabIndex = 10
        '
        'tbtnRefresh
        '
        Me.tbtnRefresh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tbtnRefresh.Image = CType(resources.GetObject("tbtnRefresh.Image"), System.Drawing.Image)
        Me.tbtnRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnRefresh.Name = "tbtnRefresh"
        Me.tbtnRefresh.Size = New System.Drawing.Size(77, 22)
        Me.tbtnRefresh.Text = "&Refresh"
        '
        'ToolStripSeparator
        '
        Me.ToolStripSeparator.Name = "ToolStripSeparator"
        Me.ToolStripSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'tbtnClose
        '
        Me.tbtnClose.ForeColor = System.Drawing.Color.Black
        Me.tbtnClose.Image = My.Resources.Icons.top_close
        Me.tbtnClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnClose.Name = "tbtnClose"
        Me.tbtnClose.Size = New System.Drawing.Size(62, 22)
        Me.tbtnClose.Text = "&Close"
        '
        'tlpTasks
        '
        Me.tlpTasks.ColumnCount = 1
        Me.tlpTasks.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpTasks.Controls.Add(Me.gridTasks, 0, 1)
        Me.tlpTasks.Controls.Add(Me.cboView, 0, 0)
        Me.tlpTasks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpTasks.Location = New System.Drawing.Point(0, 25)
        Me.tlpTasks.Name = "tlpTasks"
        Me.tlpTasks.RowCount = 2
        Me.tlpTasks.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpTasks.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpTasks.Size = New System.Drawing.Size(570, 329)
        Me.tlpTasks.TabIndex = 11
        '
        'gridTasks
        '
        Me.gridTasks.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance29.BackColor = System.Drawing.SystemColors.Window
        Appearance29.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridTasks.DisplayLayout.Appearance = Appearance29
        Me.gridTasks.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridTasks.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance30.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance30.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance30.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance30.BorderColor = System.Drawing.SystemColors.Window
        Me.gridTasks.DisplayLayout.GroupByBox.Appearance = Appearance30
        Appearance31.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridTasks.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance31
        Me.gridTasks.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance1.BackColor2 = System.Drawing.SystemColors.Control
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance1.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridTasks.DisplayLayout.GroupByBox.PromptAppearance = Appearance1
        Me.gridTasks.DisplayLayout.MaxColScrollRegions = 1
        Me.gridTasks.DisplayLayout.MaxRowScrollRegions = 1
        Appearance2.BackColor = System.Drawing.SystemColors.Window
        Appearance2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridTasks.DisplayLayout.Override.ActiveCellAppearance = Appearance2
        Appearance3.BackColor = System.Drawing.SystemColors.Highlight
        Appearance3.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridTasks.DisplayLayout.Override.ActiveRowAppearance = Appearance3
        Me.gridTasks.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridTasks.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance5.BackColor = System.Drawing.SystemColors.Window
        Me.gridTasks.DisplayLayout.Override.CardAreaAppearance = Appearance5
        Appearance6.BorderColor = System.Drawing.Color.Silver
        Appearance6.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridTasks.DisplayLayout.Override.CellAppearance = Appearance6
        Me.gridTasks.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridTasks.DisplayLayout.Override.CellPadding = 0
        Appearance108.BackColor = System.Drawing.SystemColors.Control
        Appearance108.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance108.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance108.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance108.BorderColor = System.Drawing.SystemColors.Window
        Me.gridTasks.DisplayLayout.Override.GroupByRowAppearance = Appearance108
        Appearance4.TextHAlignAsString = "Left"
        Me.gridTasks.DisplayLayout.Override.HeaderAppearance = Appearance4
        Me.gridTasks.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.gridTasks.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance7.BackColor = System.Drawing.SystemColors.Window
        Appearance7.BorderColor = System.Drawing.Color.Silver
        Me.gridTasks.DisplayLayout.Override.RowAppearance = Appearance7
        Me.gridTasks.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance11.BackColor = System.Drawing.SystemColors.ControlLight
        Me.gridTasks.DisplayLayout.Override.TemplateAddRowAppearance = Appearance11
        Me.gridTasks.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridTasks.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridTasks.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridTasks.Location = New System.Drawing.Point(3, 31)
        Me.gridTasks.Name = "gridTasks"
        Me.gridTasks.Size = New System.Drawing.Size(564, 295)
        Me.gridTasks.TabIndex = 1
        '
        'cboView
        '
        Me.cboView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboView.Location = New System.Drawing.Point(3, 3)
        Me.cboView.Name = "cboView"
        Me.cboView.Size = New System.Drawing.Size(564, 22)
        Me.cboView.TabIndex = 0
        '
        'frmViewTasks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(570, 354)
        Me.Controls.Add(Me.tlpTasks)
        Me.Controls.Add(Me.tsView)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmViewTasks"
        Me.Text = "View Tasks"
        Me.tsView.ResumeLayout(False)
        Me.tsView.PerformLayout()
        Me.tlpTasks.ResumeLayout(False)
        Me.tlpTasks.PerformLayout()
        CType(Me.gridTasks, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsView As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlpTasks As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents gridTasks As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents cboView As Infragistics.Win.UltraWinEditors.UltraComboEditor

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewHotsheet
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewHotsheet))
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.tsView = New System.Windows.Forms.ToolStrip()
        Me.tbtnRefresh = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.tbtnClose = New System.Windows.Forms.ToolStripButton()
        Me.tlpView = New System.Windows.Forms.TableLayoutPanel()
        Me.radChanges = New System.Windows.Forms.RadioButton()
        Me.gridView = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.radCurrent = New System.Windows.Forms.RadioButton()
        Me.lblDays = New System.Windows.Forms.Label()
        Me.numDays = New System.Windows.Forms.NumericUpDown()
        Me.tsView.SuspendLayout()
        Me.tlpView.SuspendLayout()
        CType(Me.gridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsView
        '
        Me.tsView.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbtnRefresh, Me.ToolStripSeparator, Me.tbtnClose})
        Me.tsView.Location = New System.Drawing.Point(0, 0)
        Me.tsView.Name = "tsView"
        Me.tsView.ShowItemToolTips = False
        Me.tsView.Size = New System.Drawing.Size(679, 25)
        Me.tsView.TabIndex = 11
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
        Me.tbtnClose.ForeColor = System.Drawing.Color.Maroon
        Me.tbtnClose.Image = CType(resources.GetObject("tbtnClose.Image"), System.Drawing.Image)
        Me.tbtnClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnClose.Name = "tbtnClose"
        Me.tbtnClose.Size = New System.Drawing.Size(62, 22)
        Me.tbtnClose.Text = "&Close"
        '
        'tlpView
        '
        Me.tlpView.ColumnCount = 4
        Me.tlpView.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpView.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpView.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpView.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpView.Controls.Add(Me.radChanges, 1, 0)
        Me.tlpView.Controls.Add(Me.gridView, 0, 1)
        Me.tlpView.Controls.Add(Me.radCurrent, 0, 0)
        Me.tlpView.Controls.Add(Me.lblDays, 3, 0)
        Me.tlpView.Controls.Add(Me.numDays, 2, 0)
        Me.tlpView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpView.Location = New System.Drawing.Point(0, 25)
        Me.tlpView.Name = "tlpView"
        Me.tlpView.RowCount = 2
        Me.tlpView.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpView.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpView.Size = New System.Drawing.Size(679, 299)
        Me.tlpView.TabIndex = 12
        '
        'radChanges
        '
        Me.radChanges.AutoSize = True
        Me.radChanges.Location = New System.Drawing.Point(164, 3)
        Me.radChanges.Name = "radChanges"
        Me.radChanges.Size = New System.Drawing.Size(145, 17)
        Me.radChanges.TabIndex = 3
        Me.radChanges.TabStop = True
        Me.radChanges.Text = "Show changes in last"
        Me.radChanges.UseVisualStyleBackColor = True
        '
        'gridView
        '
        Me.gridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpView.SetColumnSpan(Me.gridView, 4)
        Appearance2.BackColor = System.Drawing.SystemColors.Window
        Appearance2.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridView.DisplayLayout.Appearance = Appearance2
        Me.gridView.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridView.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance1.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance1.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance1.BorderColor = System.Drawing.SystemColors.Window
        Me.gridView.DisplayLayout.GroupByBox.Appearance = Appearance1
        Appearance3.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridView.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance3
        Me.gridView.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance4.BackColor2 = System.Drawing.SystemColors.Control
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance4.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridView.DisplayLayout.GroupByBox.PromptAppearance = Appearance4
        Me.gridView.DisplayLayout.MaxColScrollRegions = 1
        Me.gridView.DisplayLayout.MaxRowScrollRegions = 1
        Appearance9.BackColor = System.Drawing.SystemColors.Window
        Appearance9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridView.DisplayLayout.Override.ActiveCellAppearance = Appearance9
        Appearance11.BackColor = System.Drawing.SystemColors.Highlight
        Appearance11.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridView.DisplayLayout.Override.ActiveRowAppearance = Appearance11
        Me.gridView.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridView.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance7.BackColor = System.Drawing.SystemColors.Window
        Me.gridView.DisplayLayout.Override.CardAreaAppearance = Appearance7
        Appearance6.BorderColor = System.Drawing.Color.Silver
        Appearance6.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridView.DisplayLayout.Override.CellAppearance = Appearance6
        Me.gridView.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridView.DisplayLayout.Override.CellPadding = 0
        Appearance10.BackColor = System.Drawing.SystemColors.Control
        Appearance10.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance10.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance10.BorderColor = System.Drawing.SystemColors.Window
        Me.gridView.DisplayLayout.Override.GroupByRowAppearance = Appearance10
        Appearance5.TextHAlignAsString = "Left"
        Me.gridView.DisplayLayout.Override.HeaderAppearance = Appearance5
        Me.gridView.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.gridView.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance8.BackColor = System.Drawing.SystemColors.Window
        Appearance8.BorderColor = System.Drawing.Color.Silver
        Me.gridView.DisplayLayout.Override.RowAppearance = Appearance8
        Me.gridView.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance12.BackColor = System.Drawing.SystemColors.ControlLight
        Me.gridView.DisplayLayout.Override.TemplateAddRowAppearance = Appearance12
        Me.gridView.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridView.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridView.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridView.Location = New System.Drawing.Point(3, 30)
        Me.gridView.Name = "gridView"
        Me.gridView.Size = New System.Drawing.Size(673, 267)
        Me.gridView.TabIndex = 1
        '
        'radCurrent
        '
        Me.radCurrent.AutoSize = True
        Me.radCurrent.Location = New System.Drawing.Point(3, 3)
        Me.radCurrent.Name = "radCurrent"
        Me.radCurrent.Size = New System.Drawing.Size(155, 17)
        Me.radCurrent.TabIndex = 2
        Me.radCurrent.TabStop = True
        Me.radCurrent.Text = "Show current Hotsheet"
        Me.radCurrent.UseVisualStyleBackColor = True
        '
        'lblDays
        '
        Me.lblDays.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDays.Location = New System.Drawing.Point(379, 0)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.Size = New System.Drawing.Size(143, 27)
        Me.lblDays.TabIndex = 4
        Me.lblDays.Text = "days"
        Me.lblDays.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numDays
        '
        Me.numDays.Location = New System.Drawing.Point(315, 3)
        Me.numDays.Name = "numDays"
        Me.numDays.Size = New System.Drawing.Size(58, 21)
        Me.numDays.TabIndex = 5
        '
        'frmViewHotsheet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(679, 324)
        Me.Controls.Add(Me.tlpView)
        Me.Controls.Add(Me.tsView)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmViewHotsheet"
        Me.Text = "View Hotsheet"
        Me.tsView.ResumeLayout(False)
        Me.tsView.PerformLayout()
        Me.tlpView.ResumeLayout(False)
        Me.tlpView.PerformLayout()
        CType(Me.gridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsView As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlpView As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents gridView As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents radCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents radChanges As System.Windows.Forms.RadioButton
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents numDays As System.Windows.Forms.NumericUpDown
End Class

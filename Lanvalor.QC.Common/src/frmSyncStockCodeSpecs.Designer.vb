<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSyncStockCodeSpecs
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSyncStockCodeSpecs))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.tsAdmin = New System.Windows.Forms.ToolStrip()
        Me.tbtnSave = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.tbtnClose = New System.Windows.Forms.ToolStripButton()
        Me.tbcOfflineSpec = New System.Windows.Forms.TabControl()
        Me.tabSelect = New System.Windows.Forms.TabPage()
        Me.tlpStockCodes = New System.Windows.Forms.TableLayoutPanel()
        Me.cboStockCodeLevel = New System.Windows.Forms.ComboBox()
        Me.lblSelectLevel = New System.Windows.Forms.Label()
        Me.tvStockCode = New System.Windows.Forms.TreeView()
        Me.tabStatus = New System.Windows.Forms.TabPage()
        Me.gridStatus = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.tsAdmin.SuspendLayout()
        Me.tbcOfflineSpec.SuspendLayout()
        Me.tabSelect.SuspendLayout()
        Me.tlpStockCodes.SuspendLayout()
        Me.tabStatus.SuspendLayout()
        CType(Me.gridStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsAdmin
        '
        Me.tsAdmin.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsAdmin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbtnSave, Me.toolStripSeparator, Me.tbtnClose})
        Me.tsAdmin.Location = New System.Drawing.Point(0, 0)
        Me.tsAdmin.Name = "tsAdmin"
        Me.tsAdmin.ShowItemToolTips = False
        Me.tsAdmin.Size = New System.Drawing.Size(593, 25)
        Me.tsAdmin.TabIndex = 9
        '
        'tbtnSave
        '
        Me.tbtnSave.ForeColor = System.Drawing.Color.MidnightBlue
        Me.tbtnSave.Image = CType(resources.GetObject("tbtnSave.Image"), System.Drawing.Image)
        Me.tbtnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnSave.Name = "tbtnSave"
        Me.tbtnSave.Size = New System.Drawing.Size(59, 22)
        Me.tbtnSave.Text = "&Save"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 25)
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
        'tbcOfflineSpec
        '
        Me.tbcOfflineSpec.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcOfflineSpec.Controls.Add(Me.tabSelect)
        Me.tbcOfflineSpec.Controls.Add(Me.tabStatus)
        Me.tbcOfflineSpec.Location = New System.Drawing.Point(12, 28)
        Me.tbcOfflineSpec.Name = "tbcOfflineSpec"
        Me.tbcOfflineSpec.SelectedIndex = 0
        Me.tbcOfflineSpec.Size = New System.Drawing.Size(569, 285)
        Me.tbcOfflineSpec.TabIndex = 10
        '
        'tabSelect
        '
        Me.tabSelect.Controls.Add(Me.tlpStockCodes)
        Me.tabSelect.Location = New System.Drawing.Point(4, 22)
        Me.tabSelect.Name = "tabSelect"
        Me.tabSelect.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSelect.Size = New System.Drawing.Size(561, 259)
        Me.tabSelect.TabIndex = 0
        Me.tabSelect.Text = "Select Stock Codes"
        Me.tabSelect.UseVisualStyleBackColor = True
        '
        'tlpStockCodes
        '
        Me.tlpStockCodes.ColumnCount = 3
        Me.tlpStockCodes.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.tlpStockCodes.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tlpStockCodes.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.tlpStockCodes.Controls.Add(Me.cboStockCodeLevel, 1, 0)
        Me.tlpStockCodes.Controls.Add(Me.lblSelectLevel, 0, 0)
        Me.tlpStockCodes.Controls.Add(Me.tvStockCode, 0, 1)
        Me.tlpStockCodes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpStockCodes.Location = New System.Drawing.Point(3, 3)
        Me.tlpStockCodes.Name = "tlpStockCodes"
        Me.tlpStockCodes.RowCount = 2
        Me.tlpStockCodes.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpStockCodes.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpStockCodes.Size = New System.Drawing.Size(555, 253)
        Me.tlpStockCodes.TabIndex = 0
        '
        'cboStockCodeLevel
        '
        Me.cboStockCodeLevel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboStockCodeLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStockCodeLevel.ItemHeight = 13
        Me.cboStockCodeLevel.Location = New System.Drawing.Point(169, 3)
        Me.cboStockCodeLevel.Name = "cboStockCodeLevel"
        Me.cboStockCodeLevel.Size = New System.Drawing.Size(216, 21)
        Me.cboStockCodeLevel.TabIndex = 14
        Me.cboStockCodeLevel.Tag = ""
        '
        'lblSelectLevel
        '
        Me.lblSelectLevel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSelectLevel.AutoSize = True
        Me.lblSelectLevel.Location = New System.Drawing.Point(3, 0)
        Me.lblSelectLevel.Name = "lblSelectLevel"
        Me.lblSelectLevel.Size = New System.Drawing.Size(160, 27)
        Me.lblSelectLevel.TabIndex = 0
        Me.lblSelectLevel.Text = "Sync at Level"
        Me.lblSelectLevel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tvStockCode
        '
        Me.tvStockCode.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvStockCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvStockCode.CheckBoxes = True
        Me.tlpStockCodes.SetColumnSpan(Me.tvStockCode, 3)
        Me.tvStockCode.Location = New System.Drawing.Point(3, 30)
        Me.tvStockCode.Name = "tvStockCode"
        Me.tvStockCode.Size = New System.Drawing.Size(549, 220)
        Me.tvStockCode.TabIndex = 15
        '
        'tabStatus
        '
        Me.tabStatus.Controls.Add(Me.gridStatus)
        Me.tabStatus.Location = New System.Drawing.Point(4, 22)
        Me.tabStatus.Name = "tabStatus"
        Me.tabStatus.Padding = New System.Windows.Forms.Padding(3)
        Me.tabStatus.Size = New System.Drawing.Size(561, 259)
        Me.tabStatus.TabIndex = 1
        Me.tabStatus.Text = "Spec Status"
        Me.tabStatus.UseVisualStyleBackColor = True
        '
        'gridStatus
        '
        Me.gridStatus.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance1.BackColor = System.Drawing.SystemColors.Window
        Appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridStatus.DisplayLayout.Appearance = Appearance1
        Me.gridStatus.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridStatus.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance2.BorderColor = System.Drawing.SystemColors.Window
        Me.gridStatus.DisplayLayout.GroupByBox.Appearance = Appearance2
        Appearance3.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridStatus.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance3
        Me.gridStatus.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance4.BackColor2 = System.Drawing.SystemColors.Control
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance4.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridStatus.DisplayLayout.GroupByBox.PromptAppearance = Appearance4
        Me.gridStatus.DisplayLayout.MaxColScrollRegions = 1
        Me.gridStatus.DisplayLayout.MaxRowScrollRegions = 1
        Appearance5.BackColor = System.Drawing.SystemColors.Window
        Appearance5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridStatus.DisplayLayout.Override.ActiveCellAppearance = Appearance5
        Appearance6.BackColor = System.Drawing.SystemColors.Highlight
        Appearance6.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridStatus.DisplayLayout.Override.ActiveRowAppearance = Appearance6
        Me.gridStatus.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridStatus.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance7.BackColor = System.Drawing.SystemColors.Window
        Me.gridStatus.DisplayLayout.Override.CardAreaAppearance = Appearance7
        Appearance8.BorderColor = System.Drawing.Color.Silver
        Appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridStatus.DisplayLayout.Override.CellAppearance = Appearance8
        Me.gridStatus.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridStatus.DisplayLayout.Override.CellPadding = 0
        Appearance9.BackColor = System.Drawing.SystemColors.Control
        Appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance9.BorderColor = System.Drawing.SystemColors.Window
        Me.gridStatus.DisplayLayout.Override.GroupByRowAppearance = Appearance9
        Appearance10.TextHAlignAsString = "Left"
        Me.gridStatus.DisplayLayout.Override.HeaderAppearance = Appearance10
        Me.gridStatus.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.gridStatus.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance11.BackColor = System.Drawing.SystemColors.Window
        Appearance11.BorderColor = System.Drawing.Color.Silver
        Me.gridStatus.DisplayLayout.Override.RowAppearance = Appearance11
        Me.gridStatus.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance12.BackColor = System.Drawing.SystemColors.ControlLight
        Me.gridStatus.DisplayLayout.Override.TemplateAddRowAppearance = Appearance12
        Me.gridStatus.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridStatus.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridStatus.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridStatus.Location = New System.Drawing.Point(3, 3)
        Me.gridStatus.Name = "gridStatus"
        Me.gridStatus.Size = New System.Drawing.Size(555, 253)
        Me.gridStatus.TabIndex = 2
        '
        'frmSyncStockCodeSpecs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(593, 325)
        Me.Controls.Add(Me.tbcOfflineSpec)
        Me.Controls.Add(Me.tsAdmin)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmSyncStockCodeSpecs"
        Me.Text = "Sync Spec Stock Codes"
        Me.tsAdmin.ResumeLayout(False)
        Me.tsAdmin.PerformLayout()
        Me.tbcOfflineSpec.ResumeLayout(False)
        Me.tabSelect.ResumeLayout(False)
        Me.tlpStockCodes.ResumeLayout(False)
        Me.tlpStockCodes.PerformLayout()
        Me.tabStatus.ResumeLayout(False)
        CType(Me.gridStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsAdmin As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbcOfflineSpec As System.Windows.Forms.TabControl
    Friend WithEvents tabSelect As System.Windows.Forms.TabPage
    Friend WithEvents tabStatus As System.Windows.Forms.TabPage
    Friend WithEvents tlpStockCodes As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblSelectLevel As System.Windows.Forms.Label
    Friend WithEvents cboStockCodeLevel As System.Windows.Forms.ComboBox
    Friend WithEvents tvStockCode As System.Windows.Forms.TreeView
    Friend WithEvents gridStatus As Infragistics.Win.UltraWinGrid.UltraGrid
End Class

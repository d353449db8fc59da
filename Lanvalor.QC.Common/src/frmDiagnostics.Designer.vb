<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDiagnostics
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDiagnostics))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.tsAdmin = New System.Windows.Forms.ToolStrip
        Me.tcboLog = New System.Windows.Forms.ToolStripComboBox
        Me.tbtnEmail = New System.Windows.Forms.ToolStripButton
        Me.tbtnSave = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.tbtnClose = New System.Windows.Forms.ToolStripButton
        Me.tlpLogs = New System.Windows.Forms.TableLayoutPanel
        Me.gridLog = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.txtDetail = New System.Windows.Forms.TextBox
        Me.tsAdmin.SuspendLayout()
        Me.tlpLogs.SuspendLayout()
        CType(Me.gridLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsAdmin
        '
        Me.tsAdmin.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsAdmin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tcboLog, Me.tbtnEmail, Me.tbtnSave, Me.toolStripSeparator, Me.tbtnClose})
        Me.tsAdmin.Location = New System.Drawing.Point(0, 0)
        Me.tsAdmin.Name = "tsAdmin"
        Me.tsAdmin.ShowItemToolTips = False
        Me.tsAdmin.Size = New System.Drawing.Size(709, 25)
        Me.tsAdmin.TabIndex = 9
        '
        'tcboLog
        '
        Me.tcboLog.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tcboLog.Name = "tcboLog"
        Me.tcboLog.Size = New System.Drawing.Size(200, 25)
        '
        'tbtnEmail
        '
        Me.tbtnEmail.ForeColor = System.Drawing.Color.Green
        Me.tbtnEmail.Image = CType(resources.GetObject("tbtnEmail.Image"), System.Drawing.Image)
        Me.tbtnEmail.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.tbtnEmail.Name = "tbtnEmail"
        Me.tbtnEmail.Size = New System.Drawing.Size(63, 22)
        Me.tbtnEmail.Text = "&Email"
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
        'tlpLogs
        '
        Me.tlpLogs.ColumnCount = 1
        Me.tlpLogs.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpLogs.Controls.Add(Me.gridLog, 0, 0)
        Me.tlpLogs.Controls.Add(Me.txtDetail, 0, 1)
        Me.tlpLogs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpLogs.Location = New System.Drawing.Point(0, 25)
        Me.tlpLogs.Name = "tlpLogs"
        Me.tlpLogs.RowCount = 2
        Me.tlpLogs.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 83.33334!))
        Me.tlpLogs.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlpLogs.Size = New System.Drawing.Size(709, 365)
        Me.tlpLogs.TabIndex = 10
        '
        'gridLog
        '
        Me.gridLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance1.BackColor = System.Drawing.SystemColors.Window
        Appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridLog.DisplayLayout.Appearance = Appearance1
        Me.gridLog.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridLog.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance2.BorderColor = System.Drawing.SystemColors.Window
        Me.gridLog.DisplayLayout.GroupByBox.Appearance = Appearance2
        Appearance3.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridLog.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance3
        Me.gridLog.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance4.BackColor2 = System.Drawing.SystemColors.Control
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance4.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridLog.DisplayLayout.GroupByBox.PromptAppearance = Appearance4
        Me.gridLog.DisplayLayout.MaxColScrollRegions = 1
        Me.gridLog.DisplayLayout.MaxRowScrollRegions = 1
        Appearance5.BackColor = System.Drawing.SystemColors.Window
        Appearance5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridLog.DisplayLayout.Override.ActiveCellAppearance = Appearance5
        Appearance6.BackColor = System.Drawing.SystemColors.Highlight
        Appearance6.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridLog.DisplayLayout.Override.ActiveRowAppearance = Appearance6
        Me.gridLog.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridLog.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance7.BackColor = System.Drawing.SystemColors.Window
        Me.gridLog.DisplayLayout.Override.CardAreaAppearance = Appearance7
        Appearance8.BorderColor = System.Drawing.Color.Silver
        Appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridLog.DisplayLayout.Override.CellAppearance = Appearance8
        Me.gridLog.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridLog.DisplayLayout.Override.CellPadding = 0
        Appearance9.BackColor = System.Drawing.SystemColors.Control
        Appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance9.BorderColor = System.Drawing.SystemColors.Window
        Me.gridLog.DisplayLayout.Override.GroupByRowAppearance = Appearance9
        Appearance10.TextHAlignAsString = "Left"
        Me.gridLog.DisplayLayout.Override.HeaderAppearance = Appearance10
        Me.gridLog.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.gridLog.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance11.BackColor = System.Drawing.SystemColors.Window
        Appearance11.BorderColor = System.Drawing.Color.Silver
        Me.gridLog.DisplayLayout.Override.RowAppearance = Appearance11
        Me.gridLog.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance12.BackColor = System.Drawing.SystemColors.ControlLight
        Me.gridLog.DisplayLayout.Override.TemplateAddRowAppearance = Appearance12
        Me.gridLog.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridLog.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridLog.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridLog.Location = New System.Drawing.Point(3, 3)
        Me.gridLog.Name = "gridLog"
        Me.gridLog.Size = New System.Drawing.Size(703, 298)
        Me.gridLog.TabIndex = 3
        '
        'txtDetail
        '
        Me.txtDetail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDetail.BackColor = System.Drawing.SystemColors.Info
        Me.txtDetail.Location = New System.Drawing.Point(3, 307)
        Me.txtDetail.Multiline = True
        Me.txtDetail.Name = "txtDetail"
        Me.txtDetail.ReadOnly = True
        Me.txtDetail.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDetail.Size = New System.Drawing.Size(703, 55)
        Me.txtDetail.TabIndex = 4
        '
        'frmDiagnostics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(709, 390)
        Me.Controls.Add(Me.tlpLogs)
        Me.Controls.Add(Me.tsAdmin)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmDiagnostics"
        Me.Text = "Diagnostics"
        Me.tsAdmin.ResumeLayout(False)
        Me.tsAdmin.PerformLayout()
        Me.tlpLogs.ResumeLayout(False)
        Me.tlpLogs.PerformLayout()
        CType(Me.gridLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsAdmin As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnEmail As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents tcboLog As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tlpLogs As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents gridLog As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents txtDetail As System.Windows.Forms.TextBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCorrectiveActionManager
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCorrectiveActionManager))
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
        Me.tbtnRefresh = New System.Windows.Forms.ToolStripButton()
        Me.tbtnNew = New System.Windows.Forms.ToolStripButton()
        Me.tbtnUpdateMultipleCA = New System.Windows.Forms.ToolStripButton()
        Me.tbtnDelete = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.tbtnClose = New System.Windows.Forms.ToolStripButton()
        Me.tlpCAM = New System.Windows.Forms.TableLayoutPanel()
        Me.gridCAM = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.cboView = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.chkFilter = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.lblFilterBy = New System.Windows.Forms.Label()
        Me.cboFilterBy = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cboFilterCriteria = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblFilterFor = New System.Windows.Forms.Label()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.tsAdmin.SuspendLayout()
        Me.tlpCAM.SuspendLayout()
        CType(Me.gridCAM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboFilterBy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboFilterCriteria, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsAdmin
        '
        Me.tsAdmin.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsAdmin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbtnRefresh, Me.tbtnNew, Me.tbtnUpdateMultipleCA, Me.tbtnDelete, Me.ToolStripSeparator, Me.tbtnClose})
        Me.tsAdmin.Location = New System.Drawing.Point(0, 0)
        Me.tsAdmin.Name = "tsAdmin"
        Me.tsAdmin.ShowItemToolTips = False
        Me.tsAdmin.Size = New System.Drawing.Size(687, 25)
        Me.tsAdmin.TabIndex = 9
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
        'tbtnNew
        '
        Me.tbtnNew.ForeColor = System.Drawing.Color.Black
        Me.tbtnNew.Image = My.Resources.Icons.top_new
        Me.tbtnNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnNew.Name = "tbtnNew"
        Me.tbtnNew.Size = New System.Drawing.Size(144, 22)
        Me.tbtnNew.Text = "&Create Related CA"
        '
        'tbtnUpdateMultipleCA
        '
        Me.tbtnUpdateMultipleCA.ForeColor = System.Drawing.Color.Black
        Me.tbtnUpdateMultipleCA.Image = CType(resources.GetObject("tbtnUpdateMultipleCA.Image"), System.Drawing.Image)
        Me.tbtnUpdateMultipleCA.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnUpdateMultipleCA.Name = "tbtnUpdateMultipleCA"
        Me.tbtnUpdateMultipleCA.Size = New System.Drawing.Size(252, 22)
        Me.tbtnUpdateMultipleCA.Text = "Update Multiple Corrective Actions"
        Me.tbtnUpdateMultipleCA.Visible = False
        '
        'tbtnDelete
        '
        Me.tbtnDelete.ForeColor = System.Drawing.Color.Black
        Me.tbtnDelete.Image = CType(resources.GetObject("tbtnDelete.Image"), System.Drawing.Image)
        Me.tbtnDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnDelete.Name = "tbtnDelete"
        Me.tbtnDelete.Size = New System.Drawing.Size(69, 22)
        Me.tbtnDelete.Text = "&Delete"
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
        'tlpCAM
        '
        Me.tlpCAM.ColumnCount = 5
        Me.tlpCAM.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 85.0!))
        Me.tlpCAM.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 72.0!))
        Me.tlpCAM.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpCAM.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpCAM.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpCAM.Controls.Add(Me.gridCAM, 0, 3)
        Me.tlpCAM.Controls.Add(Me.cboView, 0, 0)
        Me.tlpCAM.Controls.Add(Me.chkFilter, 0, 1)
        Me.tlpCAM.Controls.Add(Me.lblFilterBy, 1, 1)
        Me.tlpCAM.Controls.Add(Me.cboFilterBy, 2, 1)
        Me.tlpCAM.Controls.Add(Me.cboFilterCriteria, 4, 1)
        Me.tlpCAM.Controls.Add(Me.lblFilterFor, 3, 1)
        Me.tlpCAM.Controls.Add(Me.dtpTo, 4, 2)
        Me.tlpCAM.Controls.Add(Me.dtpFrom, 2, 2)
        Me.tlpCAM.Controls.Add(Me.lblTo, 3, 2)
        Me.tlpCAM.Controls.Add(Me.lblFrom, 1, 2)
        Me.tlpCAM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpCAM.Location = New System.Drawing.Point(0, 25)
        Me.tlpCAM.Name = "tlpCAM"
        Me.tlpCAM.RowCount = 4
        Me.tlpCAM.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCAM.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCAM.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCAM.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCAM.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpCAM.Size = New System.Drawing.Size(687, 409)
        Me.tlpCAM.TabIndex = 10
        '
        'gridCAM
        '
        Me.gridCAM.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpCAM.SetColumnSpan(Me.gridCAM, 5)
        Appearance1.BackColor = System.Drawing.SystemColors.Window
        Appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridCAM.DisplayLayout.Appearance = Appearance1
        Me.gridCAM.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridCAM.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance2.BorderColor = System.Drawing.SystemColors.Window
        Me.gridCAM.DisplayLayout.GroupByBox.Appearance = Appearance2
        Appearance3.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridCAM.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance3
        Me.gridCAM.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance4.BackColor2 = System.Drawing.SystemColors.Control
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance4.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridCAM.DisplayLayout.GroupByBox.PromptAppearance = Appearance4
        Me.gridCAM.DisplayLayout.MaxColScrollRegions = 1
        Me.gridCAM.DisplayLayout.MaxRowScrollRegions = 1
        Appearance5.BackColor = System.Drawing.SystemColors.Window
        Appearance5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridCAM.DisplayLayout.Override.ActiveCellAppearance = Appearance5
        Appearance6.BackColor = System.Drawing.SystemColors.Highlight
        Appearance6.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridCAM.DisplayLayout.Override.ActiveRowAppearance = Appearance6
        Me.gridCAM.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridCAM.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance7.BackColor = System.Drawing.SystemColors.Window
        Me.gridCAM.DisplayLayout.Override.CardAreaAppearance = Appearance7
        Appearance8.BorderColor = System.Drawing.Color.Silver
        Appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridCAM.DisplayLayout.Override.CellAppearance = Appearance8
        Me.gridCAM.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridCAM.DisplayLayout.Override.CellPadding = 0
        Appearance9.BackColor = System.Drawing.SystemColors.Control
        Appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance9.BorderColor = System.Drawing.SystemColors.Window
        Me.gridCAM.DisplayLayout.Override.GroupByRowAppearance = Appearance9
        Appearance10.TextHAlignAsString = "Left"
        Me.gridCAM.DisplayLayout.Override.HeaderAppearance = Appearance10
        Me.gridCAM.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.gridCAM.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance11.BackColor = System.Drawing.SystemColors.Window
        Appearance11.BorderColor = System.Drawing.Color.Silver
        Me.gridCAM.DisplayLayout.Override.RowAppearance = Appearance11
        Me.gridCAM.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance12.BackColor = System.Drawing.SystemColors.ControlLight
        Me.gridCAM.DisplayLayout.Override.TemplateAddRowAppearance = Appearance12
        Me.gridCAM.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridCAM.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridCAM.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridCAM.Location = New System.Drawing.Point(3, 86)
        Me.gridCAM.Name = "gridCAM"
        Me.gridCAM.Size = New System.Drawing.Size(684, 320)
        Me.gridCAM.TabIndex = 9
        '
        'cboView
        '
        Me.cboView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpCAM.SetColumnSpan(Me.cboView, 5)
        Me.cboView.Location = New System.Drawing.Point(3, 3)
        Me.cboView.Name = "cboView"
        Me.cboView.Size = New System.Drawing.Size(684, 22)
        Me.cboView.TabIndex = 0
        '
        'chkFilter
        '
        Me.chkFilter.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.chkFilter.Location = New System.Drawing.Point(3, 32)
        Me.chkFilter.Name = "chkFilter"
        Me.chkFilter.Size = New System.Drawing.Size(79, 20)
        Me.chkFilter.TabIndex = 2
        Me.chkFilter.Text = "Filter data"
        '
        'lblFilterBy
        '
        Me.lblFilterBy.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFilterBy.AutoSize = True
        Me.lblFilterBy.Location = New System.Drawing.Point(88, 35)
        Me.lblFilterBy.Name = "lblFilterBy"
        Me.lblFilterBy.Size = New System.Drawing.Size(53, 13)
        Me.lblFilterBy.TabIndex = 5
        Me.lblFilterBy.Text = "Filter by"
        '
        'cboFilterBy
        '
        Me.cboFilterBy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboFilterBy.Enabled = False
        Me.cboFilterBy.Location = New System.Drawing.Point(160, 31)
        Me.cboFilterBy.Name = "cboFilterBy"
        Me.cboFilterBy.Size = New System.Drawing.Size(230, 22)
        Me.cboFilterBy.TabIndex = 3
        '
        'cboFilterCriteria
        '
        Me.cboFilterCriteria.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboFilterCriteria.Enabled = False
        Me.cboFilterCriteria.Location = New System.Drawing.Point(457, 31)
        Me.cboFilterCriteria.Name = "cboFilterCriteria"
        Me.cboFilterCriteria.Size = New System.Drawing.Size(230, 22)
        Me.cboFilterCriteria.TabIndex = 4
        '
        'lblFilterFor
        '
        Me.lblFilterFor.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFilterFor.AutoSize = True
        Me.lblFilterFor.Location = New System.Drawing.Point(396, 35)
        Me.lblFilterFor.Name = "lblFilterFor"
        Me.lblFilterFor.Size = New System.Drawing.Size(55, 13)
        Me.lblFilterFor.TabIndex = 6
        Me.lblFilterFor.Text = "Filter for"
        '
        'dtpTo
        '
        Me.dtpTo.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(457, 59)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(155, 21)
        Me.dtpTo.TabIndex = 8
        Me.dtpTo.Visible = False
        '
        'dtpFrom
        '
        Me.dtpFrom.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(160, 59)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(155, 21)
        Me.dtpFrom.TabIndex = 7
        Me.dtpFrom.Visible = False
        '
        'lblTo
        '
        Me.lblTo.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblTo.AutoSize = True
        Me.lblTo.Location = New System.Drawing.Point(396, 63)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(49, 13)
        Me.lblTo.TabIndex = 11
        Me.lblTo.Text = "Date to"
        Me.lblTo.Visible = False
        '
        'lblFrom
        '
        Me.lblFrom.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFrom.AutoSize = True
        Me.lblFrom.Location = New System.Drawing.Point(88, 63)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(65, 13)
        Me.lblFrom.TabIndex = 10
        Me.lblFrom.Text = "Date from"
        Me.lblFrom.Visible = False
        '
        'frmCorrectiveActionManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(687, 434)
        Me.Controls.Add(Me.tlpCAM)
        Me.Controls.Add(Me.tsAdmin)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmCorrectiveActionManager"
        Me.Text = "Corrective Action Manager"
        Me.tsAdmin.ResumeLayout(False)
        Me.tsAdmin.PerformLayout()
        Me.tlpCAM.ResumeLayout(False)
        Me.tlpCAM.PerformLayout()
        CType(Me.gridCAM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkFilter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboFilterBy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboFilterCriteria, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsAdmin As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlpCAM As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cboView As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents tbtnRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents chkFilter As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents cboFilterBy As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cboFilterCriteria As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblFilterBy As System.Windows.Forms.Label
    Friend WithEvents gridCAM As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents lblFilterFor As System.Windows.Forms.Label
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents tbtnUpdateMultipleCA As System.Windows.Forms.ToolStripButton
End Class

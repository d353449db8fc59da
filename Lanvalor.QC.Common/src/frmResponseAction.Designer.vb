<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmResponseAction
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmResponseAction))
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
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.tsView = New System.Windows.Forms.ToolStrip()
        Me.tbtnRefresh = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.tbtnClose = New System.Windows.Forms.ToolStripButton()
        Me.tlpResponses = New System.Windows.Forms.TableLayoutPanel()
        Me.gridFooter = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.lblQuantityReplaced = New System.Windows.Forms.Label()
        Me.lblQuantityRejected = New System.Windows.Forms.Label()
        Me.cboFilterQAFlag = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblQuantityAccepted = New System.Windows.Forms.Label()
        Me.lblComments = New System.Windows.Forms.Label()
        Me.lblQAFlag = New System.Windows.Forms.Label()
        Me.lblAction = New System.Windows.Forms.Label()
        Me.cboQAFlag = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cboAction = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblDateTo = New System.Windows.Forms.Label()
        Me.gridResponses = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.cboAssessmentType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.lblDateFrom = New System.Windows.Forms.Label()
        Me.txtComments = New System.Windows.Forms.TextBox()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.numQuantityAccepted = New System.Windows.Forms.NumericUpDown()
        Me.numQuantityRejected = New System.Windows.Forms.NumericUpDown()
        Me.chkNotifyGroup = New System.Windows.Forms.CheckBox()
        Me.cboGroup = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.chkNotifySupplier = New System.Windows.Forms.CheckBox()
        Me.numQuantityReplaced = New System.Windows.Forms.NumericUpDown()
        Me.chkNotifyAssessor = New System.Windows.Forms.CheckBox()
        Me.lblReason = New System.Windows.Forms.Label()
        Me.cboReason = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.tsView.SuspendLayout()
        Me.tlpResponses.SuspendLayout()
        CType(Me.gridFooter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboFilterQAFlag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboQAFlag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridResponses, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAssessmentType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numQuantityAccepted, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numQuantityRejected, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numQuantityReplaced, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboReason, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsView
        '
        Me.tsView.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbtnRefresh, Me.ToolStripSeparator, Me.tbtnClose})
        Me.tsView.Location = New System.Drawing.Point(0, 0)
        Me.tsView.Name = "tsView"
        Me.tsView.ShowItemToolTips = False
        Me.tsView.Size = New System.Drawing.Size(733, 25)
        Me.tsView.TabIndex = 0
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
        'tlpResponses
        '
        Me.tlpResponses.ColumnCount = 6
        Me.tlpResponses.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpResponses.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.tlpResponses.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlpResponses.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22.5!))
        Me.tlpResponses.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.5!))
        Me.tlpResponses.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 17.5!))
        Me.tlpResponses.Controls.Add(Me.gridFooter, 0, 2)
        Me.tlpResponses.Controls.Add(Me.lblQuantityReplaced, 0, 6)
        Me.tlpResponses.Controls.Add(Me.lblQuantityRejected, 0, 5)
        Me.tlpResponses.Controls.Add(Me.cboFilterQAFlag, 1, 0)
        Me.tlpResponses.Controls.Add(Me.lblQuantityAccepted, 0, 4)
        Me.tlpResponses.Controls.Add(Me.lblComments, 0, 9)
        Me.tlpResponses.Controls.Add(Me.lblQAFlag, 0, 7)
        Me.tlpResponses.Controls.Add(Me.lblAction, 0, 3)
        Me.tlpResponses.Controls.Add(Me.cboQAFlag, 1, 7)
        Me.tlpResponses.Controls.Add(Me.cboAction, 1, 3)
        Me.tlpResponses.Controls.Add(Me.lblDateTo, 4, 0)
        Me.tlpResponses.Controls.Add(Me.gridResponses, 0, 1)
        Me.tlpResponses.Controls.Add(Me.cboAssessmentType, 0, 0)
        Me.tlpResponses.Controls.Add(Me.dtpFrom, 3, 0)
        Me.tlpResponses.Controls.Add(Me.dtpTo, 5, 0)
        Me.tlpResponses.Controls.Add(Me.lblDateFrom, 2, 0)
        Me.tlpResponses.Controls.Add(Me.txtComments, 1, 9)
        Me.tlpResponses.Controls.Add(Me.btnUpdate, 1, 10)
        Me.tlpResponses.Controls.Add(Me.numQuantityAccepted, 1, 4)
        Me.tlpResponses.Controls.Add(Me.numQuantityRejected, 1, 5)
        Me.tlpResponses.Controls.Add(Me.chkNotifyGroup, 0, 8)
        Me.tlpResponses.Controls.Add(Me.cboGroup, 1, 8)
        Me.tlpResponses.Controls.Add(Me.chkNotifySupplier, 3, 8)
        Me.tlpResponses.Controls.Add(Me.numQuantityReplaced, 1, 6)
        Me.tlpResponses.Controls.Add(Me.chkNotifyAssessor, 4, 8)
        Me.tlpResponses.Controls.Add(Me.lblReason, 3, 3)
        Me.tlpResponses.Controls.Add(Me.cboReason, 4, 3)
        Me.tlpResponses.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpResponses.Location = New System.Drawing.Point(0, 25)
        Me.tlpResponses.Name = "tlpResponses"
        Me.tlpResponses.RowCount = 11
        Me.tlpResponses.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpResponses.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpResponses.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpResponses.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpResponses.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpResponses.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpResponses.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpResponses.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpResponses.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpResponses.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpResponses.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpResponses.Size = New System.Drawing.Size(733, 447)
        Me.tlpResponses.TabIndex = 1
        '
        'gridFooter
        '
        Me.tlpResponses.SetColumnSpan(Me.gridFooter, 6)
        Appearance1.BackColor = System.Drawing.SystemColors.Window
        Appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridFooter.DisplayLayout.Appearance = Appearance1
        Me.gridFooter.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridFooter.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance21.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance21.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance21.BackGradientStyle = Infragistics.Win.GradientStyle.[Vertical]
        Appearance21.BorderColor = System.Drawing.SystemColors.Window
        Me.gridFooter.DisplayLayout.GroupByBox.Appearance = Appearance21
        Appearance2.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridFooter.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance2
        Me.gridFooter.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance3.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance3.BackColor2 = System.Drawing.SystemColors.Control
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance3.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridFooter.DisplayLayout.GroupByBox.PromptAppearance = Appearance3
        Me.gridFooter.DisplayLayout.MaxColScrollRegions = 1
        Me.gridFooter.DisplayLayout.MaxRowScrollRegions = 1
        Appearance4.BackColor = System.Drawing.SystemColors.Window
        Appearance4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridFooter.DisplayLayout.Override.ActiveCellAppearance = Appearance4
        Appearance5.BackColor = System.Drawing.SystemColors.Highlight
        Appearance5.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridFooter.DisplayLayout.Override.ActiveRowAppearance = Appearance5
        Me.gridFooter.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridFooter.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance6.BackColor = System.Drawing.SystemColors.Window
        Me.gridFooter.DisplayLayout.Override.CardAreaAppearance = Appearance6
        Appearance7.BorderColor = System.Drawing.Color.Silver
        Appearance7.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridFooter.DisplayLayout.Override.CellAppearance = Appearance7
        Me.gridFooter.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridFooter.DisplayLayout.Override.CellPadding = 0
        Appearance8.BackColor = System.Drawing.SystemColors.Control
        Appearance8.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance8.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance8.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance8.BorderColor = System.Drawing.SystemColors.Window
        Me.gridFooter.DisplayLayout.Override.GroupByRowAppearance = Appearance8
        Appearance9.TextHAlignAsString = "Left"
        Me.gridFooter.DisplayLayout.Override.HeaderAppearance = Appearance9
        Me.gridFooter.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.gridFooter.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance10.BackColor = System.Drawing.SystemColors.Window
        Appearance10.BorderColor = System.Drawing.Color.Silver
        Me.gridFooter.DisplayLayout.Override.RowAppearance = Appearance10
        Me.gridFooter.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance11.BackColor = System.Drawing.SystemColors.ControlLight
        Me.gridFooter.DisplayLayout.Override.TemplateAddRowAppearance = Appearance11
        Me.gridFooter.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridFooter.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridFooter.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridFooter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridFooter.Location = New System.Drawing.Point(3, 114)
        Me.gridFooter.Name = "gridFooter"
        Me.gridFooter.Size = New System.Drawing.Size(727, 100)
        Me.gridFooter.TabIndex = 33
        Me.gridFooter.Visible = False
        '
        'lblQuantityReplaced
        '
        Me.lblQuantityReplaced.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblQuantityReplaced.AutoSize = True
        Me.lblQuantityReplaced.Location = New System.Drawing.Point(3, 299)
        Me.lblQuantityReplaced.Name = "lblQuantityReplaced"
        Me.lblQuantityReplaced.Size = New System.Drawing.Size(177, 27)
        Me.lblQuantityReplaced.TabIndex = 15
        Me.lblQuantityReplaced.Text = "Update Quantity Replaced"
        Me.lblQuantityReplaced.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblQuantityReplaced.Visible = False
        '
        'lblQuantityRejected
        '
        Me.lblQuantityRejected.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblQuantityRejected.AutoSize = True
        Me.lblQuantityRejected.Location = New System.Drawing.Point(3, 272)
        Me.lblQuantityRejected.Name = "lblQuantityRejected"
        Me.lblQuantityRejected.Size = New System.Drawing.Size(177, 27)
        Me.lblQuantityRejected.TabIndex = 13
        Me.lblQuantityRejected.Text = "Update Quantity Rejected"
        Me.lblQuantityRejected.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblQuantityRejected.Visible = False
        '
        'cboFilterQAFlag
        '
        Me.cboFilterQAFlag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboFilterQAFlag.Location = New System.Drawing.Point(186, 3)
        Me.cboFilterQAFlag.Name = "cboFilterQAFlag"
        Me.cboFilterQAFlag.Size = New System.Drawing.Size(103, 22)
        Me.cboFilterQAFlag.TabIndex = 1
        '
        'lblQuantityAccepted
        '
        Me.lblQuantityAccepted.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblQuantityAccepted.AutoSize = True
        Me.lblQuantityAccepted.Location = New System.Drawing.Point(3, 245)
        Me.lblQuantityAccepted.Name = "lblQuantityAccepted"
        Me.lblQuantityAccepted.Size = New System.Drawing.Size(177, 27)
        Me.lblQuantityAccepted.TabIndex = 11
        Me.lblQuantityAccepted.Text = "Update Quantity Accepted"
        Me.lblQuantityAccepted.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblQuantityAccepted.Visible = False
        '
        'lblComments
        '
        Me.lblComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblComments.Location = New System.Drawing.Point(3, 382)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.Size = New System.Drawing.Size(177, 28)
        Me.lblComments.TabIndex = 23
        Me.lblComments.Text = "Comments"
        Me.lblComments.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblComments.Visible = False
        '
        'lblQAFlag
        '
        Me.lblQAFlag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblQAFlag.Location = New System.Drawing.Point(3, 326)
        Me.lblQAFlag.Name = "lblQAFlag"
        Me.lblQAFlag.Size = New System.Drawing.Size(177, 28)
        Me.lblQAFlag.TabIndex = 17
        Me.lblQAFlag.Text = "Update QA Flag"
        Me.lblQAFlag.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblQAFlag.Visible = False
        '
        'lblAction
        '
        Me.lblAction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblAction.Location = New System.Drawing.Point(3, 217)
        Me.lblAction.Name = "lblAction"
        Me.lblAction.Size = New System.Drawing.Size(177, 28)
        Me.lblAction.TabIndex = 7
        Me.lblAction.Text = "Action"
        Me.lblAction.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblAction.Visible = False
        '
        'cboQAFlag
        '
        Me.cboQAFlag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpResponses.SetColumnSpan(Me.cboQAFlag, 2)
        Me.cboQAFlag.Location = New System.Drawing.Point(186, 329)
        Me.cboQAFlag.Name = "cboQAFlag"
        Me.cboQAFlag.Size = New System.Drawing.Size(194, 22)
        Me.cboQAFlag.TabIndex = 18
        Me.cboQAFlag.Visible = False
        '
        'cboAction
        '
        Me.cboAction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpResponses.SetColumnSpan(Me.cboAction, 2)
        Me.cboAction.Location = New System.Drawing.Point(186, 220)
        Me.cboAction.Name = "cboAction"
        Me.cboAction.Size = New System.Drawing.Size(194, 22)
        Me.cboAction.TabIndex = 8
        Me.cboAction.Visible = False
        '
        'lblDateTo
        '
        Me.lblDateTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblDateTo.AutoSize = True
        Me.lblDateTo.Location = New System.Drawing.Point(550, 0)
        Me.lblDateTo.Name = "lblDateTo"
        Me.lblDateTo.Size = New System.Drawing.Size(48, 28)
        Me.lblDateTo.TabIndex = 4
        Me.lblDateTo.Text = "Date to"
        Me.lblDateTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gridResponses
        '
        Me.gridResponses.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpResponses.SetColumnSpan(Me.gridResponses, 6)
        Appearance12.BackColor = System.Drawing.SystemColors.Window
        Appearance12.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridResponses.DisplayLayout.Appearance = Appearance12
        Me.gridResponses.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridResponses.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance22.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance22.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance22.BackGradientStyle = Infragistics.Win.GradientStyle.[Vertical]
        Appearance22.BorderColor = System.Drawing.SystemColors.Window
        Me.gridResponses.DisplayLayout.GroupByBox.Appearance = Appearance22
        Appearance13.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridResponses.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance13
        Me.gridResponses.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance14.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance14.BackColor2 = System.Drawing.SystemColors.Control
        Appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance14.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridResponses.DisplayLayout.GroupByBox.PromptAppearance = Appearance14
        Me.gridResponses.DisplayLayout.MaxColScrollRegions = 1
        Me.gridResponses.DisplayLayout.MaxRowScrollRegions = 1
        Appearance15.BackColor = System.Drawing.SystemColors.Window
        Appearance15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridResponses.DisplayLayout.Override.ActiveCellAppearance = Appearance15
        Appearance16.BackColor = System.Drawing.SystemColors.Highlight
        Appearance16.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridResponses.DisplayLayout.Override.ActiveRowAppearance = Appearance16
        Me.gridResponses.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridResponses.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance17.BackColor = System.Drawing.SystemColors.Window
        Me.gridResponses.DisplayLayout.Override.CardAreaAppearance = Appearance17
        Appearance18.BorderColor = System.Drawing.Color.Silver
        Appearance18.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridResponses.DisplayLayout.Override.CellAppearance = Appearance18
        Me.gridResponses.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridResponses.DisplayLayout.Override.CellPadding = 0
        Appearance19.BackColor = System.Drawing.SystemColors.Control
        Appearance19.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance19.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance19.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance19.BorderColor = System.Drawing.SystemColors.Window
        Me.gridResponses.DisplayLayout.Override.GroupByRowAppearance = Appearance19
        Appearance20.TextHAlignAsString = "Left"
        Me.gridResponses.DisplayLayout.Override.HeaderAppearance = Appearance20
        Me.gridResponses.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.gridResponses.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance23.BackColor = System.Drawing.SystemColors.Window
        Appearance23.BorderColor = System.Drawing.Color.Silver
        Me.gridResponses.DisplayLayout.Override.RowAppearance = Appearance23
        Me.gridResponses.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance24.BackColor = System.Drawing.SystemColors.ControlLight
        Me.gridResponses.DisplayLayout.Override.TemplateAddRowAppearance = Appearance24
        Me.gridResponses.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridResponses.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridResponses.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridResponses.Location = New System.Drawing.Point(3, 31)
        Me.gridResponses.Name = "gridResponses"
        Me.gridResponses.Size = New System.Drawing.Size(727, 77)
        Me.gridResponses.TabIndex = 6
        '
        'cboAssessmentType
        '
        Me.cboAssessmentType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAssessmentType.Location = New System.Drawing.Point(3, 3)
        Me.cboAssessmentType.Name = "cboAssessmentType"
        Me.cboAssessmentType.Size = New System.Drawing.Size(177, 22)
        Me.cboAssessmentType.TabIndex = 0
        '
        'dtpFrom
        '
        Me.dtpFrom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(386, 3)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(158, 21)
        Me.dtpFrom.TabIndex = 3
        '
        'dtpTo
        '
        Me.dtpTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(604, 3)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(126, 21)
        Me.dtpTo.TabIndex = 5
        '
        'lblDateFrom
        '
        Me.lblDateFrom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblDateFrom.AutoSize = True
        Me.lblDateFrom.Location = New System.Drawing.Point(295, 0)
        Me.lblDateFrom.Name = "lblDateFrom"
        Me.lblDateFrom.Size = New System.Drawing.Size(85, 28)
        Me.lblDateFrom.TabIndex = 2
        Me.lblDateFrom.Text = "Date from"
        Me.lblDateFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtComments
        '
        Me.txtComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpResponses.SetColumnSpan(Me.txtComments, 5)
        Me.txtComments.Location = New System.Drawing.Point(186, 385)
        Me.txtComments.Name = "txtComments"
        Me.txtComments.Size = New System.Drawing.Size(544, 21)
        Me.txtComments.TabIndex = 24
        Me.txtComments.Visible = False
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnUpdate.Location = New System.Drawing.Point(186, 413)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(103, 31)
        Me.btnUpdate.TabIndex = 25
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        Me.btnUpdate.Visible = False
        '
        'numQuantityAccepted
        '
        Me.numQuantityAccepted.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numQuantityAccepted.Location = New System.Drawing.Point(186, 248)
        Me.numQuantityAccepted.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numQuantityAccepted.Name = "numQuantityAccepted"
        Me.numQuantityAccepted.Size = New System.Drawing.Size(103, 21)
        Me.numQuantityAccepted.TabIndex = 12
        Me.numQuantityAccepted.Visible = False
        '
        'numQuantityRejected
        '
        Me.numQuantityRejected.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numQuantityRejected.Location = New System.Drawing.Point(186, 275)
        Me.numQuantityRejected.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numQuantityRejected.Name = "numQuantityRejected"
        Me.numQuantityRejected.Size = New System.Drawing.Size(103, 21)
        Me.numQuantityRejected.TabIndex = 14
        Me.numQuantityRejected.Visible = False
        '
        'chkNotifyGroup
        '
        Me.chkNotifyGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.chkNotifyGroup.AutoSize = True
        Me.chkNotifyGroup.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNotifyGroup.Location = New System.Drawing.Point(3, 357)
        Me.chkNotifyGroup.Name = "chkNotifyGroup"
        Me.chkNotifyGroup.Size = New System.Drawing.Size(177, 22)
        Me.chkNotifyGroup.TabIndex = 19
        Me.chkNotifyGroup.Text = "Notify group"
        Me.chkNotifyGroup.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNotifyGroup.UseVisualStyleBackColor = True
        Me.chkNotifyGroup.Visible = False
        '
        'cboGroup
        '
        Me.cboGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpResponses.SetColumnSpan(Me.cboGroup, 2)
        Me.cboGroup.Location = New System.Drawing.Point(186, 357)
        Me.cboGroup.Name = "cboGroup"
        Me.cboGroup.Size = New System.Drawing.Size(194, 22)
        Me.cboGroup.TabIndex = 20
        Me.cboGroup.Visible = False
        '
        'chkNotifySupplier
        '
        Me.chkNotifySupplier.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.chkNotifySupplier.AutoSize = True
        Me.chkNotifySupplier.Location = New System.Drawing.Point(386, 357)
        Me.chkNotifySupplier.Name = "chkNotifySupplier"
        Me.chkNotifySupplier.Size = New System.Drawing.Size(158, 22)
        Me.chkNotifySupplier.TabIndex = 21
        Me.chkNotifySupplier.Text = "Notify supplier"
        Me.chkNotifySupplier.UseVisualStyleBackColor = True
        Me.chkNotifySupplier.Visible = False
        '
        'numQuantityReplaced
        '
        Me.numQuantityReplaced.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numQuantityReplaced.Location = New System.Drawing.Point(186, 302)
        Me.numQuantityReplaced.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numQuantityReplaced.Name = "numQuantityReplaced"
        Me.numQuantityReplaced.Size = New System.Drawing.Size(103, 21)
        Me.numQuantityReplaced.TabIndex = 16
        Me.numQuantityReplaced.Visible = False
        '
        'chkNotifyAssessor
        '
        Me.chkNotifyAssessor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.chkNotifyAssessor.AutoSize = True
        Me.tlpResponses.SetColumnSpan(Me.chkNotifyAssessor, 2)
        Me.chkNotifyAssessor.Location = New System.Drawing.Point(550, 357)
        Me.chkNotifyAssessor.Name = "chkNotifyAssessor"
        Me.chkNotifyAssessor.Size = New System.Drawing.Size(180, 22)
        Me.chkNotifyAssessor.TabIndex = 22
        Me.chkNotifyAssessor.Text = "Notify assessor"
        Me.chkNotifyAssessor.UseVisualStyleBackColor = True
        Me.chkNotifyAssessor.Visible = False
        '
        'lblReason
        '
        Me.lblReason.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblReason.Location = New System.Drawing.Point(386, 217)
        Me.lblReason.Name = "lblReason"
        Me.lblReason.Size = New System.Drawing.Size(158, 28)
        Me.lblReason.TabIndex = 9
        Me.lblReason.Text = "Reason"
        Me.lblReason.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblReason.Visible = False
        '
        'cboReason
        '
        Me.cboReason.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpResponses.SetColumnSpan(Me.cboReason, 2)
        Me.cboReason.Location = New System.Drawing.Point(550, 220)
        Me.cboReason.Name = "cboReason"
        Me.cboReason.Size = New System.Drawing.Size(180, 22)
        Me.cboReason.TabIndex = 10
        Me.cboReason.Visible = False
        '
        'frmResponseAction
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(733, 472)
        Me.Controls.Add(Me.tlpResponses)
        Me.Controls.Add(Me.tsView)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmResponseAction"
        Me.ShowInTaskbar = False
        Me.Text = "QC Overrides"
        Me.tsView.ResumeLayout(False)
        Me.tsView.PerformLayout()
        Me.tlpResponses.ResumeLayout(False)
        Me.tlpResponses.PerformLayout()
        CType(Me.gridFooter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboFilterQAFlag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboQAFlag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridResponses, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAssessmentType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numQuantityAccepted, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numQuantityRejected, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numQuantityReplaced, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboReason, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsView As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlpResponses As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblDateTo As System.Windows.Forms.Label
    Friend WithEvents gridResponses As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents cboAssessmentType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDateFrom As System.Windows.Forms.Label
    Friend WithEvents cboQAFlag As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cboAction As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents lblComments As System.Windows.Forms.Label
    Friend WithEvents lblQAFlag As System.Windows.Forms.Label
    Friend WithEvents lblAction As System.Windows.Forms.Label
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents lblQuantityAccepted As System.Windows.Forms.Label
    Friend WithEvents cboFilterQAFlag As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents chkNotifySupplier As System.Windows.Forms.CheckBox
    Friend WithEvents numQuantityAccepted As System.Windows.Forms.NumericUpDown
    Friend WithEvents numQuantityRejected As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblQuantityRejected As System.Windows.Forms.Label
    Friend WithEvents chkNotifyGroup As System.Windows.Forms.CheckBox
    Friend WithEvents cboGroup As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblQuantityReplaced As System.Windows.Forms.Label
    Friend WithEvents numQuantityReplaced As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkNotifyAssessor As System.Windows.Forms.CheckBox
    Friend WithEvents lblReason As System.Windows.Forms.Label
    Friend WithEvents cboReason As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents gridFooter As Infragistics.Win.UltraWinGrid.UltraGrid
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSamplesDialog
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
        Me.components = New System.ComponentModel.Container()
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance33 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance34 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.gridSamples = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.calcFormula = New Infragistics.Win.UltraWinCalcManager.UltraCalcManager(Me.components)
        Me.tlpSamples = New System.Windows.Forms.TableLayoutPanel()
        Me.cboSampleSummary = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.txtSummary = New System.Windows.Forms.TextBox()
        Me.numSample = New System.Windows.Forms.NumericUpDown()
        Me.btnNewSet = New System.Windows.Forms.Button()
        Me.btnInstrumentReading = New System.Windows.Forms.Button()
        Me.cboSample = New System.Windows.Forms.ComboBox()
        Me.lblSampleSet = New System.Windows.Forms.Label()
        Me.btnSampleSelection = New System.Windows.Forms.Button()
        Me.cboSampleSet = New System.Windows.Forms.ComboBox()
        Me.btnEnterSummary = New System.Windows.Forms.Button()
        Me.pnlUserInstrumentActions = New System.Windows.Forms.Panel()
        CType(Me.gridSamples, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.calcFormula, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpSamples.SuspendLayout()
        CType(Me.cboSampleSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSample, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gridSamples
        '
        Me.gridSamples.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridSamples.CalcManager = Me.calcFormula
        Me.tlpSamples.SetColumnSpan(Me.gridSamples, 4)
        Appearance23.BackColor = System.Drawing.SystemColors.Window
        Appearance23.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridSamples.DisplayLayout.Appearance = Appearance23
        Me.gridSamples.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridSamples.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance24.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance24.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance24.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance24.BorderColor = System.Drawing.SystemColors.Window
        Me.gridSamples.DisplayLayout.GroupByBox.Appearance = Appearance24
        Appearance25.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridSamples.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance25
        Me.gridSamples.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance26.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance26.BackColor2 = System.Drawing.SystemColors.Control
        Appearance26.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance26.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridSamples.DisplayLayout.GroupByBox.PromptAppearance = Appearance26
        Me.gridSamples.DisplayLayout.MaxColScrollRegions = 1
        Me.gridSamples.DisplayLayout.MaxRowScrollRegions = 1
        Appearance27.BackColor = System.Drawing.SystemColors.Window
        Appearance27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridSamples.DisplayLayout.Override.ActiveCellAppearance = Appearance27
        Appearance28.BackColor = System.Drawing.SystemColors.Highlight
        Appearance28.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridSamples.DisplayLayout.Override.ActiveRowAppearance = Appearance28
        Me.gridSamples.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridSamples.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance29.BackColor = System.Drawing.SystemColors.Window
        Me.gridSamples.DisplayLayout.Override.CardAreaAppearance = Appearance29
        Appearance30.BorderColor = System.Drawing.Color.Silver
        Appearance30.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridSamples.DisplayLayout.Override.CellAppearance = Appearance30
        Me.gridSamples.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridSamples.DisplayLayout.Override.CellPadding = 0
        Appearance31.BackColor = System.Drawing.SystemColors.Control
        Appearance31.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance31.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance31.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance31.BorderColor = System.Drawing.SystemColors.Window
        Me.gridSamples.DisplayLayout.Override.GroupByRowAppearance = Appearance31
        Appearance32.TextHAlignAsString = "Left"
        Me.gridSamples.DisplayLayout.Override.HeaderAppearance = Appearance32
        Me.gridSamples.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.gridSamples.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance33.BackColor = System.Drawing.SystemColors.Window
        Appearance33.BorderColor = System.Drawing.Color.Silver
        Me.gridSamples.DisplayLayout.Override.RowAppearance = Appearance33
        Me.gridSamples.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance34.BackColor = System.Drawing.SystemColors.ControlLight
        Me.gridSamples.DisplayLayout.Override.TemplateAddRowAppearance = Appearance34
        Me.gridSamples.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridSamples.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridSamples.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridSamples.Location = New System.Drawing.Point(3, 67)
        Me.gridSamples.Name = "gridSamples"
        Me.gridSamples.Size = New System.Drawing.Size(768, 383)
        Me.gridSamples.TabIndex = 1
        '
        'calcFormula
        '
        Me.calcFormula.ContainingControl = Me
        '
        'tlpSamples
        '
        Me.tlpSamples.AutoSize = True
        Me.tlpSamples.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpSamples.ColumnCount = 4
        Me.tlpSamples.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tlpSamples.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.tlpSamples.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.tlpSamples.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpSamples.Controls.Add(Me.cboSampleSummary, 0, 4)
        Me.tlpSamples.Controls.Add(Me.txtSummary, 1, 4)
        Me.tlpSamples.Controls.Add(Me.gridSamples, 0, 3)
        Me.tlpSamples.Controls.Add(Me.numSample, 0, 1)
        Me.tlpSamples.Controls.Add(Me.btnNewSet, 3, 0)
        Me.tlpSamples.Controls.Add(Me.btnInstrumentReading, 3, 1)
        Me.tlpSamples.Controls.Add(Me.cboSample, 2, 1)
        Me.tlpSamples.Controls.Add(Me.lblSampleSet, 0, 0)
        Me.tlpSamples.Controls.Add(Me.btnSampleSelection, 1, 1)
        Me.tlpSamples.Controls.Add(Me.cboSampleSet, 1, 0)
        Me.tlpSamples.Controls.Add(Me.btnEnterSummary, 3, 4)
        Me.tlpSamples.Controls.Add(Me.pnlUserInstrumentActions, 0, 2)
        Me.tlpSamples.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpSamples.Location = New System.Drawing.Point(0, 0)
        Me.tlpSamples.Name = "tlpSamples"
        Me.tlpSamples.RowCount = 5
        Me.tlpSamples.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpSamples.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpSamples.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpSamples.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpSamples.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpSamples.Size = New System.Drawing.Size(774, 482)
        Me.tlpSamples.TabIndex = 0
        '
        'cboSampleSummary
        '
        Me.cboSampleSummary.Location = New System.Drawing.Point(3, 456)
        Me.cboSampleSummary.Name = "cboSampleSummary"
        Me.cboSampleSummary.Size = New System.Drawing.Size(74, 22)
        Me.cboSampleSummary.TabIndex = 18
        '
        'txtSummary
        '
        Me.txtSummary.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSummary.BackColor = System.Drawing.Color.PowderBlue
        Me.tlpSamples.SetColumnSpan(Me.txtSummary, 2)
        Me.txtSummary.Location = New System.Drawing.Point(275, 456)
        Me.txtSummary.Name = "txtSummary"
        Me.txtSummary.ReadOnly = True
        Me.txtSummary.Size = New System.Drawing.Size(402, 21)
        Me.txtSummary.TabIndex = 3
        Me.txtSummary.Tag = ""
        '
        'numSample
        '
        Me.numSample.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numSample.Location = New System.Drawing.Point(3, 32)
        Me.numSample.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numSample.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.numSample.Name = "numSample"
        Me.numSample.Size = New System.Drawing.Size(266, 21)
        Me.numSample.TabIndex = 0
        '
        'btnNewSet
        '
        Me.btnNewSet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewSet.AutoSize = True
        Me.btnNewSet.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnNewSet.Location = New System.Drawing.Point(683, 3)
        Me.btnNewSet.Name = "btnNewSet"
        Me.btnNewSet.Size = New System.Drawing.Size(88, 23)
        Me.btnNewSet.TabIndex = 20
        Me.btnNewSet.Tag = "1"
        Me.btnNewSet.Text = "New Set"
        Me.btnNewSet.UseVisualStyleBackColor = True
        '
        'btnInstrumentReading
        '
        Me.btnInstrumentReading.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInstrumentReading.AutoSize = True
        Me.btnInstrumentReading.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnInstrumentReading.Location = New System.Drawing.Point(683, 32)
        Me.btnInstrumentReading.Name = "btnInstrumentReading"
        Me.btnInstrumentReading.Size = New System.Drawing.Size(88, 23)
        Me.btnInstrumentReading.TabIndex = 22
        Me.btnInstrumentReading.Tag = "1"
        Me.btnInstrumentReading.Text = "Get Reading"
        Me.btnInstrumentReading.UseVisualStyleBackColor = True
        Me.btnInstrumentReading.Visible = False
        '
        'cboSample
        '
        Me.cboSample.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSample.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSample.FormattingEnabled = True
        Me.cboSample.Location = New System.Drawing.Point(479, 32)
        Me.cboSample.Name = "cboSample"
        Me.cboSample.Size = New System.Drawing.Size(198, 21)
        Me.cboSample.TabIndex = 1
        Me.cboSample.Visible = False
        '
        'lblSampleSet
        '
        Me.lblSampleSet.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSampleSet.AutoSize = True
        Me.lblSampleSet.Location = New System.Drawing.Point(3, 0)
        Me.lblSampleSet.Name = "lblSampleSet"
        Me.lblSampleSet.Size = New System.Drawing.Size(266, 29)
        Me.lblSampleSet.TabIndex = 21
        Me.lblSampleSet.Text = "Sample Set"
        Me.lblSampleSet.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnSampleSelection
        '
        Me.btnSampleSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSampleSelection.AutoSize = True
        Me.btnSampleSelection.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnSampleSelection.Location = New System.Drawing.Point(275, 32)
        Me.btnSampleSelection.Name = "btnSampleSelection"
        Me.btnSampleSelection.Size = New System.Drawing.Size(198, 23)
        Me.btnSampleSelection.TabIndex = 23
        Me.btnSampleSelection.Tag = "1"
        Me.btnSampleSelection.Text = "Select Samples"
        Me.btnSampleSelection.UseVisualStyleBackColor = True
        Me.btnSampleSelection.Visible = False
        '
        'cboSampleSet
        '
        Me.cboSampleSet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpSamples.SetColumnSpan(Me.cboSampleSet, 2)
        Me.cboSampleSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSampleSet.FormattingEnabled = True
        Me.cboSampleSet.Location = New System.Drawing.Point(275, 3)
        Me.cboSampleSet.Name = "cboSampleSet"
        Me.cboSampleSet.Size = New System.Drawing.Size(402, 21)
        Me.cboSampleSet.TabIndex = 19
        '
        'btnEnterSummary
        '
        Me.btnEnterSummary.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEnterSummary.AutoSize = True
        Me.btnEnterSummary.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnEnterSummary.Location = New System.Drawing.Point(683, 456)
        Me.btnEnterSummary.Name = "btnEnterSummary"
        Me.btnEnterSummary.Size = New System.Drawing.Size(88, 23)
        Me.btnEnterSummary.TabIndex = 2
        Me.btnEnterSummary.Tag = "1"
        Me.btnEnterSummary.Text = "Saveme"
        Me.btnEnterSummary.UseVisualStyleBackColor = True
        '
        'pnlUserInstrumentActions
        '
        Me.pnlUserInstrumentActions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlUserInstrumentActions.AutoSize = True
        Me.pnlUserInstrumentActions.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpSamples.SetColumnSpan(Me.pnlUserInstrumentActions, 4)
        Me.pnlUserInstrumentActions.Location = New System.Drawing.Point(3, 61)
        Me.pnlUserInstrumentActions.Name = "pnlUserInstrumentActions"
        Me.pnlUserInstrumentActions.Size = New System.Drawing.Size(768, 0)
        Me.pnlUserInstrumentActions.TabIndex = 24
        '
        'frmSamplesDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(774, 482)
        Me.Controls.Add(Me.tlpSamples)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSamplesDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Record Samples"
        CType(Me.gridSamples, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.calcFormula, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpSamples.ResumeLayout(False)
        Me.tlpSamples.PerformLayout()
        CType(Me.cboSampleSummary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSample, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gridSamples As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents tlpSamples As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents txtSummary As System.Windows.Forms.TextBox
    Friend WithEvents btnEnterSummary As System.Windows.Forms.Button
    Friend WithEvents numSample As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboSample As System.Windows.Forms.ComboBox
    Friend WithEvents cboSampleSummary As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents btnNewSet As System.Windows.Forms.Button
    Friend WithEvents cboSampleSet As System.Windows.Forms.ComboBox
    Friend WithEvents lblSampleSet As System.Windows.Forms.Label
    Friend WithEvents btnInstrumentReading As System.Windows.Forms.Button
    Friend WithEvents calcFormula As Infragistics.Win.UltraWinCalcManager.UltraCalcManager
    Friend WithEvents btnSampleSelection As System.Windows.Forms.Button
    Friend WithEvents pnlUserInstrumentActions As System.Windows.Forms.Panel
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlReportFilter
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.tlpCombos = New System.Windows.Forms.TableLayoutPanel()
        Me.lblFilterBy = New System.Windows.Forms.Label()
        Me.uxFilterBy2 = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblFilterBy2 = New System.Windows.Forms.Label()
        Me.lblSearch = New System.Windows.Forms.Label()
        Me.lblFilterFor = New System.Windows.Forms.Label()
        Me.uxFilterBy = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.uxSearchFilterItems = New System.Windows.Forms.TextBox()
        Me.uxFilterFor2 = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblFilterFor2 = New System.Windows.Forms.Label()
        Me.uxResultCount = New System.Windows.Forms.Label()
        Me.uxPreviousCheckIncompleteWarning = New System.Windows.Forms.Label()
        Me.uxMaxCheckWarning = New System.Windows.Forms.Label()
        Me.uxFilterFor = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.uxFilterTierOne = New System.Windows.Forms.CheckBox()
        Me.uxFilterTierTwo = New System.Windows.Forms.CheckBox()
        Me.lblFilterDescription = New System.Windows.Forms.Label()
        Me.lblExpand = New System.Windows.Forms.Label()
        Me.lblContract = New System.Windows.Forms.Label()
        Me.tlpCombos.SuspendLayout()
        CType(Me.uxFilterBy2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uxFilterBy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uxFilterFor2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uxFilterFor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tlpCombos
        '
        Me.tlpCombos.AutoSize = True
        Me.tlpCombos.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpCombos.ColumnCount = 4
        Me.tlpCombos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.tlpCombos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
        Me.tlpCombos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpCombos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 2.0!))
        Me.tlpCombos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpCombos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpCombos.Controls.Add(Me.lblFilterBy, 0, 1)
        Me.tlpCombos.Controls.Add(Me.uxFilterBy2, 1, 5)
        Me.tlpCombos.Controls.Add(Me.lblFilterBy2, 0, 5)
        Me.tlpCombos.Controls.Add(Me.lblSearch, 0, 2)
        Me.tlpCombos.Controls.Add(Me.lblFilterFor, 0, 3)
        Me.tlpCombos.Controls.Add(Me.uxFilterBy, 1, 1)
        Me.tlpCombos.Controls.Add(Me.uxSearchFilterItems, 1, 2)
        Me.tlpCombos.Controls.Add(Me.uxFilterFor2, 1, 6)
        Me.tlpCombos.Controls.Add(Me.lblFilterFor2, 0, 6)
        Me.tlpCombos.Controls.Add(Me.uxResultCount, 2, 2)
        Me.tlpCombos.Controls.Add(Me.uxPreviousCheckIncompleteWarning, 1, 4)
        Me.tlpCombos.Controls.Add(Me.uxMaxCheckWarning, 2, 3)
        Me.tlpCombos.Controls.Add(Me.uxFilterFor, 1, 3)
        Me.tlpCombos.Controls.Add(Me.uxFilterTierOne, 0, 0)
        Me.tlpCombos.Controls.Add(Me.uxFilterTierTwo, 0, 4)
        Me.tlpCombos.Controls.Add(Me.lblFilterDescription, 1, 0)
        Me.tlpCombos.Controls.Add(Me.lblExpand, 2, 0)
        Me.tlpCombos.Controls.Add(Me.lblContract, 2, 6)
        Me.tlpCombos.Location = New System.Drawing.Point(0, 0)
        Me.tlpCombos.Name = "tlpCombos"
        Me.tlpCombos.RowCount = 7
        Me.tlpCombos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCombos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCombos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCombos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCombos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCombos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCombos.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCombos.Size = New System.Drawing.Size(615, 180)
        Me.tlpCombos.TabIndex = 64
        '
        'lblFilterBy
        '
        Me.lblFilterBy.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFilterBy.AutoSize = True
        Me.lblFilterBy.Location = New System.Drawing.Point(3, 30)
        Me.lblFilterBy.Name = "lblFilterBy"
        Me.lblFilterBy.Size = New System.Drawing.Size(44, 13)
        Me.lblFilterBy.TabIndex = 45
        Me.lblFilterBy.Text = "Filter By"
        Me.lblFilterBy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'uxFilterBy2
        '
        Me.uxFilterBy2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uxFilterBy2.Location = New System.Drawing.Point(123, 129)
        Me.uxFilterBy2.Name = "uxFilterBy2"
        Me.uxFilterBy2.Size = New System.Drawing.Size(294, 21)
        Me.uxFilterBy2.TabIndex = 61
        '
        'lblFilterBy2
        '
        Me.lblFilterBy2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFilterBy2.AutoSize = True
        Me.lblFilterBy2.Location = New System.Drawing.Point(3, 133)
        Me.lblFilterBy2.Name = "lblFilterBy2"
        Me.lblFilterBy2.Size = New System.Drawing.Size(44, 13)
        Me.lblFilterBy2.TabIndex = 62
        Me.lblFilterBy2.Text = "Filter By"
        '
        'lblSearch
        '
        Me.lblSearch.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSearch.AutoSize = True
        Me.lblSearch.Location = New System.Drawing.Point(3, 56)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(41, 13)
        Me.lblSearch.TabIndex = 47
        Me.lblSearch.Text = "Search"
        Me.lblSearch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFilterFor
        '
        Me.lblFilterFor.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFilterFor.AutoSize = True
        Me.lblFilterFor.Location = New System.Drawing.Point(3, 83)
        Me.lblFilterFor.Name = "lblFilterFor"
        Me.lblFilterFor.Size = New System.Drawing.Size(47, 13)
        Me.lblFilterFor.TabIndex = 54
        Me.lblFilterFor.Text = "Filter For"
        '
        'uxFilterBy
        '
        Me.uxFilterBy.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uxFilterBy.Location = New System.Drawing.Point(123, 26)
        Me.uxFilterBy.Name = "uxFilterBy"
        Me.uxFilterBy.Size = New System.Drawing.Size(294, 21)
        Me.uxFilterBy.TabIndex = 46
        '
        'uxSearchFilterItems
        '
        Me.uxSearchFilterItems.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uxSearchFilterItems.CausesValidation = False
        Me.uxSearchFilterItems.Location = New System.Drawing.Point(123, 53)
        Me.uxSearchFilterItems.Name = "uxSearchFilterItems"
        Me.uxSearchFilterItems.Size = New System.Drawing.Size(294, 20)
        Me.uxSearchFilterItems.TabIndex = 63
        '
        'uxFilterFor2
        '
        Me.uxFilterFor2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uxFilterFor2.CausesValidation = False
        Me.uxFilterFor2.Location = New System.Drawing.Point(123, 156)
        Me.uxFilterFor2.Name = "uxFilterFor2"
        Me.uxFilterFor2.Size = New System.Drawing.Size(294, 21)
        Me.uxFilterFor2.TabIndex = 53
        '
        'lblFilterFor2
        '
        Me.lblFilterFor2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFilterFor2.AutoSize = True
        Me.lblFilterFor2.Location = New System.Drawing.Point(3, 160)
        Me.lblFilterFor2.Name = "lblFilterFor2"
        Me.lblFilterFor2.Size = New System.Drawing.Size(47, 13)
        Me.lblFilterFor2.TabIndex = 65
        Me.lblFilterFor2.Text = "Filter For"
        '
        'uxResultCount
        '
        Me.uxResultCount.Dock = System.Windows.Forms.DockStyle.Fill
        Me.uxResultCount.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.uxResultCount.Location = New System.Drawing.Point(423, 50)
        Me.uxResultCount.Name = "uxResultCount"
        Me.uxResultCount.Size = New System.Drawing.Size(187, 26)
        Me.uxResultCount.TabIndex = 67
        Me.uxResultCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'uxPreviousCheckIncompleteWarning
        '
        Me.tlpCombos.SetColumnSpan(Me.uxPreviousCheckIncompleteWarning, 2)
        Me.uxPreviousCheckIncompleteWarning.Dock = System.Windows.Forms.DockStyle.Fill
        Me.uxPreviousCheckIncompleteWarning.ForeColor = System.Drawing.Color.DarkOrange
        Me.uxPreviousCheckIncompleteWarning.Location = New System.Drawing.Point(123, 103)
        Me.uxPreviousCheckIncompleteWarning.Name = "uxPreviousCheckIncompleteWarning"
        Me.uxPreviousCheckIncompleteWarning.Size = New System.Drawing.Size(487, 23)
        Me.uxPreviousCheckIncompleteWarning.TabIndex = 68
        Me.uxPreviousCheckIncompleteWarning.Text = "There is a problem! This is incomplete!"
        Me.uxPreviousCheckIncompleteWarning.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'uxMaxCheckWarning
        '
        Me.uxMaxCheckWarning.Dock = System.Windows.Forms.DockStyle.Fill
        Me.uxMaxCheckWarning.ForeColor = System.Drawing.Color.DarkOrange
        Me.uxMaxCheckWarning.Location = New System.Drawing.Point(423, 76)
        Me.uxMaxCheckWarning.Name = "uxMaxCheckWarning"
        Me.uxMaxCheckWarning.Size = New System.Drawing.Size(187, 27)
        Me.uxMaxCheckWarning.TabIndex = 69
        Me.uxMaxCheckWarning.Text = " "
        Me.uxMaxCheckWarning.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'uxFilterFor
        '
        Me.uxFilterFor.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uxFilterFor.CausesValidation = False
        Me.uxFilterFor.CheckedListSettings.CheckBoxStyle = Infragistics.Win.CheckStyle.CheckBox
        Me.uxFilterFor.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.uxFilterFor.LimitToList = True
        Me.uxFilterFor.Location = New System.Drawing.Point(123, 79)
        Me.uxFilterFor.Name = "uxFilterFor"
        Me.uxFilterFor.Size = New System.Drawing.Size(294, 21)
        Me.uxFilterFor.TabIndex = 70
        '
        'uxFilterTierOne
        '
        Me.uxFilterTierOne.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.uxFilterTierOne.AutoSize = True
        Me.uxFilterTierOne.Location = New System.Drawing.Point(3, 3)
        Me.uxFilterTierOne.Name = "uxFilterTierOne"
        Me.uxFilterTierOne.Size = New System.Drawing.Size(74, 17)
        Me.uxFilterTierOne.TabIndex = 64
        Me.uxFilterTierOne.Text = "Filter Data"
        Me.uxFilterTierOne.UseVisualStyleBackColor = True
        '
        'uxFilterTierTwo
        '
        Me.uxFilterTierTwo.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.uxFilterTierTwo.AutoSize = True
        Me.uxFilterTierTwo.Location = New System.Drawing.Point(3, 106)
        Me.uxFilterTierTwo.Name = "uxFilterTierTwo"
        Me.uxFilterTierTwo.Size = New System.Drawing.Size(92, 17)
        Me.uxFilterTierTwo.TabIndex = 66
        Me.uxFilterTierTwo.Text = "Filter (2nd tier)"
        Me.uxFilterTierTwo.UseVisualStyleBackColor = True
        '
        'lblFilterDescription
        '
        Me.lblFilterDescription.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFilterDescription.AutoSize = True
        Me.lblFilterDescription.Location = New System.Drawing.Point(120, 0)
        Me.lblFilterDescription.Margin = New System.Windows.Forms.Padding(0)
        Me.lblFilterDescription.Name = "lblFilterDescription"
        Me.lblFilterDescription.Size = New System.Drawing.Size(300, 23)
        Me.lblFilterDescription.TabIndex = 71
        Me.lblFilterDescription.Text = "No filter selected"
        Me.lblFilterDescription.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblExpand
        '
        Me.lblExpand.AutoSize = True
        Me.lblExpand.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblExpand.Font = New System.Drawing.Font("Marlett", 11.0!)
        Me.lblExpand.Location = New System.Drawing.Point(423, 0)
        Me.lblExpand.Name = "lblExpand"
        Me.lblExpand.Size = New System.Drawing.Size(22, 23)
        Me.lblExpand.TabIndex = 72
        Me.lblExpand.Text = "u"
        Me.lblExpand.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblExpand.Visible = False
        '
        'lblContract
        '
        Me.lblContract.AutoSize = True
        Me.lblContract.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblContract.Font = New System.Drawing.Font("Marlett", 11.0!)
        Me.lblContract.ForeColor = System.Drawing.Color.DarkBlue
        Me.lblContract.Location = New System.Drawing.Point(423, 153)
        Me.lblContract.Name = "lblContract"
        Me.lblContract.Size = New System.Drawing.Size(22, 27)
        Me.lblContract.TabIndex = 73
        Me.lblContract.Text = "t"
        Me.lblContract.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'ctlReportFilter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tlpCombos)
        Me.Name = "ctlReportFilter"
        Me.Size = New System.Drawing.Size(678, 225)
        Me.tlpCombos.ResumeLayout(False)
        Me.tlpCombos.PerformLayout()
        CType(Me.uxFilterBy2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uxFilterBy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uxFilterFor2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uxFilterFor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tlpCombos As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblFilterBy As System.Windows.Forms.Label
    Friend WithEvents uxFilterBy2 As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblFilterBy2 As System.Windows.Forms.Label
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents lblFilterFor As System.Windows.Forms.Label
    Friend WithEvents uxFilterBy As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents uxFilterFor2 As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents uxSearchFilterItems As System.Windows.Forms.TextBox
    Friend WithEvents uxFilterTierOne As System.Windows.Forms.CheckBox
    Friend WithEvents lblFilterFor2 As System.Windows.Forms.Label
    Friend WithEvents uxFilterTierTwo As System.Windows.Forms.CheckBox
    Friend WithEvents uxResultCount As System.Windows.Forms.Label
    Friend WithEvents uxPreviousCheckIncompleteWarning As System.Windows.Forms.Label
    Friend WithEvents uxMaxCheckWarning As System.Windows.Forms.Label
    Friend WithEvents uxFilterFor As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblFilterDescription As System.Windows.Forms.Label
    Friend WithEvents lblExpand As Label
    Friend WithEvents lblContract As Label
End Class

Partial Class frmAssessment
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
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
        Dim Appearance35 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance36 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance37 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance38 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance39 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance40 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance41 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance42 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance43 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance44 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance45 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance46 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance47 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance48 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance49 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance50 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance51 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance52 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance53 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance54 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance55 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance56 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance57 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance58 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance59 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance60 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance61 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance62 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance63 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance64 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance65 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance66 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance67 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance68 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance69 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance70 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance71 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance72 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance73 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance74 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance75 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance76 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance77 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance78 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance79 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance80 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance81 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance82 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance83 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance84 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance85 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAssessment))
        Me.tbcAssessment = New System.Windows.Forms.TabControl()
        Me.tabHeader = New System.Windows.Forms.TabPage()
        Me.tlpHeader = New System.Windows.Forms.TableLayoutPanel()
        Me.btnStartAssessmentTop = New System.Windows.Forms.Button()
        Me.cboAssessmentTop = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.btnAssessmentProcedure = New System.Windows.Forms.Button()
        Me.btnAssessmentGuidance = New System.Windows.Forms.Button()
        Me.btnGetAssessments = New System.Windows.Forms.Button()
        Me.gridHeader = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.calcFormula = New Infragistics.Win.UltraWinCalcManager.UltraCalcManager(Me.components)
        Me.btnStartAssessment = New System.Windows.Forms.Button()
        Me.cboAssessment = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.txtAssessmentGuidance = New System.Windows.Forms.TextBox()
        Me.lblAssessment = New System.Windows.Forms.Label()
        Me.tabAssessment = New System.Windows.Forms.TabPage()
        Me.tlpAssessment = New System.Windows.Forms.TableLayoutPanel()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.lblQAFlag_Status = New System.Windows.Forms.Label()
        Me.lblQAFlag = New System.Windows.Forms.Label()
        Me.numQuantityRejected = New System.Windows.Forms.NumericUpDown()
        Me.lblQuantityRejected = New System.Windows.Forms.Label()
        Me.lblQuantityAccepted = New System.Windows.Forms.Label()
        Me.splAssessment = New System.Windows.Forms.SplitContainer()
        Me.tvQuestions = New System.Windows.Forms.TreeView()
        Me.gridAssessment = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.txtQuestionGuidance = New System.Windows.Forms.TextBox()
        Me.btnQuestionGuidance = New System.Windows.Forms.Button()
        Me.txtQAScore = New System.Windows.Forms.TextBox()
        Me.lblQAScore = New System.Windows.Forms.Label()
        Me.radQARed = New System.Windows.Forms.RadioButton()
        Me.radQAAmber = New System.Windows.Forms.RadioButton()
        Me.radQAGreen = New System.Windows.Forms.RadioButton()
        Me.txtComments = New System.Windows.Forms.TextBox()
        Me.lblComments = New System.Windows.Forms.Label()
        Me.numQuantityAccepted = New System.Windows.Forms.NumericUpDown()
        Me.tabLabelCheck = New System.Windows.Forms.TabPage()
        Me.tlpLabelCheck = New System.Windows.Forms.TableLayoutPanel()
        Me.lblLabelCheckStatus = New System.Windows.Forms.Label()
        Me.lblLabelCheckStatusCaption = New System.Windows.Forms.Label()
        Me.txtLabelCheckComments = New System.Windows.Forms.TextBox()
        Me.lblLabelCheckComments = New System.Windows.Forms.Label()
        Me.txtLabelCheckGuidance = New System.Windows.Forms.TextBox()
        Me.btnLabelCheckGuidance = New System.Windows.Forms.Button()
        Me.gridLabelCheck = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.tabShelfLife = New System.Windows.Forms.TabPage()
        Me.tlpShelfLife = New System.Windows.Forms.TableLayoutPanel()
        Me.cboShelfLifeDay = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblShelfLifeDay = New System.Windows.Forms.Label()
        Me.txtShelfLifeGuidance = New System.Windows.Forms.TextBox()
        Me.btnShelfLifeGuidance = New System.Windows.Forms.Button()
        Me.radShelfLifeRed = New System.Windows.Forms.RadioButton()
        Me.radShelfLifeAmber = New System.Windows.Forms.RadioButton()
        Me.radShelfLifeGreen = New System.Windows.Forms.RadioButton()
        Me.txtShelfLifeComments = New System.Windows.Forms.TextBox()
        Me.lblShelfLifeComments = New System.Windows.Forms.Label()
        Me.gridShelfLife = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.btnShelfLifeNext = New System.Windows.Forms.Button()
        Me.tabMultiCheck = New System.Windows.Forms.TabPage()
        Me.tlpMultiCheck = New System.Windows.Forms.TableLayoutPanel()
        Me.cboQuestionSection = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblMultiChecks = New System.Windows.Forms.Label()
        Me.gridMultiCheck = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.txtMultiCheckGuidance = New System.Windows.Forms.TextBox()
        Me.btnMultiCheckGuidance = New System.Windows.Forms.Button()
        Me.btnMultiChecksDown = New System.Windows.Forms.Button()
        Me.btnMultiChecksUp = New System.Windows.Forms.Button()
        Me.txtNumMultiChecks = New System.Windows.Forms.TextBox()
        Me.lblQuestionSection = New System.Windows.Forms.Label()
        Me.tabComments = New System.Windows.Forms.TabPage()
        Me.tlpComments = New System.Windows.Forms.TableLayoutPanel()
        Me.gridFooter = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.cboAction = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblAction = New System.Windows.Forms.Label()
        Me.numQtyReplaced_Overall = New System.Windows.Forms.NumericUpDown()
        Me.lblQtyReplaced_Overall = New System.Windows.Forms.Label()
        Me.lblQAFlag_Overall = New System.Windows.Forms.Label()
        Me.numQtyRejected_Overall = New System.Windows.Forms.NumericUpDown()
        Me.lblQtyRejected_Overall = New System.Windows.Forms.Label()
        Me.lblQtyAccepted_Overall = New System.Windows.Forms.Label()
        Me.txtScore_Overall = New System.Windows.Forms.TextBox()
        Me.lblScore_Overall = New System.Windows.Forms.Label()
        Me.radRed_Overall = New System.Windows.Forms.RadioButton()
        Me.radAmber_Overall = New System.Windows.Forms.RadioButton()
        Me.radGreen_Overall = New System.Windows.Forms.RadioButton()
        Me.txtComments_Overall = New System.Windows.Forms.TextBox()
        Me.numQtyAccepted_Overall = New System.Windows.Forms.NumericUpDown()
        Me.btnComplete_Overall = New System.Windows.Forms.Button()
        Me.lblComments_Overall = New System.Windows.Forms.LinkLabel()
        Me.tabSpec = New System.Windows.Forms.TabPage()
        Me.webSpec = New System.Windows.Forms.WebBrowser()
        Me.tabPrevious = New System.Windows.Forms.TabPage()
        Me.tlpPrevious = New System.Windows.Forms.TableLayoutPanel()
        Me.gridPrevious = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.dtpDateTo = New System.Windows.Forms.DateTimePicker()
        Me.lblDateTo = New System.Windows.Forms.Label()
        Me.lblDateFrom = New System.Windows.Forms.Label()
        Me.chkShowOutstandingOnly = New System.Windows.Forms.CheckBox()
        Me.btnFillPreviousGrid = New System.Windows.Forms.Button()
        Me.dtpDateFrom = New System.Windows.Forms.DateTimePicker()
        Me.chkFilterByAssessment = New System.Windows.Forms.CheckBox()
        Me.tsAdmin = New System.Windows.Forms.ToolStrip()
        Me.tbtnNew = New System.Windows.Forms.ToolStripButton()
        Me.tbtnSave = New System.Windows.Forms.ToolStripButton()
        Me.tbtnDelete = New System.Windows.Forms.ToolStripButton()
        Me.tbtnCopy = New System.Windows.Forms.ToolStripButton()
        Me.tbtnFind = New System.Windows.Forms.ToolStripButton()
        Me.tbtnComplete = New System.Windows.Forms.ToolStripButton()
        Me.tbtnLogCorrectiveAction = New System.Windows.Forms.ToolStripButton()
        Me.tbtnAttachment = New System.Windows.Forms.ToolStripButton()
        Me.tbtnSpellCheck = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.tbtnClose = New System.Windows.Forms.ToolStripButton()
        Me.spellChecker = New Infragistics.Win.UltraWinSpellChecker.UltraSpellChecker(Me.components)
        Me.tbcAssessment.SuspendLayout()
        Me.tabHeader.SuspendLayout()
        Me.tlpHeader.SuspendLayout()
        CType(Me.cboAssessmentTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.calcFormula, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAssessment, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAssessment.SuspendLayout()
        Me.tlpAssessment.SuspendLayout()
        CType(Me.numQuantityRejected, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splAssessment.Panel1.SuspendLayout()
        Me.splAssessment.Panel2.SuspendLayout()
        Me.splAssessment.SuspendLayout()
        CType(Me.gridAssessment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numQuantityAccepted, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabLabelCheck.SuspendLayout()
        Me.tlpLabelCheck.SuspendLayout()
        CType(Me.gridLabelCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabShelfLife.SuspendLayout()
        Me.tlpShelfLife.SuspendLayout()
        CType(Me.cboShelfLifeDay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridShelfLife, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabMultiCheck.SuspendLayout()
        Me.tlpMultiCheck.SuspendLayout()
        CType(Me.cboQuestionSection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridMultiCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabComments.SuspendLayout()
        Me.tlpComments.SuspendLayout()
        CType(Me.gridFooter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numQtyReplaced_Overall, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numQtyRejected_Overall, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numQtyAccepted_Overall, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSpec.SuspendLayout()
        Me.tabPrevious.SuspendLayout()
        Me.tlpPrevious.SuspendLayout()
        CType(Me.gridPrevious, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tsAdmin.SuspendLayout()
        CType(Me.spellChecker, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbcAssessment
        '
        Me.tbcAssessment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbcAssessment.Controls.Add(Me.tabHeader)
        Me.tbcAssessment.Controls.Add(Me.tabAssessment)
        Me.tbcAssessment.Controls.Add(Me.tabLabelCheck)
        Me.tbcAssessment.Controls.Add(Me.tabShelfLife)
        Me.tbcAssessment.Controls.Add(Me.tabMultiCheck)
        Me.tbcAssessment.Controls.Add(Me.tabComments)
        Me.tbcAssessment.Controls.Add(Me.tabSpec)
        Me.tbcAssessment.Controls.Add(Me.tabPrevious)
        Me.tbcAssessment.Location = New System.Drawing.Point(0, 37)
        Me.tbcAssessment.Name = "tbcAssessment"
        Me.tbcAssessment.SelectedIndex = 0
        Me.tbcAssessment.Size = New System.Drawing.Size(763, 485)
        Me.tbcAssessment.TabIndex = 0
        '
        'tabHeader
        '
        Me.tabHeader.Controls.Add(Me.tlpHeader)
        Me.tabHeader.Location = New System.Drawing.Point(4, 22)
        Me.tabHeader.Name = "tabHeader"
        Me.tabHeader.Padding = New System.Windows.Forms.Padding(3)
        Me.tabHeader.Size = New System.Drawing.Size(755, 459)
        Me.tabHeader.TabIndex = 0
        Me.tabHeader.Text = "Header Information {F1}"
        Me.tabHeader.UseVisualStyleBackColor = True
        '
        'tlpHeader
        '
        Me.tlpHeader.ColumnCount = 3
        Me.tlpHeader.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.tlpHeader.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tlpHeader.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.tlpHeader.Controls.Add(Me.btnStartAssessmentTop, 2, 0)
        Me.tlpHeader.Controls.Add(Me.cboAssessmentTop, 1, 0)
        Me.tlpHeader.Controls.Add(Me.btnAssessmentProcedure, 0, 4)
        Me.tlpHeader.Controls.Add(Me.btnAssessmentGuidance, 0, 3)
        Me.tlpHeader.Controls.Add(Me.btnGetAssessments, 0, 2)
        Me.tlpHeader.Controls.Add(Me.gridHeader, 0, 1)
        Me.tlpHeader.Controls.Add(Me.btnStartAssessment, 2, 2)
        Me.tlpHeader.Controls.Add(Me.cboAssessment, 1, 2)
        Me.tlpHeader.Controls.Add(Me.txtAssessmentGuidance, 1, 3)
        Me.tlpHeader.Controls.Add(Me.lblAssessment, 0, 0)
        Me.tlpHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpHeader.Location = New System.Drawing.Point(3, 3)
        Me.tlpHeader.Name = "tlpHeader"
        Me.tlpHeader.RowCount = 5
        Me.tlpHeader.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpHeader.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpHeader.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpHeader.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpHeader.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpHeader.Size = New System.Drawing.Size(749, 453)
        Me.tlpHeader.TabIndex = 1
        '
        'btnStartAssessmentTop
        '
        Me.btnStartAssessmentTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnStartAssessmentTop.AutoSize = True
        Me.btnStartAssessmentTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.btnStartAssessmentTop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnStartAssessmentTop.ForeColor = System.Drawing.Color.White
        Me.btnStartAssessmentTop.Location = New System.Drawing.Point(526, 3)
        Me.btnStartAssessmentTop.Name = "btnStartAssessmentTop"
        Me.btnStartAssessmentTop.Size = New System.Drawing.Size(220, 29)
        Me.btnStartAssessmentTop.TabIndex = 9
        Me.btnStartAssessmentTop.Text = "Start Assessment {F9}"
        Me.btnStartAssessmentTop.UseVisualStyleBackColor = False
        Me.btnStartAssessmentTop.Visible = False
        '
        'cboAssessmentTop
        '
        Me.cboAssessmentTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAssessmentTop.Location = New System.Drawing.Point(227, 3)
        Me.cboAssessmentTop.Name = "cboAssessmentTop"
        Me.cboAssessmentTop.Size = New System.Drawing.Size(293, 22)
        Me.cboAssessmentTop.TabIndex = 8
        Me.cboAssessmentTop.Visible = False
        '
        'btnAssessmentProcedure
        '
        Me.btnAssessmentProcedure.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnAssessmentProcedure.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.btnAssessmentProcedure.Enabled = False
        Me.btnAssessmentProcedure.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAssessmentProcedure.ForeColor = System.Drawing.Color.White
        Me.btnAssessmentProcedure.Location = New System.Drawing.Point(3, 427)
        Me.btnAssessmentProcedure.Name = "btnAssessmentProcedure"
        Me.btnAssessmentProcedure.Size = New System.Drawing.Size(218, 23)
        Me.btnAssessmentProcedure.TabIndex = 5
        Me.btnAssessmentProcedure.Text = "View Procedure"
        Me.btnAssessmentProcedure.UseVisualStyleBackColor = False
        '
        'btnAssessmentGuidance
        '
        Me.btnAssessmentGuidance.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnAssessmentGuidance.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.btnAssessmentGuidance.Enabled = False
        Me.btnAssessmentGuidance.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAssessmentGuidance.ForeColor = System.Drawing.Color.White
        Me.btnAssessmentGuidance.Location = New System.Drawing.Point(3, 398)
        Me.btnAssessmentGuidance.Name = "btnAssessmentGuidance"
        Me.btnAssessmentGuidance.Size = New System.Drawing.Size(218, 23)
        Me.btnAssessmentGuidance.TabIndex = 4
        Me.btnAssessmentGuidance.Text = "View Guidance"
        Me.btnAssessmentGuidance.UseVisualStyleBackColor = False
        '
        'btnGetAssessments
        '
        Me.btnGetAssessments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnGetAssessments.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.btnGetAssessments.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGetAssessments.ForeColor = System.Drawing.Color.White
        Me.btnGetAssessments.Location = New System.Drawing.Point(3, 363)
        Me.btnGetAssessments.Name = "btnGetAssessments"
        Me.btnGetAssessments.Size = New System.Drawing.Size(218, 29)
        Me.btnGetAssessments.TabIndex = 2
        Me.btnGetAssessments.Text = "Get Assessments  {F8}"
        Me.btnGetAssessments.UseVisualStyleBackColor = False
        '
        'gridHeader
        '
        Me.gridHeader.CalcManager = Me.calcFormula
        Me.tlpHeader.SetColumnSpan(Me.gridHeader, 3)
        Appearance1.BackColor = System.Drawing.SystemColors.Window
        Appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridHeader.DisplayLayout.Appearance = Appearance1
        Me.gridHeader.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridHeader.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance2.BorderColor = System.Drawing.SystemColors.Window
        Me.gridHeader.DisplayLayout.GroupByBox.Appearance = Appearance2
        Appearance3.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridHeader.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance3
        Me.gridHeader.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance4.BackColor2 = System.Drawing.SystemColors.Control
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance4.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridHeader.DisplayLayout.GroupByBox.PromptAppearance = Appearance4
        Me.gridHeader.DisplayLayout.MaxColScrollRegions = 1
        Me.gridHeader.DisplayLayout.MaxRowScrollRegions = 1
        Appearance5.BackColor = System.Drawing.SystemColors.Window
        Appearance5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridHeader.DisplayLayout.Override.ActiveCellAppearance = Appearance5
        Appearance6.BackColor = System.Drawing.SystemColors.Highlight
        Appearance6.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridHeader.DisplayLayout.Override.ActiveRowAppearance = Appearance6
        Me.gridHeader.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridHeader.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance7.BackColor = System.Drawing.SystemColors.Window
        Me.gridHeader.DisplayLayout.Override.CardAreaAppearance = Appearance7
        Appearance8.BorderColor = System.Drawing.Color.Silver
        Appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridHeader.DisplayLayout.Override.CellAppearance = Appearance8
        Me.gridHeader.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridHeader.DisplayLayout.Override.CellPadding = 0
        Appearance9.BackColor = System.Drawing.SystemColors.Control
        Appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance9.BorderColor = System.Drawing.SystemColors.Window
        Me.gridHeader.DisplayLayout.Override.GroupByRowAppearance = Appearance9
        Appearance10.TextHAlignAsString = "Left"
        Me.gridHeader.DisplayLayout.Override.HeaderAppearance = Appearance10
        Me.gridHeader.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.gridHeader.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance11.BackColor = System.Drawing.SystemColors.Window
        Appearance11.BorderColor = System.Drawing.Color.Silver
        Me.gridHeader.DisplayLayout.Override.RowAppearance = Appearance11
        Me.gridHeader.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance12.BackColor = System.Drawing.SystemColors.ControlLight
        Me.gridHeader.DisplayLayout.Override.TemplateAddRowAppearance = Appearance12
        Me.gridHeader.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridHeader.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridHeader.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridHeader.Location = New System.Drawing.Point(3, 38)
        Me.gridHeader.Name = "gridHeader"
        Me.gridHeader.Size = New System.Drawing.Size(743, 319)
        Me.gridHeader.TabIndex = 0
        '
        'calcFormula
        '
        Me.calcFormula.ContainingControl = Me
        '
        'btnStartAssessment
        '
        Me.btnStartAssessment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnStartAssessment.AutoSize = True
        Me.btnStartAssessment.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.btnStartAssessment.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnStartAssessment.ForeColor = System.Drawing.Color.White
        Me.btnStartAssessment.Location = New System.Drawing.Point(526, 363)
        Me.btnStartAssessment.Name = "btnStartAssessment"
        Me.btnStartAssessment.Size = New System.Drawing.Size(220, 29)
        Me.btnStartAssessment.TabIndex = 1
        Me.btnStartAssessment.Text = "Start Assessment {F9}"
        Me.btnStartAssessment.UseVisualStyleBackColor = False
        '
        'cboAssessment
        '
        Me.cboAssessment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance13.BorderColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(70, Byte), Integer))
        Appearance13.BorderColor2 = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.cboAssessment.Appearance = Appearance13
        Me.cboAssessment.BorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded4Thick
        Me.cboAssessment.Location = New System.Drawing.Point(227, 363)
        Me.cboAssessment.Name = "cboAssessment"
        Me.cboAssessment.Size = New System.Drawing.Size(293, 22)
        Me.cboAssessment.TabIndex = 3
        Me.cboAssessment.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'txtAssessmentGuidance
        '
        Me.txtAssessmentGuidance.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtAssessmentGuidance.BackColor = System.Drawing.SystemColors.Info
        Me.tlpHeader.SetColumnSpan(Me.txtAssessmentGuidance, 2)
        Me.txtAssessmentGuidance.Location = New System.Drawing.Point(227, 398)
        Me.txtAssessmentGuidance.Multiline = True
        Me.txtAssessmentGuidance.Name = "txtAssessmentGuidance"
        Me.txtAssessmentGuidance.ReadOnly = True
        Me.tlpHeader.SetRowSpan(Me.txtAssessmentGuidance, 2)
        Me.txtAssessmentGuidance.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAssessmentGuidance.Size = New System.Drawing.Size(519, 52)
        Me.txtAssessmentGuidance.TabIndex = 7
        '
        'lblAssessment
        '
        Me.lblAssessment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblAssessment.AutoSize = True
        Me.lblAssessment.Location = New System.Drawing.Point(3, 0)
        Me.lblAssessment.Name = "lblAssessment"
        Me.lblAssessment.Size = New System.Drawing.Size(218, 35)
        Me.lblAssessment.TabIndex = 10
        Me.lblAssessment.Text = "Select Assessment"
        Me.lblAssessment.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblAssessment.Visible = False
        '
        'tabAssessment
        '
        Me.tabAssessment.Controls.Add(Me.tlpAssessment)
        Me.tabAssessment.Location = New System.Drawing.Point(4, 22)
        Me.tabAssessment.Name = "tabAssessment"
        Me.tabAssessment.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAssessment.Size = New System.Drawing.Size(755, 459)
        Me.tabAssessment.TabIndex = 1
        Me.tabAssessment.Text = "Assessment {F2}"
        Me.tabAssessment.UseVisualStyleBackColor = True
        '
        'tlpAssessment
        '
        Me.tlpAssessment.ColumnCount = 5
        Me.tlpAssessment.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlpAssessment.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlpAssessment.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlpAssessment.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33332!))
        Me.tlpAssessment.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlpAssessment.Controls.Add(Me.btnNext, 4, 5)
        Me.tlpAssessment.Controls.Add(Me.lblQAFlag_Status, 1, 5)
        Me.tlpAssessment.Controls.Add(Me.lblQAFlag, 0, 5)
        Me.tlpAssessment.Controls.Add(Me.numQuantityRejected, 4, 3)
        Me.tlpAssessment.Controls.Add(Me.lblQuantityRejected, 3, 3)
        Me.tlpAssessment.Controls.Add(Me.lblQuantityAccepted, 0, 3)
        Me.tlpAssessment.Controls.Add(Me.splAssessment, 0, 0)
        Me.tlpAssessment.Controls.Add(Me.txtQuestionGuidance, 1, 1)
        Me.tlpAssessment.Controls.Add(Me.btnQuestionGuidance, 0, 1)
        Me.tlpAssessment.Controls.Add(Me.txtQAScore, 4, 4)
        Me.tlpAssessment.Controls.Add(Me.lblQAScore, 3, 4)
        Me.tlpAssessment.Controls.Add(Me.radQARed, 2, 4)
        Me.tlpAssessment.Controls.Add(Me.radQAAmber, 1, 4)
        Me.tlpAssessment.Controls.Add(Me.radQAGreen, 0, 4)
        Me.tlpAssessment.Controls.Add(Me.txtComments, 1, 2)
        Me.tlpAssessment.Controls.Add(Me.lblComments, 0, 2)
        Me.tlpAssessment.Controls.Add(Me.numQuantityAccepted, 2, 3)
        Me.tlpAssessment.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpAssessment.Location = New System.Drawing.Point(3, 3)
        Me.tlpAssessment.Name = "tlpAssessment"
        Me.tlpAssessment.RowCount = 7
        Me.tlpAssessment.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpAssessment.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpAssessment.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpAssessment.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpAssessment.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpAssessment.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpAssessment.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5.0!))
        Me.tlpAssessment.Size = New System.Drawing.Size(749, 453)
        Me.tlpAssessment.TabIndex = 2
        '
        'btnNext
        '
        Me.btnNext.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnNext.Location = New System.Drawing.Point(624, 425)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(122, 20)
        Me.btnNext.TabIndex = 28
        Me.btnNext.Text = "Next >>"
        Me.btnNext.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnNext.UseVisualStyleBackColor = True
        Me.btnNext.Visible = False
        '
        'lblQAFlag_Status
        '
        Me.lblQAFlag_Status.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblQAFlag_Status.BackColor = System.Drawing.Color.Gray
        Me.lblQAFlag_Status.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblQAFlag_Status.ForeColor = System.Drawing.Color.White
        Me.lblQAFlag_Status.Location = New System.Drawing.Point(127, 422)
        Me.lblQAFlag_Status.Name = "lblQAFlag_Status"
        Me.lblQAFlag_Status.Size = New System.Drawing.Size(118, 26)
        Me.lblQAFlag_Status.TabIndex = 27
        Me.lblQAFlag_Status.Text = "(None)"
        Me.lblQAFlag_Status.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblQAFlag_Status.Visible = False
        '
        'lblQAFlag
        '
        Me.lblQAFlag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblQAFlag.Location = New System.Drawing.Point(3, 422)
        Me.lblQAFlag.Name = "lblQAFlag"
        Me.lblQAFlag.Size = New System.Drawing.Size(118, 26)
        Me.lblQAFlag.TabIndex = 26
        Me.lblQAFlag.Text = "QA Flag"
        Me.lblQAFlag.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblQAFlag.Visible = False
        '
        'numQuantityRejected
        '
        Me.numQuantityRejected.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numQuantityRejected.Location = New System.Drawing.Point(624, 349)
        Me.numQuantityRejected.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numQuantityRejected.Name = "numQuantityRejected"
        Me.numQuantityRejected.Size = New System.Drawing.Size(122, 21)
        Me.numQuantityRejected.TabIndex = 25
        '
        'lblQuantityRejected
        '
        Me.lblQuantityRejected.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblQuantityRejected.Location = New System.Drawing.Point(375, 346)
        Me.lblQuantityRejected.Name = "lblQuantityRejected"
        Me.lblQuantityRejected.Size = New System.Drawing.Size(243, 30)
        Me.lblQuantityRejected.TabIndex = 23
        Me.lblQuantityRejected.Text = "Quantity Rejected"
        Me.lblQuantityRejected.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblQuantityAccepted
        '
        Me.lblQuantityAccepted.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tlpAssessment.SetColumnSpan(Me.lblQuantityAccepted, 2)
        Me.lblQuantityAccepted.Location = New System.Drawing.Point(3, 346)
        Me.lblQuantityAccepted.Name = "lblQuantityAccepted"
        Me.lblQuantityAccepted.Size = New System.Drawing.Size(242, 30)
        Me.lblQuantityAccepted.TabIndex = 22
        Me.lblQuantityAccepted.Text = "Quantity Accepted"
        Me.lblQuantityAccepted.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'splAssessment
        '
        Me.splAssessment.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.splAssessment.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tlpAssessment.SetColumnSpan(Me.splAssessment, 5)
        Me.splAssessment.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splAssessment.Location = New System.Drawing.Point(3, 3)
        Me.splAssessment.Name = "splAssessment"
        '
        'splAssessment.Panel1
        '
        Me.splAssessment.Panel1.Controls.Add(Me.tvQuestions)
        '
        'splAssessment.Panel2
        '
        Me.splAssessment.Panel2.Controls.Add(Me.gridAssessment)
        Me.splAssessment.Size = New System.Drawing.Size(743, 219)
        Me.splAssessment.SplitterDistance = 199
        Me.splAssessment.SplitterWidth = 6
        Me.splAssessment.TabIndex = 19
        '
        'tvQuestions
        '
        Me.tvQuestions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvQuestions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvQuestions.HideSelection = False
        Me.tvQuestions.Location = New System.Drawing.Point(0, 0)
        Me.tvQuestions.Name = "tvQuestions"
        Me.tvQuestions.Size = New System.Drawing.Size(197, 217)
        Me.tvQuestions.TabIndex = 0
        '
        'gridAssessment
        '
        Me.gridAssessment.CalcManager = Me.calcFormula
        Appearance14.BackColor = System.Drawing.SystemColors.Window
        Appearance14.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridAssessment.DisplayLayout.Appearance = Appearance14
        Me.gridAssessment.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridAssessment.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance15.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance15.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance15.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance15.BorderColor = System.Drawing.SystemColors.Window
        Me.gridAssessment.DisplayLayout.GroupByBox.Appearance = Appearance15
        Appearance16.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridAssessment.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance16
        Me.gridAssessment.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance17.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance17.BackColor2 = System.Drawing.SystemColors.Control
        Appearance17.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance17.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridAssessment.DisplayLayout.GroupByBox.PromptAppearance = Appearance17
        Me.gridAssessment.DisplayLayout.MaxColScrollRegions = 1
        Me.gridAssessment.DisplayLayout.MaxRowScrollRegions = 1
        Appearance18.BackColor = System.Drawing.SystemColors.Window
        Appearance18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridAssessment.DisplayLayout.Override.ActiveCellAppearance = Appearance18
        Appearance19.BackColor = System.Drawing.SystemColors.Highlight
        Appearance19.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridAssessment.DisplayLayout.Override.ActiveRowAppearance = Appearance19
        Me.gridAssessment.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridAssessment.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance20.BackColor = System.Drawing.SystemColors.Window
        Me.gridAssessment.DisplayLayout.Override.CardAreaAppearance = Appearance20
        Appearance21.BorderColor = System.Drawing.Color.Silver
        Appearance21.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridAssessment.DisplayLayout.Override.CellAppearance = Appearance21
        Me.gridAssessment.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridAssessment.DisplayLayout.Override.CellPadding = 0
        Appearance22.BackColor = System.Drawing.SystemColors.Control
        Appearance22.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance22.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance22.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance22.BorderColor = System.Drawing.SystemColors.Window
        Me.gridAssessment.DisplayLayout.Override.GroupByRowAppearance = Appearance22
        Appearance23.TextHAlignAsString = "Left"
        Me.gridAssessment.DisplayLayout.Override.HeaderAppearance = Appearance23
        Me.gridAssessment.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.gridAssessment.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance24.BackColor = System.Drawing.SystemColors.Window
        Appearance24.BorderColor = System.Drawing.Color.Silver
        Me.gridAssessment.DisplayLayout.Override.RowAppearance = Appearance24
        Me.gridAssessment.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance25.BackColor = System.Drawing.SystemColors.ControlLight
        Me.gridAssessment.DisplayLayout.Override.TemplateAddRowAppearance = Appearance25
        Me.gridAssessment.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridAssessment.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridAssessment.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridAssessment.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridAssessment.Location = New System.Drawing.Point(0, 0)
        Me.gridAssessment.Name = "gridAssessment"
        Me.gridAssessment.Size = New System.Drawing.Size(536, 217)
        Me.gridAssessment.TabIndex = 1
        '
        'txtQuestionGuidance
        '
        Me.txtQuestionGuidance.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtQuestionGuidance.BackColor = System.Drawing.SystemColors.Info
        Me.tlpAssessment.SetColumnSpan(Me.txtQuestionGuidance, 4)
        Me.txtQuestionGuidance.Location = New System.Drawing.Point(127, 228)
        Me.txtQuestionGuidance.Multiline = True
        Me.txtQuestionGuidance.Name = "txtQuestionGuidance"
        Me.txtQuestionGuidance.ReadOnly = True
        Me.txtQuestionGuidance.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtQuestionGuidance.Size = New System.Drawing.Size(619, 49)
        Me.txtQuestionGuidance.TabIndex = 12
        Me.txtQuestionGuidance.Visible = False
        '
        'btnQuestionGuidance
        '
        Me.btnQuestionGuidance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnQuestionGuidance.Location = New System.Drawing.Point(3, 228)
        Me.btnQuestionGuidance.Name = "btnQuestionGuidance"
        Me.btnQuestionGuidance.Size = New System.Drawing.Size(118, 49)
        Me.btnQuestionGuidance.TabIndex = 11
        Me.btnQuestionGuidance.Text = "Guidance"
        Me.btnQuestionGuidance.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnQuestionGuidance.UseVisualStyleBackColor = True
        Me.btnQuestionGuidance.Visible = False
        '
        'txtQAScore
        '
        Me.txtQAScore.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtQAScore.BackColor = System.Drawing.SystemColors.Window
        Me.txtQAScore.Location = New System.Drawing.Point(624, 379)
        Me.txtQAScore.Name = "txtQAScore"
        Me.txtQAScore.Size = New System.Drawing.Size(122, 21)
        Me.txtQAScore.TabIndex = 8
        Me.txtQAScore.Tag = "CheckScore"
        '
        'lblQAScore
        '
        Me.lblQAScore.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblQAScore.Location = New System.Drawing.Point(375, 376)
        Me.lblQAScore.Name = "lblQAScore"
        Me.lblQAScore.Size = New System.Drawing.Size(243, 25)
        Me.lblQAScore.TabIndex = 7
        Me.lblQAScore.Text = "Overall score"
        Me.lblQAScore.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'radQARed
        '
        Me.radQARed.Appearance = System.Windows.Forms.Appearance.Button
        Me.radQARed.BackColor = System.Drawing.SystemColors.Control
        Me.radQARed.Dock = System.Windows.Forms.DockStyle.Fill
        Me.radQARed.Location = New System.Drawing.Point(251, 379)
        Me.radQARed.Name = "radQARed"
        Me.radQARed.Size = New System.Drawing.Size(118, 40)
        Me.radQARed.TabIndex = 4
        Me.radQARed.TabStop = True
        Me.radQARed.Tag = "3"
        Me.radQARed.Text = "&Red"
        Me.radQARed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.radQARed.UseVisualStyleBackColor = False
        '
        'radQAAmber
        '
        Me.radQAAmber.Appearance = System.Windows.Forms.Appearance.Button
        Me.radQAAmber.BackColor = System.Drawing.SystemColors.Control
        Me.radQAAmber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.radQAAmber.Location = New System.Drawing.Point(127, 379)
        Me.radQAAmber.Name = "radQAAmber"
        Me.radQAAmber.Size = New System.Drawing.Size(118, 40)
        Me.radQAAmber.TabIndex = 3
        Me.radQAAmber.TabStop = True
        Me.radQAAmber.Tag = "2"
        Me.radQAAmber.Text = "&Amber"
        Me.radQAAmber.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.radQAAmber.UseVisualStyleBackColor = False
        '
        'radQAGreen
        '
        Me.radQAGreen.Appearance = System.Windows.Forms.Appearance.Button
        Me.radQAGreen.BackColor = System.Drawing.SystemColors.Control
        Me.radQAGreen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.radQAGreen.Location = New System.Drawing.Point(3, 379)
        Me.radQAGreen.Name = "radQAGreen"
        Me.radQAGreen.Size = New System.Drawing.Size(118, 40)
        Me.radQAGreen.TabIndex = 2
        Me.radQAGreen.TabStop = True
        Me.radQAGreen.Tag = "1"
        Me.radQAGreen.Text = "&Green"
        Me.radQAGreen.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.radQAGreen.UseVisualStyleBackColor = False
        '
        'txtComments
        '
        Me.txtComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpAssessment.SetColumnSpan(Me.txtComments, 4)
        Me.txtComments.Location = New System.Drawing.Point(127, 283)
        Me.txtComments.MaxLength = 2000
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComments.Size = New System.Drawing.Size(619, 60)
        Me.spellChecker.SetSpellCheckerSettings(Me.txtComments, New Infragistics.Win.UltraWinSpellChecker.SpellCheckerSettings(True))
        Me.txtComments.TabIndex = 10
        '
        'lblComments
        '
        Me.lblComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblComments.Location = New System.Drawing.Point(3, 280)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.Size = New System.Drawing.Size(118, 66)
        Me.lblComments.TabIndex = 9
        Me.lblComments.Text = "Comments"
        Me.lblComments.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'numQuantityAccepted
        '
        Me.numQuantityAccepted.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numQuantityAccepted.Location = New System.Drawing.Point(251, 349)
        Me.numQuantityAccepted.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numQuantityAccepted.Name = "numQuantityAccepted"
        Me.numQuantityAccepted.Size = New System.Drawing.Size(118, 21)
        Me.numQuantityAccepted.TabIndex = 24
        '
        'tabLabelCheck
        '
        Me.tabLabelCheck.Controls.Add(Me.tlpLabelCheck)
        Me.tabLabelCheck.Location = New System.Drawing.Point(4, 22)
        Me.tabLabelCheck.Name = "tabLabelCheck"
        Me.tabLabelCheck.Padding = New System.Windows.Forms.Padding(3)
        Me.tabLabelCheck.Size = New System.Drawing.Size(755, 459)
        Me.tabLabelCheck.TabIndex = 3
        Me.tabLabelCheck.Text = "Label check {F2}"
        Me.tabLabelCheck.UseVisualStyleBackColor = True
        '
        'tlpLabelCheck
        '
        Me.tlpLabelCheck.ColumnCount = 2
        Me.tlpLabelCheck.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpLabelCheck.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 80.0!))
        Me.tlpLabelCheck.Controls.Add(Me.lblLabelCheckStatus, 1, 3)
        Me.tlpLabelCheck.Controls.Add(Me.lblLabelCheckStatusCaption, 0, 3)
        Me.tlpLabelCheck.Controls.Add(Me.txtLabelCheckComments, 1, 2)
        Me.tlpLabelCheck.Controls.Add(Me.lblLabelCheckComments, 0, 2)
        Me.tlpLabelCheck.Controls.Add(Me.txtLabelCheckGuidance, 1, 1)
        Me.tlpLabelCheck.Controls.Add(Me.btnLabelCheckGuidance, 0, 1)
        Me.tlpLabelCheck.Controls.Add(Me.gridLabelCheck, 0, 0)
        Me.tlpLabelCheck.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpLabelCheck.Location = New System.Drawing.Point(3, 3)
        Me.tlpLabelCheck.Name = "tlpLabelCheck"
        Me.tlpLabelCheck.RowCount = 4
        Me.tlpLabelCheck.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpLabelCheck.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpLabelCheck.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpLabelCheck.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpLabelCheck.Size = New System.Drawing.Size(749, 453)
        Me.tlpLabelCheck.TabIndex = 0
        '
        'lblLabelCheckStatus
        '
        Me.lblLabelCheckStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblLabelCheckStatus.Location = New System.Drawing.Point(152, 423)
        Me.lblLabelCheckStatus.Name = "lblLabelCheckStatus"
        Me.lblLabelCheckStatus.Size = New System.Drawing.Size(594, 30)
        Me.lblLabelCheckStatus.TabIndex = 17
        Me.lblLabelCheckStatus.Text = "N/A"
        Me.lblLabelCheckStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLabelCheckStatusCaption
        '
        Me.lblLabelCheckStatusCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblLabelCheckStatusCaption.Location = New System.Drawing.Point(3, 423)
        Me.lblLabelCheckStatusCaption.Name = "lblLabelCheckStatusCaption"
        Me.lblLabelCheckStatusCaption.Size = New System.Drawing.Size(143, 30)
        Me.lblLabelCheckStatusCaption.TabIndex = 16
        Me.lblLabelCheckStatusCaption.Text = "Status"
        Me.lblLabelCheckStatusCaption.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLabelCheckComments
        '
        Me.txtLabelCheckComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLabelCheckComments.Location = New System.Drawing.Point(152, 360)
        Me.txtLabelCheckComments.MaxLength = 2000
        Me.txtLabelCheckComments.Multiline = True
        Me.txtLabelCheckComments.Name = "txtLabelCheckComments"
        Me.txtLabelCheckComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLabelCheckComments.Size = New System.Drawing.Size(594, 60)
        Me.spellChecker.SetSpellCheckerSettings(Me.txtLabelCheckComments, New Infragistics.Win.UltraWinSpellChecker.SpellCheckerSettings(True))
        Me.txtLabelCheckComments.TabIndex = 15
        '
        'lblLabelCheckComments
        '
        Me.lblLabelCheckComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblLabelCheckComments.Location = New System.Drawing.Point(3, 357)
        Me.lblLabelCheckComments.Name = "lblLabelCheckComments"
        Me.lblLabelCheckComments.Size = New System.Drawing.Size(143, 66)
        Me.lblLabelCheckComments.TabIndex = 14
        Me.lblLabelCheckComments.Text = "Comments"
        Me.lblLabelCheckComments.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtLabelCheckGuidance
        '
        Me.txtLabelCheckGuidance.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLabelCheckGuidance.BackColor = System.Drawing.SystemColors.Info
        Me.txtLabelCheckGuidance.Location = New System.Drawing.Point(152, 294)
        Me.txtLabelCheckGuidance.Multiline = True
        Me.txtLabelCheckGuidance.Name = "txtLabelCheckGuidance"
        Me.txtLabelCheckGuidance.ReadOnly = True
        Me.txtLabelCheckGuidance.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLabelCheckGuidance.Size = New System.Drawing.Size(594, 60)
        Me.txtLabelCheckGuidance.TabIndex = 13
        Me.txtLabelCheckGuidance.Visible = False
        '
        'btnLabelCheckGuidance
        '
        Me.btnLabelCheckGuidance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnLabelCheckGuidance.Location = New System.Drawing.Point(3, 294)
        Me.btnLabelCheckGuidance.Name = "btnLabelCheckGuidance"
        Me.btnLabelCheckGuidance.Size = New System.Drawing.Size(143, 60)
        Me.btnLabelCheckGuidance.TabIndex = 12
        Me.btnLabelCheckGuidance.Text = "Guidance"
        Me.btnLabelCheckGuidance.UseVisualStyleBackColor = True
        Me.btnLabelCheckGuidance.Visible = False
        '
        'gridLabelCheck
        '
        Me.gridLabelCheck.CalcManager = Me.calcFormula
        Me.tlpLabelCheck.SetColumnSpan(Me.gridLabelCheck, 2)
        Appearance26.BackColor = System.Drawing.SystemColors.Window
        Appearance26.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridLabelCheck.DisplayLayout.Appearance = Appearance26
        Me.gridLabelCheck.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridLabelCheck.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance27.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance27.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance27.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance27.BorderColor = System.Drawing.SystemColors.Window
        Me.gridLabelCheck.DisplayLayout.GroupByBox.Appearance = Appearance27
        Appearance28.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridLabelCheck.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance28
        Me.gridLabelCheck.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance29.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance29.BackColor2 = System.Drawing.SystemColors.Control
        Appearance29.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance29.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridLabelCheck.DisplayLayout.GroupByBox.PromptAppearance = Appearance29
        Me.gridLabelCheck.DisplayLayout.MaxColScrollRegions = 1
        Me.gridLabelCheck.DisplayLayout.MaxRowScrollRegions = 1
        Appearance30.BackColor = System.Drawing.SystemColors.Window
        Appearance30.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridLabelCheck.DisplayLayout.Override.ActiveCellAppearance = Appearance30
        Appearance31.BackColor = System.Drawing.SystemColors.Highlight
        Appearance31.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridLabelCheck.DisplayLayout.Override.ActiveRowAppearance = Appearance31
        Me.gridLabelCheck.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridLabelCheck.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance32.BackColor = System.Drawing.SystemColors.Window
        Me.gridLabelCheck.DisplayLayout.Override.CardAreaAppearance = Appearance32
        Appearance33.BorderColor = System.Drawing.Color.Silver
        Appearance33.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridLabelCheck.DisplayLayout.Override.CellAppearance = Appearance33
        Me.gridLabelCheck.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridLabelCheck.DisplayLayout.Override.CellPadding = 0
        Appearance34.BackColor = System.Drawing.SystemColors.Control
        Appearance34.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance34.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance34.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance34.BorderColor = System.Drawing.SystemColors.Window
        Me.gridLabelCheck.DisplayLayout.Override.GroupByRowAppearance = Appearance34
        Appearance35.TextHAlignAsString = "Left"
        Me.gridLabelCheck.DisplayLayout.Override.HeaderAppearance = Appearance35
        Me.gridLabelCheck.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.gridLabelCheck.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance36.BackColor = System.Drawing.SystemColors.Window
        Appearance36.BorderColor = System.Drawing.Color.Silver
        Me.gridLabelCheck.DisplayLayout.Override.RowAppearance = Appearance36
        Me.gridLabelCheck.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance37.BackColor = System.Drawing.SystemColors.ControlLight
        Me.gridLabelCheck.DisplayLayout.Override.TemplateAddRowAppearance = Appearance37
        Me.gridLabelCheck.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridLabelCheck.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridLabelCheck.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridLabelCheck.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridLabelCheck.Location = New System.Drawing.Point(3, 3)
        Me.gridLabelCheck.Name = "gridLabelCheck"
        Me.gridLabelCheck.Size = New System.Drawing.Size(743, 285)
        Me.gridLabelCheck.TabIndex = 2
        '
        'tabShelfLife
        '
        Me.tabShelfLife.Controls.Add(Me.tlpShelfLife)
        Me.tabShelfLife.Location = New System.Drawing.Point(4, 22)
        Me.tabShelfLife.Name = "tabShelfLife"
        Me.tabShelfLife.Padding = New System.Windows.Forms.Padding(3)
        Me.tabShelfLife.Size = New System.Drawing.Size(755, 459)
        Me.tabShelfLife.TabIndex = 4
        Me.tabShelfLife.Text = "Shelf life {F2}"
        Me.tabShelfLife.UseVisualStyleBackColor = True
        '
        'tlpShelfLife
        '
        Me.tlpShelfLife.ColumnCount = 4
        Me.tlpShelfLife.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlpShelfLife.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlpShelfLife.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlpShelfLife.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpShelfLife.Controls.Add(Me.cboShelfLifeDay, 1, 0)
        Me.tlpShelfLife.Controls.Add(Me.lblShelfLifeDay, 0, 0)
        Me.tlpShelfLife.Controls.Add(Me.txtShelfLifeGuidance, 1, 2)
        Me.tlpShelfLife.Controls.Add(Me.btnShelfLifeGuidance, 0, 2)
        Me.tlpShelfLife.Controls.Add(Me.radShelfLifeRed, 2, 4)
        Me.tlpShelfLife.Controls.Add(Me.radShelfLifeAmber, 1, 4)
        Me.tlpShelfLife.Controls.Add(Me.radShelfLifeGreen, 0, 4)
        Me.tlpShelfLife.Controls.Add(Me.txtShelfLifeComments, 1, 3)
        Me.tlpShelfLife.Controls.Add(Me.lblShelfLifeComments, 0, 3)
        Me.tlpShelfLife.Controls.Add(Me.gridShelfLife, 0, 1)
        Me.tlpShelfLife.Controls.Add(Me.btnShelfLifeNext, 3, 4)
        Me.tlpShelfLife.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpShelfLife.Location = New System.Drawing.Point(3, 3)
        Me.tlpShelfLife.Name = "tlpShelfLife"
        Me.tlpShelfLife.RowCount = 6
        Me.tlpShelfLife.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpShelfLife.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpShelfLife.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpShelfLife.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpShelfLife.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpShelfLife.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5.0!))
        Me.tlpShelfLife.Size = New System.Drawing.Size(749, 453)
        Me.tlpShelfLife.TabIndex = 3
        '
        'cboShelfLifeDay
        '
        Me.cboShelfLifeDay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpShelfLife.SetColumnSpan(Me.cboShelfLifeDay, 2)
        Me.cboShelfLifeDay.Location = New System.Drawing.Point(127, 3)
        Me.cboShelfLifeDay.Name = "cboShelfLifeDay"
        Me.cboShelfLifeDay.Size = New System.Drawing.Size(242, 22)
        Me.cboShelfLifeDay.TabIndex = 15
        '
        'lblShelfLifeDay
        '
        Me.lblShelfLifeDay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblShelfLifeDay.Location = New System.Drawing.Point(3, 0)
        Me.lblShelfLifeDay.Name = "lblShelfLifeDay"
        Me.lblShelfLifeDay.Size = New System.Drawing.Size(118, 32)
        Me.lblShelfLifeDay.TabIndex = 14
        Me.lblShelfLifeDay.Text = "Check day"
        Me.lblShelfLifeDay.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtShelfLifeGuidance
        '
        Me.txtShelfLifeGuidance.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtShelfLifeGuidance.BackColor = System.Drawing.SystemColors.Info
        Me.tlpShelfLife.SetColumnSpan(Me.txtShelfLifeGuidance, 3)
        Me.txtShelfLifeGuidance.Location = New System.Drawing.Point(127, 273)
        Me.txtShelfLifeGuidance.Multiline = True
        Me.txtShelfLifeGuidance.Name = "txtShelfLifeGuidance"
        Me.txtShelfLifeGuidance.ReadOnly = True
        Me.txtShelfLifeGuidance.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtShelfLifeGuidance.Size = New System.Drawing.Size(619, 60)
        Me.txtShelfLifeGuidance.TabIndex = 12
        Me.txtShelfLifeGuidance.Visible = False
        '
        'btnShelfLifeGuidance
        '
        Me.btnShelfLifeGuidance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnShelfLifeGuidance.Location = New System.Drawing.Point(3, 273)
        Me.btnShelfLifeGuidance.Name = "btnShelfLifeGuidance"
        Me.btnShelfLifeGuidance.Size = New System.Drawing.Size(118, 60)
        Me.btnShelfLifeGuidance.TabIndex = 11
        Me.btnShelfLifeGuidance.Text = "Guidance"
        Me.btnShelfLifeGuidance.UseVisualStyleBackColor = True
        Me.btnShelfLifeGuidance.Visible = False
        '
        'radShelfLifeRed
        '
        Me.radShelfLifeRed.Appearance = System.Windows.Forms.Appearance.Button
        Me.radShelfLifeRed.BackColor = System.Drawing.SystemColors.Control
        Me.radShelfLifeRed.Dock = System.Windows.Forms.DockStyle.Fill
        Me.radShelfLifeRed.Location = New System.Drawing.Point(251, 405)
        Me.radShelfLifeRed.Name = "radShelfLifeRed"
        Me.radShelfLifeRed.Size = New System.Drawing.Size(118, 40)
        Me.radShelfLifeRed.TabIndex = 4
        Me.radShelfLifeRed.TabStop = True
        Me.radShelfLifeRed.Tag = "3"
        Me.radShelfLifeRed.Text = "&Red"
        Me.radShelfLifeRed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.radShelfLifeRed.UseVisualStyleBackColor = False
        '
        'radShelfLifeAmber
        '
        Me.radShelfLifeAmber.Appearance = System.Windows.Forms.Appearance.Button
        Me.radShelfLifeAmber.BackColor = System.Drawing.SystemColors.Control
        Me.radShelfLifeAmber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.radShelfLifeAmber.Location = New System.Drawing.Point(127, 405)
        Me.radShelfLifeAmber.Name = "radShelfLifeAmber"
        Me.radShelfLifeAmber.Size = New System.Drawing.Size(118, 40)
        Me.radShelfLifeAmber.TabIndex = 3
        Me.radShelfLifeAmber.TabStop = True
        Me.radShelfLifeAmber.Tag = "2"
        Me.radShelfLifeAmber.Text = "&Amber"
        Me.radShelfLifeAmber.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.radShelfLifeAmber.UseVisualStyleBackColor = False
        '
        'radShelfLifeGreen
        '
        Me.radShelfLifeGreen.Appearance = System.Windows.Forms.Appearance.Button
        Me.radShelfLifeGreen.BackColor = System.Drawing.SystemColors.Control
        Me.radShelfLifeGreen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.radShelfLifeGreen.Location = New System.Drawing.Point(3, 405)
        Me.radShelfLifeGreen.Name = "radShelfLifeGreen"
        Me.radShelfLifeGreen.Size = New System.Drawing.Size(118, 40)
        Me.radShelfLifeGreen.TabIndex = 2
        Me.radShelfLifeGreen.TabStop = True
        Me.radShelfLifeGreen.Tag = "1"
        Me.radShelfLifeGreen.Text = "&Green"
        Me.radShelfLifeGreen.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.radShelfLifeGreen.UseVisualStyleBackColor = False
        '
        'txtShelfLifeComments
        '
        Me.txtShelfLifeComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpShelfLife.SetColumnSpan(Me.txtShelfLifeComments, 3)
        Me.txtShelfLifeComments.Location = New System.Drawing.Point(127, 339)
        Me.txtShelfLifeComments.MaxLength = 2000
        Me.txtShelfLifeComments.Multiline = True
        Me.txtShelfLifeComments.Name = "txtShelfLifeComments"
        Me.txtShelfLifeComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtShelfLifeComments.Size = New System.Drawing.Size(619, 60)
        Me.spellChecker.SetSpellCheckerSettings(Me.txtShelfLifeComments, New Infragistics.Win.UltraWinSpellChecker.SpellCheckerSettings(True))
        Me.txtShelfLifeComments.TabIndex = 10
        '
        'lblShelfLifeComments
        '
        Me.lblShelfLifeComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblShelfLifeComments.Location = New System.Drawing.Point(3, 336)
        Me.lblShelfLifeComments.Name = "lblShelfLifeComments"
        Me.lblShelfLifeComments.Size = New System.Drawing.Size(118, 66)
        Me.lblShelfLifeComments.TabIndex = 9
        Me.lblShelfLifeComments.Text = "Comments"
        Me.lblShelfLifeComments.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'gridShelfLife
        '
        Me.gridShelfLife.CalcManager = Me.calcFormula
        Me.tlpShelfLife.SetColumnSpan(Me.gridShelfLife, 4)
        Appearance38.BackColor = System.Drawing.SystemColors.Window
        Appearance38.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridShelfLife.DisplayLayout.Appearance = Appearance38
        Me.gridShelfLife.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridShelfLife.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance39.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance39.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance39.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance39.BorderColor = System.Drawing.SystemColors.Window
        Me.gridShelfLife.DisplayLayout.GroupByBox.Appearance = Appearance39
        Appearance40.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridShelfLife.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance40
        Me.gridShelfLife.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance41.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance41.BackColor2 = System.Drawing.SystemColors.Control
        Appearance41.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance41.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridShelfLife.DisplayLayout.GroupByBox.PromptAppearance = Appearance41
        Me.gridShelfLife.DisplayLayout.MaxColScrollRegions = 1
        Me.gridShelfLife.DisplayLayout.MaxRowScrollRegions = 1
        Appearance42.BackColor = System.Drawing.SystemColors.Window
        Appearance42.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridShelfLife.DisplayLayout.Override.ActiveCellAppearance = Appearance42
        Appearance43.BackColor = System.Drawing.SystemColors.Highlight
        Appearance43.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridShelfLife.DisplayLayout.Override.ActiveRowAppearance = Appearance43
        Me.gridShelfLife.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridShelfLife.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance44.BackColor = System.Drawing.SystemColors.Window
        Me.gridShelfLife.DisplayLayout.Override.CardAreaAppearance = Appearance44
        Appearance45.BorderColor = System.Drawing.Color.Silver
        Appearance45.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridShelfLife.DisplayLayout.Override.CellAppearance = Appearance45
        Me.gridShelfLife.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridShelfLife.DisplayLayout.Override.CellPadding = 0
        Appearance46.BackColor = System.Drawing.SystemColors.Control
        Appearance46.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance46.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance46.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance46.BorderColor = System.Drawing.SystemColors.Window
        Me.gridShelfLife.DisplayLayout.Override.GroupByRowAppearance = Appearance46
        Appearance47.TextHAlignAsString = "Left"
        Me.gridShelfLife.DisplayLayout.Override.HeaderAppearance = Appearance47
        Me.gridShelfLife.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.gridShelfLife.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance48.BackColor = System.Drawing.SystemColors.Window
        Appearance48.BorderColor = System.Drawing.Color.Silver
        Me.gridShelfLife.DisplayLayout.Override.RowAppearance = Appearance48
        Me.gridShelfLife.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance49.BackColor = System.Drawing.SystemColors.ControlLight
        Me.gridShelfLife.DisplayLayout.Override.TemplateAddRowAppearance = Appearance49
        Me.gridShelfLife.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridShelfLife.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridShelfLife.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridShelfLife.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridShelfLife.Location = New System.Drawing.Point(3, 35)
        Me.gridShelfLife.Name = "gridShelfLife"
        Me.gridShelfLife.Size = New System.Drawing.Size(743, 232)
        Me.gridShelfLife.TabIndex = 1
        '
        'btnShelfLifeNext
        '
        Me.btnShelfLifeNext.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnShelfLifeNext.Location = New System.Drawing.Point(615, 405)
        Me.btnShelfLifeNext.Name = "btnShelfLifeNext"
        Me.btnShelfLifeNext.Size = New System.Drawing.Size(131, 40)
        Me.btnShelfLifeNext.TabIndex = 16
        Me.btnShelfLifeNext.Text = "Next >>"
        Me.btnShelfLifeNext.UseVisualStyleBackColor = True
        '
        'tabMultiCheck
        '
        Me.tabMultiCheck.Controls.Add(Me.tlpMultiCheck)
        Me.tabMultiCheck.Location = New System.Drawing.Point(4, 22)
        Me.tabMultiCheck.Name = "tabMultiCheck"
        Me.tabMultiCheck.Padding = New System.Windows.Forms.Padding(3)
        Me.tabMultiCheck.Size = New System.Drawing.Size(755, 459)
        Me.tabMultiCheck.TabIndex = 7
        Me.tabMultiCheck.Text = "Multi check {F2}"
        Me.tabMultiCheck.UseVisualStyleBackColor = True
        '
        'tlpMultiCheck
        '
        Me.tlpMultiCheck.ColumnCount = 7
        Me.tlpMultiCheck.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpMultiCheck.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpMultiCheck.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpMultiCheck.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpMultiCheck.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpMultiCheck.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpMultiCheck.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpMultiCheck.Controls.Add(Me.cboQuestionSection, 5, 0)
        Me.tlpMultiCheck.Controls.Add(Me.lblMultiChecks, 0, 0)
        Me.tlpMultiCheck.Controls.Add(Me.gridMultiCheck, 0, 1)
        Me.tlpMultiCheck.Controls.Add(Me.txtMultiCheckGuidance, 1, 2)
        Me.tlpMultiCheck.Controls.Add(Me.btnMultiCheckGuidance, 0, 2)
        Me.tlpMultiCheck.Controls.Add(Me.btnMultiChecksDown, 1, 0)
        Me.tlpMultiCheck.Controls.Add(Me.btnMultiChecksUp, 3, 0)
        Me.tlpMultiCheck.Controls.Add(Me.txtNumMultiChecks, 2, 0)
        Me.tlpMultiCheck.Controls.Add(Me.lblQuestionSection, 4, 0)
        Me.tlpMultiCheck.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpMultiCheck.Location = New System.Drawing.Point(3, 3)
        Me.tlpMultiCheck.Name = "tlpMultiCheck"
        Me.tlpMultiCheck.RowCount = 3
        Me.tlpMultiCheck.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpMultiCheck.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpMultiCheck.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpMultiCheck.Size = New System.Drawing.Size(749, 453)
        Me.tlpMultiCheck.TabIndex = 0
        '
        'cboQuestionSection
        '
        Me.cboQuestionSection.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cboQuestionSection.Location = New System.Drawing.Point(419, 5)
        Me.cboQuestionSection.Name = "cboQuestionSection"
        Me.cboQuestionSection.Size = New System.Drawing.Size(233, 22)
        Me.cboQuestionSection.TabIndex = 18
        '
        'lblMultiChecks
        '
        Me.lblMultiChecks.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblMultiChecks.AutoSize = True
        Me.lblMultiChecks.Location = New System.Drawing.Point(27, 9)
        Me.lblMultiChecks.Name = "lblMultiChecks"
        Me.lblMultiChecks.Size = New System.Drawing.Size(113, 13)
        Me.lblMultiChecks.TabIndex = 1
        Me.lblMultiChecks.Text = "Number of Checks"
        '
        'gridMultiCheck
        '
        Me.gridMultiCheck.CalcManager = Me.calcFormula
        Me.tlpMultiCheck.SetColumnSpan(Me.gridMultiCheck, 7)
        Appearance50.BackColor = System.Drawing.SystemColors.Window
        Appearance50.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridMultiCheck.DisplayLayout.Appearance = Appearance50
        Me.gridMultiCheck.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridMultiCheck.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance51.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance51.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance51.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance51.BorderColor = System.Drawing.SystemColors.Window
        Me.gridMultiCheck.DisplayLayout.GroupByBox.Appearance = Appearance51
        Appearance52.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridMultiCheck.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance52
        Me.gridMultiCheck.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance53.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance53.BackColor2 = System.Drawing.SystemColors.Control
        Appearance53.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance53.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridMultiCheck.DisplayLayout.GroupByBox.PromptAppearance = Appearance53
        Me.gridMultiCheck.DisplayLayout.MaxColScrollRegions = 1
        Me.gridMultiCheck.DisplayLayout.MaxRowScrollRegions = 1
        Appearance54.BackColor = System.Drawing.SystemColors.Window
        Appearance54.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridMultiCheck.DisplayLayout.Override.ActiveCellAppearance = Appearance54
        Appearance55.BackColor = System.Drawing.SystemColors.Highlight
        Appearance55.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridMultiCheck.DisplayLayout.Override.ActiveRowAppearance = Appearance55
        Me.gridMultiCheck.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridMultiCheck.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance56.BackColor = System.Drawing.SystemColors.Window
        Me.gridMultiCheck.DisplayLayout.Override.CardAreaAppearance = Appearance56
        Appearance57.BorderColor = System.Drawing.Color.Silver
        Appearance57.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridMultiCheck.DisplayLayout.Override.CellAppearance = Appearance57
        Me.gridMultiCheck.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridMultiCheck.DisplayLayout.Override.CellPadding = 0
        Appearance58.BackColor = System.Drawing.SystemColors.Control
        Appearance58.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance58.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance58.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance58.BorderColor = System.Drawing.SystemColors.Window
        Me.gridMultiCheck.DisplayLayout.Override.GroupByRowAppearance = Appearance58
        Appearance59.TextHAlignAsString = "Left"
        Me.gridMultiCheck.DisplayLayout.Override.HeaderAppearance = Appearance59
        Me.gridMultiCheck.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.gridMultiCheck.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance60.BackColor = System.Drawing.SystemColors.Window
        Appearance60.BorderColor = System.Drawing.Color.Silver
        Me.gridMultiCheck.DisplayLayout.Override.RowAppearance = Appearance60
        Me.gridMultiCheck.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance61.BackColor = System.Drawing.SystemColors.ControlLight
        Me.gridMultiCheck.DisplayLayout.Override.TemplateAddRowAppearance = Appearance61
        Me.gridMultiCheck.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridMultiCheck.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridMultiCheck.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridMultiCheck.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridMultiCheck.Location = New System.Drawing.Point(3, 35)
        Me.gridMultiCheck.Name = "gridMultiCheck"
        Me.gridMultiCheck.Size = New System.Drawing.Size(845, 349)
        Me.gridMultiCheck.TabIndex = 5
        Me.gridMultiCheck.Text = "UltraGrid1"
        '
        'txtMultiCheckGuidance
        '
        Me.txtMultiCheckGuidance.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMultiCheckGuidance.BackColor = System.Drawing.SystemColors.Info
        Me.tlpMultiCheck.SetColumnSpan(Me.txtMultiCheckGuidance, 6)
        Me.txtMultiCheckGuidance.Location = New System.Drawing.Point(146, 390)
        Me.txtMultiCheckGuidance.Multiline = True
        Me.txtMultiCheckGuidance.Name = "txtMultiCheckGuidance"
        Me.txtMultiCheckGuidance.ReadOnly = True
        Me.txtMultiCheckGuidance.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMultiCheckGuidance.Size = New System.Drawing.Size(702, 60)
        Me.txtMultiCheckGuidance.TabIndex = 15
        '
        'btnMultiCheckGuidance
        '
        Me.btnMultiCheckGuidance.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMultiCheckGuidance.Location = New System.Drawing.Point(3, 390)
        Me.btnMultiCheckGuidance.Name = "btnMultiCheckGuidance"
        Me.btnMultiCheckGuidance.Size = New System.Drawing.Size(137, 60)
        Me.btnMultiCheckGuidance.TabIndex = 14
        Me.btnMultiCheckGuidance.Text = "Guidance"
        Me.btnMultiCheckGuidance.UseVisualStyleBackColor = True
        '
        'btnMultiChecksDown
        '
        Me.btnMultiChecksDown.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnMultiChecksDown.Location = New System.Drawing.Point(146, 3)
        Me.btnMultiChecksDown.Name = "btnMultiChecksDown"
        Me.btnMultiChecksDown.Size = New System.Drawing.Size(26, 26)
        Me.btnMultiChecksDown.TabIndex = 4
        Me.btnMultiChecksDown.Text = "-"
        Me.btnMultiChecksDown.UseVisualStyleBackColor = True
        '
        'btnMultiChecksUp
        '
        Me.btnMultiChecksUp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnMultiChecksUp.Location = New System.Drawing.Point(278, 3)
        Me.btnMultiChecksUp.Name = "btnMultiChecksUp"
        Me.btnMultiChecksUp.Size = New System.Drawing.Size(26, 26)
        Me.btnMultiChecksUp.TabIndex = 3
        Me.btnMultiChecksUp.Text = "+"
        Me.btnMultiChecksUp.UseVisualStyleBackColor = True
        '
        'txtNumMultiChecks
        '
        Me.txtNumMultiChecks.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtNumMultiChecks.Location = New System.Drawing.Point(178, 5)
        Me.txtNumMultiChecks.Name = "txtNumMultiChecks"
        Me.txtNumMultiChecks.ReadOnly = True
        Me.txtNumMultiChecks.Size = New System.Drawing.Size(94, 21)
        Me.txtNumMultiChecks.TabIndex = 16
        '
        'lblQuestionSection
        '
        Me.lblQuestionSection.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblQuestionSection.AutoSize = True
        Me.lblQuestionSection.Location = New System.Drawing.Point(310, 9)
        Me.lblQuestionSection.Name = "lblQuestionSection"
        Me.lblQuestionSection.Size = New System.Drawing.Size(103, 13)
        Me.lblQuestionSection.TabIndex = 17
        Me.lblQuestionSection.Text = "Question Section"
        '
        'tabComments
        '
        Me.tabComments.Controls.Add(Me.tlpComments)
        Me.tabComments.Location = New System.Drawing.Point(4, 22)
        Me.tabComments.Name = "tabComments"
        Me.tabComments.Padding = New System.Windows.Forms.Padding(3)
        Me.tabComments.Size = New System.Drawing.Size(755, 459)
        Me.tabComments.TabIndex = 6
        Me.tabComments.Text = "Comments {F3}"
        Me.tabComments.UseVisualStyleBackColor = True
        '
        'tlpComments
        '
        Me.tlpComments.ColumnCount = 6
        Me.tlpComments.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66556!))
        Me.tlpComments.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66556!))
        Me.tlpComments.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66556!))
        Me.tlpComments.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66889!))
        Me.tlpComments.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66556!))
        Me.tlpComments.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66889!))
        Me.tlpComments.Controls.Add(Me.gridFooter, 0, 0)
        Me.tlpComments.Controls.Add(Me.cboAction, 2, 5)
        Me.tlpComments.Controls.Add(Me.lblAction, 0, 5)
        Me.tlpComments.Controls.Add(Me.numQtyReplaced_Overall, 4, 3)
        Me.tlpComments.Controls.Add(Me.lblQtyReplaced_Overall, 3, 3)
        Me.tlpComments.Controls.Add(Me.lblQAFlag_Overall, 0, 4)
        Me.tlpComments.Controls.Add(Me.numQtyRejected_Overall, 5, 2)
        Me.tlpComments.Controls.Add(Me.lblQtyRejected_Overall, 3, 2)
        Me.tlpComments.Controls.Add(Me.lblQtyAccepted_Overall, 0, 2)
        Me.tlpComments.Controls.Add(Me.txtScore_Overall, 2, 3)
        Me.tlpComments.Controls.Add(Me.lblScore_Overall, 0, 3)
        Me.tlpComments.Controls.Add(Me.radRed_Overall, 3, 4)
        Me.tlpComments.Controls.Add(Me.radAmber_Overall, 2, 4)
        Me.tlpComments.Controls.Add(Me.radGreen_Overall, 1, 4)
        Me.tlpComments.Controls.Add(Me.txtComments_Overall, 1, 1)
        Me.tlpComments.Controls.Add(Me.numQtyAccepted_Overall, 2, 2)
        Me.tlpComments.Controls.Add(Me.btnComplete_Overall, 5, 4)
        Me.tlpComments.Controls.Add(Me.lblComments_Overall, 0, 1)
        Me.tlpComments.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpComments.Location = New System.Drawing.Point(3, 3)
        Me.tlpComments.Name = "tlpComments"
        Me.tlpComments.RowCount = 7
        Me.tlpComments.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpComments.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpComments.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpComments.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpComments.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpComments.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpComments.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5.0!))
        Me.tlpComments.Size = New System.Drawing.Size(749, 453)
        Me.tlpComments.TabIndex = 3
        '
        'gridFooter
        '
        Me.gridFooter.CalcManager = Me.calcFormula
        Me.tlpComments.SetColumnSpan(Me.gridFooter, 6)
        Appearance62.BackColor = System.Drawing.SystemColors.Window
        Appearance62.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridFooter.DisplayLayout.Appearance = Appearance62
        Me.gridFooter.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridFooter.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance63.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance63.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance63.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance63.BorderColor = System.Drawing.SystemColors.Window
        Me.gridFooter.DisplayLayout.GroupByBox.Appearance = Appearance63
        Appearance64.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridFooter.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance64
        Me.gridFooter.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance65.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance65.BackColor2 = System.Drawing.SystemColors.Control
        Appearance65.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance65.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridFooter.DisplayLayout.GroupByBox.PromptAppearance = Appearance65
        Me.gridFooter.DisplayLayout.MaxColScrollRegions = 1
        Me.gridFooter.DisplayLayout.MaxRowScrollRegions = 1
        Appearance66.BackColor = System.Drawing.SystemColors.Window
        Appearance66.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridFooter.DisplayLayout.Override.ActiveCellAppearance = Appearance66
        Appearance67.BackColor = System.Drawing.SystemColors.Highlight
        Appearance67.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridFooter.DisplayLayout.Override.ActiveRowAppearance = Appearance67
        Me.gridFooter.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridFooter.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance68.BackColor = System.Drawing.SystemColors.Window
        Me.gridFooter.DisplayLayout.Override.CardAreaAppearance = Appearance68
        Appearance69.BorderColor = System.Drawing.Color.Silver
        Appearance69.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridFooter.DisplayLayout.Override.CellAppearance = Appearance69
        Me.gridFooter.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridFooter.DisplayLayout.Override.CellPadding = 0
        Appearance70.BackColor = System.Drawing.SystemColors.Control
        Appearance70.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance70.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance70.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance70.BorderColor = System.Drawing.SystemColors.Window
        Me.gridFooter.DisplayLayout.Override.GroupByRowAppearance = Appearance70
        Appearance71.TextHAlignAsString = "Left"
        Me.gridFooter.DisplayLayout.Override.HeaderAppearance = Appearance71
        Me.gridFooter.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.gridFooter.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance72.BackColor = System.Drawing.SystemColors.Window
        Appearance72.BorderColor = System.Drawing.Color.Silver
        Me.gridFooter.DisplayLayout.Override.RowAppearance = Appearance72
        Me.gridFooter.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance73.BackColor = System.Drawing.SystemColors.ControlLight
        Me.gridFooter.DisplayLayout.Override.TemplateAddRowAppearance = Appearance73
        Me.gridFooter.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridFooter.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridFooter.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridFooter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridFooter.Location = New System.Drawing.Point(3, 3)
        Me.gridFooter.Name = "gridFooter"
        Me.gridFooter.Size = New System.Drawing.Size(743, 100)
        Me.gridFooter.TabIndex = 32
        Me.gridFooter.Visible = False
        '
        'cboAction
        '
        Me.cboAction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpComments.SetColumnSpan(Me.cboAction, 3)
        Me.cboAction.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.cboAction.Location = New System.Drawing.Point(251, 423)
        Me.cboAction.Name = "cboAction"
        Me.cboAction.Size = New System.Drawing.Size(366, 22)
        Me.cboAction.TabIndex = 31
        Me.cboAction.Visible = False
        '
        'lblAction
        '
        Me.lblAction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblAction.AutoSize = True
        Me.tlpComments.SetColumnSpan(Me.lblAction, 2)
        Me.lblAction.Location = New System.Drawing.Point(3, 420)
        Me.lblAction.Name = "lblAction"
        Me.lblAction.Size = New System.Drawing.Size(242, 28)
        Me.lblAction.TabIndex = 30
        Me.lblAction.Text = "Action"
        Me.lblAction.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblAction.Visible = False
        '
        'numQtyReplaced_Overall
        '
        Me.numQtyReplaced_Overall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numQtyReplaced_Overall.Location = New System.Drawing.Point(623, 296)
        Me.numQtyReplaced_Overall.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numQtyReplaced_Overall.Name = "numQtyReplaced_Overall"
        Me.numQtyReplaced_Overall.Size = New System.Drawing.Size(123, 21)
        Me.numQtyReplaced_Overall.TabIndex = 29
        '
        'lblQtyReplaced_Overall
        '
        Me.lblQtyReplaced_Overall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblQtyReplaced_Overall.AutoSize = True
        Me.tlpComments.SetColumnSpan(Me.lblQtyReplaced_Overall, 2)
        Me.lblQtyReplaced_Overall.Location = New System.Drawing.Point(375, 293)
        Me.lblQtyReplaced_Overall.Name = "lblQtyReplaced_Overall"
        Me.lblQtyReplaced_Overall.Size = New System.Drawing.Size(242, 27)
        Me.lblQtyReplaced_Overall.TabIndex = 28
        Me.lblQtyReplaced_Overall.Text = "Quantity Replaced"
        Me.lblQtyReplaced_Overall.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblQAFlag_Overall
        '
        Me.lblQAFlag_Overall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblQAFlag_Overall.Location = New System.Drawing.Point(3, 320)
        Me.lblQAFlag_Overall.Name = "lblQAFlag_Overall"
        Me.lblQAFlag_Overall.Size = New System.Drawing.Size(118, 100)
        Me.lblQAFlag_Overall.TabIndex = 26
        Me.lblQAFlag_Overall.Text = "QA Flag"
        Me.lblQAFlag_Overall.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'numQtyRejected_Overall
        '
        Me.numQtyRejected_Overall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numQtyRejected_Overall.Location = New System.Drawing.Point(623, 269)
        Me.numQtyRejected_Overall.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numQtyRejected_Overall.Name = "numQtyRejected_Overall"
        Me.numQtyRejected_Overall.Size = New System.Drawing.Size(123, 21)
        Me.numQtyRejected_Overall.TabIndex = 25
        '
        'lblQtyRejected_Overall
        '
        Me.lblQtyRejected_Overall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblQtyRejected_Overall.AutoSize = True
        Me.tlpComments.SetColumnSpan(Me.lblQtyRejected_Overall, 2)
        Me.lblQtyRejected_Overall.Location = New System.Drawing.Point(375, 266)
        Me.lblQtyRejected_Overall.Name = "lblQtyRejected_Overall"
        Me.lblQtyRejected_Overall.Size = New System.Drawing.Size(242, 27)
        Me.lblQtyRejected_Overall.TabIndex = 23
        Me.lblQtyRejected_Overall.Text = "Quantity Rejected"
        Me.lblQtyRejected_Overall.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblQtyAccepted_Overall
        '
        Me.lblQtyAccepted_Overall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblQtyAccepted_Overall.AutoSize = True
        Me.tlpComments.SetColumnSpan(Me.lblQtyAccepted_Overall, 2)
        Me.lblQtyAccepted_Overall.Location = New System.Drawing.Point(3, 266)
        Me.lblQtyAccepted_Overall.Name = "lblQtyAccepted_Overall"
        Me.lblQtyAccepted_Overall.Size = New System.Drawing.Size(242, 27)
        Me.lblQtyAccepted_Overall.TabIndex = 22
        Me.lblQtyAccepted_Overall.Text = "Quantity Accepted"
        Me.lblQtyAccepted_Overall.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtScore_Overall
        '
        Me.txtScore_Overall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScore_Overall.BackColor = System.Drawing.SystemColors.Window
        Me.txtScore_Overall.Location = New System.Drawing.Point(251, 296)
        Me.txtScore_Overall.Name = "txtScore_Overall"
        Me.txtScore_Overall.Size = New System.Drawing.Size(118, 21)
        Me.txtScore_Overall.TabIndex = 8
        Me.txtScore_Overall.Tag = "CheckScore"
        '
        'lblScore_Overall
        '
        Me.lblScore_Overall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblScore_Overall.AutoSize = True
        Me.tlpComments.SetColumnSpan(Me.lblScore_Overall, 2)
        Me.lblScore_Overall.Location = New System.Drawing.Point(3, 293)
        Me.lblScore_Overall.Name = "lblScore_Overall"
        Me.lblScore_Overall.Size = New System.Drawing.Size(242, 27)
        Me.lblScore_Overall.TabIndex = 7
        Me.lblScore_Overall.Text = "Overall score"
        Me.lblScore_Overall.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'radRed_Overall
        '
        Me.radRed_Overall.Appearance = System.Windows.Forms.Appearance.Button
        Me.radRed_Overall.BackColor = System.Drawing.SystemColors.Control
        Me.radRed_Overall.Dock = System.Windows.Forms.DockStyle.Fill
        Me.radRed_Overall.Location = New System.Drawing.Point(375, 323)
        Me.radRed_Overall.Name = "radRed_Overall"
        Me.radRed_Overall.Size = New System.Drawing.Size(118, 94)
        Me.radRed_Overall.TabIndex = 4
        Me.radRed_Overall.TabStop = True
        Me.radRed_Overall.Tag = "3"
        Me.radRed_Overall.Text = "&Red"
        Me.radRed_Overall.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.radRed_Overall.UseVisualStyleBackColor = False
        '
        'radAmber_Overall
        '
        Me.radAmber_Overall.Appearance = System.Windows.Forms.Appearance.Button
        Me.radAmber_Overall.BackColor = System.Drawing.SystemColors.Control
        Me.radAmber_Overall.Dock = System.Windows.Forms.DockStyle.Fill
        Me.radAmber_Overall.Location = New System.Drawing.Point(251, 323)
        Me.radAmber_Overall.Name = "radAmber_Overall"
        Me.radAmber_Overall.Size = New System.Drawing.Size(118, 94)
        Me.radAmber_Overall.TabIndex = 3
        Me.radAmber_Overall.TabStop = True
        Me.radAmber_Overall.Tag = "2"
        Me.radAmber_Overall.Text = "&Amber"
        Me.radAmber_Overall.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.radAmber_Overall.UseVisualStyleBackColor = False
        '
        'radGreen_Overall
        '
        Me.radGreen_Overall.Appearance = System.Windows.Forms.Appearance.Button
        Me.radGreen_Overall.BackColor = System.Drawing.SystemColors.Control
        Me.radGreen_Overall.Dock = System.Windows.Forms.DockStyle.Fill
        Me.radGreen_Overall.Location = New System.Drawing.Point(127, 323)
        Me.radGreen_Overall.Name = "radGreen_Overall"
        Me.radGreen_Overall.Size = New System.Drawing.Size(118, 94)
        Me.radGreen_Overall.TabIndex = 2
        Me.radGreen_Overall.TabStop = True
        Me.radGreen_Overall.Tag = "1"
        Me.radGreen_Overall.Text = "&Green"
        Me.radGreen_Overall.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.radGreen_Overall.UseVisualStyleBackColor = False
        '
        'txtComments_Overall
        '
        Me.txtComments_Overall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tlpComments.SetColumnSpan(Me.txtComments_Overall, 5)
        Me.txtComments_Overall.Location = New System.Drawing.Point(127, 109)
        Me.txtComments_Overall.MaxLength = 2000
        Me.txtComments_Overall.Multiline = True
        Me.txtComments_Overall.Name = "txtComments_Overall"
        Me.txtComments_Overall.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComments_Overall.Size = New System.Drawing.Size(619, 154)
        Me.spellChecker.SetSpellCheckerSettings(Me.txtComments_Overall, New Infragistics.Win.UltraWinSpellChecker.SpellCheckerSettings(True))
        Me.txtComments_Overall.TabIndex = 10
        '
        'numQtyAccepted_Overall
        '
        Me.numQtyAccepted_Overall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numQtyAccepted_Overall.Location = New System.Drawing.Point(251, 269)
        Me.numQtyAccepted_Overall.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numQtyAccepted_Overall.Name = "numQtyAccepted_Overall"
        Me.numQtyAccepted_Overall.Size = New System.Drawing.Size(118, 21)
        Me.numQtyAccepted_Overall.TabIndex = 24
        '
        'btnComplete_Overall
        '
        Me.btnComplete_Overall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnComplete_Overall.Image = CType(resources.GetObject("btnComplete_Overall.Image"), System.Drawing.Image)
        Me.btnComplete_Overall.Location = New System.Drawing.Point(623, 323)
        Me.btnComplete_Overall.Name = "btnComplete_Overall"
        Me.btnComplete_Overall.Size = New System.Drawing.Size(123, 94)
        Me.btnComplete_Overall.TabIndex = 27
        Me.btnComplete_Overall.Text = "Complete Check"
        Me.btnComplete_Overall.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnComplete_Overall.UseVisualStyleBackColor = True
        '
        'lblComments_Overall
        '
        Me.lblComments_Overall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblComments_Overall.Location = New System.Drawing.Point(3, 106)
        Me.lblComments_Overall.Name = "lblComments_Overall"
        Me.lblComments_Overall.Size = New System.Drawing.Size(118, 160)
        Me.lblComments_Overall.TabIndex = 33
        Me.lblComments_Overall.TabStop = True
        Me.lblComments_Overall.Text = "Comments"
        Me.lblComments_Overall.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tabSpec
        '
        Me.tabSpec.Controls.Add(Me.webSpec)
        Me.tabSpec.Location = New System.Drawing.Point(4, 22)
        Me.tabSpec.Name = "tabSpec"
        Me.tabSpec.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSpec.Size = New System.Drawing.Size(755, 459)
        Me.tabSpec.TabIndex = 5
        Me.tabSpec.Text = "Specification {F4}"
        Me.tabSpec.UseVisualStyleBackColor = True
        '
        'webSpec
        '
        Me.webSpec.AllowWebBrowserDrop = False
        Me.webSpec.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webSpec.Location = New System.Drawing.Point(3, 3)
        Me.webSpec.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webSpec.Name = "webSpec"
        Me.webSpec.Size = New System.Drawing.Size(749, 453)
        Me.webSpec.TabIndex = 0
        '
        'tabPrevious
        '
        Me.tabPrevious.Controls.Add(Me.tlpPrevious)
        Me.tabPrevious.Location = New System.Drawing.Point(4, 22)
        Me.tabPrevious.Name = "tabPrevious"
        Me.tabPrevious.Size = New System.Drawing.Size(755, 459)
        Me.tabPrevious.TabIndex = 2
        Me.tabPrevious.Text = "Previous checks {F7}"
        Me.tabPrevious.UseVisualStyleBackColor = True
        '
        'tlpPrevious
        '
        Me.tlpPrevious.ColumnCount = 7
        Me.tlpPrevious.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpPrevious.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpPrevious.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpPrevious.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpPrevious.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpPrevious.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpPrevious.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpPrevious.Controls.Add(Me.gridPrevious, 0, 1)
        Me.tlpPrevious.Controls.Add(Me.dtpDateTo, 3, 0)
        Me.tlpPrevious.Controls.Add(Me.lblDateTo, 2, 0)
        Me.tlpPrevious.Controls.Add(Me.lblDateFrom, 0, 0)
        Me.tlpPrevious.Controls.Add(Me.chkShowOutstandingOnly, 5, 0)
        Me.tlpPrevious.Controls.Add(Me.btnFillPreviousGrid, 4, 0)
        Me.tlpPrevious.Controls.Add(Me.dtpDateFrom, 1, 0)
        Me.tlpPrevious.Controls.Add(Me.chkFilterByAssessment, 6, 0)
        Me.tlpPrevious.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpPrevious.Location = New System.Drawing.Point(0, 0)
        Me.tlpPrevious.Name = "tlpPrevious"
        Me.tlpPrevious.RowCount = 2
        Me.tlpPrevious.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPrevious.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpPrevious.Size = New System.Drawing.Size(755, 459)
        Me.tlpPrevious.TabIndex = 3
        '
        'gridPrevious
        '
        Me.gridPrevious.CalcManager = Me.calcFormula
        Me.tlpPrevious.SetColumnSpan(Me.gridPrevious, 7)
        Appearance74.BackColor = System.Drawing.SystemColors.Window
        Appearance74.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridPrevious.DisplayLayout.Appearance = Appearance74
        Me.gridPrevious.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridPrevious.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance75.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance75.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance75.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance75.BorderColor = System.Drawing.SystemColors.Window
        Me.gridPrevious.DisplayLayout.GroupByBox.Appearance = Appearance75
        Appearance76.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridPrevious.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance76
        Me.gridPrevious.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance77.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance77.BackColor2 = System.Drawing.SystemColors.Control
        Appearance77.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance77.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridPrevious.DisplayLayout.GroupByBox.PromptAppearance = Appearance77
        Me.gridPrevious.DisplayLayout.MaxColScrollRegions = 1
        Me.gridPrevious.DisplayLayout.MaxRowScrollRegions = 1
        Appearance78.BackColor = System.Drawing.SystemColors.Window
        Appearance78.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridPrevious.DisplayLayout.Override.ActiveCellAppearance = Appearance78
        Appearance79.BackColor = System.Drawing.SystemColors.Highlight
        Appearance79.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridPrevious.DisplayLayout.Override.ActiveRowAppearance = Appearance79
        Me.gridPrevious.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridPrevious.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance80.BackColor = System.Drawing.SystemColors.Window
        Me.gridPrevious.DisplayLayout.Override.CardAreaAppearance = Appearance80
        Appearance81.BorderColor = System.Drawing.Color.Silver
        Appearance81.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridPrevious.DisplayLayout.Override.CellAppearance = Appearance81
        Me.gridPrevious.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridPrevious.DisplayLayout.Override.CellPadding = 0
        Appearance82.BackColor = System.Drawing.SystemColors.Control
        Appearance82.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance82.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance82.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance82.BorderColor = System.Drawing.SystemColors.Window
        Me.gridPrevious.DisplayLayout.Override.GroupByRowAppearance = Appearance82
        Appearance83.TextHAlignAsString = "Left"
        Me.gridPrevious.DisplayLayout.Override.HeaderAppearance = Appearance83
        Me.gridPrevious.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.gridPrevious.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance84.BackColor = System.Drawing.SystemColors.Window
        Appearance84.BorderColor = System.Drawing.Color.Silver
        Me.gridPrevious.DisplayLayout.Override.RowAppearance = Appearance84
        Me.gridPrevious.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance85.BackColor = System.Drawing.SystemColors.ControlLight
        Me.gridPrevious.DisplayLayout.Override.TemplateAddRowAppearance = Appearance85
        Me.gridPrevious.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridPrevious.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridPrevious.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.gridPrevious.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridPrevious.Location = New System.Drawing.Point(3, 36)
        Me.gridPrevious.Name = "gridPrevious"
        Me.gridPrevious.Size = New System.Drawing.Size(836, 420)
        Me.gridPrevious.TabIndex = 2
        '
        'dtpDateTo
        '
        Me.dtpDateTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dtpDateTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDateTo.Location = New System.Drawing.Point(235, 3)
        Me.dtpDateTo.Name = "dtpDateTo"
        Me.dtpDateTo.Size = New System.Drawing.Size(100, 21)
        Me.dtpDateTo.TabIndex = 6
        '
        'lblDateTo
        '
        Me.lblDateTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDateTo.AutoSize = True
        Me.lblDateTo.Location = New System.Drawing.Point(180, 0)
        Me.lblDateTo.Name = "lblDateTo"
        Me.lblDateTo.Size = New System.Drawing.Size(49, 33)
        Me.lblDateTo.TabIndex = 5
        Me.lblDateTo.Text = "Date to"
        Me.lblDateTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDateFrom
        '
        Me.lblDateFrom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDateFrom.AutoSize = True
        Me.lblDateFrom.Location = New System.Drawing.Point(3, 0)
        Me.lblDateFrom.Name = "lblDateFrom"
        Me.lblDateFrom.Size = New System.Drawing.Size(65, 33)
        Me.lblDateFrom.TabIndex = 3
        Me.lblDateFrom.Text = "Date from"
        Me.lblDateFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkShowOutstandingOnly
        '
        Me.chkShowOutstandingOnly.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowOutstandingOnly.AutoSize = True
        Me.chkShowOutstandingOnly.Checked = True
        Me.chkShowOutstandingOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowOutstandingOnly.Location = New System.Drawing.Point(468, 3)
        Me.chkShowOutstandingOnly.Name = "chkShowOutstandingOnly"
        Me.chkShowOutstandingOnly.Size = New System.Drawing.Size(129, 27)
        Me.chkShowOutstandingOnly.TabIndex = 14
        Me.chkShowOutstandingOnly.Text = "Show Outstanding"
        Me.chkShowOutstandingOnly.UseVisualStyleBackColor = True
        Me.chkShowOutstandingOnly.Visible = False
        '
        'btnFillPreviousGrid
        '
        Me.btnFillPreviousGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnFillPreviousGrid.AutoSize = True
        Me.btnFillPreviousGrid.Location = New System.Drawing.Point(341, 3)
        Me.btnFillPreviousGrid.Name = "btnFillPreviousGrid"
        Me.btnFillPreviousGrid.Size = New System.Drawing.Size(121, 27)
        Me.btnFillPreviousGrid.TabIndex = 12
        Me.btnFillPreviousGrid.Text = "Get Data {F8}"
        Me.btnFillPreviousGrid.UseVisualStyleBackColor = True
        '
        'dtpDateFrom
        '
        Me.dtpDateFrom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dtpDateFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDateFrom.Location = New System.Drawing.Point(74, 3)
        Me.dtpDateFrom.Name = "dtpDateFrom"
        Me.dtpDateFrom.Size = New System.Drawing.Size(100, 21)
        Me.dtpDateFrom.TabIndex = 4
        '
        'chkFilterByAssessment
        '
        Me.chkFilterByAssessment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkFilterByAssessment.AutoSize = True
        Me.chkFilterByAssessment.Location = New System.Drawing.Point(603, 3)
        Me.chkFilterByAssessment.Name = "chkFilterByAssessment"
        Me.chkFilterByAssessment.Size = New System.Drawing.Size(145, 27)
        Me.chkFilterByAssessment.TabIndex = 13
        Me.chkFilterByAssessment.Text = "Filter By Assessment"
        Me.chkFilterByAssessment.UseVisualStyleBackColor = True
        Me.chkFilterByAssessment.Visible = False
        '
        'tsAdmin
        '
        Me.tsAdmin.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsAdmin.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsAdmin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbtnNew, Me.tbtnSave, Me.tbtnDelete, Me.tbtnCopy, Me.tbtnFind, Me.tbtnComplete, Me.tbtnLogCorrectiveAction, Me.tbtnAttachment, Me.tbtnSpellCheck, Me.toolStripSeparator, Me.tbtnClose})
        Me.tsAdmin.Location = New System.Drawing.Point(0, 0)
        Me.tsAdmin.Name = "tsAdmin"
        Me.tsAdmin.ShowItemToolTips = False
        Me.tsAdmin.Size = New System.Drawing.Size(763, 27)
        Me.tsAdmin.TabIndex = 8
        '
        'tbtnNew
        '
        Me.tbtnNew.ForeColor = System.Drawing.Color.Black
        Me.tbtnNew.Image = CType(resources.GetObject("tbtnNew.Image"), System.Drawing.Image)
        Me.tbtnNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnNew.Name = "tbtnNew"
        Me.tbtnNew.Size = New System.Drawing.Size(58, 24)
        Me.tbtnNew.Tag = "CAP_&New"
        Me.tbtnNew.Text = "&New"
        '
        'tbtnSave
        '
        Me.tbtnSave.ForeColor = System.Drawing.Color.Black
        Me.tbtnSave.Image = CType(resources.GetObject("tbtnSave.Image"), System.Drawing.Image)
        Me.tbtnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnSave.Name = "tbtnSave"
        Me.tbtnSave.Size = New System.Drawing.Size(63, 24)
        Me.tbtnSave.Text = "&Save"
        '
        'tbtnDelete
        '
        Me.tbtnDelete.ForeColor = System.Drawing.Color.Black
        Me.tbtnDelete.Image = CType(resources.GetObject("tbtnDelete.Image"), System.Drawing.Image)
        Me.tbtnDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnDelete.Name = "tbtnDelete"
        Me.tbtnDelete.Size = New System.Drawing.Size(73, 24)
        Me.tbtnDelete.Text = "&Delete"
        Me.tbtnDelete.Visible = False
        '
        'tbtnCopy
        '
        Me.tbtnCopy.ForeColor = System.Drawing.Color.Black
        Me.tbtnCopy.Image = CType(resources.GetObject("tbtnCopy.Image"), System.Drawing.Image)
        Me.tbtnCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnCopy.Name = "tbtnCopy"
        Me.tbtnCopy.Size = New System.Drawing.Size(63, 24)
        Me.tbtnCopy.Text = "Co&py"
        Me.tbtnCopy.Visible = False
        '
        'tbtnFind
        '
        Me.tbtnFind.ForeColor = System.Drawing.Color.Black
        Me.tbtnFind.Image = CType(resources.GetObject("tbtnFind.Image"), System.Drawing.Image)
        Me.tbtnFind.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnFind.Name = "tbtnFind"
        Me.tbtnFind.Size = New System.Drawing.Size(59, 24)
        Me.tbtnFind.Text = "&Find"
        '
        'tbtnComplete
        '
        Me.tbtnComplete.ForeColor = System.Drawing.Color.Black
        Me.tbtnComplete.Image = CType(resources.GetObject("tbtnComplete.Image"), System.Drawing.Image)
        Me.tbtnComplete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnComplete.Name = "tbtnComplete"
        Me.tbtnComplete.Size = New System.Drawing.Size(92, 24)
        Me.tbtnComplete.Text = "C&omplete"
        '
        'tbtnLogCorrectiveAction
        '
        Me.tbtnLogCorrectiveAction.ForeColor = System.Drawing.Color.Black
        Me.tbtnLogCorrectiveAction.Image = CType(resources.GetObject("tbtnLogCorrectiveAction.Image"), System.Drawing.Image)
        Me.tbtnLogCorrectiveAction.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnLogCorrectiveAction.Name = "tbtnLogCorrectiveAction"
        Me.tbtnLogCorrectiveAction.Size = New System.Drawing.Size(171, 24)
        Me.tbtnLogCorrectiveAction.Text = "&Log Corrective Action"
        '
        'tbtnAttachment
        '
        Me.tbtnAttachment.ForeColor = System.Drawing.Color.Black
        Me.tbtnAttachment.Image = CType(resources.GetObject("tbtnAttachment.Image"), System.Drawing.Image)
        Me.tbtnAttachment.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnAttachment.Name = "tbtnAttachment"
        Me.tbtnAttachment.Size = New System.Drawing.Size(113, 24)
        Me.tbtnAttachment.Text = "&Attachments"
        '
        'tbtnSpellCheck
        '
        Me.tbtnSpellCheck.ForeColor = System.Drawing.Color.Black
        Me.tbtnSpellCheck.Image = CType(resources.GetObject("tbtnSpellCheck.Image"), System.Drawing.Image)
        Me.tbtnSpellCheck.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnSpellCheck.Name = "tbtnSpellCheck"
        Me.tbtnSpellCheck.Size = New System.Drawing.Size(105, 24)
        Me.tbtnSpellCheck.Text = "Spell check"
        Me.tbtnSpellCheck.Visible = False
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 27)
        '
        'tbtnClose
        '
        Me.tbtnClose.ForeColor = System.Drawing.Color.Black
        Me.tbtnClose.Image = CType(resources.GetObject("tbtnClose.Image"), System.Drawing.Image)
        Me.tbtnClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnClose.Name = "tbtnClose"
        Me.tbtnClose.Size = New System.Drawing.Size(66, 24)
        Me.tbtnClose.Text = "&Close"
        '
        'spellChecker
        '
        Me.spellChecker.ContainingControl = Me
        '
        'frmAssessment
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(763, 524)
        Me.Controls.Add(Me.tsAdmin)
        Me.Controls.Add(Me.tbcAssessment)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "frmAssessment"
        Me.Text = "Assessment"
        Me.tbcAssessment.ResumeLayout(False)
        Me.tabHeader.ResumeLayout(False)
        Me.tlpHeader.ResumeLayout(False)
        Me.tlpHeader.PerformLayout()
        CType(Me.cboAssessmentTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.calcFormula, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAssessment, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAssessment.ResumeLayout(False)
        Me.tlpAssessment.ResumeLayout(False)
        Me.tlpAssessment.PerformLayout()
        CType(Me.numQuantityRejected, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splAssessment.Panel1.ResumeLayout(False)
        Me.splAssessment.Panel2.ResumeLayout(False)
        Me.splAssessment.ResumeLayout(False)
        CType(Me.gridAssessment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numQuantityAccepted, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabLabelCheck.ResumeLayout(False)
        Me.tlpLabelCheck.ResumeLayout(False)
        Me.tlpLabelCheck.PerformLayout()
        CType(Me.gridLabelCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabShelfLife.ResumeLayout(False)
        Me.tlpShelfLife.ResumeLayout(False)
        Me.tlpShelfLife.PerformLayout()
        CType(Me.cboShelfLifeDay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridShelfLife, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabMultiCheck.ResumeLayout(False)
        Me.tlpMultiCheck.ResumeLayout(False)
        Me.tlpMultiCheck.PerformLayout()
        CType(Me.cboQuestionSection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridMultiCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabComments.ResumeLayout(False)
        Me.tlpComments.ResumeLayout(False)
        Me.tlpComments.PerformLayout()
        CType(Me.gridFooter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numQtyReplaced_Overall, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numQtyRejected_Overall, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numQtyAccepted_Overall, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSpec.ResumeLayout(False)
        Me.tabPrevious.ResumeLayout(False)
        Me.tlpPrevious.ResumeLayout(False)
        Me.tlpPrevious.PerformLayout()
        CType(Me.gridPrevious, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tsAdmin.ResumeLayout(False)
        Me.tsAdmin.PerformLayout()
        CType(Me.spellChecker, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

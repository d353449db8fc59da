Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

    Friend WithEvents tbcAssessment As System.Windows.Forms.TabControl
    Friend WithEvents tabHeader As System.Windows.Forms.TabPage
    Friend WithEvents tabAssessment As System.Windows.Forms.TabPage
    Friend WithEvents gridHeader As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents gridAssessment As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents tsAdmin As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnComplete As System.Windows.Forms.ToolStripButton
    Friend WithEvents tabPrevious As System.Windows.Forms.TabPage
    Friend WithEvents tbtnFind As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlpHeader As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnGetAssessments As System.Windows.Forms.Button
    Friend WithEvents btnStartAssessment As System.Windows.Forms.Button
    Friend WithEvents cboAssessment As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents gridPrevious As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents tlpAssessment As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblComments As System.Windows.Forms.Label
    Friend WithEvents lblQAScore As System.Windows.Forms.Label
    Friend WithEvents radQARed As System.Windows.Forms.RadioButton
    Friend WithEvents radQAAmber As System.Windows.Forms.RadioButton
    Friend WithEvents radQAGreen As System.Windows.Forms.RadioButton
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents btnAssessmentProcedure As System.Windows.Forms.Button
    Friend WithEvents btnAssessmentGuidance As System.Windows.Forms.Button
    Friend WithEvents txtAssessmentGuidance As System.Windows.Forms.TextBox
    Friend WithEvents btnQuestionGuidance As System.Windows.Forms.Button
    Friend WithEvents txtQuestionGuidance As System.Windows.Forms.TextBox
    Friend WithEvents tlpPrevious As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnFillPreviousGrid As System.Windows.Forms.Button
    Friend WithEvents dtpDateTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDateTo As System.Windows.Forms.Label
    Friend WithEvents dtpDateFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDateFrom As System.Windows.Forms.Label
    Friend WithEvents splAssessment As System.Windows.Forms.SplitContainer
    Friend WithEvents tvQuestions As System.Windows.Forms.TreeView
    Friend WithEvents tbtnLogCorrectiveAction As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnAttachment As System.Windows.Forms.ToolStripButton
    Friend WithEvents tabLabelCheck As TabPage
    Friend WithEvents tlpLabelCheck As TableLayoutPanel
    Friend WithEvents txtLabelCheckComments As TextBox
    Friend WithEvents lblLabelCheckComments As Label
End Class

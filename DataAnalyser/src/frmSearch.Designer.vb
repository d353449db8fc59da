Partial Class frmSearch
    Inherits System.Windows.Forms.Form

    Friend WithEvents tpgResults As System.Windows.Forms.TabPage
    Friend WithEvents flexResults As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpgSave As System.Windows.Forms.TabPage
    Friend WithEvents grpExport As System.Windows.Forms.GroupBox
    Friend WithEvents radExportExcelFile As System.Windows.Forms.RadioButton
    Friend WithEvents btnExportToFile As RentaRio.FlatButton
    Friend WithEvents radExportImage As System.Windows.Forms.RadioButton
    Friend WithEvents radExportExcel As System.Windows.Forms.RadioButton
    Friend WithEvents radExportText As System.Windows.Forms.RadioButton
    Friend WithEvents grpSave As System.Windows.Forms.GroupBox
    Friend WithEvents chkGlobalSearch As System.Windows.Forms.CheckBox
    Friend WithEvents btnSaveSearch As RentaRio.FlatButton
    Friend WithEvents lblSearchName As System.Windows.Forms.Label
    Friend WithEvents txtSaveName As System.Windows.Forms.TextBox
    Friend WithEvents tpgOptions As System.Windows.Forms.TabPage
    Friend WithEvents txtTimeout As System.Windows.Forms.TextBox
    Friend WithEvents lblTimeout As System.Windows.Forms.Label
    Friend WithEvents grpGroupData As System.Windows.Forms.GroupBox
    Friend WithEvents btnGroupGrid As RentaRio.FlatButton
    Friend WithEvents cboGroupChange As RentaRio.FlatComboBox
    Friend WithEvents cboGroupType As RentaRio.FlatComboBox
    Friend WithEvents cboGroupField As RentaRio.FlatComboBox
    Friend WithEvents lblGroupChange As System.Windows.Forms.Label
    Friend WithEvents lblOf As System.Windows.Forms.Label
    Friend WithEvents lblGroupShow As System.Windows.Forms.Label
    Friend WithEvents chkGroupData As System.Windows.Forms.CheckBox
    Friend WithEvents chkMerge As System.Windows.Forms.CheckBox
    Friend WithEvents chkFreeze As System.Windows.Forms.CheckBox
    Friend WithEvents cboChartValues2 As RentaRio.FlatComboBox
    Friend WithEvents lblValues2 As System.Windows.Forms.Label
    Friend WithEvents cboChartType2 As RentaRio.FlatComboBox
    Friend WithEvents lblType2 As System.Windows.Forms.Label
End Class

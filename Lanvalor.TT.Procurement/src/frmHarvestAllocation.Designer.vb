<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHarvestAllocation
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHarvestAllocation))
        Me.splContainer = New System.Windows.Forms.SplitContainer
        Me.chkShowAssessedCropsOnly = New System.Windows.Forms.CheckBox
        Me.chkShowZeroQty = New System.Windows.Forms.CheckBox
        Me.btnExpandAll = New RentaRio.FlatButton
        Me.btnCollapseAll = New RentaRio.FlatButton
        Me.btnRefresh = New RentaRio.FlatButton
        Me.chkUnallocated = New System.Windows.Forms.CheckBox
        Me.cboShow = New RentaRio.FlatComboBox
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblDateFrom = New System.Windows.Forms.Label
        Me.flexPrevious = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.flexHarvestAllocation = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpAllocation = New System.Windows.Forms.GroupBox
        Me.lblCWDataWarning = New System.Windows.Forms.Label
        Me.lblUnitQuantity = New System.Windows.Forms.Label
        Me.lblStockCode = New System.Windows.Forms.Label
        Me.lblPriority = New System.Windows.Forms.Label
        Me.cboPriority = New RentaRio.FlatComboBox
        Me.lblQuantityRequired = New System.Windows.Forms.Label
        Me.txtComments = New System.Windows.Forms.TextBox
        Me.lblComments = New System.Windows.Forms.Label
        Me.lblCrew = New System.Windows.Forms.Label
        Me.cboHarvestCrew = New RentaRio.FlatComboBox
        Me.lblHarvestDate = New System.Windows.Forms.Label
        Me.dtpHarvest = New System.Windows.Forms.DateTimePicker
        Me.toolStripConsignment = New System.Windows.Forms.ToolStrip
        Me.tbtnNew = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tslblSelect = New System.Windows.Forms.ToolStripLabel
        Me.tscboAllocation = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tbtnSave = New System.Windows.Forms.ToolStripButton
        Me.tbtnCopy = New System.Windows.Forms.ToolStripButton
        Me.tbtnPrint = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.tbtnClose = New System.Windows.Forms.ToolStripButton
        Me.grpStatus = New System.Windows.Forms.GroupBox
        Me.lblQuantityWarning = New System.Windows.Forms.Label
        Me.lblQuantityAllocated = New System.Windows.Forms.Label
        Me.splContainer.Panel1.SuspendLayout()
        Me.splContainer.Panel2.SuspendLayout()
        Me.splContainer.SuspendLayout()
        CType(Me.flexPrevious, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.flexHarvestAllocation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAllocation.SuspendLayout()
        Me.toolStripConsignment.SuspendLayout()
        Me.grpStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'splContainer
        '
        Me.splContainer.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.splContainer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.splContainer, "splContainer")
        Me.splContainer.Name = "splContainer"
        '
        'splContainer.Panel1
        '
        Me.splContainer.Panel1.Controls.Add(Me.chkShowAssessedCropsOnly)
        Me.splContainer.Panel1.Controls.Add(Me.chkShowZeroQty)
        Me.splContainer.Panel1.Controls.Add(Me.btnExpandAll)
        Me.splContainer.Panel1.Controls.Add(Me.btnCollapseAll)
        Me.splContainer.Panel1.Controls.Add(Me.btnRefresh)
        Me.splContainer.Panel1.Controls.Add(Me.chkUnallocated)
        Me.splContainer.Panel1.Controls.Add(Me.cboShow)
        Me.splContainer.Panel1.Controls.Add(Me.dtpTo)
        Me.splContainer.Panel1.Controls.Add(Me.dtpFrom)
        Me.splContainer.Panel1.Controls.Add(Me.lblTo)
        Me.splContainer.Panel1.Controls.Add(Me.lblDateFrom)
        Me.splContainer.Panel1.Controls.Add(Me.flexPrevious)
        '
        'splContainer.Panel2
        '
        Me.splContainer.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.splContainer.Panel2.Controls.Add(Me.flexHarvestAllocation)
        Me.splContainer.Panel2.Controls.Add(Me.grpAllocation)
        Me.splContainer.Panel2.Controls.Add(Me.toolStripConsignment)
        Me.splContainer.Panel2.Controls.Add(Me.grpStatus)
        '
        'chkShowAssessedCropsOnly
        '
        resources.ApplyResources(Me.chkShowAssessedCropsOnly, "chkShowAssessedCropsOnly")
        Me.chkShowAssessedCropsOnly.BackColor = System.Drawing.Color.Transparent
        Me.chkShowAssessedCropsOnly.Checked = True
        Me.chkShowAssessedCropsOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowAssessedCropsOnly.Name = "chkShowAssessedCropsOnly"
        Me.chkShowAssessedCropsOnly.UseVisualStyleBackColor = False
        '
        'chkShowZeroQty
        '
        resources.ApplyResources(Me.chkShowZeroQty, "chkShowZeroQty")
        Me.chkShowZeroQty.BackColor = System.Drawing.Color.Transparent
        Me.chkShowZeroQty.Checked = True
        Me.chkShowZeroQty.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowZeroQty.Name = "chkShowZeroQty"
        Me.chkShowZeroQty.UseVisualStyleBackColor = False
        '
        'btnExpandAll
        '
        Me.btnExpandAll.BackColor = System.Drawing.Color.Transparent
        Me.btnExpandAll.BorderColor = System.Drawing.Color.Transparent
        Me.btnExpandAll.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnExpandAll, "btnExpandAll")
        Me.btnExpandAll.ForeColor = System.Drawing.Color.Green
        Me.btnExpandAll.Name = "btnExpandAll"
        Me.btnExpandAll.TabStop = False
        Me.btnExpandAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnCollapseAll
        '
        Me.btnCollapseAll.BackColor = System.Drawing.Color.Transparent
        Me.btnCollapseAll.BorderColor = System.Drawing.Color.Transparent
        Me.btnCollapseAll.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnCollapseAll, "btnCollapseAll")
        Me.btnCollapseAll.ForeColor = System.Drawing.Color.Maroon
        Me.btnCollapseAll.Name = "btnCollapseAll"
        Me.btnCollapseAll.TabStop = False
        Me.btnCollapseAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.Transparent
        Me.btnRefresh.BorderColor = System.Drawing.Color.Transparent
        Me.btnRefresh.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnRefresh, "btnRefresh")
        Me.btnRefresh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.TabStop = False
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkUnallocated
        '
        resources.ApplyResources(Me.chkUnallocated, "chkUnallocated")
        Me.chkUnallocated.BackColor = System.Drawing.Color.Transparent
        Me.chkUnallocated.Name = "chkUnallocated"
        Me.chkUnallocated.UseVisualStyleBackColor = False
        '
        'cboShow
        '
        resources.ApplyResources(Me.cboShow, "cboShow")
        Me.cboShow.BorderStyle = RentaRio.FlatComboBox.BorderType.System
        Me.cboShow.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboShow.ColumnNum = 1
        Me.cboShow.ColumnWidth = "121"
        Me.cboShow.DisplayMember = "Text"
        Me.cboShow.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboShow.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboShow.DropDownForeColor = System.Drawing.Color.Black
        Me.cboShow.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.ListBox
        Me.cboShow.DropDownWidth = 141
        Me.cboShow.GridLineColor = System.Drawing.Color.LightGray
        Me.cboShow.GridLineHorizontal = False
        Me.cboShow.GridLineVertical = False
        Me.cboShow.LimitToList = True
        Me.cboShow.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Recordset
        Me.cboShow.ManagingFastMouseMoving = True
        Me.cboShow.ManagingFastMouseMovingInterval = 30
        Me.cboShow.Name = "cboShow"
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpTo, "dtpTo")
        Me.dtpTo.Name = "dtpTo"
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpFrom, "dtpFrom")
        Me.dtpFrom.Name = "dtpFrom"
        '
        'lblTo
        '
        resources.ApplyResources(Me.lblTo, "lblTo")
        Me.lblTo.BackColor = System.Drawing.Color.Transparent
        Me.lblTo.Name = "lblTo"
        '
        'lblDateFrom
        '
        resources.ApplyResources(Me.lblDateFrom, "lblDateFrom")
        Me.lblDateFrom.BackColor = System.Drawing.Color.Transparent
        Me.lblDateFrom.Name = "lblDateFrom"
        '
        'flexPrevious
        '
        resources.ApplyResources(Me.flexPrevious, "flexPrevious")
        Me.flexPrevious.Name = "flexPrevious"
        Me.flexPrevious.Rows.Count = 0
        Me.flexPrevious.Rows.DefaultSize = 20
        Me.flexPrevious.Rows.Fixed = 0
        Me.flexPrevious.StyleInfo = resources.GetString("flexPrevious.StyleInfo")
        '
        'flexHarvestAllocation
        '
        resources.ApplyResources(Me.flexHarvestAllocation, "flexHarvestAllocation")
        Me.flexHarvestAllocation.Name = "flexHarvestAllocation"
        Me.flexHarvestAllocation.Rows.Count = 0
        Me.flexHarvestAllocation.Rows.DefaultSize = 20
        Me.flexHarvestAllocation.Rows.Fixed = 0
        Me.flexHarvestAllocation.StyleInfo = resources.GetString("flexHarvestAllocation.StyleInfo")
        '
        'grpAllocation
        '
        Me.grpAllocation.Controls.Add(Me.lblCWDataWarning)
        Me.grpAllocation.Controls.Add(Me.lblUnitQuantity)
        Me.grpAllocation.Controls.Add(Me.lblStockCode)
        Me.grpAllocation.Controls.Add(Me.lblPriority)
        Me.grpAllocation.Controls.Add(Me.cboPriority)
        Me.grpAllocation.Controls.Add(Me.lblQuantityRequired)
        Me.grpAllocation.Controls.Add(Me.txtComments)
        Me.grpAllocation.Controls.Add(Me.lblComments)
        Me.grpAllocation.Controls.Add(Me.lblCrew)
        Me.grpAllocation.Controls.Add(Me.cboHarvestCrew)
        Me.grpAllocation.Controls.Add(Me.lblHarvestDate)
        Me.grpAllocation.Controls.Add(Me.dtpHarvest)
        resources.ApplyResources(Me.grpAllocation, "grpAllocation")
        Me.grpAllocation.Name = "grpAllocation"
        Me.grpAllocation.TabStop = False
        '
        'lblCWDataWarning
        '
        resources.ApplyResources(Me.lblCWDataWarning, "lblCWDataWarning")
        Me.lblCWDataWarning.BackColor = System.Drawing.Color.Red
        Me.lblCWDataWarning.ForeColor = System.Drawing.Color.White
        Me.lblCWDataWarning.Name = "lblCWDataWarning"
        '
        'lblUnitQuantity
        '
        resources.ApplyResources(Me.lblUnitQuantity, "lblUnitQuantity")
        Me.lblUnitQuantity.Name = "lblUnitQuantity"
        '
        'lblStockCode
        '
        resources.ApplyResources(Me.lblStockCode, "lblStockCode")
        Me.lblStockCode.Name = "lblStockCode"
        '
        'lblPriority
        '
        resources.ApplyResources(Me.lblPriority, "lblPriority")
        Me.lblPriority.Name = "lblPriority"
        '
        'cboPriority
        '
        Me.cboPriority.BorderStyle = RentaRio.FlatComboBox.BorderType.System
        Me.cboPriority.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboPriority.ColumnNum = 1
        Me.cboPriority.ColumnWidth = "121"
        Me.cboPriority.DisplayMember = "Text"
        Me.cboPriority.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboPriority.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboPriority.DropDownForeColor = System.Drawing.Color.Black
        Me.cboPriority.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.ListBox
        Me.cboPriority.DropDownWidth = 141
        resources.ApplyResources(Me.cboPriority, "cboPriority")
        Me.cboPriority.GridLineColor = System.Drawing.Color.LightGray
        Me.cboPriority.GridLineHorizontal = False
        Me.cboPriority.GridLineVertical = False
        Me.cboPriority.LimitToList = True
        Me.cboPriority.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Recordset
        Me.cboPriority.ManagingFastMouseMoving = True
        Me.cboPriority.ManagingFastMouseMovingInterval = 30
        Me.cboPriority.Name = "cboPriority"
        Me.cboPriority.Tag = "Priority"
        '
        'lblQuantityRequired
        '
        resources.ApplyResources(Me.lblQuantityRequired, "lblQuantityRequired")
        Me.lblQuantityRequired.Name = "lblQuantityRequired"
        '
        'txtComments
        '
        resources.ApplyResources(Me.txtComments, "txtComments")
        Me.txtComments.Name = "txtComments"
        Me.txtComments.Tag = "Comments"
        '
        'lblComments
        '
        resources.ApplyResources(Me.lblComments, "lblComments")
        Me.lblComments.Name = "lblComments"
        '
        'lblCrew
        '
        resources.ApplyResources(Me.lblCrew, "lblCrew")
        Me.lblCrew.Name = "lblCrew"
        '
        'cboHarvestCrew
        '
        Me.cboHarvestCrew.BorderStyle = RentaRio.FlatComboBox.BorderType.System
        Me.cboHarvestCrew.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboHarvestCrew.ColumnNum = 1
        Me.cboHarvestCrew.ColumnWidth = "121"
        Me.cboHarvestCrew.DisplayMember = "Text"
        Me.cboHarvestCrew.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboHarvestCrew.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboHarvestCrew.DropDownForeColor = System.Drawing.Color.Black
        Me.cboHarvestCrew.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.ListBox
        Me.cboHarvestCrew.DropDownWidth = 141
        resources.ApplyResources(Me.cboHarvestCrew, "cboHarvestCrew")
        Me.cboHarvestCrew.GridLineColor = System.Drawing.Color.LightGray
        Me.cboHarvestCrew.GridLineHorizontal = False
        Me.cboHarvestCrew.GridLineVertical = False
        Me.cboHarvestCrew.LimitToList = True
        Me.cboHarvestCrew.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Recordset
        Me.cboHarvestCrew.ManagingFastMouseMoving = True
        Me.cboHarvestCrew.ManagingFastMouseMovingInterval = 30
        Me.cboHarvestCrew.Name = "cboHarvestCrew"
        Me.cboHarvestCrew.Tag = "UserGroupID"
        '
        'lblHarvestDate
        '
        resources.ApplyResources(Me.lblHarvestDate, "lblHarvestDate")
        Me.lblHarvestDate.Name = "lblHarvestDate"
        '
        'dtpHarvest
        '
        resources.ApplyResources(Me.dtpHarvest, "dtpHarvest")
        Me.dtpHarvest.Name = "dtpHarvest"
        Me.dtpHarvest.Tag = "HarvestDate"
        '
        'toolStripConsignment
        '
        resources.ApplyResources(Me.toolStripConsignment, "toolStripConsignment")
        Me.toolStripConsignment.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolStripConsignment.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbtnNew, Me.ToolStripSeparator1, Me.tslblSelect, Me.tscboAllocation, Me.ToolStripSeparator2, Me.tbtnSave, Me.tbtnCopy, Me.tbtnPrint, Me.toolStripSeparator, Me.tbtnClose})
        Me.toolStripConsignment.Name = "toolStripConsignment"
        '
        'tbtnNew
        '
        Me.tbtnNew.ForeColor = System.Drawing.Color.DarkGreen
        resources.ApplyResources(Me.tbtnNew, "tbtnNew")
        Me.tbtnNew.Name = "tbtnNew"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'tslblSelect
        '
        resources.ApplyResources(Me.tslblSelect, "tslblSelect")
        Me.tslblSelect.Name = "tslblSelect"
        '
        'tscboAllocation
        '
        Me.tscboAllocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.tscboAllocation, "tscboAllocation")
        Me.tscboAllocation.Name = "tscboAllocation"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'tbtnSave
        '
        Me.tbtnSave.ForeColor = System.Drawing.Color.MidnightBlue
        resources.ApplyResources(Me.tbtnSave, "tbtnSave")
        Me.tbtnSave.Name = "tbtnSave"
        '
        'tbtnCopy
        '
        Me.tbtnCopy.ForeColor = System.Drawing.Color.DarkMagenta
        resources.ApplyResources(Me.tbtnCopy, "tbtnCopy")
        Me.tbtnCopy.Name = "tbtnCopy"
        '
        'tbtnPrint
        '
        resources.ApplyResources(Me.tbtnPrint, "tbtnPrint")
        Me.tbtnPrint.Name = "tbtnPrint"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        resources.ApplyResources(Me.toolStripSeparator, "toolStripSeparator")
        '
        'tbtnClose
        '
        Me.tbtnClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbtnClose.ForeColor = System.Drawing.Color.Maroon
        resources.ApplyResources(Me.tbtnClose, "tbtnClose")
        Me.tbtnClose.Name = "tbtnClose"
        '
        'grpStatus
        '
        Me.grpStatus.Controls.Add(Me.lblQuantityWarning)
        Me.grpStatus.Controls.Add(Me.lblQuantityAllocated)
        resources.ApplyResources(Me.grpStatus, "grpStatus")
        Me.grpStatus.Name = "grpStatus"
        Me.grpStatus.TabStop = False
        '
        'lblQuantityWarning
        '
        resources.ApplyResources(Me.lblQuantityWarning, "lblQuantityWarning")
        Me.lblQuantityWarning.ForeColor = System.Drawing.Color.Red
        Me.lblQuantityWarning.Name = "lblQuantityWarning"
        '
        'lblQuantityAllocated
        '
        resources.ApplyResources(Me.lblQuantityAllocated, "lblQuantityAllocated")
        Me.lblQuantityAllocated.Name = "lblQuantityAllocated"
        '
        'frmHarvestAllocation
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splContainer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmHarvestAllocation"
        Me.ShowInTaskbar = False
        Me.splContainer.Panel1.ResumeLayout(False)
        Me.splContainer.Panel1.PerformLayout()
        Me.splContainer.Panel2.ResumeLayout(False)
        Me.splContainer.Panel2.PerformLayout()
        Me.splContainer.ResumeLayout(False)
        CType(Me.flexPrevious, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.flexHarvestAllocation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAllocation.ResumeLayout(False)
        Me.grpAllocation.PerformLayout()
        Me.toolStripConsignment.ResumeLayout(False)
        Me.toolStripConsignment.PerformLayout()
        Me.grpStatus.ResumeLayout(False)
        Me.grpStatus.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents splContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents cboShow As RentaRio.FlatComboBox
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblDateFrom As System.Windows.Forms.Label
    Friend WithEvents flexPrevious As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents flexHarvestAllocation As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpAllocation As System.Windows.Forms.GroupBox
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents lblComments As System.Windows.Forms.Label
    Friend WithEvents lblCrew As System.Windows.Forms.Label
    Friend WithEvents cboHarvestCrew As RentaRio.FlatComboBox
    Friend WithEvents lblHarvestDate As System.Windows.Forms.Label
    Friend WithEvents dtpHarvest As System.Windows.Forms.DateTimePicker
    Friend WithEvents toolStripConsignment As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents chkUnallocated As System.Windows.Forms.CheckBox
    Friend WithEvents tscboAllocation As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblSelect As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblQuantityAllocated As System.Windows.Forms.Label
    Friend WithEvents lblQuantityRequired As System.Windows.Forms.Label
    Friend WithEvents lblPriority As System.Windows.Forms.Label
    Friend WithEvents cboPriority As RentaRio.FlatComboBox
    Friend WithEvents lblQuantityWarning As System.Windows.Forms.Label
    Friend WithEvents btnRefresh As RentaRio.FlatButton
    Friend WithEvents tbtnCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents grpStatus As System.Windows.Forms.GroupBox
    Friend WithEvents lblUnitQuantity As System.Windows.Forms.Label
    Friend WithEvents lblStockCode As System.Windows.Forms.Label
    Friend WithEvents btnExpandAll As RentaRio.FlatButton
    Friend WithEvents btnCollapseAll As RentaRio.FlatButton
    Friend WithEvents chkShowZeroQty As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowAssessedCropsOnly As System.Windows.Forms.CheckBox
    Friend WithEvents lblCWDataWarning As System.Windows.Forms.Label
End Class

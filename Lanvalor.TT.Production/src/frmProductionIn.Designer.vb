<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProductionIn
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProductionIn))
        Me.grpLocation = New System.Windows.Forms.GroupBox
        Me.cboLocation = New RentaRio.FlatComboBox
        Me.grpJob = New System.Windows.Forms.GroupBox
        Me.cboProductionJob = New RentaRio.FlatComboBox
        Me.grpOptions = New System.Windows.Forms.GroupBox
        Me.chkAutoCalcStock = New System.Windows.Forms.CheckBox
        Me.btnClear = New System.Windows.Forms.Button
        Me.chkBarcoded = New System.Windows.Forms.CheckBox
        Me.grpBarcode = New System.Windows.Forms.GroupBox
        Me.lblScanStatus = New System.Windows.Forms.Label
        Me.txtBarcode = New System.Windows.Forms.TextBox
        Me.grpStockItem = New System.Windows.Forms.GroupBox
        Me.radAllStock = New System.Windows.Forms.RadioButton
        Me.radAllocated = New System.Windows.Forms.RadioButton
        Me.cboStockItem = New RentaRio.FlatComboBox
        Me.grpPallet = New System.Windows.Forms.GroupBox
        Me.btnLogProduction = New System.Windows.Forms.Button
        Me.tlpPallet = New System.Windows.Forms.TableLayoutPanel
        Me.lblQuanity = New System.Windows.Forms.Label
        Me.lblLine = New System.Windows.Forms.Label
        Me.cboLine = New RentaRio.FlatComboBox
        Me.flexUnits = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpInfo = New System.Windows.Forms.GroupBox
        Me.btnReturnProduct = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.flexInfo = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpLocation.SuspendLayout()
        Me.grpJob.SuspendLayout()
        Me.grpOptions.SuspendLayout()
        Me.grpBarcode.SuspendLayout()
        Me.grpStockItem.SuspendLayout()
        Me.grpPallet.SuspendLayout()
        Me.tlpPallet.SuspendLayout()
        CType(Me.flexUnits, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpInfo.SuspendLayout()
        CType(Me.flexInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpLocation
        '
        resources.ApplyResources(Me.grpLocation, "grpLocation")
        Me.grpLocation.Controls.Add(Me.cboLocation)
        Me.grpLocation.Name = "grpLocation"
        Me.grpLocation.TabStop = False
        '
        'cboLocation
        '
        Me.cboLocation.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLocation.ColumnNum = 1
        Me.cboLocation.ColumnWidth = "121"
        Me.cboLocation.DisplayMember = "Text"
        resources.ApplyResources(Me.cboLocation, "cboLocation")
        Me.cboLocation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLocation.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboLocation.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLocation.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Simple
        Me.cboLocation.DropDownWidth = 141
        Me.cboLocation.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLocation.GridLineHorizontal = False
        Me.cboLocation.GridLineVertical = False
        Me.cboLocation.LimitToList = True
        Me.cboLocation.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Recordset
        Me.cboLocation.ManagingFastMouseMoving = True
        Me.cboLocation.ManagingFastMouseMovingInterval = 30
        Me.cboLocation.Name = "cboLocation"
        '
        'grpJob
        '
        resources.ApplyResources(Me.grpJob, "grpJob")
        Me.grpJob.Controls.Add(Me.cboProductionJob)
        Me.grpJob.Name = "grpJob"
        Me.grpJob.TabStop = False
        '
        'cboProductionJob
        '
        Me.cboProductionJob.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboProductionJob.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboProductionJob.ColumnNum = 1
        Me.cboProductionJob.ColumnWidth = "121"
        Me.cboProductionJob.DisplayMember = "Text"
        resources.ApplyResources(Me.cboProductionJob, "cboProductionJob")
        Me.cboProductionJob.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboProductionJob.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboProductionJob.DropDownForeColor = System.Drawing.Color.Black
        Me.cboProductionJob.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Simple
        Me.cboProductionJob.DropDownWidth = 141
        Me.cboProductionJob.GridLineColor = System.Drawing.Color.LightGray
        Me.cboProductionJob.GridLineHorizontal = False
        Me.cboProductionJob.GridLineVertical = False
        Me.cboProductionJob.LimitToList = True
        Me.cboProductionJob.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Recordset
        Me.cboProductionJob.ManagingFastMouseMoving = True
        Me.cboProductionJob.ManagingFastMouseMovingInterval = 30
        Me.cboProductionJob.Name = "cboProductionJob"
        '
        'grpOptions
        '
        resources.ApplyResources(Me.grpOptions, "grpOptions")
        Me.grpOptions.Controls.Add(Me.chkAutoCalcStock)
        Me.grpOptions.Controls.Add(Me.btnClear)
        Me.grpOptions.Controls.Add(Me.chkBarcoded)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.TabStop = False
        '
        'chkAutoCalcStock
        '
        resources.ApplyResources(Me.chkAutoCalcStock, "chkAutoCalcStock")
        Me.chkAutoCalcStock.Name = "chkAutoCalcStock"
        Me.chkAutoCalcStock.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        resources.ApplyResources(Me.btnClear, "btnClear")
        Me.btnClear.Name = "btnClear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'chkBarcoded
        '
        resources.ApplyResources(Me.chkBarcoded, "chkBarcoded")
        Me.chkBarcoded.Name = "chkBarcoded"
        Me.chkBarcoded.UseVisualStyleBackColor = True
        '
        'grpBarcode
        '
        Me.grpBarcode.Controls.Add(Me.lblScanStatus)
        Me.grpBarcode.Controls.Add(Me.txtBarcode)
        resources.ApplyResources(Me.grpBarcode, "grpBarcode")
        Me.grpBarcode.Name = "grpBarcode"
        Me.grpBarcode.TabStop = False
        '
        'lblScanStatus
        '
        resources.ApplyResources(Me.lblScanStatus, "lblScanStatus")
        Me.lblScanStatus.Name = "lblScanStatus"
        '
        'txtBarcode
        '
        resources.ApplyResources(Me.txtBarcode, "txtBarcode")
        Me.txtBarcode.Name = "txtBarcode"
        '
        'grpStockItem
        '
        resources.ApplyResources(Me.grpStockItem, "grpStockItem")
        Me.grpStockItem.Controls.Add(Me.radAllStock)
        Me.grpStockItem.Controls.Add(Me.radAllocated)
        Me.grpStockItem.Controls.Add(Me.cboStockItem)
        Me.grpStockItem.Name = "grpStockItem"
        Me.grpStockItem.TabStop = False
        '
        'radAllStock
        '
        resources.ApplyResources(Me.radAllStock, "radAllStock")
        Me.radAllStock.Name = "radAllStock"
        Me.radAllStock.TabStop = True
        Me.radAllStock.UseVisualStyleBackColor = True
        '
        'radAllocated
        '
        resources.ApplyResources(Me.radAllocated, "radAllocated")
        Me.radAllocated.Name = "radAllocated"
        Me.radAllocated.TabStop = True
        Me.radAllocated.UseVisualStyleBackColor = True
        '
        'cboStockItem
        '
        resources.ApplyResources(Me.cboStockItem, "cboStockItem")
        Me.cboStockItem.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboStockItem.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockItem.ColumnNum = 1
        Me.cboStockItem.ColumnWidth = "400"
        Me.cboStockItem.DisplayMember = "Text"
        Me.cboStockItem.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockItem.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockItem.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockItem.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Simple
        Me.cboStockItem.DropDownWidth = 440
        Me.cboStockItem.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockItem.GridLineHorizontal = False
        Me.cboStockItem.GridLineVertical = False
        Me.cboStockItem.LimitToList = True
        Me.cboStockItem.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Recordset
        Me.cboStockItem.ManagingFastMouseMoving = True
        Me.cboStockItem.ManagingFastMouseMovingInterval = 30
        Me.cboStockItem.Name = "cboStockItem"
        '
        'grpPallet
        '
        resources.ApplyResources(Me.grpPallet, "grpPallet")
        Me.grpPallet.Controls.Add(Me.btnLogProduction)
        Me.grpPallet.Controls.Add(Me.tlpPallet)
        Me.grpPallet.Name = "grpPallet"
        Me.grpPallet.TabStop = False
        '
        'btnLogProduction
        '
        resources.ApplyResources(Me.btnLogProduction, "btnLogProduction")
        Me.btnLogProduction.Name = "btnLogProduction"
        Me.btnLogProduction.UseVisualStyleBackColor = True
        '
        'tlpPallet
        '
        resources.ApplyResources(Me.tlpPallet, "tlpPallet")
        Me.tlpPallet.Controls.Add(Me.lblQuanity, 0, 1)
        Me.tlpPallet.Controls.Add(Me.lblLine, 0, 0)
        Me.tlpPallet.Controls.Add(Me.cboLine, 1, 0)
        Me.tlpPallet.Controls.Add(Me.flexUnits, 1, 1)
        Me.tlpPallet.Name = "tlpPallet"
        '
        'lblQuanity
        '
        resources.ApplyResources(Me.lblQuanity, "lblQuanity")
        Me.lblQuanity.Name = "lblQuanity"
        '
        'lblLine
        '
        resources.ApplyResources(Me.lblLine, "lblLine")
        Me.lblLine.Name = "lblLine"
        '
        'cboLine
        '
        resources.ApplyResources(Me.cboLine, "cboLine")
        Me.cboLine.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboLine.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLine.ColumnNum = 1
        Me.cboLine.ColumnWidth = "400"
        Me.cboLine.DisplayMember = "Text"
        Me.cboLine.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLine.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboLine.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLine.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Simple
        Me.cboLine.DropDownWidth = 440
        Me.cboLine.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLine.GridLineHorizontal = False
        Me.cboLine.GridLineVertical = False
        Me.cboLine.LimitToList = True
        Me.cboLine.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Recordset
        Me.cboLine.ManagingFastMouseMoving = True
        Me.cboLine.ManagingFastMouseMovingInterval = 30
        Me.cboLine.Name = "cboLine"
        '
        'flexUnits
        '
        resources.ApplyResources(Me.flexUnits, "flexUnits")
        Me.flexUnits.Name = "flexUnits"
        Me.flexUnits.Rows.Count = 0
        Me.flexUnits.Rows.DefaultSize = 27
        Me.flexUnits.Rows.Fixed = 0
        Me.flexUnits.StyleInfo = resources.GetString("flexUnits.StyleInfo")
        '
        'grpInfo
        '
        resources.ApplyResources(Me.grpInfo, "grpInfo")
        Me.grpInfo.Controls.Add(Me.btnReturnProduct)
        Me.grpInfo.Controls.Add(Me.btnDelete)
        Me.grpInfo.Controls.Add(Me.flexInfo)
        Me.grpInfo.Name = "grpInfo"
        Me.grpInfo.TabStop = False
        '
        'btnReturnProduct
        '
        resources.ApplyResources(Me.btnReturnProduct, "btnReturnProduct")
        Me.btnReturnProduct.ForeColor = System.Drawing.Color.Blue
        Me.btnReturnProduct.Name = "btnReturnProduct"
        Me.btnReturnProduct.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.ForeColor = System.Drawing.Color.Red
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'flexInfo
        '
        resources.ApplyResources(Me.flexInfo, "flexInfo")
        Me.flexInfo.Name = "flexInfo"
        Me.flexInfo.Rows.Count = 0
        Me.flexInfo.Rows.DefaultSize = 19
        Me.flexInfo.Rows.Fixed = 0
        Me.flexInfo.ShowCellLabels = True
        Me.flexInfo.StyleInfo = resources.GetString("flexInfo.StyleInfo")
        '
        'frmProductionIn
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpBarcode)
        Me.Controls.Add(Me.grpInfo)
        Me.Controls.Add(Me.grpPallet)
        Me.Controls.Add(Me.grpStockItem)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.grpJob)
        Me.Controls.Add(Me.grpLocation)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmProductionIn"
        Me.grpLocation.ResumeLayout(False)
        Me.grpJob.ResumeLayout(False)
        Me.grpOptions.ResumeLayout(False)
        Me.grpBarcode.ResumeLayout(False)
        Me.grpBarcode.PerformLayout()
        Me.grpStockItem.ResumeLayout(False)
        Me.grpStockItem.PerformLayout()
        Me.grpPallet.ResumeLayout(False)
        Me.tlpPallet.ResumeLayout(False)
        CType(Me.flexUnits, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpInfo.ResumeLayout(False)
        CType(Me.flexInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpLocation As System.Windows.Forms.GroupBox
    Friend WithEvents cboLocation As RentaRio.FlatComboBox
    Friend WithEvents grpJob As System.Windows.Forms.GroupBox
    Friend WithEvents cboProductionJob As RentaRio.FlatComboBox
    Friend WithEvents grpOptions As System.Windows.Forms.GroupBox
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents grpBarcode As System.Windows.Forms.GroupBox
    Friend WithEvents lblScanStatus As System.Windows.Forms.Label
    Friend WithEvents txtBarcode As System.Windows.Forms.TextBox
    Friend WithEvents grpStockItem As System.Windows.Forms.GroupBox
    Friend WithEvents cboStockItem As RentaRio.FlatComboBox
    Friend WithEvents chkBarcoded As System.Windows.Forms.CheckBox
    Friend WithEvents grpPallet As System.Windows.Forms.GroupBox
    Friend WithEvents tlpPallet As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cboLine As RentaRio.FlatComboBox
    Friend WithEvents flexUnits As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblQuanity As System.Windows.Forms.Label
    Friend WithEvents lblLine As System.Windows.Forms.Label
    Friend WithEvents chkAutoCalcStock As System.Windows.Forms.CheckBox
    Friend WithEvents btnLogProduction As System.Windows.Forms.Button
    Friend WithEvents grpInfo As System.Windows.Forms.GroupBox
    Friend WithEvents flexInfo As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnReturnProduct As System.Windows.Forms.Button
    Friend WithEvents radAllStock As System.Windows.Forms.RadioButton
    Friend WithEvents radAllocated As System.Windows.Forms.RadioButton
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProductionOut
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProductionOut))
        Me.grpLocation = New System.Windows.Forms.GroupBox
        Me.cboLine = New RentaRio.FlatComboBox
        Me.cboLocation = New RentaRio.FlatComboBox
        Me.grpOptions = New System.Windows.Forms.GroupBox
        Me.btnReprint = New System.Windows.Forms.Button
        Me.btnClear = New System.Windows.Forms.Button
        Me.grpJob = New System.Windows.Forms.GroupBox
        Me.tlpJobInfo = New System.Windows.Forms.TableLayoutPanel
        Me.btnStop = New System.Windows.Forms.Button
        Me.btnPause = New System.Windows.Forms.Button
        Me.btnStart = New System.Windows.Forms.Button
        Me.txtJobInfo = New System.Windows.Forms.TextBox
        Me.grpPallet = New System.Windows.Forms.GroupBox
        Me.tlpDetails = New System.Windows.Forms.TableLayoutPanel
        Me.cboStockCode = New RentaRio.FlatComboBox
        Me.lblStockCode = New System.Windows.Forms.Label
        Me.cboStore = New RentaRio.FlatComboBox
        Me.lblStore = New System.Windows.Forms.Label
        Me.cboSalesOrder = New RentaRio.FlatComboBox
        Me.lblOrder = New System.Windows.Forms.Label
        Me.lblItemCount = New System.Windows.Forms.Label
        Me.txtItemCount = New System.Windows.Forms.TextBox
        Me.cboPalletType = New RentaRio.FlatComboBox
        Me.cboUnitType = New RentaRio.FlatComboBox
        Me.txtQuantity = New System.Windows.Forms.TextBox
        Me.lblQuantity = New System.Windows.Forms.Label
        Me.lblUnitType = New System.Windows.Forms.Label
        Me.lblPalletType = New System.Windows.Forms.Label
        Me.txtGrossWeight = New System.Windows.Forms.TextBox
        Me.txtNetWeight = New System.Windows.Forms.TextBox
        Me.lblNetWeight = New System.Windows.Forms.Label
        Me.lblWeightUnit = New System.Windows.Forms.Label
        Me.lblNetWeightUnit = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtItemRef = New System.Windows.Forms.TextBox
        Me.lnkGrossWeight = New System.Windows.Forms.LinkLabel
        Me.btnAccept = New System.Windows.Forms.Button
        Me.grpInfo = New System.Windows.Forms.GroupBox
        Me.flexInfo = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.radFinal = New System.Windows.Forms.RadioButton
        Me.radReturn = New System.Windows.Forms.RadioButton
        Me.COMScales = New System.IO.Ports.SerialPort
        Me.grpLocation.SuspendLayout()
        Me.grpOptions.SuspendLayout()
        Me.grpJob.SuspendLayout()
        Me.tlpJobInfo.SuspendLayout()
        Me.grpPallet.SuspendLayout()
        Me.tlpDetails.SuspendLayout()
        Me.grpInfo.SuspendLayout()
        CType(Me.flexInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpLocation
        '
        resources.ApplyResources(Me.grpLocation, "grpLocation")
        Me.grpLocation.Controls.Add(Me.cboLine)
        Me.grpLocation.Controls.Add(Me.cboLocation)
        Me.grpLocation.Name = "grpLocation"
        Me.grpLocation.TabStop = False
        '
        'cboLine
        '
        resources.ApplyResources(Me.cboLine, "cboLine")
        Me.cboLine.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboLine.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLine.ColumnNum = 1
        Me.cboLine.ColumnWidth = "121"
        Me.cboLine.DisplayMember = "Text"
        Me.cboLine.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLine.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboLine.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLine.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.None
        Me.cboLine.DropDownWidth = 141
        Me.cboLine.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLine.GridLineHorizontal = False
        Me.cboLine.GridLineVertical = False
        Me.cboLine.LimitToList = True
        Me.cboLine.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Standard
        Me.cboLine.ManagingFastMouseMoving = True
        Me.cboLine.ManagingFastMouseMovingInterval = 30
        Me.cboLine.Name = "cboLine"
        '
        'cboLocation
        '
        resources.ApplyResources(Me.cboLocation, "cboLocation")
        Me.cboLocation.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLocation.ColumnNum = 1
        Me.cboLocation.ColumnWidth = "121"
        Me.cboLocation.DisplayMember = "Text"
        Me.cboLocation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLocation.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboLocation.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLocation.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.None
        Me.cboLocation.DropDownWidth = 141
        Me.cboLocation.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLocation.GridLineHorizontal = False
        Me.cboLocation.GridLineVertical = False
        Me.cboLocation.LimitToList = True
        Me.cboLocation.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Standard
        Me.cboLocation.ManagingFastMouseMoving = True
        Me.cboLocation.ManagingFastMouseMovingInterval = 30
        Me.cboLocation.Name = "cboLocation"
        '
        'grpOptions
        '
        resources.ApplyResources(Me.grpOptions, "grpOptions")
        Me.grpOptions.Controls.Add(Me.btnReprint)
        Me.grpOptions.Controls.Add(Me.btnClear)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.TabStop = False
        '
        'btnReprint
        '
        resources.ApplyResources(Me.btnReprint, "btnReprint")
        Me.btnReprint.Name = "btnReprint"
        Me.btnReprint.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        resources.ApplyResources(Me.btnClear, "btnClear")
        Me.btnClear.Name = "btnClear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'grpJob
        '
        resources.ApplyResources(Me.grpJob, "grpJob")
        Me.grpJob.Controls.Add(Me.tlpJobInfo)
        Me.grpJob.Name = "grpJob"
        Me.grpJob.TabStop = False
        '
        'tlpJobInfo
        '
        resources.ApplyResources(Me.tlpJobInfo, "tlpJobInfo")
        Me.tlpJobInfo.Controls.Add(Me.btnStop, 2, 1)
        Me.tlpJobInfo.Controls.Add(Me.btnPause, 1, 1)
        Me.tlpJobInfo.Controls.Add(Me.btnStart, 0, 1)
        Me.tlpJobInfo.Controls.Add(Me.txtJobInfo, 0, 0)
        Me.tlpJobInfo.Name = "tlpJobInfo"
        '
        'btnStop
        '
        resources.ApplyResources(Me.btnStop, "btnStop")
        Me.btnStop.Name = "btnStop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'btnPause
        '
        resources.ApplyResources(Me.btnPause, "btnPause")
        Me.btnPause.Name = "btnPause"
        Me.btnPause.UseVisualStyleBackColor = True
        '
        'btnStart
        '
        resources.ApplyResources(Me.btnStart, "btnStart")
        Me.btnStart.Name = "btnStart"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'txtJobInfo
        '
        resources.ApplyResources(Me.txtJobInfo, "txtJobInfo")
        Me.txtJobInfo.BackColor = System.Drawing.SystemColors.Control
        Me.tlpJobInfo.SetColumnSpan(Me.txtJobInfo, 3)
        Me.txtJobInfo.Name = "txtJobInfo"
        Me.txtJobInfo.ReadOnly = True
        '
        'grpPallet
        '
        resources.ApplyResources(Me.grpPallet, "grpPallet")
        Me.grpPallet.Controls.Add(Me.tlpDetails)
        Me.grpPallet.Name = "grpPallet"
        Me.grpPallet.TabStop = False
        '
        'tlpDetails
        '
        resources.ApplyResources(Me.tlpDetails, "tlpDetails")
        Me.tlpDetails.Controls.Add(Me.cboStockCode, 1, 0)
        Me.tlpDetails.Controls.Add(Me.lblStockCode, 0, 0)
        Me.tlpDetails.Controls.Add(Me.cboStore, 1, 9)
        Me.tlpDetails.Controls.Add(Me.lblStore, 0, 9)
        Me.tlpDetails.Controls.Add(Me.cboSalesOrder, 1, 8)
        Me.tlpDetails.Controls.Add(Me.lblOrder, 0, 8)
        Me.tlpDetails.Controls.Add(Me.lblItemCount, 0, 3)
        Me.tlpDetails.Controls.Add(Me.txtItemCount, 1, 3)
        Me.tlpDetails.Controls.Add(Me.cboPalletType, 1, 4)
        Me.tlpDetails.Controls.Add(Me.cboUnitType, 1, 1)
        Me.tlpDetails.Controls.Add(Me.txtQuantity, 1, 2)
        Me.tlpDetails.Controls.Add(Me.lblQuantity, 0, 2)
        Me.tlpDetails.Controls.Add(Me.lblUnitType, 0, 1)
        Me.tlpDetails.Controls.Add(Me.lblPalletType, 0, 4)
        Me.tlpDetails.Controls.Add(Me.txtGrossWeight, 1, 5)
        Me.tlpDetails.Controls.Add(Me.txtNetWeight, 1, 6)
        Me.tlpDetails.Controls.Add(Me.lblNetWeight, 0, 6)
        Me.tlpDetails.Controls.Add(Me.lblWeightUnit, 2, 5)
        Me.tlpDetails.Controls.Add(Me.lblNetWeightUnit, 2, 6)
        Me.tlpDetails.Controls.Add(Me.Label1, 0, 7)
        Me.tlpDetails.Controls.Add(Me.txtItemRef, 1, 7)
        Me.tlpDetails.Controls.Add(Me.lnkGrossWeight, 0, 5)
        Me.tlpDetails.Name = "tlpDetails"
        '
        'cboStockCode
        '
        resources.ApplyResources(Me.cboStockCode, "cboStockCode")
        Me.cboStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockCode.ColumnNum = 1
        Me.tlpDetails.SetColumnSpan(Me.cboStockCode, 2)
        Me.cboStockCode.ColumnWidth = "121"
        Me.cboStockCode.DisplayMember = "Text"
        Me.cboStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.None
        Me.cboStockCode.DropDownWidth = 141
        Me.cboStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockCode.GridLineHorizontal = False
        Me.cboStockCode.GridLineVertical = False
        Me.cboStockCode.LimitToList = True
        Me.cboStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Standard
        Me.cboStockCode.ManagingFastMouseMoving = True
        Me.cboStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboStockCode.Name = "cboStockCode"
        '
        'lblStockCode
        '
        resources.ApplyResources(Me.lblStockCode, "lblStockCode")
        Me.lblStockCode.Name = "lblStockCode"
        '
        'cboStore
        '
        resources.ApplyResources(Me.cboStore, "cboStore")
        Me.cboStore.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboStore.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStore.ColumnNum = 1
        Me.tlpDetails.SetColumnSpan(Me.cboStore, 2)
        Me.cboStore.ColumnWidth = "121"
        Me.cboStore.DisplayMember = "Text"
        Me.cboStore.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStore.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStore.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStore.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.None
        Me.cboStore.DropDownWidth = 141
        Me.cboStore.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStore.GridLineHorizontal = False
        Me.cboStore.GridLineVertical = False
        Me.cboStore.LimitToList = True
        Me.cboStore.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Standard
        Me.cboStore.ManagingFastMouseMoving = True
        Me.cboStore.ManagingFastMouseMovingInterval = 30
        Me.cboStore.Name = "cboStore"
        '
        'lblStore
        '
        resources.ApplyResources(Me.lblStore, "lblStore")
        Me.lblStore.Name = "lblStore"
        '
        'cboSalesOrder
        '
        resources.ApplyResources(Me.cboSalesOrder, "cboSalesOrder")
        Me.cboSalesOrder.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboSalesOrder.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSalesOrder.ColumnNum = 1
        Me.tlpDetails.SetColumnSpan(Me.cboSalesOrder, 2)
        Me.cboSalesOrder.ColumnWidth = "121"
        Me.cboSalesOrder.DisplayMember = "Text"
        Me.cboSalesOrder.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSalesOrder.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSalesOrder.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSalesOrder.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.None
        Me.cboSalesOrder.DropDownWidth = 141
        Me.cboSalesOrder.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSalesOrder.GridLineHorizontal = False
        Me.cboSalesOrder.GridLineVertical = False
        Me.cboSalesOrder.LimitToList = True
        Me.cboSalesOrder.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Standard
        Me.cboSalesOrder.ManagingFastMouseMoving = True
        Me.cboSalesOrder.ManagingFastMouseMovingInterval = 30
        Me.cboSalesOrder.Name = "cboSalesOrder"
        '
        'lblOrder
        '
        resources.ApplyResources(Me.lblOrder, "lblOrder")
        Me.lblOrder.Name = "lblOrder"
        '
        'lblItemCount
        '
        resources.ApplyResources(Me.lblItemCount, "lblItemCount")
        Me.lblItemCount.Name = "lblItemCount"
        '
        'txtItemCount
        '
        resources.ApplyResources(Me.txtItemCount, "txtItemCount")
        Me.txtItemCount.Name = "txtItemCount"
        '
        'cboPalletType
        '
        resources.ApplyResources(Me.cboPalletType, "cboPalletType")
        Me.cboPalletType.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboPalletType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboPalletType.ColumnNum = 1
        Me.tlpDetails.SetColumnSpan(Me.cboPalletType, 2)
        Me.cboPalletType.ColumnWidth = "121"
        Me.cboPalletType.DisplayMember = "Text"
        Me.cboPalletType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboPalletType.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboPalletType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboPalletType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.None
        Me.cboPalletType.DropDownWidth = 141
        Me.cboPalletType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboPalletType.GridLineHorizontal = False
        Me.cboPalletType.GridLineVertical = False
        Me.cboPalletType.LimitToList = True
        Me.cboPalletType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Standard
        Me.cboPalletType.ManagingFastMouseMoving = True
        Me.cboPalletType.ManagingFastMouseMovingInterval = 30
        Me.cboPalletType.Name = "cboPalletType"
        '
        'cboUnitType
        '
        resources.ApplyResources(Me.cboUnitType, "cboUnitType")
        Me.cboUnitType.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboUnitType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboUnitType.ColumnNum = 1
        Me.tlpDetails.SetColumnSpan(Me.cboUnitType, 2)
        Me.cboUnitType.ColumnWidth = "121"
        Me.cboUnitType.DisplayMember = "Text"
        Me.cboUnitType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboUnitType.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboUnitType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboUnitType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.None
        Me.cboUnitType.DropDownWidth = 141
        Me.cboUnitType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboUnitType.GridLineHorizontal = False
        Me.cboUnitType.GridLineVertical = False
        Me.cboUnitType.LimitToList = True
        Me.cboUnitType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Standard
        Me.cboUnitType.ManagingFastMouseMoving = True
        Me.cboUnitType.ManagingFastMouseMovingInterval = 30
        Me.cboUnitType.Name = "cboUnitType"
        '
        'txtQuantity
        '
        resources.ApplyResources(Me.txtQuantity, "txtQuantity")
        Me.txtQuantity.Name = "txtQuantity"
        '
        'lblQuantity
        '
        resources.ApplyResources(Me.lblQuantity, "lblQuantity")
        Me.lblQuantity.Name = "lblQuantity"
        '
        'lblUnitType
        '
        resources.ApplyResources(Me.lblUnitType, "lblUnitType")
        Me.lblUnitType.Name = "lblUnitType"
        '
        'lblPalletType
        '
        resources.ApplyResources(Me.lblPalletType, "lblPalletType")
        Me.lblPalletType.Name = "lblPalletType"
        '
        'txtGrossWeight
        '
        resources.ApplyResources(Me.txtGrossWeight, "txtGrossWeight")
        Me.txtGrossWeight.Name = "txtGrossWeight"
        '
        'txtNetWeight
        '
        resources.ApplyResources(Me.txtNetWeight, "txtNetWeight")
        Me.txtNetWeight.Name = "txtNetWeight"
        '
        'lblNetWeight
        '
        resources.ApplyResources(Me.lblNetWeight, "lblNetWeight")
        Me.lblNetWeight.Name = "lblNetWeight"
        '
        'lblWeightUnit
        '
        resources.ApplyResources(Me.lblWeightUnit, "lblWeightUnit")
        Me.lblWeightUnit.Name = "lblWeightUnit"
        '
        'lblNetWeightUnit
        '
        resources.ApplyResources(Me.lblNetWeightUnit, "lblNetWeightUnit")
        Me.lblNetWeightUnit.Name = "lblNetWeightUnit"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'txtItemRef
        '
        resources.ApplyResources(Me.txtItemRef, "txtItemRef")
        Me.txtItemRef.Name = "txtItemRef"
        '
        'lnkGrossWeight
        '
        resources.ApplyResources(Me.lnkGrossWeight, "lnkGrossWeight")
        Me.lnkGrossWeight.DisabledLinkColor = System.Drawing.SystemColors.ControlLightLight
        Me.lnkGrossWeight.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkGrossWeight.Name = "lnkGrossWeight"
        Me.lnkGrossWeight.TabStop = True
        '
        'btnAccept
        '
        resources.ApplyResources(Me.btnAccept, "btnAccept")
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'grpInfo
        '
        resources.ApplyResources(Me.grpInfo, "grpInfo")
        Me.grpInfo.Controls.Add(Me.flexInfo)
        Me.grpInfo.Name = "grpInfo"
        Me.grpInfo.TabStop = False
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
        'radFinal
        '
        resources.ApplyResources(Me.radFinal, "radFinal")
        Me.radFinal.Name = "radFinal"
        Me.radFinal.TabStop = True
        Me.radFinal.UseVisualStyleBackColor = True
        '
        'radReturn
        '
        resources.ApplyResources(Me.radReturn, "radReturn")
        Me.radReturn.Name = "radReturn"
        Me.radReturn.TabStop = True
        Me.radReturn.UseVisualStyleBackColor = True
        '
        'COMScales
        '
        '
        'frmProductionOut
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.radReturn)
        Me.Controls.Add(Me.radFinal)
        Me.Controls.Add(Me.grpInfo)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.grpPallet)
        Me.Controls.Add(Me.grpJob)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.grpLocation)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmProductionOut"
        Me.grpLocation.ResumeLayout(False)
        Me.grpOptions.ResumeLayout(False)
        Me.grpJob.ResumeLayout(False)
        Me.tlpJobInfo.ResumeLayout(False)
        Me.tlpJobInfo.PerformLayout()
        Me.grpPallet.ResumeLayout(False)
        Me.tlpDetails.ResumeLayout(False)
        Me.tlpDetails.PerformLayout()
        Me.grpInfo.ResumeLayout(False)
        CType(Me.flexInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpLocation As System.Windows.Forms.GroupBox
    Friend WithEvents cboLocation As RentaRio.FlatComboBox
    Friend WithEvents cboLine As RentaRio.FlatComboBox
    Friend WithEvents grpOptions As System.Windows.Forms.GroupBox
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents grpJob As System.Windows.Forms.GroupBox
    Friend WithEvents txtJobInfo As System.Windows.Forms.TextBox
    Friend WithEvents tlpJobInfo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents btnPause As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents grpPallet As System.Windows.Forms.GroupBox
    Friend WithEvents tlpDetails As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblItemCount As System.Windows.Forms.Label
    Friend WithEvents txtItemCount As System.Windows.Forms.TextBox
    Friend WithEvents cboPalletType As RentaRio.FlatComboBox
    Friend WithEvents cboUnitType As RentaRio.FlatComboBox
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents lblQuantity As System.Windows.Forms.Label
    Friend WithEvents lblUnitType As System.Windows.Forms.Label
    Friend WithEvents lblPalletType As System.Windows.Forms.Label
    Friend WithEvents txtGrossWeight As System.Windows.Forms.TextBox
    Friend WithEvents txtNetWeight As System.Windows.Forms.TextBox
    Friend WithEvents lblNetWeight As System.Windows.Forms.Label
    Friend WithEvents lblWeightUnit As System.Windows.Forms.Label
    Friend WithEvents lblNetWeightUnit As System.Windows.Forms.Label
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnReprint As System.Windows.Forms.Button
    Friend WithEvents grpInfo As System.Windows.Forms.GroupBox
    Friend WithEvents flexInfo As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblOrder As System.Windows.Forms.Label
    Friend WithEvents cboSalesOrder As RentaRio.FlatComboBox
    Friend WithEvents lblStore As System.Windows.Forms.Label
    Friend WithEvents cboStore As RentaRio.FlatComboBox
    Friend WithEvents radFinal As System.Windows.Forms.RadioButton
    Friend WithEvents radReturn As System.Windows.Forms.RadioButton
    Friend WithEvents cboStockCode As RentaRio.FlatComboBox
    Friend WithEvents lblStockCode As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtItemRef As System.Windows.Forms.TextBox
    Friend WithEvents lnkGrossWeight As System.Windows.Forms.LinkLabel
    Friend WithEvents COMScales As System.IO.Ports.SerialPort
End Class

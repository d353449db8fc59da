Partial Class frmViewSupplyvDemand
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents flexForecast As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents cboWeekTo As RentaRio.FlatComboBox
    Friend WithEvents cboWeekFrom As RentaRio.FlatComboBox
    Friend WithEvents cboStockCode As RentaRio.FlatComboBox
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewSupplyvDemand))
        Me.flexForecast = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.cboWeekTo = New RentaRio.FlatComboBox
        Me.cboWeekFrom = New RentaRio.FlatComboBox
        Me.cboStockCode = New RentaRio.FlatComboBox
        Me.lblSelect = New System.Windows.Forms.Label
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnClose = New RentaRio.FlatButton
        CType(Me.flexForecast, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDates.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'flexForecast
        '
        resources.ApplyResources(Me.flexForecast, "flexForecast")
        Me.flexForecast.Name = "flexForecast"
        Me.flexForecast.Rows.Count = 0
        Me.flexForecast.Rows.DefaultSize = 18
        Me.flexForecast.Rows.Fixed = 0
        Me.flexForecast.StyleInfo = resources.GetString("flexForecast.StyleInfo")
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.cboWeekTo)
        Me.grpDates.Controls.Add(Me.cboWeekFrom)
        Me.grpDates.Controls.Add(Me.cboStockCode)
        Me.grpDates.Controls.Add(Me.lblSelect)
        Me.grpDates.Controls.Add(Me.lblTo)
        Me.grpDates.Controls.Add(Me.lblFrom)
        Me.grpDates.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpDates, "grpDates")
        Me.grpDates.Name = "grpDates"
        Me.grpDates.TabStop = False
        '
        'cboWeekTo
        '
        Me.cboWeekTo.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboWeekTo.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboWeekTo.ColumnNum = 1
        Me.cboWeekTo.ColumnWidth = "121"
        Me.cboWeekTo.DisplayMember = "Text"
        Me.cboWeekTo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboWeekTo.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboWeekTo.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboWeekTo.DropDownForeColor = System.Drawing.Color.Black
        Me.cboWeekTo.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Default
        Me.cboWeekTo.DropDownWidth = 141
        Me.cboWeekTo.GridLineColor = System.Drawing.Color.LightGray
        Me.cboWeekTo.GridLineHorizontal = False
        Me.cboWeekTo.GridLineVertical = False
        Me.cboWeekTo.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboWeekTo.HighlightBorderOnMouseEvents = True
        Me.cboWeekTo.LimitToList = True
        Me.cboWeekTo.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        resources.ApplyResources(Me.cboWeekTo, "cboWeekTo")
        Me.cboWeekTo.ManagingFastMouseMoving = True
        Me.cboWeekTo.ManagingFastMouseMovingInterval = 30
        Me.cboWeekTo.Name = "cboWeekTo"
        Me.cboWeekTo.NormalBorderColor = System.Drawing.Color.Black
        '
        'cboWeekFrom
        '
        Me.cboWeekFrom.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboWeekFrom.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboWeekFrom.ColumnNum = 1
        Me.cboWeekFrom.ColumnWidth = "121"
        Me.cboWeekFrom.DisplayMember = "Text"
        Me.cboWeekFrom.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboWeekFrom.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboWeekFrom.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboWeekFrom.DropDownForeColor = System.Drawing.Color.Black
        Me.cboWeekFrom.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Default
        Me.cboWeekFrom.DropDownWidth = 141
        Me.cboWeekFrom.GridLineColor = System.Drawing.Color.LightGray
        Me.cboWeekFrom.GridLineHorizontal = False
        Me.cboWeekFrom.GridLineVertical = False
        Me.cboWeekFrom.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboWeekFrom.HighlightBorderOnMouseEvents = True
        Me.cboWeekFrom.LimitToList = True
        Me.cboWeekFrom.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        resources.ApplyResources(Me.cboWeekFrom, "cboWeekFrom")
        Me.cboWeekFrom.ManagingFastMouseMoving = True
        Me.cboWeekFrom.ManagingFastMouseMovingInterval = 30
        Me.cboWeekFrom.Name = "cboWeekFrom"
        Me.cboWeekFrom.NormalBorderColor = System.Drawing.Color.Black
        '
        'cboStockCode
        '
        Me.cboStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockCode.ColumnNum = 1
        Me.cboStockCode.ColumnWidth = "121"
        Me.cboStockCode.DisplayMember = "Text"
        Me.cboStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockCode.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Default
        Me.cboStockCode.DropDownWidth = 141
        Me.cboStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockCode.GridLineHorizontal = False
        Me.cboStockCode.GridLineVertical = False
        Me.cboStockCode.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboStockCode.HighlightBorderOnMouseEvents = True
        Me.cboStockCode.LimitToList = True
        Me.cboStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        resources.ApplyResources(Me.cboStockCode, "cboStockCode")
        Me.cboStockCode.ManagingFastMouseMoving = True
        Me.cboStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboStockCode.Name = "cboStockCode"
        Me.cboStockCode.NormalBorderColor = System.Drawing.Color.Black
        '
        'lblSelect
        '
        resources.ApplyResources(Me.lblSelect, "lblSelect")
        Me.lblSelect.Name = "lblSelect"
        '
        'lblTo
        '
        resources.ApplyResources(Me.lblTo, "lblTo")
        Me.lblTo.Name = "lblTo"
        '
        'lblFrom
        '
        resources.ApplyResources(Me.lblFrom, "lblFrom")
        Me.lblFrom.Name = "lblFrom"
        '
        'grpButtons
        '
        resources.ApplyResources(Me.grpButtons, "grpButtons")
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabStop = False
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmViewSupplyvDemand
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.flexForecast)
        Me.Controls.Add(Me.grpDates)
        Me.Controls.Add(Me.grpButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmViewSupplyvDemand"
        Me.ShowInTaskbar = False
        CType(Me.flexForecast, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDates.ResumeLayout(False)
        Me.grpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewDemandForecast
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents flexDemand As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents radCustomer As System.Windows.Forms.RadioButton
    Friend WithEvents radStockCode As System.Windows.Forms.RadioButton
    Friend WithEvents radStockGroup As System.Windows.Forms.RadioButton
    Friend WithEvents cboSelect As RentaRio.FlatComboBox
    Friend WithEvents btnFill As RentaRio.FlatButton
    Friend WithEvents cboWeekFrom As RentaRio.FlatComboBox
    Friend WithEvents cboWeekTo As RentaRio.FlatComboBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewDemandForecast))
        Me.flexDemand = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnFill = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.cboWeekTo = New RentaRio.FlatComboBox
        Me.cboWeekFrom = New RentaRio.FlatComboBox
        Me.cboSelect = New RentaRio.FlatComboBox
        Me.radStockGroup = New System.Windows.Forms.RadioButton
        Me.radStockCode = New System.Windows.Forms.RadioButton
        Me.radCustomer = New System.Windows.Forms.RadioButton
        Me.lblSelect = New System.Windows.Forms.Label
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        CType(Me.flexDemand, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpButtons.SuspendLayout()
        Me.grpDates.SuspendLayout()
        Me.SuspendLayout()
        '
        'flexDemand
        '
        resources.ApplyResources(Me.flexDemand, "flexDemand")
        Me.flexDemand.Name = "flexDemand"
        Me.flexDemand.Rows.Count = 0
        Me.flexDemand.Rows.DefaultSize = 18
        Me.flexDemand.Rows.Fixed = 0
        Me.flexDemand.StyleInfo = resources.GetString("flexDemand.StyleInfo")
        '
        'grpButtons
        '
        resources.ApplyResources(Me.grpButtons, "grpButtons")
        Me.grpButtons.Controls.Add(Me.btnFill)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.TabStop = False
        '
        'btnFill
        '
        Me.btnFill.BorderColor = System.Drawing.SystemColors.Control
        Me.btnFill.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnFill, "btnFill")
        Me.btnFill.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnFill.Name = "btnFill"
        Me.btnFill.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabStop = False
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.cboWeekTo)
        Me.grpDates.Controls.Add(Me.cboWeekFrom)
        Me.grpDates.Controls.Add(Me.cboSelect)
        Me.grpDates.Controls.Add(Me.radStockGroup)
        Me.grpDates.Controls.Add(Me.radStockCode)
        Me.grpDates.Controls.Add(Me.radCustomer)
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
        Me.cboWeekTo.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboWeekTo.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboWeekTo.ColumnNum = 1
        Me.cboWeekTo.ColumnWidth = "121"
        Me.cboWeekTo.DisplayMember = "Text"
        Me.cboWeekTo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboWeekTo.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboWeekTo.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboWeekTo.DropDownForeColor = System.Drawing.Color.Black
        Me.cboWeekTo.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboWeekTo.DropDownWidth = 141
        Me.cboWeekTo.GridLineColor = System.Drawing.Color.LightGray
        Me.cboWeekTo.GridLineHorizontal = False
        Me.cboWeekTo.GridLineVertical = False
        Me.cboWeekTo.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboWeekTo.HighlightBorderOnMouseEvents = True
        Me.cboWeekTo.LimitToList = True
        Me.cboWeekTo.LoadingType = RentaRio.FlatComboBox.ComboDataSource.All
        resources.ApplyResources(Me.cboWeekTo, "cboWeekTo")
        Me.cboWeekTo.ManagingFastMouseMoving = True
        Me.cboWeekTo.ManagingFastMouseMovingInterval = 30
        Me.cboWeekTo.Name = "cboWeekTo"
        Me.cboWeekTo.NormalBorderColor = System.Drawing.Color.Black
        '
        'cboWeekFrom
        '
        Me.cboWeekFrom.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboWeekFrom.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboWeekFrom.ColumnNum = 1
        Me.cboWeekFrom.ColumnWidth = "121"
        Me.cboWeekFrom.DisplayMember = "Text"
        Me.cboWeekFrom.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboWeekFrom.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboWeekFrom.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboWeekFrom.DropDownForeColor = System.Drawing.Color.Black
        Me.cboWeekFrom.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboWeekFrom.DropDownWidth = 141
        Me.cboWeekFrom.GridLineColor = System.Drawing.Color.LightGray
        Me.cboWeekFrom.GridLineHorizontal = False
        Me.cboWeekFrom.GridLineVertical = False
        Me.cboWeekFrom.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboWeekFrom.HighlightBorderOnMouseEvents = True
        Me.cboWeekFrom.LimitToList = True
        Me.cboWeekFrom.LoadingType = RentaRio.FlatComboBox.ComboDataSource.All
        resources.ApplyResources(Me.cboWeekFrom, "cboWeekFrom")
        Me.cboWeekFrom.ManagingFastMouseMoving = True
        Me.cboWeekFrom.ManagingFastMouseMovingInterval = 30
        Me.cboWeekFrom.Name = "cboWeekFrom"
        Me.cboWeekFrom.NormalBorderColor = System.Drawing.Color.Black
        '
        'cboSelect
        '
        Me.cboSelect.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboSelect.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSelect.ColumnNum = 1
        Me.cboSelect.ColumnWidth = "121"
        Me.cboSelect.DisplayMember = "Text"
        Me.cboSelect.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSelect.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboSelect.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSelect.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSelect.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboSelect.DropDownWidth = 141
        Me.cboSelect.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSelect.GridLineHorizontal = False
        Me.cboSelect.GridLineVertical = False
        Me.cboSelect.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboSelect.HighlightBorderOnMouseEvents = True
        Me.cboSelect.LimitToList = True
        Me.cboSelect.LoadingType = RentaRio.FlatComboBox.ComboDataSource.All
        resources.ApplyResources(Me.cboSelect, "cboSelect")
        Me.cboSelect.ManagingFastMouseMoving = True
        Me.cboSelect.ManagingFastMouseMovingInterval = 30
        Me.cboSelect.Name = "cboSelect"
        Me.cboSelect.NormalBorderColor = System.Drawing.Color.Black
        '
        'radStockGroup
        '
        resources.ApplyResources(Me.radStockGroup, "radStockGroup")
        Me.radStockGroup.Name = "radStockGroup"
        '
        'radStockCode
        '
        resources.ApplyResources(Me.radStockCode, "radStockCode")
        Me.radStockCode.Name = "radStockCode"
        '
        'radCustomer
        '
        resources.ApplyResources(Me.radCustomer, "radCustomer")
        Me.radCustomer.Name = "radCustomer"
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
        'frmViewDemandForecast
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.grpDates)
        Me.Controls.Add(Me.grpButtons)
        Me.Controls.Add(Me.flexDemand)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmViewDemandForecast"
        Me.ShowInTaskbar = False
        CType(Me.flexDemand, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpButtons.ResumeLayout(False)
        Me.grpDates.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

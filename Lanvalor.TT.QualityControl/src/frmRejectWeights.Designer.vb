<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRejectWeights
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRejectWeights))
        Me.grpDates = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.cboDNSNumber = New RentaRio.FlatComboBox()
        Me.cboLocation = New RentaRio.FlatComboBox()
        Me.lblSelect = New System.Windows.Forms.Label()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.grpButtons = New System.Windows.Forms.GroupBox()
        Me.btnFill = New RentaRio.FlatButton()
        Me.btnClose = New RentaRio.FlatButton()
        Me.flexItems = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnUpdate = New RentaRio.FlatButton()
        Me.grpDates.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        CType(Me.flexItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.Label1)
        Me.grpDates.Controls.Add(Me.dtpTo)
        Me.grpDates.Controls.Add(Me.dtpFrom)
        Me.grpDates.Controls.Add(Me.cboDNSNumber)
        Me.grpDates.Controls.Add(Me.cboLocation)
        Me.grpDates.Controls.Add(Me.lblSelect)
        Me.grpDates.Controls.Add(Me.lblTo)
        Me.grpDates.Controls.Add(Me.lblFrom)
        Me.grpDates.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpDates, "grpDates")
        Me.grpDates.Name = "grpDates"
        Me.grpDates.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.Short
        resources.ApplyResources(Me.dtpTo, "dtpTo")
        Me.dtpTo.Name = "dtpTo"
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short
        resources.ApplyResources(Me.dtpFrom, "dtpFrom")
        Me.dtpFrom.Name = "dtpFrom"
        '
        'cboDNSNumber
        '
        Me.cboDNSNumber.BorderStyle = CType(0, RentaRio.FlatComboBox.BorderType)
        Me.cboDNSNumber.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboDNSNumber.ColumnNum = 1
        Me.cboDNSNumber.ColumnWidth = "121"
        Me.cboDNSNumber.DisplayMember = "Text"
        Me.cboDNSNumber.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboDNSNumber.DropDownBackColor = System.Drawing.Color.FromArgb(193, 210, 238)
        Me.cboDNSNumber.DropDownForeColor = System.Drawing.Color.Black
        Me.cboDNSNumber.DropDownStyle = CType(0, RentaRio.FlatComboBox.CustomDropDownStyle)
        Me.cboDNSNumber.DropDownWidth = 141
        Me.cboDNSNumber.GridLineColor = System.Drawing.Color.LightGray
        Me.cboDNSNumber.GridLineHorizontal = False
        Me.cboDNSNumber.GridLineVertical = False
        Me.cboDNSNumber.LimitToList = True
        Me.cboDNSNumber.LoadingType = CType(0, RentaRio.FlatComboBox.ComboDataSource)
        resources.ApplyResources(Me.cboDNSNumber, "cboDNSNumber")
        Me.cboDNSNumber.ManagingFastMouseMoving = True
        Me.cboDNSNumber.ManagingFastMouseMovingInterval = 30
        Me.cboDNSNumber.Name = "cboDNSNumber"
        '
        'cboLocation
        '
        Me.cboLocation.BorderStyle = CType(0, RentaRio.FlatComboBox.BorderType)
        Me.cboLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLocation.ColumnNum = 1
        Me.cboLocation.ColumnWidth = "121"
        Me.cboLocation.DisplayMember = "Text"
        Me.cboLocation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLocation.DropDownBackColor = System.Drawing.Color.FromArgb(193, 210, 238)
        Me.cboLocation.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLocation.DropDownStyle = CType(0, RentaRio.FlatComboBox.CustomDropDownStyle)
        Me.cboLocation.DropDownWidth = 141
        Me.cboLocation.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLocation.GridLineHorizontal = False
        Me.cboLocation.GridLineVertical = False
        Me.cboLocation.LimitToList = True
        Me.cboLocation.LoadingType = CType(0, RentaRio.FlatComboBox.ComboDataSource)
        resources.ApplyResources(Me.cboLocation, "cboLocation")
        Me.cboLocation.ManagingFastMouseMoving = True
        Me.cboLocation.ManagingFastMouseMovingInterval = 30
        Me.cboLocation.Name = "cboLocation"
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
        Me.btnFill.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnFill.Name = "btnFill"
        Me.btnFill.TabStop = False
        Me.btnFill.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        'flexItems
        '
        resources.ApplyResources(Me.flexItems, "flexItems")
        Me.flexItems.Name = "flexItems"
        Me.flexItems.Rows.Count = 0
        Me.flexItems.Rows.DefaultSize = 18
        Me.flexItems.Rows.Fixed = 0
        Me.flexItems.StyleInfo = resources.GetString("flexItems.StyleInfo")
        '
        'btnUpdate
        '
        resources.ApplyResources(Me.btnUpdate, "btnUpdate")
        Me.btnUpdate.BorderColor = System.Drawing.SystemColors.Control
        Me.btnUpdate.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnUpdate.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.TabStop = False
        Me.btnUpdate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmRejectWeights
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.flexItems)
        Me.Controls.Add(Me.grpDates)
        Me.Controls.Add(Me.grpButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmRejectWeights"
        Me.ShowInTaskbar = False
        Me.grpDates.ResumeLayout(False)
        Me.grpButtons.ResumeLayout(False)
        CType(Me.flexItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents cboLocation As RentaRio.FlatComboBox
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnFill As RentaRio.FlatButton
    Friend WithEvents cboDNSNumber As RentaRio.FlatComboBox
    Friend WithEvents flexItems As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnUpdate As RentaRio.FlatButton
End Class

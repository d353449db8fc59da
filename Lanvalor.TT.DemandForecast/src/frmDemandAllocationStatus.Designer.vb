<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDemandAllocationStatus
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDemandAllocationStatus))
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.cboWeekTo = New RentaRio.FlatComboBox
        Me.cboWeekFrom = New RentaRio.FlatComboBox
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnClose = New RentaRio.FlatButton
        Me.flexAllocation = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpDates.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        CType(Me.flexAllocation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.cboWeekTo)
        Me.grpDates.Controls.Add(Me.cboWeekFrom)
        Me.grpDates.Controls.Add(Me.lblTo)
        Me.grpDates.Controls.Add(Me.lblFrom)
        Me.grpDates.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpDates.Location = New System.Drawing.Point(3, 3)
        Me.grpDates.Name = "grpDates"
        Me.grpDates.Size = New System.Drawing.Size(356, 56)
        Me.grpDates.TabIndex = 35
        Me.grpDates.TabStop = False
        '
        'cboWeekTo
        '
        Me.cboWeekTo.BorderStyle = RentaRio.FlatComboBox.BorderType.Raised
        Me.cboWeekTo.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboWeekTo.ColumnNum = 1L
        Me.cboWeekTo.ColumnWidth = "121"
        Me.cboWeekTo.DisplayMember = "Text"
        Me.cboWeekTo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboWeekTo.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboWeekTo.DropDownForeColor = System.Drawing.Color.Black
        Me.cboWeekTo.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Classic
        Me.cboWeekTo.DropDownWidth = 141
        Me.cboWeekTo.GridLineColor = System.Drawing.Color.LightGray
        Me.cboWeekTo.GridLineHorizontal = False
        Me.cboWeekTo.GridLineVertical = False
        Me.cboWeekTo.LimitToList = True
        Me.cboWeekTo.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboWeekTo.Location = New System.Drawing.Point(244, 20)
        Me.cboWeekTo.ManagingFastMouseMoving = True
        Me.cboWeekTo.ManagingFastMouseMovingInterval = 30
        Me.cboWeekTo.Name = "cboWeekTo"
        Me.cboWeekTo.Size = New System.Drawing.Size(106, 22)
        Me.cboWeekTo.TabIndex = 14
        '
        'cboWeekFrom
        '
        Me.cboWeekFrom.BorderStyle = RentaRio.FlatComboBox.BorderType.Raised
        Me.cboWeekFrom.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboWeekFrom.ColumnNum = 1L
        Me.cboWeekFrom.ColumnWidth = "121"
        Me.cboWeekFrom.DisplayMember = "Text"
        Me.cboWeekFrom.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboWeekFrom.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboWeekFrom.DropDownForeColor = System.Drawing.Color.Black
        Me.cboWeekFrom.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Classic
        Me.cboWeekFrom.DropDownWidth = 141
        Me.cboWeekFrom.GridLineColor = System.Drawing.Color.LightGray
        Me.cboWeekFrom.GridLineHorizontal = False
        Me.cboWeekFrom.GridLineVertical = False
        Me.cboWeekFrom.LimitToList = True
        Me.cboWeekFrom.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboWeekFrom.Location = New System.Drawing.Point(106, 20)
        Me.cboWeekFrom.ManagingFastMouseMoving = True
        Me.cboWeekFrom.ManagingFastMouseMovingInterval = 30
        Me.cboWeekFrom.Name = "cboWeekFrom"
        Me.cboWeekFrom.Size = New System.Drawing.Size(106, 22)
        Me.cboWeekFrom.TabIndex = 13
        '
        'lblTo
        '
        Me.lblTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTo.Location = New System.Drawing.Point(212, 24)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(31, 14)
        Me.lblTo.TabIndex = 7
        Me.lblTo.Text = "and"
        Me.lblTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFrom
        '
        Me.lblFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblFrom.Location = New System.Drawing.Point(16, 24)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(90, 14)
        Me.lblFrom.TabIndex = 6
        Me.lblFrom.Text = "Show between"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(671, 3)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(100, 48)
        Me.grpButtons.TabIndex = 34
        Me.grpButtons.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(2, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(95, 38)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flexAllocation
        '
        Me.flexAllocation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexAllocation.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexAllocation.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexAllocation.Location = New System.Drawing.Point(3, 65)
        Me.flexAllocation.Name = "flexAllocation"
        Me.flexAllocation.Rows.Count = 0
        Me.flexAllocation.Rows.DefaultSize = 18
        Me.flexAllocation.Rows.Fixed = 0
        Me.flexAllocation.Size = New System.Drawing.Size(768, 294)
        Me.flexAllocation.StyleInfo = resources.GetString("flexAllocation.StyleInfo")
        Me.flexAllocation.TabIndex = 36
        '
        'frmDemandAllocationStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(774, 362)
        Me.Controls.Add(Me.flexAllocation)
        Me.Controls.Add(Me.grpDates)
        Me.Controls.Add(Me.grpButtons)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmDemandAllocationStatus"
        Me.Text = "Demand Allocation Status"
        Me.grpDates.ResumeLayout(False)
        Me.grpButtons.ResumeLayout(False)
        CType(Me.flexAllocation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents cboWeekTo As RentaRio.FlatComboBox
    Friend WithEvents cboWeekFrom As RentaRio.FlatComboBox
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents flexAllocation As C1.Win.C1FlexGrid.C1FlexGrid
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewDispatch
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewDispatch))
        Me.flexDispatch = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpDispatch = New System.Windows.Forms.GroupBox
        Me.lblDispatch = New System.Windows.Forms.Label
        Me.cboDispatch = New RentaRio.FlatComboBox
        Me.lblCustomer = New System.Windows.Forms.Label
        Me.cboCustomer = New RentaRio.FlatComboBox
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnClose = New RentaRio.FlatButton
        Me.btnReOpen = New RentaRio.FlatButton
        Me.btnPrint = New RentaRio.FlatButton
        CType(Me.flexDispatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDispatch.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'flexDispatch
        '
        Me.flexDispatch.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexDispatch.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexDispatch.Location = New System.Drawing.Point(3, 90)
        Me.flexDispatch.Name = "flexDispatch"
        Me.flexDispatch.Rows.Count = 0
        Me.flexDispatch.Rows.DefaultSize = 18
        Me.flexDispatch.Rows.Fixed = 0
        Me.flexDispatch.Size = New System.Drawing.Size(794, 441)
        Me.flexDispatch.StyleInfo = resources.GetString("flexDispatch.StyleInfo")
        Me.flexDispatch.TabIndex = 51
        '
        'grpDispatch
        '
        Me.grpDispatch.Controls.Add(Me.lblDispatch)
        Me.grpDispatch.Controls.Add(Me.cboDispatch)
        Me.grpDispatch.Controls.Add(Me.lblCustomer)
        Me.grpDispatch.Controls.Add(Me.cboCustomer)
        Me.grpDispatch.Location = New System.Drawing.Point(3, 2)
        Me.grpDispatch.Name = "grpDispatch"
        Me.grpDispatch.Size = New System.Drawing.Size(342, 82)
        Me.grpDispatch.TabIndex = 50
        Me.grpDispatch.TabStop = False
        Me.grpDispatch.Text = "Select Customer / Dispatch"
        '
        'lblDispatch
        '
        Me.lblDispatch.AutoSize = True
        Me.lblDispatch.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblDispatch.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDispatch.Location = New System.Drawing.Point(28, 54)
        Me.lblDispatch.Name = "lblDispatch"
        Me.lblDispatch.Size = New System.Drawing.Size(56, 13)
        Me.lblDispatch.TabIndex = 18
        Me.lblDispatch.Text = "Dispatch"
        Me.lblDispatch.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboDispatch
        '
        Me.cboDispatch.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboDispatch.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboDispatch.ColumnNum = 1
        Me.cboDispatch.ColumnWidth = "121"
        Me.cboDispatch.DisplayMember = "Text"
        Me.cboDispatch.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboDispatch.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboDispatch.DropDownForeColor = System.Drawing.Color.Black
        Me.cboDispatch.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboDispatch.DropDownWidth = 141
        Me.cboDispatch.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboDispatch.GridLineColor = System.Drawing.Color.LightGray
        Me.cboDispatch.GridLineHorizontal = False
        Me.cboDispatch.GridLineVertical = False
        Me.cboDispatch.LimitToList = True
        Me.cboDispatch.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Company
        Me.cboDispatch.Location = New System.Drawing.Point(90, 49)
        Me.cboDispatch.ManagingFastMouseMoving = True
        Me.cboDispatch.ManagingFastMouseMovingInterval = 30
        Me.cboDispatch.Name = "cboDispatch"
        Me.cboDispatch.Size = New System.Drawing.Size(243, 22)
        Me.cboDispatch.TabIndex = 17
        Me.cboDispatch.Tag = ""
        '
        'lblCustomer
        '
        Me.lblCustomer.AutoSize = True
        Me.lblCustomer.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblCustomer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCustomer.Location = New System.Drawing.Point(21, 26)
        Me.lblCustomer.Name = "lblCustomer"
        Me.lblCustomer.Size = New System.Drawing.Size(63, 13)
        Me.lblCustomer.TabIndex = 14
        Me.lblCustomer.Text = "Customer"
        Me.lblCustomer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboCustomer
        '
        Me.cboCustomer.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboCustomer.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboCustomer.ColumnNum = 1
        Me.cboCustomer.ColumnWidth = "121"
        Me.cboCustomer.DisplayMember = "Text"
        Me.cboCustomer.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboCustomer.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboCustomer.DropDownForeColor = System.Drawing.Color.Black
        Me.cboCustomer.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboCustomer.DropDownWidth = 141
        Me.cboCustomer.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboCustomer.GridLineColor = System.Drawing.Color.LightGray
        Me.cboCustomer.GridLineHorizontal = False
        Me.cboCustomer.GridLineVertical = False
        Me.cboCustomer.LimitToList = True
        Me.cboCustomer.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Company
        Me.cboCustomer.Location = New System.Drawing.Point(90, 21)
        Me.cboCustomer.ManagingFastMouseMoving = True
        Me.cboCustomer.ManagingFastMouseMovingInterval = 30
        Me.cboCustomer.Name = "cboCustomer"
        Me.cboCustomer.Size = New System.Drawing.Size(243, 22)
        Me.cboCustomer.TabIndex = 13
        Me.cboCustomer.Tag = ""
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnReOpen)
        Me.grpButtons.Controls.Add(Me.btnPrint)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(504, 2)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(293, 49)
        Me.grpButtons.TabIndex = 52
        Me.grpButtons.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(196, 9)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(91, 38)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnReOpen
        '
        Me.btnReOpen.BorderColor = System.Drawing.SystemColors.Control
        Me.btnReOpen.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnReOpen.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReOpen.ForeColor = System.Drawing.Color.Green
        Me.btnReOpen.Location = New System.Drawing.Point(6, 10)
        Me.btnReOpen.Name = "btnReOpen"
        Me.btnReOpen.Size = New System.Drawing.Size(87, 37)
        Me.btnReOpen.TabIndex = 8
        Me.btnReOpen.TabStop = False
        Me.btnReOpen.Text = "Re-open dispatch"
        Me.btnReOpen.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnPrint
        '
        Me.btnPrint.BorderColor = System.Drawing.SystemColors.Control
        Me.btnPrint.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnPrint.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnPrint.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPrint.Location = New System.Drawing.Point(99, 10)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(91, 37)
        Me.btnPrint.TabIndex = 7
        Me.btnPrint.TabStop = False
        Me.btnPrint.Text = "Dispatch Note"
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmViewDispatch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 534)
        Me.Controls.Add(Me.grpButtons)
        Me.Controls.Add(Me.flexDispatch)
        Me.Controls.Add(Me.grpDispatch)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmViewDispatch"
        Me.Text = "View Dispatches"
        CType(Me.flexDispatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDispatch.ResumeLayout(False)
        Me.grpDispatch.PerformLayout()
        Me.grpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents flexDispatch As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpDispatch As System.Windows.Forms.GroupBox
    Friend WithEvents lblDispatch As System.Windows.Forms.Label
    Friend WithEvents cboDispatch As RentaRio.FlatComboBox
    Friend WithEvents lblCustomer As System.Windows.Forms.Label
    Friend WithEvents cboCustomer As RentaRio.FlatComboBox
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents btnReOpen As RentaRio.FlatButton
    Friend WithEvents btnPrint As RentaRio.FlatButton
End Class

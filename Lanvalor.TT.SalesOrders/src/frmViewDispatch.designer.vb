<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewDispatch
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewDispatch))
        Me.grpOrder = New System.Windows.Forms.GroupBox
        Me.lblOrder = New System.Windows.Forms.Label
        Me.cboOrder = New RentaRio.FlatComboBox
        Me.lblCustomer = New System.Windows.Forms.Label
        Me.cboCustomer = New RentaRio.FlatComboBox
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnClose = New RentaRio.FlatButton
        Me.flexDispatch = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpOrder.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        CType(Me.flexDispatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpOrder
        '
        Me.grpOrder.Controls.Add(Me.lblOrder)
        Me.grpOrder.Controls.Add(Me.cboOrder)
        Me.grpOrder.Controls.Add(Me.lblCustomer)
        Me.grpOrder.Controls.Add(Me.cboCustomer)
        Me.grpOrder.Location = New System.Drawing.Point(2, 1)
        Me.grpOrder.Name = "grpOrder"
        Me.grpOrder.Size = New System.Drawing.Size(342, 82)
        Me.grpOrder.TabIndex = 46
        Me.grpOrder.TabStop = False
        Me.grpOrder.Text = "Select Order"
        '
        'lblOrder
        '
        Me.lblOrder.AutoSize = True
        Me.lblOrder.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblOrder.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOrder.Location = New System.Drawing.Point(9, 54)
        Me.lblOrder.Name = "lblOrder"
        Me.lblOrder.Size = New System.Drawing.Size(75, 13)
        Me.lblOrder.TabIndex = 18
        Me.lblOrder.Text = "Sales Order"
        Me.lblOrder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboOrder
        '
        Me.cboOrder.BorderStyle = RentaRio.FlatComboBox.BorderType.Square
        Me.cboOrder.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboOrder.ColumnNum = 1
        Me.cboOrder.ColumnWidth = "121"
        Me.cboOrder.DisplayMember = "Text"
        Me.cboOrder.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboOrder.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboOrder.DropDownForeColor = System.Drawing.Color.Black
        Me.cboOrder.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboOrder.DropDownWidth = 141
        Me.cboOrder.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboOrder.GridLineColor = System.Drawing.Color.LightGray
        Me.cboOrder.GridLineHorizontal = False
        Me.cboOrder.GridLineVertical = False
        Me.cboOrder.LimitToList = True
        Me.cboOrder.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Auto
        Me.cboOrder.Location = New System.Drawing.Point(90, 49)
        Me.cboOrder.ManagingFastMouseMoving = True
        Me.cboOrder.ManagingFastMouseMovingInterval = 30
        Me.cboOrder.Name = "cboOrder"
        Me.cboOrder.Size = New System.Drawing.Size(243, 22)
        Me.cboOrder.TabIndex = 17
        Me.cboOrder.Tag = ""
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
        Me.cboCustomer.BorderStyle = RentaRio.FlatComboBox.BorderType.Square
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
        Me.cboCustomer.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Auto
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
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(472, 1)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(120, 49)
        Me.grpButtons.TabIndex = 47
        Me.grpButtons.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(6, 10)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(108, 38)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flexDispatch
        '
        Me.flexDispatch.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexDispatch.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexDispatch.Location = New System.Drawing.Point(2, 89)
        Me.flexDispatch.Name = "flexDispatch"
        Me.flexDispatch.Rows.Count = 0
        Me.flexDispatch.Rows.DefaultSize = 18
        Me.flexDispatch.Rows.Fixed = 0
        Me.flexDispatch.Size = New System.Drawing.Size(590, 211)
        Me.flexDispatch.StyleInfo = resources.GetString("flexDispatch.StyleInfo")
        Me.flexDispatch.TabIndex = 48
        '
        'frmViewDispatch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(595, 304)
        Me.Controls.Add(Me.flexDispatch)
        Me.Controls.Add(Me.grpButtons)
        Me.Controls.Add(Me.grpOrder)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmViewDispatch"
        Me.ShowInTaskbar = False
        Me.Text = "View Dispatches"
        Me.grpOrder.ResumeLayout(False)
        Me.grpOrder.PerformLayout()
        Me.grpButtons.ResumeLayout(False)
        CType(Me.flexDispatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpOrder As System.Windows.Forms.GroupBox
    Friend WithEvents lblOrder As System.Windows.Forms.Label
    Friend WithEvents cboOrder As RentaRio.FlatComboBox
    Friend WithEvents lblCustomer As System.Windows.Forms.Label
    Friend WithEvents cboCustomer As RentaRio.FlatComboBox
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents flexDispatch As C1.Win.C1FlexGrid.C1FlexGrid
End Class

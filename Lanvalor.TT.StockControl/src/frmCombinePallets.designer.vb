<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCombinePallets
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCombinePallets))
        Me.radNewPallet = New System.Windows.Forms.RadioButton
        Me.radUpdatePallet = New System.Windows.Forms.RadioButton
        Me.btnClose = New RentaRio.FlatButton
        Me.grpBarcode = New System.Windows.Forms.GroupBox
        Me.txtBarcode = New System.Windows.Forms.TextBox
        Me.btnGo = New RentaRio.FlatButton
        Me.grpPallets = New System.Windows.Forms.GroupBox
        Me.flexPallets = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btnPrint = New RentaRio.FlatButton
        Me.btnCreate = New RentaRio.FlatButton
        Me.cboPalletType = New RentaRio.FlatComboBox
        Me.lblPalletType = New System.Windows.Forms.Label
        Me.cboCombinePallet = New RentaRio.FlatComboBox
        Me.lblSelectBatch = New System.Windows.Forms.Label
        Me.txtBarcodeRef = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtTotalFreight = New System.Windows.Forms.TextBox
        Me.grpBarcode.SuspendLayout()
        Me.grpPallets.SuspendLayout()
        CType(Me.flexPallets, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'radNewPallet
        '
        Me.radNewPallet.AutoSize = True
        Me.radNewPallet.Location = New System.Drawing.Point(12, 12)
        Me.radNewPallet.Name = "radNewPallet"
        Me.radNewPallet.Size = New System.Drawing.Size(146, 17)
        Me.radNewPallet.TabIndex = 0
        Me.radNewPallet.TabStop = True
        Me.radNewPallet.Text = "New Combined Pallet"
        Me.radNewPallet.UseVisualStyleBackColor = True
        '
        'radUpdatePallet
        '
        Me.radUpdatePallet.AutoSize = True
        Me.radUpdatePallet.Location = New System.Drawing.Point(12, 35)
        Me.radUpdatePallet.Name = "radUpdatePallet"
        Me.radUpdatePallet.Size = New System.Drawing.Size(162, 17)
        Me.radUpdatePallet.TabIndex = 1
        Me.radUpdatePallet.TabStop = True
        Me.radUpdatePallet.Text = "Update Combined Pallet"
        Me.radUpdatePallet.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(823, 12)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(83, 31)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpBarcode
        '
        Me.grpBarcode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBarcode.Controls.Add(Me.txtBarcode)
        Me.grpBarcode.Controls.Add(Me.btnGo)
        Me.grpBarcode.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpBarcode.Location = New System.Drawing.Point(12, 58)
        Me.grpBarcode.Name = "grpBarcode"
        Me.grpBarcode.Size = New System.Drawing.Size(894, 60)
        Me.grpBarcode.TabIndex = 4
        Me.grpBarcode.TabStop = False
        Me.grpBarcode.Text = "Scan barcode to add"
        '
        'txtBarcode
        '
        Me.txtBarcode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBarcode.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBarcode.Location = New System.Drawing.Point(6, 22)
        Me.txtBarcode.Name = "txtBarcode"
        Me.txtBarcode.Size = New System.Drawing.Size(793, 31)
        Me.txtBarcode.TabIndex = 1
        '
        'btnGo
        '
        Me.btnGo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGo.BorderColor = System.Drawing.SystemColors.Control
        Me.btnGo.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnGo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGo.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnGo.Location = New System.Drawing.Point(805, 22)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(83, 31)
        Me.btnGo.TabIndex = 0
        Me.btnGo.TabStop = False
        Me.btnGo.Text = "GO"
        Me.btnGo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpPallets
        '
        Me.grpPallets.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPallets.Controls.Add(Me.flexPallets)
        Me.grpPallets.Location = New System.Drawing.Point(13, 124)
        Me.grpPallets.Name = "grpPallets"
        Me.grpPallets.Size = New System.Drawing.Size(893, 356)
        Me.grpPallets.TabIndex = 5
        Me.grpPallets.TabStop = False
        Me.grpPallets.Text = "Part-pallets"
        '
        'flexPallets
        '
        Me.flexPallets.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexPallets.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexPallets.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flexPallets.Location = New System.Drawing.Point(6, 20)
        Me.flexPallets.Name = "flexPallets"
        Me.flexPallets.Rows.Count = 0
        Me.flexPallets.Rows.DefaultSize = 18
        Me.flexPallets.Rows.Fixed = 0
        Me.flexPallets.Size = New System.Drawing.Size(882, 330)
        Me.flexPallets.StyleInfo = resources.GetString("flexPallets.StyleInfo")
        Me.flexPallets.TabIndex = 2
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.BorderColor = System.Drawing.SystemColors.Control
        Me.btnPrint.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnPrint.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrint.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPrint.Location = New System.Drawing.Point(806, 486)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(100, 31)
        Me.btnPrint.TabIndex = 6
        Me.btnPrint.TabStop = False
        Me.btnPrint.Text = "Print Label"
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnCreate
        '
        Me.btnCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCreate.BorderColor = System.Drawing.SystemColors.Control
        Me.btnCreate.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnCreate.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCreate.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnCreate.Location = New System.Drawing.Point(676, 486)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(124, 31)
        Me.btnCreate.TabIndex = 7
        Me.btnCreate.TabStop = False
        Me.btnCreate.Text = "Create Combined Pallet"
        Me.btnCreate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboPalletType
        '
        Me.cboPalletType.BorderStyle = RentaRio.FlatComboBox.BorderType.WindowsStyle
        Me.cboPalletType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboPalletType.ColumnNum = 1
        Me.cboPalletType.ColumnWidth = "121"
        Me.cboPalletType.DisplayMember = "Text"
        Me.cboPalletType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboPalletType.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboPalletType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboPalletType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Normal
        Me.cboPalletType.DropDownWidth = 141
        Me.cboPalletType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboPalletType.GridLineHorizontal = False
        Me.cboPalletType.GridLineVertical = False
        Me.cboPalletType.LimitToList = True
        Me.cboPalletType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboPalletType.Location = New System.Drawing.Point(276, 9)
        Me.cboPalletType.ManagingFastMouseMoving = True
        Me.cboPalletType.ManagingFastMouseMovingInterval = 30
        Me.cboPalletType.Name = "cboPalletType"
        Me.cboPalletType.Size = New System.Drawing.Size(450, 22)
        Me.cboPalletType.TabIndex = 19
        Me.cboPalletType.Visible = False
        '
        'lblPalletType
        '
        Me.lblPalletType.AutoSize = True
        Me.lblPalletType.Location = New System.Drawing.Point(164, 14)
        Me.lblPalletType.Name = "lblPalletType"
        Me.lblPalletType.Size = New System.Drawing.Size(106, 13)
        Me.lblPalletType.TabIndex = 18
        Me.lblPalletType.Text = "Select pallet type"
        Me.lblPalletType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPalletType.Visible = False
        '
        'cboCombinePallet
        '
        Me.cboCombinePallet.BorderStyle = RentaRio.FlatComboBox.BorderType.WindowsStyle
        Me.cboCombinePallet.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboCombinePallet.ColumnNum = 1
        Me.cboCombinePallet.ColumnWidth = "121"
        Me.cboCombinePallet.DisplayMember = "Text"
        Me.cboCombinePallet.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboCombinePallet.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboCombinePallet.DropDownForeColor = System.Drawing.Color.Black
        Me.cboCombinePallet.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.Normal
        Me.cboCombinePallet.DropDownWidth = 141
        Me.cboCombinePallet.GridLineColor = System.Drawing.Color.LightGray
        Me.cboCombinePallet.GridLineHorizontal = False
        Me.cboCombinePallet.GridLineVertical = False
        Me.cboCombinePallet.LimitToList = True
        Me.cboCombinePallet.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboCombinePallet.Location = New System.Drawing.Point(292, 32)
        Me.cboCombinePallet.ManagingFastMouseMoving = True
        Me.cboCombinePallet.ManagingFastMouseMovingInterval = 30
        Me.cboCombinePallet.Name = "cboCombinePallet"
        Me.cboCombinePallet.Size = New System.Drawing.Size(434, 22)
        Me.cboCombinePallet.TabIndex = 21
        Me.cboCombinePallet.Visible = False
        '
        'lblSelectBatch
        '
        Me.lblSelectBatch.AutoSize = True
        Me.lblSelectBatch.Location = New System.Drawing.Point(194, 37)
        Me.lblSelectBatch.Name = "lblSelectBatch"
        Me.lblSelectBatch.Size = New System.Drawing.Size(92, 13)
        Me.lblSelectBatch.TabIndex = 20
        Me.lblSelectBatch.Text = "Select barcode"
        Me.lblSelectBatch.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSelectBatch.Visible = False
        '
        'txtBarcodeRef
        '
        Me.txtBarcodeRef.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBarcodeRef.Location = New System.Drawing.Point(497, 496)
        Me.txtBarcodeRef.Name = "txtBarcodeRef"
        Me.txtBarcodeRef.Size = New System.Drawing.Size(147, 21)
        Me.txtBarcodeRef.TabIndex = 22
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(414, 499)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Barcode Ref"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(154, 499)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "Total Freight $"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTotalFreight
        '
        Me.txtTotalFreight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTotalFreight.Location = New System.Drawing.Point(249, 496)
        Me.txtTotalFreight.Name = "txtTotalFreight"
        Me.txtTotalFreight.Size = New System.Drawing.Size(140, 21)
        Me.txtTotalFreight.TabIndex = 24
        '
        'frmCombinePallets
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(918, 529)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtTotalFreight)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtBarcodeRef)
        Me.Controls.Add(Me.cboCombinePallet)
        Me.Controls.Add(Me.lblSelectBatch)
        Me.Controls.Add(Me.cboPalletType)
        Me.Controls.Add(Me.lblPalletType)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.grpPallets)
        Me.Controls.Add(Me.grpBarcode)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.radUpdatePallet)
        Me.Controls.Add(Me.radNewPallet)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmCombinePallets"
        Me.ShowInTaskbar = False
        Me.Text = "Combine Pallets"
        Me.grpBarcode.ResumeLayout(False)
        Me.grpBarcode.PerformLayout()
        Me.grpPallets.ResumeLayout(False)
        CType(Me.flexPallets, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents radNewPallet As System.Windows.Forms.RadioButton
    Friend WithEvents radUpdatePallet As System.Windows.Forms.RadioButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents grpBarcode As System.Windows.Forms.GroupBox
    Friend WithEvents txtBarcode As System.Windows.Forms.TextBox
    Friend WithEvents btnGo As RentaRio.FlatButton
    Friend WithEvents grpPallets As System.Windows.Forms.GroupBox
    Friend WithEvents flexPallets As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnPrint As RentaRio.FlatButton
    Friend WithEvents btnCreate As RentaRio.FlatButton
    Friend WithEvents cboPalletType As RentaRio.FlatComboBox
    Friend WithEvents lblPalletType As System.Windows.Forms.Label
    Friend WithEvents cboCombinePallet As RentaRio.FlatComboBox
    Friend WithEvents lblSelectBatch As System.Windows.Forms.Label
    Friend WithEvents txtBarcodeRef As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtTotalFreight As System.Windows.Forms.TextBox
End Class

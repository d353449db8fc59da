<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCertificateAdmin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCertificateAdmin))
        Me.cboSupplier = New RentaRio.FlatComboBox
        Me.lblSelect = New System.Windows.Forms.Label
        Me.tbcCertificates = New System.Windows.Forms.TabControl
        Me.tabCertificates = New System.Windows.Forms.TabPage
        Me.flexCertificate = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabSuppliers = New System.Windows.Forms.TabPage
        Me.flexSupplier = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnDelete = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.tbcCertificates.SuspendLayout()
        Me.tabCertificates.SuspendLayout()
        CType(Me.flexCertificate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSuppliers.SuspendLayout()
        CType(Me.flexSupplier, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboSupplier
        '
        Me.cboSupplier.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboSupplier.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboSupplier.ColumnNum = 1
        Me.cboSupplier.ColumnWidth = "121"
        Me.cboSupplier.DisplayMember = "Text"
        Me.cboSupplier.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSupplier.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.cboSupplier.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboSupplier.DropDownForeColor = System.Drawing.Color.Black
        Me.cboSupplier.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboSupplier.DropDownWidth = 141
        Me.cboSupplier.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cboSupplier.GridLineColor = System.Drawing.Color.LightGray
        Me.cboSupplier.GridLineHorizontal = False
        Me.cboSupplier.GridLineVertical = False
        Me.cboSupplier.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboSupplier.HighlightBorderOnMouseEvents = True
        Me.cboSupplier.LimitToList = True
        Me.cboSupplier.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Text
        Me.cboSupplier.Location = New System.Drawing.Point(97, 6)
        Me.cboSupplier.ManagingFastMouseMoving = True
        Me.cboSupplier.ManagingFastMouseMovingInterval = 30
        Me.cboSupplier.Name = "cboSupplier"
        Me.cboSupplier.NormalBorderColor = System.Drawing.Color.Black
        Me.cboSupplier.Size = New System.Drawing.Size(284, 22)
        Me.cboSupplier.TabIndex = 18
        '
        'lblSelect
        '
        Me.lblSelect.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblSelect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSelect.Location = New System.Drawing.Point(4, 10)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(90, 14)
        Me.lblSelect.TabIndex = 17
        Me.lblSelect.Text = "Supplier"
        Me.lblSelect.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbcCertificates
        '
        Me.tbcCertificates.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcCertificates.Controls.Add(Me.tabCertificates)
        Me.tbcCertificates.Controls.Add(Me.tabSuppliers)
        Me.tbcCertificates.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tbcCertificates.Location = New System.Drawing.Point(2, 3)
        Me.tbcCertificates.Name = "tbcCertificates"
        Me.tbcCertificates.SelectedIndex = 0
        Me.tbcCertificates.Size = New System.Drawing.Size(440, 320)
        Me.tbcCertificates.TabIndex = 16
        '
        'tabCertificates
        '
        Me.tabCertificates.Controls.Add(Me.flexCertificate)
        Me.tabCertificates.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.tabCertificates.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tabCertificates.Location = New System.Drawing.Point(4, 22)
        Me.tabCertificates.Name = "tabCertificates"
        Me.tabCertificates.Size = New System.Drawing.Size(432, 294)
        Me.tabCertificates.TabIndex = 0
        Me.tabCertificates.Text = "Certificate setup"
        Me.tabCertificates.UseVisualStyleBackColor = True
        '
        'flexCertificate
        '
        Me.flexCertificate.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexCertificate.Cursor = System.Windows.Forms.Cursors.Default
        Me.flexCertificate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flexCertificate.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexCertificate.Location = New System.Drawing.Point(0, 0)
        Me.flexCertificate.Name = "flexCertificate"
        Me.flexCertificate.Rows.Count = 0
        Me.flexCertificate.Rows.DefaultSize = 18
        Me.flexCertificate.Rows.Fixed = 0
        Me.flexCertificate.Size = New System.Drawing.Size(432, 294)
        Me.flexCertificate.StyleInfo = resources.GetString("flexCertificate.StyleInfo")
        Me.flexCertificate.TabIndex = 5
        Me.flexCertificate.Tag = "PM_Certificate"
        '
        'tabSuppliers
        '
        Me.tabSuppliers.BackColor = System.Drawing.SystemColors.Control
        Me.tabSuppliers.Controls.Add(Me.cboSupplier)
        Me.tabSuppliers.Controls.Add(Me.lblSelect)
        Me.tabSuppliers.Controls.Add(Me.flexSupplier)
        Me.tabSuppliers.Location = New System.Drawing.Point(4, 22)
        Me.tabSuppliers.Name = "tabSuppliers"
        Me.tabSuppliers.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSuppliers.Size = New System.Drawing.Size(432, 294)
        Me.tabSuppliers.TabIndex = 3
        Me.tabSuppliers.Text = "Supplier certification"
        '
        'flexSupplier
        '
        Me.flexSupplier.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexSupplier.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexSupplier.Cursor = System.Windows.Forms.Cursors.Default
        Me.flexSupplier.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexSupplier.Location = New System.Drawing.Point(3, 34)
        Me.flexSupplier.Name = "flexSupplier"
        Me.flexSupplier.Rows.Count = 0
        Me.flexSupplier.Rows.DefaultSize = 18
        Me.flexSupplier.Rows.Fixed = 0
        Me.flexSupplier.Size = New System.Drawing.Size(426, 257)
        Me.flexSupplier.StyleInfo = resources.GetString("flexSupplier.StyleInfo")
        Me.flexSupplier.TabIndex = 11
        Me.flexSupplier.Tag = "PM_SupplierCertificate"
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnDelete)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(448, 3)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(105, 88)
        Me.grpButtons.TabIndex = 15
        Me.grpButtons.TabStop = False
        '
        'btnDelete
        '
        Me.btnDelete.BorderColor = System.Drawing.SystemColors.Control
        Me.btnDelete.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnDelete.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnDelete.ForeColor = System.Drawing.Color.Red
        Me.btnDelete.Location = New System.Drawing.Point(5, 48)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(95, 37)
        Me.btnDelete.TabIndex = 5
        Me.btnDelete.TabStop = False
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Location = New System.Drawing.Point(5, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(95, 37)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmCertificateAdmin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(555, 326)
        Me.Controls.Add(Me.tbcCertificates)
        Me.Controls.Add(Me.grpButtons)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmCertificateAdmin"
        Me.ShowInTaskbar = False
        Me.Text = "frmCertificateAdmin"
        Me.tbcCertificates.ResumeLayout(False)
        Me.tabCertificates.ResumeLayout(False)
        CType(Me.flexCertificate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSuppliers.ResumeLayout(False)
        CType(Me.flexSupplier, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboSupplier As RentaRio.FlatComboBox
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents tbcCertificates As System.Windows.Forms.TabControl
    Friend WithEvents tabCertificates As System.Windows.Forms.TabPage
    Friend WithEvents flexCertificate As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tabSuppliers As System.Windows.Forms.TabPage
    Friend WithEvents flexSupplier As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnDelete As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
End Class

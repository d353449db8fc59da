<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPackagingIssued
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPackagingIssued))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.rdoProductionJob = New System.Windows.Forms.RadioButton
        Me.rdoSupplier = New System.Windows.Forms.RadioButton
        Me.rdoCustomer = New System.Windows.Forms.RadioButton
        Me.rdoHarvestCrew = New System.Windows.Forms.RadioButton
        Me.cboLocation = New RentaRio.FlatComboBox
        Me.lblSupplier = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cboRadio = New RentaRio.FlatComboBox
        Me.txtQuantity = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.cboStockCode = New RentaRio.FlatComboBox
        Me.cboBatch = New RentaRio.FlatComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnAccept = New System.Windows.Forms.Button
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.label678 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtMovementRef = New System.Windows.Forms.TextBox
        Me.dtpIssueDate = New System.Windows.Forms.DateTimePicker
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtComments = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.flexItems = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.flexItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.cboLocation, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSupplier, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.cboRadio, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.txtQuantity, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.cboStockCode, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cboBatch, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnAccept, 1, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.dtpFrom, 1, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.Label7, 0, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.Label10, 0, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.dtpTo, 1, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.label678, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label9, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.txtMovementRef, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.dtpIssueDate, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label8, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.txtComments, 1, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 0, 13)
        Me.TableLayoutPanel1.Controls.Add(Me.flexItems, 1, 13)
        Me.TableLayoutPanel1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 14
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 69.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(905, 697)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TableLayoutPanel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(274, 123)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(446, 37)
        Me.Panel1.TabIndex = 3
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel2.Controls.Add(Me.rdoProductionJob, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.rdoSupplier, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.rdoCustomer, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.rdoHarvestCrew, 3, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(444, 37)
        Me.TableLayoutPanel2.TabIndex = 4
        '
        'rdoProductionJob
        '
        Me.rdoProductionJob.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdoProductionJob.AutoSize = True
        Me.rdoProductionJob.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rdoProductionJob.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoProductionJob.Location = New System.Drawing.Point(3, 3)
        Me.rdoProductionJob.Name = "rdoProductionJob"
        Me.rdoProductionJob.Size = New System.Drawing.Size(125, 31)
        Me.rdoProductionJob.TabIndex = 3
        Me.rdoProductionJob.Text = "Production Job"
        Me.rdoProductionJob.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdoProductionJob.UseVisualStyleBackColor = True
        '
        'rdoSupplier
        '
        Me.rdoSupplier.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdoSupplier.AutoSize = True
        Me.rdoSupplier.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rdoSupplier.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoSupplier.Location = New System.Drawing.Point(134, 3)
        Me.rdoSupplier.Name = "rdoSupplier"
        Me.rdoSupplier.Size = New System.Drawing.Size(77, 31)
        Me.rdoSupplier.TabIndex = 3
        Me.rdoSupplier.Text = "Supplier"
        Me.rdoSupplier.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdoSupplier.UseVisualStyleBackColor = True
        '
        'rdoCustomer
        '
        Me.rdoCustomer.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdoCustomer.AutoSize = True
        Me.rdoCustomer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rdoCustomer.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoCustomer.Location = New System.Drawing.Point(217, 3)
        Me.rdoCustomer.Name = "rdoCustomer"
        Me.rdoCustomer.Size = New System.Drawing.Size(89, 31)
        Me.rdoCustomer.TabIndex = 4
        Me.rdoCustomer.Text = "Customer"
        Me.rdoCustomer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdoCustomer.UseVisualStyleBackColor = True
        '
        'rdoHarvestCrew
        '
        Me.rdoHarvestCrew.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdoHarvestCrew.AutoSize = True
        Me.rdoHarvestCrew.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rdoHarvestCrew.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoHarvestCrew.Location = New System.Drawing.Point(312, 3)
        Me.rdoHarvestCrew.Name = "rdoHarvestCrew"
        Me.rdoHarvestCrew.Size = New System.Drawing.Size(129, 31)
        Me.rdoHarvestCrew.TabIndex = 5
        Me.rdoHarvestCrew.Text = "Harvest Crew"
        Me.rdoHarvestCrew.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdoHarvestCrew.UseVisualStyleBackColor = True
        '
        'cboLocation
        '
        Me.cboLocation.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLocation.ColumnNum = 1
        Me.cboLocation.ColumnWidth = "121"
        Me.cboLocation.DisplayMember = "Text"
        Me.cboLocation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLocation.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboLocation.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLocation.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboLocation.DropDownWidth = 141
        Me.cboLocation.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboLocation.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLocation.GridLineHorizontal = False
        Me.cboLocation.GridLineVertical = False
        Me.cboLocation.LimitToList = True
        Me.cboLocation.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboLocation.Location = New System.Drawing.Point(274, 3)
        Me.cboLocation.ManagingFastMouseMoving = True
        Me.cboLocation.ManagingFastMouseMovingInterval = 30
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(444, 34)
        Me.cboLocation.TabIndex = 0
        '
        'lblSupplier
        '
        Me.lblSupplier.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSupplier.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblSupplier.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSupplier.Location = New System.Drawing.Point(3, 0)
        Me.lblSupplier.Name = "lblSupplier"
        Me.lblSupplier.Size = New System.Drawing.Size(265, 40)
        Me.lblSupplier.TabIndex = 11
        Me.lblSupplier.Text = "Location"
        Me.lblSupplier.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(3, 120)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(265, 40)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Issued to"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(3, 163)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(265, 40)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Destination"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboRadio
        '
        Me.cboRadio.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboRadio.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboRadio.ColumnNum = 1
        Me.cboRadio.ColumnWidth = "121"
        Me.cboRadio.DisplayMember = "Text"
        Me.cboRadio.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboRadio.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboRadio.DropDownForeColor = System.Drawing.Color.Black
        Me.cboRadio.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboRadio.DropDownWidth = 141
        Me.cboRadio.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboRadio.GridLineColor = System.Drawing.Color.LightGray
        Me.cboRadio.GridLineHorizontal = False
        Me.cboRadio.GridLineVertical = False
        Me.cboRadio.LimitToList = True
        Me.cboRadio.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboRadio.Location = New System.Drawing.Point(274, 166)
        Me.cboRadio.ManagingFastMouseMoving = True
        Me.cboRadio.ManagingFastMouseMovingInterval = 30
        Me.cboRadio.Name = "cboRadio"
        Me.cboRadio.Size = New System.Drawing.Size(444, 34)
        Me.cboRadio.TabIndex = 4
        '
        'txtQuantity
        '
        Me.txtQuantity.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtQuantity.Location = New System.Drawing.Point(274, 282)
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(98, 33)
        Me.txtQuantity.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(3, 279)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(265, 40)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Quantity Issued"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboStockCode
        '
        Me.cboStockCode.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboStockCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockCode.ColumnNum = 1
        Me.cboStockCode.ColumnWidth = "121"
        Me.cboStockCode.DisplayMember = "Text"
        Me.cboStockCode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockCode.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockCode.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockCode.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboStockCode.DropDownWidth = 141
        Me.cboStockCode.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboStockCode.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockCode.GridLineHorizontal = False
        Me.cboStockCode.GridLineVertical = False
        Me.cboStockCode.LimitToList = True
        Me.cboStockCode.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboStockCode.Location = New System.Drawing.Point(274, 43)
        Me.cboStockCode.ManagingFastMouseMoving = True
        Me.cboStockCode.ManagingFastMouseMovingInterval = 30
        Me.cboStockCode.Name = "cboStockCode"
        Me.cboStockCode.Size = New System.Drawing.Size(444, 34)
        Me.cboStockCode.TabIndex = 1
        '
        'cboBatch
        '
        Me.cboBatch.BorderStyle = RentaRio.FlatComboBox.BorderType.None
        Me.cboBatch.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboBatch.ColumnNum = 1
        Me.cboBatch.ColumnWidth = "121"
        Me.cboBatch.DisplayMember = "Text"
        Me.cboBatch.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboBatch.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboBatch.DropDownForeColor = System.Drawing.Color.Black
        Me.cboBatch.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboBatch.DropDownWidth = 141
        Me.cboBatch.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboBatch.GridLineColor = System.Drawing.Color.LightGray
        Me.cboBatch.GridLineHorizontal = False
        Me.cboBatch.GridLineVertical = False
        Me.cboBatch.LimitToList = True
        Me.cboBatch.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboBatch.Location = New System.Drawing.Point(274, 83)
        Me.cboBatch.ManagingFastMouseMoving = True
        Me.cboBatch.ManagingFastMouseMovingInterval = 30
        Me.cboBatch.Name = "cboBatch"
        Me.cboBatch.Size = New System.Drawing.Size(444, 34)
        Me.cboBatch.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(3, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(265, 40)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Stock Code"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(3, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(265, 40)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Stock Batch"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnAccept
        '
        Me.btnAccept.Font = New System.Drawing.Font("Verdana", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnAccept.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAccept.Location = New System.Drawing.Point(274, 358)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(248, 113)
        Me.btnAccept.TabIndex = 9
        Me.btnAccept.Text = "Confirm"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'dtpFrom
        '
        Me.dtpFrom.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(274, 477)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(128, 21)
        Me.dtpFrom.TabIndex = 10
        '
        'Label7
        '
        Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label7.Location = New System.Drawing.Point(3, 474)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(265, 24)
        Me.Label7.TabIndex = 27
        Me.Label7.Text = "Date From"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label10.Location = New System.Drawing.Point(3, 501)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(265, 24)
        Me.Label10.TabIndex = 29
        Me.Label10.Text = "Date To"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpTo
        '
        Me.dtpTo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(274, 504)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(128, 21)
        Me.dtpTo.TabIndex = 11
        '
        'label678
        '
        Me.label678.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.label678.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.label678.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.label678.Location = New System.Drawing.Point(3, 203)
        Me.label678.Name = "label678"
        Me.label678.Size = New System.Drawing.Size(265, 38)
        Me.label678.TabIndex = 13
        Me.label678.Text = "Issue Date"
        Me.label678.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.Label9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label9.Location = New System.Drawing.Point(3, 241)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(265, 38)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "Movement Ref"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMovementRef
        '
        Me.txtMovementRef.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMovementRef.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtMovementRef.Location = New System.Drawing.Point(274, 244)
        Me.txtMovementRef.Name = "txtMovementRef"
        Me.txtMovementRef.Size = New System.Drawing.Size(446, 33)
        Me.txtMovementRef.TabIndex = 6
        '
        'dtpIssueDate
        '
        Me.dtpIssueDate.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.dtpIssueDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpIssueDate.Location = New System.Drawing.Point(274, 206)
        Me.dtpIssueDate.Name = "dtpIssueDate"
        Me.dtpIssueDate.Size = New System.Drawing.Size(178, 33)
        Me.dtpIssueDate.TabIndex = 5
        '
        'Label8
        '
        Me.Label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.Label8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label8.Location = New System.Drawing.Point(3, 319)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(265, 36)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Comments"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtComments
        '
        Me.txtComments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComments.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtComments.Location = New System.Drawing.Point(274, 322)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.Size = New System.Drawing.Size(446, 30)
        Me.txtComments.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(3, 528)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(265, 40)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Previous Issued"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'flexItems
        '
        Me.flexItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexItems.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.TableLayoutPanel1.SetColumnSpan(Me.flexItems, 2)
        Me.flexItems.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flexItems.Location = New System.Drawing.Point(274, 531)
        Me.flexItems.Name = "flexItems"
        Me.flexItems.Rows.Count = 0
        Me.flexItems.Rows.DefaultSize = 18
        Me.flexItems.Rows.Fixed = 0
        Me.flexItems.Size = New System.Drawing.Size(628, 163)
        Me.flexItems.StyleInfo = resources.GetString("flexItems.StyleInfo")
        Me.flexItems.TabIndex = 12
        '
        'frmPackagingIssued
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(908, 697)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPackagingIssued"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Packaging Issued"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        CType(Me.flexItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents rdoProductionJob As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSupplier As System.Windows.Forms.RadioButton
    Friend WithEvents cboLocation As RentaRio.FlatComboBox
    Friend WithEvents cboStockCode As RentaRio.FlatComboBox
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents cboRadio As RentaRio.FlatComboBox
    Friend WithEvents rdoCustomer As System.Windows.Forms.RadioButton
    Friend WithEvents rdoHarvestCrew As System.Windows.Forms.RadioButton
    Friend WithEvents lblSupplier As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents cboBatch As RentaRio.FlatComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents label678 As System.Windows.Forms.Label
    Friend WithEvents dtpIssueDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtMovementRef As System.Windows.Forms.TextBox
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents flexItems As C1.Win.C1FlexGrid.C1FlexGrid
End Class

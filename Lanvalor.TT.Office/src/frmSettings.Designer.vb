<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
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
        Me.btnAccept = New System.Windows.Forms.Button
        Me.cboCOMPort = New RentaRio.FlatComboBox
        Me.cboScaleType = New RentaRio.FlatComboBox
        Me.lblScaleCOMPort = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.lblScaleType = New System.Windows.Forms.Label
        Me.chkKiosk = New System.Windows.Forms.CheckBox
        Me.cboCOMPort2 = New RentaRio.FlatComboBox
        Me.cboScaleType2 = New RentaRio.FlatComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAccept.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.btnAccept.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAccept.Location = New System.Drawing.Point(242, 192)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(176, 45)
        Me.btnAccept.TabIndex = 23
        Me.btnAccept.Text = "&Save"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'cboCOMPort
        '
        Me.cboCOMPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboCOMPort.BorderStyle = RentaRio.FlatComboBox.BorderType.NoBorder
        Me.cboCOMPort.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboCOMPort.ColumnNum = 1
        Me.cboCOMPort.ColumnWidth = "121"
        Me.cboCOMPort.DisplayMember = "Text"
        Me.cboCOMPort.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboCOMPort.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboCOMPort.DropDownForeColor = System.Drawing.Color.Black
        Me.cboCOMPort.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboCOMPort.DropDownWidth = 141
        Me.cboCOMPort.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboCOMPort.GridLineColor = System.Drawing.Color.LightGray
        Me.cboCOMPort.GridLineHorizontal = False
        Me.cboCOMPort.GridLineVertical = False
        Me.cboCOMPort.LimitToList = True
        Me.cboCOMPort.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboCOMPort.Location = New System.Drawing.Point(213, 3)
        Me.cboCOMPort.ManagingFastMouseMoving = True
        Me.cboCOMPort.ManagingFastMouseMovingInterval = 30
        Me.cboCOMPort.Name = "cboCOMPort"
        Me.cboCOMPort.Size = New System.Drawing.Size(205, 34)
        Me.cboCOMPort.TabIndex = 24
        '
        'cboScaleType
        '
        Me.cboScaleType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboScaleType.BorderStyle = RentaRio.FlatComboBox.BorderType.NoBorder
        Me.cboScaleType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboScaleType.ColumnNum = 1
        Me.cboScaleType.ColumnWidth = "121"
        Me.cboScaleType.DisplayMember = "Text"
        Me.cboScaleType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboScaleType.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboScaleType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboScaleType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboScaleType.DropDownWidth = 141
        Me.cboScaleType.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboScaleType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboScaleType.GridLineHorizontal = False
        Me.cboScaleType.GridLineVertical = False
        Me.cboScaleType.LimitToList = True
        Me.cboScaleType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboScaleType.Location = New System.Drawing.Point(213, 43)
        Me.cboScaleType.ManagingFastMouseMoving = True
        Me.cboScaleType.ManagingFastMouseMovingInterval = 30
        Me.cboScaleType.Name = "cboScaleType"
        Me.cboScaleType.Size = New System.Drawing.Size(205, 34)
        Me.cboScaleType.TabIndex = 24
        '
        'lblScaleCOMPort
        '
        Me.lblScaleCOMPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblScaleCOMPort.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblScaleCOMPort.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblScaleCOMPort.Location = New System.Drawing.Point(3, 0)
        Me.lblScaleCOMPort.Name = "lblScaleCOMPort"
        Me.lblScaleCOMPort.Size = New System.Drawing.Size(204, 37)
        Me.lblScaleCOMPort.TabIndex = 25
        Me.lblScaleCOMPort.Text = "Scale COM Port"
        Me.lblScaleCOMPort.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblScaleCOMPort, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cboScaleType, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cboCOMPort, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblScaleType, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.chkKiosk, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.cboCOMPort2, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.cboScaleType2, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.btnAccept, 1, 7)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 8
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 115.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(421, 242)
        Me.TableLayoutPanel1.TabIndex = 26
        '
        'lblScaleType
        '
        Me.lblScaleType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblScaleType.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.lblScaleType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblScaleType.Location = New System.Drawing.Point(3, 40)
        Me.lblScaleType.Name = "lblScaleType"
        Me.lblScaleType.Size = New System.Drawing.Size(204, 37)
        Me.lblScaleType.TabIndex = 25
        Me.lblScaleType.Text = "Scale Type"
        Me.lblScaleType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkKiosk
        '
        Me.chkKiosk.AutoSize = True
        Me.chkKiosk.Font = New System.Drawing.Font("Verdana", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkKiosk.Location = New System.Drawing.Point(213, 158)
        Me.chkKiosk.Name = "chkKiosk"
        Me.chkKiosk.Size = New System.Drawing.Size(154, 28)
        Me.chkKiosk.TabIndex = 26
        Me.chkKiosk.Text = "Kiosk mode"
        Me.chkKiosk.UseVisualStyleBackColor = True
        '
        'cboCOMPort2
        '
        Me.cboCOMPort2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboCOMPort2.BorderStyle = RentaRio.FlatComboBox.BorderType.NoBorder
        Me.cboCOMPort2.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboCOMPort2.ColumnNum = 1
        Me.cboCOMPort2.ColumnWidth = "121"
        Me.cboCOMPort2.DisplayMember = "Text"
        Me.cboCOMPort2.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboCOMPort2.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboCOMPort2.DropDownForeColor = System.Drawing.Color.Black
        Me.cboCOMPort2.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboCOMPort2.DropDownWidth = 141
        Me.cboCOMPort2.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboCOMPort2.GridLineColor = System.Drawing.Color.LightGray
        Me.cboCOMPort2.GridLineHorizontal = False
        Me.cboCOMPort2.GridLineVertical = False
        Me.cboCOMPort2.LimitToList = True
        Me.cboCOMPort2.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboCOMPort2.Location = New System.Drawing.Point(213, 83)
        Me.cboCOMPort2.ManagingFastMouseMoving = True
        Me.cboCOMPort2.ManagingFastMouseMovingInterval = 30
        Me.cboCOMPort2.Name = "cboCOMPort2"
        Me.cboCOMPort2.Size = New System.Drawing.Size(205, 34)
        Me.cboCOMPort2.TabIndex = 27
        '
        'cboScaleType2
        '
        Me.cboScaleType2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboScaleType2.BorderStyle = RentaRio.FlatComboBox.BorderType.NoBorder
        Me.cboScaleType2.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboScaleType2.ColumnNum = 1
        Me.cboScaleType2.ColumnWidth = "121"
        Me.cboScaleType2.DisplayMember = "Text"
        Me.cboScaleType2.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboScaleType2.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboScaleType2.DropDownForeColor = System.Drawing.Color.Black
        Me.cboScaleType2.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboScaleType2.DropDownWidth = 141
        Me.cboScaleType2.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.cboScaleType2.GridLineColor = System.Drawing.Color.LightGray
        Me.cboScaleType2.GridLineHorizontal = False
        Me.cboScaleType2.GridLineVertical = False
        Me.cboScaleType2.LimitToList = True
        Me.cboScaleType2.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        Me.cboScaleType2.Location = New System.Drawing.Point(213, 121)
        Me.cboScaleType2.ManagingFastMouseMoving = True
        Me.cboScaleType2.ManagingFastMouseMovingInterval = 30
        Me.cboScaleType2.Name = "cboScaleType2"
        Me.cboScaleType2.Size = New System.Drawing.Size(205, 34)
        Me.cboScaleType2.TabIndex = 28
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(3, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(204, 37)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Scale 2 COM Port"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Font = New System.Drawing.Font("Verdana", 15.75!)
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(3, 118)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(204, 37)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "Scale 2 Type"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(421, 242)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lanvalor T&T Settings"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents cboCOMPort As RentaRio.FlatComboBox
    Friend WithEvents cboScaleType As RentaRio.FlatComboBox
    Friend WithEvents lblScaleCOMPort As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblScaleType As System.Windows.Forms.Label
    Friend WithEvents chkKiosk As System.Windows.Forms.CheckBox
    Friend WithEvents cboCOMPort2 As RentaRio.FlatComboBox
    Friend WithEvents cboScaleType2 As RentaRio.FlatComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserCaptions
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    Friend WithEvents flexCaptions As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnDelete As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents cboLocale As RentaRio.FlatComboBox
    Friend WithEvents lblLocale As System.Windows.Forms.Label
    FRiend WithEvents tbcCaptions As System.Windows.Forms.TabControl
    Friend WithEvents tabCaptions As System.Windows.Forms.TabPage
    Friend WithEvents tabDB As System.Windows.Forms.TabPage
    Friend WithEvents tabForm As System.Windows.Forms.TabPage
    Friend WithEvents flexDB As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents flexForm As C1.Win.C1FlexGrid.C1FlexGrid
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserCaptions))
        Me.cboLocale = New RentaRio.FlatComboBox
        Me.lblLocale = New System.Windows.Forms.Label
        Me.flexCaptions = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnDelete = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.tbcCaptions = New System.Windows.Forms.TabControl
        Me.tabCaptions = New System.Windows.Forms.TabPage
        Me.tabDB = New System.Windows.Forms.TabPage
        Me.flexDB = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabForm = New System.Windows.Forms.TabPage
        Me.flexForm = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.flexCaptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpButtons.SuspendLayout()
        Me.tbcCaptions.SuspendLayout()
        Me.tabCaptions.SuspendLayout()
        Me.tabDB.SuspendLayout()
        CType(Me.flexDB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabForm.SuspendLayout()
        CType(Me.flexForm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboLocale
        '
        Me.cboLocale.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboLocale.BorderStyle = RentaRio.FlatComboBox.BorderType.FixedSingle
        Me.cboLocale.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLocale.ColumnNum = 1
        Me.cboLocale.ColumnWidth = "121"
        Me.cboLocale.DisplayMember = "Text"
        Me.cboLocale.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLocale.DropDownArrowBackColor = System.Drawing.Color.FromArgb(CType(136, Byte), CType(169, Byte), CType(223, Byte))
        Me.cboLocale.DropDownBackColor = System.Drawing.Color.FromArgb(CType(193, Byte), CType(210, Byte), CType(238, Byte))
        Me.cboLocale.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLocale.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDown
        Me.cboLocale.DropDownWidth = 141
        Me.cboLocale.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboLocale.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLocale.GridLineHorizontal = False
        Me.cboLocale.GridLineVertical = False
        Me.cboLocale.HighlightBorderColor = System.Drawing.Color.Blue
        Me.cboLocale.HighlightBorderOnMouseEvents = True
        Me.cboLocale.LimitToList = True
        Me.cboLocale.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboLocale.Location = New System.Drawing.Point(123, 9)
        Me.cboLocale.ManagingFastMouseMoving = True
        Me.cboLocale.ManagingFastMouseMovingInterval = 30
        Me.cboLocale.Name = "cboLocale"
        Me.cboLocale.NormalBorderColor = System.Drawing.Color.Black
        Me.cboLocale.Size = New System.Drawing.Size(377, 22)
        Me.cboLocale.TabIndex = 16
        '
        'lblLocale
        '
        Me.lblLocale.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblLocale.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLocale.Location = New System.Drawing.Point(4, 11)
        Me.lblLocale.Name = "lblLocale"
        Me.lblLocale.Size = New System.Drawing.Size(116, 18)
        Me.lblLocale.TabIndex = 15
        Me.lblLocale.Text = "Select language"
        Me.lblLocale.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'flexCaptions
        '
        Me.flexCaptions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexCaptions.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexCaptions.Cursor = System.Windows.Forms.Cursors.Default
        Me.flexCaptions.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexCaptions.Location = New System.Drawing.Point(1, 0)
        Me.flexCaptions.Name = "flexCaptions"
        Me.flexCaptions.Rows.Count = 0
        Me.flexCaptions.Rows.DefaultSize = 18
        Me.flexCaptions.Rows.Fixed = 0
        Me.flexCaptions.Size = New System.Drawing.Size(481, 221)
        Me.flexCaptions.StyleInfo = resources.GetString("flexCaptions.StyleInfo")
        Me.flexCaptions.TabIndex = 5
        Me.flexCaptions.Tag = "2"
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.btnDelete)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(506, 1)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(103, 88)
        Me.grpButtons.TabIndex = 7
        Me.grpButtons.TabStop = False
        '
        'btnDelete
        '
        Me.btnDelete.BorderColor = System.Drawing.SystemColors.Control
        Me.btnDelete.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnDelete.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnDelete.ForeColor = System.Drawing.Color.Red
        Me.btnDelete.Location = New System.Drawing.Point(4, 46)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(95, 37)
        Me.btnDelete.TabIndex = 4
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
        Me.btnClose.Location = New System.Drawing.Point(4, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(95, 37)
        Me.btnClose.TabIndex = 3
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbcCaptions
        '
        Me.tbcCaptions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcCaptions.Controls.Add(Me.tabCaptions)
        Me.tbcCaptions.Controls.Add(Me.tabDB)
        Me.tbcCaptions.Controls.Add(Me.tabForm)
        Me.tbcCaptions.Location = New System.Drawing.Point(7, 37)
        Me.tbcCaptions.Name = "tbcCaptions"
        Me.tbcCaptions.SelectedIndex = 0
        Me.tbcCaptions.Size = New System.Drawing.Size(493, 247)
        Me.tbcCaptions.TabIndex = 17
        Me.tbcCaptions.Tag = ""
        '
        'tabCaptions
        '
        Me.tabCaptions.Controls.Add(Me.flexCaptions)
        Me.tabCaptions.Location = New System.Drawing.Point(4, 22)
        Me.tabCaptions.Name = "tabCaptions"
        Me.tabCaptions.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCaptions.Size = New System.Drawing.Size(485, 221)
        Me.tabCaptions.TabIndex = 0
        Me.tabCaptions.Text = "System captions"
        Me.tabCaptions.UseVisualStyleBackColor = True
        '
        'tabDB
        '
        Me.tabDB.Controls.Add(Me.flexDB)
        Me.tabDB.Location = New System.Drawing.Point(4, 22)
        Me.tabDB.Name = "tabDB"
        Me.tabDB.Padding = New System.Windows.Forms.Padding(3)
        Me.tabDB.Size = New System.Drawing.Size(485, 221)
        Me.tabDB.TabIndex = 1
        Me.tabDB.Text = "Database definitions"
        Me.tabDB.UseVisualStyleBackColor = True
        '
        'flexDB
        '
        Me.flexDB.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexDB.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexDB.Cursor = System.Windows.Forms.Cursors.Default
        Me.flexDB.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexDB.Location = New System.Drawing.Point(2, 0)
        Me.flexDB.Name = "flexDB"
        Me.flexDB.Rows.Count = 0
        Me.flexDB.Rows.DefaultSize = 18
        Me.flexDB.Rows.Fixed = 0
        Me.flexDB.Size = New System.Drawing.Size(481, 221)
        Me.flexDB.StyleInfo = resources.GetString("flexDB.StyleInfo")
        Me.flexDB.TabIndex = 6
        Me.flexDB.Tag = "1"
        '
        'tabForm
        '
        Me.tabForm.Controls.Add(Me.flexForm)
        Me.tabForm.Location = New System.Drawing.Point(4, 22)
        Me.tabForm.Name = "tabForm"
        Me.tabForm.Size = New System.Drawing.Size(485, 221)
        Me.tabForm.TabIndex = 2
        Me.tabForm.Text = "Form captions"
        Me.tabForm.UseVisualStyleBackColor = True
        '
        'flexForm
        '
        Me.flexForm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexForm.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.flexForm.Cursor = System.Windows.Forms.Cursors.Default
        Me.flexForm.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.flexForm.Location = New System.Drawing.Point(2, 0)
        Me.flexForm.Name = "flexForm"
        Me.flexForm.Rows.Count = 0
        Me.flexForm.Rows.DefaultSize = 18
        Me.flexForm.Rows.Fixed = 0
        Me.flexForm.Size = New System.Drawing.Size(481, 221)
        Me.flexForm.StyleInfo = resources.GetString("flexForm.StyleInfo")
        Me.flexForm.TabIndex = 6
        Me.flexForm.Tag = "3"
        '
        'frmUserCaptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(611, 288)
        Me.Controls.Add(Me.tbcCaptions)
        Me.Controls.Add(Me.cboLocale)
        Me.Controls.Add(Me.lblLocale)
        Me.Controls.Add(Me.grpButtons)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmUserCaptions"
        Me.ShowInTaskbar = False
        Me.Text = "User Caption Administration"
        CType(Me.flexCaptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpButtons.ResumeLayout(False)
        Me.tbcCaptions.ResumeLayout(False)
        Me.tabCaptions.ResumeLayout(False)
        Me.tabDB.ResumeLayout(False)
        CType(Me.flexDB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabForm.ResumeLayout(False)
        CType(Me.flexForm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class

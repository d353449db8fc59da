<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintDispatch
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintDispatch))
        Me.grpDispatch = New System.Windows.Forms.GroupBox
        Me.cboDepot = New RentaRio.FlatComboBox
        Me.cboCustomer = New RentaRio.FlatComboBox
        Me.radLoadPlan = New System.Windows.Forms.RadioButton
        Me.radDispatchQA = New System.Windows.Forms.RadioButton
        Me.radDispatchNote = New System.Windows.Forms.RadioButton
        Me.cboDispatch = New RentaRio.FlatComboBox
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me.grpDispatch.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDispatch
        '
        resources.ApplyResources(Me.grpDispatch, "grpDispatch")
        Me.grpDispatch.Controls.Add(Me.cboDepot)
        Me.grpDispatch.Controls.Add(Me.cboCustomer)
        Me.grpDispatch.Controls.Add(Me.radLoadPlan)
        Me.grpDispatch.Controls.Add(Me.radDispatchQA)
        Me.grpDispatch.Controls.Add(Me.radDispatchNote)
        Me.grpDispatch.Controls.Add(Me.cboDispatch)
        Me.grpDispatch.Name = "grpDispatch"
        Me.grpDispatch.TabStop = False
        '
        'cboDepot
        '
        resources.ApplyResources(Me.cboDepot, "cboDepot")
        Me.cboDepot.BorderStyle = RentaRio.FlatComboBox.BorderType.Flat
        Me.cboDepot.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboDepot.ColumnNum = 1
        Me.cboDepot.ColumnWidth = "121"
        Me.cboDepot.DisplayMember = "Text"
        Me.cboDepot.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboDepot.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboDepot.DropDownForeColor = System.Drawing.Color.Black
        Me.cboDepot.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboDepot.DropDownWidth = 141
        Me.cboDepot.GridLineColor = System.Drawing.Color.LightGray
        Me.cboDepot.GridLineHorizontal = False
        Me.cboDepot.GridLineVertical = False
        Me.cboDepot.LimitToList = True
        Me.cboDepot.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboDepot.ManagingFastMouseMoving = True
        Me.cboDepot.ManagingFastMouseMovingInterval = 30
        Me.cboDepot.Name = "cboDepot"
        Me.cboDepot.Tag = "DepotID"
        '
        'cboCustomer
        '
        resources.ApplyResources(Me.cboCustomer, "cboCustomer")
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
        Me.cboCustomer.GridLineColor = System.Drawing.Color.LightGray
        Me.cboCustomer.GridLineHorizontal = False
        Me.cboCustomer.GridLineVertical = False
        Me.cboCustomer.LimitToList = True
        Me.cboCustomer.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboCustomer.ManagingFastMouseMoving = True
        Me.cboCustomer.ManagingFastMouseMovingInterval = 30
        Me.cboCustomer.Name = "cboCustomer"
        Me.cboCustomer.Tag = "CustomerID"
        '
        'radLoadPlan
        '
        resources.ApplyResources(Me.radLoadPlan, "radLoadPlan")
        Me.radLoadPlan.Name = "radLoadPlan"
        Me.radLoadPlan.UseVisualStyleBackColor = True
        '
        'radDispatchQA
        '
        resources.ApplyResources(Me.radDispatchQA, "radDispatchQA")
        Me.radDispatchQA.Name = "radDispatchQA"
        Me.radDispatchQA.UseVisualStyleBackColor = True
        '
        'radDispatchNote
        '
        resources.ApplyResources(Me.radDispatchNote, "radDispatchNote")
        Me.radDispatchNote.Checked = True
        Me.radDispatchNote.Name = "radDispatchNote"
        Me.radDispatchNote.TabStop = True
        Me.radDispatchNote.UseVisualStyleBackColor = True
        '
        'cboDispatch
        '
        resources.ApplyResources(Me.cboDispatch, "cboDispatch")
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
        Me.cboDispatch.GridLineColor = System.Drawing.Color.LightGray
        Me.cboDispatch.GridLineHorizontal = False
        Me.cboDispatch.GridLineVertical = False
        Me.cboDispatch.LimitToList = True
        Me.cboDispatch.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboDispatch.ManagingFastMouseMoving = True
        Me.cboDispatch.ManagingFastMouseMovingInterval = 30
        Me.cboDispatch.Name = "cboDispatch"
        Me.cboDispatch.Tag = "CustomerID"
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        resources.ApplyResources(Me.btnPrint, "btnPrint")
        Me.btnPrint.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'frmPrintDispatch
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpDispatch)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintDispatch"
        Me.ShowInTaskbar = False
        Me.grpDispatch.ResumeLayout(False)
        Me.grpDispatch.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpDispatch As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents cboDispatch As RentaRio.FlatComboBox
    Friend WithEvents radDispatchQA As System.Windows.Forms.RadioButton
    Friend WithEvents radDispatchNote As System.Windows.Forms.RadioButton
    Friend WithEvents radLoadPlan As System.Windows.Forms.RadioButton
    Friend WithEvents cboDepot As RentaRio.FlatComboBox
    Friend WithEvents cboCustomer As RentaRio.FlatComboBox
End Class

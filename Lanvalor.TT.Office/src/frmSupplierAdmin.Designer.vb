<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSupplierAdmin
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
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents flexSuppliers As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpSuppliers As System.Windows.Forms.GroupBox
    Friend WithEvents btnDelete As RentaRio.FlatButton


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSupplierAdmin))
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnDelete = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.flexSuppliers = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpSuppliers = New System.Windows.Forms.GroupBox
        Me.grpButtons.SuspendLayout()
        CType(Me.flexSuppliers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSuppliers.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpButtons
        '
        Me.grpButtons.AccessibleDescription = Nothing
        Me.grpButtons.AccessibleName = Nothing
        resources.ApplyResources(Me.grpButtons, "grpButtons")
        Me.grpButtons.BackgroundImage = Nothing
        Me.grpButtons.Controls.Add(Me.btnDelete)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Font = Nothing
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.TabStop = False
        '
        'btnDelete
        '
        Me.btnDelete.AccessibleDescription = Nothing
        Me.btnDelete.AccessibleName = Nothing
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.BackgroundImage = Nothing
        Me.btnDelete.BorderColor = System.Drawing.SystemColors.Control
        Me.btnDelete.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnDelete.ForeColor = System.Drawing.Color.Red
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.TabStop = False
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.AccessibleDescription = Nothing
        Me.btnClose.AccessibleName = Nothing
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.BackgroundImage = Nothing
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabStop = False
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flexSuppliers
        '
        Me.flexSuppliers.AccessibleDescription = Nothing
        Me.flexSuppliers.AccessibleName = Nothing
        resources.ApplyResources(Me.flexSuppliers, "flexSuppliers")
        Me.flexSuppliers.BackgroundImage = Nothing
        Me.flexSuppliers.Name = "flexSuppliers"
        Me.flexSuppliers.Rows.Count = 0
        Me.flexSuppliers.Rows.DefaultSize = 18
        Me.flexSuppliers.Rows.Fixed = 0
        Me.flexSuppliers.StyleInfo = resources.GetString("flexSuppliers.StyleInfo")
        '
        'grpSuppliers
        '
        Me.grpSuppliers.AccessibleDescription = Nothing
        Me.grpSuppliers.AccessibleName = Nothing
        resources.ApplyResources(Me.grpSuppliers, "grpSuppliers")
        Me.grpSuppliers.BackgroundImage = Nothing
        Me.grpSuppliers.Controls.Add(Me.flexSuppliers)
        Me.grpSuppliers.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSuppliers.ForeColor = System.Drawing.Color.MidnightBlue
        Me.grpSuppliers.Name = "grpSuppliers"
        Me.grpSuppliers.TabStop = False
        '
        'frmSupplierAdmin
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.grpSuppliers)
        Me.Controls.Add(Me.grpButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = Nothing
        Me.Name = "frmSupplierAdmin"
        Me.ShowInTaskbar = False
        Me.grpButtons.ResumeLayout(False)
        CType(Me.flexSuppliers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSuppliers.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

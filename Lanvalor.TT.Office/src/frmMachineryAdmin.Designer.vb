Partial Public Class frmMachineryAdmin
    Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents flexItems As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpMachinery As System.Windows.Forms.GroupBox
    Friend WithEvents btnDelete As RentaRio.FlatButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMachineryAdmin))
        Me.grpButtons = New System.Windows.Forms.GroupBox()
        Me.btnDelete = New RentaRio.FlatButton()
        Me.btnClose = New RentaRio.FlatButton()
        Me.flexItems = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.grpMachinery = New System.Windows.Forms.GroupBox()
        Me.grpButtons.SuspendLayout()
        CType(Me.flexItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMachinery.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpButtons
        '
        Me.grpButtons.Controls.Add(Me.btnDelete)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpButtons, "grpButtons")
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.TabStop = False
        '
        'btnDelete
        '
        Me.btnDelete.BorderColor = System.Drawing.SystemColors.Control
        Me.btnDelete.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.ForeColor = System.Drawing.Color.Red
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.TabStop = False
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabStop = False
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flexItems
        '
        resources.ApplyResources(Me.flexItems, "flexItems")
        Me.flexItems.Name = "flexItems"
        Me.flexItems.Rows.Count = 0
        Me.flexItems.Rows.DefaultSize = 18
        Me.flexItems.Rows.Fixed = 0
        Me.flexItems.StyleInfo = resources.GetString("flexItems.StyleInfo")
        '
        'grpMachinery
        '
        Me.grpMachinery.Controls.Add(Me.flexItems)
        Me.grpMachinery.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpMachinery, "grpMachinery")
        Me.grpMachinery.ForeColor = System.Drawing.Color.MidnightBlue
        Me.grpMachinery.Name = "grpMachinery"
        Me.grpMachinery.TabStop = False
        '
        'frmMachineryAdmin
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.grpMachinery)
        Me.Controls.Add(Me.grpButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmMachineryAdmin"
        Me.ShowInTaskbar = False
        Me.grpButtons.ResumeLayout(False)
        CType(Me.flexItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMachinery.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

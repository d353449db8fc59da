Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmEmployee
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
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
	Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
	Friend WithEvents btnClose As RentaRio.FlatButton
	Friend WithEvents flexItems As C1.Win.C1FlexGrid.C1FlexGrid
	Friend WithEvents grpEmployees As System.Windows.Forms.GroupBox
	Friend WithEvents btnDelete As RentaRio.FlatButton
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEmployee))
		Me.grpButtons = New System.Windows.Forms.GroupBox()
		Me.btnDelete = New RentaRio.FlatButton()
		Me.btnClose = New RentaRio.FlatButton()
		Me.flexItems = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.grpEmployees = New System.Windows.Forms.GroupBox()
		Me.grpButtons.SuspendLayout()
		CType(Me.flexItems, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.grpEmployees.SuspendLayout()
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
		DirectCast(Me.flexItems, C1.Win.C1FlexGrid.C1FlexGridBase).Rows.DefaultSize = 18
		Me.flexItems.Rows.Fixed = 0
		Me.flexItems.StyleInfo = resources.GetString("flexItems.StyleInfo")
		'
		'grpEmployees
		'
		Me.grpEmployees.Controls.Add(Me.flexItems)
		Me.grpEmployees.FlatStyle = System.Windows.Forms.FlatStyle.System
		resources.ApplyResources(Me.grpEmployees, "grpEmployees")
		Me.grpEmployees.ForeColor = System.Drawing.Color.MidnightBlue
		Me.grpEmployees.Name = "grpEmployees"
		Me.grpEmployees.TabStop = False
		'
		'frmEmployee
		'
		resources.ApplyResources(Me, "$this")
		Me.Controls.Add(Me.grpEmployees)
		Me.Controls.Add(Me.grpButtons)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.Name = "frmEmployee"
		Me.ShowInTaskbar = False
		Me.grpButtons.ResumeLayout(False)
		CType(Me.flexItems, System.ComponentModel.ISupportInitialize).EndInit()
		Me.grpEmployees.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class

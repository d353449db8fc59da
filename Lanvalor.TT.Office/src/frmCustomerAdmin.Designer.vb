<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustomerAdmin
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
    Friend WithEvents btnDelete As RentaRio.FlatButton
    Friend WithEvents flexCustomers As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpCustomers As System.Windows.Forms.GroupBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCustomerAdmin))
    Me.grpButtons = New System.Windows.Forms.GroupBox
    Me.btnDelete = New RentaRio.FlatButton
    Me.btnClose = New RentaRio.FlatButton
    Me.flexCustomers = New C1.Win.C1FlexGrid.C1FlexGrid
    Me.grpCustomers = New System.Windows.Forms.GroupBox
    Me.grpButtons.SuspendLayout()
    CType(Me.flexCustomers, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.grpCustomers.SuspendLayout()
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
    'flexCustomers
    '
    resources.ApplyResources(Me.flexCustomers, "flexCustomers")
    Me.flexCustomers.Name = "flexCustomers"
    Me.flexCustomers.Rows.Count = 0
    Me.flexCustomers.Rows.DefaultSize = 18
    Me.flexCustomers.Rows.Fixed = 0
    Me.flexCustomers.StyleInfo = resources.GetString("flexCustomers.StyleInfo")
    '
    'grpCustomers
    '
    Me.grpCustomers.Controls.Add(Me.flexCustomers)
    Me.grpCustomers.FlatStyle = System.Windows.Forms.FlatStyle.System
    resources.ApplyResources(Me.grpCustomers, "grpCustomers")
    Me.grpCustomers.ForeColor = System.Drawing.Color.MidnightBlue
    Me.grpCustomers.Name = "grpCustomers"
    Me.grpCustomers.TabStop = False
    '
    'frmCustomerAdmin
    '
    resources.ApplyResources(Me, "$this")
    Me.Controls.Add(Me.grpCustomers)
    Me.Controls.Add(Me.grpButtons)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.Name = "frmCustomerAdmin"
    Me.ShowInTaskbar = False
    Me.grpButtons.ResumeLayout(False)
    CType(Me.flexCustomers, System.ComponentModel.ISupportInitialize).EndInit()
    Me.grpCustomers.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class

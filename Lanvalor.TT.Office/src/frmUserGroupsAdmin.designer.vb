<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserGroupsAdmin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserGroupsAdmin))
        Me.grpGroups = New System.Windows.Forms.GroupBox
        Me.flexUserGroups = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnDelete = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.grpGroups.SuspendLayout()
        CType(Me.flexUserGroups, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpGroups
        '
        resources.ApplyResources(Me.grpGroups, "grpGroups")
        Me.grpGroups.Controls.Add(Me.flexUserGroups)
        Me.grpGroups.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpGroups.ForeColor = System.Drawing.Color.MidnightBlue
        Me.grpGroups.Name = "grpGroups"
        Me.grpGroups.TabStop = False
        '
        'flexUserGroups
        '
        resources.ApplyResources(Me.flexUserGroups, "flexUserGroups")
        Me.flexUserGroups.Name = "flexUserGroups"
        Me.flexUserGroups.Rows.Count = 0
        Me.flexUserGroups.Rows.DefaultSize = 18
        Me.flexUserGroups.Rows.Fixed = 0
        Me.flexUserGroups.StyleInfo = resources.GetString("flexUserGroups.StyleInfo")
        '
        'grpButtons
        '
        resources.ApplyResources(Me.grpButtons, "grpButtons")
        Me.grpButtons.Controls.Add(Me.btnDelete)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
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
        'frmUserGroupsAdmin
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpGroups)
        Me.Controls.Add(Me.grpButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmUserGroupsAdmin"
        Me.grpGroups.ResumeLayout(False)
        CType(Me.flexUserGroups, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpGroups As System.Windows.Forms.GroupBox
    Friend WithEvents flexUserGroups As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnDelete As RentaRio.FlatButton
    Friend WithEvents btnClose As RentaRio.FlatButton
End Class

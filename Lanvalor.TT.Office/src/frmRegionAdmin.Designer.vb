<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegionAdmin
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents flexRegions As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpRegions As System.Windows.Forms.GroupBox
    Friend WithEvents btnDelete As RentaRio.FlatButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRegionAdmin))
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnDelete = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.flexRegions = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpRegions = New System.Windows.Forms.GroupBox
        Me.grpButtons.SuspendLayout()
        CType(Me.flexRegions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRegions.SuspendLayout()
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
        'flexRegions
        '
        Me.flexRegions.AccessibleDescription = Nothing
        Me.flexRegions.AccessibleName = Nothing
        resources.ApplyResources(Me.flexRegions, "flexRegions")
        Me.flexRegions.BackgroundImage = Nothing
        Me.flexRegions.Name = "flexRegions"
        Me.flexRegions.Rows.Count = 0
        Me.flexRegions.Rows.DefaultSize = 18
        Me.flexRegions.Rows.Fixed = 0
        Me.flexRegions.StyleInfo = resources.GetString("flexRegions.StyleInfo")
        '
        'grpRegions
        '
        Me.grpRegions.AccessibleDescription = Nothing
        Me.grpRegions.AccessibleName = Nothing
        resources.ApplyResources(Me.grpRegions, "grpRegions")
        Me.grpRegions.BackgroundImage = Nothing
        Me.grpRegions.Controls.Add(Me.flexRegions)
        Me.grpRegions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpRegions.ForeColor = System.Drawing.Color.MidnightBlue
        Me.grpRegions.Name = "grpRegions"
        Me.grpRegions.TabStop = False
        '
        'frmRegionAdmin
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.grpRegions)
        Me.Controls.Add(Me.grpButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = Nothing
        Me.Name = "frmRegionAdmin"
        Me.ShowInTaskbar = False
        Me.grpButtons.ResumeLayout(False)
        CType(Me.flexRegions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRegions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStartup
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblRecent = New System.Windows.Forms.Label
        Me.lvwRecent = New System.Windows.Forms.ListView
        Me.colTitle = New System.Windows.Forms.ColumnHeader
        Me.colAccessed = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'lblRecent
        '
        Me.lblRecent.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRecent.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRecent.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblRecent.Name = "lblRecent"
        Me.lblRecent.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblRecent.Size = New System.Drawing.Size(420, 24)
        Me.lblRecent.TabIndex = 0
        Me.lblRecent.Text = "Recently opened"
        Me.lblRecent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lvwRecent
        '
        Me.lvwRecent.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTitle, Me.colAccessed})
        Me.lvwRecent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwRecent.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwRecent.FullRowSelect = True
        Me.lvwRecent.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwRecent.HideSelection = False
        Me.lvwRecent.MultiSelect = False
        Me.lvwRecent.Name = "lvwRecent"
        Me.lvwRecent.TabIndex = 1
        Me.lvwRecent.UseCompatibleStateImageBehavior = False
        Me.lvwRecent.View = System.Windows.Forms.View.Details
        '
        'colTitle
        '
        Me.colTitle.Text = "Screen"
        Me.colTitle.Width = 260
        '
        'colAccessed
        '
        Me.colAccessed.Text = "Last opened"
        Me.colAccessed.Width = 140
        '
        'frmStartup
        '
        Me.ClientSize = New System.Drawing.Size(420, 320)
        Me.Controls.Add(Me.lvwRecent)
        Me.Controls.Add(Me.lblRecent)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimizeBox = False
        Me.Name = "frmStartup"
        Me.ShowInTaskbar = False
        Me.Text = "Start page"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblRecent As System.Windows.Forms.Label
    Friend WithEvents lvwRecent As System.Windows.Forms.ListView
    Friend WithEvents colTitle As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAccessed As System.Windows.Forms.ColumnHeader
End Class

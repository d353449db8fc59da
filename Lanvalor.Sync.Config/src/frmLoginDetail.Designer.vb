<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLoginDetail
  Inherits System.Windows.Forms.Form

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

  Private components As System.ComponentModel.IContainer

  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.lblUserName = New System.Windows.Forms.Label()
    Me.txtUserName = New System.Windows.Forms.TextBox()
    Me.lblPassword = New System.Windows.Forms.Label()
    Me.txtPassword = New System.Windows.Forms.TextBox()
    Me.btnOK = New System.Windows.Forms.Button()
    Me.btnCancel = New System.Windows.Forms.Button()
    Me.SuspendLayout()
    Me.lblUserName.AutoSize = True
    Me.lblUserName.Location = New System.Drawing.Point(12, 15)
    Me.lblUserName.Name = "lblUserName"
    Me.lblUserName.Text = "User name"
    Me.txtUserName.Location = New System.Drawing.Point(100, 12)
    Me.txtUserName.Name = "txtUserName"
    Me.txtUserName.Size = New System.Drawing.Size(200, 20)
    Me.txtUserName.TabIndex = 0
    Me.lblPassword.AutoSize = True
    Me.lblPassword.Location = New System.Drawing.Point(12, 45)
    Me.lblPassword.Name = "lblPassword"
    Me.lblPassword.Text = "Password"
    Me.txtPassword.Location = New System.Drawing.Point(100, 42)
    Me.txtPassword.Name = "txtPassword"
    Me.txtPassword.PasswordChar = "*"c
    Me.txtPassword.Size = New System.Drawing.Size(200, 20)
    Me.txtPassword.TabIndex = 1
    Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.btnOK.Location = New System.Drawing.Point(144, 76)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(75, 23)
    Me.btnOK.TabIndex = 2
    Me.btnOK.Text = "OK"
    Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnCancel.Location = New System.Drawing.Point(225, 76)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(75, 23)
    Me.btnCancel.TabIndex = 3
    Me.btnCancel.Text = "Cancel"
    Me.AcceptButton = Me.btnOK
    Me.CancelButton = Me.btnCancel
    Me.ClientSize = New System.Drawing.Size(314, 111)
    Me.Controls.Add(Me.lblUserName)
    Me.Controls.Add(Me.txtUserName)
    Me.Controls.Add(Me.lblPassword)
    Me.Controls.Add(Me.txtPassword)
    Me.Controls.Add(Me.btnOK)
    Me.Controls.Add(Me.btnCancel)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmLoginDetail"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.ResumeLayout(False)
    Me.PerformLayout()
  End Sub

  Friend WithEvents lblUserName As System.Windows.Forms.Label
  Friend WithEvents txtUserName As System.Windows.Forms.TextBox
  Friend WithEvents lblPassword As System.Windows.Forms.Label
  Friend WithEvents txtPassword As System.Windows.Forms.TextBox
  Friend WithEvents btnOK As System.Windows.Forms.Button
  Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class

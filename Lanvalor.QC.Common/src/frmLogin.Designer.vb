<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogin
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogin))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnLogin = New System.Windows.Forms.Button()
        Me.lblUsername = New System.Windows.Forms.Label()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.tlpLogin = New System.Windows.Forms.TableLayoutPanel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.txtDisclaimer = New System.Windows.Forms.TextBox()
        Me.txtLoginMessage = New System.Windows.Forms.Label()
        Me.pboxLock = New System.Windows.Forms.PictureBox()
        Me.picLanvalor = New System.Windows.Forms.PictureBox()
        Me.tlpLogin.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pboxLock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLanvalor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.Gray
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(333, 177)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(104, 48)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Cancel"
        Me.btnClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnLogin
        '
        Me.btnLogin.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.btnLogin.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLogin.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLogin.ForeColor = System.Drawing.Color.White
        Me.btnLogin.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnLogin.Location = New System.Drawing.Point(223, 177)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(104, 48)
        Me.btnLogin.TabIndex = 4
        Me.btnLogin.Text = "Login"
        Me.btnLogin.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnLogin.UseVisualStyleBackColor = False
        '
        'lblUsername
        '
        Me.lblUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblUsername.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.lblUsername.Location = New System.Drawing.Point(113, 120)
        Me.lblUsername.Name = "lblUsername"
        Me.lblUsername.Size = New System.Drawing.Size(104, 27)
        Me.lblUsername.TabIndex = 0
        Me.lblUsername.Text = "Username"
        Me.lblUsername.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtUsername
        '
        Me.txtUsername.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tlpLogin.SetColumnSpan(Me.txtUsername, 2)
        Me.txtUsername.Location = New System.Drawing.Point(223, 123)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(214, 21)
        Me.txtUsername.TabIndex = 1
        '
        'txtPassword
        '
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tlpLogin.SetColumnSpan(Me.txtPassword, 2)
        Me.txtPassword.Location = New System.Drawing.Point(223, 150)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(214, 21)
        Me.txtPassword.TabIndex = 3
        '
        'lblPassword
        '
        Me.lblPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblPassword.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.lblPassword.Location = New System.Drawing.Point(113, 147)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(104, 27)
        Me.lblPassword.TabIndex = 2
        Me.lblPassword.Text = "Password"
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tlpLogin
        '
        Me.tlpLogin.BackColor = System.Drawing.Color.White
        Me.tlpLogin.ColumnCount = 4
        Me.tlpLogin.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpLogin.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpLogin.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpLogin.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpLogin.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpLogin.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpLogin.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpLogin.Controls.Add(Me.btnLogin, 2, 4)
        Me.tlpLogin.Controls.Add(Me.PictureBox1, 0, 4)
        Me.tlpLogin.Controls.Add(Me.btnClose, 3, 4)
        Me.tlpLogin.Controls.Add(Me.lblPassword, 1, 3)
        Me.tlpLogin.Controls.Add(Me.txtUsername, 2, 2)
        Me.tlpLogin.Controls.Add(Me.lblUsername, 1, 2)
        Me.tlpLogin.Controls.Add(Me.txtPassword, 2, 3)
        Me.tlpLogin.Controls.Add(Me.txtDisclaimer, 0, 0)
        Me.tlpLogin.Controls.Add(Me.txtLoginMessage, 0, 1)
        Me.tlpLogin.Controls.Add(Me.pboxLock, 0, 2)
        Me.tlpLogin.Location = New System.Drawing.Point(12, 136)
        Me.tlpLogin.Name = "tlpLogin"
        Me.tlpLogin.RowCount = 5
        Me.tlpLogin.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.tlpLogin.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpLogin.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpLogin.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpLogin.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 55.0!))
        Me.tlpLogin.Size = New System.Drawing.Size(445, 230)
        Me.tlpLogin.TabIndex = 16
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.tlpLogin.SetColumnSpan(Me.PictureBox1, 2)
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 177)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(214, 48)
        Me.PictureBox1.TabIndex = 15
        Me.PictureBox1.TabStop = False
        '
        'txtDisclaimer
        '
        Me.txtDisclaimer.BackColor = System.Drawing.Color.White
        Me.tlpLogin.SetColumnSpan(Me.txtDisclaimer, 4)
        Me.txtDisclaimer.Location = New System.Drawing.Point(3, 3)
        Me.txtDisclaimer.Multiline = True
        Me.txtDisclaimer.Name = "txtDisclaimer"
        Me.txtDisclaimer.ReadOnly = True
        Me.txtDisclaimer.Size = New System.Drawing.Size(499, 101)
        Me.txtDisclaimer.TabIndex = 16
        '
        'txtLoginMessage
        '
        Me.txtLoginMessage.AutoSize = True
        Me.txtLoginMessage.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.tlpLogin.SetColumnSpan(Me.txtLoginMessage, 4)
        Me.txtLoginMessage.Location = New System.Drawing.Point(3, 107)
        Me.txtLoginMessage.Name = "txtLoginMessage"
        Me.txtLoginMessage.Size = New System.Drawing.Size(99, 13)
        Me.txtLoginMessage.TabIndex = 17
        Me.txtLoginMessage.Text = "(login message)"
        '
        'pboxLock
        '
        Me.pboxLock.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.pboxLock.Location = New System.Drawing.Point(3, 123)
        Me.pboxLock.Name = "pboxLock"
        Me.tlpLogin.SetRowSpan(Me.pboxLock, 2)
        Me.pboxLock.Size = New System.Drawing.Size(100, 48)
        Me.pboxLock.TabIndex = 18
        Me.pboxLock.TabStop = False
        '
        'picLanvalor
        '
        Me.picLanvalor.Image = CType(resources.GetObject("picLanvalor.Image"), System.Drawing.Image)
        Me.picLanvalor.Location = New System.Drawing.Point(12, 4)
        Me.picLanvalor.Name = "picLanvalor"
        Me.picLanvalor.Size = New System.Drawing.Size(445, 131)
        Me.picLanvalor.TabIndex = 14
        Me.picLanvalor.TabStop = False
        '
        'frmLogin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(469, 373)
        Me.Controls.Add(Me.tlpLogin)
        Me.Controls.Add(Me.picLanvalor)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Logon"
        Me.TopMost = True
        Me.tlpLogin.ResumeLayout(False)
        Me.tlpLogin.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pboxLock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLanvalor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnLogin As System.Windows.Forms.Button
    Friend WithEvents lblUsername As System.Windows.Forms.Label
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents tlpLogin As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents txtLoginMessage As System.Windows.Forms.Label
    Friend WithEvents txtDisclaimer As System.Windows.Forms.TextBox
    Friend WithEvents picLanvalor As PictureBox
    Friend WithEvents pboxLock As PictureBox
End Class

''' <summary>
''' Server, database and authentication settings of the QC database connection. They are kept in
''' My.Settings, or in the registry when SystemGlobals.RegSettings is set; the Online_* settings
''' are edited instead when the online server is being set up (blnOfflineMode, or blnOfflineServer
''' cleared). Settings are saved only after a connection with them has opened.
''' </summary>
Public Class frmServer

    ''' <summary>
    ''' When True, closing with Quit or the window's close box ends the application.
    ''' </summary>
    Public Property ExitApplicationOnExitOrClose As Boolean = True
    ''' <summary>
    ''' True (the default) edits the server the session normally uses; False edits the online one.
    ''' </summary>
    Public blnOfflineServer As Boolean = True
    ''' <summary>
    ''' True while the session is offline and the online server is being set up.
    ''' </summary>
    Public blnOfflineMode As Boolean = False

    Private ReadOnly Property EditOnline As Boolean
        Get
            Return blnOfflineMode OrElse Not blnOfflineServer
        End Get
    End Property

    Private ReadOnly Property UseRegistry As Boolean
        Get
            Return SystemGlobals.RegSettings AndAlso Not EditOnline
        End Get
    End Property

    Private Sub frmServer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Quit (Abort) or closing without any button (None) ends the whole application; only OK
        ' and Cancel return to the caller.
        If ExitApplicationOnExitOrClose AndAlso (Me.DialogResult = DialogResult.Abort Or Me.DialogResult = DialogResult.None) Then Application.Exit()
    End Sub

    Private Sub frmServer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If EditOnline Then Me.Text &= " (online)"
        txtServerName.Text = CStr(ReadSetting("ServerName"))
        txtDatabaseName.Text = CStr(ReadSetting("DatabaseName"))
        ' A stored timeout of zero or less is shown as 30.
        Dim timeout As Integer = CInt(SystemGlobals.NullToZero(ReadSetting("ConnectionTimeout")))
        txtTimeout.Text = CStr(If(timeout > 0, timeout, 30))
        ' Setting Checked here raises the CheckedChanged handlers, which fill in the user name and
        ' password boxes.
        Dim authMode As Integer = CInt(SystemGlobals.NullToZero(ReadSetting("AuthenticationMode")))
        If authMode = eAuthenticationMode.WindowsAuth Then
            radWinAuth.Checked = True
        Else
            radSQLAuth.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' A setting as stored; Online_ is put in front of the name when the online server is edited.
    ''' </summary>
    Private Function ReadSetting(name As String) As Object
        If UseRegistry Then
            If SystemGlobals.myReg Is Nothing Then SystemGlobals.myReg = New clsRegistry
            Return SystemGlobals.myReg.GetValue(name)
        ElseIf EditOnline Then
            Return My.Settings("Online_" & name)
        Else
            Return My.Settings(name)
        End If
    End Function

    Private Sub WriteSetting(name As String, value As Object)
        If UseRegistry Then
            SystemGlobals.myReg.SetValue(name, value)
        ElseIf EditOnline Then
            My.Settings("Online_" & name) = value
        Else
            My.Settings(name) = value
        End If
    End Sub

    ''' <summary>
    ''' The stored password, decrypted. A blank one stays blank.
    ''' </summary>
    Private Function StoredPassword() As String
        Dim encrypted As String = CStr(ReadSetting("DBPassword")) & ""
        If encrypted = "" Then Return ""
        Try
            Return SystemGlobals.DBenc.DecryptW(SystemGlobals.encPassword, encrypted)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' On an empty server or database name, this shows a message, focuses that box and returns
    ''' False.
    ''' </summary>
    Private Function ValidateData() As Boolean
        If txtServerName.Text.Trim = "" Then
            MessageBox.Show("Please enter the server name.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtServerName.Focus()
            Return False
        End If
        If txtDatabaseName.Text.Trim = "" Then
            MessageBox.Show("Please enter the database name.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtDatabaseName.Focus()
            Return False
        End If
        If Not IsNumeric(txtTimeout.Text) OrElse CInt(Val(txtTimeout.Text)) <= 0 Then txtTimeout.Text = "30"
        If Not radSQLAuth.Checked And Not radWinAuth.Checked Then radSQLAuth.Checked = True
        Return True
    End Function

    ''' <summary>
    ''' Shared by Test and Save. The action is chosen from the button pressed.
    ''' </summary>
    Private Sub btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click, btnSave.Click
        If Not ValidateData() Then Exit Sub
        Dim authMode As eAuthenticationMode
        Dim csb As New SqlClient.SqlConnectionStringBuilder()
        If radSQLAuth.Checked Then
            csb.Password = txtPassword.Text
            csb.PersistSecurityInfo = True
            csb.UserID = txtUsername.Text
            csb.InitialCatalog = txtDatabaseName.Text
            csb.DataSource = txtServerName.Text
            authMode = eAuthenticationMode.SQLAuth
        Else
            csb.DataSource = txtServerName.Text
            csb.InitialCatalog = txtDatabaseName.Text
            csb.IntegratedSecurity = True
            authMode = eAuthenticationMode.WindowsAuth
        End If
        ' The timeout is appended as typed, so a bad value fails in the Try below.
        Dim connectionString As String = csb.ConnectionString & ";Connection Timeout=" & txtTimeout.Text

        Cursor.Current = Cursors.WaitCursor
        Try
            Using cnTest As New SqlClient.SqlConnection(connectionString)
                cnTest.Open()
            End Using
            Cursor.Current = Cursors.Default
            If sender Is btnTest Then
                MessageBox.Show("Connection successful!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                SaveSettings(authMode)
                ' DialogResult must be set before Close, or FormClosing sees None and ends the
                ' application.
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MessageBox.Show("Unable to connect to SQL server on: " & txtServerName.Text & vbCrLf & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Stores what the boxes hold; the password is kept encrypted, and the server is marked as
    ''' initialised.
    ''' </summary>
    Private Sub SaveSettings(authMode As eAuthenticationMode)
        Dim password As String = If(authMode = eAuthenticationMode.SQLAuth, txtPassword.Text, "")
        If password <> "" Then password = SystemGlobals.DBenc.EncryptW(SystemGlobals.encPassword, password)
        WriteSetting("ServerName", txtServerName.Text.Trim)
        WriteSetting("DatabaseName", txtDatabaseName.Text.Trim)
        WriteSetting("ConnectionTimeout", CInt(Val(txtTimeout.Text)))
        WriteSetting("AuthenticationMode", CInt(authMode))
        WriteSetting("DBUserName", If(authMode = eAuthenticationMode.SQLAuth, txtUsername.Text, ""))
        WriteSetting("DBPassword", password)
        WriteSetting("ServerInitialised", True)
        If Not UseRegistry Then My.Settings.Save()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.DialogResult = DialogResult.Abort
        Me.Close()
    End Sub

    Private Sub txt_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDatabaseName.GotFocus, txtPassword.GotFocus, txtServerName.GotFocus, txtTimeout.GotFocus, txtUsername.GotFocus
        Dim ctlText As TextBox = CType(sender, TextBox)
        ctlText.BackColor = Color.Yellow
        ctlText.SelectAll()
    End Sub

    Private Sub txt_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDatabaseName.LostFocus, txtPassword.LostFocus, txtServerName.LostFocus, txtTimeout.LostFocus, txtUsername.LostFocus
        CType(sender, TextBox).BackColor = SystemColors.Window
    End Sub

    ''' <summary>
    ''' Enter in the server or database box moves to the first empty one, or triggers Save once both
    ''' are filled.
    ''' </summary>
    Private Sub txt_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDatabaseName.KeyUp, txtServerName.KeyUp
        If e.KeyCode = Keys.Enter Then
            If txtServerName.Text.Trim = "" Then
                txtServerName.Focus()
            ElseIf txtDatabaseName.Text.Trim = "" Then
                txtDatabaseName.Focus()
            Else
                btnSave.PerformClick()
            End If
        End If
    End Sub

    Private Sub radSQLAuth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radSQLAuth.CheckedChanged
        If radSQLAuth.Checked Then
            ' Switching to SQL authentication reloads the stored user name and password,
            ' discarding anything typed.
            txtUsername.Enabled = True
            txtUsername.Text = CStr(ReadSetting("DBUserName")) & ""
            txtPassword.Enabled = True
            txtPassword.Text = StoredPassword()
        End If
    End Sub

    Private Sub radWinAuth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radWinAuth.CheckedChanged
        If radWinAuth.Checked Then
            ' Windows authentication shows the current Windows user as read-only and clears the
            ' password.
            txtUsername.Enabled = False
            txtUsername.Text = Environment.UserDomainName & "\" & Environment.UserName
            txtPassword.Enabled = False
            txtPassword.Text = ""
        End If
    End Sub
End Class

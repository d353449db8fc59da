''' <summary>
''' Lets the user edit and test the SQL Server connection settings held in myDb. Load copies the
''' stored values into the fields. The two authentication radio buttons switch between the stored
''' SQL credentials and the current Windows user. Test and Save share one handler: it validates the
''' input, builds a connection string, and opens and closes a trial connection. Only a successful
''' Save writes the settings back through UpdateConnectionSettings and closes with OK. Cancel closes
''' with Cancel, while Quit, or closing with no result, ends the whole application.
''' </summary>
Public Class frmServer
    ''' <summary>
    ''' Must be assigned before the form loads, because Load, Save and the SQL-auth handler all read
    ''' from or write to it.
    ''' </summary>
    Public myDb As clsDatabase

    Private Sub frmServer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A DialogResult of Abort (from Quit) or None (the form was closed without a chosen
        ' result) shuts down the application; OK and Cancel return control to the caller.
        If Me.DialogResult = DialogResult.Abort Or Me.DialogResult = DialogResult.None Then Application.Exit()
    End Sub

    Private Sub frmServer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        txtServerName.Text = myDb.Server()
        txtDatabaseName.Text = myDb.Database()
        ' A stored timeout of zero or less is shown as the default of 30 seconds.
        If myDb.Timeout > 0 Then
            txtTimeout.Text = myDb.Timeout
        Else
            txtTimeout.Text = 30
        End If
        ' Checking a radio button raises its CheckedChanged handler, which fills or clears the
        ' username and password boxes.
        If myDb.AuthMode = eAuthenticationMode.SQLAuth Then
            radSQLAuth.Checked = True
        Else
            radWinAuth.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when both server and database are non-blank. The first blank field gets a
    ''' message and focus, and Exit Try leaves the result False. If neither authentication option is
    ''' selected, SQL authentication is chosen.
    ''' </summary>
    Private Function ValidateData() As Boolean
        ValidateData = False
        Try
            If txtServerName.Text.Trim = "" Then
                MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0098"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtServerName.Focus()
                Exit Try
            End If

            If txtDatabaseName.Text.Trim = "" Then
                MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0098"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtDatabaseName.Focus()
                Exit Try
            End If

            If Not radSQLAuth.Checked And Not radWinAuth.Checked Then radSQLAuth.Checked = True

            ValidateData = True
        Catch ex As Exception
            ' Any unexpected error is logged and the result stays False.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmServer ValidateData", eErrorLevel.Low, "", False)
        End Try
    End Function

    ''' <summary>
    ''' Both buttons run the same connection test; sender.name decides afterwards whether to report
    ''' success or save the settings.
    ''' </summary>
    Private Sub btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click, btnSave.Click
        If Not ValidateData() Then Exit Sub
        Dim cnTest As New System.Data.SqlClient.SqlConnection()
        Dim authMode As eAuthenticationMode
        Dim csb As New System.Data.SqlClient.SqlConnectionStringBuilder()

        Try
            Hourglass(True)
            With cnTest
                ' SQL authentication puts the user ID and password into the string. Windows
                ' authentication uses IntegratedSecurity and ignores the credential boxes. The
                ' timeout is set through the "Connection Timeout" keyword.
                If radSQLAuth.Checked Then
                    csb.Password = txtPassword.Text
                    ' Keeps the password in ConnectionString after the connection opens.
                    csb.PersistSecurityInfo = True
                    csb.UserID = txtUsername.Text
                    csb("Connection Timeout") = txtTimeout.Text
                    csb.InitialCatalog = txtDatabaseName.Text
                    csb.DataSource = txtServerName.Text
                    .ConnectionString = csb.ConnectionString
                    authMode = eAuthenticationMode.SQLAuth
                Else
                    csb.DataSource = txtServerName.Text
                    csb.InitialCatalog = txtDatabaseName.Text
                    csb.IntegratedSecurity = True
                    csb("Connection Timeout") = txtTimeout.Text
                    .ConnectionString = csb.ConnectionString
                    authMode = eAuthenticationMode.WindowsAuth
                End If
                ' A failed Open throws and is handled by the catches below; a successful
                ' connection is closed straight away, since it only proves the settings work.
                .Open()
                If .State = ConnectionState.Open Then
                    .Close()
                    Select Case sender.name
                        Case "btnTest"
                            MsgBox("Connection successfull!", MsgBoxStyle.Information, AppGlobals.MyApp)

                        Case "btnSave"
                            ' Runs only after a successful Open, so only settings that connected
                            ' are saved; the server name is stored in upper case.
                            myDb.UpdateConnectionSettings(UCase(txtServerName.Text), txtDatabaseName.Text, CInt(SystemFunctions.NullToZero(txtTimeout.Text, 0)), _
                                                            authMode, txtUsername.Text, txtPassword.Text, True)
                            Me.DialogResult = DialogResult.OK
                            Me.Close()
                    End Select
                End If
            End With
        Catch ex As System.Data.SqlClient.SqlException
            ' Both catch blocks show the same message with the server name and error text.
            MsgBox("Unable to connect to SQL server on: " & txtServerName.Text & vbCrLf & ex.Message, MsgBoxStyle.Critical, AppGlobals.MyApp)
        Catch ex As Exception
            MsgBox("Unable to connect to SQL server on: " & txtServerName.Text & vbCrLf & ex.Message, MsgBoxStyle.Critical, AppGlobals.MyApp)
        End Try
        ' Runs after success or either catch, so the wait cursor is always cleared.
        Hourglass(False)
    End Sub

    Public Sub Hourglass(ByVal bShow As Boolean)
        If bShow Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The focused box turns yellow and its text is selected; LostFocus restores the normal
    ''' background.
    ''' </summary>
    Private Sub txt_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDatabaseName.GotFocus, txtPassword.GotFocus, txtServerName.GotFocus, txtTimeout.GotFocus, txtUsername.GotFocus
        Dim ctlText As TextBox = CType(sender, TextBox)
        With ctlText
            .BackColor = Color.Yellow
            .SelectAll()
        End With
    End Sub

    ''' <summary>
    ''' Pressing Enter in the server or database box moves focus to the first blank field, or
    ''' otherwise triggers Save.
    ''' </summary>
    Private Sub txt_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDatabaseName.KeyUp, txtServerName.KeyUp
        If e.KeyCode = Keys.Enter Then
            If txtServerName.Text.Trim = "" Then
                txtServerName.Focus()
                Exit Sub
            End If
            If txtDatabaseName.Text.Trim = "" Then
                txtDatabaseName.Focus()
                Exit Sub
            End If
            If Not radSQLAuth.Checked And Not radWinAuth.Checked Then radSQLAuth.Checked = True
            btnSave.PerformClick()
        End If
    End Sub

    Private Sub txt_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDatabaseName.LostFocus, txtPassword.LostFocus, txtServerName.LostFocus, txtTimeout.LostFocus, txtUsername.LostFocus
        sender.BackColor = SystemColors.Window
    End Sub

    Private Sub radSQLAuth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radSQLAuth.CheckedChanged
        If radSQLAuth.Checked Then
            txtUsername.Enabled = True
            ' Each switch to SQL authentication reloads the stored credentials, discarding
            ' anything typed.
            txtUsername.Text = myDb.Username()
            txtPassword.Enabled = True
            txtPassword.Text = myDb.Password()
        End If
    End Sub

    Private Sub radWinAuth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radWinAuth.CheckedChanged
        If radWinAuth.Checked Then
            txtUsername.Enabled = False
            ' The current Windows user name is shown for information only, with the password
            ' cleared and both boxes disabled.
            My.User.InitializeWithWindowsUser()
            txtUsername.Text = My.User.Name
            txtPassword.Enabled = False
            txtPassword.Text = ""
        End If
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        ' Abort makes FormClosing exit the application.
        Me.DialogResult = DialogResult.Abort
        Me.Close()
    End Sub
End Class

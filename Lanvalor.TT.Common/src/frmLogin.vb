'------------------------------------------------------------------------------
'Authorization form.
'
'   Set the user variables and other global variables upon successful 
'   authentication.
'
'------------------------------------------------------------------------------
#Region "Imports"
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.SystemGlobals
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common.AppGlobals
#End Region

Public Class frmLogin

#Region "Form Control Events"
    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Me.Text = MyApp & " Logon"

            '--- Turn on encryption
            enc.HighEncryption = True
            enc.Algorithm = TMGDevelopment.Security.CryptoText.AlgorithmEnum.Rijndael

            '--- Turn on the hourglass cursor
            Hourglass(True)

            '--- Assume no silent login
            Dim blnSilent As Boolean = False

            ' The silent login feature abstracts the user from the logon process.  Opening the PM
            ' application automatically logs that user into the app automatically.  Since Phoenix
            ' uses the current Windows logon, why not just maintain this info in the app and 
            ' forget the need for a secondary userid login/password?  However, if the Windows 
            ' user doesn't have a Phoenix account, come up with a Phoenix account.
            Try
                My.User.InitializeWithWindowsUser()

                '--- Get the PC's default userid and see if that exists in PM_User.  If Not
                '    then post the login screen, otherwise, automatically sign in.
                Dim strSQL As String = "SELECT TOP 1 UserID,UserName,Password " & _
                                       "FROM PM_User " & _
                                       "WHERE (WindowsUser = @WindowsUser)"
                Dim cmd As New SqlCommand(strSQL, PMdb.cnn)
                cmd.Parameters.AddWithValue("@WindowsUser", My.User.Name)
                Using rst As SqlDataReader = cmd.ExecuteReader
                If rst.HasRows = True Then
                    rst.Read()
                    Dim f As New RentaRio.FlatComboBoxItem(CStr(rst("UserName")), "", "", "", CInt(rst("UserID")))
                    cboUser.Items.Add(f)
                    cboUser.SelectedItem = f

                    txtPassword.Text = enc.DecryptW(encPassword, CStr(rst("Password")))
                    txtPassword.Enabled = False
                    cboUser.Enabled = False
                    chkRememberUser.Enabled = False
                    blnSilent = True
                End If
                rst.Close()
                End Using
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmLogin_Load WindowsUser", eErrorLevel.Low, "", False)
            End Try

            If Not blnSilent Then

                '--- User HAS to be prompted for userid and password.
                If mySettings.Item("RememberUsername") = vbNullString Then
                    mySettings.Item("RememberUsername") = True
                End If
                chkRememberUser.Checked = CBool(mySettings.Item("RememberUsername"))
                '--- Show the userid prompt
                FillUserCombo()

                blnLoggedIn = False
            Else

                '--- Automatically click the Login button for the user
                Login(btnLogin, EventArgs.Empty)
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLogin_Load", eErrorLevel.Medium, "", False)
        Finally

            '--- Turn off the hourglass cursor
            Hourglass(False)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        If PMdb.cnn.State = ConnectionState.Open Then
            PMdb.cnn.Close()
        End If

        Application.Exit()
    End Sub

    Private Sub txtPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPassword.KeyPress
        If e.KeyChar = Chr(13) Then
            Login(sender, e)
        End If
    End Sub
    Private Sub frmLogin_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        If Not cboUser.SelectedItem Is Nothing Then
            txtPassword.Focus()
        End If
    End Sub

    Private Sub Login(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        Dim rs As SqlDataReader = Nothing
        Try
            If cboUser.SelectedIndex = -1 Or cboUser.Text = vbNullString Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0007"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)

                cboUser.Focus()
                Exit Try
            End If

            Dim f As RentaRio.FlatComboBoxItem = cboUser.SelectedItem
            Dim lngUserID As Integer = f.ID
            Dim blnFound As Boolean = False
            Dim intLocaleID As Integer = 0
            Dim strSQL As String = "SELECT * FROM PM_User WHERE (UserID = @UserID)"
            Dim cmd As New SqlCommand(strSQL, PMdb.cnn)
            cmd.Parameters.AddWithValue("@UserID", lngUserID)
            rs = cmd.ExecuteReader

            If rs.HasRows = True Then
                rs.Read()
                If txtPassword.Text = enc.DecryptW(encPassword, CStr(rs("Password"))) Then

                    blnFound = True

                    mySettings.Item("RememberUsername") = chkRememberUser.Checked

                    Try
                        gUserGroupID = CInt(NullToZero(rs("ParentUserID"), 0))
                    Catch ex As Exception
                        gUserGroupID = 0
                    End Try

                    ' A parent user will take over the login completely.  A custody and control
                    ' issue.  Otherwise the child user must be entirely setup with everything including
                    ' a password to be independent.
                    Dim blnUserRow As Boolean = True
                    If gUserGroupID > 0 Then
                        rs.Close()
                        cmd = New SqlCommand(strSQL, PMdb.cnn)
                        cmd.Parameters.AddWithValue("@UserID", gUserGroupID)
                        rs = cmd.ExecuteReader
                        If Not rs.Read() Then
                            gUserGroupID = 0
                            blnUserRow = False
                        End If
                    End If

                    If blnUserRow Then
                        If rs.Item("UserLevel") = 1 Then
                            blnAdmin = True
                        Else
                            blnAdmin = False
                        End If

                        '--- User level
                        gUserLevel = CInt(NullToZero(rs("UserLevel"), 0))

                        If IsNumeric(rs("PMLocaleID")) = True Then
                            intLocaleID = CInt(rs("PMLocaleID"))
                        End If
                    End If
                End If
            End If

            rs.Close()

            If blnFound Then
                If intLocaleID > 0 Then
                    SetCurrentCulture(PMdb.DLookup("StringCode", "APP_CountryLocales", "PMLocaleID=" & intLocaleID))
                End If

                '--- Save the user record
                If SignIn(lngUserID) Then
                    mySettings.Item("LastUser") = lngUserID
                    mySettings.SaveNow()
                    gUserID = lngUserID
                    blnLoggedIn = True

                    '--- just close this form
                    Me.Close()
                End If
            Else
                MessageBox.Show(myCaptions.ReadCaption("MSG_0008"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)

                txtPassword.Focus()
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLogin btnLogin_Click", eErrorLevel.High, "", False)
        Finally
            If rs IsNot Nothing Then
                If rs.IsClosed = False Then rs.Close()
            End If
        End Try

    End Sub

    Private Function FillUserCombo() As Boolean
        Dim ReturnValue As Boolean
        Try
            If Not cboUser.Items.Count > 0 Then
                Dim strSQL As String = "SELECT * " & _
                    "FROM PM_User " & _
                    "WHERE (LeftCompany = 0) AND (Password IS NOT NULL)" & _
                    " ORDER BY UserName"
                Dim cmd As New SqlCommand(strSQL, PMdb.cnn)

                Dim lngLastUser As Integer = 0
                If mySettings.Item("LastUser") <> vbNullString Then
                    lngLastUser = mySettings.Item("LastUser")
                Else

                    '--- For debug purposes only, this sets the initial userID.
                    '    Note that later in program code, the UserID will be changed
                    '    to whatever the person entered when logging on.
                    If blnDebug Then
                        lngLastUser = 1
                        txtPassword.Text = enc.DecryptW(encPassword, "ENCRYPTED_DEVELOPER_PASSWORD")
                    End If
                End If

                Dim rs As SqlDataReader = cmd.ExecuteReader
                If rs.HasRows Then
                    Do While rs.Read
                        Dim f As New RentaRio.FlatComboBoxItem(CStr(rs("UserName")), "", "", "", CInt(rs("UserID")))
                        cboUser.Items.Add(f)

                        If rs.Item("UserID") = lngLastUser And chkRememberUser.Checked Then
                            cboUser.SelectedItem = f

                            If blnDebug Then
                                txtPassword.Text = enc.DecryptW(encPassword, CStr(rs("Password")))
                            End If
                            ReturnValue = True
                        End If

                    Loop
                End If
                rs.Close()
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLogin FillUserCombo", eErrorLevel.Medium, "", False)
        End Try

        Return ReturnValue
    End Function

    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.GotFocus, cboUser.GotFocus
        Dim txtbox As TextBox

        sender.BackColor = System.Drawing.Color.Yellow

        If TypeOf sender Is TextBox Then
            txtbox = sender
            txtbox.SelectAll()
        End If
    End Sub

    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboUser.LostFocus, txtPassword.LostFocus
        sender.BackColor = System.Drawing.SystemColors.Window
    End Sub

#End Region

End Class

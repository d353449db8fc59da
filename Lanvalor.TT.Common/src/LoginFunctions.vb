Imports System.Data.SqlClient

''' <summary>
''' Sign-in and sessions. Each sign-in is a PM_UserLog row (UserLogID, UserID, WindowsUser,
''' Workstation, AppName, AppVersion, LoggedIn, LoggedOut, Active, Terminate); SessionID holds the
''' row of this running session.
''' </summary>
Public Module LoginFunctions

    ''' <summary>
    ''' Shows the login form, which signs the user in. Returns True once a user has signed in.
    ''' </summary>
    Public Function PMLogin() As Boolean
        Try
            blnLoggedIn = False
            Dim frm As New frmLogin
            frm.ShowDialog()
            frm.Dispose()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "LoginFunctions PMLogin", eErrorLevel.High, "", False)
        End Try
        Return blnLoggedIn
    End Function

    ''' <summary>
    ''' Writes the PM_UserLog row for this session and keeps its ID in SessionID.
    ''' </summary>
    Public Function SignIn(ByVal pUserID As Integer) As Boolean
        SignIn = False
        Try
            Dim cl As New clsColumnList("PM_UserLog")
            cl.AddFieldValue("UserID", pUserID)
            cl.AddFieldValue("WindowsUser", Environment.UserName, True)
            cl.AddFieldValue("Workstation", My.Computer.Name, True)
            cl.AddFieldValue("AppName", PMdb.AppName, True)
            cl.AddFieldValue("AppVersion", PMdb.AppVersion, True)
            cl.AddFieldValue("LoggedIn", Now)
            cl.AddFieldValue("Active", True)
            cl.AddFieldValue("Terminate", False)
            SessionID = cl.ExecuteAppend(PMdb.cnn, "UserLogID")
            SignIn = SessionID > 0
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "LoginFunctions SignIn", eErrorLevel.High, "", False)
        End Try
    End Function

    ''' <summary>
    ''' Closes this session's PM_UserLog row.
    ''' </summary>
    Public Sub SignOut()
        Try
            If SessionID <= 0 Then Exit Sub
            If Not PMdb.OpenConnection(False) Then Exit Sub
            Dim cmd As New SqlCommand("UPDATE PM_UserLog SET Active = 0, LoggedOut = @LoggedOut WHERE (UserLogID = @UserLogID)", PMdb.cnn)
            cmd.Parameters.AddWithValue("@LoggedOut", Now)
            cmd.Parameters.AddWithValue("@UserLogID", SessionID)
            cmd.ExecuteNonQuery()
            SessionID = 0
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "LoginFunctions SignOut", eErrorLevel.Low, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' False once this session's row has been closed or marked Terminate (User Admin's log).
    ''' </summary>
    Public Function SessionActive() As Boolean
        Dim rdr As SqlDataReader = Nothing
        SessionActive = False
        Try
            Dim cmd As New SqlCommand("SELECT Active, Terminate FROM PM_UserLog WHERE (UserLogID = @UserLogID)", PMdb.cnn)
            cmd.Parameters.AddWithValue("@UserLogID", SessionID)
            rdr = cmd.ExecuteReader
            If rdr.Read Then
                SessionActive = CBool(NullToZero(rdr("Active"), 0)) And Not CBool(NullToZero(rdr("Terminate"), 0))
            End If
            rdr.Close()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "LoginFunctions SessionActive", eErrorLevel.Low, "", False)
        Finally
            If rdr IsNot Nothing Then
                If Not rdr.IsClosed Then rdr.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' With only the shell licence left, a session may run for 5 minutes: after that it is signed
    ''' out and True is returned.
    ''' </summary>
    Public Function SignOutAfter5Mins() As Boolean
        SignOutAfter5Mins = False
        Try
            Dim strLoggedIn As String = PMdb.DLookup("LoggedIn", "PM_UserLog", "UserLogID = " & SessionID)
            If IsDate(strLoggedIn) Then
                If DateDiff(DateInterval.Minute, CDate(strLoggedIn), Now) >= 5 Then
                    SignOut()
                    SignOutAfter5Mins = True
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "LoginFunctions SignOutAfter5Mins", eErrorLevel.Low, "", False)
        End Try
    End Function

    ''' <summary>
    ''' The number of sessions signed in now, checked against the licensed number of users.
    ''' </summary>
    Public Function GetActiveUserCount() As Integer
        GetActiveUserCount = 0
        Try
            Dim cmd As New SqlCommand("SELECT COUNT(*) FROM PM_UserLog WHERE (Active = 1) AND (Terminate = 0)", PMdb.cnn)
            GetActiveUserCount = CInt(NullToZero(cmd.ExecuteScalar, 0))
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "LoginFunctions GetActiveUserCount", eErrorLevel.Low, "", False)
        End Try
    End Function

End Module

Imports TMGDevelopment.Security

''' <summary>
''' A logged in user.  Holds methods and attributes relating to the user
''' </summary>
''' <remarks></remarks>
Public Class clsUser

    Public LoggedIn As Boolean
    Public UserID As Integer          'User's ID number
    Public UserLevel As Integer              'User's level.  1 = Administrator, 2 = Manager, 3 = User
    Public FullName As String      'User's full name
    ''' <summary>
    ''' The UserLog ID from SignIn; 0 means no open session.
    ''' </summary>
    Public SessionID As Integer

    Public UserName As String
    Public Password As String
    Public CountryLocaleID As Integer
    Public CultureCode As String

    ''' <summary>
    ''' Nothing means every HasPermission check is denied.
    ''' </summary>
    Private UserPermissions As DataTable

    ''' <summary>
    ''' Set by LoadScreenPermissions for one menu at a time.
    ''' </summary>
    Public ScreenAdd, ScreenEdit, ScreenDelete As Boolean

#Region " Dependencies "
    Private ReadOnly _config As clsConfig

#End Region

    ''' <summary>
    ''' Constructor, use globals
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        _useGlobals = True
        ' Both constructors set the shared SystemGlobals.enc, which affects every other user of
        ' it, even when the injected dependencies are used.
        SystemGlobals.enc.HighEncryption = True
        SystemGlobals.enc.Algorithm = CryptoText.AlgorithmEnum.DEC

        My.User.InitializeWithWindowsUser()

        _config = New clsConfig()
    End Sub

    ' Constructor Injection of dependencies is much abetter practice; bit more verbose, but much better testability,
    ' also no need for different constructors to share one property, which will be the case
    ' with _useGlobals.
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="applicationInfo"></param>
    ''' <param name="errorLog"></param>
    ''' <param name="config"></param>
    ''' <param name="connection"></param>
    ''' <remarks></remarks>
    Public Sub New(applicationInfo As clsApplicationInfo, errorLog As clsErrorLog, config As clsConfig, connection As SqlClient.SqlConnection)
        _useGlobals = False
        SystemGlobals.enc.HighEncryption = True
        SystemGlobals.enc.Algorithm = CryptoText.AlgorithmEnum.DEC

        My.User.InitializeWithWindowsUser()

        _connection = connection
        _applicationInfo = applicationInfo
        _errorLog = errorLog
        _config = config
    End Sub

#Region " Dependencies "

    Private ReadOnly _connection As SqlClient.SqlConnection
    Private ReadOnly _applicationInfo As clsApplicationInfo
    Private ReadOnly _errorLog As clsErrorLog

    Private ReadOnly _useGlobals As Boolean

    ''' <summary>
    ''' With the parameterless constructor the globals are read on every call, so a later change to
    ''' SystemGlobals.myDb is picked up. With the injected constructor the dependencies stay fixed.
    ''' </summary>
    Private Function GetSqlConnection() As SqlClient.SqlConnection
        Return If(_useGlobals, SystemGlobals.myDb?.cnn, _connection)
    End Function

    Private Function GetApplicationName() As String
        Return If(_useGlobals, SystemGlobals.myDb?.AppName, _applicationInfo.Name)
    End Function

    Private Function GetErrorLog() As clsErrorLog
        Return If(_useGlobals, SystemGlobals.ErrLog, _errorLog)
    End Function

#End Region

#Region " Login and Sign Out "


    ''' <summary>
    ''' Entries are keyed by the user ID as a string, and nothing in this class removes them. A
    ''' level change for a user already cached is not seen by this instance.
    ''' </summary>
    Private _userlevels As New clsCache(Of KeyValuePair(Of Integer, String))("UserLevel", Nothing)

    ''' <summary>
    ''' Attempt a user login and populate the user's information.
    ''' </summary>
    ''' <returns>blnHasLoggedIn = Boolean returned to the calling form so that it knows if it should be left over startup or closed.</returns>
    ''' <remarks></remarks>
    Public Function ShowLogin(blnGoOnlineOffline As Boolean) As Boolean
        Try
            Dim frmLogin As frmLogin

            ' Cleared before the dialog so a cancelled or failed login returns False rather than a
            ' stale value.
            LoggedIn = False

            frmLogin = New frmLogin
            frmLogin.UserLogin = Me
            frmLogin.blnGoOnlineOffline = blnGoOnlineOffline
            frmLogin.ShowDialog()

            Return LoggedIn

        Catch ex As Exception
            'ERROR TRAPPING:0001
            GetErrorLog()?.WriteToErrLog(ex, "clsUser ShowLogin", eErrorLevel.High, "", False, 0)
            'END ERROR TRAPPING:0001
        End Try
    End Function

    ''' <summary>
    ''' Show the login screen for sign off
    ''' </summary>
    ''' <returns>Boolean</returns>
    ''' <remarks>User is forced to reconfirm their credentials</remarks>
    Public Function ShowSignOff() As Boolean
        Dim frmLogin As frmLogin

        ShowSignOff = False

        Try
            frmLogin = New frmLogin
            frmLogin.UserLogin = Me
            frmLogin.SignOffMode = True
            ' Only an OK result counts as a confirmed sign-off. Cancel, closing the dialog or an
            ' exception returns False.
            If frmLogin.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ShowSignOff = True
            End If

        Catch ex As Exception
            'ERROR TRAPPING:0006
            GetErrorLog()?.WriteToErrLog(ex, "clsUser ShowSignOff", eErrorLevel.High, "", False, 0)
            'END ERROR TRAPPING:0006
        End Try

    End Function

    ''' <summary>
    ''' Check if the user can log in.
    ''' </summary>
    ''' <param name="userNameToValidate"></param>
    ''' <param name="passwordToValidate"></param>
    ''' <returns>Integer  0 = Incorrect login.  1 = Correct login.  2 = Account locked</returns>
    ''' <remarks>Trapped</remarks>
    Public Function ValidateUser(ByVal userNameToValidate As String, ByVal passwordToValidate As String) As Integer
        ' Any exception is logged and the function returns its default of 0, so a database failure
        ' looks like an incorrect login.
        Try
            Dim objCmd As SqlClient.SqlCommand
            Dim strStoredPassword As String = Nothing
            Dim intHashType As Integer? = Nothing

            objCmd = New SqlClient.SqlCommand
            objCmd.Connection = GetSqlConnection()
            objCmd.CommandType = CommandType.StoredProcedure
            objCmd.CommandText = "QRY_User_HashedPassword_ByUserName"
            objCmd.Parameters.AddWithValue("@Username", userNameToValidate)

            Using dt As DataTable = DataFunctions.OpenDataTable(objCmd)
                If dt.Rows.Count > 0 Then
                    strStoredPassword = CStr(If(IsNull(dt.Rows(0)("Password")), Nothing, dt.Rows(0)("Password")))
                    intHashType = If(IsNull(dt.Rows(0)("HashType")), CType(Nothing, Integer?), CType(dt.Rows(0)("HashType"), Integer))
                Else
                    ' An unknown user name returns 0, the same as a wrong password, and no failure
                    ' count is read or lockout applied.
                    Return 0
                End If
            End Using

            ' A blank stored hash or a missing HashType is reported as locked (2), not as a wrong
            ' password. LockUserAccount calls UP_User_PasswordToNULL, so an account it has locked
            ' lands in this branch on every later attempt, whatever password is typed.
            If String.IsNullOrWhiteSpace(strStoredPassword) Or Not intHashType.HasValue Then
                Return 2
            Else
                ' The HashType stored with the hash picks the algorithm. Passwords hashed under an
                ' earlier PasswordEncryption setting still validate after the setting changes.
                If Not (New RentaRio.Lanvalor.QC.HelpersAndExtensions.Helpers.Security.PasswordHasher()).ValidatePassword(intHashType.Value, passwordToValidate, strStoredPassword) Then
                    ' The count comes from the database, and this method does not record the
                    ' current failure itself. The account is locked once three or more failures
                    ' are already stored, and only if something else calls LogFailedLogin. If
                    ' GetFailedLogins fails it returns 0, so no lock happens.
                    If GetFailedLogins(userNameToValidate) > 2 Then
                        LockUserAccount(userNameToValidate)
                        Return 2
                    Else
                        Return 0
                    End If
                Else
                    ' Runs only after the hash matches. Its True/False result is ignored, so 1 is
                    ' returned even if the details query finds no row.
                    PopulateUserDetails(userNameToValidate, passwordToValidate)
                    Return 1
                End If
            End If
        Catch ex As Exception
            'ERROR TRAPPING:0009
            GetErrorLog()?.WriteToErrLog(ex, "clsUser ValidateUser", eErrorLevel.High, "", False, 0)
            'END ERROR TRAPPING:0009
        End Try

    End Function

    ''' <summary>
    ''' Fill fields with information from the database that relates to the current user
    ''' </summary>
    ''' <param name="usernameUsed"></param>
    ''' <param name="passwordUsed"></param>
    ''' <returns>True if found, False if not found</returns>
    ''' <remarks></remarks>
    Public Function PopulateUserDetails(ByVal usernameUsed As String, ByVal passwordUsed As String) As Boolean

        Dim objCmd As New SqlClient.SqlCommand
        objCmd.Connection = GetSqlConnection()
        objCmd.CommandType = CommandType.StoredProcedure
        objCmd.CommandText = "QRY_User_Details_ByUsername"
        objCmd.Parameters.AddWithValue("@Username", usernameUsed)

        Using dt As DataTable = DataFunctions.OpenDataTable(objCmd)
            If dt.Rows.Count = 0 Then
                Return False
            End If

            ' As all fields are non-nullable in the database, any nulls in any of the fields here
            ' are due to code relying on an outer join successfully finding the other record.
            Dim dr As DataRow = dt.Rows(0)
            Me.UserID = CInt(dr("UserID"))
            Me.FullName = dr("FullName").ToString
            ' NullToZero covers an outer join that found no level row; UserLevel is then 0, which
            ' matches neither Administrator nor Manager/User in HasPermission.
            Me.UserLevel = CInt(NullToZero(dr("UserLevel")))
            Me.UserName = usernameUsed
            Me.Password = passwordUsed
            ' A locale failure is logged at low level and does not stop population.
            ' CountryLocaleID may already be set while CultureCode and the current culture keep
            ' their earlier values.
            Try
                'Adding try and catch here should we not be able to find a locale for the user
                Me.CountryLocaleID = CInt(NullToZero(dr("CountryLocaleID")))
                Me.CultureCode = dr("StringCode").ToString
                LocalizationFunctions.SetCurrentCulture(CultureCode)
            Catch ex As Exception
                'ERROR TRAPPING:0012
                GetErrorLog()?.WriteToErrLog(ex, "clsUser ValidateUser Get Locale", eErrorLevel.Low, "", True, 0)
                'END ERROR TRAPPING:0012
            End Try

            'The resources were initiated during startup, but we now probably
            'know which user's profile we will be working with, so we need to make
            '   sure they have the language set up correctly.
            SystemGlobals.myResources = New clsResources(Me.UserID)

            Return True
        End Using

    End Function

    ''' <summary>
    ''' Garbage collection?  Server check that the user is still logged in.
    ''' </summary>
    ''' <param name="userID"></param>
    ''' <param name="userLogID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckSession(ByVal userID As Integer, ByVal userLogID As Integer) As Boolean
        Dim blnLoggedInStatus As Boolean = False
        Try
            Dim objCmd As SqlClient.SqlCommand

            objCmd = New SqlClient.SqlCommand
            objCmd.Connection = GetSqlConnection()
            objCmd.CommandType = CommandType.StoredProcedure
            objCmd.CommandText = "QRY_UserLog_CheckSession"
            objCmd.Parameters.AddWithValue("@UserID", userID)
            objCmd.Parameters.AddWithValue("@UserLogID", userLogID)

            ' A null scalar converts to False. DBNull or a connection error is caught and also
            ' gives False, so any failure reads as not logged in.
            blnLoggedInStatus = CBool(objCmd.ExecuteScalar())
        Catch ex As Exception
            'ERROR TRAPPING:0019
            GetErrorLog()?.WriteToErrLog(ex, "clsUser CheckSession", eErrorLevel.High, "", False, 0)
            blnLoggedInStatus = False
            'END ERROR TRAPPING:0019
        End Try

        Return blnLoggedInStatus
    End Function

    ''' <summary>
    ''' Handle the real Sign On process. Write entries to the SignOn table. Assign user details.
    ''' </summary>
    ''' <param name="computerName">Name of the computer the user is logging onto.</param>
    ''' <returns>Boolean: True if the SignOn proceeds, False if a user wants to abort the SignOn.</returns>
    ''' <remarks></remarks>
    Public Function SignIn(Optional computerName As String = Nothing, Optional logSignIn As Boolean = True) As Boolean

        Try
            If String.IsNullOrEmpty(computerName) Then
                computerName = My.Computer.Name
            End If

            Dim cmdSave As SqlClient.SqlCommand
            Dim dtExistingSessions As DataTable
            Dim blnContinue As Boolean

            'Check if the user is already logged into the same location
            cmdSave = New SqlClient.SqlCommand
            ' In the web app, other sessions for this user, application and workstation are ended
            ' without asking. The desktop path below asks first.
            If IsWebApp Then
                SignIn = True
                cmdSave.Connection = GetSqlConnection()
                cmdSave.CommandType = CommandType.StoredProcedure
                cmdSave.CommandText = "QRY_User_TerminateOtherSessions"
                With cmdSave
                    .Parameters.AddWithValue("@UserID", UserID)
                    .Parameters.AddWithValue("@AppName", GetApplicationName())
                    .Parameters.AddWithValue("@Workstation", computerName)
                End With
                cmdSave.ExecuteNonQuery()
            Else
                cmdSave.Connection = GetSqlConnection()
                cmdSave.CommandType = CommandType.StoredProcedure
                cmdSave.CommandText = "QRY_User_ActiveSessions"
                With cmdSave
                    .Parameters.AddWithValue("@UserID", UserID)
                    .Parameters.AddWithValue("@AppName", GetApplicationName())
                    .Parameters.AddWithValue("@Workstation", computerName)
                End With
                dtExistingSessions = DataFunctions.OpenDataTable(cmdSave)

                If dtExistingSessions.Rows.Count > 0 Then
                    ' Stays False if the user answers No. The sign-on steps and the permission
                    ' load below are then skipped, so HasPermission keeps denying everything.
                    SignIn = False
                    blnContinue = IsWebApp
                    If Not IsWebApp Then
                        Dim rwSession As DataRow
                        Dim strSessionList As String = ""

                        For Each rwSession In dtExistingSessions.Rows
                            If strSessionList <> "" Then
                                strSessionList = strSessionList & vbCrLf
                            End If
                            strSessionList += rwSession("Workstation") & " (" & rwSession("LoggedIn") & ")"
                        Next

                        'Ask the user if they want to terminate the other instance of Lanvalor
                        If MessageBox.Show(myResources.LookupResource("MSG_UserAlreadyLoggedIn") & vbCrLf & strSessionList & vbCrLf & vbCrLf & myResources.LookupResource("MSG_UserTerminateSessions"),
                           ApplicationName,
                           MessageBoxButtons.YesNo,
                           MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                            blnContinue = True
                        End If
                    End If

                    If blnContinue Then
                        SignIn = True
                        cmdSave = New SqlClient.SqlCommand
                        cmdSave.Connection = GetSqlConnection()
                        cmdSave.CommandType = CommandType.StoredProcedure
                        cmdSave.CommandText = "QRY_User_TerminateOtherSessions"
                        With cmdSave
                            .Parameters.AddWithValue("@UserID", UserID)
                            .Parameters.AddWithValue("@AppName", GetApplicationName())
                            .Parameters.AddWithValue("@Workstation", computerName)
                        End With
                        cmdSave.ExecuteNonQuery()
                    End If
                Else
                    SignIn = True
                End If
                dtExistingSessions.Dispose()
            End If

            If SignIn Then


                'Sign on
                cmdSave = New SqlClient.SqlCommand
                cmdSave.Connection = GetSqlConnection()
                cmdSave.CommandType = CommandType.StoredProcedure
                ' Runs in both the web and desktop paths before APP_UserLog_SignIn, whenever
                ' SignIn is True.
                cmdSave.CommandText = "QRY_User_TerminateMySessions"
                With cmdSave
                    .Parameters.AddWithValue("@UserID", UserID)
                    .Parameters.AddWithValue("@AppName", GetApplicationName())
                    .Parameters.AddWithValue("@Workstation", computerName)
                    .Parameters.AddWithValue("@WindowsUser", My.User.Name)
                End With
                cmdSave.ExecuteNonQuery()

                ' In debug builds no UserLog row is written and SessionID keeps its previous
                ' value. For a fresh instance that is 0, so SessionActive returns blnDebug and
                ' SignOut skips the database call.
                If Not blnDebug Then
                    ' Write to the UserLog table
                    Dim crntAss As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
                    Dim fv As FileVersionInfo
                    ' This application name reads the version from the executable file on disk
                    ' instead of from the executing assembly.
                    If GetApplicationName() = "Lanvalor QC Mobile" Then
                        'Get the version of the auto-updated executable
                        fv = FileVersionInfo.GetVersionInfo(If(Reflection.Assembly.GetEntryAssembly(), Reflection.Assembly.GetExecutingAssembly()).Location)
                    Else
                        fv = FileVersionInfo.GetVersionInfo(crntAss.Location)
                    End If


                    cmdSave = New SqlClient.SqlCommand
                    With cmdSave
                        .Connection = GetSqlConnection()
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "APP_UserLog_SignIn"
                        .Parameters.AddWithValue("@UserID", UserID)
                        .Parameters.AddWithValue("@Workstation", computerName)
                        .Parameters.AddWithValue("@WindowsUser", My.User.Name)
                        .Parameters.AddWithValue("@AppName", GetApplicationName())
                        .Parameters.AddWithValue("@AppVersion", fv.FileVersion)

                        ' This UserLog ID is what SessionActive and SignOut later pass as
                        ' @UserLogID.
                        Me.SessionID = CInt(.ExecuteScalar)
                    End With
                End If

                ' Populate the Permissions datatable
                cmdSave = New SqlClient.SqlCommand
                cmdSave.Connection = GetSqlConnection()
                cmdSave.CommandType = CommandType.StoredProcedure
                cmdSave.CommandText = "QRY_UserPermissions_Allow"
                cmdSave.Parameters.AddWithValue("@UserID", UserID)
                ' Permissions are loaded only at sign-in. Changes made in the database afterwards
                ' are not seen until the next SignIn.
                UserPermissions = DataFunctions.OpenDataTable(cmdSave)
            End If

        Catch ex As Exception
            ' An exception is logged and whatever value SignIn already holds is returned. If the
            ' failure comes after SignIn was set True, the result is True even though later steps
            ' did not run.
            GetErrorLog()?.WriteToErrLog(ex, "clsUser SignIn", eErrorLevel.High, "", False, 0)
        End Try

    End Function

    Public Function SessionActive() As Boolean
        Try
            ' With no session ID the result is blnDebug, so a debug build reports an active
            ' session without asking the database. An exception after this line returns the value
            ' already assigned.
            SessionActive = blnDebug

            If Me.SessionID > 0 Then
                Dim objCmd As New SqlClient.SqlCommand()
                objCmd.Connection = GetSqlConnection()
                objCmd.CommandType = CommandType.StoredProcedure
                objCmd.CommandText = "QRY_UserLog_Active"
                objCmd.Parameters.AddWithValue("@UserLogID", Me.SessionID)
                SessionActive = CBool(objCmd.ExecuteScalar())
            End If

        Catch ex As Exception
            GetErrorLog()?.WriteToErrLog(ex, "LoginFunctions.SessionActive", eErrorLevel.Medium, "", False, 0)
        End Try
    End Function

    ''' <summary>
    ''' Sign off
    ''' </summary>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function SignOut() As Boolean

        Try
            SignOut = False

            ' SessionID 0 means there is no UserLog row to close. Only the in-memory state is
            ' reset, and True is still returned.
            If Me.SessionID > 0 Then
                Dim objCmd As New SqlClient.SqlCommand()
                objCmd.Connection = GetSqlConnection()
                objCmd.CommandType = CommandType.StoredProcedure
                objCmd.CommandText = "UP_UserLog_SignOut"
                objCmd.Parameters.AddWithValue("@UserLogID", Me.SessionID)
                objCmd.ExecuteNonQuery()

                ' Reset the sessionid
                Me.SessionID = 0
            End If

            ' If we got here, everything worked OK
            SignOut = True

            ' Clearing the table makes HasPermission deny every check until the next SignIn.
            UserPermissions = Nothing

            ' User settings are saved only outside the web app.
            If Not SystemGlobals.IsWebApp Then
                My.Settings.Save()
            End If

        Catch ex As Exception
            'ERROR TRAPPING:0026
            GetErrorLog()?.WriteToErrLog(ex, "clsUser SignOut", eErrorLevel.Medium, "", False, 0)
            'END ERROR TRAPPING:0026
        End Try

    End Function

    ''' <summary>
    ''' Sign off
    ''' </summary>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function SignOut(pSessionID As Integer) As Boolean

        Try
            SignOut = False

            If pSessionID > 0 Then
                Dim objCmd As New SqlClient.SqlCommand()
                objCmd.Connection = GetSqlConnection()
                objCmd.CommandType = CommandType.StoredProcedure
                objCmd.CommandText = "UP_UserLog_SignOut"
                objCmd.Parameters.AddWithValue("@UserLogID", pSessionID)
                objCmd.ExecuteNonQuery()

                ' Reset the sessionid
                Me.SessionID = 0
            End If

            ' If we got here, everything worked OK
            SignOut = True

            ' Unlike the parameterless overload, this one does not save My.Settings.
            UserPermissions = Nothing

        Catch ex As Exception
            'ERROR TRAPPING:0026
            GetErrorLog()?.WriteToErrLog(ex, "clsUser SignOut SessionID=" & pSessionID, eErrorLevel.Medium, "", False, 0)
            'END ERROR TRAPPING:0026
        End Try

    End Function

#End Region

#Region " Permissions "

    ''' <summary>
    ''' True if an access permission exists for a specified title.
    ''' </summary>
    ''' <param name="pPermissionType">The type of permission being tested</param>
    ''' <param name="pPermissionTitle">The unique title for this permission</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function HasPermission(ByVal pPermissionType As Integer, ByVal pPermissionTitle As String) As Boolean

        Dim bHasPermission As Boolean = False

        Try
            ' No Permissions loaded  - Deny
            If UserPermissions Is Nothing Then
                Return bHasPermission
            End If

            If UserLevel = clsUserAdmin.eUserLevel.Administrator Then    ' Admin override = Allow
                bHasPermission = True
            Else
                Select Case UserLevel
                    ' Managers and Users get system option access, menu add and menu edit without
                    ' a table row. Any other level, including 0 from a missing join, goes to the
                    ' table lookup.
                    Case clsUserAdmin.eUserLevel.Manager, clsUserAdmin.eUserLevel.User
                        Select Case pPermissionType
                            Case clsUserAdmin.ePermissionType.SYSTEM_OPTION_ACCESS, clsUserAdmin.ePermissionType.MENU_ADD, clsUserAdmin.ePermissionType.MENU_EDIT
                                bHasPermission = True
                                Return bHasPermission
                        End Select
                End Select

                ' Retrieve the appropriate permission.  Even System Options will be denied if the
                ' record is missing (as an administrator created new options or deleted existing
                ' ones). Menu, Action and Report access will be denied by default if not specified.
                Dim dr = UserPermissions.Select("PermissionType = " & pPermissionType & " AND PermissionTitle = '" & Replace(pPermissionTitle, "'", "''") & "'")
                If dr.Length > 0 Then
                    bHasPermission = CBool(dr(0)("PermissionAllow"))
                End If
            End If
        Catch ex As Exception
            'ERROR TRAPPING:0035
            GetErrorLog()?.WriteToErrLog(ex, "clsUser HasPermission", eErrorLevel.Medium, "", False, 0)
            'END ERROR TRAPPING:0035
        End Try

        Return bHasPermission
    End Function

    ''' <summary>
    ''' Loads permissions system wide permissions quickly without reloading the query
    ''' </summary>
    ''' <param name="pMenuID"></param>
    ''' <remarks></remarks>
    Public Sub LoadScreenPermissions(ByVal pMenuID As Integer)
        Try
            ' The menu ID is matched as a string title. For Managers and Users, ScreenAdd and
            ' ScreenEdit are always True, while ScreenDelete depends on the table.
            ScreenAdd = HasPermission(clsUserAdmin.ePermissionType.MENU_ADD, CStr(pMenuID))
            ScreenEdit = HasPermission(clsUserAdmin.ePermissionType.MENU_EDIT, CStr(pMenuID))
            ScreenDelete = HasPermission(clsUserAdmin.ePermissionType.MENU_DELETE, CStr(pMenuID))
        Catch ex As Exception
            'ERROR TRAPPING:
            GetErrorLog()?.WriteToErrLog(ex, "clsUser LoadScreenPermissions", eErrorLevel.Medium, "", False, 0)
            'END ERROR TRAPPING:
        End Try
    End Sub

#End Region

#Region " User Levels "

    Private Function GetUserLevelPair(userID As Integer) As KeyValuePair(Of Integer, String)
        Try
            Dim item As KeyValuePair(Of Integer, String) = Nothing
            If _userlevels.TryValue(userID.ToString(), item) Then
                Return item
            Else
                Dim sql As New SqlClient.SqlCommand With
                    {
                        .Connection = GetSqlConnection(),
                        .CommandType = CommandType.StoredProcedure,
                        .CommandText = "QRY_User_GetUserLevel"
                }
                sql.Parameters.AddWithValue("@UserID", userID)

                ' First throws when the user has no row. The catch returns (0, "") without caching
                ' it, so the lookup is retried on the next call.
                Dim row = DataFunctions.OpenDataTable(sql).AsEnumerable().First()

                item = New KeyValuePair(Of Integer, String)(CInt(NullToZero(row("UserLevelId"))), ConvString(row("UserLevelDescription")))

                _userlevels(userID.ToString()) = item
                Return item

            End If


        Catch ex As Exception
            'ERROR TRAPPING:Not used
            GetErrorLog()?.WriteToErrLog(ex, "clsUser GetUserLevel", eErrorLevel.Medium, "", False, 0)
            'END ERROR TRAPPING:Not used
            Return New KeyValuePair(Of Integer, String)(0, "")
        End Try

    End Function


    Public Function GetUserLevel(userID As Integer) As Integer

        Return GetUserLevelPair(userID).Key

    End Function

    Public Function GetUserLevelName(userID As Integer) As String

        Return GetUserLevelPair(userID).Value

    End Function


    Public Function GetUserLevel(pUserID As Integer, Optional ByRef userLevelDescription As String = "") As Integer
        Dim level As KeyValuePair(Of Integer, String) = GetUserLevelPair(pUserID)
        userLevelDescription = level.Value
        Return level.Key
    End Function

    ''' <summary>
    ''' Can user check out active assessments
    ''' </summary>
    ''' <param name="userID"></param>
    ''' <returns></returns>
    ''' <remarks>FRA-977</remarks>
    Public Function CanCheckOutActiveAssessments(userID As Integer) As Boolean
        Try
            Dim objCmd = New SqlClient.SqlCommand With
                    {
                        .Connection = GetSqlConnection(),
                        .CommandType = CommandType.StoredProcedure,
                        .CommandText = "QRY_User_CanCheckOutActiveAssessments"
                 }
            objCmd.Parameters.AddWithValue("@UserID", userID)

            Return CBool(objCmd.ExecuteScalar())


        Catch ex As Exception
            'ERROR TRAPPING:0040
            GetErrorLog()?.WriteToErrLog(ex, "clsUser CanCheckOutActiveAssessments", eErrorLevel.Medium, "", False, 0)
            Return False
            'END ERROR TRAPPING:0040
        End Try
    End Function

    ''' <summary>
    ''' Returns the sequence numeric of the user level
    ''' </summary>
    ''' <param name="pUserID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUserLevelOrder(pUserID As Integer) As Integer
        Try
            Dim objCmd As New SqlClient.SqlCommand()
            objCmd.Connection = GetSqlConnection()
            objCmd.CommandType = CommandType.StoredProcedure
            objCmd.CommandText = "QRY_User_GetUserLevelOrder"
            objCmd.Parameters.AddWithValue("@UserID", pUserID)

            Return CInt(NullToZero(objCmd.ExecuteScalar))
        Catch ex As Exception
            'ERROR TRAPPING:0040
            GetErrorLog()?.WriteToErrLog(ex, "clsUser GetUserLevel", eErrorLevel.Medium, "", False, 0)
            ' Nothing converts to 0 for an Integer return, so a failed lookup reads as order 0.
            Return Nothing
            'END ERROR TRAPPING:0040
        End Try
    End Function


#End Region

#Region " User Profile "

    ''' Added as part of FRA-1352
    ''' <summary>
    ''' Get the full name of a specified user
    ''' </summary>
    ''' <param name="pUserID">ID of the user whose full name is wanted.</param>
    ''' <returns>The user's full name</returns>
    ''' <remarks></remarks>
    Public Function GetUserFullName(ByVal pUserID As Integer) As String
        GetUserFullName = Nothing

        Try
            Dim objCmd As New SqlClient.SqlCommand
            objCmd.Connection = GetSqlConnection()
            objCmd.CommandType = CommandType.StoredProcedure
            objCmd.CommandText = "QRY_User_GetFullName"
            objCmd.Parameters.AddWithValue("@UserID", pUserID)

            GetUserFullName = ConvString(objCmd.ExecuteScalar)
        Catch ex As Exception
            'ERROR TRAPPING:0043
            GetErrorLog()?.WriteToErrLog(ex, "clsUser GetUserFullName", eErrorLevel.Medium, "", False, 0)
            'END ERROR TRAPPING:0043
        End Try
    End Function

#End Region

#Region " EULA "

    ''' <summary>
    ''' Get the status of whether or not the user has accepted the EULA, and if they have, the date they accepted the EULA on
    ''' </summary>
    ''' <param name="pUserID">User ID of the user to get the EULA status for</param>
    ''' <returns>EULAStatus class</returns>
    ''' <remarks>Added as part of FRA-1679</remarks>
    Public Function GetEulaAcceptStatus(ByVal pUserID As Integer) As EULAStatus
        'part of FRA-1679
        GetEulaAcceptStatus = New EULAStatus
        Try
            Dim objCmd As New SqlClient.SqlCommand
            objCmd.Connection = GetSqlConnection()
            objCmd.CommandType = CommandType.StoredProcedure
            objCmd.CommandText = "QRY_User_EULA"
            objCmd.Parameters.AddWithValue("@UserID", pUserID)

            Dim thisReader As SqlClient.SqlDataReader = objCmd.ExecuteReader()
            If thisReader.HasRows Then
                thisReader.Read()
                ' A row with a null date leaves Accepted False and DateAccepted unset, the same as
                ' having no row.
                If thisReader.Item("EULADateAccepted") IsNot DBNull.Value Then
                    GetEulaAcceptStatus.DateAccepted = CType(thisReader.Item("EULADateAccepted"), Date?)
                    GetEulaAcceptStatus.Accepted = True
                End If
            End If
            thisReader.Close()
        Catch ex As Exception
            'ERROR TRAPPING:
            GetErrorLog()?.WriteToErrLog(ex, "clsUser GetEulaAcceptStatus", eErrorLevel.High, "", False, 0)
            ' Unlike most methods here, this one logs and then rethrows, so callers must handle
            ' database errors.
            Throw
            'END ERROR TRAPPING:
        End Try
    End Function

    ''' <summary>
    ''' Update the users acceptance status for the current EULA for Lanvalor
    ''' </summary>
    ''' <param name="pUserID">User ID of the user to get the EULA status for</param>
    ''' <remarks>Added as part of FRA-1679</remarks>
    Public Sub UpdateEulaAcceptStatus(ByVal pUserID As Integer, ByVal accepted As Boolean, ByVal acceptedDate As Date)
        'part of FRA-1679
        Try
            Dim objCmd As New SqlClient.SqlCommand
            objCmd.Connection = GetSqlConnection()
            objCmd.CommandType = CommandType.StoredProcedure
            objCmd.CommandText = "UP_User_EULAAccepted"
            objCmd.Parameters.AddWithValue("@UserID", pUserID)
            objCmd.Parameters.AddWithValue("@Accepted", accepted)
            objCmd.Parameters.AddWithValue("@DateAccepted", acceptedDate)
            objCmd.ExecuteNonQuery()
        Catch ex As Exception
            'ERROR TRAPPING:
            GetErrorLog()?.WriteToErrLog(ex, "clsUser UpdateEulaAcceptStatus", eErrorLevel.High, "", False, 0)
            ' Rethrown after logging, so a failed update is never silent.
            Throw
            'END ERROR TRAPPING:
        End Try
    End Sub

#End Region


#Region " Account Security "

    ''' <summary>
    ''' Check whether a user has left the company.
    ''' </summary>
    ''' <param name="pUserName"></param>
    ''' <returns>integer.  0 = No.  1 = Immediately.  2 = After guarantee period</returns>
    ''' <remarks>Added for customer implementation</remarks>
    Public Function GetUserLeftCompany(ByVal pUserName As String) As Integer

        Try
            Dim objCmd As New SqlClient.SqlCommand
            objCmd.Connection = GetSqlConnection()
            objCmd.CommandType = CommandType.StoredProcedure
            objCmd.CommandText = "QRY_User_GetLeftCompany"
            objCmd.Parameters.AddWithValue("@UserName", pUserName)

            ' A null scalar converts to 0, which means the user has not left. Errors also return
            ' 0.
            GetUserLeftCompany = CInt(objCmd.ExecuteScalar)
        Catch ex As Exception
            'ERROR TRAPPING:0045
            GetErrorLog()?.WriteToErrLog(ex, "clsUser GetUserLeftCompany", eErrorLevel.Medium, "", True, 0)
            GetUserLeftCompany = 0
            'END ERROR TRAPPING:0045
        End Try

    End Function

    ''' <summary>
    ''' Send an email to the administrator with a unlock request or unlock a user.
    ''' </summary>
    ''' <param name="strUserID">UserID to unlock.</param>
    ''' <param name="rrtRequestType">Unlock request or unlock</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function SendUnlockRequest(ByVal strUserID As String, ByVal rrtRequestType As clsUser.ResetRequestType) As Boolean

        Dim objCmd As SqlClient.SqlCommand
        Dim dtAdmin As DataTable
        Dim szMessage As New Text.StringBuilder

        Try
            objCmd = New SqlClient.SqlCommand()
            objCmd.Connection = GetSqlConnection()
            objCmd.CommandType = CommandType.StoredProcedure
            objCmd.CommandText = "QRY_User_ListOfAdmins"
            dtAdmin = DataFunctions.OpenDataTable(objCmd)

            Dim objAlert As New clsActiveAlert()
            ' Only Unlock and ReIssue send an alert. Any other value, or an exception, returns the
            ' default False.
            Select Case rrtRequestType
                Case clsUser.ResetRequestType.Unlock
                    objAlert.FormatSendTo(dtAdmin)
                    objAlert.Subject = "User unlock request for " & strUserID
                    szMessage.AppendLine("The following user requests that their Lanvalor QC account be unlocked: ")
                    szMessage.AppendLine(strUserID)
                    objAlert.Message = szMessage.ToString
                    SendUnlockRequest = objAlert.CreateAlert()

                Case clsUser.ResetRequestType.ReIssue
                    objAlert.FormatSendTo(dtAdmin)
                    objAlert.Subject = "Password reissue request for " & strUserID
                    szMessage.AppendLine("The following user requests that their Lanvalor QC password be reissued: ")
                    szMessage.AppendLine(strUserID)
                    objAlert.Message = szMessage.ToString
                    SendUnlockRequest = objAlert.CreateAlert()

            End Select
        Catch ex As Exception
            'ERROR TRAPPING:0046
            GetErrorLog()?.WriteToErrLog(ex, "clsUser SendUnlockRequest", eErrorLevel.Medium, "", False, 0)
            'END ERROR TRAPPING:0046
        End Try

    End Function

    ''' <summary>
    ''' Used to determine if the user's password has expired or they should be allowed a grace login
    ''' </summary>
    ''' <param name="strUserName">aka UserID</param>
    ''' <returns>Integer.  0 = No, still valid.  1 = Expired AND in grace period.  2 = Past grace limit.</returns>
    ''' <remarks></remarks>
    Public Function CheckPasswordExpiryDate(ByVal strUserName As String) As Integer
        Try
            Dim objCmd As New SqlClient.SqlCommand
            objCmd.Connection = GetSqlConnection()
            objCmd.CommandType = CommandType.StoredProcedure
            objCmd.CommandText = "QRY_User_GetPasswordExpiry"
            objCmd.Parameters.AddWithValue("@UserName", strUserName)

            ' Example with a 7-day grace period: 3 days past the limit returns 1, and 8 days past
            ' returns 2. Exactly at the limit, or exactly at the limit plus grace, returns 0.
            Dim datLimit As Date = CDate(objCmd.ExecuteScalar())
            If Date.Now > datLimit And Date.Now < datLimit.AddDays(CDbl(_config.GetSetting(clsConfig.eOptionID.GracePeriodDays))) Then
                Return 1
            ElseIf Date.Now > datLimit.AddDays(CDbl(_config.GetSetting(clsConfig.eOptionID.GracePeriodDays))) Then
                Return 2
            End If
        Catch ex As Exception
            'ERROR TRAPPING:0049
            GetErrorLog()?.WriteToErrLog(ex, "clsUser CheckPasswordExpiryDate", eErrorLevel.Medium, "", True, 0)
            'END ERROR TRAPPING:0049
        End Try

        'If we got here, everything is fine
        Return 0
    End Function

    ''' <summary>
    ''' Update a user's password.
    ''' </summary>
    ''' <param name="strUserName">aka User ID</param>
    ''' <param name="strPassword">New password</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function UpdatePassword(ByVal strUserName As String, ByVal strPassword As String) As Boolean

        Try
            ' Both settings default to 0 when not configured, and those values go straight into
            ' HashPassword.
            Dim encryptionStrategy = _config.GetIntegerSetting(clsConfig.eOptionID.PasswordEncryption, 0)
            Dim workFactor = _config.GetIntegerSetting(clsConfig.eOptionID.PasswordHashingWorkFactor, 0)

            Dim passwordHash = (New RentaRio.Lanvalor.QC.HelpersAndExtensions.Helpers.Security.PasswordHasher()).HashPassword(encryptionStrategy, strPassword, workFactor)

            Dim objCmd As New SqlClient.SqlCommand
            objCmd.Connection = GetSqlConnection()
            objCmd.CommandType = CommandType.StoredProcedure
            objCmd.CommandText = "UP_User_Password"
            objCmd.Parameters.AddWithValue("@UserName", strUserName)
            objCmd.Parameters.AddWithValue("@Password", passwordHash)
            ' The strategy is stored next to the hash because ValidateUser needs it later.
            ' Existing users keep their old HashType until their password is next updated here.
            objCmd.Parameters.AddWithValue("@HashType", encryptionStrategy)
            objCmd.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            'ERROR TRAPPING:0048
            GetErrorLog()?.WriteToErrLog(ex, "clsUser UpdatePassword", eErrorLevel.Medium, "", False, 0)

            Return False
            'END ERROR TRAPPING:0048
        End Try

    End Function

    ''' <summary>
    ''' Write details of failed login attempt to the database.
    ''' </summary>
    ''' <param name="strUserName"></param>
    ''' <param name="strPassword"></param>
    ''' <param name="strIPAddress">IP address of the host</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function LogFailedLogin(ByVal strUserName As String, ByVal strPassword As String, Optional ByVal strIPAddress As String = "") As Boolean
        Dim objCmd As SqlClient.SqlCommand

        Dim szWorkstationID As String = ""

        Try
            ' The workstation is recorded only for these two application names. Other applications
            ' send an empty string and rely on the IP address.
            If GetApplicationName() = "Lanvalor QC Office" Or GetApplicationName() = "Lanvalor QC Mobile" Then
                szWorkstationID = Environment.MachineName
            End If
            objCmd = New SqlClient.SqlCommand
            objCmd.Connection = GetSqlConnection()
            objCmd.CommandType = CommandType.StoredProcedure
            objCmd.CommandText = "SAVE_UserFailedLogin"
            objCmd.Parameters.AddWithValue("@UserName", strUserName)
            ' The password argument is never stored; the column always gets DBNull.
            objCmd.Parameters.AddWithValue("@Password", DBNull.Value)
            objCmd.Parameters.AddWithValue("@AppName", GetApplicationName())
            objCmd.Parameters.AddWithValue("@IPAddress", strIPAddress)
            objCmd.Parameters.AddWithValue("@WorkstationID", szWorkstationID)
            objCmd.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            'ERROR TRAPPING:0052
            GetErrorLog()?.WriteToErrLog(ex, "clsUser LogFailedLogin", eErrorLevel.Medium, "", True, 0)

            Return False
            'END ERROR TRAPPING:0052
        End Try

    End Function

    ''' <summary>
    ''' Return the count of failed logins for the specified user.
    ''' </summary>
    ''' <param name="strUserName">aka User ID</param>
    ''' <returns>integer</returns>
    ''' <remarks></remarks>
    Public Function GetFailedLogins(ByVal strUserName As String) As Integer

        Try
            Dim intUserID As Integer = clsUserAdmin.GetUserID(strUserName)

            Dim objCmd As New SqlClient.SqlCommand
            objCmd.Connection = GetSqlConnection()
            objCmd.CommandType = CommandType.StoredProcedure
            objCmd.CommandText = "QRY_User_GetFailedLoginCount"
            objCmd.Parameters.AddWithValue("@UserID", intUserID)

            Return CType(objCmd.ExecuteScalar(), Integer)
        Catch ex As Exception
            'ERROR TRAPPING:0052
            GetErrorLog()?.WriteToErrLog(ex, "clsUser GetFailedLogins", eErrorLevel.Medium, "", True, 0)

            ' 0 on failure means ValidateUser will not lock the account.
            Return 0
            'END ERROR TRAPPING:0052
        End Try

    End Function

    ''' <summary>
    ''' lock teh specified user account by making thir password null.
    ''' </summary>
    ''' <param name="strUserName">aka User ID</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function LockUserAccount(ByVal strUserName As String) As Boolean

        Try
            ' lock teh user account
            Dim intUserID As Integer = clsUserAdmin.GetUserID(strUserName)
            ' Any failure to resolve the user name or run the update is logged and swallowed here.
            LockUserAccount(intUserID)
        Catch ex As Exception
            'ERROR TRAPPING:0048
            GetErrorLog()?.WriteToErrLog(ex, "clsUser LockUserAccount", eErrorLevel.Medium, "", False, 0)
            'END ERROR TRAPPING:0048
        End Try

    End Function

    ''' <summary>
    ''' lock teh specified user account by making thir password null.
    ''' </summary>
    ''' <param name="lockUserID">UserID to be locked</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function LockUserAccount(ByVal lockUserID As Integer) As Boolean

        Try
            ' lock teh user account
            Dim objCmd As New SqlClient.SqlCommand()

            objCmd.Connection = GetSqlConnection()
            objCmd.CommandType = CommandType.StoredProcedure
            objCmd.CommandText = "UP_User_PasswordToNULL"
            objCmd.Parameters.AddWithValue("@UserID", lockUserID)
            objCmd.ExecuteNonQuery()

        Catch ex As Exception
            'ERROR TRAPPING:0048
            GetErrorLog()?.WriteToErrLog(ex, "clsUser LockUserAccount", eErrorLevel.Medium, "", False, 0)
            'END ERROR TRAPPING:0048
        End Try

    End Function

#End Region

    Public Enum ResetRequestType As Integer
        ReIssue = 0
        Unlock = 1
    End Enum

End Class

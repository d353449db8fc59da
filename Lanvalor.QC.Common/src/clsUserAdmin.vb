''' <summary>
''' Wraps the stored procedures behind user administration: listing, loading and saving users, their
''' permissions, favourite reports and tokens, along with username and password checks. Every
''' command runs on the shared connection SystemGlobals.myDb.cnn. Many commands pass _userID, the
''' acting user fixed at construction. Read methods mask stored passwords with UNCHANGED_PASSWORD,
''' and the save path treats that same mask as "keep the old password", so a table read here can be
''' edited and handed back to SaveUsers without rehashing. Most public methods log exceptions and
''' return Nothing, False or 0 instead of throwing, so callers must check what comes back.
''' </summary>
Public Class clsUserAdmin

  ''' <summary>
  ''' User levels (UserLevel), as the comment on clsUser.UserLevel lists them.
  ''' </summary>
  Public Enum eUserLevel
    ''' <summary>
    ''' GetUsers and ValidateUserName compare against the literal 1 rather than this member, so
    ''' renumbering Administrator would not carry through to them.
    ''' </summary>
    Administrator = 1
    Manager = 2
    User = 3
  End Enum

  ''' <summary>
  ''' Permission types of the rows in the user's permission table (PermissionType). clsForms asks 0 for a toolbar
  ''' button and 1 for a menu item, which HasPermission denies without a row; a screen's add, edit and delete rights
  ''' (titled by MenuID, as for the menu item) lie apart from those.
  ''' </summary>
  Public Enum ePermissionType
    ''' <summary>
    ''' MENU_ACCESS takes its value from the shared enumerator, so it stays aligned with that type;
    ''' the other members are fixed literals.
    ''' </summary>
    MENU_ACCESS = RentaRio.Lanvalor.QC.HelpersAndExtensions.Enumerators.UserPermissionType.MenuPermissions
    MENU_ADD = 11
    MENU_EDIT = 12
    MENU_DELETE = 13
    SYSTEM_OPTION_ACCESS = 4
  End Enum

  ''' <summary>
  ''' Written over every non-null password that GetUsers and GetCurrentUser return. ValidatePassword
  ''' accepts it as is, and SaveUsersBase skips hashing when it comes back, so the stored hash
  ''' survives a round trip through the grid.
  ''' </summary>
  Private Const UNCHANGED_PASSWORD As String = "**********"

  Private _userID As Integer
  ''' <summary>
  ''' Supplies the option settings read by ValidateUserName, ValidatePassword and SaveUsersBase.
  ''' </summary>
  Private MyConfig As New clsConfig

  ''' <summary>
  ''' Holds a (level id, description) pair per user, keyed by the user ID as text; GetUserLevel
  ''' fills it and RemoveUserLevelCache clears single entries.
  ''' </summary>
  Private _userlevels As New clsCache(Of KeyValuePair(Of Integer, String))("UserLevel")

#Region "User Functions"

  Public Sub New(pUserID As Integer)
    _userID = pUserID
  End Sub

  Public Sub New()
    ' Binds the instance to whoever is logged in through SystemGlobals.myUser, so that user must
    ' be set before this constructor runs.
    _userID = SystemGlobals.myUser.UserID
  End Sub

  ''' <summary>
  ''' Loads the admin user list, then rewrites each row for display. It masks passwords, turns the
  ''' numeric *Access columns into caption text, and drops the row with UserID 1 unless debug mode
  ''' is on. An empty pCompanyName is sent as NULL through ZeroLenToNull. Returns Nothing if the
  ''' load fails.
  ''' </summary>
  Public Function GetUsers(Optional pCompanyName As String = "", Optional searchUserID As Integer? = Nothing) As DataTable
    Dim dt As DataTable = Nothing
    Try
      Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand()
      cmd.Connection = SystemGlobals.myDb.cnn
      cmd.CommandType = CommandType.StoredProcedure
      cmd.CommandText = "QRY_User_AdminList"
      cmd.Parameters.AddWithValue("@UserID", _userID)
      cmd.Parameters.AddWithValue("@Company", SystemGlobals.ZeroLenToNull(pCompanyName))
      cmd.Parameters.AddWithValue("@SearchUserID", searchUserID)
      dt = DataFunctions.OpenDataTable(cmd)
      ' These defaults apply to rows added later: a new user entered in the grid starts as not
      ' left, level 0 and not a group.
      dt.Columns("LeftCompany").DefaultValue = False
      dt.Columns("UserLevel").DefaultValue = 0
      dt.Columns("IsUserGroup").DefaultValue = False


      Dim strInsertitedCaption As String = SystemGlobals.GetCaption("CAP_InheritedPermissions")
      Dim strAdminCaption As String = SystemGlobals.GetCaption("CAP_AdminPermissions")
      Dim strNoPermissionsCaption As String = SystemGlobals.GetCaption("CAP_NoPermissions")
      Dim strRestrictedPermissions As String = SystemGlobals.GetCaption("CAP_RestrictedPermissions")

      Dim accessColumns As New List(Of DataColumn)

      ' Every column whose name ends in "Access" is collected once, so the row loop can rewrite
      ' them; new rows default to the no-permissions caption.
      For Each dc As DataColumn In dt.Columns
        If dc.ColumnName.EndsWith("Access") Then
          accessColumns.Add(dc)
          dt.Columns(dc.ColumnName).DefaultValue = strNoPermissionsCaption
        End If
      Next

      Dim systemRow As DataRow = Nothing

      For Each dr As DataRow In dt.Rows
        ' The UserID 1 row is only remembered here and removed after the loop, because removing
        ' from dt.Rows while the For Each walks it would break the enumeration. With blnDebug on,
        ' that row is kept and processed like any other.
        If Not SystemGlobals.blnDebug AndAlso dr("UserID") = 1 Then
          systemRow = dr
        Else
          If Not SystemGlobals.IsNull(dr("Password")) Then
            dr("Password") = UNCHANGED_PASSWORD
          End If

          Dim isAdmin As Boolean = False
          Dim isInherited As Boolean = False

          ' A ParentUserID above 0 marks inherited permissions and takes precedence over the admin
          ' check, so an administrator with a parent still shows the inherited caption.
          If SystemGlobals.NullToZero(dr("ParentUserID")) > 0 Then
            isInherited = True
          Else
            If SystemGlobals.NullToZero(dr("UserLevel")) = 1 Then
              isAdmin = True
            End If
          End If

          For Each col As DataColumn In accessColumns

            Select Case col.ColumnName

              ' Checked in order: inherited, then admin, then 0 or NULL meaning none, otherwise
              ' restricted. For example, a level-1 user with no parent and OfficeAccess 5 shows
              ' the admin caption.
              Case "OfficeAccess", "MobileAccess", "WebAccess"
                If isInherited Then
                  dr(col.ColumnName) = strInsertitedCaption
                ElseIf isAdmin Then
                  dr(col.ColumnName) = strAdminCaption
                ElseIf SystemGlobals.NullToZero(dr(col.ColumnName)) = 0 Then
                  dr(col.ColumnName) = strNoPermissionsCaption
                Else
                  dr(col.ColumnName) = strRestrictedPermissions
                End If

              ' Here 0 or NULL shows the admin caption and any other value shows restricted.
              ' Inheritance and user level play no part for these columns.
              Case "SupplierAccess", "CustomerAccess", "LocationAccess", "StockCodeAccess"
                If SystemGlobals.NullToZero(dr(col.ColumnName)) = 0 Then
                  dr(col.ColumnName) = strAdminCaption
                Else
                  dr(col.ColumnName) = strRestrictedPermissions
                End If

            End Select

          Next

          ' Accepting each rewritten row leaves it Unchanged, so the captions and the mask do not
          ' count as edits; SaveUsersBase skips Unchanged rows.
          dr.AcceptChanges()
        End If

      Next

      If systemRow IsNot Nothing Then
        dt.Rows.Remove(systemRow)
      End If

      ' Leaves the whole table Unchanged, so only edits made after loading are seen as changes
      ' when the table is saved.
      dt.AcceptChanges()

    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin GetUsers")
    End Try
    Return dt
  End Function

  ''' <summary>
  ''' Fetches one user's record. Both the acting user and the searched user are sent to the
  ''' procedure. Returns Nothing on failure.
  ''' </summary>
  Public Function GetUser(UserId As Integer) As DataTable
    Dim dt As DataTable = Nothing
    Try
      Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand()
      cmd.Connection = SystemGlobals.myDb.cnn
      cmd.CommandType = CommandType.StoredProcedure
      cmd.CommandText = "QRY_User_GetUser"
      cmd.Parameters.AddWithValue("@UserID", _userID)
      cmd.Parameters.AddWithValue("@SearchedUserID", UserId)
      dt = DataFunctions.OpenDataTable(cmd)
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin GetUser")
    End Try
    Return dt
  End Function

  ''' <summary>
  ''' Returns the full user list for the acting user, without the display rewriting that GetUsers
  ''' applies.
  ''' </summary>
  Public Function GetAllUsers() As DataTable
    Dim dt As DataTable = Nothing
    Try
      Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand()
      cmd.Connection = SystemGlobals.myDb.cnn
      cmd.CommandType = CommandType.StoredProcedure
      cmd.CommandText = "QRY_User_GetAllUsers"
      cmd.Parameters.AddWithValue("@UserID", _userID)

      dt = DataFunctions.OpenDataTable(cmd)
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin GetUser")
    End Try
    Return dt
  End Function

  ''' <summary>
  ''' Returns a one-row table of level id and description for userId, where 0 means the acting user.
  ''' A cache hit builds a fresh two-column table from the cached pair. A miss queries the
  ''' procedure, caches its first row, and returns the procedure's own table, so the two paths can
  ''' differ in extra columns. Any error gives Nothing, including an empty result, because First
  ''' throws on it.
  ''' </summary>
  Public Function GetUserLevel(Optional userId As Integer = 0) As DataTable
    If userId = 0 Then
      userId = _userID
    End If

    Try
      Dim userId_UserLevelId As KeyValuePair(Of Integer, String) = Nothing
      ' The key is the ID as text, so user 42 is stored under "42"; RemoveUserLevelCache builds
      ' its key the same way.
      If _userlevels.TryValue(userId.ToString(), userId_UserLevelId) Then
        Dim dt As New DataTable
        dt.Columns.Add("UserLevelId", GetType(Integer))
        dt.Columns.Add("UserLevelDescription", GetType(String))
        dt.Rows.Add(New Object() {userId_UserLevelId.Key, userId_UserLevelId.Value})
        ' Marks the built row Unchanged so it looks like one loaded from the database.
        dt.AcceptChanges()
        Return dt
      End If

      Dim cmd As New SqlClient.SqlCommand
      cmd.Connection = SystemGlobals.myDb.cnn
      cmd.CommandType = CommandType.StoredProcedure
      cmd.CommandText = "QRY_User_GetUserLevel"
      cmd.Parameters.AddWithValue("@UserID", userId)

      Dim dtUserLevel As DataTable = DataFunctions.OpenDataTable(cmd)
      Dim dtr = dtUserLevel.AsEnumerable().First()

      ' A NULL UserLevelId is cached as 0, and the description passes through ConvString.
      userId_UserLevelId = New KeyValuePair(Of Integer, String)(CInt(SystemGlobals.NullToZero(dtr("UserLevelId"))), SystemGlobals.ConvString(dtr("UserLevelDescription")))
      _userlevels(userId.ToString()) = userId_UserLevelId

      Return dtUserLevel
    Catch E As Exception
      SystemGlobals.ErrLog.WriteToErrLog(E, "clsUserAdmin GetUserLevelRecord")
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Call this after changing a user's level, so the next GetUserLevel reads from the database
  ''' instead of the cached pair.
  ''' </summary>
  Public Sub RemoveUserLevelCache(userid As Integer)
    If _userlevels IsNot Nothing Then
      _userlevels.Remove(userid.ToString())
    End If
  End Sub

  ''' <summary>
  ''' Lists level choices filtered by the acting user's level as clsUser.GetUserLevel reports it.
  ''' There is no Try here, so errors reach the caller.
  ''' </summary>
  Public Function GetUserLevels() As DataTable
    Dim clsUser As New clsUser()
    Dim cmd As New SqlClient.SqlCommand
    cmd.Connection = SystemGlobals.myDb.cnn
    cmd.CommandType = CommandType.StoredProcedure
    cmd.CommandText = "QRY_UserLevel_Combo"
    cmd.Parameters.AddWithValue("@UserLevel", clsUser.GetUserLevel(_userID))
    Return DataFunctions.OpenDataTable(cmd)
  End Function

  ''' <summary>
  ''' Returns the locale list for the language combo. It takes no user parameter and lets errors
  ''' propagate.
  ''' </summary>
  Public Function GetUserLanguages() As DataTable
    Dim cmd As New SqlClient.SqlCommand
    cmd.Connection = SystemGlobals.myDb.cnn
    cmd.CommandType = CommandType.StoredProcedure
    cmd.CommandText = "QRY_CountryLocales_Combo"

    Return DataFunctions.OpenDataTable(cmd)
  End Function

  ''' <summary>
  ''' Loads the acting user's own record, masking any stored password and accepting each row so the
  ''' mask does not count as an edit.
  ''' </summary>
  Public Function GetCurrentUser() As DataTable
    Dim dt As DataTable = Nothing
    Try
      Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand()
      cmd.Connection = SystemGlobals.myDb.cnn
      cmd.CommandType = CommandType.StoredProcedure
      cmd.CommandText = "QRY_User_CurrentAdmin"
      cmd.Parameters.AddWithValue("@UserID", _userID)
      dt = DataFunctions.OpenDataTable(cmd)

      For Each dr As DataRow In dt.Rows
        If Not SystemGlobals.IsNull(dr("Password")) Then
          dr("Password") = UNCHANGED_PASSWORD
        End If
        dr.AcceptChanges()
      Next

    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin GetCurrentUser")
    End Try
    Return dt
  End Function

  ''' <summary>
  ''' True when SaveUsersBase completes without an exception; an exception is logged and gives
  ''' False.
  ''' </summary>
  Public Function SaveUsers(dtUsers As DataTable) As Boolean
    Dim success As Boolean = False

    Try
      SaveUsersBase(dtUsers)
      success = True
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin SaveUsers")
    End Try
    Return success
  End Function

  ''' <summary>
  ''' Returns the ID from the last row SAVE_User saved. It is 0 when no row was Added or Modified or
  ''' when a save returned 0 or less, and Nothing when an exception was logged.
  ''' </summary>
  Public Function SaveUsersAndGetLastUserID(dtUsers As DataTable) As Integer?
    Try
      Return SaveUsersBase(dtUsers)
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin SaveUsers")
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Deletes the given ID rather than _userID. True only means the call did not throw.
  ''' </summary>
  Public Function DeleteUser(intUserID As Integer) As Boolean
    Dim deleted As Boolean = False

    Try
      Dim myCommand As SqlClient.SqlCommand =
      New SqlClient.SqlCommand()
      myCommand.Connection = SystemGlobals.myDb.cnn
      myCommand.CommandType = CommandType.StoredProcedure
      myCommand.CommandText = "UP_User_Delete"
      myCommand.Parameters.AddWithValue("@UserID", intUserID)
      myCommand.ExecuteNonQuery()
      deleted = True
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin DeleteUser", eErrorLevel.Medium)
    End Try

    Return deleted
  End Function

  ''' <summary>
  ''' Returns the company-combo command without running it and without parameters. It shares the
  ''' global connection with every other command here.
  ''' </summary>
  Public Function GetUserCompanyCommand() As SqlClient.SqlCommand
    Dim myCommand As New SqlClient.SqlCommand
    Try
      myCommand.Connection = SystemGlobals.myDb.cnn
      myCommand.CommandType = CommandType.StoredProcedure
      myCommand.CommandText = "QRY_User_CompanyCombo"
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin GetUserCompanyCommand", eErrorLevel.Medium)
    End Try
    Return myCommand
  End Function

  ''' <summary>
  ''' Loads permission rows for pUserID rather than for the acting user; Nothing on failure.
  ''' </summary>
  Public Function GetUserPermissions(pUserID As Integer) As DataTable
    Dim dt As DataTable = Nothing
    Try
      Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand()
      cmd.Connection = SystemGlobals.myDb.cnn
      cmd.CommandType = CommandType.StoredProcedure
      cmd.CommandText = "QRY_UserPermissions_AdminList"
      cmd.Parameters.AddWithValue("@UserID", pUserID)
      dt = DataFunctions.OpenDataTable(cmd)
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin GetUsers")
    End Try
    Return dt
  End Function

  ''' <summary>
  ''' Queries the allowed menu permissions for one user within one application ID; Nothing on
  ''' failure.
  ''' </summary>
  Public Function GetUsersAllowedMenuPermissions(pPermissionsForUserID As Integer, pAppId As Integer) As DataTable
    Dim dt As DataTable = Nothing
    Try
      Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand()
      cmd.Connection = SystemGlobals.myDb.cnn
      cmd.CommandType = CommandType.StoredProcedure
      cmd.CommandText = "QRY_UserPermissions_AllowedMenuPermissions"
      cmd.Parameters.AddWithValue("@PermissionsForUserID", pPermissionsForUserID)
      cmd.Parameters.AddWithValue("@AppID", pAppId)
      dt = DataFunctions.OpenDataTable(cmd)
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin GetUsers")
    End Try
    Return dt
  End Function


  ''' <summary>
  ''' Reduces GetUsersReportsMenu to the PermissionTitle numbers of rows whose PermissionAllow is
  ''' true, with NULL giving 0. For example, rows ("7", True) and ("9", False) yield just 7. The
  ''' Where and Select run only when the caller enumerates the result.
  ''' </summary>
  Public Function GetUsersFavouriteIDs(Optional permissionType As Integer = 4) As IEnumerable(Of Integer)
    Dim dt As DataTable = GetUsersReportsMenu(permissionType)
    If dt Is Nothing Then Return Enumerable.Empty(Of Integer)
    Return dt.AsEnumerable().Where(Function(dr) CBool(dr("PermissionAllow"))).Select(Function(dr) CType(SystemGlobals.NullToZero(dr("PermissionTitle")), Integer))
  End Function

  ''' <summary>
  ''' Returns the acting user's rows of the given permission type. A failure gives Nothing, which
  ''' GetUsersFavouriteIDs turns into an empty sequence.
  ''' </summary>
  Public Function GetUsersReportsMenu(Optional permissionType As Integer = 4) As DataTable
    Dim dt As DataTable = Nothing
    Try
      Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand()
      cmd.Connection = SystemGlobals.myDb.cnn
      cmd.CommandType = CommandType.StoredProcedure
      cmd.CommandText = "QRY_UserPermissions_GetFavouredReports"
      cmd.Parameters.AddWithValue("@UserID", _userID)
      cmd.Parameters.AddWithValue("@PermissionType", permissionType)
      dt = DataFunctions.OpenDataTable(cmd)
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin GetUsers")
    End Try
    Return dt
  End Function

  ''' <summary>
  ''' Makes the stored favourites match values. An existing row is switched only when its state
  ''' differs, and IDs that have no row are inserted. For example, with 3 and 5 stored as on and
  ''' values {5, 8}: 3 is switched off, 5 is left alone, and 8 is added with UserPermissionID 0. Any
  ''' exception, including a Nothing table from GetUsersReportsMenu, gives False.
  ''' </summary>
  Public Function SetUsersReportsMenu(permissionType As Integer, values As IEnumerable(Of Integer)) As Boolean
    Try
      If values Is Nothing Then values = Enumerable.Empty(Of Integer)()
      ' Distinct stops a repeated ID from being inserted twice. Each matched ID is removed from
      ' this list, so whatever remains after the loop has no row yet.
      Dim validReportIDs As List(Of Integer) = values.Distinct().ToList()
      Dim reports = GetUsersReportsMenu(permissionType)
      For Each row In reports.Rows
        Dim userPermissionID = CType(SystemGlobals.NullToZero(row("UserPermissionID")), Integer)
        Dim reportID = CType(SystemGlobals.NullToZero(row("PermissionTitle")), Integer)
        ' A NULL PermissionAllow makes CBool throw, which ends the sync through the Catch.
        Dim favourite = CBool(row("PermissionAllow"))

        If validReportIDs.Contains(reportID) Then
          If Not favourite Then
            SaveFavouriteReport(userPermissionID, _userID, permissionType, reportID, True)
          End If
          validReportIDs.Remove(reportID)
        ElseIf favourite Then
          SaveFavouriteReport(userPermissionID, _userID, permissionType, reportID, False)
        End If
      Next
      For Each rId In validReportIDs
        SaveFavouriteReport(0, _userID, permissionType, rId, True)
      Next
      Return True
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin SetFavouriteReport")
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Both this and RemoveUserPermission go through SetUserPermission, which always sends
  ''' UserPermissionID 0 and records _userID as the one making the change.
  ''' </summary>
  Public Function AddUserPermission(userID As Integer, permissionTypeID As Integer, permissionTitle As String) As Boolean
    Return SetUserPermission(userID, permissionTypeID, permissionTitle, True)
  End Function

  Public Function RemoveUserPermission(userID As Integer, permissionTypeID As Integer, permissionTitle As String) As Boolean
    Return SetUserPermission(userID, permissionTypeID, permissionTitle, False)
  End Function

  ''' <summary>
  ''' Writes the rows of dtPermissions through SAVE_UserPermissions, naming a parameter after each
  ''' column, so every column except PermissionTypeKey must match a procedure parameter. It stops
  ''' and returns False as soon as an Added or Modified allowed row gets a result of 0 or less;
  ''' denied rows with such a result do not stop it.
  ''' </summary>
  Public Function SaveUserPermissions(pUserID As Integer, dtPermissions As DataTable) As Boolean
    Dim saved As Boolean = False

    Try
      Dim myCommand As New SqlClient.SqlCommand
      myCommand.Connection = SystemGlobals.myDb.cnn
      myCommand.CommandType = CommandType.StoredProcedure

      myCommand.CommandText = "SAVE_UserPermissions"

      For Each dr As DataRow In dtPermissions.Rows
        ' A row with no UserPermissionID and PermissionAllow False is skipped, so a permission
        ' that was never saved and is left unticked sends nothing.
        If SystemGlobals.IsNull(dr("UserPermissionID")) And dr("PermissionAllow") = False Then
          'ignore this row
        Else
          myCommand.Parameters.Clear()
          myCommand.Parameters.AddWithValue("@UserID", pUserID)
          myCommand.Parameters.AddWithValue("@ChangedBy", _userID)
          For Each dc As DataColumn In dtPermissions.Columns
            Dim objVal As Object = dr(dc.ColumnName)

            If Not IsDBNull(dr(dc.ColumnName)) Then
              ' Turns doubled single quotes back into single ones. Replace works on the value's
              ' text, so every non-null value, numbers and booleans included, is sent as a string.
              objVal = Replace(objVal, "''", "'")
            End If

            ' PermissionTypeKey is the one column not sent to the procedure.
            If Not dc.ColumnName = "PermissionTypeKey" Then
              myCommand.Parameters.AddWithValue("@" & dc.ColumnName, objVal)
            End If

          Next
          ' Parameters are built for every row that is not skipped, but only Added or Modified
          ' rows are executed; Unchanged rows send nothing.
          Select Case dr.RowState
            Case DataRowState.Added, DataRowState.Modified
              If (CInt(myCommand.ExecuteScalar) <= 0) And (dr("PermissionAllow") = True) Then
                Exit Function
              End If
          End Select
        End If
      Next

      saved = True
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin SaveUserPermissions")
    End Try

    Return saved
  End Function

  ''' <summary>
  ''' When the ValidateUserName option is on, the username must be forename.surname taken from the
  ''' full name; with a prefix set, administrators must use prefix.anything instead. An empty
  ''' username with an empty password, the name "supportadmin", and the option set to 0 all pass.
  ''' For example, "Jo Ann Smith" gives forename "Jo" and surname "AnnSmith", so "jo.annsmith"
  ''' passes. On an exception the function returns its default False.
  ''' </summary>
  Public Function ValidateUserName(strUserName As String, strFullName As String, intUserLevel As Integer, intUserID As Integer, strPassword As String) As Boolean
    Try
      If (SystemGlobals.IsNull(strUserName) And SystemGlobals.IsNull(strPassword)) Or (strUserName = "supportadmin") Then
        Return True
      End If

      Dim configValue As Object = MyConfig.GetSetting(clsConfig.eOptionID.ValidateUserName)
      If configValue = 0 Then
        Return True
      End If

      ' Characters other than letters are stripped first, so "O'Neil" compares as "ONeil".
      ' Usernames keep their dots so the forename.surname separator survives.
      strFullName = System.Text.RegularExpressions.Regex.Replace(strFullName, "[^a-zA-Z ]", "")
      strUserName = System.Text.RegularExpressions.Regex.Replace(strUserName, "[^a-zA-Z. ]", "")

      ' A full name with no space left after stripping cannot be split, so it fails.
      If strFullName.IndexOf(" ") < 0 Then
        Return False
      End If

      Dim strForenames As String = strFullName.Substring(0, strFullName.IndexOf(" "))
      Dim strSurname As String = strFullName.Substring(strFullName.IndexOf(" ") + 1).Replace(" ", "")
      'we can now check that username = firstname.surname

      Dim strPrefix As String

      ' A prefix setting of "0" means no prefix. Then every level, user ID 1 included, must use
      ' forename.surname.
      If CStr(MyConfig.GetSetting(clsConfig.eOptionID.AdminUserNamePrefix)) = "0" Then
        If strUserName.ToLower Like strForenames.ToLower & "." & strSurname.ToLower Then
          Return True
        End If
        Return False
      End If

      strPrefix = MyConfig.GetSetting(clsConfig.eOptionID.AdminUserNamePrefix)

      ' With a prefix, forename.surname is accepted only for non-administrators, user ID 1 always
      ' passes, and administrators need the prefix followed by a dot. For example, prefix "adm"
      ' accepts "adm.jsmith" at level 1 but rejects "jo.smith" at level 1.
      If (strUserName.ToLower Like strForenames.ToLower & "." & strSurname.ToLower And intUserLevel <> 1) Or (intUserID = 1) Then
        Return (True)
      ElseIf (strUserName.ToLower Like strPrefix.ToLower & ".*" And intUserLevel = 1) Then
        Return True
      Else
        Return False
      End If

    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUser ValidateUserName", eErrorLevel.Medium)
    End Try

  End Function

  ''' <summary>
  ''' Scores 0 to 4, one point each for a character in A-Z, one in a-z, a digit, and a listed
  ''' symbol. Passwords under 7 characters are capped at 2. For example, "Abc1" scores 3 but returns
  ''' 2, and "Abcdef1!" returns 4.
  ''' </summary>
  Public Shared Function PasswordStrengthScore(strPassword As String) As Integer
    Dim intScore As Integer = 0
    If strPassword Like "*[A-Z]*" Then intScore += 1
    If strPassword Like "*[a-z]*" Then intScore += 1
    If strPassword Like "*[0-9]*" Then intScore += 1
    If strPassword Like "*[£$%^&()*+=;:@'~#<,>.?/`¬¦|\!_-]*" Then intScore += 1
    If Len(strPassword) < 7 Then
      'If the password is less than 7 characters, then make the maximum score 2 = ('Moderate')
      Return IIf(intScore >= 2, 2, intScore)
    Else
      Return intScore
    End If
  End Function

  ''' <summary>
  ''' Applies two optional checks and puts a caption in strWarnings when one fails; the mask passes
  ''' untouched. Mode 1 needs at least 7 characters and at least 3 of the 4 classes
  ''' PasswordStrengthScore counts, so "abcdefg1", with only 2 classes, is refused. The policy
  ''' option rejects any match with the user's recent hashes. An exception is logged, and the
  ''' function then returns its default False without setting strWarnings.
  ''' </summary>
  Public Function ValidatePassword(strPassword As String, intUserID As Integer, ByRef strWarnings As String) As Boolean
    Try
      'If we're not trying to change the password then don't validate it... (i.e. we return the same value as in the database)
      If strPassword = UNCHANGED_PASSWORD Then Return True

      'Validate that the password has a strong measure of complexity? (Capitals/Lowercase/Numbers/Special Characters)...
      If SystemGlobals.NullToZero(MyConfig.GetSetting(clsConfig.eOptionID.PasswordValidationMode)) = 1 Then
        Dim intStrength As Integer = 0

        'If the password is less than 7 characters, provide an error message...
        If Len(strPassword) < 7 Then
          strWarnings = SystemGlobals.GetCaption("MSG_UserWeakPassword")
          Return False
        End If

        If strPassword Like "*[A-Z]*" Then intStrength = intStrength + 1
        If strPassword Like "*[a-z]*" Then intStrength = intStrength + 1
        If strPassword Like "*[0-9]*" Then intStrength = intStrength + 1
        If strPassword Like "*[£$%^&()*+=;:@'~#<,>.?/`¬¦|\!_-]*" Then intStrength = intStrength + 1

        'A password must have at least three strength rules applied
        'Otherwise, provide an error message...
        If intStrength < 3 Then
          strWarnings = SystemGlobals.GetCaption("MSG_UserWeakPassword")
          Return False
        End If
      End If

      'Enforcement of password history (don't reuse most recent password) enabled?
      If SystemGlobals.NullToZero(MyConfig.GetSetting(clsConfig.eOptionID.EnforcePasswordPolicy)) = 1 Then

        Dim cmd As New SqlClient.SqlCommand
        Dim dt As New DataTable

        cmd.Connection = SystemGlobals.myDb.cnn
        cmd.CommandType = CommandType.StoredProcedure
        cmd.CommandText = "QRY_USER_RecentPasswords"
        cmd.Parameters.AddWithValue("@UserID", intUserID)
        dt = DataFunctions.OpenDataTable(cmd)

        Dim ph As New RentaRio.Lanvalor.QC.HelpersAndExtensions.Helpers.Security.PasswordHasher

        For r As Integer = 0 To dt.Rows.Count - 1
          Dim dr As DataRow = dt.Rows(r)
          ' Each row's own HashType is passed to the hasher, so rows hashed under different
          ' PasswordEncryption settings are each checked their own way.
          If ph.ValidatePassword(CInt(dr("HashType")), strPassword, CStr(dr("Password"))) = True Then
            strWarnings = SystemGlobals.GetCaption("MSG_UserRecentPassword")
            Return False
          End If
        Next
      End If

      Return True
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUser ValidatePassword", eErrorLevel.Medium)
    End Try
  End Function

  ''' <summary>
  ''' The scalar is converted implicitly: no row gives 0, and any error, such as a DBNull result, is
  ''' logged and also returns 0.
  ''' </summary>
  Public Shared Function GetUserID(strUserName As String) As Integer
    Dim ID As Integer
    Try
      Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand()
      cmd.Connection = SystemGlobals.myDb.cnn
      cmd.CommandType = CommandType.StoredProcedure
      cmd.CommandText = "QRY_User_GetUserID"
      cmd.Parameters.AddWithValue("@UserName", strUserName)
      ID = cmd.ExecuteScalar
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUser GetUserID", eErrorLevel.Medium, , True)
      Return 0
    End Try
    Return ID
  End Function

  Public Shared Function IsUserLocked(strUserName As String) As Boolean
    ' An unknown username maps to ID 0, which is then checked as that ID.
    Return IsUserLocked(GetUserID(strUserName))
  End Function

  ''' <summary>
  ''' Is the user locked (password set to null)
  ''' </summary>
  Public Shared Function IsUserLocked(UserID As Integer) As Boolean
    Dim locked As Boolean = False
    Dim rdr As SqlClient.SqlDataReader = Nothing
    Dim cmd As SqlClient.SqlCommand

    Try
      cmd = New SqlClient.SqlCommand()
      cmd.Connection = SystemGlobals.myDb.cnn
      cmd.CommandType = CommandType.StoredProcedure
      cmd.CommandText = "QRY_User_CurrentAdmin"
      cmd.Parameters.AddWithValue("@UserID", UserID)
      rdr = cmd.ExecuteReader

      ' Only the first row is read; if the procedure returns no row, the user counts as not
      ' locked.
      If rdr.Read Then
        locked = rdr("Password") Is System.DBNull.Value
      End If

      rdr.Close()

    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUser GetUserID", eErrorLevel.Medium)
    Finally
      ' Closes the reader when an exception skipped the Close above, since an open reader on the
      ' shared connection would block the next command.
      If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then
        rdr.Close()
      End If
    End Try

    Return locked
  End Function

  Public Shared Function GetPermissionTypeList(intUserID As Integer, Optional showAll As Boolean = False) As DataTable
    Dim dt As DataTable = Nothing

    Try
      Dim cmd As New SqlClient.SqlCommand
      With cmd
        .Connection = SystemGlobals.myDb.cnn
        .CommandType = CommandType.StoredProcedure
        .CommandText = "QRY_UserPermissionType_List"

        .Parameters.AddWithValue("@UserID", intUserID)
        ' @ShowAll is only added when true, so otherwise the procedure's own default applies.
        If showAll Then
          .Parameters.AddWithValue("@ShowAll", True)
        End If
      End With
      dt = DataFunctions.OpenDataTable(cmd)
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUser GetUserID", eErrorLevel.Medium, , True)
    End Try

    Return dt
  End Function

  ''' <summary>
  ''' Is the supplied username a duplicate of an Active user?
  ''' </summary>
  ''' <param name="userName">the username to check</param>
  ''' <param name="userID">if editing an existing user, this will be the user ID we are editing, so that we can ignore it as a valid dupe</param>
  ''' <returns>true or false</returns>
  Public Function IsDuplicateUsername(userName As String, Optional userID As Integer = 0) As Boolean
    Try
      Dim cmd As New SqlClient.SqlCommand
      cmd.Connection = SystemGlobals.myDb.cnn
      cmd.CommandType = CommandType.StoredProcedure
      cmd.CommandText = "QRY_User_IsDuplicateUserName"
      cmd.Parameters.AddWithValue("@UserName", userName)
      cmd.Parameters.AddWithValue("@UserID", userID)
      ' The scalar is converted implicitly to Boolean. An error is logged at Low level and
      ' reported as no duplicate.
      Return cmd.ExecuteScalar()
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin IsDuplicateUsername", eErrorLevel.Low, , True)
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Removes one token belonging to the acting user. True only means the call did not throw.
  ''' </summary>
  Public Function DeleteUserToken(token As String) As Boolean
    Try
      Dim cmd As New SqlClient.SqlCommand
      cmd.Connection = SystemGlobals.myDb.cnn
      cmd.CommandType = CommandType.StoredProcedure
      cmd.CommandText = "UP_UserToken_Delete"
      cmd.Parameters.AddWithValue("@UserID", _userID)
      cmd.Parameters.AddWithValue("@Token", token)
      cmd.ExecuteNonQuery()
      Return True
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin IsDuplicateUsername", eErrorLevel.Low, , True)
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Stores a token for the acting user and returns the procedure's scalar converted to Boolean; an
  ''' error gives False.
  ''' </summary>
  Public Function SaveUserToken(userName As String, email As String, expiry As Date, token As String) As Boolean
    Try
      Dim cmd As New SqlClient.SqlCommand
      cmd.Connection = SystemGlobals.myDb.cnn
      cmd.CommandType = CommandType.StoredProcedure
      cmd.CommandText = "SAVE_UserToken"
      cmd.Parameters.AddWithValue("@UserID", _userID)
      cmd.Parameters.AddWithValue("@UserName", userName)
      cmd.Parameters.AddWithValue("@Email", email)
      cmd.Parameters.AddWithValue("@Expiry", expiry)
      cmd.Parameters.AddWithValue("@Token", token)
      Return cmd.ExecuteScalar()
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin IsDuplicateUsername", eErrorLevel.Low, , True)
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Returns the token list for the acting user, or Nothing on failure.
  ''' </summary>
  Public Function GetUserTokens() As DataTable
    Try
      Dim cmd As New SqlClient.SqlCommand
      cmd.Connection = SystemGlobals.myDb.cnn
      cmd.CommandType = CommandType.StoredProcedure
      cmd.CommandText = "QRY_UserToken_AdminList"
      cmd.Parameters.AddWithValue("@UserID", _userID)
      Return DataFunctions.OpenDataTable(cmd)
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin GetUserTokens", eErrorLevel.Medium, , True)
      Return Nothing
    End Try
  End Function

#End Region

  ''' <summary>
  ''' Runs SAVE_User once for each Added or Modified row, resetting the parameters between rows so
  ''' no value carries over. Columns are matched to parameters by name, and the *Access and Lookup_
  ''' columns are skipped because GetUsers fills them with captions. Exceptions propagate to
  ''' SaveUsers or SaveUsersAndGetLastUserID.
  ''' </summary>
  Private Function SaveUsersBase(dtUsers As DataTable) As Integer
    Dim userId As Integer

    Dim cmd As New SqlClient.SqlCommand
    cmd.Connection = SystemGlobals.myDb.cnn
    cmd.CommandType = CommandType.StoredProcedure
    cmd.CommandText = "SAVE_User"
    ' The parameter list comes from DeriveParameters before the loop; the Contains check below
    ' relies on it to ignore columns with no matching parameter.
    DataFunctions.DeriveParameters(cmd)

    For Each dr As DataRow In dtUsers.Rows
      ' Deleted rows are skipped as well, so removing a user has to go through DeleteUser.
      If dr.RowState = DataRowState.Deleted Or dr.RowState = DataRowState.Unchanged Then
        Continue For
      End If
      DataFunctions.Reset(cmd.Parameters)

      ' The settings are reread for every row. A new password is hashed with the current type and
      ' work factor, and that type goes into @HashType so ValidatePassword can check the hash
      ' later.
      Dim intPasswordEncryption As Integer = MyConfig.GetIntegerSetting(clsConfig.eOptionID.PasswordEncryption)
      Dim intPasswordWorkingFactor As Integer = MyConfig.GetIntegerSetting(clsConfig.eOptionID.PasswordHashingWorkFactor)
      Dim ph As New RentaRio.Lanvalor.QC.HelpersAndExtensions.Helpers.Security.PasswordHasher()

      For Each dc As DataColumn In dtUsers.Columns
        If dc.ColumnName.EndsWith("Access") OrElse dc.ColumnName.StartsWith("Lookup_") Then
          'ignore this column
        ElseIf dc.ColumnName = "Password" And Not SystemGlobals.IsNull(dr(dc.ColumnName)) Then
          If CStr(dr("Password")) <> UNCHANGED_PASSWORD Then
            cmd.Parameters("@Password").Value = ph.HashPassword(intPasswordEncryption, CStr(dr("Password")), intPasswordWorkingFactor)
            cmd.Parameters("@HashType").Value = intPasswordEncryption
          End If
        ElseIf cmd.Parameters.Contains("@" + dc.ColumnName) Then
          cmd.Parameters("@" + dc.ColumnName).Value = dr(dc.ColumnName)
        End If
      Next

      Select Case dr.RowState
        Case DataRowState.Modified, DataRowState.Added
          userId = cmd.ExecuteScalar
          ' Exit Function returns the function's own unassigned result, 0, rather than userId, and
          ' the rows after this one are not saved.
          If userId <= 0 Then
            Exit Function
          End If
      End Select
    Next

    Return userId
  End Function

  ''' <summary>
  ''' Saves a single permission row with UserPermissionID 0. True when the procedure returns a value
  ''' above 0; an error gives False.
  ''' </summary>
  Private Function SetUserPermission(userID As Integer, permissionTypeID As Integer, permissionTitle As String, allow As Boolean) As Boolean
    Try
      Using cmd As New SqlClient.SqlCommand("SAVE_UserPermissions", SystemGlobals.myDb.cnn)
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Parameters.AddWithValue("@UserPermissionID", 0)
        cmd.Parameters.AddWithValue("@UserID", userID)
        cmd.Parameters.AddWithValue("@PermissionType", permissionTypeID)
        cmd.Parameters.AddWithValue("@PermissionTitle", permissionTitle)
        cmd.Parameters.AddWithValue("@PermissionAllow", allow)
        cmd.Parameters.AddWithValue("@ChangedBy", _userID)
        Return cmd.ExecuteScalar() > 0
      End Using
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin RemovePermission")
      Return False
    End Try
  End Function

  Private Function SaveFavouriteReport(userPermissionID As Integer, userID As Integer, permissionType As Integer, permissionTitle As String, permissionAllow As Boolean) As Integer
    Try
      Using cmd As New SqlClient.SqlCommand("SAVE_UserPermissions", SystemGlobals.myDb.cnn)
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Parameters.AddWithValue("@UserPermissionID", userPermissionID)
        cmd.Parameters.AddWithValue("@UserID", If(userID = 0, _userID, userID))
        cmd.Parameters.AddWithValue("@PermissionType", permissionType)
        cmd.Parameters.AddWithValue("@PermissionTitle", permissionTitle)
        cmd.Parameters.AddWithValue("@PermissionAllow", permissionAllow)
        Return CInt(cmd.ExecuteScalar())
      End Using
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsUserAdmin SaveFavouriteReport")
      Return 0
    End Try
  End Function

End Class

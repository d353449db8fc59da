''' <summary>
''' Builds and runs stored-procedure calls for menu data: a command listing an application's menus,
''' a table of the menus a user can open, and the menu ID for an assessment type. Per-user menu ID
''' lists are kept in a cache shared by all instances, keyed by application and user, so repeat
''' lookups skip the database. Errors are logged through ErrLog and swallowed, so callers get
''' Nothing or 0 instead of an exception.
''' </summary>
Public Class clsMenu
    Private _userID As Integer = 0
    Private _appID As Integer = 0
    ''' <summary>
    ''' Shared across every clsMenu instance, so a list cached by one object is returned to all
    ''' others asking for the same app and user.
    ''' </summary>
    Private Shared _menuCache As New clsCache(Of List(Of Integer))("MenuCache", Nothing)

    Public Property UserID As Integer
        Get
            Return _userID
        End Get
        Private Set(value As Integer)
            _userID = value
        End Set
    End Property

    Public Property AppID As Integer
        Get
            ' An unset (zero) AppID falls back to the global forms AppID when that object exists;
            ' otherwise zero is returned.
            If _appID = 0 And SystemGlobals.myForms IsNot Nothing Then
                Return SystemGlobals.myForms.AppID
            Else
                Return _appID
            End If
        End Get
        Set(value As Integer)
            _appID = value
        End Set
    End Property

    Public Sub New(ByVal userID As Integer)
        Me.UserID = userID
    End Sub
    ''' <summary>
    ''' Leaves UserID at 0 when no global user is set.
    ''' </summary>
    Public Sub New()
        If SystemGlobals.myUser IsNot Nothing Then
            Me.UserID = SystemGlobals.myUser.UserID
        End If
    End Sub

    Public Function GetMenu_AllUsersCommand(Optional AppID As Object = 0) As SqlClient.SqlCommand
        Dim cmd As SqlClient.SqlCommand = Nothing
        Try

            ' A zero argument means use this object's AppID, including its global fallback.
            If AppID = 0 Then AppID = Me.AppID

            cmd = New SqlClient.SqlCommand
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Menu"
                .Parameters.AddWithValue("@AppID", AppID)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsMenu GetMenu_AllUsersCommand", eErrorLevel.High, "", False, 0)
        End Try

        ' Returns Nothing if building the command failed; the command is returned unexecuted for
        ' the caller to run.
        Return cmd
    End Function

    ''' <summary>
    ''' Gets a list of the Menu IDs the user has access to
    ''' </summary>
    Public Function GetMenuIDsForUser(userID As Integer, appID As Integer) As List(Of Integer)
        ' Key is app then user, e.g. appID 3 and userID 42 give "3_42".
        Dim key As String = appID.ToString() & "_" & userID.ToString()

        Dim menuIDs As List(Of Integer) = Nothing
        If _menuCache.TryValue(key, menuIDs) Then
            Return menuIDs
        End If

        Dim dt As DataTable = GetMenu_User(userID, appID)
        ' A failed query yields an empty list that is not cached, so the next call tries the
        ' database again.
        If dt Is Nothing Then Return New List(Of Integer)

        menuIDs = (From dr As DataRow In dt Select CInt(NullToZero(dr("MenuID")))).ToList()

        If menuIDs IsNot Nothing Then _menuCache(key) = menuIDs

        Return menuIDs
    End Function

    Public Function GetMenu_User() As DataTable
        Return GetMenu_User(Me.UserID, Me.AppID)
    End Function

    Public Function GetMenu_User(ByVal userID As Integer, ByVal appID As Integer) As DataTable
        Dim q As DataTable = Nothing

        Try
            Dim cmd = New SqlClient.SqlCommand
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Menu_UserAccess"
                .Parameters.AddWithValue("@AppID", appID)
                .Parameters.AddWithValue("@UserID", userID)
            End With

            q = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsMenu GetMenu_User", eErrorLevel.High, "", False, 0)
        End Try

        Return q
    End Function

    Public Function GetMenuID(ByVal pAssessmentTypeID As Integer) As Integer
        Dim o As Integer
        Try

            Dim cmd = New SqlClient.SqlCommand
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Menu_GetMenuID"
                .Parameters.AddWithValue("@AssessmentTypeID", pAssessmentTypeID)
            End With

            ' No result row makes ExecuteScalar return Nothing, which CInt turns into 0, the same
            ' value returned on error.
            o = CInt(cmd.ExecuteScalar())
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsUser GetMenuID", eErrorLevel.Medium, "", True, 0)
            Return 0
        End Try

        Return o
    End Function

End Class

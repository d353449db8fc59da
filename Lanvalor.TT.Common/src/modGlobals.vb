Imports System.Data.SqlClient
Imports System.Windows.Forms


''' <summary>
''' Public, so that the modules without an AppGlobals of their own (014, 017, 020, 022) reach
''' MyApp, myConfig and InitialiseModule here.
''' </summary>
Public Module AppGlobals

    Public errorLog As clsErrorLog                      'Error Logging Object
    Public blnNewSettings As Boolean = False
    ''' <summary>
    ''' This is also the caption of the permission warning box.
    ''' </summary>
    Public MyApp As String = "Lanvalor T&T"
    Public myConfig As clsConfig

    Private blnInitialised As Boolean = False
    ''' <summary>
    ''' Later calls do nothing, so myConfig is created only once per process.
    ''' </summary>
    Public Sub InitialiseModule()
        If blnInitialised Then Exit Sub
        myConfig = New clsConfig
        blnInitialised = True
    End Sub

End Module

Public Module UserGlobals
    Public gUserID As Integer
    Public gUserGroupID As Integer
    Public gUserLevel As Integer
    Public blnLoggedIn As Boolean
    Public blnAdmin As Boolean
    ''' <summary>
    ''' The three screen flags are shared state for whichever screen last called
    ''' LoadFormPermissions. HasPermission reads them, so each screen must load its permissions
    ''' first.
    ''' </summary>
    Public blnScreenAdd As Boolean
    Public blnScreenEdit As Boolean
    Public blnScreenDelete As Boolean

    Public Sub LoadFormPermissions(ByVal pApp As eApplication, ByVal pID As Integer)
        'PURPOSE: Recieves a MenuID from the calling screen and the application (pApp) to determine the permissions.

        Select Case gUserLevel
            ' Levels 1 and 3 never query the permission tables.
            Case 1, 3                           'Overrides Permission Tables for Full Rights
                blnScreenAdd = True
                blnScreenEdit = True
                blnScreenDelete = True
            Case Else                           'All other classes get their permissions from the permissions module

                ' The flags are cleared before the query, so an error, an unknown pApp or no
                ' matching rows all leave the screen with no rights.
                blnScreenAdd = False
                blnScreenEdit = False
                blnScreenDelete = False

                'Check the user's permissions against the current menu item
                Dim rdr As SqlDataReader
                rdr = Nothing
                Try
                    Dim cmd As SqlCommand
                    Dim strSQL As String = ""
                    ' Main menu items use types 11 to 13 joined on APP_Menu, and kiosks use 21 to
                    ' 23 joined on APP_Kiosk. Any other pApp leaves strSQL empty, so the command
                    ' fails and the error is logged.
                    Select Case pApp
                        Case eApplication.ttMAIN
                            strSQL = "SELECT dbo.PM_UserPermissions.PermissionType, dbo.PM_UserPermissions.PermissionAllow " & _
                                        "FROM dbo.APP_Menu INNER JOIN dbo.PM_UserPermissions ON dbo.APP_Menu.MenuID = dbo.PM_UserPermissions.PermissionTitle " & _
                                        "WHERE (dbo.APP_Menu.MenuID = @MenuID) AND (dbo.PM_UserPermissions.UserID = @UserID) AND (dbo.PM_UserPermissions.PermissionType = 11 " & _
                                        "OR dbo.PM_UserPermissions.PermissionType = 12 OR dbo.PM_UserPermissions.PermissionType = 13) AND (dbo.PM_UserPermissions.PermissionAllow = 1)"

                        Case eApplication.ttKioskAdmin
                            strSQL = "SELECT dbo.PM_UserPermissions.PermissionType, dbo.PM_UserPermissions.PermissionAllow " & _
                                        "FROM dbo.PM_UserPermissions INNER JOIN dbo.APP_Kiosk ON dbo.PM_UserPermissions.PermissionTitle = dbo.APP_Kiosk.KioskID " & _
                                        "WHERE (dbo.PM_UserPermissions.UserID = @UserID) AND (dbo.PM_UserPermissions.PermissionType = 21 " & _
                                        "OR dbo.PM_UserPermissions.PermissionType = 22 OR dbo.PM_UserPermissions.PermissionType = 23) AND (dbo.PM_UserPermissions.PermissionAllow = 1)" & _
                                        " AND (dbo.APP_Kiosk.KioskID = @MenuID)"
                    End Select

                    ' PMdb.cnn is used in whatever state it is in and is not opened here.
                    cmd = New SqlCommand(strSQL, PMdb.cnn)
                    ' A user who belongs to a group is checked under the group ID instead of the
                    ' user ID.
                    If gUserGroupID > 0 Then
                        cmd.Parameters.AddWithValue("@UserID", gUserGroupID)
                    Else
                        cmd.Parameters.AddWithValue("@UserID", gUserID)
                    End If

                    cmd.Parameters.AddWithValue("@MenuID", pID)
                    rdr = cmd.ExecuteReader()

                    ' Only allowed rows are returned, so the presence of a row grants the right.
                    ' Types with no row stay False.
                    Do While rdr.Read
                        Select Case CInt(rdr("PermissionType"))                 'Switch method checks each returned authority and gives the corrosponding screen permission
                            Case 11, 21             'Table Inserts
                                blnScreenAdd = True
                            Case 12, 22             'Table Edits 
                                blnScreenEdit = True
                            Case 13, 23             'Table Deletions
                                blnScreenDelete = True
                        End Select
                    Loop
                    rdr.Close()

                Catch ex As Exception
                    ErrLog.WriteToErrLog(ex, "modUser LoadFormPermissions", eErrorLevel.Medium, "", False)
                Finally
                    ' Closes the reader when an exception skipped the Close above.
                    If Not rdr Is Nothing Then
                        If Not rdr.IsClosed Then rdr.Close()
                    End If
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Any type other than 11 to 13 or 21 to 23 returns False. With pShowMessage set, the warning
    ''' box is shown for it just as for any denied right.
    ''' </summary>
    Public Function HasPermission(ByVal pCheckType As ePermissionType, Optional ByVal pShowMessage As Boolean = True) As Boolean
        'PURPOSE: For toolbar controls and deep link validation - Checks if a permission is allowed
        HasPermission = False
        Try
            Select Case pCheckType                  'Depending on the type of permission, provide the return value
                Case 11, 21                         'Has ADD Rights
                    HasPermission = blnScreenAdd
                Case 12, 22                         'Has EDIT Rights
                    HasPermission = blnScreenEdit
                Case 13, 23                         'Has DELETE Rights
                    HasPermission = blnScreenDelete
            End Select

            'pShowMessage - If you havent got permission and you gotta show it.
            If pShowMessage And (HasPermission = False) Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0099"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modUser HasPermission", eErrorLevel.Medium, "", False)
        End Try
    End Function
End Module

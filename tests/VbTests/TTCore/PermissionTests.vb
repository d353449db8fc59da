Imports Lanvalor.TT.Common
Imports Xunit

Namespace TTCore

    ''' <summary>
    ''' Screen rights (UserGlobals.LoadFormPermissions, HasPermission) read from PM_UserPermissions for a menu screen
    ''' (APP_Menu) and a kiosk (APP_Kiosk).
    ''' </summary>
    Public Class PermissionTests

        ''' <summary>
        ''' Menu ID of the Customers screen, which is also the PermissionTitle of the rights rows
        ''' below; the admin screen tests open Customers with the same ID.
        ''' </summary>
        Private Const CustomersMenuID As Integer = 1101
        ''' <summary>
        ''' For a kiosk, PermissionTitle holds the kiosk's ID in place of a menu ID.
        ''' </summary>
        Private Const KioskID As Integer = 1

        ''' <summary>A user of level 2 with the given (type, title) rights allowed; returns its UserID.</summary>
        Private Shared Function NewUser(ByVal pGroupID As Integer, ByVal ParamArray pRights As Integer()()) As Integer
            ' The random eight-character suffix gives each run its own UserName. Level 2 is the
            ' ordinary user; the administrator test uses 1 and 3. ParentUserID takes the group's
            ' UserID, so a group is itself a PM_User row, and 0 writes NULL.
            TTDatabase.Scalar("INSERT INTO PM_User (UserName, FullName, UserLevel, ParentUserID) VALUES ('perm" & Guid.NewGuid.ToString("N").Substring(0, 8) & "', 'Permission test', 2, " & If(pGroupID > 0, CStr(pGroupID), "NULL") & ")")
            ' The new user is read back as the highest UserID, which holds because tests never run
            ' at once.
            Dim intUserID As Integer = CInt(TTDatabase.Scalar("SELECT MAX(UserID) FROM PM_User"))
            ' Each right is {PermissionType, PermissionTitle, PermissionAllow}; with none given
            ' the user has no rights rows at all.
            For Each r As Integer() In pRights
                TTDatabase.Scalar("INSERT INTO PM_UserPermissions (UserID, PermissionType, PermissionTitle, PermissionAllow) VALUES (" & intUserID & ", " & r(0) & ", " & r(1) & ", " & r(2) & ")")
            Next
            Return intUserID
        End Function

        ''' <summary>
        ''' Sets the three user globals a sign-in would set, without any PM_UserLog session.
        ''' </summary>
        Private Shared Sub SignInAs(ByVal pUserID As Integer, ByVal pLevel As Integer, Optional ByVal pGroupID As Integer = 0)
            UserGlobals.gUserID = pUserID
            UserGlobals.gUserLevel = pLevel
            UserGlobals.gUserGroupID = pGroupID
        End Sub

        ''' <summary>HasPermission for add, edit and delete: types 11-13, or the kiosk types 21-23.</summary>
        Private Shared Function Rights(Optional ByVal pFirstType As Integer = ePermissionType.Add) As Boolean()
            ' Three consecutive types from pFirstType: the default gives 11, 12, 13 (add, edit,
            ' delete) and 21 gives 21, 22, 23. False keeps a refusal silent, while
            ' ARefusedRightIsShown shows that the default argument shows a box.
            Return {HasPermission(CType(pFirstType, ePermissionType), False), HasPermission(CType(pFirstType + 1, ePermissionType), False),
                    HasPermission(CType(pFirstType + 2, ePermissionType), False)}
        End Function

        <Fact>
        Public Sub AMenuScreenGetsOnlyTheAllowedRights()
            TTDatabase.Open()
            ' Add allowed, edit refused, delete allowed on Customers; edit allowed only on another screen.
            SignInAs(NewUser(0, {11, CustomersMenuID, 1}, {12, CustomersMenuID, 0}, {13, CustomersMenuID, 1}, {12, 1102, 1}), 2)

            ' Only rows titled 1101 count, so the edit allowed on 1102 does not leak in, giving
            ' {True, False, True}.
            LoadFormPermissions(eApplication.PMOffice, CustomersMenuID)

            Assert.Equal({True, False, True}, Rights())
        End Sub

        <Fact>
        Public Sub AGroupMemberHasTheGroupsRights()
            TTDatabase.Open()
            ' The group is an ordinary user whose only row allows edit.
            Dim intGroupID As Integer = NewUser(0, {12, CustomersMenuID, 1})
            SignInAs(NewUser(intGroupID, {11, CustomersMenuID, 1}), 2, intGroupID)

            LoadFormPermissions(eApplication.ttMAIN, CustomersMenuID)

            ' The member's own add right comes back False, so the group's rows take the place of
            ' the member's rows rather than adding to them.
            Assert.Equal({False, True, False}, Rights())
        End Sub

        <Fact>
        Public Sub KioskRightsComeFromTheKioskTypes()
            TTDatabase.Open()
            ' The menu-style type 12 on the kiosk ID is ignored; only 21 and 23 count, giving
            ' {True, False, True} for 21 to 23.
            SignInAs(NewUser(0, {21, KioskID, 1}, {23, KioskID, 1}, {12, KioskID, 1}), 2)

            LoadFormPermissions(eApplication.ttKioskAdmin, KioskID)

            Assert.Equal({True, False, True}, Rights(21))
        End Sub

        <Fact>
        Public Sub AdministratorLevelsHaveEveryRight()
            TTDatabase.Open()
            ' Both levels get all three rights with no rights rows at all.
            For Each intLevel As Integer In {1, 3}
                SignInAs(NewUser(0), intLevel)
                LoadFormPermissions(eApplication.ttMAIN, CustomersMenuID)
                Assert.Equal({True, True, True}, Rights())
            Next
        End Sub

        <Fact>
        Public Sub OtherTypesAreNeverGranted()
            TTDatabase.Open()
            ' Even level 1 gets False here, so granting everything covers only the add, edit and
            ' delete types.
            SignInAs(TTDatabase.AdminUserID, 1)
            LoadFormPermissions(eApplication.ttMAIN, CustomersMenuID)

            Assert.False(HasPermission(ePermissionType.Menu, False))
            Assert.False(HasPermission(CType(14, ePermissionType), False))
        End Sub

        <Fact>
        Public Sub ARefusedRightIsShown()
            TTDatabase.Open()
            SignInAs(NewUser(0), 2)
            LoadFormPermissions(eApplication.ttMAIN, CustomersMenuID)

            Dim blnAllowed As Boolean = True
            ' Called with its default second argument, the refusal shows one box, which is closed
            ' so the run does not stop. blnAllowed starts True, so a False proves the call ran.
            Dim boxes As List(Of String) = TTDatabase.CloseMessageBoxes(Sub() blnAllowed = HasPermission(ePermissionType.Edit))

            Assert.False(blnAllowed)
            Assert.Single(boxes)
        End Sub

    End Class

End Namespace

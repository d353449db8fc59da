Imports System.Reflection
Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemClasses
Imports VbTests.Procurement
Imports Xunit

Namespace TTOffice

    ''' <summary>
    ''' The rules the T&amp;T Office jobs rest on: the menu shows a non-administrator only what PM_UserPermissions allows
    ''' (frmMain.LoadPermissions, a group member by the group's rows); a soft-deleted row stays in its table but no
    ''' list offers it; saved searches are listed to their owner and, when global, to everyone.
    ''' </summary>
    Public Class OfficeRuleTests

        ' ------------------------------------------------------------------ menu permissions
        ''' <summary>The Admin button with Customers, Suppliers and the Prices menu (customer and supplier prices), as LoadModules builds them.</summary>
        Private Shared Function Menu(ByVal main As Form) As Dictionary(Of Integer, ToolStripItem)
            ' Builds a small menu by hand: button 11 holding items 1101 and 1102 and submenu 1110,
            ' which holds 11101 and 11102, plus a separate button 12 with no items.
            Dim btn As New ToolStripDropDownButtonID With {.ID = 11}
            Dim prices As New ToolStripMenuItemID With {.ID = 1110}
            prices.DropDownItems.Add(New ToolStripMenuItemID With {.ID = 11101})
            prices.DropDownItems.Add(New ToolStripMenuItemID With {.ID = 11102})
            btn.DropDownItems.AddRange({New ToolStripMenuItemID With {.ID = 1101}, New ToolStripMenuItemID With {.ID = 1102}, prices})
            Dim strip = Ctl(Of ToolStrip)(main, "tsMain")
            strip.Items.Add(btn)
            strip.Items.Add(New ToolStripDropDownButtonID With {.ID = 12})
            ' Maps each ID to its item. IDs under 100 are looked up among the strip's drop-down
            ' buttons, and the rest among button 11's items and then the prices submenu. First
            ' throws for an ID that was not built.
            Return {11, 12, 1101, 1102, 1110, 11101, 11102}.ToDictionary(Function(id) id, Function(id) CType(If(id < 100, strip.Items.OfType(Of ToolStripDropDownButtonID).First(Function(b) b.ID = id), btn.DropDownItems.OfType(Of ToolStripMenuItemID).Concat(prices.DropDownItems.OfType(Of ToolStripMenuItemID)).First(Function(m) m.ID = id)), ToolStripItem))
        End Function

        ''' <summary>Signs in a new level-2 user with the given (type, title, allow) rows (or a group's), loads the menu's permissions; returns the enabled IDs.</summary>
        Private Shared Function Enabled(ByVal pAdmin As Boolean, ByVal pGroupRights As Integer()(), ByVal ParamArray pRights As Integer()()) As String
            ' The admin sign-in comes before the setup writes, and the matching sign-in in Finally
            ' leaves later tests signed in as admin.
            TTCore.TTDatabase.SignInAdmin()
            Dim intGroup As Integer = 0
            ' A group is created only when group rights are given. It is itself a level-2 PM_User
            ' with no parent, and its ID becomes the member's ParentUserID; otherwise intGroup
            ' stays 0 and the member gets a NULL parent.
            If pGroupRights IsNot Nothing Then intGroup = NewUser(0, pGroupRights)
            Dim intUser As Integer = NewUser(intGroup, pRights)
            ' AppToolStrip is shared, so the original is kept here, pointed at this form's strip
            ' before LoadPermissions runs, and put back in Finally.
            Dim oldStrip As ToolStrip = SystemGlobals.Forms.AppToolStrip
            Try
                ' These globals are set before frmMain is built and before LoadPermissions runs.
                UserGlobals.gUserID = intUser
                UserGlobals.gUserGroupID = intGroup
                UserGlobals.blnAdmin = pAdmin
                Dim main As New Lanvalor.TT.Office.frmMain
                Dim items = Menu(main)
                SystemGlobals.Forms.AppToolStrip = Ctl(Of ToolStrip)(main, "tsMain")
                ' LoadPermissions is private, so it is invoked by reflection once the hand-built
                ' menu is in place.
                GetType(Lanvalor.TT.Office.frmMain).GetMethod("LoadPermissions", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, Nothing)
                ' The enabled IDs are joined in the order the dictionary yields them, which the
                ' expected strings follow: 11 12 1101 1102 1110 11101 11102, minus the disabled
                ' ones.
                Return String.Join(" ", items.Where(Function(kv) kv.Value.Enabled).Select(Function(kv) kv.Key))
            Finally
                SystemGlobals.Forms.AppToolStrip = oldStrip
                ' Rows are removed for both IDs. With no group, the list holds 0 beside the user's
                ' ID.
                TTCore.TTDatabase.Scalar("DELETE FROM PM_UserPermissions WHERE UserID IN (" & intUser & ", " & intGroup & ")")
                TTCore.TTDatabase.Scalar("DELETE FROM PM_User WHERE UserID IN (" & intUser & ", " & intGroup & ")")
                TTCore.TTDatabase.SignInAdmin()
            End Try
        End Function

        Private Shared Function NewUser(ByVal pGroupID As Integer, ByVal pRights As Integer()()) As Integer
            Dim strName As String = NewName("M")
            ' Every test user gets UserLevel 2, and a group ID of 0 or less writes NULL as
            ' ParentUserID.
            TTCore.TTDatabase.Scalar("INSERT INTO PM_User (UserName, FullName, UserLevel, ParentUserID) VALUES ('" & strName & "', 'Menu test', 2, " & If(pGroupID > 0, CStr(pGroupID), "NULL") & ")")
            ' The new ID is read back by the unique name.
            Dim intUserID As Integer = CInt(TTCore.TTDatabase.Scalar("SELECT UserID FROM PM_User WHERE UserName = '" & strName & "'"))
            For Each r As Integer() In pRights
                ' Each right is written as (PermissionType, PermissionTitle, PermissionAllow). The
                ' tests pass type 0 for button 11, type 1 for menu items, and allow 1 or 0.
                TTCore.TTDatabase.Scalar("INSERT INTO PM_UserPermissions (UserID, PermissionType, PermissionTitle, PermissionAllow) VALUES (" & intUserID & ", " & r(0) & ", " & r(1) & ", " & r(2) & ")")
            Next
            Return intUserID
        End Function

        <Fact>
        Public Sub AUserSeesOnlyTheAllowedMenuItemsAndTheirParents()
            ' Button refused, Customers allowed, Suppliers refused, customer prices allowed; Exit has no row.
            Assert.Equal("11 1101 1110 11101", Enabled(False, Nothing, {0, 11, 0}, {1, 1101, 1}, {1, 1102, 0}, {1, 11101, 1}))
        End Sub

        <Fact>
        Public Sub AGroupMemberGetsTheGroupsMenu()
            ' The member's own row allows 1101, yet only 1102 from the group's row is enabled,
            ' along with its parent 11.
            Assert.Equal("11 1102", Enabled(False, {New Integer() {1, 1102, 1}}, {1, 1101, 1}))
        End Sub

        <Fact>
        Public Sub AnAdministratorKeepsTheWholeMenu()
            ' With blnAdmin set and no rows at all, all seven built items are enabled.
            Assert.Equal("11 12 1101 1102 1110 11101 11102", Enabled(True, Nothing))
        End Sub

        ' ------------------------------------------------------------------ soft delete
        <Fact>
        Public Sub ASoftDeletedCustomerStaysInTheTableButIsNoLongerOffered()
            TTCore.TTDatabase.Open()
            Dim strName As String = NewName("C")
            TTCore.TTDatabase.Scalar("INSERT INTO PM_Customer (CustomerName) VALUES ('" & strName & "')")
            ' The customer's ID is read back by its unique name.
            Dim intCustomer As Integer = CInt(TTCore.TTDatabase.Scalar("SELECT CustomerID FROM PM_Customer WHERE CustomerName = '" & strName & "'"))
            ' Opens customer prices (menu 11101) afresh on each call and reports whether its
            ' customer combo lists this customer. The screen is closed so the next call reloads
            ' the list.
            Dim offered As Func(Of Boolean) = Function()
                                                  Dim f As Form = Open(11101, ";frmCustomerPrices;True")
                                                  Dim blnOffered As Boolean = Ctl(Of RentaRio.FlatComboBox)(f, "cboCustomer").Items.Cast(Of RentaRio.FlatComboBoxItem).Any(Function(i) i.ID = intCustomer)
                                                  CloseAll()
                                                  Return blnOffered
                                              End Function
            Try
                Ui.Run(Sub(ui)
                           ' Yes answers the delete confirmation.
                           ui.MessageBoxResult = DialogResult.Yes
                           ' The customer must be offered before the delete, so the later False is
                           ' due to the delete alone.
                           Assert.True(offered())
                           Dim f As Form = Open(1101, ";frmCustomerAdmin;True")
                           Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexCustomers")
                           ' FindRow gives -1 if the customer is not in the admin grid.
                           DeleteRow(f, grid, FindRow(grid, "CustomerID", intCustomer))
                           CloseAll()
                           Assert.False(offered())
                       End Sub)
                ' The row still exists with its name after the delete, so the delete was soft.
                Assert.Equal(strName, CStr(TTCore.TTDatabase.Scalar("SELECT CustomerName FROM PM_Customer WHERE CustomerID = " & intCustomer)))
            Finally
                ' Finally removes the row from the table outright.
                Remove("PM_Customer", "CustomerID", intCustomer)
            End Try
        End Sub

        ' ------------------------------------------------------------------ saved searches
        <Fact>
        Public Sub AUserLoadsTheirOwnAndGlobalSearchesOnly()
            TTCore.TTDatabase.SignInAdmin()
            Dim strPrefix As String = NewName("Q")
            Dim intUser As Integer = NewUser(0, {})
            ' Creates three searches on source 1: one private search owned by the new user, and
            ' one global and one private search owned by user 1.
            For Each s In {Tuple.Create("mine", intUser, 0), Tuple.Create("global", 1, 1), Tuple.Create("private", 1, 0)}
                TTCore.TTDatabase.Scalar("INSERT INTO PM_SavedSearch (SearchName, DictionarySourceID, UserID, GlobalSearch) VALUES ('" & strPrefix & s.Item1 & "', 1, " & s.Item2 & ", " & s.Item3 & ")")
            Next
            Try
                Ui.Run(Sub(ui)
                           Dim main As New Lanvalor.TT.Office.frmMain
                           ' The globals are set after frmMain is constructed and before
                           ' MenuAction, so the search screen opens for the non-admin test user.
                           UserGlobals.gUserID = intUser
                           UserGlobals.blnAdmin = False
                           GetType(Lanvalor.TT.Office.frmMain).GetMethod("MenuAction", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, {New ToolStripMenuItemID With {.ID = 2701, .Tag = "DataAnalyser"}, EventArgs.Empty})
                           Ui.Pump()
                           Dim f As Form = SystemGlobals.Forms.GetLoadedForm("frmSearch")
                           ' Only entries starting with this test's prefix are kept, so other
                           ' saved searches in the database don't affect the check.
                           Dim listed = CType(Ctl(Of ToolStrip)(f, "tsSearch").Items("tcboLoad"), ToolStripComboBox).Items.Cast(Of Object).Select(Function(i) i.ToString).Where(Function(t) t.StartsWith(strPrefix))
                           ' Each entry is cut at its first space, so any text after the name is
                           ' ignored. The list must give the global search, then the user's own,
                           ' and leave out the private one.
                           Assert.Equal({strPrefix & "global", strPrefix & "mine"}, listed.Select(Function(t) t.Split(" "c)(0)).ToArray())
                           CloseAll()
                       End Sub)
            Finally
                ' LIKE on the unique prefix removes all three searches.
                TTCore.TTDatabase.Scalar("DELETE FROM PM_SavedSearch WHERE SearchName LIKE '" & strPrefix & "%'")
                TTCore.TTDatabase.Scalar("DELETE FROM PM_User WHERE UserID = " & intUser)
                TTCore.TTDatabase.SignInAdmin()
            End Try
        End Sub

        ' ------------------------------------------------------------------ dates
        <Fact>
        Public Sub CustomerPrices_DatesShowAndTypeDayFirstAsOnAUKMachine()
            TTCore.TTDatabase.Open()
            Dim intYear As Integer = Date.Today.Year
            Dim intCustomer = ProcurementFixture.Insert("INSERT INTO PM_Customer (CustomerName) VALUES (@p0)", NewName("C"))
            Dim intStock = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description) VALUES (1, @p0, 'Price test')", NewName("S"))
            ' The price runs from 1 January to 31 December of the current year, so only the year
            ' depends on today.
            Dim intPrice = ProcurementFixture.Insert("INSERT INTO PM_CustomerPrice (CustomerID, StockCodeID, DateFrom, DateTo, UnitCost) VALUES (@p0, @p1, @p2, @p3, 1)",
                                                     intCustomer, intStock, New Date(intYear, 1, 1), New Date(intYear, 12, 31))
            Ui.Run(Sub(ui)
                       Dim f As Form = Open(11101, ";frmCustomerPrices;True")
                       ProcurementScreens.SelectByID(Ctl(Of RentaRio.FlatComboBox)(f, "cboCustomer"), intCustomer)
                       Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexRaw")
                       Dim r As Integer = FindRow(grid, "CustomerPriceID", intPrice)
                       ' The end date must display day first, as 31/12/yyyy.
                       Assert.Equal("31/12/" & intYear, grid.GetDataDisplay(r, Col(grid, "DateTo")))
                       ' Day 1 of a 25th month is no date.
                       TypeAt(grid, r, "DateFrom", "1.25")
                       CloseAll()
                   End Sub)
            ' Read month first, "1.25" would be 25 January. DateFrom still holding 1 January shows
            ' it was read day first and rejected.
            Assert.Equal(New Date(intYear, 1, 1), CDate(ProcurementFixture.Scalar("SELECT DateFrom FROM PM_CustomerPrice WHERE CustomerPriceID = @p0", intPrice)))
        End Sub

    End Class

End Namespace

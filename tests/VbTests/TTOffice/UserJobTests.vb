Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemClasses
Imports VbTests.Procurement
Imports Xunit

Namespace TTOffice

    ''' <summary>
    ''' Users (frmUserAdmin): a user is added with a password and screen rights from the permission tree (built from
    ''' the main tool strip, here one Admin button with its Customers item as frmMain.LoadModules makes them), marked
    ''' as left the company, and the session log lists the signed-in sessions. Kiosk and notification trees only list
    ''' licensed modules, so without a licence they are empty.
    ''' </summary>
    Public Class UserJobTests

        ''' <summary>
        ''' Walks every node depth-first, children after their parent, then returns the first node
        ''' whose Tag equals pTag; First throws if none matches. The lambda is declared as Nothing
        ''' first so it can call itself.
        ''' </summary>
        Private Shared Function Node(ByVal tv As TreeView, ByVal pTag As String) As TreeNode
            Dim all As New List(Of TreeNode)
            Dim walk As Action(Of TreeNodeCollection) = Nothing
            walk = Sub(nodes)
                       For Each n As TreeNode In nodes
                           all.Add(n)
                           walk(n.Nodes)
                       Next
                   End Sub
            walk(tv.Nodes)
            Return all.First(Function(n) CStr(n.Tag) = pTag)
        End Function

        Private Shared Sub SelectByText(ByVal cbo As RentaRio.FlatComboBox, ByVal pText As String)
            ' FindIndex returns -1 when no item has the text, and that index is assigned as it is.
            cbo.SelectedIndex = cbo.Items.Cast(Of RentaRio.FlatComboBoxItem).ToList().FindIndex(Function(i) i.Text = pText)
        End Sub

        <Fact>
        Public Sub AddAUserWithRightsThenMarkThemLeft()
            Dim strUser As String = NewName("U")
            ' The permission tree is built from the shared tool strip, so a one-button strip is
            ' put in place before the form opens and the old strip is restored in Finally.
            Dim oldStrip As ToolStrip = SystemGlobals.Forms.AppToolStrip
            Dim strip As New ToolStrip
            Dim btn As New ToolStripDropDownButtonID With {.ID = 11, .Text = "Admin"}
            btn.DropDownItems.Add(New ToolStripMenuItemID With {.ID = 1101, .Text = "Customers"})
            strip.Items.Add(btn)
            SystemGlobals.Forms.AppToolStrip = strip
            Dim lngLog As Long = ProcurementFixture.ErrorLogLength()
            Try
                Ui.Run(Sub(ui)
                           Dim f As Form = Open(1111, ";frmUserAdmin;True")
                           ' With no licence, the kiosk tree lists no modules.
                           Assert.Equal(0, Ctl(Of TreeView)(f, "tvKiosk").Nodes.Count)
                           Ctl(Of TextBox)(f, "txtFullName").Text = "User test"
                           Ctl(Of TextBox)(f, "txtUserName").Text = strUser
                           Ctl(Of TextBox)(f, "txtPassword").Text = "pw-test"
                           ' Index 1 is stored as UserLevel 2, as asserted below.
                           Ctl(Of RentaRio.FlatComboBox)(f, "cboUserLevel").SelectedIndex = 1
                           Dim tv = Ctl(Of TreeView)(f, "tvPermissions")
                           ' Opened branches leave the other leaves for the user: the edit right alone, its menu and button follow.
                           tv.ExpandAll()
                           Node(tv, "P_12").Checked = True
                           Ctl(Of Button)(f, "btnSave").PerformClick()
                           Ui.Pump()

                           Dim intUser As Integer = CInt(TTCore.TTDatabase.Scalar("SELECT UserID FROM PM_User WHERE UserName = '" & strUser & "'"))
                           ' The password is stored encrypted; decrypting it must give back the
                           ' typed text.
                           Assert.Equal("pw-test", SystemGlobals.enc.DecryptW(SystemGlobals.encPassword, CStr(TTCore.TTDatabase.Scalar("SELECT Password FROM PM_User WHERE UserID = " & intUser))))
                           Assert.Equal(2, CInt(TTCore.TTDatabase.Scalar("SELECT UserLevel FROM PM_User WHERE UserID = " & intUser)))
                           ' Ticking only the edit right also stores the menu and button rights:
                           ' the rows read "type:ID" in PermissionType order, giving "0:11 1:1101
                           ' 12:1101".
                           Assert.Equal("0:11 1:1101 12:1101", String.Join(" ", ProcurementFixture.Table("SELECT PermissionType, PermissionTitle FROM PM_UserPermissions WHERE UserID = @p0 AND PermissionAllow = 1 ORDER BY PermissionType", intUser).Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & r(1))))

                           ' Choosing the user again reloads the form from the database, so the
                           ' name and the ticked node prove what was saved.
                           SelectByText(Ctl(Of RentaRio.FlatComboBox)(f, "cboUser"), "User test")
                           Assert.Equal(strUser, Ctl(Of TextBox)(f, "txtUserName").Text)
                           Assert.True(Node(tv, "P_12").Checked)
                           Ctl(Of CheckBox)(f, "chkLeft").Checked = True
                           Ctl(Of Button)(f, "btnSave").PerformClick()
                           Ui.Pump()
                           Assert.True(CBool(TTCore.TTDatabase.Scalar("SELECT LeftCompany FROM PM_User WHERE UserID = " & intUser)))

                           Dim tbc = Ctl(Of TabControl)(f, "tbcUsers")
                           tbc.SelectedTab = tbc.TabPages("tabLogs")
                           Ui.Pump()
                           Dim log = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexLog")
                           ' The session log has a row for the signed-in Administrator; row 0 is
                           ' the header.
                           Assert.True(FindRow(log, "PM User", "Administrator") > 0)
                           ' Exactly two messages are shown in the whole run.
                           Assert.Equal(2, ui.Messages.Count)
                           Assert.DoesNotContain("frmUserAdmin", ProcurementFixture.ErrorsSince(lngLog))
                           CloseAll()
                       End Sub)
            Finally
                ' Cleanup goes by user name, so it works even if the test failed before reading
                ' the UserID.
                SystemGlobals.Forms.AppToolStrip = oldStrip
                TTCore.TTDatabase.Scalar("DELETE FROM PM_UserPermissions WHERE UserID IN (SELECT UserID FROM PM_User WHERE UserName = '" & strUser & "')")
                TTCore.TTDatabase.Scalar("DELETE FROM PM_User WHERE UserName = '" & strUser & "'")
            End Try
        End Sub

    End Class

End Namespace

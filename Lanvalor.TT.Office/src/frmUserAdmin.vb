' Maintains user accounts and their access rights from one Windows form. On load it builds three
' check-box trees, one from the main tool strip and two from the kiosk and notification tables,
' then fills the lookup combos and the user list. Picking a user clears every detail control and
' tree, then reloads them from the database, storing each granted row's UserPermissionID on its
' node. Saving validates the fields, writes the PM_User row and walks the trees to insert, update
' or delete permission rows by those node IDs. A second tab shows login history in a grid.
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common

Public Class frmUserAdmin

  ''' <summary>
  ''' True for the whole of BindUser, so tv_AfterCheck ignores checks set from data; without it,
  ''' checking a loaded, collapsed parent would tick all its children and change what is shown.
  ''' </summary>
  Private blnBinding As Boolean
  ''' <summary>
  ''' ID of the user being edited, with 0 meaning a new user. BindUser sets it from the selected
  ''' list item, and SaveUser replaces 0 with the inserted row's ID so that the permission writes
  ''' after it use the new row.
  ''' </summary>
  Private UserID As Long = 0

  ''' <summary>
  ''' The trees and combos are filled before FillUserCombo, because that method selects the first
  ''' user, which raises cboUser_SelectedIndexChanged and binds that user into controls that must
  ''' already hold their items.
  ''' </summary>
  Private Sub frmUserAdmin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      BuildTreeView()
      FillCombos()
      FillUserCombo()
      GridFunctions.FormatGrid(flexLog, False, False, True)
      ' Saving is allowed only when the screen-edit flag is set; browsing and binding still work
      ' without it.
      btnSave.Enabled = UserGlobals.blnScreenEdit
      Dim config As New clsConfig
      ' Only the tab page is taken off; tvNotifications is still filled by BuildTreeView and still
      ' read and written by BindUser and SaveUser.
      If config.GetSetting(clsConfig.eOptionID.Notifications) = 0 Then tbcUserAccess.TabPages.Remove(tabNotifications)
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserAdmin_Load", eErrorLevel.Medium, "", False)
    End Try
  End Sub

  ''' <summary>
  ''' Builds the three permission trees. In tvPermissions each drop-down button becomes a root
  ''' tagged B_ plus its ID, each menu item a child tagged M_ plus its ID, and one further level of
  ''' sub-items is tagged the same way. Leaf items get permission children from AddPermissionNodes.
  ''' BindUser and SaveUser match nodes to rows purely by these tag strings, and every node's ID
  ''' starts at 0, meaning no stored row.
  ''' </summary>
  Private Sub BuildTreeView()
    Dim dr As SqlDataReader
    Dim cmd As SqlCommand

    Try
      With tvPermissions
        .BeginUpdate()
        .Nodes.Clear()
        ' Items of any type other than ToolStripDropDownButtonID are skipped and never get a node.
        For Each tsItem As ToolStripItem In Common.SystemGlobals.Forms.AppToolStrip.Items
          If TypeOf tsItem Is SystemClasses.ToolStripDropDownButtonID Then
            Dim btn As SystemClasses.ToolStripDropDownButtonID = CType(tsItem, SystemClasses.ToolStripDropDownButtonID)
            ' A button without drop-down items becomes a childless root, tagged like a parent so
            ' both kinds are saved as button permissions.
            If btn.DropDownItems.Count = 0 Then
              Dim btnNode As New SystemClasses.TreeNodeID
              btnNode.Text = btn.Text
              btnNode.Tag = "B_" & btn.ID
              btnNode.ID = 0
              .Nodes.Add(btnNode)
            Else
              Dim parentNode As New SystemClasses.TreeNodeID
              parentNode.Text = btn.Text
              parentNode.Tag = "B_" & btn.ID
              parentNode.ID = 0
              .Nodes.Add(parentNode)
              For i As Integer = 0 To btn.DropDownItems.Count - 1
                ' Only ToolStripMenuItemID entries become nodes; any other drop-down entry is
                ' skipped.
                If TypeOf btn.DropDownItems(i) Is SystemClasses.ToolStripMenuItemID Then
                  Dim menuItem As SystemClasses.ToolStripMenuItemID = CType(btn.DropDownItems(i), SystemClasses.ToolStripMenuItemID)
                  Dim menuNode As New SystemClasses.TreeNodeID
                  menuNode.Text = menuItem.Text
                  menuNode.Tag = "M_" & menuItem.ID
                  menuNode.ID = 0
                  ' Permission children go only on items without sub-items; an item with sub-items
                  ' gets the sub-items as its children instead.
                  If menuItem.DropDownItems.Count = 0 Then
                    ' Items with these IDs are listed with no permission children, so only the
                    ' item itself can be granted.
                    Select Case menuItem.ID
                      Case 1, 31, 17, 46, 52
                      Case Else
                        AddPermissionNodes(tvPermissions, menuNode)
                    End Select
                  Else
                    ' Only one level below the menu item is read; anything deeper under a sub-item
                    ' gets no node.
                    For j As Integer = 0 To menuItem.DropDownItems.Count - 1
                      If TypeOf menuItem.DropDownItems(j) Is SystemClasses.ToolStripMenuItemID Then
                        Dim subItem As SystemClasses.ToolStripMenuItemID = CType(menuItem.DropDownItems(j), SystemClasses.ToolStripMenuItemID)
                        Dim subNode As New SystemClasses.TreeNodeID
                        subNode.Text = subItem.Text
                        subNode.Tag = "M_" & subItem.ID
                        subNode.ID = 0
                        ' As above, these two sub-item IDs are listed without permission children.
                        Select Case subItem.ID
                          Case 42, 44
                          Case Else
                            AddPermissionNodes(tvPermissions, subNode)
                        End Select
                        menuNode.Nodes.Add(subNode)
                      End If
                    Next
                  End If
                  parentNode.Nodes.Add(menuNode)
                End If
              Next
              .EndUpdate()
            End If
          End If
        Next
      End With
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserAdmin BuildTreeView tvPermissions", eErrorLevel.Low, "", False)
    End Try

    ' Reset before the Try so the Finally block can tell whether a reader was opened at all.
    dr = Nothing
    Try
      With tvKiosk
        .BeginUpdate()
        .Nodes.Clear()
        ' Kiosks appear in KioskIndex order. A row is shown only when the module named in
        ' ModuleName is installed.
        SystemGlobals.SQL = "SELECT * FROM APP_Kiosk ORDER BY KioskIndex"
        cmd = New SqlCommand(SystemGlobals.SQL, Common.SystemGlobals.PMdb.cnn)
        ' Each reader is closed before the next ExecuteReader on the same connection, as SqlClient
        ' allows only one open reader per connection unless multiple active result sets are
        ' enabled.
        dr = cmd.ExecuteReader()
        While dr.Read()
          Dim kioskModule As New PMModule(CStr(dr("ModuleName")), True)
          If Common.SystemGlobals.myModules.ModuleInstalled(kioskModule.ModuleID) Then
            Dim kioskNode As New SystemClasses.TreeNodeID
            kioskNode.Text = Common.SystemGlobals.myCaptions.ReadCaption(CStr(dr("ResourceID")))
            ' The tag holds the kiosk ID after the two-character prefix; SaveUser reads it back
            ' from the third character on.
            kioskNode.Tag = "K_" & dr("KioskID")
            kioskNode.ID = 0
            ' Kiosk 2 gets no permission children, so it is granted or refused as a whole.
            Select Case CInt(dr("KioskID"))
              Case 2
              Case Else
                AddPermissionNodes(tvKiosk, kioskNode)
            End Select
            .Nodes.Add(kioskNode)
          End If
        End While
        dr.Close()
        .EndUpdate()
      End With

      With tvNotifications
        .BeginUpdate()
        .Nodes.Clear()
        ' Notification types become flat nodes tagged N_ plus the type ID, with the description as
        ' tooltip and no permission children.
        SystemGlobals.SQL = "SELECT * FROM APP_NotificationTypes ORDER BY ListIndex"
        cmd = New SqlCommand(SystemGlobals.SQL, Common.SystemGlobals.PMdb.cnn)
        dr = cmd.ExecuteReader()
        While dr.Read()
          Dim notificationModule As New PMModule(CStr(dr("ModuleName")), True)
          If Common.SystemGlobals.myModules.ModuleInstalled(notificationModule.ModuleID) Then
            Dim notificationNode As New SystemClasses.TreeNodeID
            notificationNode.Text = CStr(dr("NotificationName"))
            notificationNode.Tag = "N_" & dr("NotificationTypeID")
            notificationNode.ToolTipText = CStr(dr("Description"))
            notificationNode.ID = 0
            .Nodes.Add(notificationNode)
          End If
        End While
        dr.Close()
        .EndUpdate()
      End With
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserAdmin BuildTreeView tvKiosk", eErrorLevel.Low, "", False)
    Finally
      ' A reader left open by an error part way through is closed here so the shared connection is
      ' free for later commands.
      If Not dr Is Nothing Then
        If Not dr.IsClosed Then dr.Close()
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Appends three permission children under parentNode, captioned from C_0196 to C_0198. Each tag
  ''' is P_ plus a permission type: 11, 12 and 13 in tvPermissions, and 21, 22 and 23 in any other
  ''' tree. These are the same numbers BindUser matches against PermissionType and SaveUser writes
  ''' back as the row's type. Each child starts with ID 0.
  ''' </summary>
  Private Sub AddPermissionNodes(ByVal tv As TreeView, ByVal parentNode As SystemClasses.TreeNodeID)
    Dim node As SystemClasses.TreeNodeID

    Try
      node = New SystemClasses.TreeNodeID
      node.Text = Common.SystemGlobals.myCaptions.ReadCaption("C_0196")
      ' The tree is told apart by reference, so every tree other than tvPermissions gets the 21 to
      ' 23 types.
      If tv Is tvPermissions Then
        node.Tag = "P_" & 11
      Else
        node.Tag = "P_" & 21
      End If
      node.ID = 0
      parentNode.Nodes.Add(node)

      node = New SystemClasses.TreeNodeID
      node.Text = Common.SystemGlobals.myCaptions.ReadCaption("C_0197")
      If tv Is tvPermissions Then
        node.Tag = "P_" & 12
      Else
        node.Tag = "P_" & 22
      End If
      node.ID = 0
      parentNode.Nodes.Add(node)

      node = New SystemClasses.TreeNodeID
      node.Text = Common.SystemGlobals.myCaptions.ReadCaption("C_0198")
      If tv Is tvPermissions Then
        node.Tag = "P_" & 13
      Else
        node.Tag = "P_" & 23
      End If
      node.ID = 0
      parentNode.Nodes.Add(node)
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserAdmin", eErrorLevel.Low, "", True)
    End Try
  End Sub

  ''' <summary>
  ''' Reloads the user list and the group list from VW_User, then selects the first user, which
  ''' rebinds through cboUser_SelectedIndexChanged. After SaveUser calls this, the first entry is
  ''' bound again, not the user just saved.
  ''' </summary>
  Private Sub FillUserCombo()
    Dim dr As SqlDataReader = Nothing
    Dim cmd As SqlCommand
    Dim defaultItem As RentaRio.FlatComboBoxItem
    Dim strSQL As String
    Dim item As RentaRio.FlatComboBoxItem

    Try
      SystemFunctions.Hourglass(True)
      ' Outside debug mode the row with UserID 1 is left out of the list, so it cannot be picked
      ' here.
      If Common.SystemGlobals.blnDebug Then
        strSQL = "SELECT * FROM VW_User ORDER BY FullName"
      Else
        strSQL = "SELECT * FROM VW_User WHERE (UserID <> 1) ORDER BY FullName"
      End If
      cmd = New SqlCommand(strSQL, Common.SystemGlobals.PMdb.cnn)
      dr = cmd.ExecuteReader()
      With cboUser
        .Items.Clear()
        ' When adding is allowed, an entry with ID 0 comes first and stands for a new user, since
        ' BindUser treats an ID of 0 or less as new. Without that right, index 0 is the first real
        ' user.
        If UserGlobals.blnScreenAdd Then .Items.Add(New RentaRio.FlatComboBoxItem("(" & Common.SystemGlobals.myCaptions.ReadCaption(CStr(16)) & ")", "", "", "", 0))
        While dr.Read()
          ' The item ID is the UserID, which BindUser reads back to load the row.
          item = New RentaRio.FlatComboBoxItem(CStr(dr("FullName")), "", "", "", CInt(dr("UserID")))
          .Items.Add(item)
        End While
      End With
      dr.Close()

      ' Groups are VW_User rows flagged IsUserGroup, so a group is itself a user row and its
      ' UserID is the item ID.
      strSQL = "SELECT UserID, FullName FROM VW_User WHERE (IsUserGroup = 1) ORDER BY FullName"
      SystemFunctions.FillComboSQL(cboUserGroup, strSQL, False, 0)
      ' A default item with ID 0 is put first and selected, so an ID above 0 means a real group is
      ' chosen; cboUserGroup_SelectedIndexChanged tests the same thing as an index above 0.
      defaultItem = New RentaRio.FlatComboBoxItem(Common.SystemGlobals.myCaptions.ReadCaption("C_0023"), "", "", "", 0)
      cboUserGroup.Items.Insert(0, defaultItem)
      cboUserGroup.SelectedItem = defaultItem

      ' Selected last, after the group list is filled, because the BindUser call this triggers
      ' reads cboUserGroup.
      cboUser.SelectedIndex = 0
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserAdmin FillUserCombo", eErrorLevel.Medium, "", False)
    Finally
      If Not dr Is Nothing Then
        If Not dr.IsClosed Then dr.Close()
      End If
      SystemFunctions.Hourglass(False)
    End Try
  End Sub

  ''' <summary>
  ''' Shows the user chosen in cboUser. Every detail control and tree check is cleared first. For an
  ''' existing user each tagged control is then filled from the PM_User column named by its Tag, and
  ''' a node is checked for each allowed permission row, with the row's UserPermissionID stored in
  ''' the node's ID. SaveUser relies on those IDs: 0 means insert, while a value above 0 means
  ''' update or delete that row.
  ''' </summary>
  Private Sub BindUser()
    Dim ctl As Control
    Dim cbo As RentaRio.FlatComboBox
    Dim chk As CheckBox
    Dim node As SystemClasses.TreeNodeID
    Dim txt As TextBox
    Dim dr As SqlDataReader
    Dim cmd As SqlCommand
    Dim tv As TreeView
    Dim i As Long
    Dim item As RentaRio.FlatComboBoxItem

    blnBinding = True

    ' Everything is cleared first, so a new user, or a read that fails, shows nothing from the
    ' previous user.
    For Each ctl In grpDetails.Controls
      If TypeOf ctl Is TextBox Then
        txt = CType(ctl, TextBox)
        txt.Text = ""
      ElseIf TypeOf ctl Is CheckBox Then
        chk = CType(ctl, CheckBox)
        chk.Checked = False
      ElseIf TypeOf ctl Is RentaRio.FlatComboBox Then
        cbo = CType(ctl, RentaRio.FlatComboBox)
        cbo.SelectedIndex = -1
      End If
    Next

    ' Trees are collapsed before checks are set; without blnBinding, tv_AfterCheck would tick all
    ' children of each collapsed parent checked below.
    tvPermissions.CollapseAll()
    For Each node In tvPermissions.Nodes
      node.ClearChildNodes()
    Next
    tvKiosk.CollapseAll()
    For Each node In tvKiosk.Nodes
      node.ClearChildNodes()
    Next
    For Each node In tvNotifications.Nodes
      node.ClearChildNodes()
    Next

    ' An ID of 0 or less is the new-user entry, and its user level defaults to the first entry.
    If cboUser.ID() <= 0 Then
      UserID = 0
      cboUserLevel.SelectedIndex = 0
    Else
      UserID = CLng(cboUser.SelectedItem.ID)
    End If

    If UserID <> 0 Then
      dr = Nothing
      Try
        ' Each control's Tag names its PM_User column, so giving a control in grpDetails a Tag is
        ' enough for it to be loaded here and saved by SaveUser.
        SystemGlobals.SQL = "SELECT * FROM PM_User WHERE (UserID = " & UserID & ")"
        cmd = New SqlCommand(SystemGlobals.SQL, Common.SystemGlobals.PMdb.cnn)
        dr = cmd.ExecuteReader()
        dr.Read()

        For Each ctl In grpDetails.Controls
          If ctl.Tag <> "" Then
            If TypeOf ctl Is TextBox Then
              txt = CType(ctl, TextBox)
              ' The password column is stored encrypted and is decrypted with the shared key for
              ' display; a null password leaves the box empty.
              If txt.Tag = "Password" Then
                If Not SystemFunctions.IsNull(dr(txt.Tag)) Then
                  txt.Text = "" & Common.SystemGlobals.enc.DecryptW(Common.SystemGlobals.encPassword, dr(txt.Tag))
                End If
              Else
                txt.Text = "" & dr(txt.Tag)
              End If
            ElseIf TypeOf ctl Is CheckBox Then
              chk = CType(ctl, CheckBox)
              chk.Checked = dr(chk.Tag)
            ElseIf TypeOf ctl Is RentaRio.FlatComboBox Then
              cbo = CType(ctl, RentaRio.FlatComboBox)
              ' For a null column, the PMLocaleID and ParentUserID combos go to index 0, the
              ' default item; other combos get no selection. SaveUser writes either case back as
              ' null.
              If SystemFunctions.IsNull(dr(cbo.Tag)) Then
                cbo.Text = ""
                Select Case cbo.Tag.ToString
                  Case "PMLocaleID", "ParentUserID"
                    cbo.SelectedIndex = 0
                  Case Else
                    cbo.SelectedIndex = -1
                End Select
              Else
                ' Otherwise the item whose ID equals the column value is selected; if none
                ' matches, the combo keeps its cleared selection.
                For i = 0 To cbo.Items.Count - 1
                  item = CType(cbo.Items(CInt(i)), RentaRio.FlatComboBoxItem)
                  If item.ID = dr(cbo.Tag) Then
                    cbo.SelectedItem = item
                    Exit For
                  End If
                Next
              End If
            End If
          End If
        Next
        dr.Close()

        ' Only rows with PermissionAllow = 1 are read, so a stored refusal shows as an unchecked
        ' node.
        SystemGlobals.SQL = "SELECT * FROM PM_UserPermissions WHERE (UserID = @UserID AND PermissionAllow = 1)"
        cmd = New SqlCommand(SystemGlobals.SQL, Common.SystemGlobals.PMdb.cnn)
        ' When a group is chosen, the group's rights are shown in place of the user's own.
        If cboUserGroup.ID() > 0 Then
          cmd.Parameters.AddWithValue("@UserID", cboUserGroup.ID())
        Else
          cmd.Parameters.AddWithValue("@UserID", UserID)
        End If
        dr = cmd.ExecuteReader()
        While dr.Read()
          ' PermissionType picks the tree: 2 and 21 to 23 go to tvKiosk, and 0, 1 and 11 to 13 go
          ' to tvPermissions. Any other type, including notification type 10, is skipped here and
          ' read by the later query.
          Select Case CInt(dr("PermissionType"))
            Case 2, 21, 22, 23
              tv = tvKiosk
            Case 0, 1, 11, 12, 13
              tv = tvPermissions
            Case Else
              Continue While
          End Select

          With tv
            ' Rows match by tag text: B_, M_ or K_ plus PermissionTitle for the node itself, and
            ' P_ plus PermissionType for a permission child. For example, a row of type 12 with
            ' title 7 checks the child tagged P_12 under the node tagged M_7.
            For Each node In .Nodes
              Select Case CInt(dr("PermissionType"))
                Case 0
                  If node.Tag = "B_" & dr("PermissionTitle") Then
                    node.Checked = True
                    node.ID = CInt(dr("UserPermissionID"))
                    Exit For
                  End If
                ' A menu row can match a menu node or one of its sub-items, so both levels are
                ' searched.
                Case 1
                  If node.Nodes.Count > 0 Then
                    For Each menuNode As SystemClasses.TreeNodeID In node.Nodes
                      If menuNode.Tag = "M_" & dr("PermissionTitle") Then
                        menuNode.Checked = True
                        menuNode.ID = CInt(dr("UserPermissionID"))
                        Exit For
                      End If
                      If menuNode.Nodes.Count > 0 Then
                        For Each subNode As SystemClasses.TreeNodeID In menuNode.Nodes
                          If subNode.Tag = "M_" & dr("PermissionTitle") Then
                            subNode.Checked = True
                            subNode.ID = CInt(dr("UserPermissionID"))
                            Exit For
                          End If
                        Next
                      End If
                    Next
                  End If
                ' Permission children sit either under a sub-item (tagged M_) or directly under a
                ' menu node. The first branch looks one level deeper under the matching sub-item.
                ' The second checks the child when its parent menu's tag carries the title.
                Case 11, 12, 13
                  If node.Nodes.Count > 0 Then
                    For Each menuNode As SystemClasses.TreeNodeID In node.Nodes
                      If menuNode.Nodes.Count > 0 Then
                        For Each subNode As SystemClasses.TreeNodeID In menuNode.Nodes
                          If subNode.Tag.ToString.StartsWith("M") Then
                            If subNode.Tag = "M_" & dr("PermissionTitle") And subNode.Nodes.Count > 0 Then
                              For Each permNode As SystemClasses.TreeNodeID In subNode.Nodes
                                If permNode.Tag = "P_" & dr("PermissionType") Then
                                  permNode.Checked = True
                                  permNode.ID = CInt(dr("UserPermissionID"))
                                  Exit For
                                End If
                              Next
                            End If
                          Else
                            If menuNode.Tag = "M_" & dr("PermissionTitle") And subNode.Tag = "P_" & dr("PermissionType") Then
                              subNode.Checked = True
                              subNode.ID = CInt(dr("UserPermissionID"))
                              Exit For
                            End If
                          End If
                        Next
                      End If
                    Next
                  End If
                Case 2
                  If node.Tag = "K_" & dr("PermissionTitle") Then
                    node.Checked = True
                    node.ID = CInt(dr("UserPermissionID"))
                    Exit For
                  End If
                ' The row's kiosk is found by its K_ tag, then the child with the row's type is
                ' checked. The outer loop stops once that kiosk is handled.
                Case 21, 22, 23
                  If node.Tag = "K_" & dr("PermissionTitle") And node.Nodes.Count > 0 Then
                    For Each permNode As SystemClasses.TreeNodeID In node.Nodes
                      If permNode.Tag = "P_" & dr("PermissionType") Then
                        permNode.Checked = True
                        permNode.ID = CInt(dr("UserPermissionID"))
                        Exit For
                      End If
                    Next
                    Exit For
                  End If
              End Select
            Next
          End With
        End While
        dr.Close()

        ' The group's row IDs are not kept on the nodes, so saving this user never changes the
        ' group's own rows.
        If cboUserGroup.ID() > 0 Then
          ResetNodeIDs(tvPermissions.Nodes)
          ResetNodeIDs(tvKiosk.Nodes)
        End If

        ' Notification rows are read for the user itself even when a group is chosen, and only
        ' allowed rows check a node.
        SystemGlobals.SQL = "SELECT * FROM PM_UserPermissions WHERE (UserID = @UserID AND PermissionType = 10)"
        cmd = New SqlCommand(SystemGlobals.SQL, Common.SystemGlobals.PMdb.cnn)
        cmd.Parameters.AddWithValue("@UserID", UserID)
        dr = cmd.ExecuteReader()
        While dr.Read()
          With tvNotifications
            If dr("PermissionAllow") = True Then
              For Each node In .Nodes
                If node.Tag = "N_" & dr("PermissionTitle") Then
                  node.Checked = True
                  node.ID = CInt(dr("UserPermissionID"))
                  Exit For
                End If
              Next
            End If
          End With
        End While
      Catch ex As SqlException
        Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserAdmin BindUser SqlException", eErrorLevel.Medium, "", False)
      Catch ex As Exception
        Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserAdmin BindUser", eErrorLevel.Low, "", False)
      Finally
        If Not dr Is Nothing Then
          If Not dr.IsClosed Then dr.Close()
        End If
      End Try
    End If

    ' Reached after a logged error too, since both catches swallow the exception, so tv_AfterCheck
    ' works again.
    blnBinding = False
  End Sub

  ''' <summary>
  ''' Fills the user-level combo in ListIndex order, with captions read through each row's
  ''' ResourceID. It then fills the locale combo and puts a default item with ID 0 first. BindUser
  ''' selects that item for a null PMLocaleID, and SaveUser stores it as null.
  ''' </summary>
  Private Function FillCombos() As Boolean
    Dim dr As SqlDataReader = Nothing
    Dim item As RentaRio.FlatComboBoxItem
    Dim strSQL As String

    Try
      SystemFunctions.Hourglass(True)
      strSQL = "SELECT UserLevelID, ResourceID FROM APP_UserLevel ORDER BY ListIndex ASC"
      dr = Common.SystemGlobals.PMdb.OpenDataReader(strSQL)
      With cboUserLevel
        .BeginUpdate()
        .Items.Clear()
        While dr.Read()
          item = New RentaRio.FlatComboBoxItem(Common.SystemGlobals.myCaptions.ReadCaption(CStr(dr("ResourceID"))), "", "", "", CInt(dr("UserLevelID")))
          .Items.Add(item)
        End While
        .EndUpdate()
      End With
      dr.Close()

      strSQL = "SELECT PMLocaleID, Description FROM APP_CountryLocales ORDER BY Description"
      SystemFunctions.FillComboSQL(cboLocale, strSQL, False, 0)
      item = New RentaRio.FlatComboBoxItem(Common.SystemGlobals.myCaptions.ReadCaption("C_0156"), "", "", "", 0)
      cboLocale.Items.Insert(0, item)
      cboLocale.SelectedItem = item
    Catch ex As SqlException
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserAdmin FillCombos SqlException", eErrorLevel.Low, "", False)
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserAdmin FillCombos", eErrorLevel.Low, "", False)
    Finally
      If Not dr Is Nothing Then
        If Not dr.IsClosed Then dr.Close()
      End If
      SystemFunctions.Hourglass(False)
    End Try
  End Function

  ''' <summary>
  ''' Keeps checks consistent when the user clicks. Unchecking a node unchecks its children, and
  ''' checking a collapsed node checks its children; an expanded node's children are left for the
  ''' user to pick. Any checked node also checks its ancestors. Setting a child's Checked raises
  ''' AfterCheck again for that child, so the change spreads down the subtree. tvNotifications is
  ''' not handled here.
  ''' </summary>
  Private Sub tv_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvKiosk.AfterCheck, tvPermissions.AfterCheck
    Dim node As TreeNode

    ' While binding, checks must match the stored rows exactly, so nothing cascades.
    If blnBinding Then
    Else
      node = e.Node
      If node.Nodes.Count > 0 Then
        If Not node.Checked Then
          For i As Integer = 0 To node.Nodes.Count - 1
            node.Nodes(i).Checked = False
          Next
        Else
          If Not node.IsExpanded Then
            For i As Integer = 0 To node.Nodes.Count - 1
              node.Nodes(i).Checked = True
            Next
          End If
        End If
      End If
      ' Ancestors are checked too, because SaveUser reaches a child's permission only through a
      ' checked parent.
      If node.Checked Then SelectParentNodes(node)
    End If
  End Sub

  ''' <summary>
  ''' Walks up from n and checks each ancestor, stopping at the first that is already checked.
  ''' Setting Checked also raises AfterCheck for that parent, which starts this walk again from
  ''' there.
  ''' </summary>
  Private Sub SelectParentNodes(ByVal n As TreeNode)
    Dim parentNode As TreeNode

    If Not n.Parent Is Nothing Then
      parentNode = n.Parent
      If Not parentNode.Checked Then
        parentNode.Checked = True
        SelectParentNodes(parentNode)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Validates and saves the form. Full name is required, and so is user name while its box is
  ''' enabled. A non-empty PIN or Windows user must not belong to another user, and a user level
  ''' must be chosen. Each failed check shows a message, focuses the field and writes nothing. After
  ''' that the user row is written, the permission rows are brought in line with the trees, a
  ''' confirmation is shown and the list reloads.
  ''' </summary>
  Private Sub SaveUser()
    Dim cmd As SqlCommand
    Dim dr As SqlDataReader
    Dim strSQL As String

    If Trim(txtFullName.Text) = "" Then
      MessageBox.Show(Common.SystemGlobals.myCaptions.ReadCaption("MSG_0003"), SystemGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Hand)
      txtFullName.Focus()
    ElseIf Trim(txtUserName.Text) = "" And txtUserName.Enabled Then
      MessageBox.Show(Common.SystemGlobals.myCaptions.ReadCaption("MSG_0004"), SystemGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Hand)
      txtUserName.Focus()
    Else
      If Trim(txtPIN.Text) <> "" Then
        ' UserID <> @UserID leaves out the edited user's own row; for a new user UserID is 0, so
        ' only a row with ID 0 would be left out.
        strSQL = "SELECT UserID FROM PM_User WHERE (PIN = @PIN) AND (UserID <> @UserID)"
        cmd = New SqlCommand(strSQL, Common.SystemGlobals.PMdb.cnn)
        cmd.Parameters.AddWithValue("@PIN", Trim(txtPIN.Text))
        cmd.Parameters.AddWithValue("@UserID", UserID)
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
          dr.Close()
          MessageBox.Show(Common.SystemGlobals.myCaptions.ReadCaption("MSG_0009"), SystemGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Hand)
          txtPIN.Focus()
          Exit Sub
        End If
        dr.Close()
      End If

      If Trim(txtWindowsUser.Text) <> "" Then
        strSQL = "SELECT UserID FROM PM_User WHERE (WindowsUser = @WindowsUser) AND (UserID <> @UserID)"
        cmd = New SqlCommand(strSQL, Common.SystemGlobals.PMdb.cnn)
        cmd.Parameters.AddWithValue("@WindowsUser", Trim(txtWindowsUser.Text))
        cmd.Parameters.AddWithValue("@UserID", UserID)
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
          dr.Close()
          MessageBox.Show(Common.SystemGlobals.myCaptions.ReadCaption("MSG_0086"), SystemGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Hand)
          txtWindowsUser.Focus()
          Exit Sub
        End If
        dr.Close()
      End If

      If cboUserLevel.SelectedIndex = -1 Then
        MessageBox.Show(Common.SystemGlobals.myCaptions.ReadCaption("MSG_0103"), SystemGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Hand)
        cboUserLevel.Focus()
      Else
        Try
          Dim cols As New clsColumnList("PM_User")
          Dim strField As String
          Dim intTitle As Integer
          Dim blnGroupMember As Boolean = False

          ' Each tagged control gives one column value named by its Tag: blank text becomes null,
          ' the password is stored encrypted, a check box becomes 1 or 0, and a combo gives its
          ' selected item's ID.
          For Each ctl As Control In grpDetails.Controls
            If ctl.Tag <> "" Then
              strField = CStr(ctl.Tag)
              If TypeOf ctl Is TextBox Then
                Dim txt As TextBox = CType(ctl, TextBox)
                If Trim(txt.Text) = "" Then
                  cols.AddFieldValue(strField, DBNull.Value, False)
                Else
                  Select Case txt.Tag.ToString
                    Case "Password"
                      cols.AddFieldValue(strField, Common.SystemGlobals.enc.EncryptW(Common.SystemGlobals.encPassword, txt.Text), False)
                    Case Else
                      cols.AddFieldValue(strField, txt.Text, True)
                  End Select
                End If
              ElseIf TypeOf ctl Is CheckBox Then
                Dim chk As CheckBox = CType(ctl, CheckBox)
                If chk.Checked Then
                  cols.AddFieldValue(strField, 1, False)
                Else
                  cols.AddFieldValue(strField, 0, False)
                End If
              ElseIf TypeOf ctl Is RentaRio.FlatComboBox Then
                Dim cbo As RentaRio.FlatComboBox = CType(ctl, RentaRio.FlatComboBox)
                Select Case cbo.Tag.ToString
                  ' For these two combos index 0 is the default item, so index 0 or no selection
                  ' is stored as null, and BindUser maps null back to index 0.
                  Case "PMLocaleID", "ParentUserID"
                    If cbo.SelectedIndex <= 0 Then
                      cols.AddFieldValue(strField, DBNull.Value, False)
                    Else
                      cols.AddFieldValue(strField, cbo.SelectedItem.ID, False)
                    End If
                  Case Else
                    If cbo.SelectedIndex <> -1 Then
                      cols.AddFieldValue(strField, cbo.SelectedItem.ID, False)
                    Else
                      cols.AddFieldValue(strField, DBNull.Value, False)
                    End If
                End Select
              End If
            End If
          Next

          If UserID <> 0 Then
            SystemGlobals.SQL = cols.BuildUpdateCommand("UserID = " & UserID, True)
            cmd = New SqlCommand(SystemGlobals.SQL, Common.SystemGlobals.PMdb.cnn)
            cmd.ExecuteNonQuery()
          End If

          If UserID = 0 Then
            ' The new user is inserted here, and the permission rows below are written against the
            ' ID of the inserted row.
            UserID = cols.ExecuteAppend(Common.SystemGlobals.PMdb.cnn, "UserID")
          Else
            ' A group member's own tree rows are all deleted and the tree walk below is skipped,
            ' so only notification rows of type 10 stay and are saved. For a new user this branch
            ' is not taken, so whatever the trees hold is saved as that user's own rows.
            If cboUserGroup.ID() > 0 Then
              SystemGlobals.SQL = "DELETE FROM PM_UserPermissions WHERE (UserID = @UserID) AND (PermissionType <> 10)"
              cmd = New SqlCommand(SystemGlobals.SQL, Common.SystemGlobals.PMdb.cnn)
              cmd.Parameters.AddWithValue("@UserID", UserID)
              cmd.ExecuteNonQuery()
              blnGroupMember = True
            End If
          End If

          ' A checked node is saved through SaveUserPermission, which updates the row named by the
          ' node's ID or inserts one when that ID is 0. An unchecked node with an ID above 0 has
          ' its row deleted. Titles come from the tag after its two-character prefix, so tag M_7
          ' gives title 7.
          If Not blnGroupMember Then
            With tvPermissions
              For Each btnNode As SystemClasses.TreeNodeID In .Nodes
                If btnNode.Checked Then
                  If btnNode.Tag Like "B_*" Then
                    intTitle = CInt(Mid(CStr(btnNode.Tag), 3))
                    SaveUserPermission(btnNode.ID, ePermissionType.Button, CStr(intTitle), True)
                    If btnNode.Nodes.Count > 0 Then
                      For Each menuNode As SystemClasses.TreeNodeID In btnNode.Nodes
                        If menuNode.Checked Then
                          intTitle = CInt(Mid(CStr(menuNode.Tag), 3))
                          SaveUserPermission(menuNode.ID, ePermissionType.Menu, CStr(intTitle), True)
                          If menuNode.Nodes.Count > 0 Then
                            For Each subNode As SystemClasses.TreeNodeID In menuNode.Nodes
                              If subNode.Checked Then
                                If subNode.Tag.ToString.StartsWith("P") Then
                                  ' A permission child directly under a menu node takes the menu's
                                  ' title and its own P_ number as type, so P_12 under M_7 saves
                                  ' type 12 with title 7.
                                  Dim intType As Integer = CInt(Mid(CStr(subNode.Tag), 3))
                                  SaveUserPermission(subNode.ID, CType(intType, ePermissionType), CStr(intTitle), True)
                                ElseIf subNode.Tag.ToString.StartsWith("M") Then
                                  intTitle = CInt(Mid(CStr(subNode.Tag), 3))
                                  SaveUserPermission(subNode.ID, ePermissionType.Menu, CStr(intTitle), True)
                                  If subNode.Nodes.Count > 0 Then
                                    For Each permNode As SystemClasses.TreeNodeID In subNode.Nodes
                                      If permNode.Checked Then
                                        If permNode.Tag.ToString.StartsWith("P") Then
                                          Dim intPermType As Integer = CInt(Mid(CStr(permNode.Tag), 3))
                                          SaveUserPermission(permNode.ID, CType(intPermType, ePermissionType), CStr(intTitle), True)
                                        End If
                                      Else
                                        If permNode.ID > 0 Then DeleteUserPermission(permNode.ID)
                                      End If
                                    Next
                                  End If
                                End If
                              Else
                                If subNode.ID > 0 Then DeleteUserPermission(subNode.ID)
                              End If
                            Next
                          End If
                        Else
                          If menuNode.ID > 0 Then DeleteUserPermission(menuNode.ID)
                        End If
                      Next
                    End If
                  End If
                Else
                  ' An unchecked button deletes its own row and those of its menu nodes and their
                  ' direct children, but only when the button itself had a stored row.
                  If btnNode.ID > 0 Then
                    DeleteUserPermission(btnNode.ID)
                    If btnNode.Nodes.Count > 0 Then
                      For Each menuNode As SystemClasses.TreeNodeID In btnNode.Nodes
                        If menuNode.ID > 0 Then DeleteUserPermission(menuNode.ID)
                        If menuNode.Nodes.Count > 0 Then
                          For Each subNode As SystemClasses.TreeNodeID In menuNode.Nodes
                            If subNode.ID > 0 Then DeleteUserPermission(subNode.ID)
                          Next
                        End If
                      Next
                    End If
                  End If
                End If
              Next
            End With

            ' Kiosk rows are built directly. The kiosk node is saved as type 2 with the kiosk ID
            ' as title, and its checked children use their own P_ types with the same title. ID 0
            ' inserts a row; any other ID updates the row with that UserPermissionID.
            With tvKiosk
              For Each kioskNode As SystemClasses.TreeNodeID In .Nodes
                If kioskNode.Checked Then
                  Dim intKioskID As Integer = CInt(Mid(CStr(kioskNode.Tag), 3))
                  Dim kioskCols As New clsColumnList("PM_UserPermissions")
                  kioskCols.AddFieldValue("UserID", UserID, False)
                  kioskCols.AddFieldValue("PermissionType", 2, False)
                  kioskCols.AddFieldValue("PermissionTitle", intKioskID, False)
                  kioskCols.AddFieldValue("PermissionAllow", 1, False)
                  If kioskNode.ID = 0 Then
                    SystemGlobals.SQL = kioskCols.BuildInsertCommand()
                  Else
                    SystemGlobals.SQL = kioskCols.BuildUpdateCommand("UserPermissionID = " & kioskNode.ID, True)
                  End If
                  cmd = New SqlCommand(SystemGlobals.SQL, Common.SystemGlobals.PMdb.cnn)
                  cmd.ExecuteNonQuery()
                  If kioskNode.Nodes.Count > 0 Then
                    For Each permNode As SystemClasses.TreeNodeID In kioskNode.Nodes
                      If permNode.Checked Then
                        kioskCols = New clsColumnList("PM_UserPermissions")
                        kioskCols.AddFieldValue("UserID", UserID, False)
                        Dim intPermType As Integer = CInt(Mid(CStr(permNode.Tag), 3))
                        kioskCols.AddFieldValue("PermissionType", intPermType, False)
                        kioskCols.AddFieldValue("PermissionTitle", intKioskID, False)
                        kioskCols.AddFieldValue("PermissionAllow", 1, False)
                        If permNode.ID = 0 Then
                          ' The new row's ID is stored on the child node, so a later save in the
                          ' same binding updates that row.
                          permNode.ID = kioskCols.ExecuteAppend(Common.SystemGlobals.PMdb.cnn, "UserPermissionID")
                        Else
                          kioskCols.ExecuteUpdate(Common.SystemGlobals.PMdb.cnn, "UserPermissionID = " & permNode.ID, True)
                        End If
                      Else
                        If permNode.ID > 0 Then DeleteUserPermission(permNode.ID)
                      End If
                    Next
                  End If
                Else
                  If kioskNode.ID > 0 Then DeleteUserPermission(kioskNode.ID)
                  For Each permNode As SystemClasses.TreeNodeID In kioskNode.Nodes
                    If permNode.ID > 0 Then DeleteUserPermission(permNode.ID)
                  Next
                End If
              Next
            End With
          End If

          ' Notifications are saved for every user, group member or not, as type 10 with the
          ' notification type ID as title.
          With tvNotifications
            For Each notificationNode As SystemClasses.TreeNodeID In .Nodes
              If notificationNode.Checked Then
                Dim intNotificationID As Integer = CInt(Mid(CStr(notificationNode.Tag), 3))
                Dim notificationCols As New clsColumnList("PM_UserPermissions")
                notificationCols.AddFieldValue("UserID", UserID, False)
                notificationCols.AddFieldValue("PermissionType", 10, False)
                notificationCols.AddFieldValue("PermissionTitle", intNotificationID, False)
                notificationCols.AddFieldValue("PermissionAllow", 1, False)
                If notificationNode.ID = 0 Then
                  SystemGlobals.SQL = notificationCols.BuildInsertCommand()
                Else
                  SystemGlobals.SQL = notificationCols.BuildUpdateCommand("UserPermissionID = " & notificationNode.ID, True)
                End If
                cmd = New SqlCommand(SystemGlobals.SQL, Common.SystemGlobals.PMdb.cnn)
                cmd.ExecuteNonQuery()
              Else
                If notificationNode.ID > 0 Then DeleteUserPermission(notificationNode.ID)
              End If
            Next
          End With

          MessageBox.Show(Common.SystemGlobals.myCaptions.ReadCaption("MSG_0005"), SystemGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
          ' Reloading selects the first entry again and rebinds it, which refreshes every node ID
          ' from the database.
          FillUserCombo()
        Catch ex As SqlException
          ' An error in any write is logged here, and the confirmation and reload are skipped;
          ' rows written before it stay.
          Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserAdmin SaveUser SqlException", eErrorLevel.High, "", False)
        Catch ex As Exception
          Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserAdmin SaveUser", eErrorLevel.Medium, "", False)
        End Try
      End If
    End If
  End Sub

  Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
    Common.SystemGlobals.Forms.Remove(Me)
  End Sub

  Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
    SaveUser()
  End Sub

  Private Sub cboUser_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboUser.SelectedIndexChanged
    BindUser()
  End Sub

  ''' <summary>
  ''' Highlights the focused input. sender is typed Object, so BackColor is set through late
  ''' binding.
  ''' </summary>
  Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocale.GotFocus, txtWindowsUser.GotFocus, cboUserGroup.GotFocus, txtFullName.GotFocus, txtUserName.GotFocus, txtPassword.GotFocus, txtPosition.GotFocus, txtEmail.GotFocus, cboUserLevel.GotFocus, txtPIN.GotFocus
    sender.BackColor = Color.Yellow
  End Sub

  Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocale.LostFocus, txtWindowsUser.LostFocus, cboUserGroup.LostFocus, txtFullName.LostFocus, txtUserName.LostFocus, txtPassword.LostFocus, txtPosition.LostFocus, txtEmail.LostFocus, cboUserLevel.LostFocus, txtPIN.LostFocus
    sender.BackColor = SystemColors.Window
  End Sub

  ''' <summary>
  ''' Opening the log tab selects the active-sessions option, and its CheckedChanged handler fills
  ''' the grid. If that option is already checked, no event fires and the grid keeps its rows.
  ''' </summary>
  Private Sub tbcUsers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbcUsers.SelectedIndexChanged
    If tbcUsers.SelectedTab Is tabLogs Then radLogActive.Checked = True
  End Sub

  ''' <summary>
  ''' Fills flexLog from PM_UserLog joined to PM_User in one of three views chosen by the radio
  ''' buttons. These are active sessions, sessions started in the last seven days, and, for users
  ''' not marked as left, the latest version and last login per user, workstation, application and
  ''' Windows user over inactive sessions. The grid is rebuilt from the reader's schema on each
  ''' call.
  ''' </summary>
  Private Sub FillLogGrid()
    Dim dr As SqlDataReader = Nothing
    Dim cmd As SqlCommand
    Dim strSQL As String
    Dim i As Integer
    Dim row As C1.Win.C1FlexGrid.Row

    Try
      SystemFunctions.Hourglass(True)
      If radLogActive.Checked Then
        strSQL = "SELECT PM_User.FullName AS [PM User], PM_UserLog.WindowsUser AS [Windows user], PM_UserLog.Workstation, PM_UserLog.AppName AS Application, PM_UserLog.AppVersion AS Version, PM_UserLog.LoggedIn AS [Logged in] FROM PM_UserLog INNER JOIN PM_User ON PM_UserLog.UserID = PM_User.UserID WHERE (PM_UserLog.Active = 1) ORDER BY PM_UserLog.LoggedIn"
      ElseIf radLogRecent.Checked Then
        strSQL = "SELECT PM_User.FullName AS [PM User], PM_UserLog.WindowsUser AS [Windows user], PM_UserLog.Workstation, PM_UserLog.AppName AS Application, PM_UserLog.AppVersion AS Version, PM_UserLog.LoggedIn AS [Logged in], PM_UserLog.LoggedOut AS [Logged out], PM_UserLog.Active, PM_UserLog.Terminate AS Terminated FROM PM_UserLog INNER JOIN PM_User ON PM_UserLog.UserID = PM_User.UserID WHERE (PM_UserLog.LoggedIn >= DATEADD(day, - 7, GETDATE())) ORDER BY PM_UserLog.LoggedIn DESC"
      Else
        strSQL = "SELECT PM_User.FullName AS [PM User], PM_UserLog.WindowsUser AS [Windows User], PM_UserLog.Workstation, PM_UserLog.AppName AS Application, MAX(PM_UserLog.AppVersion) AS [Latest version], MAX(PM_UserLog.LoggedIn) AS [Last logged in] FROM PM_UserLog INNER JOIN PM_User ON PM_UserLog.UserID = PM_User.UserID WHERE (PM_User.LeftCompany = 0) AND (PM_UserLog.Active = 0) GROUP BY PM_User.FullName, PM_UserLog.Workstation, PM_UserLog.AppName, PM_UserLog.WindowsUser ORDER BY [PM User], PM_UserLog.Workstation, Application"
      End If
      cmd = New SqlCommand(strSQL, Common.SystemGlobals.PMdb.cnn)
      dr = cmd.ExecuteReader()

      With flexLog
        ' Redraw stays off while rows are added and is turned back on in Finally, even after an
        ' error.
        .Redraw = False
        .Clear()
        .Rows.Count = 0
        .Cols.Count = dr.FieldCount
        ' Row 0 becomes a fixed header with captions looked up from each column alias, and each
        ' column keeps its raw name in UserData.
        row = .Rows.Add()
        For i = 0 To dr.FieldCount - 1
          row(i) = Common.SystemGlobals.myCaptions.ReadDBCaption(dr.GetName(i))
          .Cols(i).UserData = dr.GetName(i)
          Select Case .Cols(i).UserData.ToString
            Case "Active", "Terminated"
              .Cols(i).DataType = GetType(Boolean)
            ' Types are chosen by column alias, so these names must follow the aliases in the
            ' queries above for the columns to be formatted.
            Case "LoggedIn", "LoggedOut", "Logged in", "Logged out", "Last logged in"
              .Cols(i).DataType = GetType(Date)
              .Cols(i).Format = LocalizationFunctions.DateTimeFormat()
          End Select
        Next
        .Rows.Fixed = 1
        If dr.HasRows Then
          While dr.Read()
            row = .Rows.Add()
            For i = 0 To dr.FieldCount - 1
              ' Values are copied cell by cell in the reader's column order, which matches the
              ' header built above.
              row(i) = dr(i)
            Next
          End While
        End If
        .AutoSizeCols()
      End With
    Catch ex As SqlException
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserAdmin FillLogGrid SqlException", eErrorLevel.Low, "", False)
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserAdmin FillLogGrid", eErrorLevel.Low, "", False)
    Finally
      If Not dr Is Nothing Then
        If Not dr.IsClosed Then dr.Close()
      End If
      flexLog.Redraw = True
      SystemFunctions.Hourglass(False)
    End Try
  End Sub

  ''' <summary>
  ''' CheckedChanged is raised by both the option being cleared and the one being chosen, so one
  ''' switch can fill the grid twice.
  ''' </summary>
  Private Sub rad_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radLogRecent.CheckedChanged, radLogActive.CheckedChanged, radLogAll.CheckedChanged
    FillLogGrid()
  End Sub

  Private Sub lnkWindowsUser_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkWindowsUser.LinkClicked
    ' My.User is first set from the current Windows identity, so Name gives that account's name.
    My.User.InitializeWithWindowsUser()
    txtWindowsUser.Text = My.User.Name
  End Sub

  ''' <summary>
  ''' When the record is a group, every detail text box except full name is cleared and disabled,
  ''' and the ParentUserID combo is cleared and disabled. Unchecking enables them again without
  ''' restoring values. Since SaveUser stores blank text as null and asks for a user name only while
  ''' its box is enabled, a group saves with just its name.
  ''' </summary>
  Private Sub chkGroup_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGroup.CheckedChanged
    Dim txt As TextBox
    Dim cbo As RentaRio.FlatComboBox

    Try
      For Each ctl As Control In grpDetails.Controls
        If TypeOf ctl Is TextBox Then
          txt = CType(ctl, TextBox)
          If txt.Tag <> "FullName" Then
            If chkGroup.Checked Then txt.Text = ""
            txt.Enabled = Not chkGroup.Checked
          End If
        ElseIf TypeOf ctl Is RentaRio.FlatComboBox Then
          cbo = CType(ctl, RentaRio.FlatComboBox)
          If cbo.Tag = "ParentUserID" Then
            If chkGroup.Checked Then SystemFunctions.ClearCombo(cbo, False)
            cbo.Enabled = Not chkGroup.Checked
          End If
        End If
      Next
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserAdmin chkGroup_CheckedChanged", eErrorLevel.Low, "", False)
    End Try
  End Sub

  ''' <summary>
  ''' Choosing a real group, at an index past the default item, locks level, locale and both
  ''' permission trees, because a member's rights are shown from the group and the member's own tree
  ''' rows are deleted on save. The notifications tree stays editable.
  ''' </summary>
  Private Sub cboUserGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboUserGroup.SelectedIndexChanged
    Try
      Dim blnGroupSelected As Boolean = cboUserGroup.SelectedIndex > 0
      cboUserLevel.Enabled = Not blnGroupSelected
      cboLocale.Enabled = Not blnGroupSelected
      tvPermissions.Enabled = Not blnGroupSelected
      tvKiosk.Enabled = Not blnGroupSelected
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserAdmin cboUserGroup_SelectedIndexChanged", eErrorLevel.Low, "", False)
    End Try
  End Sub

  ''' <summary>
  ''' Inserts when pPermissionID is 0, otherwise updates that row, and returns the row's ID. It
  ''' returns 0 when UserID is 0. An error is logged and raised again.
  ''' </summary>
  Private Function SaveUserPermission(ByVal pPermissionID As Integer, ByVal pType As ePermissionType, ByVal pTitle As String, Optional ByVal pAllow As Boolean = True) As Integer
    Dim cols As clsColumnList

    Try
      ' A new user must be inserted first; SaveUser sets UserID before it calls this.
      If UserID = 0 Then Exit Function
      cols = New clsColumnList("PM_UserPermissions")
      cols.AddFieldValue("UserID", UserID, False)
      cols.AddFieldValue("PermissionType", CInt(pType), False)
      cols.AddFieldValue("PermissionTitle", pTitle, False)
      cols.AddFieldValue("PermissionAllow", IIf(pAllow, 1, 0), False)
      If pPermissionID = 0 Then
        pPermissionID = cols.ExecuteAppend(Common.SystemGlobals.PMdb.cnn, "UserPermissionID")
      Else
        cols.ExecuteUpdate(Common.SystemGlobals.PMdb.cnn, "UserPermissionID = " & pPermissionID, True)
      End If
      Return pPermissionID
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserAdmin SaveUserPermission", eErrorLevel.Medium, "", False)
      ' Rethrowing stops the rest of SaveUser's writes, and its catch logs the error again.
      Throw
    End Try
  End Function

  ''' <summary>
  ''' Deletes one permission row by its ID. Errors are logged but not raised, so the save carries on
  ''' past a failed delete.
  ''' </summary>
  Private Sub DeleteUserPermission(ByVal pUserPermissionID As Integer)
    Try
      Dim cmd As SqlCommand
      Dim strSQL As String = "DELETE FROM PM_UserPermissions WHERE (UserPermissionID = @UserPermissionID)"
      cmd = New SqlCommand(strSQL, Common.SystemGlobals.PMdb.cnn)
      cmd.Parameters.AddWithValue("@UserPermissionID", pUserPermissionID)
      cmd.ExecuteNonQuery()
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserAdmin DeleteUserPermission", eErrorLevel.Low, "", False)
    End Try
  End Sub

  ''' <summary>
  ''' Sets ID to 0 on every node at every depth by recursing into children; afterwards each checked
  ''' node counts as unsaved.
  ''' </summary>
  Private Sub ResetNodeIDs(ByVal nodes As TreeNodeCollection)
    For Each n As SystemClasses.TreeNodeID In nodes
      n.ID = 0
      ResetNodeIDs(n.Nodes)
    Next
  End Sub

End Class

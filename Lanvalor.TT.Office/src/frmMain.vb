' Builds and runs the application's maximised MDI main window. On load it registers the window,
' toolbar and status bar with the shared forms helper and fills the status panels. It then reads
' the licensed modules and builds the toolbar and menus from database rows, applies the user's
' permissions, and adds a report server entry when one is configured. Menu clicks run built-in
' actions or open screens described by each item's tag. Closing asks for confirmation unless
' ForceClose is set, then signs out and releases the connection and settings.
Option Explicit On

Imports System.Data.SqlClient
Imports Lanvalor.TT.Common.SystemClasses
Imports Lanvalor.TT.Common

Public Class frmMain

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
  End Sub

  ''' <summary>
  ''' Configuration reader used for the report server URL, folder and page base.
  ''' </summary>
  Private conf As New Common.clsConfig

  ''' <summary>
  ''' When True, the close confirmation is skipped; it is set when the window closes itself because
  ''' of the licence or the session.
  ''' </summary>
  Private ForceClose As Boolean = False
  ''' <summary>
  ''' Set in LoadModules when a PM licence row exists but the module is not installed; while True,
  ''' every menu row is loaded whatever its module.
  ''' </summary>
  Private ShellModuleExpired As Boolean = False

  ''' <summary>
  ''' Holds the settings dialog while it is open, so a second help request during the modal dialog
  ''' does not open another one.
  ''' </summary>
  Dim settings As frmSettings = Nothing

  Private Sub frmMain_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
    If settings Is Nothing Then
      settings = New frmSettings()
      settings.ShowDialog()
      settings = Nothing
    End If
  End Sub

  ''' <summary>
  ''' While True, ResizeBackgroundImage returns without work; Load clears it only after modules and
  ''' permissions are loaded.
  ''' </summary>
  Private blnIsLoading As Boolean = True

  ''' <summary>
  ''' The order matters: AppToolStrip must be set before LoadPermissions, which walks that strip,
  ''' and blnIsLoading must be cleared before ResizeBackgroundImage, or that call does nothing.
  ''' </summary>
  Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      blnIsLoading = True

      Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

      Common.SystemGlobals.Forms.SetMDIForm(Me)
      Common.SystemGlobals.Forms.AppToolStrip = tsMain
      Common.SystemGlobals.Forms.AppStatusBar = sBar

      Me.Text &= " [" & Common.SystemGlobals.PMdb.Server & "]"

      ' Caption 1 or 2 is chosen by whether the shared connection is open, followed by
      ' server.database.
      If Common.SystemGlobals.PMdb.cnn.State = ConnectionState.Open Then
        sBar.Panels(0).Text = myCaptions.ReadCaption(CStr(1)) & " " & Common.SystemGlobals.PMdb.Server & "." & Common.SystemGlobals.PMdb.Database
      Else
        sBar.Panels(0).Text = myCaptions.ReadCaption(CStr(2)) & " " & Common.SystemGlobals.PMdb.Server & "." & Common.SystemGlobals.PMdb.Database
      End If

      sBar.Panels(1).Text = myCaptions.ReadCaption(CStr(3)) & " " & Environment.MachineName
      sBar.Panels(2).Text = myCaptions.ReadCaption(CStr(4)) & " " & myVersion.Major & "." & myVersion.Minor & "." & myVersion.Build & ", rev: " & myVersion.Revision

      sBar.Panels(3).Text = Common.SystemGlobals.gCurrentCulture.DisplayName

      ' An unset option reads as Nothing, so True is stored as the default before it is read.
      If Common.SystemGlobals.mySettings.OptionValue("ShowStatusBar") = Nothing Then Common.SystemGlobals.mySettings.OptionValue("ShowStatusBar") = True

      sBar.Visible = CBool(Common.SystemGlobals.mySettings.OptionValue("ShowStatusBar"))

      LoadModules()
      LoadPermissions()

      blnIsLoading = False

      ResizeBackgroundImage()

      LoadReportingServices()

      ' The start page is off by default and is only shown when the PM module is installed.
      If Common.SystemGlobals.mySettings.OptionValue("ShowStartPage") = Nothing Then Common.SystemGlobals.mySettings.OptionValue("ShowStartPage") = False

      If Common.SystemGlobals.myModules.ModuleInstalled(eModule.PMModule) Then
        If CBool(Common.SystemGlobals.mySettings.OptionValue("ShowStartPage")) Then Common.SystemGlobals.Forms.Add(frmStartup, Me)
      End If

    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain_Load", eErrorLevel.CriticalError)
    End Try
  End Sub

  ' The startup action opens its screen once the main window is shown at its size: under Mono a screen docked
  ' into the MDI area before then keeps its hidden bottom-anchored panels below the grown window's edge.
  Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
    Try
      If Not SystemFunctions.IsNull(Common.SystemGlobals.gStartupAction) Then
        ' The action has three fields separated by ";": "X;frmFoo;True" becomes Show("frmFoo",
        ' True, "X", ""), so fields two and three come first and field one is passed third.
        Dim dta() As String = Common.SystemGlobals.gStartupAction.Split(CChar(";"))
        If dta.Length = 3 Then
          ' The rights of the menu row that holds this action, as a click on that row loads them.
          Dim cmdMenu As New SqlCommand("SELECT MenuID FROM VW_Menu WHERE MenuAction = @Action", Common.SystemGlobals.PMdb.cnn)
          cmdMenu.Parameters.AddWithValue("@Action", Common.SystemGlobals.gStartupAction)
          ' A missing menu row makes ExecuteScalar return null, which NullToZero turns into menu
          ' ID 0 for the permission load.
          UserGlobals.LoadFormPermissions(eApplication.PMOffice, CInt(SystemFunctions.NullToZero(cmdMenu.ExecuteScalar())))
          Common.SystemGlobals.Forms.Show(dta(1), CBool(dta(2)), dta(0), "")
        Else
          Common.SystemGlobals.ErrLog.WriteToErrLog(Nothing, "frmMain_Shown", eErrorLevel.Warning, "Invalid startup action: " & Common.SystemGlobals.gStartupAction)
        End If
      End If

    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain_Shown", eErrorLevel.CriticalError)
    End Try
  End Sub

  Private Sub ResizeBackgroundImage()
    Try
      ' Returns at once during Load, because the option and image are only applied after loading.
      If blnIsLoading Then Return

      If Common.SystemGlobals.mySettings.OptionValue("BackgroundImage") = Nothing Then Common.SystemGlobals.mySettings.OptionValue("BackgroundImage") = True

      If Not CBool(Common.SystemGlobals.mySettings.OptionValue("BackgroundImage")) Then
        Me.BackgroundImage = Nothing
      Else
        ' The picture box image is only assigned when no background is set yet, so an image
        ' already on the form is kept.
        If Me.BackgroundImage Is Nothing Then
          Me.BackgroundImage = Me.picBackground.Image
          Me.BackgroundImageLayout = ImageLayout.Stretch
        End If
      End If

      picBackground.Invalidate()
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain ResizeBackgroundImage", eErrorLevel.Warning)
    End Try
  End Sub

  Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

    ' Answering No keeps the window open; when ForceClose is True the question is never asked.
    If Not ForceClose AndAlso (MessageBox.Show(Common.SystemGlobals.myCaptions.ReadCaption("MSG_0002"), SystemGlobals.MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.No) Then
      e.Cancel = True
      Exit Sub
    End If

    ' Child screens are closed before sign-out, so they shut down while the session is still
    ' active.
    Common.SystemGlobals.Forms.CloseAll()

    LoginFunctions.SignOut()

  End Sub

  Private Sub frmMain_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    ' Settings are closed before Backup is called, and Application.Exit then ends the process even
    ' if other forms remain.
    If Common.SystemGlobals.PMdb.cnn.State = ConnectionState.Open Then Common.SystemGlobals.PMdb.cnn.Close()
    Common.SystemGlobals.mySettings.Close()
    Common.SystemGlobals.mySettings.Backup()
    Application.Exit()
  End Sub

  ''' <summary>
  ''' Runs in two passes over the shared connection: the licence rows from APP_Settings, then the
  ''' menu rows from VW_Menu in MenuIndex order, each turned into a toolbar button or drop-down item
  ''' with its ID, tag and caption.
  ''' </summary>
  Private Sub LoadModules()
    Dim cmd As SqlCommand
    Dim dr As SqlDataReader = Nothing
    Dim sSQL As String
    Dim moduleDD As ToolStripDropDownButtonID
    Dim moduleMI As ToolStripMenuItemID, subModuleMI As ToolStripMenuItemID
    Dim licModule As PMModule
    Dim sActionString As String
    Dim expDays As Integer
    Dim i As Integer

    Try
      ' Caption 8 shows in the panel while loading; the panel is cleared after the Try block, so
      ' it is also cleared when an error is logged.
      sBarPanel4.Text = myCaptions.ReadCaption(CStr(8))

      ' myModules is replaced, so every earlier licence list is dropped before the rows are read.
      myModules = New clsLoadedModules
      sSQL = "SELECT * FROM APP_Settings"
      'Load modules that customer has installed
      cmd = New SqlCommand(sSQL, Common.SystemGlobals.PMdb.cnn)
      dr = cmd.ExecuteReader
      myModules.FillFromDataReader(dr)

      ShellModuleExpired = False

      For Each licModule In myModules
        If licModule.ModuleID = eModule.PMModule Then
          ' A PM licence row that does not count as installed is treated as shell-only: the user
          ' is warned and ShellModuleExpired opens up all menu rows.
          If Not myModules.ModuleInstalled(eModule.PMModule) Then
            ' Can only have a Shell License
            MsgBox(String.Concat(MyApp, " has expired!", vbCrLf, CStr(licModule.ExpiryDate)), MsgBoxStyle.Critical, MyApp)
            ShellModuleExpired = True
          Else
            ' Days from today to expiry; a value below 14 adds the warning to the title, so an
            ' expiry 10 days away shows "10 days" and one already past shows a negative count.
            expDays = CInt(DateDiff(DateInterval.Day, Now.Date, licModule.ExpiryDate))
            If expDays < 14 Then
              Me.Text &= "  ***Product Expires in " & CStr(expDays) & " days***"
            End If

            ' Ensure we are not over the top with active users
            If licModule.NoUsers > 0 Then
              i = GetActiveUserCount()
              If i > licModule.NoUsers Then
                MsgBox(String.Concat("Maximum number of licensed users has been exceeded!", vbCrLf, CStr(i), "/", CStr(licModule.NoUsers)), MsgBoxStyle.Critical, MyApp)

                ForceClose = True
                Me.Close()
              End If
            End If
          End If
        End If
      Next


      ' Load menu system
      sSQL = "SELECT * FROM VW_Menu ORDER BY MenuIndex"

      cmd = New SqlCommand(sSQL, Common.SystemGlobals.PMdb.cnn)
      dr = cmd.ExecuteReader
      If dr.HasRows Then
        Do While dr.Read
          ' The row's module name is wrapped in a PMModule only to get its ModuleID for the
          ' installed check.
          licModule = New PMModule(CStr(dr("ModuleName")), True)

          If myModules.ModuleInstalled(licModule.ModuleID) Or ShellModuleExpired Then
            ' A row with no parent becomes a toolbar button followed by a separator; its click
            ' goes to ButtonAction, which only handles "Exit".
            If SystemFunctions.IsNull(dr("ParentID")) Then
              moduleDD = New ToolStripDropDownButtonID
              moduleDD.ID = CInt(dr("MenuID"))
              moduleDD.Tag = "" & dr("MenuAction")

              ' The caption for ResourceID is used when it is not empty; otherwise the row's
              ' Description is shown.
              sActionString = String.Concat("", myCaptions.ReadCaption(CStr(dr("ResourceID"))))
              If sActionString = "" Then sActionString = CStr(dr("Description"))

              moduleDD.Text = sActionString
              moduleDD.TextAlign = ContentAlignment.BottomCenter
              ' ImageIndex is passed to the image list's Item as it comes from the row.
              moduleDD.Image = imgToolbar.Images.Item(dr("ImageIndex"))
              moduleDD.TextImageRelation = TextImageRelation.ImageAboveText

              tsMain.Items.Add(moduleDD)
              AddHandler moduleDD.Click, AddressOf ButtonAction

              Dim ToolBarSeperator As New ToolStripSeparator

              tsMain.Items.Add(ToolBarSeperator)
            Else
              ' A child row is first matched against toolbar button IDs, then against the first
              ' level of each button's drop-down, so menus reach at most two levels below a
              ' button.
              Dim blnOK As Boolean = False

              moduleDD = Nothing

              For Each tButton As ToolStripItem In tsMain.Items
                If TypeOf tButton Is ToolStripDropDownButtonID Then
                  moduleDD = CType(tButton, ToolStripDropDownButtonID)

                  If moduleDD.ID = dr("ParentID") Then
                    blnOK = True
                    Exit For
                  End If
                End If
              Next

              If blnOK Then
                If dr("SeperatorBefore") = True Then
                  ' A separator is only added when the drop-down already has items, so a list
                  ' never starts with one.
                  If moduleDD.DropDownItems.Count > 0 Then moduleDD.DropDownItems.Add(New ToolStripSeparator)
                End If

                moduleMI = New ToolStripMenuItemID

                moduleMI.ID = CInt(dr("MenuID"))
                moduleMI.Tag = "" & dr("MenuAction")

                sActionString = String.Concat("", myCaptions.ReadCaption(CStr(dr("ResourceID"))))
                If sActionString = "" Then sActionString = CStr(dr("Description"))

                moduleMI.Text = sActionString
                moduleDD.DropDownItems.Add(moduleMI)
                AddHandler moduleMI.Click, AddressOf MenuAction
              Else
                ' Rows whose parent has not been built by an earlier row are dropped, which is why
                ' the MenuIndex order must list parents before children.
                moduleMI = Nothing

                For Each tButton As ToolStripItem In tsMain.Items
                  If TypeOf tButton Is ToolStripDropDownButtonID Then
                    moduleDD = CType(tButton, ToolStripDropDownButtonID)
                  Else
                    Continue For
                  End If

                  If moduleDD.DropDownItems.Count > 0 Then
                    For i = 0 To moduleDD.DropDownItems.Count - 1
                      If TypeOf moduleDD.DropDownItems(i) Is ToolStripMenuItemID Then
                        moduleMI = CType(moduleDD.DropDownItems(i), ToolStripMenuItemID)

                        If moduleMI.ID = dr("ParentID") Then
                          blnOK = True
                          Exit For
                        End If
                      End If
                    Next
                    ' Stops the outer loop once the inner loop has found the parent item, so
                    ' moduleMI keeps that match.
                    If blnOK Then Exit For
                  End If
                Next

                If blnOK Then
                  If dr("SeperatorBefore") = True Then
                    If moduleMI.DropDownItems.Count > 0 Then moduleMI.DropDownItems.Add(New ToolStripSeparator)
                  End If

                  subModuleMI = New ToolStripMenuItemID

                  subModuleMI.ID = CInt(dr("MenuID"))
                  subModuleMI.Tag = "" & dr("MenuAction")

                  sActionString = String.Concat("", myCaptions.ReadCaption(CStr(dr("ResourceID"))))
                  If sActionString = "" Then sActionString = CStr(dr("Description"))

                  subModuleMI.Text = sActionString
                  moduleMI.DropDownItems.Add(subModuleMI)
                  AddHandler subModuleMI.Click, AddressOf MenuAction
                End If
              End If
            End If
          End If
        Loop

        ' Load menu stuff
        For Each myObj As ToolStripItem In tsMain.Items
          If TypeOf myObj Is ToolStripDropDownButton Then
            moduleDD = CType(myObj, ToolStripDropDownButtonID)

            ' Buttons with no child items lose their drop-down arrow.
            If moduleDD.DropDownItems.Count = 0 Then moduleDD.ShowDropDownArrow = False

            ' The button with ID 5 is disabled when the PM licence expiry date is before today.
            If CType(myObj, ToolStripDropDownButtonID).ID = 5 Then         ' Schedule Button
              For Each licModule In myModules
                If licModule.ModuleID = eModule.PMModule Then
                  If licModule.ExpiryDate < Now.Date Then
                    myObj.Enabled = False
                  End If
                End If
              Next

            End If
          End If
        Next
        tsMain.Refresh()
      End If

      dr.Close()
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain LoadModules", eErrorLevel.SevereError)
    Finally
      If Not dr Is Nothing Then
        If Not dr.IsClosed Then dr.Close()
      End If
    End Try

    sBarPanel4.Text = ""
  End Sub

  ''' <summary>
  ''' Does nothing for admins. Otherwise each button and menu item is first disabled, then enabled
  ''' only when a PM_UserPermissions row allows it, and an allowed child item re-enables its
  ''' parents.
  ''' </summary>
  Private Sub LoadPermissions()
    Dim dr As SqlDataReader = Nothing

    Try
      If Not blnAdmin Then
        Dim btn As ToolStripDropDownButtonID, mnuitm As ToolStripMenuItemID
        Dim submnuitm As ToolStripMenuItemID
        Dim sSQL As String, cmd As SqlClient.SqlCommand

        ' This is the strip that Load registered as AppToolStrip, so it holds the buttons
        ' LoadModules built.
        For Each myObj As System.Windows.Forms.ToolStripItem In Common.SystemGlobals.Forms.AppToolStrip.Items
          If TypeOf (myObj) Is ToolStripDropDownButtonID Then
            btn = CType(CType(myObj, Object), ToolStripDropDownButtonID)
          Else
            Continue For
          End If

          With btn
            .Enabled = False

            ' Type 0 rows are for toolbar buttons and type 1 rows for menu items; PermissionTitle
            ' holds the item ID.
            sSQL = "SELECT PermissionAllow FROM PM_UserPermissions WHERE (UserID = @UserID AND PermissionType = 0 AND PermissionTitle = @ButtonID)"
            cmd = New SqlClient.SqlCommand(sSQL, Common.SystemGlobals.PMdb.cnn)

            cmd.Parameters.AddWithValue("@ButtonID", btn.ID)
            ' A user in a group is checked by the group ID; only a user with group ID 0 is checked
            ' by their own ID.
            If gUserGroupID = 0 Then
              cmd.Parameters.AddWithValue("@UserID", gUserID)
            Else
              cmd.Parameters.AddWithValue("@UserID", gUserGroupID)
            End If
            dr = cmd.ExecuteReader
            ' With no row the item stays disabled; only the first row is read.
            If dr.Read Then
              .Enabled = CBool(dr("PermissionAllow"))
            End If
            dr.Close()

            If btn.DropDownItems.Count > 0 Then
              For i As Integer = 0 To btn.DropDownItems.Count - 1
                If TypeOf (btn.DropDownItems(i)) Is ToolStripMenuItemID Then
                  mnuitm = CType(CType(btn.DropDownItems(i), Object), ToolStripMenuItemID)
                  With mnuitm
                    .Enabled = False

                    sSQL = "SELECT PermissionAllow FROM PM_UserPermissions WHERE (UserID = @UserID AND PermissionType = 1 AND PermissionTitle = @MenuID)"
                    cmd = New SqlClient.SqlCommand(sSQL, Common.SystemGlobals.PMdb.cnn)

                    cmd.Parameters.AddWithValue("@MenuID", mnuitm.ID)
                    If gUserGroupID = 0 Then
                      cmd.Parameters.AddWithValue("@UserID", gUserID)
                    Else
                      cmd.Parameters.AddWithValue("@UserID", gUserGroupID)
                    End If
                    dr = cmd.ExecuteReader
                    If dr.Read Then
                      .Enabled = CBool(dr("PermissionAllow"))
                      ' A button denied by its own row is still enabled when any of its menu items
                      ' is allowed.
                      If .Enabled Then btn.Enabled = True
                    End If
                    dr.Close()


                    If mnuitm.DropDownItems.Count > 0 Then
                      For k As Integer = 0 To mnuitm.DropDownItems.Count - 1
                        If TypeOf (mnuitm.DropDownItems(k)) Is ToolStripMenuItemID Then
                          submnuitm = CType(CType(mnuitm.DropDownItems(k), Object), ToolStripMenuItemID)
                          With submnuitm
                            .Enabled = False

                            sSQL = "SELECT PermissionAllow FROM PM_UserPermissions WHERE (UserID = @UserID AND PermissionType = 1 AND PermissionTitle = @MenuID)"
                            cmd = New SqlClient.SqlCommand(sSQL, Common.SystemGlobals.PMdb.cnn)

                            cmd.Parameters.AddWithValue("@MenuID", submnuitm.ID)
                            If gUserGroupID = 0 Then
                              cmd.Parameters.AddWithValue("@UserID", gUserID)
                            Else
                              cmd.Parameters.AddWithValue("@UserID", gUserGroupID)
                            End If
                            dr = cmd.ExecuteReader
                            If dr.Read Then
                              .Enabled = CBool(dr("PermissionAllow"))
                              If .Enabled Then
                                ' An allowed second-level item enables both its menu item and its
                                ' toolbar button.
                                mnuitm.Enabled = True
                                btn.Enabled = True
                              End If
                            End If
                            dr.Close()
                          End With
                        End If
                      Next
                    End If
                  End With
                End If
              Next
            End If
          End With
        Next
      End If
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain LoadPermissions", eErrorLevel.SevereError)
    Finally
      If Not dr Is Nothing Then
        If Not dr.IsClosed Then dr.Close()
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Toolbar buttons carry only one built-in action; every other tag is ignored here.
  ''' </summary>
  Private Sub ButtonAction(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim btn As ToolStripDropDownButton
    Dim sActionString As String

    If TypeOf sender Is ToolStripDropDownButton Then
      btn = DirectCast(sender, ToolStripDropDownButton)
      sActionString = btn.Tag.ToString

      Select Case sActionString
        Case "Exit"

          Common.SystemGlobals.Forms.CloseAll()

          Me.Close()
      End Select
    End If

  End Sub

  ''' <summary>
  ''' Every click first closes all open screens, then checks the session, then runs a built-in
  ''' action or opens the screen described by the item's tag.
  ''' </summary>
  Private Sub MenuAction(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim licModule As PMModule
    If TypeOf sender Is ToolStripMenuItem Then
      Common.SystemGlobals.Forms.CloseAll()

      ' In debug mode the session check is skipped.
      If Not Common.SystemGlobals.blnDebug Then
        If Not LoginFunctions.SessionActive() Then
          MessageBox.Show(Common.SystemGlobals.myCaptions.ReadCaption("MSG_0060"), SystemGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Stop)
          ForceClose = True
          Me.Close()
          Exit Sub
        End If
      End If

      Dim mITM As ToolStripMenuItemID = CType(sender, ToolStripMenuItemID)

      Select Case mITM.Tag.ToString
        Case "RunDMSClient" : RunDMS()
        Case "DataAnalyser"
          InitialiseDataAnalyser()
          Common.SystemGlobals.Forms.Show("frmSearch", True, "DataAnalyser", "")
        Case "DataAnalyserDictionary"
          InitialiseDataAnalyser()
          Common.SystemGlobals.Forms.Show("frmDictionary", True, "DataAnalyser", "")
        Case Else
          ' The licence loop works as in LoadModules: a PM row that does not count as installed
          ' shows the expiry message, and SignOutAfter5Mins can also close the window.
          For Each licModule In myModules
            If licModule.ModuleID = eModule.PMModule Then
              If Not myModules.ModuleInstalled(eModule.PMModule) Then
                If LoginFunctions.SignOutAfter5Mins() Then
                  MessageBox.Show(Common.SystemGlobals.myCaptions.ReadCaption("MSG_0163"), SystemGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                  ForceClose = True
                  Me.Close()
                End If

                MsgBox(String.Concat(MyApp, " has expired!", vbCrLf, CStr(licModule.ExpiryDate)), MsgBoxStyle.Critical, MyApp)
              End If
            End If
          Next

          ' Permissions for the screen are loaded by the clicked item's menu ID before it opens.
          UserGlobals.LoadFormPermissions(eApplication.PMOffice, mITM.ID)
          Dim dta() As String = mITM.Tag.ToString.Split(CChar(";"))
          If dta.Length = 3 Then
            ' The ForceClose check stops a screen from opening after the licence path has closed
            ' the window.
            If Not ForceClose Then Common.SystemGlobals.Forms.Show(dta(1), CBool(dta(2)), dta(0), "")
          Else
            Common.SystemGlobals.ErrLog.WriteToErrLog(Nothing, "frmMain MenuAction", eErrorLevel.Warning, "ID " & mITM.ID & " has no action!")
          End If
      End Select
    End If

  End Sub

  ''' <summary>
  ''' Finds the client's install folder in the local machine registry and starts the program there,
  ''' or shows message MSG_0027 when it cannot be found.
  ''' </summary>
  Private Sub RunDMS()
    Dim sDMS_Path As String = ""

    Try
      Dim sKeyPath As String = "Software\\RentaRio Software Limited\\CropWalker DMS\\Client"

      Dim rk As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey(sKeyPath, False)

      If Not rk Is Nothing Then
        ' InstallPath and the file name are joined with no separator, so the stored path must end
        ' with one.
        sDMS_Path = CStr(rk.GetValue("InstallPath") & "DMSClient.exe")
        rk.Close()
      End If


    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain RunDMS Get path", eErrorLevel.SevereError)
    End Try

    Try
      ' When the key is missing the path is still empty, the existence check fails and the message
      ' is shown.
      If System.IO.File.Exists(sDMS_Path) Then
        Shell(sDMS_Path, AppWinStyle.NormalFocus)
      Else
        MsgBox(Common.SystemGlobals.myCaptions.ReadCaption("MSG_0027"), MsgBoxStyle.Critical, MyApp)
      End If
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain RunDMS", eErrorLevel.Warning)
    End Try
  End Sub

  ''' <summary>
  ''' Copies the captions, shared connection, user ID and admin flag into the analyser's globals;
  ''' MenuAction calls it before each analyser screen opens.
  ''' </summary>
  Private Sub InitialiseDataAnalyser()
    Try
      DataAnalyser.SystemGlobals.SetDBCaptions(Common.SystemGlobals.myCaptions.rmdb)
      DataAnalyser.SystemGlobals.cnn = Common.SystemGlobals.PMdb.cnn

      DataAnalyser.SystemGlobals.gUserID = UserGlobals.gUserID
      DataAnalyser.SystemGlobals.blnAdmin = blnAdmin

    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain InitialiseDataAnalyser", eErrorLevel.Warning)
    End Try
  End Sub

  ''' <summary>
  ''' Only runs when the report server URL setting is present and not "0". It points the web service
  ''' at that URL with the current Windows credentials and appends a lazily filled entry to the
  ''' button whose text matches caption M_027.
  ''' </summary>
  Private Sub LoadReportingServices()
    Dim strUrl As String
    Dim blnReportsMenuExists As Boolean = False

    Try
      strUrl = SystemFunctions.ConvString(conf.GetSetting(clsConfig.eOptionID.ReportingServiceURL))
      If strUrl <> Nothing And strUrl <> "0" Then
        My.WebServices.ReportingService2005.Url = strUrl

        My.WebServices.ReportingService2005.Credentials = System.Net.CredentialCache.DefaultCredentials

        Dim btn As ToolStripDropDownButtonID = Nothing

        For Each myObj As System.Windows.Forms.ToolStripItem In tsMain.Items
          If TypeOf (myObj) Is ToolStripDropDownButtonID Then
            btn = CType(CType(myObj, Object), ToolStripDropDownButtonID)

            ' The reports button is found by its shown text, so a change to caption M_027 stops
            ' the entry from being added.
            If btn.Text = Common.SystemGlobals.myCaptions.ReadCaption("M_027") Then
              blnReportsMenuExists = True
              Exit For
            End If
          End If
        Next

        If blnReportsMenuExists Then
          ' Because this runs after LoadPermissions, the added item is never looked up in the
          ' permission table.
          btn.DropDownItems.Add(New ToolStripSeparator)

          Dim mnuItm As New ToolStripMenuItemID
          mnuItm.Text = Common.SystemGlobals.myCaptions.ReadCaption("C_0154")
          mnuItm.ToolTipText = "Click to load server reports"

          btn.DropDownItems.Add(mnuItm)
          AddHandler mnuItm.Click, AddressOf BuildReportsMenu
        End If
      End If
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain LoadReportingServices", eErrorLevel.Warning)
    End Try
  End Sub

  ''' <summary>
  ''' Fills the reports entry on its first click only: it lists the items directly in "/" + the
  ''' configured folder, without recursion, and adds a menu item for each report.
  ''' </summary>
  Private Sub BuildReportsMenu(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim btn As ToolStripMenuItemID

    Try
      btn = CType(sender, ToolStripMenuItemID)

      ' The comparison with Nothing works as a check against zero, so later clicks reuse the items
      ' already built.
      If btn.DropDownItems.Count = Nothing Then
        SystemFunctions.Hourglass(True)
        btn.ToolTipText = My.WebServices.ReportingService2005.Url

        Dim reports() As ReportService2005.CatalogItem = My.WebServices.ReportingService2005.ListChildren(CStr("/" & conf.GetSetting(clsConfig.eOptionID.RSFolder)), False)

        For Each rpt As ReportService2005.CatalogItem In reports
          If rpt.Type = ReportService2005.ItemTypeEnum.Report Then
            Dim mnuItm As New ToolStripMenuItemID
            mnuItm.Text = rpt.Name
            mnuItm.ToolTipText = rpt.Description

            btn.DropDownItems.Add(mnuItm)
            AddHandler mnuItm.Click, AddressOf OpenServerReport
          End If
        Next
      End If
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain LoadReportingServices", eErrorLevel.Warning)
    End Try

    ' The hourglass is reset outside the Try, so it is cleared even when the listing fails.
    SystemFunctions.Hourglass(False)
  End Sub

  Private Sub OpenServerReport(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim ServerReport As String

    Try
      If TypeOf sender Is System.Windows.Forms.ToolStripMenuItem Then
        Dim mi As System.Windows.Forms.ToolStripMenuItem = CType(sender, System.Windows.Forms.ToolStripMenuItem)

        ' For folder "Sales Data" and report "Monthly", ItemPath becomes
        ' "%2fSales+Data%2fMonthly", where %2f is an encoded "/" and spaces in the folder become
        ' "+"; the report name is used as it stands.
        ServerReport = CStr(conf.GetSetting(clsConfig.eOptionID.RSUrl) + "/Pages/Report.aspx?ItemPath=%2f" + conf.GetSetting(clsConfig.eOptionID.RSFolder).ToString.Replace(" ", "+") + "%2f" + mi.Text)
        ' The built address is given as the argument to the named browser process.
        System.Diagnostics.Process.Start("IExplore", ServerReport)
      End If
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmMain OpenServerReport", eErrorLevel.Warning)
    End Try
  End Sub
End Class

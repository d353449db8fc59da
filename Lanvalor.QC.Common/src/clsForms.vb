' Tracks the application's open MDI child forms and builds the main toolstrip from menu rows read
' from the database. Each toolstrip item's Tag holds an action: "Exit", "ViewHelp", or
' "assembly;form;isMdiChild[;customAction]". A click on an item goes through ButtonAction or
' MenuAction to PerformCustomAction, and then to Show, which loads the form type by reflection and
' adds MDI children to the list. Remove and CloseAll take forms back out of the list. Remove makes
' the toolstrip visible again once the list is empty. SetMDIForm must run before Show can parent
' MDI children, and BuildToolStrip must run before Show or Remove reach AppToolStrip.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Reflection

Public Class clsForms
    Inherits CollectionBase

    Public Sub New()
        ' Starts with a List view extender that is disabled.
        OpenFileEx = New clsFileDialogExtender
    End Sub

    Public AppID As Integer
    Public AppMDIForm As Form               'frmMain MDI Form
    Public AppToolStrip As ToolStrip        'frmMain ToolStrip
    Public ForceClose As Boolean            'true when session error occurs
    Public CustomAction As Object           'This is used by various forms to temporarily store an ID, record position, etc. when the form is initially loaded, then reset the variable once it has been read to nothing
    Public HelpFileLocation As String       'Location of Help File, when form seeks to view help
    Public OpenFileEx As clsFileDialogExtender

    ''' <summary>
    ''' Show uses the form stored here as the MDI parent and as the owner of modal forms. Only the
    ''' MdiClient background is recoloured.
    ''' </summary>
    Public Sub SetMDIForm(ByVal frmMDI As Form)
        Me.AppMDIForm = frmMDI

        Dim c As Control
        For Each c In frmMDI.Controls
            If TypeOf c Is MdiClient Then
                c.BackColor = Color.FromArgb(179, 200, 232)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Menu rows are handled in reader order. A child row finds its parent only if the parent was
    ''' already added, and only top-level buttons and their direct items are searched. A row whose
    ''' parent is missing or deeper is skipped without notice.
    ''' </summary>
    Public Sub BuildToolStrip(ByVal tsMain As ToolStrip)
        'Purpose:   Retrieve the menu options from the database for the current user and build the ToolStrip accordingly

        Dim drTB As SqlDataReader = Nothing
        Dim bTB As SystemClasses.ToolStripDropDownButtonID
        Dim mTBM As SystemClasses.ToolStripMenuItemID
        Dim bolIsAdded As Boolean
        Dim objParent As Object

        Try

            Me.AppToolStrip = tsMain
            tsMain.Items.Clear()
            Dim f As New Font("Verdana", My.Settings.FontSize)  'Set the font size when running in scale mode
            tsMain.Font = f

            Dim clsM As New clsMenu
            drTB = clsM.GetMenu_AllUsersCommand(0).ExecuteReader()

            If drTB.HasRows Then
                Do While drTB.Read
                    If IsNull(drTB("ParentID")) Then
                        bTB = New SystemClasses.ToolStripDropDownButtonID
                        bTB.ID = CInt(drTB("MenuID"))
                        ' Prefixing "" turns a DBNull MenuAction into an empty string, so
                        ' ButtonAction's Tag.ToString never meets Nothing.
                        bTB.Tag = "" & drTB("MenuAction")
                        Dim s As String = myResources.LookupResource(ConvString(drTB("ResourceName")))
                        'Text is a string resource
                        If s = "" Then s = drTB("Description")
                        bTB.Text = s
                        bTB.TextAlign = ContentAlignment.BottomCenter
                        bTB.Image = myImages.LoadImage(drTB("IconName"))
                        bTB.TextImageRelation = TextImageRelation.ImageAboveText

                        ' Permission level 0 is used for top-level buttons and level 1 for
                        ' dropdown items. Items without permission are still added, but disabled.
                        bTB.Enabled = myUser.HasPermission(0, bTB.ID)
                        tsMain.Items.Add(bTB)
                        AddHandler bTB.Click, AddressOf ButtonAction


                        ' Every top-level button is followed by a separator.
                        Dim tsSeparator As New ToolStripSeparator
                        tsMain.Items.Add(tsSeparator)

                    Else
                        bolIsAdded = False
                        objParent = Nothing

                        Dim it As ToolStripItem
                        For Each it In tsMain.Items
                            If TypeOf (it) Is SystemClasses.ToolStripDropDownButtonID Then
                                bTB = CType(it, SystemClasses.ToolStripDropDownButtonID)
                                ' Compares the Integer ID with the raw reader value through late
                                ' binding.
                                If bTB.ID = drTB("ParentID") Then
                                    bolIsAdded = True
                                    objParent = bTB
                                    Exit For
                                End If
                            End If
                        Next

                        'Next, look for a ParentMenuID on the second level of menus
                        If Not bolIsAdded Then
                            objParent = Nothing
                            'Loop through all the 1st level toolstrip items
                            For Each it In tsMain.Items
                                If TypeOf (it) Is SystemClasses.ToolStripDropDownButtonID Then
                                    bTB = CType(it, SystemClasses.ToolStripDropDownButtonID)
                                    'If it contains dropdown items
                                    If bTB.DropDownItems.Count > 0 Then
                                        'Loop through each of the dropdown items
                                        Dim i As Integer
                                        For i = 0 To bTB.DropDownItems.Count - 1
                                            If TypeOf (bTB.DropDownItems(i)) Is SystemClasses.ToolStripMenuItemID Then
                                                'Check if the Parent ID matches any of our dropdown items
                                                mTBM = CType(bTB.DropDownItems(i), SystemClasses.ToolStripMenuItemID)
                                                If mTBM.ID = drTB("ParentID") Then
                                                    bolIsAdded = True
                                                    objParent = mTBM
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                                ' Leaves the outer loop as soon as a second-level parent is found.
                                If bolIsAdded Then Exit For
                            Next
                        End If

                        'If we found the parent, add the dropdown item to the parent
                        If bolIsAdded And Not objParent Is Nothing Then
                            mTBM = New SystemClasses.ToolStripMenuItemID
                            mTBM.ID = CInt(drTB("MenuID"))
                            mTBM.Tag = "" & drTB("MenuAction")

                            Dim s As String = myResources.LookupResource(ConvString(drTB("ResourceName")))
                            'Text is a string resource
                            If s = "" Then s = drTB("Description")
                            mTBM.Text = s

                            mTBM.Enabled = myUser.HasPermission(1, mTBM.ID)

                            If TypeOf (objParent) Is SystemClasses.ToolStripDropDownButtonID Then
                                bTB = CType(objParent, SystemClasses.ToolStripDropDownButtonID)
                                ' A separator is added only when the button already has items, so
                                ' the first item never gets a leading separator. Items placed
                                ' under second-level entries ignore SeperatorBefore.
                                If drTB("SeperatorBefore") = True Then
                                    If bTB.DropDownItems.Count > 0 Then
                                        Dim tsSeparator As New ToolStripSeparator
                                        bTB.DropDownItems.Add(tsSeparator)
                                    End If
                                End If
                                bTB.DropDownItems.Add(mTBM)
                            ElseIf TypeOf (objParent) Is SystemClasses.ToolStripMenuItemID Then
                                CType(objParent, SystemClasses.ToolStripMenuItemID).DropDownItems.Add(mTBM)
                            End If

                            AddHandler mTBM.Click, AddressOf MenuAction
                        End If

                    End If

                Loop
                tsMain.Refresh()
            End If
            drTB.Close()

            'Check whether the user needs to be sent on a specific screen
            If Not IsNull(My.Settings.StartupAction) Then
                Dim s() As String = My.Settings.StartupAction.ToString.Split(";")
                If s.Length >= 3 Then
                    If s.Length > 3 Then
                        myForms.CustomAction = s(3)
                    Else
                        myForms.CustomAction = DBNull.Value
                    End If
                    Me.Show(s(0), s(1), CBool(s(2)))
                End If
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsForms BuildToolStrip", eErrorLevel.Medium, "", False, 0)
        Finally
            ' Closes the reader when an exception skipped the Close above.
            If Not drTB Is Nothing Then
                If Not drTB.IsClosed Then
                    drTB.Close()
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Example: "Reports.dll;frmReport;True;42" sets CustomAction to "42" and opens
    ''' Reports.frmReport as an MDI child. With exactly three parts CustomAction becomes DBNull.
    ''' Parts after the fourth are ignored.
    ''' </summary>
    Private Sub PerformCustomAction(ByVal id As Integer, ByVal action As String)
        Dim s() As String = action.Split(";")
        If s.Length >= 3 Then
            If s.Length > 3 Then
                myForms.CustomAction = s(3)
            Else
                myForms.CustomAction = DBNull.Value
            End If
            Me.Show(s(0), s(1), CBool(s(2)))
        Else
            ' Toolbar buttons pass id 0, so an empty-action log entry shows "ID 0" for them.
            ErrLog.WriteToErrLog(Nothing, "frmMain PerformCustomAction", eErrorLevel.Low, "ID " & id & " has no action!", True, 0)
        End If
    End Sub

    Private Sub PerformExitAction()
        ' Closes the tracked child forms before closing the main form.
        CloseAll()
        If Not Me.AppMDIForm Is Nothing Then
            Me.AppMDIForm.Close()
        End If
    End Sub

    Private Sub PerformViewHelpAction()
        ' A missing help file is ignored with no message.
        If IO.File.Exists(Me.HelpFileLocation) Then
            Dim objProc As New System.Diagnostics.Process
            objProc.StartInfo.FileName = Me.HelpFileLocation
            objProc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            objProc.Start()
        End If
    End Sub

    ''' <summary>
    ''' Handles top-level buttons only. Unlike MenuAction, it neither closes open forms nor checks
    ''' the session first. An empty or blank Tag does nothing, which suits buttons that only open a
    ''' dropdown.
    ''' </summary>
    Private Sub ButtonAction(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf (sender) Is ToolStripDropDownButton Then
            Dim action As String = sender.Tag.ToString
            If Not String.IsNullOrWhiteSpace(action) Then
                If action = "Exit" Then
                    PerformExitAction()
                ElseIf action = "ViewHelp" Then
                    PerformViewHelpAction()
                Else
                    PerformCustomAction(0, action)
                End If
            End If
        End If
    End Sub

    Private Sub MenuAction(ByVal sender As Object, ByVal e As EventArgs)
        Dim arg As String

        If TypeOf (sender) Is ToolStripMenuItem Then
            ' Opening any menu screen first closes every tracked non-MDI-container form, so only
            ' one screen is open at a time.
            CloseAll()

            'Check if the user still has an authenticated session
            If Not myUser.SessionActive Then
                MessageBox.Show(myResources.LookupResource("MSG_SessionTerminated"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                'Do not prompt the user to save any open screens
                ForceClose = True
                Me.AppMDIForm.Close()
                Exit Sub
            End If

            Dim d As SystemClasses.ToolStripMenuItemID = CType(sender, SystemClasses.ToolStripMenuItemID)

            ' Loads the screen's permissions before its form is created, so the new form can read
            ' them.
            myUser.LoadScreenPermissions(d.ID)

            arg = d.Tag.ToString

            Select Case arg
                Case "ViewHelp"
                    PerformViewHelpAction()
                Case Else
                    PerformCustomAction(d.ID, d.Tag.ToString)
            End Select
        End If
    End Sub

    Public Sub Add(ByVal frm As Form)
        List.Add(frm)
    End Sub

    ''' <summary>
    ''' A form whose Name is already in the list is brought to the front instead of being loaded
    ''' again.
    ''' </summary>
    Public Sub Show(ByVal pAssemblyName As String, ByVal pFormName As String, ByVal pMdiChild As Boolean)
        'Loads the form into the current session

        If Me.IsLoaded(pFormName) Then
            Try
                Dim i As Integer
                For i = 0 To List.Count - 1
                    Dim frmX As Form = List(i)
                    If frmX.Name = pFormName Then
                        frmX.BringToFront()
                        frmX.Focus()
                    End If
                Next
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "clsForms Show Loaded form", eErrorLevel.High, "", False, 0)
            End Try
        Else
            Try
                Dim strFullPath As String = My.Application.Info.DirectoryPath & "\" & pAssemblyName
                ' The assembly path is relative to the application directory. A missing file is
                ' logged, and no form opens.
                If IO.File.Exists(strFullPath) Then
                    'Get the DLL which has the requested form
                    Dim s As Assembly = Assembly.LoadFrom(strFullPath)

                    'Strip out DLL/EXE from namespace
                    Dim strName As String = pAssemblyName
                    ' The extension check is case-sensitive and removes exactly four characters.
                    ' "Reports.dll" with "frmReport" gives the type name "Reports.frmReport". When
                    ' no such type exists, CreateInstance returns Nothing, and the next calls
                    ' throw into the Catch, which logs it.
                    If pAssemblyName.EndsWith("dll") Or pAssemblyName.EndsWith("exe") Then
                        strName = pAssemblyName.Substring(0, pAssemblyName.Length - 4)
                    End If
                    strName &= "." & pFormName

                    'Load the requested form
                    Dim frm As Form = s.CreateInstance(strName)

                    'Perform any formatting etc. on the newly loaded object
                    FormatControls(frm)

                    Dim blnNotInMDI As Boolean = False
                    If pMdiChild Then
                        ' A border style of 0 is FormBorderStyle.None. Only borderless forms
                        ' become docked MDI children. A bordered form requested as an MDI child is
                        ' shown modally instead, owned by the main form.
                        If frm.FormBorderStyle = 0 Then

                            'Some forms like the Narrative style popup forms from frmImportBatch
                            'Have one form registered as the parent window for controls/textboxes
                            'but this does not need to be the parent window to a MDI Child form
                            frm.MdiParent = Me.AppMDIForm

                            frm.Show()

                            'Maximize the new form in the current MDI
                            frm.Dock = DockStyle.Fill
                        Else
                            frm.ShowDialog(Me.AppMDIForm)
                            blnNotInMDI = True
                        End If
                    Else
                        ' ShowDialog blocks until the form closes.
                        frm.ShowDialog()
                        blnNotInMDI = True
                    End If

                    ' Only MDI children are added to the list. IsLoaded never finds modal forms,
                    ' so they can be opened again. With AutoHideToolbar set, the toolstrip stays
                    ' hidden until Remove empties the list.
                    If blnNotInMDI = False Then
                        Me.Add(frm)
                        If My.Settings.AutoHideToolbar Then
                            Me.AppToolStrip.Visible = False
                        End If
                    End If
                Else
                    SystemGlobals.ErrLog.WriteToErrLog(Nothing, "clsForms.Show", eErrorLevel.High, strFullPath & " not found!", False, 0)
                End If
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "clsForms Show", eErrorLevel.High, "", False, 0)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Matches on the form's Name, not its type or instance, and stops at the first match.
    ''' </summary>
    Public Function IsLoaded(ByVal pFormName As String) As Boolean
        IsLoaded = False

        Dim i As Integer
        For i = 0 To List.Count - 1
            Dim frmX As Form = List(i)
            If frmX.Name = pFormName Then
                IsLoaded = True
                Exit For
            End If
        Next i
    End Function

    ''' <summary>
    ''' Matches by reference and removes only the first match. When blnCloseForm is True, the form
    ''' is closed even if it was not in the list.
    ''' </summary>
    Public Sub Remove(ByVal frm As Form, Optional ByVal blnCloseForm As Boolean = False)
        'This should close AND remove the form instance from
        'the objForms collection

        Dim frmX As Form
        Dim i As Integer
        Dim blnFound As Boolean

        Try
            Hourglass(True)

            'Look for the form
            blnFound = False
            For i = 0 To List.Count - 1
                frmX = List(i)
                If frmX Is frm Then
                    List.Remove(frmX)
                    blnFound = True

                    If blnCloseForm Then
                        frmX.Close() 'Close form
                        Exit For
                    Else
                        Exit For
                    End If
                End If
            Next

            If Not blnFound And blnCloseForm Then
                frm.Close()
            End If

            ' Shows the toolstrip again once no tracked forms remain. Without a prior
            ' BuildToolStrip, AppToolStrip is Nothing; the exception is logged, and Hourglass is
            ' still reset in Finally.
            If List.Count = 0 AndAlso Not Me.AppToolStrip.Visible Then
                Me.AppToolStrip.Visible = True
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsForms Remove " & frm.Name, eErrorLevel.Low, "", False, 0)
        Finally
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Closes and disposes every tracked form except MDI containers. Unlike Remove, it does not
    ''' make the toolstrip visible again.
    ''' </summary>
    Public Sub CloseAll()
        Dim frm As Form
        Dim i As Integer

        Hourglass(True)

        Try
' Each removal shifts the indexes, so GoTo restarts the loop at 0 with a fresh count. The loop
' ends when a full pass finds only MDI containers.
monLoop:    For i = 0 To List.Count - 1
                frm = List(i)
                If frm.IsMdiContainer Then
                Else
                    List.Remove(frm)
                    frm.Close()
                    frm.Dispose()
                    GoTo monLoop
                End If
            Next
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsForms CloseAll", eErrorLevel.Low, "", False, 0)
        End Try

        Hourglass(False)
    End Sub

End Class

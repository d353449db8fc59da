' Provides shared application services: plain-text email over SMTP configured from mySettings,
' checking and dialling the Windows internet connection through wininet, error logging to a file
' and optionally a database table, and tracking of the application's open forms. Many members
' catch their own exceptions and pass them to ErrLog.WriteToErrLog, so callers see False, a
' fallback string or an unchanged state rather than an exception. clsEmailMessage expects From,
' SendTo and Attachments to be filled before SendEmail; LookupUserDetails can fill From from the
' user table. MyFormCollection creates forms by type name from the application executable or a
' named DLL, keeps each in its list until it closes, and shows an already listed form again rather
' than creating a second one.
Imports System.IO
Imports System.Windows.Forms

Public Class clsEmailMessage
    Public SendTo As String
    Public From As String
    Public Subject As String
    Public MessageText As String
    ''' <summary>
    ''' Emptied in SendEmail's Finally block whether or not the send worked, so attachments must be
    ''' added again for each message.
    ''' </summary>
    Public Attachments As New Collection()                     'Read/write--a collection of file names.

    ''' <summary>
    ''' Returns True only when smtpClient.Send completes; any exception is logged at High level and
    ''' leaves the result False. Hourglass(False) still runs afterwards because the Catch absorbs
    ''' the exception.
    ''' </summary>
    Public Function SendEmail() As Boolean
        Hourglass(True)
        Dim msg As Net.Mail.MailMessage = Nothing                       'Our message.
        Dim strFile As String
        Dim smtpClient As System.Net.Mail.SmtpClient = Nothing

        Try
            'NOTE: THE SMTP SERVER MUST BE SET UP PROPERLY ON THE MACHINE
            'AND ALLOW SENDING EMAIL VIA IT'S RELAY SERVICE
            SendEmail = False


            'Create a new MailMessage object.
            If blnDebug Then SendTo = "debug@mailhost.example"
            msg = New Net.Mail.MailMessage(From, SendTo, Subject, MessageText)
            msg.IsBodyHtml = False
            msg.Body = MessageText & vbCrLf & vbCrLf & "Copyright Northwind Systems Ltd 2005-" & Now.Year

            'Add attachments to the message.
            For Each strFile In Attachments
                ' A file name that does not exist is skipped silently and the message is still
                ' sent without it.
                If File.Exists(strFile) Then
                    msg.Attachments.Add(New Net.Mail.Attachment(strFile))
                End If
            Next
            smtpClient = New System.Net.Mail.SmtpClient(mySettings("SmtpServer"))
            ' With SmtpDefaultCred true the Windows logon credentials are used; with it false and
            ' SMTPAuth true, SMTPUser and the decrypted SMTPPwd are used; with both false the
            ' client keeps its own default credentials.
            If Not CBool(mySettings("SmtpDefaultCred")) Then
                If mySettings("SMTPAuth") Then
                    smtpClient.UseDefaultCredentials = False
                    smtpClient.Credentials = New System.Net.NetworkCredential(mySettings("SMTPUser"), enc.DecryptW(encPassword, mySettings("SMTPPwd")))
                End If
            Else
                smtpClient.UseDefaultCredentials = True
            End If
            ' Milliseconds, so a send that has not finished after 30 seconds throws and SendEmail
            ' returns False.
            smtpClient.Timeout = 30000

            smtpClient.Send(msg)
            SendEmail = True

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsEmailMessage.SendEmail", eErrorLevel.High)
        Finally
            If msg IsNot Nothing Then msg.Dispose()
            If smtpClient IsNot Nothing Then smtpClient.Dispose()
            If Attachments.Count > 0 Then Attachments.Clear()
        End Try

        Hourglass(False)
    End Function

    ''' <summary>
    ''' Reads only the first row for gUserID; if no row matches, neither table exists, or the query
    ''' fails, From keeps its previous value.
    ''' </summary>
    Public Sub LookupUserDetails()
        'Lookup the user's email address and propose it as the default sender
        Dim cmd As Data.SqlClient.SqlCommand
        Dim rst As Data.SqlClient.SqlDataReader = Nothing
        Dim strSQL As String

        Hourglass(True)

        Try
            'Synch up user record
            strSQL = ""
            ' PM_User is preferred when both tables exist; with neither, Exit Try jumps to Finally
            ' and nothing is queried.
            If PMdb.TableExists("PM_User") Then
                strSQL = "SELECT * FROM PM_User WHERE (UserID = @UserID)"
            ElseIf PMdb.TableExists("PM_Users") Then
                strSQL = "SELECT * FROM PM_Users WHERE (UserID = @UserID)"
            Else
                Exit Try
            End If

            cmd = New Data.SqlClient.SqlCommand(strSQL, PMdb.cnn)
            cmd.Parameters.AddWithValue("@UserID", gUserID)
            rst = cmd.ExecuteReader

            If rst.Read Then
                ' A user with FullName "Ann Lee" and EMail "ann@host" gives From = "Ann Lee
                ' <ann@host>"; a null FullName gives just the address.
                If IsNull(rst("FullName")) Then
                    From = ConvString(rst("EMail"))
                Else
                    From = rst("FullName") & " <" & rst("EMail") & ">"
                End If
            End If

            rst.Close()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsEmailMessage.LookupUserDetails", eErrorLevel.Low)
        Finally
            ' Closes the reader only if the Try block failed before its own Close call.
            If rst IsNot Nothing Then
                If Not rst.IsClosed Then rst.Close()
            End If
        End Try

        Hourglass(False)
    End Sub
End Class


Public Class clsInternetConnection
    ''' <summary>
    ''' Bit flags, so one state value can hold several of them at once.
    ''' </summary>
    Private Enum eConnectionType
        INTERNET_CONNECTION_MODEM = 1
        INTERNET_CONNECTION_LAN = 2
        INTERNET_CONNECTION_PROXY = 4
        INTERNET_RAS_INSTALLED = 16
    End Enum

    Private Enum eDialUpOptions
        INTERNET_AUTODIAL_FORCE_ONLINE = 1
        INTERNET_AUTODIAL_FORCE_UNATTENDED = 2
        INTERNET_DIAL_UNATTENDED = 32768
        INTERNET_DIAL_SHOW_OFFLINE = 16384
        INTERNET_DIAL_FORCE_PROMPT = 8192
    End Enum

    Private Const ERROR_SUCCESS As Integer = 0
    Private Const ERROR_INVALID_PARAMETER As Integer = 135

    ''' <summary>
    ''' Connection handle written by InternetDial in Connect and read by Disconnect; zero means
    ''' nothing has been dialled.
    ''' </summary>
    Private mlConnection As Integer

    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef lpdwFlags As Integer, ByVal dwReserved As Integer) As Boolean
    Private Declare Function InternetDial Lib "Wininet.dll" (ByVal hwndParent As IntPtr, ByVal lpszConnectoid As String, ByVal dwFlags As Integer, ByRef lpdwConnection As Integer, ByVal dwReserved As Integer) As Integer
    Private Declare Function InternetHangUp Lib "Wininet.dll" (ByVal lpdwConnection As Integer, ByVal dwReserved As Integer) As Integer

    ''' <summary>
    ''' Checks the flags in a fixed order, so the first matching type wins: flags 5 (modem plus
    ''' proxy) give "Modem connection", and flags 18 (LAN plus RAS installed) give "LAN Connection".
    ''' Connected with none of the three bits set gives "Connected (unknown)".
    ''' </summary>
    Public Function ConnectionState() As String
        Try
            Dim iFlags As Integer

            If InternetGetConnectedState(iFlags, 0) Then
                If (iFlags And eConnectionType.INTERNET_CONNECTION_LAN) Then
                    Return "LAN Connection"
                End If

                If (iFlags And eConnectionType.INTERNET_CONNECTION_MODEM) Then
                    Return "Modem connection"
                End If

                If (iFlags And eConnectionType.INTERNET_CONNECTION_PROXY) Then
                    Return "Proxy connection"
                End If

                Return "Connected (unknown)"
            Else
                Return "Not connected"
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsInternetConnection.ConnectionState", eErrorLevel.Low)
            Return "Error"
        End Try
    End Function

    ''' <summary>
    ''' Uses only the Boolean result of InternetGetConnectedState and ignores the flags.
    ''' </summary>
    Public Function IsConnected() As Boolean
        Try
            Dim iFlags As Integer

            If InternetGetConnectedState(iFlags, 0) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsInternetConnection.ConnectionState", eErrorLevel.Low)
            Return False
        End Try
    End Function

    Public Function Connect(ByVal pHandle As IntPtr, _
                            ByVal pConnectionName As String) As Boolean
        Dim iRet As Integer

        Try
            ' INTERNET_AUTODIAL_FORCE_ONLINE asks wininet to dial this connection; a nonzero
            ' result is logged with its numeric code and returns False.
            iRet = InternetDial(pHandle, pConnectionName, eDialUpOptions.INTERNET_AUTODIAL_FORCE_ONLINE, mlConnection, 0)
            Select Case iRet
                Case Is = ERROR_SUCCESS
                    Return True
                Case Else
                    ErrLog.WriteToErrLog(Nothing, "clsInternetConnection.Connect", eErrorLevel.Medium, "Error code: " & iRet)
                    Return False
            End Select
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsInternetConnection.Connect", eErrorLevel.Medium)
            Return False
        End Try
    End Function

    Public Function Disconnect() As Boolean
        Try
            ' The Integer handle is treated as a Boolean, so a zero handle reports success without
            ' calling InternetHangUp.
            If mlConnection Then
                Dim iRet As Integer

                iRet = InternetHangUp(mlConnection, 0)
                If iRet = ERROR_SUCCESS Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsInternetConnection.Disconnect", eErrorLevel.Medium)
            Return False
        End Try
    End Function
End Class


Public Class clsErrorLog
    Public sErrorLog As String
    Public ErrorLevel As eErrorLevel
    Public LogToDB As Boolean = False

    ''' <summary>
    ''' A call with err Nothing writes only the log-file line with sMessage; the database row and
    ''' the message box are handled only when an exception is passed.
    ''' </summary>
    Public Sub WriteToErrLog(ByVal err As Exception, _
                             ByVal sSource As String, _
                             Optional ByVal iSeverity As eErrorLevel = eErrorLevel.Medium, _
                             Optional ByVal sMessage As String = "", _
                             Optional ByVal blnSuppressMsg As Boolean = False)
        Dim strm As StreamWriter = Nothing         'Set a reference to the StreamWriter object.
        Dim blnShowMsg As Boolean
        Dim sSevTxt As String
        Dim cl As clsColumnList

        Try
            'Print out the entire error to the error log file.
            strm = New StreamWriter(sErrorLog, True)
            If err Is Nothing Then
                strm.WriteLine(Now.ToString & vbTab & sSource & vbTab & sMessage)
            Else
                strm.WriteLine(Now.ToString & vbTab & sSource & vbTab & err.Message & vbTab & err.StackTrace)

                'Decide what to do with the error based on its Error Level
                blnShowMsg = False
                sSevTxt = "Unknown"
                ' Whether to show a box is decided from mySettings("ErrorLevel"), not from the
                ' ErrorLevel field: Low errors show only when that setting is High, Medium errors
                ' when it is Medium or High, and High errors always, unless blnSuppressMsg is set.
                ' For example, with the setting at Medium a Low error is only logged.
                Select Case iSeverity
                    Case Is = eErrorLevel.Low
                        If mySettings("ErrorLevel") = eErrorLevel.High Then blnShowMsg = True
                        sSevTxt = myCaptions.ReadCaption("EL_01")
                    Case Is = eErrorLevel.Medium
                        If mySettings("ErrorLevel") >= eErrorLevel.Medium Then blnShowMsg = True
                        sSevTxt = myCaptions.ReadCaption("EL_02")
                    Case Is = eErrorLevel.High
                        sSevTxt = myCaptions.ReadCaption("EL_03")
                        blnShowMsg = True
                End Select
                If blnSuppressMsg Then blnShowMsg = False

                If LogToDB Then
                    ' The row is written only while the shared connection is open, so errors
                    ' raised before connecting or after closing reach only the file.
                    If PMdb.cnn.State = ConnectionState.Open Then
                        cl = New clsColumnList("PM_ErrorLog")
                        cl.AddFieldValue("ErrorSource", sSource, False)
                        If err Is Nothing Then
                            cl.AddFieldValue("ErrorDescription", sMessage, False)
                        Else
                            cl.AddFieldValue("ErrorDescription", err.Message, False)
                            cl.AddFieldValue("StackTrace", err.StackTrace, False)
                        End If
                        cl.AddFieldValue("AppName", PMdb.AppName, False)
                        cl.AddFieldValue("AppVersion", PMdb.AppVersion, False)
                        cl.AddFieldValue("Workstation", My.Computer.Name, False)
                        cl.AddFieldValue("LoggedUserID", gUserID)
                        cl.ExecuteAppend(PMdb.cnn, "ErrorLogID")
                    End If
                End If

                If blnShowMsg Then
                    If Not IsService Then
                        MsgBox(myCaptions.ReadCaption("MSG_0001") & vbCrLf & vbCrLf & myCaptions.ReadCaption("MSG_0025") & ": " & sSevTxt & vbCrLf & err.Message, MsgBoxStyle.Exclamation, mySettings("ApplicationName"))
                    Else
                    End If
                End If
            End If

            'Close the class-level StreamWriter object.
            strm.Close()

        Catch ex As Exception
            'Print out the error to the debug output window.
            Debug.Print(ex.StackTrace)
        Finally
            ' Also covers the path where writing failed; closing an already closed StreamWriter
            ' does nothing.
            If strm IsNot Nothing Then strm.Close()
        End Try
    End Sub

    Public Sub Clear()
        ' Any failure to delete, such as a locked file, is ignored.
        On Error Resume Next
        File.Delete(sErrorLog)
    End Sub

    Public Sub New()
        sErrorLog = AppPath & "ErrorLog.log"

        Try
            If mySettings Is Nothing Then
                ErrorLevel = eErrorLevel.Low
            Else
                ' An empty setting is stored back into mySettings as Low, so later calls to
                ' WriteToErrLog see a value.
                If mySettings("ErrorLevel") = Nothing Then mySettings("ErrorLevel") = eErrorLevel.Low
                ErrorLevel = mySettings("ErrorLevel")
            End If
        Catch ex As Exception
            ErrorLevel = eErrorLevel.Low
        End Try
    End Sub
End Class


Public Class MyFormCollection
    Inherits Collections.CollectionBase

    Public AppMDIForm As Form                       'the main MDI form
    Public AppToolStrip As ToolStrip
    Public AppStatusBar As System.Windows.Forms.StatusBar
    Public RecentItems As New clsRecentItems        'collection class that handles the recent forms list

    Public Sub SetMDIForm(ByVal frmMDI As Form)
        AppMDIForm = frmMDI
        For Each ctrlChild As Control In frmMDI.Controls
            If TypeOf ctrlChild Is MdiClient Then
                ' The MdiClient is the area behind the MDI children, so this colours the empty
                ' workspace.
                ctrlChild.BackColor = Color.FromArgb(179, 200, 232)
            End If
        Next
    End Sub

    Public Sub Add(ByVal frm As Form, ByVal frmParent As Form)
        Try
            ' A form whose Name is already listed is not added again, but it is still parented and
            ' shown.
            If Not IsLoaded(frm.Name) Then List.Add(frm)

            If frmParent IsNot Nothing Then
                frm.MdiParent = frmParent
                ' Borderless forms fill the parent client area; bordered forms are centred
                ' instead.
                If frm.FormBorderStyle = FormBorderStyle.None Then
                    frm.Dock = DockStyle.Fill
                Else
                    frm.StartPosition = FormStartPosition.CenterScreen
                End If
            End If

            frm.Show()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "MyFormCollection.Add", eErrorLevel.Medium)
        End Try
    End Sub

    Public Sub Remove(ByVal frm As Form)
        Dim frmForm As Form
        Dim i As Integer
        Dim blnClosed As Boolean = False

        Try
            Hourglass(True)
            ' Clears the fifth status bar panel, which Show fills with the title of a borderless
            ' MDI child.
            If AppStatusBar IsNot Nothing Then AppStatusBar.Panels(4).Text = ""

            For i = 0 To List.Count - 1
                frmForm = CType(List.Item(i), Form)
                If frmForm Is frm Then
                    List.Remove(frmForm)
                    blnClosed = True
                    frmForm.Close()
                    Exit For
                End If
            Next

            ' A form that was never in the list is still closed.
            If Not blnClosed Then
                'Close the form, if it hasm't yet been closed
                frm.Close()
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsForms Remove " & frm.Name, eErrorLevel.Low)
        Finally
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Each pass removes, closes and disposes the first non-container form and restarts the scan,
    ''' because removing shifts later indices. The loop ends when a full scan finds none, leaving i
    ''' equal to List.Count; for example [MDI, A, B] removes A, then B, then a pass over [MDI]
    ''' leaves i = 1 and stops. MDI container forms stay in the list.
    ''' </summary>
    Public Sub CloseAll()
        Dim frm As Form
        Dim i As Integer

        Hourglass(True)
        Try
            If AppStatusBar IsNot Nothing Then AppStatusBar.Panels(4).Text = ""

            Do
                For i = 0 To List.Count - 1
                    frm = List.Item(i)
                    If Not frm.IsMdiContainer Then
                        List.Remove(frm)
                        frm.Close()
                        frm.Dispose()
                        Exit For
                    End If
                Next
            Loop Until i >= List.Count
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsForms CloseAll", eErrorLevel.Low)
        End Try
        Hourglass(False)
    End Sub

    ''' <summary>
    ''' Compares the form's Name property, not its type name; the first match wins.
    ''' </summary>
    Public Function IsLoaded(ByVal frm As String) As Boolean
        Dim frmForm As Form
        Dim i As Integer
        IsLoaded = False

        For i = 0 To List.Count - 1
            frmForm = CType(List.Item(i), Form)
            If frmForm.Name = frm Then
                IsLoaded = True
                Exit For
            End If
        Next
    End Function

    Public Function GetLoadedForm(ByVal frm As String) As Form
        Dim frmForm As Form
        Dim i As Integer
        GetLoadedForm = Nothing

        For i = 0 To List.Count - 1
            frmForm = CType(List.Item(i), Form)
            If frmForm.Name = frm Then
                GetLoadedForm = frmForm
                Exit For
            End If
        Next
    End Function

    Public Sub Show(ByVal frmName As String, ByVal MdiChild As Boolean, Optional ByVal SubClass As String = "", Optional ByVal AppExe As String = "")
        Dim objAssembly As System.Reflection.Assembly = Nothing
        Dim tpType As Type
        Dim types As Type()
        Dim strPath As String
        Dim frm As Form
        Dim childForm As Form
        Dim i As Integer

        ' When already loaded, every listed form with that name is shown (a report preview hides its
        ' calling form) and activated, which brings an MDI child to the front. It is sent back first:
        ' Mono lists a hidden MDI child first as it shows it, before its window is mapped, so the window
        ' stays behind and Activate, finding it first, does not raise it.
        If Not IsLoaded(frmName) Then
            ' A SubClass form is looaded from AppPath & SubClass & ".dll"; a missing file shows a
            ' message, logs it, and returns without creating anything.
            If SubClass <> "" Then
                Try
                    strPath = AppPath & SubClass & ".dll"
                    If File.Exists(strPath) Then
                        objAssembly = System.Reflection.Assembly.LoadFile(AppPath & SubClass & ".dll")
                    Else
                        MsgBox(myCaptions.ReadCaption("MSG_0010") & " " & SubClass, MsgBoxStyle.Critical)
                        ErrLog.WriteToErrLog(Nothing, "FormsCollection.Show SubClass", eErrorLevel.High, strPath & " not found!")
                        Exit Sub
                    End If
                Catch ex As Exception
                    ErrLog.WriteToErrLog(ex, "FormsCollection.Show SubClass", eErrorLevel.Low)
                    Exit Sub
                End Try
            Else
                ' Otherwise the form is looked up in the default executable or in AppExe with
                ' ".exe" appended, again under AppPath.
                If AppExe = "" Then AppExe = "Lanvalor.TT.Office.exe" Else AppExe = AppExe & ".exe"

                objAssembly = System.Reflection.Assembly.LoadFile(AppPath & AppExe)
            End If

            types = objAssembly.GetTypes
            'loop through all available types in the .exe and find the form that we need:
            For Each tpType In types
                ' Types are matched by simple name, so the first type in the assembly with that
                ' name is created through its parameterless constructor.
                If tpType.Name = frmName Then
                    Try
                        childForm = New Form
                        childForm = objAssembly.CreateInstance(tpType.FullName)
                        ' Added before any caption or recent-item work, so IsLoaded finds the form
                        ' even if a later step throws.
                        List.Add(childForm)
                        ' A closed form leaves the list, so the next Show opens it afresh.
                        AddHandler childForm.FormClosed, Sub() If List.Contains(childForm) Then List.Remove(childForm)
                        If blnDebug Then GetTextValues(childForm)

                        'update the list of recent forms
                        RecentItems.AddForm(frmName, MdiChild, childForm.Text, SubClass)

                        'update form captions:
                        myCaptions.LookupFormCaptions(SubClass, childForm)

                        '--- check if the form is a child form and show it:
                        If MdiChild Then
                            ' The parent comes from the global Forms collection's AppMDIForm, not
                            ' from this instance's field.
                            childForm.MdiParent = Forms.AppMDIForm
                            If childForm.FormBorderStyle <> FormBorderStyle.None Then childForm.StartPosition = FormStartPosition.CenterScreen
                            childForm.Show()

                            ' Dock is set after Show for MDI children; StartPosition is set before it.
                            If childForm.FormBorderStyle = FormBorderStyle.None Then
                                childForm.Dock = DockStyle.Fill
                                If AppStatusBar IsNot Nothing Then AppStatusBar.Panels(4).Text = childForm.Text
                            End If
                        Else
                            ' Blocks until the dialog closes; the FormClosed handler has then
                            ' already removed it from the list.
                            childForm.ShowDialog()
                        End If
                        ' After an exception, the loop goes on and tries any later type with the
                        ' same name.
                        Exit For
                    Catch ex As Exception
                        ErrLog.WriteToErrLog(ex, "FormsCollection.Show", eErrorLevel.High)
                    End Try
                End If
            Next
        Else
            For i = 0 To List.Count - 1
                frm = CType(List.Item(i), Form)
                If frm.Name = frmName Then frm.Show() : frm.SendToBack() : frm.Activate()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Recurses into containers without printing their own text, and prints each leaf control with
    ''' text as TopLevelName.ControlName|Text to the debug output.
    ''' </summary>
    Private Sub GetTextValues(ByVal con As Object)
        Dim ctrl As Control

        For Each ctrl In con.Controls
            If ctrl.Controls.Count > 0 Then
                'loop through any subcontrols
                GetTextValues(ctrl)
            Else
                If ctrl.Text <> Nothing Then
                    Debug.WriteLine(ctrl.TopLevelControl.Name & "." & ctrl.Name & "|" & ctrl.Text)
                End If
            End If
        Next
    End Sub
End Class

' Edits the application settings held in SystemGlobals.mySettings through check boxes, text fields
' and an error-level combo. On load the combo is filled first, then LoadSettings copies the stored
' values into the controls while blnLoading is raised, so the change handlers do not write them
' back; it also fills some missing keys with defaults. After that, each control change goes
' through SaveSettings, which writes the key tied to that control's name and saves the store at
' once. Other buttons open or clear the error log, send a test e-mail, or save again.
Imports System.IO
Imports RentaRio
Public Class frmSettings
    ''' <summary>
    ''' True only while LoadSettings is filling the controls, so the events it sets off return early
    ''' in SaveSettings.
    ''' </summary>
    Private blnLoading As Boolean

#Region "Form-specific Procedures"
    Private Sub frmSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The combo must be filled before LoadSettings sets SelectedIndex. The three items carry
        ' the values 1 to 3 in the same order as their indexes 0 to 2.
        With cboErrorLevel
            .Items.Clear()
            Dim myItem As New FlatComboBoxItem(SystemGlobals.myCaptions.ReadCaption("EL_01"), _
                                               "", "", "", 1)
            .Items.Add(myItem)
            myItem = New FlatComboBoxItem(SystemGlobals.myCaptions.ReadCaption("EL_02"), _
                                               "", "", "", 2)
            .Items.Add(myItem)
            myItem = New FlatComboBoxItem(SystemGlobals.myCaptions.ReadCaption("EL_03"), _
                                               "", "", "", 3)
            .Items.Add(myItem)
        End With
        LoadSettings()
    End Sub
    Private Sub LoadSettings()
        Try
            blnLoading = True

            ' A missing ShowStatusBar key defaults to True and is written back to the store.
            If SystemGlobals.mySettings("ShowStatusBar") = Nothing Then
                SystemGlobals.mySettings("ShowStatusBar") = CStr(True)
            End If
            chkShowStatus.Checked = CBool(SystemGlobals.mySettings("ShowStatusBar"))

            chkBackground.Checked = CBool(SystemGlobals.mySettings("BackgroundImage"))
            chkClearErrorLog.Checked = CBool(SystemGlobals.mySettings("ClearErrorLogOnStartup"))
            ' The stored level counts from 1 and the combo index from 0. For example, a stored "2"
            ' becomes 2.0, minus 1 gives index 1, which selects the EL_02 item. SaveSettings
            ' reverses this with index + 1.
            cboErrorLevel.SelectedIndex = CInt(CDbl(SystemGlobals.mySettings("ErrorLevel")) - 1)

            txtSmtpServer.Text = SystemGlobals.mySettings("SmtpServer")
            ' When the key is missing, the check box's current state becomes the stored value and
            ' the advanced group keeps its current visibility. Only a stored value drives the
            ' visibility.
            If SystemGlobals.mySettings("SmtpDefaultCred") = Nothing Then
                SystemGlobals.mySettings("SmtpDefaultCred") = CStr(chkSmtpDefaultCredentials.Checked)
            Else
                chkSmtpDefaultCredentials.Checked = CBool(SystemGlobals.mySettings("SmtpDefaultCred"))
                grpSMTPAdv.Visible = Not chkSmtpDefaultCredentials.Checked
            End If
            ' Works the same way for SMTPAuth: only a stored value enables or disables the user
            ' and password boxes.
            If SystemGlobals.mySettings("SMTPAuth") = Nothing Then
                SystemGlobals.mySettings("SMTPAuth") = CStr(chkSmtpAuth.Checked)
            Else
                chkSmtpAuth.Checked = CBool(SystemGlobals.mySettings("SMTPAuth"))
                txtSmtpUser.Enabled = chkSmtpAuth.Checked
                txtSmtpPwd.Enabled = chkSmtpAuth.Checked
            End If
            txtSmtpUser.Text = SystemGlobals.mySettings("SMTPUser")
            ' The password is kept encrypted with SystemGlobals.encPassword and is decrypted only
            ' for display. SaveSettings encrypts it again on each edit.
            If SystemGlobals.mySettings("SMTPPwd") <> Nothing Then
                txtSmtpPwd.Text = SystemGlobals.enc.DecryptW(SystemGlobals.encPassword, SystemGlobals.mySettings("SMTPPwd"))
            End If
        Catch ex As System.Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmSettings LoadSettings", eErrorLevel.Medium, "", False)
        Finally
            ' This runs even after a logged exception. Calling SaveSettings with no sender skips
            ' the per-control branch and just saves, which persists any defaults written above.
            blnLoading = False
            SaveSettings(Nothing, Nothing)
        End Try

    End Sub
    Private Sub frmSettings_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Keeps the button group 15 pixels in from the form's right edge at every size.
        Me.grpButtons.Left = Me.Width - Me.grpButtons.Width - 15
    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Each edit has already been saved by SaveSettings, so this saves again and then confirms
        ' with a message.
        SystemGlobals.mySettings.SaveNow()
        MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0019"), SystemFunctions.ConvString(AppGlobals.MyApp), MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Private Sub SaveSettings(ByVal sender As System.Object, ByVal e As System.EventArgs) _
       Handles chkShowStatus.CheckedChanged, _
       chkBackground.CheckedChanged, _
       chkSmtpDefaultCredentials.CheckedChanged, _
       txtSmtpServer.TextChanged, txtSmtpUser.TextChanged, txtSmtpPwd.TextChanged, chkSmtpAuth.CheckedChanged, _
       chkClearErrorLog.CheckedChanged, cboErrorLevel.SelectedIndexChanged
        Try
            Dim strName As String
            ' This blocks the events raised while LoadSettings assigns control values.
            If blnLoading Then Exit Sub
            If Not sender Is Nothing Then
                ' The control is matched by its Name through late binding. A sender whose name
                ' matches no case writes nothing, but the store is still saved.
                strName = CStr(sender.name)
                Select Case strName
                    Case "chkShowStatus"
                        SystemGlobals.mySettings("ShowStatusBar") = CStr(chkShowStatus.Checked)
                        SystemGlobals.Forms.AppStatusBar.Visible = CBool(SystemGlobals.mySettings("ShowStatusBar"))
                    Case "chkBackground"
                        SystemGlobals.mySettings("BackgroundImage") = CStr(chkBackground.Checked)
                    Case "chkClearErrorLog"
                        SystemGlobals.mySettings("ClearErrorLogOnStartup") = CStr(chkClearErrorLog.Checked)
                    Case "cboErrorLevel"
                        ' Converts the combo index back to the 1-based level: index 2 is stored as
                        ' "3".
                        SystemGlobals.mySettings("ErrorLevel") = CStr(cboErrorLevel.SelectedIndex + 1)
                    Case "txtSmtpServer"
                        SystemGlobals.mySettings("SmtpServer") = txtSmtpServer.Text
                    Case "chkSmtpDefaultCredentials"
                        SystemGlobals.mySettings("SmtpDefaultCred") = CStr(chkSmtpDefaultCredentials.Checked)
                        grpSMTPAdv.Visible = Not chkSmtpDefaultCredentials.Checked
                    Case "chkSmtpAuth"
                        SystemGlobals.mySettings("SMTPAuth") = CStr(chkSmtpAuth.Checked)
                        txtSmtpUser.Enabled = chkSmtpAuth.Checked
                        txtSmtpPwd.Enabled = chkSmtpAuth.Checked
                    Case "txtSmtpUser"
                        SystemGlobals.mySettings("SMTPUser") = txtSmtpUser.Text
                    Case "txtSmtpPwd"
                        SystemGlobals.mySettings("SMTPPwd") = SystemGlobals.enc.EncryptW(SystemGlobals.encPassword, txtSmtpPwd.Text)
                End Select
            End If
            SystemGlobals.mySettings.SaveNow()
        Catch ex As System.Exception
            ' With no sender, the log entry omits the control name, because reading sender.name
            ' would fail.
            If sender Is Nothing Then
                SystemGlobals.ErrLog.WriteToErrLog(ex, "frmSettings SaveSettings ", eErrorLevel.Medium, "", False)
            Else
                SystemGlobals.ErrLog.WriteToErrLog(ex, "frmSettings SaveSettings " & sender.name, eErrorLevel.Medium, "", False)
            End If
        End Try
    End Sub
    Private Sub btnErrorLogView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnErrorLogView.Click
        ' Resume Next means a failure to start Notepad passes silently.
        On Error Resume Next
        If IO.File.Exists(SystemGlobals.ErrLog.sErrorLog) Then
            Shell("notepad.exe " & SystemGlobals.ErrLog.sErrorLog, AppWinStyle.NormalFocus)
        Else
            MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0020"), MsgBoxStyle.Exclamation, AppGlobals.MyApp)
        End If
    End Sub
    ''' <summary>
    ''' There are three outcomes: the log is cleared (MSG_0021), the log is still present after
    ''' Clear (MSG_0001), or there is no log to clear (MSG_0020).
    ''' </summary>
    Private Sub btnErrorLogClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnErrorLogClear.Click
        On Error Resume Next
        If IO.File.Exists(SystemGlobals.ErrLog.sErrorLog) Then
            SystemGlobals.ErrLog.Clear()
            ' Clear ignores its own errors, so a log file still there means it failed.
            If Not IO.File.Exists(SystemGlobals.ErrLog.sErrorLog) Then
                MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0021"), MsgBoxStyle.Information, AppGlobals.MyApp)
            Else
                MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0001"), MsgBoxStyle.Exclamation, AppGlobals.MyApp)
            End If
        Else
            MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0020"), MsgBoxStyle.Exclamation, AppGlobals.MyApp)
        End If
    End Sub
    Private Sub btnSmtpTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSmtpTest.Click
        Dim myMailer As New clsEmailMessage
        ' LookupUserDetails must run first so that From is filled, because the test mail goes back
        ' to the sender's own address.
        myMailer.LookupUserDetails()
        myMailer.SendTo = myMailer.From
        myMailer.Subject = "Lanvalor T&T test e-mail"
        myMailer.MessageText = "---This is a test e-mail---"
        ' Only success is reported here. A failed send shows nothing in this handler.
        If myMailer.SendEmail Then
            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0034"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
#End Region

End Class

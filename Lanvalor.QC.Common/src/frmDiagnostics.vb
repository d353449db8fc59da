' Shows the error log or the sync log for the last seven days in a grid. It lets the user save the
' chosen log as a text file, or zip both logs and send them as an alert attachment. Picking an
' item in the log dropdown reloads the grid, and Load picks the first item, so the error log shows
' first. The save and email paths each read the logs again rather than reusing the grid's table;
' the email path builds its files through SaveLogFile.
Option Explicit On

Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports System.Windows.Forms

Public Class frmDiagnostics

    ''' <summary>
    ''' Sync-log source shared by the grid fill, the save button and SaveLogFile; the error log
    ''' comes from ErrLog instead.
    ''' </summary>
    Private SyncLog As New clsSyncLog

    Private Sub frmDiagnostics_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Undoes the registration made in Load, so the form list does not keep a closed form.
        myForms.Remove(Me, False)
    End Sub

    Private Sub frmDiagnostics_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.MdiParent = myForms.AppMDIForm
            Me.Dock = DockStyle.Fill

            ' Registered here and removed again in FormClosed.
            myForms.Add(Me)
            tbtnEmail.Text = myResources.LookupResource("CAP_andEmail")
            tbtnSave.Text = myResources.LookupResource("CAP_andSave")
            tbtnClose.Text = myResources.LookupResource("CAP_andClose")

            FormatControls(Me)
            Dim ftFontType As New System.Drawing.Font("Verdana", CSng(QMSSettings.Item("FontSize")))
            Me.Font = ftFontType
            tcboLog.Font = ftFontType

            FormatWinGrid(gridLog, False, False)

            With tcboLog
                .Items.Add(myResources.LookupResource("CAP_ErrorLog"))
                .Items.Add(myResources.LookupResource("CAP_SyncLog"))
                ' Setting the index raises SelectedIndexChanged, which fills the grid, and this
                ' happens after FormatWinGrid so the first fill uses the formatted grid. Index 0
                ' is the error log and index 1 the sync log, the order every handler in this class
                ' relies on.
                .SelectedIndex = 0
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDiagnostics Load", eErrorLevel.High, "", False, 0)
        End Try

    End Sub

    Private Sub tbtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnSave.Click
        Try
            Dim strFileName As String
            Dim dlgFileLog As New SaveFileDialog

            dlgFileLog.DefaultExt = ".txt"

            'Get the default file name
            If tcboLog.SelectedIndex <= 0 Then
                strFileName = "ErrorLog"
            Else
                strFileName = "SyncLog"
            End If
            ' Appends the date as year, two-digit month and two-digit day, so a month of 3 and a
            ' day of 9 become 03 and 09 and the names sort by date; the .txt extension comes from
            ' DefaultExt.
            strFileName = strFileName & CStr(Today.Year) & Format(Today.Month, "00") & Format(Today.Day, "00")
            dlgFileLog.FileName = strFileName
            dlgFileLog.Filter = "Text File|*.txt"
            dlgFileLog.FilterIndex = 1

            If dlgFileLog.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim sw As IO.TextWriter

                strFileName = dlgFileLog.FileName

                ' An index of 0 or less, including -1 when nothing is selected, picks the error
                ' log, matching the default file name chosen above.
                If tcboLog.SelectedIndex <= 0 Then
                    ' False opens the file for overwrite, so choosing an existing file replaces
                    ' its content.
                    sw = New IO.StreamWriter(strFileName, False)
                    ' The window starts seven days before now, the same span the grid shows.
                    sw.WriteLine(ErrLog.GetLog(DateAdd(DateInterval.Day, -7, Now)).ToString)
                    sw.Close()
                Else
                    sw = New IO.StreamWriter(strFileName, False)
                    sw.WriteLine(SyncLog.GetLogString(DateAdd(DateInterval.Day, -7, Now)).ToString)
                    sw.Close()
                End If

            End If

            dlgFileLog = Nothing

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDiagnostics tbtnSave_Click", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub

    Private Sub tbtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnClose.Click
        Me.Close()
    End Sub

    Private Sub tcboLog_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tcboLog.SelectedIndexChanged
        Try
            Dim dtLog As DataTable

            Hourglass(True)

            If tcboLog.SelectedIndex <= 0 Then
                dtLog = ErrLog.GetLogDT(DateAdd(DateInterval.Day, -7, Now))
            Else
                dtLog = SyncLog.GetLog(DateAdd(DateInterval.Day, -7, Now))
            End If
            FillGridFromTable(gridLog, dtLog)
            ' Each column is capped at half the form's width before auto-sizing, so on a form 1000
            ' pixels wide no column grows past 500 and one long message cannot push the others off
            ' screen.
            With gridLog.DisplayLayout.Bands(0)
                Dim i As Integer
                For i = 0 To .Columns.Count - 1
                    .Columns(i).MaxWidth = CInt(Me.Width * 0.5)
                Next
            End With
            ' Sizes only to the rows currently visible, so longer values further down can stay
            ' clipped.
            gridLog.DisplayLayout.PerformAutoResizeColumns(False, Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDiagnostics tbtnSave_Click", eErrorLevel.Low, "", False, 0)
        Finally
            ' Runs even when loading fails, so the wait cursor set above is always cleared.
            Hourglass(False)
        End Try

    End Sub

    Private Sub gridLog_ClickCell(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ClickCellEventArgs) Handles gridLog.ClickCell
        ' Shows the full text of the clicked cell, which the width cap may have cut off in the
        ' grid.
        txtDetail.Text = e.Cell.Value.ToString
    End Sub

    Private Sub tbtnEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnEmail.Click
        Try
            Dim config As New clsConfig
            'Get the destination email address.
            Dim strTo As String = InputBox(myResources.LookupResource("CAP_SendLogsTo"), ApplicationName, "support@vendor.example")
            ' When IsNull accepts the reply nothing is sent, and the wait cursor has not been
            ' turned on yet.
            If IsNull(strTo) Then Exit Sub
            Hourglass(True)

            Dim alert As New clsActiveAlert
            alert.SendTo = strTo
            ' 0 selects the error log and 1 the sync log, the same convention as the dropdown
            ' indexes.
            Dim strErrFileName As String = SaveLogFile(0)
            Dim strSyncFileName As String = SaveLogFile(1)
            ' The archive sits in the temp folder beside the two text files and carries the same
            ' date stamp as their names.
            Dim strZipFileName As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & "GLQCLogs_" & CStr(Today.Year) & Format(Today.Month, "00") & Format(Today.Day, "00") & ".zip"
            Dim z As New C1.C1Zip.C1ZipFile(strZipFileName, True)
            z.Entries.Add(strErrFileName)
            z.Entries.Add(strSyncFileName)
            z.Close()
            alert.Attachments.Add(strZipFileName, Nothing, Nothing, Nothing)

            alert.Subject = ApplicationName & " Application Logs: " & DateTime.Now
            Dim bodytext As New System.Text.StringBuilder
            bodytext.AppendLine("User:" & myUser.FullName)
            bodytext.AppendLine("Machine Name: " & My.Computer.Name)
            bodytext.AppendLine("SQL Server:" & QMSSettings.Item("ServerName"))
            bodytext.AppendLine("Database:" & QMSSettings.Item("DatabaseName"))

            ' GetEntryAssembly returns Nothing when no managed entry point started the process, so
            ' the assembly holding this form supplies the version instead.
            Dim objExeVersion As FileVersionInfo = FileVersionInfo.GetVersionInfo( _
            If(Reflection.Assembly.GetEntryAssembly(), Reflection.Assembly.GetExecutingAssembly()).Location)
            bodytext.AppendLine("Version:" & objExeVersion.FileVersion)
            bodytext.AppendLine("Culture:" & myCulture.DisplayName)
            alert.Message = bodytext.ToString

            ' CreateAlert reports success as a Boolean; success shows a different message offline
            ' than online, and False shows the generic error text.
            If alert.CreateAlert Then
                If IsOffline() Then
                    CustomMessageBox(myResources.LookupResource("MSG_EmailOnNextSync"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 0, 0)
                Else
                    CustomMessageBox(myResources.LookupResource("MSG_EmailSent"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 0, 0)
                End If
            Else
                CustomMessageBox(My.Resources.EL_Error, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 0, 0)
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDiagnostics tbtnEmail_Click", eErrorLevel.Low, "", False, 0)

        Finally
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one log's last seven days to a dated text file in the temp folder and returns its
    ''' full path, or Nothing after logging the error if any step fails. An intType of 0 or less
    ''' means the error log, and anything higher the sync log.
    ''' </summary>
    Private Function SaveLogFile(ByVal intType As Integer) As String
        Dim strFileName As String
        Try

            If intType <= 0 Then
                strFileName = "ErrorLog" & "_"
            Else
                strFileName = "SyncLog" & "_"
            End If
            strFileName = strFileName & CStr(Today.Year) & Format(Today.Month, "00") & Format(Today.Day, "00") & ".txt"
            strFileName = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & strFileName

            ' A failed delete, for example on a locked file, is swallowed here, and the writer
            ' below still runs.
            Try
                If System.IO.File.Exists(strFileName) Then
                    System.IO.File.Delete(strFileName)
                End If

            Catch ex As Exception

            End Try

            Dim content As String
            If intType <= 0 Then
                content = ErrLog.GetLog(DateAdd(DateInterval.Day, -7, Now)).ToString
            Else
                content = SyncLog.GetLogString(DateAdd(DateInterval.Day, -7, Now)).ToString
            End If
            ' The writer opens in append mode, so a fresh file results only when the delete above
            ' succeeded; otherwise the earlier content stays ahead of the new.
            Dim sw As IO.TextWriter = New IO.StreamWriter(strFileName, True)
            sw.WriteLine(content)
            sw.Close()
            Return strFileName

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDiagnostics tbtnSave_Click", eErrorLevel.Low, "", False, 0)
            Return Nothing
        End Try

    End Function

End Class

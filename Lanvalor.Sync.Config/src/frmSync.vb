' Runs a data synchronisation as soon as the form is first shown and reports the outcome in
' message boxes. Load prepares the module settings, font and owner link, then Activated calls
' Synchronise. While the sync client's Sync runs, its SyncProgress event copies the client's log
' and progress into the text box and progress bar. A failed server ping sets an error flag, so the
' next activation closes the form instead of syncing. When downloads remain and the user answers
' Yes, Synchronise calls itself again for another pass.
Imports Lanvalor.Sync.Common
Imports Lanvalor.QC.Common

Public Class frmSync
    Private WithEvents _synchroniseClient As clsSyncClient
    ''' <summary>
    ''' Set only when the server ping fails; the next Activated sees it and closes and disposes the
    ''' form rather than retrying.
    ''' </summary>
    Private _isErrorState As Boolean = False

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Private Sub frmSync_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        Try
            If Me._isErrorState Then
                Me.Close()
                Me.Dispose()
                Exit Sub
            End If

            ' Activated fires every time the form regains focus, so once SyncProgress has written
            ' to the log, later activations do not start another sync.
            If Me.txtSyncLog.Text = String.Empty Then
                SystemGlobals.Hourglass(True)
                ' Refresh paints the form before Synchronise blocks the UI thread for the whole
                ' sync.
                Me.Refresh()
                Me.Synchronise()
            End If
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "frmSync_Activated", QC.Common.eErrorLevel.Fatal)
        End Try
    End Sub

    Private Sub frmSync_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Try
            ' Opened from QC Mobile, whose start-up does not set the sync module's config and log as Sync Config's does.
            InitialiseModule()
            FormatControls(Me)
            With Me
                Dim sFontsize As String
                ' CSng on the next line throws if this setting is not numeric; the Catch logs it
                ' at Moderate level and skips the rest of the setup.
                sFontsize = QMSSettings.Item("FontSize")

                Dim newFont As New Font("Verdana", CSng(sFontsize))
                Me.Font = newFont
                .StartPosition = FormStartPosition.CenterScreen
                myForms.AppMDIForm = Me.Owner
            End With
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "frmSync_Load", QC.Common.eErrorLevel.Moderate)
        End Try
    End Sub

    Private Sub Synchronise()
        Dim sUrl As String

        ' A new client is created on every call, including the recursive ones, and WithEvents
        ' rebinds SyncProgress to it.
        Me._synchroniseClient = New clsSyncClient()
        Try
            sUrl = SyncConfig.GetConfigSetting("Sync_ServiceURL", myReg)
            If Me._synchroniseClient.PingServer(sUrl) Then
                With Me._synchroniseClient
                    .DatabaseConnection = myDb.cnn
                    If .Sync Then
                        ' Empty warnings mean a clean run; any warning text leads to the warning
                        ' box instead of the remaining-downloads prompt.
                        If Me._synchroniseClient.SyncWarnings.ToString.Length = 0 Then
                            If Me._synchroniseClient.SyncDownloadsRemainingText.Length > 0 Then
                                ' A Sync_AutoContinue value of 1 gives a 20-second countdown that
                                ' ends on the default Yes. A missing value or any other value
                                ' gives 0, so the dialog waits for the user.
                                Dim iSecs = If(IsNull(SyncConfig.GetConfigSetting("Sync_AutoContinue")), 0, If(SyncConfig.GetConfigSetting("Sync_AutoContinue") = 1, 20, 0))
                                Dim answer As Integer
                                If iSecs > 0 Then
                                    answer = SystemGlobals.CustomMessageBox(Me._synchroniseClient.SyncDownloadsRemainingText.ToString & vbNewLine & " Auto continue in " & iSecs & " seconds", ApplicationName,
                                                                                MessageBoxButtons.YesNo, MessageBoxIcon.Information,
                                                                                MessageBoxDefaultButton.Button1, 0, iSecs)
                                Else
                                    answer = SystemGlobals.CustomMessageBox(Me._synchroniseClient.SyncDownloadsRemainingText.ToString, ApplicationName,
                                                                                MessageBoxButtons.YesNo, MessageBoxIcon.Information,
                                                                                MessageBoxDefaultButton.Button1, 0, iSecs)

                                End If
                                ' Yes runs another pass that pulls the next batch; the call to
                                ' Close below then runs again when the recursion returns. No exits
                                ' here and skips Close, so the form stays open.
                                If answer = Windows.Forms.DialogResult.Yes Then
                                    Me.Synchronise()
                                Else
                                    Exit Sub
                                End If
                            Else
                                SystemGlobals.CustomMessageBox("Sync Complete!", ApplicationName,
                                                           MessageBoxButtons.OK, MessageBoxIcon.Information,
                                                           MessageBoxDefaultButton.Button1, 0, 0)
                            End If
                        Else
                            SystemGlobals.CustomMessageBox($"Sync Complete but some errors occurred!{Environment.NewLine}" &
                                                       $"{Me._synchroniseClient.SyncWarnings.ToString}{Environment.NewLine}" &
                                                       $"Please check sync log for more details.", ApplicationName,
                                                       MessageBoxButtons.OK, MessageBoxIcon.Warning,
                                                       MessageBoxDefaultButton.Button1, 0, 0)
                        End If
                        ' Reached after every successful Sync except a No answer. A failed Sync
                        ' only shows the error box and leaves the form open.
                        Me.Close()

                    Else
                        SystemGlobals.CustomMessageBox("Sync Failed! See error log for more details",
                                                   ApplicationName, MessageBoxButtons.OK,
                                                   MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 0, 0)
                    End If
                End With
            Else
                Me._isErrorState = True
                SystemGlobals.CustomMessageBox(myResources.LookupResource("MSG_SyncConnectionFailure"),
                                   ApplicationName, MessageBoxButtons.OK,
                                   MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 0, 0)
            End If
        Catch ex As Exception
            ' Exceptions are logged at Fatal level and the form is left open with whatever log
            ' text has been written.
            SyncLog.SaveErrorLogEntry(ex, "Synchronise", QC.Common.eErrorLevel.Fatal, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Raised by the client while Sync runs, so it runs within the blocking Synchronise call. The
    ''' whole log is copied each time and the caret is moved to its end.
    ''' </summary>
    Private Sub SyncClient_SyncProgress() Handles _synchroniseClient.SyncProgress
        Me.txtSyncLog.Text = Me._synchroniseClient.SyncTextLog.ToString()
        Me.txtSyncLog.DeselectAll()
        Me.txtSyncLog.SelectionStart = Me.txtSyncLog.TextLength
        ' The progress bar throws if the value falls outside its Minimum and Maximum, so Progress
        ' must stay within that range.
        Me.pbarSync.Value = CInt(Me._synchroniseClient.Progress)
    End Sub
End Class

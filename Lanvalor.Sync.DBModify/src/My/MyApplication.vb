Imports Lanvalor.QC.Common

Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Closes the shared connection only when it exists and is still open. Startup closes it
        ''' after writing its log entry, so this handles a connection that was left open later in
        ''' the run.
        ''' </summary>
        Private Sub MyApplication_Shutdown(sender As Object, e As System.EventArgs) Handles Me.Shutdown
            If SystemGlobals.myDb IsNot Nothing AndAlso SystemGlobals.myDb.cnn.State = ConnectionState.Open Then
                SystemGlobals.myDb.cnn.Close()
            End If
        End Sub

        Private Sub MyApplication_Startup(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' The hourglass is reset after the Try block, so it is restored on every path out of
            ' startup, including Exit Try and a caught exception.
            SystemGlobals.Hourglass(True)
            SystemGlobals.ApplicationName = My.Application.Info.Description
            SystemGlobals.ErrLog = New clsErrorLog
            ' ErrLog and SyncConfig are created before the Try, so the Catch can always fall back
            ' to ErrLog.
            modGlobals.SyncConfig = New clsSyncConfig
            Try
                ' The log file sits in the application folder, and it is set and cleared before
                ' the argument loop writes its first entries.
                SystemGlobals.ErrLog.strErrorLog = My.Application.Info.DirectoryPath & "\DBModify.log"
                SystemGlobals.ErrLog.Clear()
                SystemGlobals.ErrLog.SetupEventLog("LanvalorDBModify")

                Dim blnSetup As Boolean = False
                Dim strArg As String
                ' UCase makes each switch match regardless of case. Unknown arguments are logged
                ' and otherwise ignored, and a repeated switch just sets the same flag again.
                For Each strArg In e.CommandLine
                    SystemGlobals.ErrLog.WriteToErrLog(Nothing, "MyApplication_Startup", eErrorLevel.Information, "Started with parameter: " & strArg, True, 0)
                    If UCase(strArg) = "/DEBUG" Then
                        SystemGlobals.blnDebug = True
                    ElseIf UCase(strArg) = "/SETUP" Then
                        ' blnSetup is used only as the argument to the clsDatabase constructor.
                        blnSetup = True
                    ElseIf UCase(strArg) = "/ATTACHMENT" Then
                        modGlobals.blnAttachmentImport = True
                    End If
                Next

                LocalizationFunctions.SetCurrentCulture("")
                SystemGlobals.RegSettings = True
                SystemGlobals.myDb = New clsDatabase(blnSetup)
                If Not SystemGlobals.myDb.IsInitialised() Then
                    ' Cancelling the Startup event stops the application before the main form is
                    ' shown. Exit Try jumps straight to the hourglass reset.
                    e.Cancel = True
                    Exit Try
                End If

                SystemGlobals.myDb.AppName = "Lanvalor DB Modify"
                ' The version comes from the .exe named after the assembly in the application
                ' folder. If that file is missing, the exception is logged by the Catch.
                Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".exe")
                SystemGlobals.myDb.AppVersion = fvi.FileVersion
                ' The connection is opened here only to write the start entry and is then closed.
                ' frmMain_Load opens it again.
                If SystemGlobals.myDb.OpenConnection(True) Then
                    modGlobals.SyncLog = New clsSyncLog
                    modGlobals.SyncLog.SaveLogEntry("I", "Application started successfully v" & fvi.FileVersion)
                    SystemGlobals.myDb.cnn.Close()
                Else
                    e.Cancel = True
                End If
            Catch ex As Exception
                ' Errors go to the sync log once it exists, and to ErrLog before that.
                If modGlobals.SyncLog IsNot Nothing Then
                    modGlobals.SyncLog.SaveErrorLogEntry(ex, "MyApplication_Startup", eErrorLevel.Critical, "", False, 0)
                Else
                    SystemGlobals.ErrLog.WriteToErrLog(ex, "MyApplication_Startup", eErrorLevel.Critical, "", False, 0)
                End If
            End Try
            SystemGlobals.Hourglass(False)
        End Sub

        Private Sub MyApplication_UnhandledException(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            If SystemGlobals.ErrLog IsNot Nothing Then
                SystemGlobals.ErrLog.WriteToEventLog("ERROR in MyApplication_UnhandledException:" & vbCrLf & e.Exception.Message, EventLogEntryType.Error)
                If modGlobals.SyncLog IsNot Nothing Then
                    modGlobals.SyncLog.SaveErrorLogEntry(e.Exception, "MyApplication_UnhandledException", eErrorLevel.Information, "", False, 0)
                Else
                    SystemGlobals.ErrLog.WriteToErrLog(e.Exception, "MyApplication_UnhandledException", eErrorLevel.Information, "", False, 0)
                End If
            Else
                ' Without ErrLog there is nowhere to log, so the error is shown to the user
                ' instead.
                MessageBox.Show("An unhandled application error has occured!" & vbCrLf & e.Exception.Message & e.Exception.StackTrace, SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End If
            ' Setting ExitApplication to False keeps the application running after the exception
            ' has been logged or shown.
            e.ExitApplication = False
        End Sub

        Private Sub DebugInstaller()
            ' Debugger.Break stops in an attached debugger, or offers to attach one if none is
            ' running.
            Debugger.Break()
        End Sub

    End Class

End Namespace

' Application lifecycle handlers for the config client. Startup builds the shared error log,
' config and sync log objects, reuses or creates the registry object, and reads command-line
' switches. It then builds the database object and test-opens its connection, cancelling startup
' if either step fails, and finally turns on performance logging when the config asks for it. A
' second launch brings back the main form from a wait state. Shutdown closes any open connection.
' Unhandled exceptions are logged, or shown if no log exists yet, and the application keeps
' running.
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Common.MathFunctions
Imports Lanvalor.QC.Common.RuntimeFunctions
Imports Lanvalor.QC.Common.LocalizationFunctions
Imports Lanvalor.QC.Common.FileFunctions
Imports Lanvalor.QC.Common.clsPerformanceMonitor
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Runtime.CompilerServices
Imports Lanvalor.Sync.Common.SyncGlobals

Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Returns False if clsDatabase throws or reports itself not initialised. The name and
        ''' version are stamped only on success.
        ''' </summary>
        Private Function SetupMyDb(appName As String, Optional setup As Boolean = False) As Boolean
            Try
                'main db class
                myDb = New clsDatabase(setup)
                If Not myDb.IsInitialised() Then Return False
                myDb.AppName = appName
                myDb.AppVersion = My.Application.Info.Version.ToString()

                Return True
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "MyApplication_Startup SetMyDb", eErrorLevel.low, "", False, 0)
                Return False
            End Try
        End Function

        Private Sub SetupPerformanceMonitor(reg As clsRegistry)
            Try
                Dim enabled = SyncConfig.GetConfigSetting("PerformanceMonitor", reg)
                ' A setting equal to Nothing leaves monitoring off, and AndAlso skips the second
                ' test in that case. Any error here is logged at info level and does not stop
                ' startup.
                If Not enabled = Nothing AndAlso enabled Then
                    'grab the high performance monitor
                    myPerformance = New clsPerformanceMonitor(eLogTo.txtFile)
                    myPerformance.LogEvent("Log Test", True)
                End If
            Catch ex As Exception
                SyncLog.SaveErrorLogEntry(ex, "MyApplication_Startup PerformanceMonitor", eErrorLevel.info, "", False, 0)
            End Try
        End Sub

        Private Sub MyApplication_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown
            If myDb IsNot Nothing Then
                ' myDb is Nothing when startup failed before creating it. A connection that is not
                ' Open is left alone.
                If myDb.cnn.State = ConnectionState.Open Then myDb.cnn.Close()
            End If
        End Sub

        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            Hourglass(True)

            ApplicationName = My.Application.Info.Description
            ' These are created before any Try, so the Catch blocks below can log through them.
            ErrLog = New clsErrorLog
            SyncConfig = New clsSyncConfig
            SyncLog = New clsSyncLog

            Try
                'don't recreate the registry if it's already been setup - for those application developers using this as the application objects
                If myReg Is Nothing Then myReg = New clsRegistry
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "MyApplication_Startup registry setup", eErrorLevel.low, "", False, 0)
            End Try
            
            Try
                'check for additional parameter for running setup
                Dim setup = False
                ' Switches are matched without regard to case and may be combined. Unknown
                ' switches are ignored.
                For Each S As String In e.CommandLine
                    Select Case UCase(S)
                        Case "/DEBUG"
                            blnDebug = True
                        Case "/SETUP"
                            setup = True
                        Case "/HIDE"
                            ' Started with Windows (chkStartup's entry): wait hidden in the tray, as after a user close.
                            My.Forms.frmMain.FormState = frmMain.eFormState.Hidden
                            ' Setting FormState alone does not hide the window. This handler sets
                            ' it invisible as soon as it is first shown.
                            AddHandler My.Forms.frmMain.Shown, Sub() My.Forms.frmMain.Visible = False
                    End Select
                Next

                Call SetCurrentCulture("")

                RegSettings = True
                RegKey = My.Settings.RegistryKey
                Dim dbReady = SetupMyDb("Lanvalor Sync Client Config", setup)
                ' The connection is opened only as a check and is closed at once. Setting e.Cancel
                ' ends the application before the main form opens.
                If dbReady AndAlso myDb.OpenConnection(True) Then
                    myDb.cnn.Close()
                Else
                    'something went wrong with creating the database object so don't start up
                    e.Cancel = True
                End If

                Call SetupPerformanceMonitor(myReg) 'grab the high performance monitor
            Catch ex As Exception
                SyncLog.SaveErrorLogEntry(ex, "MyApplication_Startup", eErrorLevel.medium, "", False, 0)
            End Try

            ' This is reached even after an exception, because the Catch above swallows it.
            Hourglass(False)
        End Sub

        Private Sub MyApplication_StartupNextInstance(sender As Object, e As StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            With My.Forms.frmMain
                ' Only states valued above Running are treated as wait states. A form already
                ' running is not touched.
                If .FormState > frmMain.eFormState.Running Then
                    'must be in some sort of wait state so bring it up like start
                    .FormState = frmMain.eFormState.Running
                    .Visible = True
                    .ShowInTaskbar = True
                    ' A restored form always reopens on the status tab.
                    .tbcConfig.SelectedTab = .tabStatus
                    .WindowState = FormWindowState.Normal
                    .BringToFront()
                End If
            End With
        End Sub

        Private Sub MyApplication_UnhandledException(sender As Object, e As ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            If SyncLog IsNot Nothing Then
                SyncLog.SaveErrorLogEntry(e.Exception, "MyApplication_UnhandledException", eErrorLevel.medium, "", False, 0)
            Else
                MessageBox.Show("An unhandled application error has occured!" & vbCrLf & e.Exception.Message & e.Exception.StackTrace, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' The application keeps running after every unhandled exception, whichever way it was
            ' reported.
            e.ExitApplication = False
        End Sub

    End Class

End Namespace

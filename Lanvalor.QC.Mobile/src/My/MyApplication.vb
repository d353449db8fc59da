' Handles the mobile client's lifetime events. Startup fills the shared SystemGlobals in order
' (error log, resources, registry, then the database object), runs database setup when needed,
' opens a connection and requires a successful login. Any failed step sets e.Cancel, which stops
' the application before the main form opens, so later steps can rely on the globals that earlier
' steps created. When the online server is initialised, the user is first offered an online
' session. Shutdown signs out, closes the connection and saves settings, and unhandled exceptions
' are reported without ending the application.
Imports Lanvalor.QC

Namespace My

    Partial Friend Class MyApplication
        ''' <summary>
        ''' The whole block is guarded by myDb because startup can be cancelled before SetupMyDb
        ''' creates it. The user is signed out while the connection is still open, and settings are
        ''' saved only when a database object exists.
        ''' </summary>
        Private Sub MyApplication_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown
            If Lanvalor.QC.Common.SystemGlobals.myDb IsNot Nothing Then
                If Lanvalor.QC.Common.SystemGlobals.myUser IsNot Nothing Then Lanvalor.QC.Common.SystemGlobals.myUser.SignOut()
                If Lanvalor.QC.Common.SystemGlobals.myDb.cnn.State = ConnectionState.Open Then Lanvalor.QC.Common.SystemGlobals.myDb.cnn.Close()
                Lanvalor.QC.Common.SystemGlobals.QMSSettings.Save()
            End If
        End Sub

        Private Sub MyApplication_Startup(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Lanvalor.QC.Common.SystemGlobals.Hourglass(True)

            ' The application name comes from the assembly description and is used as the caption
            ' of every message box shown below.
            Common.SystemGlobals.ApplicationName = My.Application.Info.Description

            ' Creates an Error Log
            Common.SystemGlobals.ErrLog = New Common.clsErrorLog

            ' Creates Resources collection
            Common.SystemGlobals.myResources = New Common.clsResources(0)

            ' Setup registry
            If Lanvalor.QC.Common.SystemGlobals.myReg Is Nothing Then Lanvalor.QC.Common.SystemGlobals.myReg = New Common.clsRegistry

            ' Setup runs when any argument asks for it, or when the saved database settings were
            ' never initialised. Declining or abandoning setup cancels startup.
            If IsDatabaseSetupRequired(e.CommandLine.ToList) Then
                If Not Common.clsDatabase.SetupDatabaseSettings Then
                    ' Didn't complete setup so cancel
                    e.Cancel = True
                    Exit Sub
                End If
            End If
            ' Creates the database object
            If Not SetupMyDb("Lanvalor QC Mobile") Then
                ' If we cannot open the database then none of the rest will work.  Exit program.
                e.Cancel = True
                Exit Sub
            End If

            ' Now we can fully log any errors
            Common.SystemGlobals.blnDebug = IsInDebugMode(e.CommandLine.ToList)

            Try
                ' Online mode sets blnGoOnline before opening the connection. Declining the prompt
                ' resets the flag, and control falls through to the ordinary path below, which
                ' opens the connection again.
                If Common.SystemGlobals.QMSSettings("Online_ServerInitialised") = True Then
                    Common.SystemGlobals.myDb.blnGoOnline = True
                    If Common.SystemGlobals.myDb.OpenConnection(True) Then
                        Common.LocalizationFunctions.SetCurrentCulture("")

                        SetupPerformanceMonitor()

                        If MessageBox.Show(Common.SystemGlobals.myResources.LookupResource("MSG_GoOnline"), Common.SystemGlobals.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            Common.SystemGlobals.myUser = New Common.clsUser
                            If Not Common.SystemGlobals.myUser.ShowLogin(True) Then
                                e.Cancel = True : Exit Sub
                            End If
                            ' Exit Try skips the offline connection, the update check and the
                            ' offline login, so an online session never checks for updates.
                            Exit Try
                        Else
                            Common.SystemGlobals.myDb.blnGoOnline = False
                        End If
                    Else
                        ' A failed online connection cancels startup instead of falling back to
                        ' the offline path.
                        e.Cancel = True : Exit Sub
                    End If
                End If
                If Common.SystemGlobals.myDb.OpenConnection(True) Then
                    Common.LocalizationFunctions.SetCurrentCulture("")

                    SetupPerformanceMonitor()

                    ' Updates are checked after the connection opens but before login. If an
                    ' update is launched, startup is cancelled so the old version closes.
                    If IsApplicationUpdating() Then
                        e.Cancel = True : Exit Sub
                    End If
                    Common.SystemGlobals.myUser = New Common.clsUser
                    If Not Common.SystemGlobals.myUser.ShowLogin(False) Then
                        e.Cancel = True : Exit Sub
                    End If
                Else
                    e.Cancel = True : Exit Sub
                End If
            Catch ex As Exception
                ' Exceptions are logged and startup is cancelled, so the main form does not open
                ' without a signed-in user.
                Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "MyApplication_Startup", Common.eErrorLevel.High, "", False, 0)
                e.Cancel = True
            End Try
            Lanvalor.QC.Common.SystemGlobals.Hourglass(False)
        End Sub

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException

            If Common.SystemGlobals.ErrLog IsNot Nothing Then
                Common.SystemGlobals.ErrLog.WriteToErrLog(e.Exception, "MyApplication_UnhandledException", Common.eErrorLevel.High, "", False, 0)
            Else
                Common.SystemGlobals.CustomMessageBox(Common.SystemGlobals.myResources.LookupResource("MSG_GenericSomethingWentWrong") & vbNewLine & e.Exception.Message & e.Exception.StackTrace, Common.SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 0, 0)
            End If
            ' Setting ExitApplication to False keeps the application running after any unhandled
            ' exception, once it has been logged or shown.
            e.ExitApplication = False

        End Sub

        ''' <summary>
        ''' The match is case-insensitive and uses Contains, so "/setup", "/Setup" and "x/SETUPy"
        ''' all force setup.
        ''' </summary>
        Private Function IsDatabaseSetupRequired(commandline As List(Of String)) As Boolean
            For Each cmd As String In commandline
                If UCase(cmd).Contains("/SETUP") Then
                    Return True
                End If
            Next
            Return Not Common.clsDatabase.AreSettingsInitialised

        End Function

        ''' <summary>
        ''' Debug mode uses the same case-insensitive substring match on "/DEBUG". Without it,
        ''' blnDebug is False.
        ''' </summary>
        Private Function IsInDebugMode(commandline As List(Of String)) As Boolean

            For Each cmd As String In commandline
                If UCase(cmd).Contains("/DEBUG") Then
                    Return True
                End If
            Next
            Return False
        End Function

        Private Function SetupMyDb(appName As String) As Boolean
            ' Creates the database object
            Try
                ' RegKey is assigned before clsDatabase is constructed, so the key is in place
                ' during construction.
                Common.SystemGlobals.RegKey = My.Settings.RegistryKey
                Common.SystemGlobals.myDb = New Common.clsDatabase(False)
                ' An uninitialised database object still stays in myDb, but returning False
                ' cancels startup.
                If Not Common.SystemGlobals.myDb.IsInitialised Then Return False

                ' Sets the name and version of the app for future logging
                Common.SystemGlobals.myDb.AppName = appName
                Common.SystemGlobals.myDb.AppVersion = My.Application.Info.Version.ToString
                Return True
            Catch ex As Exception
                Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "MyApplication_Startup SetMyDb", Common.eErrorLevel.Medium, "", False, 0)
                Return False
            End Try
        End Function

        Private Sub SetupPerformanceMonitor()
            Try
                ' The setting is read with a default of Nothing. A missing or False value leaves
                ' myPerformance unset, and only a true value creates a monitor that logs to the
                ' database.
                Dim _PerformanceMonitor = New Common.clsSyncConfig().GetConfigSetting("PerformanceMonitor", Nothing)
                If Not _PerformanceMonitor = Nothing Then
                    If _PerformanceMonitor Then Lanvalor.QC.Common.SystemGlobals.myPerformance = New Lanvalor.QC.Common.clsPerformanceMonitor(Lanvalor.QC.Common.clsPerformanceMonitor.eLogTo.Database)
                End If
            Catch ex As Exception
                ' Failures here are logged at Medium level and do not stop startup.
                Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "MyApplication_Startup PerformanceMonitor", Common.eErrorLevel.Medium, "", False, 0)
            End Try
        End Sub


        ''' <summary>
        ''' This returns True only when an update is available, the user accepts it and
        ''' CheckForUpdateExistenceAndRun returns True. Declining shows a warning and returns False,
        ''' so login proceeds.
        ''' </summary>
        Private Function IsApplicationUpdating() As Boolean
            Dim upd As New Common.clsAppUpdate
            If upd.IsUpdateAvailable Then
                If MessageBox.Show(Common.SystemGlobals.myResources.LookupResource("MSG_NewUpdateAvailable"), Common.SystemGlobals.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    ' Update exists
                    Return upd.CheckForUpdateExistenceAndRun
                Else
                    ' User cancelled update
                    MessageBox.Show(Common.SystemGlobals.myResources.LookupResource("MSG_NoUpdateWarning"), Common.SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
            Return False
        End Function
    End Class

End Namespace

' Runs as a Windows service that sets up shared globals on start: error log, registry, database
' and sync log. When the database opens, it writes a startup entry and two config settings, then
' starts a 10-second timer. On the first successful tick, the service uninstalls itself under the
' name LanvalorSyncService and records the removal. The timer handler depends on _syncLog, which
' Startup creates, and it reads the _stopping flag that OnStart and OnStop set.
' GetConfigurationValue feeds Startup with values from the service assembly's config file, falling
' back to application settings.
Imports System.Configuration.Install
Imports System.ServiceProcess
Imports System.IO
Imports Microsoft.Win32
Imports System.Reflection
Imports System.Timers
Imports Lanvalor.QC.Common

Public Class SyncService

    ''' <summary>
    ''' WithEvents lets the Handles clause on timerSync_Elapsed bind to this timer's Elapsed event.
    ''' </summary>
    Private WithEvents timerSync As New Timers.Timer()
    Private _syncLog As clsSyncLog
    Private _workstationLocked As Boolean = False
    ''' <summary>
    ''' Read in the elapsed handler's Finally so a tick that ends after OnStop does not restart the
    ''' timer.
    ''' </summary>
    Private _stopping As Boolean = False

    Protected Overrides Sub OnStart(args() As String)
        ' Clears any flag left by an earlier OnStop so the elapsed handler may restart the timer
        ' again.
        _stopping = False
        Startup()
    End Sub

    Public Sub RemoveThisService()
        ' The hh format is a 12-hour clock, and ssfff appends seconds and milliseconds, so 42.123
        ' seconds gives 42123.
        Dim filename As String = "UninstallSyncService_" & DateTime.UtcNow.ToString("yyMMdd_hhmm_ssfff") & ".log"

        Dim logPath = Path.Combine(My.Application.Info.DirectoryPath, filename)
        Dim logFile = New FileInfo(logPath)
        Dim ServiceInstaller As New System.ServiceProcess.ServiceInstaller
        Dim context As New System.Configuration.Install.InstallContext(logFile.FullName, Nothing)

        ServiceInstaller.Context = context
        ServiceInstaller.ServiceName = "LanvalorSyncService"
        ' The null saved state is passed straight to Uninstall, which removes the service
        ' registered under ServiceName; that name must match the installed name Startup also
        ' stores as Sync_ServiceName.
        ServiceInstaller.Uninstall(Nothing)

        Console.WriteLine("Sync Service uninstallation complete. See log file " & logFile.Name & " for details.")

    End Sub

    Public Sub Startup()
        'Startup processes here
        Dim sysConfig As clsSyncConfig

        ' These globals are assigned before either Try block because both Catch blocks write
        ' through ErrLog.
        SystemGlobals.IsService = True
        SystemGlobals.ApplicationName = My.Application.Info.Description
        SystemGlobals.ErrLog = New clsErrorLog
        _syncLog = New clsSyncLog
        sysConfig = New clsSyncConfig

        ' The registry step has its own Try so a failure is logged and startup still continues to
        ' the database step.
        Try
            'Perform regkey setup just in case this is the first time running
            Dim regKeyName As String = GetConfigurationValue("RegistryKey")
            ' Only the first setup assigns RegKey; an existing registry object keeps its key.
            If SystemGlobals.myReg Is Nothing Then
                SystemGlobals.myReg = New clsRegistry
                SystemGlobals.RegKey = regKeyName
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "SyncService Startup registry setup", eErrorLevel.High)
        End Try

        Try
            SystemGlobals.ErrLog.SetupEventLog(GetConfigurationValue("EventLogSource"))
            SystemGlobals.myDb = New clsDatabase(False)
            SystemGlobals.myDb.AppName = "Lanvalor Sync Service"
            SystemGlobals.myDb.AppVersion = My.Application.Info.Version.ToString

            ' Logging to the database and the startup entry happen only when the connection
            ' opened; on failure only the event log is written.
            If SystemGlobals.myDb.OpenConnection(True) = True Then
                SystemGlobals.ErrLog.LogToDB = True
                SystemGlobals.ErrLog.WriteToEventLog("Service started successfully! Connect to database: " & SystemGlobals.myReg.GetValue("ServerName") & "." & SystemGlobals.myReg.GetValue("DatabaseName"), EventLogEntryType.Information)
                _syncLog.SaveLogEntry("I", "Service started successfully!")
                SystemGlobals.myDb.cnn.Close()
                sysConfig.SaveConfigSetting("Sync_ServiceName", "LanvalorSyncService")
                sysConfig.SaveConfigSetting("Sync_Progress", -1)
            Else
                SystemGlobals.ErrLog.WriteToEventLog("Unable to connect to database: " & SystemGlobals.myReg.GetValue("ServerName") & "." & SystemGlobals.myReg.GetValue("DatabaseName"), EventLogEntryType.Error)
            End If

            ' The timer is started after the If, so it runs whether or not the database connected.
            timerSync.Interval = 10000 '10000 = check every 10 seconds 3600000 = check every hour
            timerSync.Enabled = True
            timerSync.Start()

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "SyncService Startup", eErrorLevel.Critical)
            _syncLog.SaveErrorLogEntry(ex, "SyncService Startup", eErrorLevel.Critical)
        End Try

    End Sub

    Protected Overrides Sub OnStop()
        _stopping = True
        timerSync.Enabled = False
        SystemGlobals.ErrLog.WriteToEventLog("Service stopping...", EventLogEntryType.Information)
        ' The null check covers a Startup that threw before myDb was assigned.
        If SystemGlobals.myDb IsNot Nothing AndAlso SystemGlobals.myDb.cnn.State = ConnectionState.Open Then
            SystemGlobals.myDb.cnn.Close()
        End If

    End Sub

    ''' <summary>
    ''' The timer is stopped first because Timers.Timer raises Elapsed on a pool thread, and a slow
    ''' uninstall could otherwise overlap the next tick. The Finally block starts it again only when
    ''' removal threw and the service is not stopping.
    ''' </summary>
    Private Sub timerSync_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles timerSync.Elapsed
        Dim sysConfig = New clsSyncConfig
        Dim removed As Boolean = False

        Try
            timerSync.Stop()
            Me.RemoveThisService()
            ' Set immediately after uninstalling so the Finally does not restart the timer and
            ' call Uninstall again.
            removed = True
            _syncLog.SaveLogEntry("I", "SERVICE: Removed from device.")
            Call sysConfig.SaveConfigSetting("Sync_Windows_Service", "Removed")
        Catch ex As Exception
            _syncLog.SaveErrorLogEntry(ex, "SyncService timerAlert_Tick", eErrorLevel.High)
            ' Progress goes back to -1, the same value Startup writes; Exit Try then falls through
            ' to the Finally.
            sysConfig.SaveConfigSetting("Sync_Progress", -1)
            Exit Try
        Finally
            If Not removed AndAlso Not _stopping Then
                timerSync.Start()
            End If
        End Try
    End Sub

    Private Sub SystemEvents_SessionSwitch(sender As Object, e As SessionSwitchEventArgs)
        If e.Reason = SessionSwitchReason.SessionLock Then
            'I left my desk
            _workstationLocked = True
        ElseIf e.Reason = SessionSwitchReason.SessionUnlock Then
            'I returned to my desk
            _workstationLocked = False
        End If
    End Sub

    ''' <summary>
    ''' The config file opened is the one that belongs to the assembly containing
    ''' SyncServiceInstaller. If the key is absent or reading fails, the value comes from
    ''' My.MySettings instead, with diagnostics written to the console.
    ''' </summary>
    Private Function GetConfigurationValue(settingName As String) As Object
        Try
            Dim serviceAssembly = Assembly.GetAssembly(GetType(SyncServiceInstaller))
            Dim config = System.Configuration.ConfigurationManager.OpenExeConfiguration(serviceAssembly.Location)

            ' Settings returns Nothing for an absent key, so this check separates a missing key
            ' from a present one.
            If Not SystemGlobals.IsNull(config.AppSettings.Settings(settingName)) Then
                Return config.AppSettings.Settings(settingName).Value
            End If

            Console.WriteLine(String.Format("Assembly path: {0}", serviceAssembly.Location))
            Console.WriteLine(String.Format("Config path: {0}", config.FilePath))
            Console.WriteLine(String.Format("Setting not found: {0}", settingName))

            Return My.MySettings.Default.Item(settingName)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Console.WriteLine(ex.StackTrace)

            ' If the settings lookup itself throws, this second attempt can throw again; that
            ' exception reaches the caller, whose Try blocks in Startup log it.
            Return My.MySettings.Default.Item(settingName)
        End Try
    End Function

End Class

Imports System.IO
Imports System.Threading
Imports VbTests.QCCommon
Imports Xunit

Namespace Sync

    ''' <summary>The sync service (005) under mono-service: start-up on the device's database, its timer, and stop.</summary>
    <Collection("QC")>
    Public Class SyncServiceTests

        ''' <summary>
        ''' Starts the sync service under mono-service against the device database, then checks
        ''' three things: it records its service name and progress, it is still running after its
        ''' timer has fired, and it exits on SIGTERM. Before start, the service's .config is pointed
        ''' at the test registry key, and the Finally block writes the original back. The lock file
        ''' passed with -l is where mono-service writes the service's process id. The test uses that
        ''' id to find the process, stop it, and kill any leftover.
        ''' </summary>
        <Fact>
        Public Sub Service_StartsRecordsItselfRunsItsTimerAndStops()
            Using SyncSession.UseMobile()
                ' With this row removed, the polling loop below can only succeed once this run of
                ' the service has written it.
                SyncSession.Mobile("DELETE FROM SYNC_Config WHERE ConfigName = 'Sync_ServiceName'")
                Dim exe = Path.Combine(SyncSession.TestFolder, "Lanvalor.Sync.Service.exe")
                ' the service reads its connection settings under the registry key its configuration names
                Dim config = File.ReadAllText(exe & ".config")
                ' Only an empty RegistryKey entry is matched, so if the file already holds another
                ' value it is written back unchanged.
                File.WriteAllText(exe & ".config", config.Replace("<add key=""RegistryKey"" value="""" />", "<add key=""RegistryKey"" value=""" & SyncSession.RegistryKey & """ />"))
                Dim lockFile = Path.Combine(Path.GetTempPath(), "lanvalor-syncservice-" & Guid.NewGuid.ToString("N") & ".lock")
                ' A missing file is not an error for File.Delete, so this just makes sure that any
                ' id read later comes from this run.
                File.Delete(lockFile)
                Dim info As New ProcessStartInfo("mono-service", String.Format("-d:""{0}"" -l:""{1}"" Lanvalor.Sync.Service.exe", SyncSession.TestFolder, lockFile)) With {.UseShellExecute = False}
                Using p = Process.Start(info)
                    ' This waits only for the mono-service launcher; the service keeps running and
                    ' is found later through the lock file.
                    p.WaitForExit()
                End Using
                Try
                    Dim started = Date.Now
                    ' Polls every half second for up to 30 seconds; on timeout the loop just ends
                    ' and Rows(0) on the next line throws, failing the test.
                    While SyncSession.Mobile("SELECT ConfigValue FROM SYNC_Config WHERE ConfigName = 'Sync_ServiceName'").Rows.Count = 0 AndAlso Date.Now < started.AddSeconds(30)
                        Thread.Sleep(500)
                    End While
                    Assert.Equal("LanvalorSyncService", SyncSession.Mobile("SELECT ConfigValue FROM SYNC_Config WHERE ConfigName = 'Sync_ServiceName'").Rows(0)(0))
                    Assert.Equal("-1", SyncSession.Mobile("SELECT ConfigValue FROM SYNC_Config WHERE ConfigName = 'Sync_Progress'").Rows(0)(0))
                    ' the 10-second timer has run once and the service goes on
                    Thread.Sleep(12000)
                    ' The lock file holds the process id as text; Trim drops the trailing line
                    ' break before the conversion.
                    Dim service = Process.GetProcessById(CInt(File.ReadAllText(lockFile).Trim()))
                    Assert.False(service.HasExited)
                    ' SIGTERM lets mono-service run the service's stop path rather than ending the
                    ' process outright.
                    Process.Start("kill", "-TERM " & service.Id).WaitForExit()
                    Dim stopping = Date.Now
                    ' A process's /proc directory goes away once it has exited; this polls every
                    ' 250 ms for up to 20 seconds.
                    While Directory.Exists("/proc/" & service.Id) AndAlso Date.Now < stopping.AddSeconds(20)
                        Thread.Sleep(250)
                    End While
                    Assert.False(Directory.Exists("/proc/" & service.Id))
                Finally
                    ' Written back even when an assertion failed, so the next run finds the empty
                    ' RegistryKey entry again.
                    File.WriteAllText(exe & ".config", config)
                    If File.Exists(lockFile) Then
                        Try
                            ' Ends a service left running after a failed step; errors such as an
                            ' already exited process are swallowed so the lock file still gets
                            ' deleted.
                            Process.GetProcessById(CInt(File.ReadAllText(lockFile).Trim())).Kill()
                        Catch
                        End Try
                        File.Delete(lockFile)
                    End If
                End Try
            End Using
        End Sub
    End Class
End Namespace

Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>
    ''' QC Mobile's self-update (011 clsAppUpdate) on its database: QRY_ApplicationUpdate_AppList gives the latest published
    ''' version of the program and the URL of its package; a newer one is downloaded, unzipped into the Updates folder and
    ''' the program its MBAutoUpdate.xml names is started. QC Mobile runs it at start (offline) and after a sync.
    ''' </summary>
    Public Class AppUpdateTests
        Inherits QCMobile.MobileTest

        Private Const MobileExe As String = "Lanvalor.QC.Mobile.exe"

        <Fact>
        Public Sub NewerVersion_IsDownloadedUnzippedAndStarted()
            Using site As New AppUpdateSite("1.0.0.7")
                ' QC Mobile's start: an update is offered, the user accepts, and the update runs
                Dim update = QcSession.Run(Function() New clsAppUpdate(MobileExe))
                Assert.True(QcSession.Run(Function() update.IsUpdateAvailable))
                Assert.True(QcSession.Run(Function() update.CheckForUpdateExistenceAndRun))

                Assert.Equal(1, site.Requests)
                Assert.EndsWith("QCMobileUpdate_7.zip", update.LocalFile)
                ' the setup program came out of the package beside the downloaded file, and ran with the package's arguments
                Assert.Equal(Path.Combine(Path.GetDirectoryName(update.LocalFile), "Setup.exe"), site.Installed)
                Assert.True(update.UpdateInstalled)
            End Using
        End Sub

        <Fact>
        Public Sub SameVersion_NothingIsFetchedOrStarted()
            Using site As New AppUpdateSite("1.0.0.0")
                Dim update = QcSession.Run(Function() New clsAppUpdate(MobileExe))
                Assert.False(QcSession.Run(Function() update.IsUpdateAvailable))
                Assert.Equal(0, site.Requests)
                Assert.Null(site.Installed)
            End Using
        End Sub

        ''' <summary>After a sync QC Mobile only downloads the update; at the next start the package already there is run.</summary>
        <Fact>
        Public Sub DownloadedAfterASync_RunsAtTheNextStartWithoutFetchingAgain()
            Using site As New AppUpdateSite("1.0.0.8")
                Assert.True(QcSession.Run(Function()
                                              Dim afterSync As New clsAppUpdate(MobileExe)
                                              Return afterSync.IsUpdateAvailable AndAlso afterSync.DownloadUpdate
                                          End Function))
                Assert.Null(site.Installed)

                Assert.True(QcSession.Run(Function()
                                              Dim atStart As New clsAppUpdate(MobileExe)
                                              Return atStart.IsUpdateAvailable AndAlso atStart.CheckForUpdateExistenceAndRun
                                          End Function))
                Assert.Equal(1, site.Requests)
                Assert.NotNull(site.Installed)
            End Using
        End Sub

        <Fact>
        Public Sub PackageMissingOnTheServer_TheFailureIsShownAndNothingStarts()
            Using site As New AppUpdateSite("1.0.0.9", "/updates/Gone.zip")
                QcSession.Dialogs.Answer(Function(f) DialogDriver.TextOf(f).Contains("404") AndAlso DialogDriver.Reply(f, DialogResult.OK))
                Try
                    Assert.False(QcSession.Run(Function()
                                                   Dim update As New clsAppUpdate(MobileExe)
                                                   Return update.IsUpdateAvailable AndAlso update.CheckForUpdateExistenceAndRun
                                               End Function))
                    Assert.Equal(1, site.Requests)
                    Assert.Null(site.Installed)
                    Assert.Single(QcSession.Dialogs.Seen)
                    Assert.Empty(QcSession.Dialogs.Unexpected)
                Finally
                    QcSession.Dialogs.Answer(Nothing)
                End Try
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' Publishes a QC Mobile update for one test: a row of the device's tblApplicationUpdate whose InstallPath is a web server
    ''' on this machine (this listener) serving the package: MBAutoUpdate.xml and the setup program it names, which records
    ''' where it ran from in a file named by its arguments. The Updates folder lies under Program Files (x86), which is ""
    ''' here, so in the current folder: a folder of its own while the site is up.
    ''' </summary>
    Friend NotInheritable Class AppUpdateSite
        Implements IDisposable

        Private ReadOnly _listener As New HttpListener
        Private ReadOnly _package As Byte()
        Private ReadOnly _oldDirectory As String = Environment.CurrentDirectory
        Public ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "lanvalor-appupdate-" & Guid.NewGuid.ToString("N"))
        Public Requests As Integer

        ''' <summary>Publishes the version; its InstallPath is the package, or another path of the site.</summary>
        Public Sub New(version As String, Optional installPath As String = "/updates/QCMobileUpdate.zip")
            Directory.CreateDirectory(Work)
            Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
            probe.Start()
            Dim port = DirectCast(probe.LocalEndpoint, IPEndPoint).Port
            probe.Stop()
            _listener.Prefixes.Add("http://127.0.0.1:" & port & "/updates/")
            _listener.Start()
            _listener.BeginGetContext(AddressOf Serve, Nothing)

            Dim index As New DataTable("MBAutoUpdate")
            index.Columns.Add("ExecuteFile") : index.Columns.Add("DefaultPermissions") : index.Columns.Add("CommandArguments")
            index.Rows.Add("Setup.exe", "true", """" & Marker & """")
            Dim ds As New DataSet : ds.Tables.Add(index)
            Directory.CreateDirectory(Path.Combine(Work, "package"))
            ds.WriteXml(Path.Combine(Work, "package", "MBAutoUpdate.xml"))
            File.Copy(Recorder, Path.Combine(Work, "package", "Setup.exe"))
            Dim zip As New C1.C1Zip.C1ZipFile(Path.Combine(Work, "package.zip"), True)
            zip.Entries.Add(Path.Combine(Work, "package", "MBAutoUpdate.xml"))
            zip.Entries.Add(Path.Combine(Work, "package", "Setup.exe"))
            zip.Close()
            _package = File.ReadAllBytes(Path.Combine(Work, "package.zip"))

            Sync.SyncSession.Mobile("DELETE FROM tblApplicationUpdate WHERE ApplicationEXE = @p0", "Lanvalor.QC.Mobile.exe")
            Sync.SyncSession.Mobile("INSERT INTO tblApplicationUpdate (ApplicationEXE, ApplicationVersion, InstallPath, Offline) VALUES (@p0, @p1, @p2, 1)",
                                    "Lanvalor.QC.Mobile.exe", version, "http://127.0.0.1:" & port & installPath)
            Environment.CurrentDirectory = Work
        End Sub

        Public ReadOnly Property Marker As String
            Get
                Return Path.Combine(Work, "installed.txt")
            End Get
        End Property

        ''' <summary>Where the started setup program ran from; Nothing when none ran.</summary>
        Public ReadOnly Property Installed As String
            Get
                Return If(File.Exists(Marker), File.ReadAllText(Marker), Nothing)
            End Get
        End Property

        Private Sub Serve(result As IAsyncResult)
            Dim context As HttpListenerContext
            Try
                context = _listener.EndGetContext(result)
            Catch ex As Exception
                Return                                              ' stopped
            End Try
            Threading.Interlocked.Increment(Requests)
            If context.Request.Url.AbsolutePath = "/updates/QCMobileUpdate.zip" Then
                context.Response.ContentLength64 = _package.Length
                context.Response.OutputStream.Write(_package, 0, _package.Length)
            Else
                context.Response.StatusCode = 404
            End If
            context.Response.Close()
            _listener.BeginGetContext(AddressOf Serve, Nothing)
        End Sub

        Private Shared _recorder As String

        ''' <summary>A program that writes the path it runs from into the file its first argument names (built once).</summary>
        Public Shared ReadOnly Property Recorder As String
            Get
                If _recorder Is Nothing Then
                    Dim target = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AppUpdateRecorder.exe")
                    Dim built = New Microsoft.CSharp.CSharpCodeProvider().CompileAssemblyFromSource(New CodeDom.Compiler.CompilerParameters With {.GenerateExecutable = True, .OutputAssembly = target},
                        "class Setup { static void Main(string[] a) { System.IO.File.WriteAllText(a[0], typeof(Setup).Assembly.Location); } }")
                    If built.Errors.HasErrors Then Throw New InvalidOperationException(built.Errors(0).ToString)
                    _recorder = target
                End If
                Return _recorder
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            Environment.CurrentDirectory = _oldDirectory
            _listener.Close()
            Sync.SyncSession.Mobile("DELETE FROM tblApplicationUpdate WHERE ApplicationEXE = @p0", "Lanvalor.QC.Mobile.exe")
            Try
                Directory.Delete(Work, True)
            Catch ex As IOException
            End Try
        End Sub
    End Class
End Namespace

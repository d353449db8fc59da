Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection.Assembly
Imports System.Security.Permissions
Imports C1.C1Zip
Imports Microsoft.Win32
Imports TMGDevelopment.Security

Public Class clsAppUpdate

    Private _applicationExe As String = Nothing
    ''' <summary>
    ''' A null backing field means the running assembly's own executable name is used. The setter
    ''' adds ".exe" only when it is missing, ignoring case, so "QCMobile" is stored as
    ''' "QCMobile.exe" while "QCMobile.EXE" is kept as given.
    ''' </summary>
    Private Property ApplicationExe As String
        Get
            If _applicationExe Is Nothing Then
                Return My.Application.Info.AssemblyName & ".exe"
            End If
            Return _applicationExe
        End Get
        Set(value As String)
            If value IsNot Nothing AndAlso Not value.EndsWith(".exe", StringComparison.CurrentCultureIgnoreCase) Then
                _applicationExe = value & ".exe"
                Exit Property
            End If
            _applicationExe = value
        End Set
    End Property

    Private _applicationVersion As String = Nothing
    ''' <summary>
    ''' Loaded on first read from the executable's file version. If that version is Nothing, the
    ''' field stays Nothing and every later read loads it again.
    ''' </summary>
    Public ReadOnly Property ApplicationVersion() As String
        Get
            If _applicationVersion Is Nothing Then
                LoadApplicationVersion()
            End If
            Return _applicationVersion
        End Get
    End Property

    Private _localDir As DirectoryInfo = Nothing
    ''' <summary>
    ''' Built once under the 32-bit Program Files folder and cached. It is not created here;
    ''' SetLocalFile creates it on demand.
    ''' </summary>
    Private ReadOnly Property LocalDir As DirectoryInfo
        Get
            If _localDir IsNot Nothing Then
                Return _localDir
            End If
            Dim workingDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86), "RentaRio Software Limited", "Lanvalor", "QC Mobile", "Updates")
            _localDir = New DirectoryInfo(workingDir)
            Return _localDir
        End Get
    End Property

    Private _downloadUrl As String = Nothing
    ''' <summary>
    ''' Filled as a side effect of GetLatestVersionDetails. When the query returns no row, it stays
    ''' Nothing and each read queries the database again.
    ''' </summary>
    Public ReadOnly Property DownloadUrl As String
        Get
            If _downloadUrl Is Nothing Then
                GetLatestVersionDetails()
            End If
            Return _downloadUrl
        End Get
    End Property

    Private _localFile As String
    Public Property LocalFile() As String
        Get
            Return _localFile
        End Get
        Private Set(value As String)
            _localFile = value
        End Set
    End Property

    Private _latestVersion As String = Nothing
    ''' <summary>
    ''' Shares the lazy query with DownloadUrl, so reading either one fills both.
    ''' </summary>
    Public ReadOnly Property LatestVersion As String
        Get
            If _latestVersion Is Nothing Then
                GetLatestVersionDetails()
            End If
            Return _latestVersion
        End Get
    End Property


    Public ReadOnly Property LatestRevision As String
        Get
            Try
                Dim versionCheck As New Version(LatestVersion)
                Return versionCheck.Revision.ToString
            Catch
                Return String.Empty
            End Try
        End Get
    End Property

    Public Property UpdateInstalled As Boolean

    Public Sub New()
        Try
            UpdateInstalled = False
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAppUpdate New", eErrorLevel.Medium)
        End Try
    End Sub

    Public Sub New(applicationExe As String)
        ' Chaining to the parameterless constructor resets UpdateInstalled before the executable
        ' name is stored.
        Me.New()
        Me.ApplicationExe = applicationExe
    End Sub

    Private Sub LoadApplicationVersion()
        ' Reads the version from the application's own directory, not from the update folder.
        Dim workingInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(Path.Combine(My.Application.Info.DirectoryPath, ApplicationExe))
        _applicationVersion = workingInfo.FileVersion
    End Sub

    ''' <summary>
    ''' Only the first returned row is used, and it overwrites both cached fields. The result is
    ''' True only when a row was found; a null result or an exception gives False, and exceptions
    ''' are logged.
    ''' </summary>
    Private Function GetLatestVersionDetails() As Boolean
        Dim returnVal As Boolean = False
        Try
            Dim rsAppDetails = SystemGlobals.myDb.ExecuteQuery("QRY_ApplicationUpdate_AppList", New With {.ApplicationEXE = ApplicationExe, .Offline = True}, 0)
            If rsAppDetails Is Nothing Then Exit Function
            If rsAppDetails.Rows.Count > 0 Then
                Dim row = rsAppDetails.Rows(0)
                _latestVersion = ConvString(row("ApplicationVersion"))
                _downloadUrl = ConvString(row("InstallPath"))
                returnVal = True
            End If
            rsAppDetails.Dispose()
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAppUpdate GetLatestVersionDetails", eErrorLevel.High)
        End Try
        Return returnVal
    End Function

    ''' <summary>
    ''' Both strings are parsed as Version, so "1.10.0" counts as later than "1.9.0". If either
    ''' fails to parse, the fallback compares the raw strings as text, where "1.9.0" sorts after
    ''' "1.10.0".
    ''' </summary>
    Private Function IsLaterVersion(appVersion As String, checkVersion As String)
        Try
            Dim versionCheck As New Version(appVersion)
            Return New Version(checkVersion) > versionCheck
        Catch ex As Exception
            Return checkVersion > appVersion
        End Try
    End Function

    Public Function IsUpdateAvailable() As Boolean
        Try
            ' The query always runs again, so the cached version and URL are refreshed on every
            ' check. AndAlso skips the comparison when no row is found.
            If GetLatestVersionDetails() AndAlso IsLaterVersion(ApplicationVersion, LatestVersion) Then Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAppUpdate IsUpdateAvailable", eErrorLevel.High)
        End Try
        Return False
    End Function


    Private Sub SetLocalFile()
        Try
            If Not LocalDir.Exists Then LocalDir.Create()
            ' On this early exit LocalFile keeps whatever it held before, which starts as Nothing.
            ' A URL with no slash at all passes this test, and the whole URL is then used as the
            ' file name.
            If String.IsNullOrEmpty(DownloadUrl) OrElse DownloadUrl.LastIndexOf("/", StringComparison.CurrentCultureIgnoreCase) = 0 Then Exit Sub
            Dim workingFileName As String = DownloadUrl.Substring(DownloadUrl.LastIndexOf("/", StringComparison.CurrentCultureIgnoreCase) + 1)
            workingFileName = InsertRevisionNumber(workingFileName)
            LocalFile = Path.Combine(LocalDir.FullName, workingFileName)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAppUpdate SetLocalDir", eErrorLevel.Medium)
        End Try
    End Sub

    Private Function InsertRevisionNumber(localFileName As String) As String
        Dim fileDetails As New FileInfo(localFileName)
        ' FileInfo is used only to split the name from the extension. With an empty revision,
        ' "Setup.msi" becomes "Setup_.msi".
        Return Path.GetFileNameWithoutExtension(fileDetails.Name) & "_" & LatestRevision & fileDetails.Extension
    End Function

    Public Function DownloadUpdate() As Boolean
        Try
            SetLocalFile()
            ' If SetLocalFile never assigned a path, LocalFile is Nothing, so Length throws; the
            ' catch below logs it and returns False.
            If LocalFile.Length = 0 Then Exit Function
            ' Files from earlier downloads are removed before the new one arrives. The name test
            ' limits the wipe to a folder ending in "Updates", which LocalDir always does.
            If LocalDir.Name.EndsWith("Updates") Then CleanDirectory(LocalDir)
            ' The timeout is in milliseconds (30 s). Mono's VB runtime cannot show the progress dialog (its form is never built).
            My.Computer.Network.DownloadFile(DownloadUrl, LocalFile, "", "", Type.GetType("Mono.Runtime") Is Nothing, 30000, True)
            If File.Exists(LocalFile) Then
                If LocalFile.EndsWith(".zip") Then
                    Dim workingZip As New C1ZipFile
                    Try
                        workingZip.Open(LocalFile)
                        ' Extracting into LocalDir puts MBAutoUpdate.xml and the installer where
                        ' ExecuteUpdate looks for them.
                        workingZip.Entries.ExtractFolder(LocalDir.FullName)
                    Finally
                        workingZip.Close()
                    End Try
                End If
                ' Returns True once the file exists, whether or not it was a zip.
                Return True
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAppUpdate DownloadUpdate", eErrorLevel.High)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' If the revision-tagged file is already present, it is run. Otherwise it is downloaded first,
    ''' and the download result is ignored because ExecuteUpdate exits when MBAutoUpdate.xml is
    ''' absent. The result is True only when ExecuteUpdate started a process.
    ''' </summary>
    Public Function CheckForUpdateExistenceAndRun() As Boolean
        Try
            If IsUpdateDownloaded() Then
                ExecuteUpdate()
                If UpdateInstalled Then Return True
            ElseIf Not IsUpdateDownloaded() Then
                DownloadUpdate()
                ExecuteUpdate()
                If UpdateInstalled Then Return True
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAppUpdate CheckForUpdateAndDownload", eErrorLevel.High)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Each subfolder is emptied depth-first before it is deleted, because the non-recursive Delete
    ''' needs an empty folder. Exceptions propagate to the caller's handler.
    ''' </summary>
    Private Sub CleanDirectory(di As DirectoryInfo)
        For Each workingFile In di.EnumerateFiles
            workingFile.Delete()
        Next workingFile
        For Each subdir In di.EnumerateDirectories()
            CleanDirectory(subdir)
            subdir.Delete()
        Next subdir
    End Sub

    Public Function IsUpdateDownloaded() As Boolean
        Try
            SetLocalFile()
            ' File.Exists returns False for a Nothing path, so a missing URL reads as "not
            ' downloaded".
            Return File.Exists(LocalFile)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAppUpdate IsUpdateDownloaded", eErrorLevel.Medium)
            Return False
        End Try
    End Function

    Private Sub SetRegistryKey()
        Try
            Dim objUpdate As New clsRegistry
            ' When clsRegistry returns Nothing for this value, a subkey of that name is created
            ' under LocalMachine. The plain path is tried first and the Wow6432Node path second,
            ' and the method stops if both fail.
            If objUpdate.GetValue("Mobile_InstallPath") Is Nothing Then
                Try

                    Using regKey = My.Computer.Registry.LocalMachine.CreateSubKey("Software\RentaRio Software Limited\Lanvalor QC\Mobile_InstallPath")
                        regKey.Close()
                    End Using
                Catch
                    Try
                        Using regKey = My.Computer.Registry.LocalMachine.CreateSubKey("SOFTWARE\Wow6432Node\RentaRio Software Limited\Lanvalor QC\Mobile_InstallPath")
                            regKey.Close()
                        End Using
                    Catch ex As Exception
                        SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAppUpdate SetRegistryKey Mobile_InstallPath", eErrorLevel.Low)
                        Exit Sub
                    End Try
                End Try
            End If

            Dim installPath As String = ConvString(objUpdate.GetValue("Mobile_InstallPath"))
            Dim appPath As String = My.Application.Info.DirectoryPath
            ' The value is rewritten only when the stored path differs from the current
            ' application directory.
            If installPath = appPath Then Return
            objUpdate.SetValue("Mobile_InstallPath", appPath, True)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAppUpdate SetRegistryKey Mobile_InstallPath", eErrorLevel.Low)
        End Try
    End Sub

    Public Function ExecuteUpdate() As Boolean
        Try
            ExecuteUpdate = False

            ' The update is described by MBAutoUpdate.xml inside LocalDir. Without it, nothing
            ' runs and the result is False.
            Dim localUpdateFile As New FileInfo(Path.Combine(LocalDir.FullName, "MBAutoUpdate.xml"))
            If Not localUpdateFile.Exists Then Exit Function

            SetRegistryKey()

            Dim ds As New DataSet
            ds.ReadXml(localUpdateFile.FullName)
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    Dim row = ds.Tables(0).Rows(0)
                    ' The first row of the first table supplies ExecuteFile, DefaultPermissions
                    ' and CommandArguments. When DefaultPermissions is False, it also supplies
                    ' Domain, Username and Password for running under another account.
                    Dim executeFile As String = CType(row("ExecuteFile"), String)
                    Dim defaultPermissions As Boolean = CType(row("DefaultPermissions"), Boolean)

                    Dim start As New Process
                    start.StartInfo.FileName = Path.Combine(LocalDir.FullName, executeFile)
                    start.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                    start.StartInfo.Arguments = ConvString(row("CommandArguments"))
                    If Not defaultPermissions Then
                        ' Supplying a domain, user and password requires UseShellExecute to be
                        ' False.
                        start.StartInfo.UseShellExecute = False
                        Dim domain As String = ConvString(row("Domain"))
                        If domain = "" Then domain = My.Computer.Name
                        start.StartInfo.Domain = domain
                        start.StartInfo.UserName = CType(row("Username"), String)
                        Dim password As String = ConvString(row("Password"))
                        If password.Length > 0 Then
                            ' These settings change the shared SystemGlobals.enc object, so later
                            ' users of it see high encryption with Blowfish.
                            SystemGlobals.enc.HighEncryption = True
                            SystemGlobals.enc.Algorithm = CryptoText.AlgorithmEnum.BlowFish
                            password = SystemGlobals.enc.DecryptW(SystemGlobals.encPassword, password)
                            Dim securePassword As New Security.SecureString
                            ' Copies the decrypted text one character at a time into a
                            ' SecureString, because StartInfo.Password accepts only that type.
                            For i As Integer = 0 To password.Length - 1
                                securePassword.AppendChar(CChar(password.Substring(i, 1)))
                            Next
                            start.StartInfo.Password = securePassword
                        End If
                    End If

                    start.Start()
                    ' The flag is set as soon as the process starts, not when it finishes.
                    ' WaitForExit then blocks the caller until the started program exits.
                    UpdateInstalled = True
                    start.WaitForExit()

                End If
                ' True whenever the XML yields at least one table, even if that table has no rows.
                ExecuteUpdate = True
            End If

            ds.Dispose()
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAppUpdate ExecuteUpdate", eErrorLevel.High)
        End Try
    End Function

    Public Function DeviceList(userId As Integer) As DataTable
        Dim queryCmd As New SqlCommand
        ' Uses the shared connection held by SystemGlobals.myDb, and the query runs through
        ' DataFunctions.OpenDataTable.
        queryCmd.Connection = SystemGlobals.myDb.cnn
        queryCmd.CommandType = CommandType.StoredProcedure
        queryCmd.CommandText = "QRY_Device_List"
        queryCmd.Parameters.AddWithValue("@UserID", userId)
        Return DataFunctions.OpenDataTable(queryCmd)
    End Function

    Public Function DisableDevice(userId As Integer, clientGuid As Guid) As Boolean
        Try
            Dim updateCmd As New SqlCommand
            updateCmd.Connection = SystemGlobals.myDb.cnn
            updateCmd.CommandType = CommandType.StoredProcedure
            updateCmd.CommandText = "UP_Device_Disable"
            updateCmd.Parameters.AddWithValue("@UserID", userId)
            updateCmd.Parameters.AddWithValue("@ClientGUID", clientGuid)
            ' ExecuteNonQuery does not open the connection, so it must already be open; a closed
            ' one throws, and the catch logs it and returns False. True means at least one row was
            ' affected.
            Return updateCmd.ExecuteNonQuery > 0
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAppUpdate DisableDevice", eErrorLevel.High)
        End Try
        Return False
    End Function

    Public Function EnableDevice(userId As Integer, clientGuid As Guid) As Boolean
        Try
            Dim updateCmd As New SqlCommand
            updateCmd.Connection = SystemGlobals.myDb.cnn
            updateCmd.CommandType = CommandType.StoredProcedure
            updateCmd.CommandText = "UP_Device_Enable"
            updateCmd.Parameters.AddWithValue("@UserID", userId)
            updateCmd.Parameters.AddWithValue("@ClientGUID", clientGuid)
            ' Mirrors DisableDevice: same parameters and shared connection, and True only when at
            ' least one row was affected.
            Return updateCmd.ExecuteNonQuery > 0
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAppUpdate EnableDevice", eErrorLevel.High)
        End Try
        Return False
    End Function

End Class

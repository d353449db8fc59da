Imports System.Data.SqlClient
Imports System.IO
Imports Lanvalor.QC.Common
Imports VbTests.QCCommon

Namespace Sync

    ''' <summary>
    ''' The sync jobs run in the QC session (011's globals) switched to the device's database (LanvalorQC_Mobile), against
    ''' the sync server stand-in (bin/SyncServer.exe, started once on its own port with its own key pair) keeping its data
    ''' in the central database (LanvalorQC).
    ''' </summary>
    Public NotInheritable Class SyncSession
        Public Const MobileDatabase As String = "LanvalorQC_Mobile"
        Public Const ServiceUrl As String = "http://127.0.0.1:8734/LanvalorSync/SyncService.svc"
        Private Shared _server As Process
        Public Shared RsaPublicKey As String
        Public Shared DsaPublicKey As String
        Public Shared ReadOnly KeysFolder As String = Path.Combine(Path.GetTempPath(), "lanvalor-syncserver-tests")

        Public Shared ReadOnly Property BinFolder As String
            Get
                Return Path.Combine(QcSession.RepoRoot, "bin")
            End Get
        End Property

        Public Shared ReadOnly Property TestFolder As String
            Get
                Return Path.GetDirectoryName(GetType(clsSyncConfig).Assembly.Location)
            End Get
        End Property

        Private Shared Function Connection(database As String) As String
            Return QcSession.ConnectionString.Replace("Initial Catalog=" & QcSession.Database & ";", "Initial Catalog=" & database & ";")
        End Function

        Public Shared Sub StartServer()
            If _server IsNot Nothing AndAlso Not _server.HasExited Then Return
            Dim info As New ProcessStartInfo("mono", String.Format("""{0}"" --url {1} --keys ""{2}"" --db ""{3}""", Path.Combine(BinFolder, "SyncServer.exe"), ServiceUrl, KeysFolder, Connection(QcSession.Database))) With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .CreateNoWindow = True}
            _server = Process.Start(info)
            AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() If Not _server.HasExited Then _server.Kill()
            Do
                Dim line = _server.StandardOutput.ReadLine()
                If line Is Nothing Then Throw New InvalidOperationException("SyncServer.exe did not start")
                If line.StartsWith("RSA PUBLIC KEY: ") Then RsaPublicKey = line.Substring(16)
                If line.StartsWith("DSA PUBLIC KEY: ") Then DsaPublicKey = line.Substring(16)
                If line.StartsWith("LISTENING: ") Then Exit Do
            Loop
        End Sub

        ''' <summary>Switches 011's database to the device's for the job; Dispose switches back to QC's.</summary>
        Public Shared Function UseMobile() As IDisposable
            QcSession.Start()
            StartServer()
            SwitchTo(MobileDatabase)
            Return New Restore
        End Function

        ''' <summary>The device's connection settings live under their own registry key (Mono keeps one store for every process).</summary>
        Public Const RegistryKey As String = "VbTestsSync"

        Private Shared Sub SwitchTo(database As String)
            QcSession.Run(Sub()
                              Dim qcKey = "VbTests"
                              SystemGlobals.RegKey = If(database = MobileDatabase, RegistryKey, qcKey)
                              ' The test's UI thread pumps no messages between jobs: drop the context an earlier window installed.
                              Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
                              ' Errors the jobs only log do not stop them with a message box (as in the sync service).
                              SystemGlobals.IsService = (database = MobileDatabase)
                              SystemGlobals.myReg = New clsRegistry
                              If database = MobileDatabase Then
                                  Dim login = QcSession.SqlLogin()
                                  With SystemGlobals.myReg
                                      .SetValue("ServerName", "127.0.0.1")
                                      .SetValue("DatabaseName", database)
                                      .SetValue("AuthenticationMode", CInt(eAuthenticationMode.SQLAuth))
                                      .SetValue("DBUserName", login.Key)
                                      .SetValue("DBPassword", SystemGlobals.DBenc.EncryptW(SystemGlobals.encPassword, login.Value))
                                      .SetValue("ConnectionTimeout", 30)
                                      .SetValue("ServerInitialised", True)
                                  End With
                              End If
                              SystemGlobals.myDb = New clsDatabase
                              If Not SystemGlobals.myDb.OpenConnection(False) Then Throw New InvalidOperationException(database & " did not open")
                              SyncConfig = New clsSyncConfig
                              SyncLog = New clsSyncLog
                          End Sub)
        End Sub

        Private Class Restore
            Implements IDisposable
            Public Sub Dispose() Implements IDisposable.Dispose
                Mobile("DELETE FROM SYNC_ClientGuid") ' the identity a sync wrote; QC Mobile's tests arrange their own
                SwitchTo(QcSession.Database)
            End Sub
        End Class

        Public Shared SyncConfig As clsSyncConfig
        Public Shared SyncLog As clsSyncLog

        Public Shared Function Query(database As String, sql As String, ParamArray args As Object()) As DataTable
            Using cn As New SqlConnection(Connection(database))
                cn.Open()
                Using cmd As New SqlCommand(sql, cn)
                    For i = 0 To args.Length - 1
                        cmd.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
                    Next
                    Dim dt As New DataTable
                    Using r = cmd.ExecuteReader()
                        dt.Load(r)
                    End Using
                    Return dt
                End Using
            End Using
        End Function

        Public Shared Function Mobile(sql As String, ParamArray args As Object()) As DataTable
            Return Query(MobileDatabase, sql, args)
        End Function

        Public Shared Function Central(sql As String, ParamArray args As Object()) As DataTable
            Return Query(QcSession.Database, sql, args)
        End Function

        ''' <summary>Empties the synced tables on both sides and sets the device up to sync with the stand-in.</summary>
        Public Shared Sub Reset()
            For Each t In {"QMS_Attachment", "SYNC_Subscription", "SYNC_OfflineSpec", "SYNC_MobileCommand", "SYNC_Client"}
                Central("DELETE FROM " & t)
            Next
            For Each t In {"QMS_Attachment", "SYNC_Anchor", "SYNC_Subscription", "SYNC_OfflineSpec", "SYNC_OfflineSpecStockCode", "SYNC_ClientGuid"}
                Mobile("DELETE FROM " & t)
            Next
            Mobile("DELETE FROM SYNC_Config WHERE ConfigName IN ('Sync_ClientId', 'Sync_LastSync', 'Sync_Full_LastSync', 'Sync_CheckEvery', 'Sync_CheckInterval', 'Sync_Full_CheckEvery', 'Sync_Full_CheckInterval', 'Sync_PostCommand')")
            QcSession.Run(Sub()
                              SyncConfig.SaveConfigSetting("Sync_ServiceURL", ServiceUrl)
                              SyncConfig.SaveConfigSetting("Sync_ClientType", "1")
                              SyncConfig.SaveConfigSetting("Sync_Progress", "-1")
                              SyncConfig.SaveConfigSetting("Sync_CommandPublicKey", DsaPublicKey)
                              ' the password of the first-sync sign-in is encrypted to the stand-in's own RSA key
                              SyncConfig.SaveConfigSetting("Sync_ServerPublicKey", RsaPublicKey)
                          End Sub)
        End Sub

        ''' <summary>Queues a maintenance command for the device, signed with the stand-in's key (SyncServer.exe command).</summary>
        Public Shared Function QueueCommand(clientId As Integer, command As String) As String
            Dim info As New ProcessStartInfo("mono", String.Format("""{0}"" --keys ""{1}"" --db ""{2}"" command {3} ""{4}""", Path.Combine(BinFolder, "SyncServer.exe"), KeysFolder, Connection(QcSession.Database), clientId, command)) With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .CreateNoWindow = True}
            Using p = Process.Start(info)
                Dim output = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                Return output
            End Using
        End Function

        ''' <summary>The password as a device sends it: RSA-OAEP to the server's public key, Base64.</summary>
        Public Shared Function EncryptToServer(password As String) As String
            Using rsa As New Security.Cryptography.RSACryptoServiceProvider
                rsa.ImportCspBlob(Convert.FromBase64String(RsaPublicKey))
                Return Convert.ToBase64String(rsa.Encrypt(Text.Encoding.UTF8.GetBytes(password), True))
            End Using
        End Function

        ''' <summary>Runs 029 (beside 011, where both keep the device's RSA key file) and returns its output.</summary>
        Public Shared Function RunAuthenticate(ParamArray args As String()) As String
            Dim info As New ProcessStartInfo("mono", """" & Path.Combine(TestFolder, "RentaRio.Lanvalor.QC.Sync.Authenticate.exe") & """ " & String.Join(" ", args.Select(Function(a) """" & a & """"))) With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .CreateNoWindow = True, .WorkingDirectory = TestFolder}
            Using p = Process.Start(info)
                Dim output = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                Return output
            End Using
        End Function

        ''' <summary>The first-sync key exchange: 029 authenticate, then the key and IV stored as 011 stores them.</summary>
        Public Shared Function SignIn(Optional user As String = QcSession.AdminUser, Optional password As String = QcSession.AdminPassword) As Boolean
            Dim output = RunAuthenticate("authenticate", ServiceUrl, user, EncryptToServer(password))
            Dim lines = output.Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
            Dim key = lines.FirstOrDefault(Function(l) l.StartsWith("KEY: "))
            Dim iv = lines.FirstOrDefault(Function(l) l.StartsWith("IV: "))
            If key Is Nothing OrElse iv Is Nothing Then Return False
            Return QcSession.Run(Function() SyncConfig.SaveLocalAes(ServiceUrl, New Tuple(Of String, String)(key.Substring(5), iv.Substring(4))) AndAlso SyncConfig.IsSyncAuthenticated(ServiceUrl))
        End Function
    End Class
End Namespace

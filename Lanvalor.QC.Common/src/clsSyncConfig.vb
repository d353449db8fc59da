' Reads and writes named sync settings through stored procedures and runs the client side of a key
' exchange with the sync server. SyncKeyExchangeAuthenticate encrypts the password with the
' server's RSA public key and passes it to an external authenticate program. It then parses that
' program's line-by-line output for an RSA-encrypted AES key and IV and hands them to
' SaveLocalAes. SaveLocalAes decrypts them with a per-service-URL RSA key pair kept in a file
' beside the assembly, and stores the AES key in the database under that pair's public key.
' GetLocalAes and IsSyncAuthenticated later find the AES key by the same public key, so the key
' file must persist for a stored key to be found. Most failures are logged through clsSyncLog and
' reported as empty, False or Nothing results instead of exceptions.
Imports System.Data.SqlClient
Imports System.Security.Cryptography

Public Class clsSyncConfig
    ''' <summary>
    ''' Falls back to the shared SystemGlobals.myDb connection when none was set and reopens it if
    ''' closed, so the commands in this class that use it need not open it first; it is still
    ''' Nothing when myDb is Nothing.
    ''' </summary>
    Public Property cnn As SqlConnection
        Get
            If cnnValue Is Nothing Then
                If Not SystemGlobals.myDb Is Nothing Then
                    cnnValue = SystemGlobals.myDb.cnn
                End If
            End If
            If Not cnnValue Is Nothing AndAlso cnnValue.State = ConnectionState.Closed Then cnnValue.Open()
            Return cnnValue
        End Get
        Set(value As SqlConnection)
            cnnValue = value
        End Set
    End Property
    Private cnnValue As SqlConnection
    ''' <summary>
    ''' Each instance gets its own logger, and constructing that logger clears the error log file
    ''' (see clsSyncLog.New), so creating a clsSyncConfig also clears it.
    ''' </summary>
    Private SyncLog As New clsSyncLog
    ''' <summary>
    ''' Errors are logged, not thrown, so a caller cannot tell whether the save happened.
    ''' </summary>
    Public Sub SaveConfigSetting(ConfigName As String, ConfigValue As String)
        Try
            Dim cmd As SqlCommand = New SqlCommand
            cmd.Connection = cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SYNC_Config_Save"
            cmd.Parameters.AddWithValue("@ConfigName", ConfigName)
            cmd.Parameters.AddWithValue("@ConfigValue", ConfigValue)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "clsSyncConfig SaveConfigSetting", eErrorLevel.Medium)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the raw scalar: a value, DBNull.Value when the stored value is null, or Nothing when
    ''' no row comes back, which the overload below tells apart; on error it returns an empty string
    ''' instead.
    ''' </summary>
    Public Function GetConfigSetting(ConfigName As String) As Object
        Try
            Dim cmd As SqlCommand = New SqlCommand
            cmd.Connection = cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SYNC_Config_Get"
            cmd.Parameters.AddWithValue("@ConfigName", ConfigName)
            Return cmd.ExecuteScalar
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "clsSyncConfig GetConfigSetting", eErrorLevel.Medium)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Database first, registry second: when the database has no value (DBNull or Nothing), the
    ''' registry value is returned and copied into the database so later calls find it there. The
    ''' inner GetConfigSetting(ConfigName) swallows its own errors and returns "", which is treated
    ''' here as a real database value.
    ''' </summary>
    Public Function GetConfigSetting(ConfigName As String, Reg As clsRegistry) As String
        Try
            Dim result = GetConfigSetting(ConfigName)
            If result Is DBNull.Value Then
                ' try registry
                GetConfigSetting = Reg.GetValue(ConfigName)
                ' save in database
                If Not GetConfigSetting Is Nothing Then
                    SaveConfigSetting(ConfigName, GetConfigSetting)
                End If
            ElseIf result Is Nothing Then
                ' try registry
                GetConfigSetting = Reg.GetValue(ConfigName)
                ' save in database
                If Not GetConfigSetting Is Nothing Then
                    SaveConfigSetting(ConfigName, GetConfigSetting)
                End If
            Else
                ' return database value
                GetConfigSetting = CStr(result)
            End If
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "clsSyncConfig GetConfigSetting2", eErrorLevel.Medium)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Returns the last running process whose name is a prefix of ProcessNameFind, or Nothing; for
    ''' example, with ProcessNameFind "Sync.exe" a process named "Sync" matches, because ProcessName
    ''' omits the extension.
    ''' </summary>
    Public Function FindActiveProcess(ProcessNameFind As String) As Process
        Dim returnValue As Process = Nothing
        Try
            Dim processlist() = Diagnostics.Process.GetProcesses
            For Each theprocess As Process In processlist
                If ProcessNameFind.StartsWith(theprocess.ProcessName) Then
                    returnValue = theprocess
                End If
            Next
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "clsSyncConfig GetBackgroundSyncState", eErrorLevel.Medium)
        End Try
        Return returnValue
    End Function
    ''' <summary>
    ''' True when the logged-in-user query returns a count above zero; any failure gives False.
    ''' </summary>
    Public Function MobileActiveUser() As Boolean
        Dim returnValue = False
        Try
            Dim cmd As SqlCommand = New SqlCommand
            cmd.Connection = cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_UserLog_LoggedIn"
            Dim cnt = cmd.ExecuteScalar
            If cnt > 0 Then returnValue = True
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "clsSyncConfig MobileActiveUser", eErrorLevel.Medium)
        End Try
        Return returnValue
    End Function
    ''' <summary>
    ''' Only reports whether some network interface is up; it does not check that the sync server is
    ''' reachable.
    ''' </summary>
    Public Function IsNetworkAvailable() As Boolean
        Return Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable()
    End Function

    ''' <summary>
    ''' Base64 CSP blob of the server's RSA public key, used by EncryptWithServerPublicKey when the
    ''' Sync_ServerPublicKey setting is empty.
    ''' </summary>
    Private _serverPublicRsaKey170201 As String = _
        "BgIAAACkAABSU0ExAAQAAAEAAQAFl/+oDlK8O++9/2wwnzOcO" & _
        "RAQuXXOeI7QRlLASaFSLaO/2M/fPsgMAnRsW5pjABIMYwpYl2" & _
        "87XRdnzOXPzJl5NEGFuzWRPi8F+bCbWM8N8/HGLt/+gj7Qj51" & _
        "Ty3w+LuK9pb8bJkytHmnNc2iADalIdd9hVQqJK3XlKfiae/xN" & _
        "rw==" 'RsaCryptoServiceProvider Object

    ''' <summary>
    ''' Returns True only when the helper printed the full expected reply, the AES key and IV were
    ''' decrypted and stored, and IsSyncAuthenticated can then read them back.
    ''' </summary>
    Public Function SyncKeyExchangeAuthenticate(username As String, password As String) As Boolean
        Try
            Dim serviceUrl As Object = GetConfigSetting("Sync_ServiceURL")
            Dim syncProgram As String = "RentaRio.Lanvalor.QC.Sync.Authenticate.exe"
            Dim base64EncryptedPassword = EncryptWithServerPublicKey(password)

            ' Arguments are wrapped in double quotes, so a quote inside the user name or URL would
            ' end its argument early and such input is refused; the password needs no check
            ' because Base64 output never contains a quote. A Nothing URL makes Contains throw,
            ' which the Catch turns into False.
            If username.Contains("""") Then Return False
            If serviceUrl.Contains("""") Then Return False

            Dim stdOut As New System.Text.StringBuilder
            Using authenticate As New Process
                authenticate.StartInfo.UseShellExecute = False ' Do not use OS shell
                authenticate.StartInfo.CreateNoWindow = True ' We don't need a new window
                authenticate.StartInfo.RedirectStandardOutput = True ' so we can read it inline
                authenticate.StartInfo.FileName = syncProgram
                authenticate.StartInfo.Arguments = "authenticate """ & serviceUrl & """ """ & username & """ """ & base64EncryptedPassword & """"
                authenticate.Start()

                ' Reading all output before WaitForExit matters: waiting first could block both
                ' processes once the helper fills the pipe.
                stdOut.AppendLine(authenticate.StandardOutput.ReadToEnd()) ' Read output so buffer does not stay full

                authenticate.WaitForExit()
            End Using

            Dim key As String = Nothing
            Dim iv As String = Nothing
            Dim version As String = Nothing
            ' On any unexpected reply, every output line is copied to the sync log as an error
            ' entry so the helper's own message is kept.
            If Not ExtractKeyIv(stdOut.ToString, key, iv, version) Then
                For Each line In stdOut.ToString.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
                    SyncLog.SaveLogEntry("E", line)
                Next
                Return False 'we did not get what we were expecting
            End If

            ' serviceUrl also names the local RSA key file, so the same URL must be used later to
            ' find the stored AES key.
            SaveLocalAes(serviceUrl, New Tuple(Of String, String)(key, iv))

            Return IsSyncAuthenticated()
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "clsSyncConfig SyncKeyExchangeAuthenticate", eErrorLevel.Medium)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Expects these lines in this order: VERSION: &lt;v&gt;, PING: OK, AUTH: OK, KEY: &lt;k&gt;,
    ''' IV: &lt;i&gt;, EXIT: OK. For example, that output with "3", "abc" and "def" sets version
    ''' "3", key "abc" and iv "def". A missing or reordered line returns False, though key or
    ''' version may already be set by then; lines after EXIT are ignored.
    ''' </summary>
    Private Function ExtractKeyIv(authenticationOutput As String, ByRef key As String, ByRef iv As String, ByRef version As String) As Boolean
        Using stringReader As New System.IO.StringReader(authenticationOutput)
            If Not ExpectData(stringReader, "VERSION: ", version) Then Return False
            If Not ExpectLine(stringReader, "PING: OK") Then Return False
            If Not ExpectLine(stringReader, "AUTH: OK") Then Return False
            If Not ExpectData(stringReader, "KEY: ", key) Then Return False
            If Not ExpectData(stringReader, "IV: ", iv) Then Return False
            If Not ExpectLine(stringReader, "EXIT: OK") Then Return False
        End Using

        Return True
    End Function

    Public Function IsSyncAuthenticated() As Boolean
        Dim serviceUrl As Object = GetConfigSetting("Sync_ServiceURL")
        Return IsSyncAuthenticated(serviceUrl)
    End Function

    ''' <summary>
    ''' Authenticated means a usable AES key and IV are stored for this URL's public key; the
    ''' provider is built only to test that and is disposed at once, and Using skips Dispose when it
    ''' is Nothing.
    ''' </summary>
    Public Function IsSyncAuthenticated(serviceUrl As Object) As Boolean
        Using localAes = GetLocalAes(serviceUrl)
            Return (localAes IsNot Nothing)
        End Using
    End Function

    ''' <summary>
    ''' Guards the reply before decrypting: a null pair, a blank key or IV, or a key of "ERROR" or
    ''' "INVALID" returns False without touching the database.
    ''' </summary>
    Public Function SaveLocalAes(serviceUrl As String, keyIv As Tuple(Of String, String)) As Boolean
        Try
            If keyIv Is Nothing Then Return False
            If String.IsNullOrWhiteSpace(keyIv.Item1) Or String.IsNullOrWhiteSpace(keyIv.Item2) Then Return False
            If keyIv.Item1.Equals("ERROR") Or keyIv.Item1.Equals("INVALID") Then Return False

            Return SaveLocalAes(serviceUrl, keyIv.Item1, keyIv.Item2)
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "clsSyncConfig SaveLocalAes - unable to check key", eErrorLevel.Medium)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Both values are Base64 of RSA ciphertext with OAEP padding; decrypting needs the private key
    ''' from the URL's key file, and a Nothing provider from GetAndSetRSAKeyPair ends in the Catch
    ''' and False.
    ''' </summary>
    Private Function SaveLocalAes(serviceUrl As String, base64EncryptedKey As String, base64EncryptedIv As String) As Boolean
        Try
            Dim encryptedKey = Convert.FromBase64String(base64EncryptedKey)
            Dim encryptedIv = Convert.FromBase64String(base64EncryptedIv)

            Dim rsa As RSACryptoServiceProvider = GetAndSetRSAKeyPair(serviceUrl)

            Dim aes As New System.Security.Cryptography.AesCryptoServiceProvider

            aes.Key = rsa.Decrypt(encryptedKey, True)
            aes.IV = rsa.Decrypt(encryptedIv, True)

            ' The plain AES key and IV are stored as Base64 under this client's public key, the
            ' same lookup that GetLocalAes uses.
            myDb.ExecuteNonQuery("SYNC_Client_SetAesKey", New With {.ClientPublicKeyBase64 = GetBase64PublicKey(serviceUrl), .SharedAesKey = Convert.ToBase64String(aes.Key), .SharedAesIv = Convert.ToBase64String(aes.IV)}, 0)

            Return True
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "clsSyncConfig SaveLocalAes - unable to decrypt and save", eErrorLevel.Medium)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The caller owns and must dispose the returned provider. Returns Nothing when there is no
    ''' row, when the key or IV is blank, or when bad Base64 or a wrong key length makes the
    ''' assignment throw.
    ''' </summary>
    Public Function GetLocalAes(serviceUrl As String) As System.Security.Cryptography.AesCryptoServiceProvider
        Try
            Using sharedAesData = myDb.ExecuteQuery("SYNC_Client_GetAesKey", New With {.ClientPublicKeyBase64 = GetBase64PublicKey(serviceUrl)}, 0)
                If sharedAesData.Rows.Count > 0 Then
                    Dim aesKey = SystemGlobals.ConvString(sharedAesData.Rows(0)("SharedAesKey"))
                    Dim aesIv = SystemGlobals.ConvString(sharedAesData.Rows(0)("SharedAesIv"))
                    If Not String.IsNullOrWhiteSpace(aesKey) And Not String.IsNullOrWhiteSpace(aesIv) Then
                        Return New System.Security.Cryptography.AesCryptoServiceProvider With {
                            .Key = Convert.FromBase64String(aesKey),
                            .IV = Convert.FromBase64String(aesIv)
                        }
                    End If
                End If
            End Using
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "clsSyncConfig GetLocalAes - unable to build local AES from key and iv", eErrorLevel.Medium)
        End Try

        Return Nothing
    End Function

    Public Function GetBase64PublicKey(serviceUrl As String) As String
        Dim rsa As RSACryptoServiceProvider = GetAndSetRSAKeyPair(serviceUrl)
        Return GetBase64PublicKey(rsa)
    End Function

    ''' <summary>
    ''' Uses the Sync_ServerPublicKey setting when it is a non-empty string and the built-in blob
    ''' otherwise; DBNull fails the TryCast and an error result is "", so both fall back to the
    ''' built-in key. Exceptions are not caught here and reach the caller.
    ''' </summary>
    Private Function EncryptWithServerPublicKey(password As String) As String
        Dim serverPublicKey As New RSACryptoServiceProvider
        ' The sync server this device talks to may name its own key (setting Sync_ServerPublicKey).
        Dim strKey As String = If(TryCast(GetConfigSetting("Sync_ServerPublicKey"), String), "")
        serverPublicKey.ImportCspBlob(Convert.FromBase64String(If(strKey <> "", strKey, _serverPublicRsaKey170201)))

        ' True selects OAEP padding, which limits how many bytes fit under the key, so a password
        ' too long for it makes Encrypt throw.
        Return Convert.ToBase64String(serverPublicKey.Encrypt(Text.Encoding.UTF8.GetBytes(password), True))
    End Function

    ''' <summary>
    ''' Recovers the plain password from encPassword using rc4Password, after turning on
    ''' enc.HighEncryption, then re-encrypts it for the server.
    ''' </summary>
    Public Function EncryptRc4ToServerPublicKey(rc4Password As String) As String
        enc.HighEncryption = True
        Dim plainTextPassword = enc.DecryptW(encPassword, rc4Password)
        Return EncryptWithServerPublicKey(plainTextPassword)
    End Function

    ''' <summary>
    ''' Matches a line by prefix and returns the rest through key; for example, line "IV: def" with
    ''' expectedText "IV: " gives "def". A missing line is read as "", so it fails unless
    ''' expectedText is empty.
    ''' </summary>
    Private Function ExpectData(stringReader As System.IO.StringReader, expectedText As String, ByRef key As String) As Boolean
        Dim line As String = ""

        If expectedText Is Nothing Then expectedText = ""
        Try
            line = stringReader.ReadLine()
            If line Is Nothing Then line = ""
            If Not line.StartsWith(expectedText) Then
                SyncLog.SaveLogEntry("E", "clsSyncConfig ExpectLine expecting " & expectedText & " and got " & line)
                Return False
            End If
            key = line.Substring(expectedText.Length)
            Return True
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "clsSyncConfig ExpectLine expecting " & expectedText & " and got " & line, eErrorLevel.Medium)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Needs an exact match; when the output has run out, ReadLine returns Nothing, Equals then
    ''' throws, and the Catch returns False.
    ''' </summary>
    Private Function ExpectLine(stringReader As System.IO.StringReader, expectedText As String) As Boolean
        Dim line As String = ""

        If expectedText Is Nothing Then expectedText = ""
        Try
            line = stringReader.ReadLine()

            Return line.Equals(expectedText)
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "clsSyncConfig ExpectLine expecting " & expectedText & " and got " & line, eErrorLevel.Medium)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Percent-escapes characters that cannot appear in a Windows file name so a URL can become
    ''' part of one; % is replaced first so the escapes added later are not escaped again. Example:
    ''' "a:b/c" becomes "a%3Ab%2Fc".
    ''' </summary>
    Private Function pathify(input As String) As String
        Try
            Return input.Replace("%", "%25").Replace("\\", "%5C").Replace("/", "%2F").Replace(":", "%3A").Replace("*", "%2A").Replace("?", "%3F").Replace("""", "%22").Replace("<", "%3C").Replace(">", "%3E").Replace("|", "%7C")
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "clsSyncConfig pathify", eErrorLevel.Medium)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Keeps one RSA pair per service URL in RSA-&lt;escaped URL&gt;.ppk beside the executing
    ''' assembly: an existing file is loaded, otherwise the new 2048-bit pair, private part
    ''' included, is written there. Reusing the file keeps the public key, and so the database
    ''' lookup key, stable across runs; a new file means GetLocalAes finds no row for the new key.
    ''' Returns Nothing on any failure, such as a folder that cannot be written.
    ''' </summary>
    Private Function GetAndSetRSAKeyPair(serviceUrl As String) As RSACryptoServiceProvider
        Try
            If serviceUrl Is Nothing Then Throw New Exception("NULL serviceUrl passed to GetAndSetRSAKeyPair")

            Dim safename As String = "RSA-" & pathify(serviceUrl) & ".ppk"
            Dim executingAssemblyPath As String = System.Reflection.Assembly.GetExecutingAssembly().CodeBase
            ' CodeBase is a file URI, so it is converted to a local path before its directory is
            ' taken.
            Dim executingAssemblyLocalPath As String = (New Uri(executingAssemblyPath)).LocalPath
            Dim executingAssemblyFileInfo As New System.IO.FileInfo(executingAssemblyLocalPath)
            Dim keyPath As String = New System.IO.FileInfo((System.IO.Path.Combine(executingAssemblyFileInfo.DirectoryName, safename))).FullName
            SyncLog.SaveLogEntry("I", "Using RSAKeyFile: " & keyPath)
            Dim rsa As New RSACryptoServiceProvider(2048)
            If System.IO.File.Exists(keyPath) Then
                rsa.ImportCspBlob(System.IO.File.ReadAllBytes(keyPath))
            Else
                SyncLog.SaveLogEntry("I", "File does not exist. Creating RSAKeyFile: " & keyPath)
                System.IO.File.WriteAllBytes(keyPath, rsa.ExportCspBlob(True))
            End If

            Return rsa
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "clsSyncConfig GetAndSetRSAKeyPair", eErrorLevel.Medium)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' False exports only the public parameters, so the private key never reaches the database.
    ''' </summary>
    Private Function GetBase64PublicKey(rsa As RSACryptoServiceProvider) As String
        Return Convert.ToBase64String(rsa.ExportCspBlob(False))
    End Function
End Class

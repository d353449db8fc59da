''' <summary>
''' Reads and writes application settings under a fixed machine-wide registry path, which goes one
''' level deeper when RegKey is set. It also adds, removes or checks an application's entry in the
''' Windows Run key, which starts programs at logon. Write failures are logged through ErrLog and
''' not thrown, and reads return Nothing when the value is absent.
''' </summary>
Public Class clsRegistry
    ''' <summary>
    ''' Sync_ClientType: 1 syncs through the service, 2 through files, and a client machine
    ''' syncs with a local server only.
    ''' </summary>
    Public Enum eClientType
        Service = 1
        File = 2
        Client = 3
    End Enum
    ''' <summary>
    ''' Full key path including the hive and a trailing backslash, built once in the constructor.
    ''' </summary>
    Private RegDir As String
    Sub New()
        RegDir = "HKEY_LOCAL_MACHINE\Software\RentaRio Software Limited\Lanvalor QC\"
        If RegKey <> Nothing Then
            RegDir &= RegKey & "\"
        End If
    End Sub
    ''' <summary>
    ''' Returns False on failure. blnVital is passed to the logger negated.
    ''' </summary>
    Function SetValue(strName As String, objValue As Object, Optional blnVital As Boolean = True) As Boolean
        Dim blnOK As Boolean = False
        Try
            My.Computer.Registry.SetValue(RegDir, strName, objValue)
            blnOK = True
        Catch Ex As Exception
            ErrLog.WriteToErrLog(Ex, "clsRegistry SetValue", eErrorLevel.Low, "", Not blnVital, 0)
        End Try
        Return blnOK
    End Function
    Function GetValue(strName As String) As Object
        ' Registry.GetValue returns Nothing when the key or the value does not exist.
        GetValue = My.Computer.Registry.GetValue(RegDir, strName, Nothing)
    End Function
    Public Function ServerInitialised() As Boolean
        Dim SI = GetValue("ServerInitialised")
        ' A missing value gives False. Otherwise the stored object is converted to Boolean.
        If SI = Nothing Then
            ServerInitialised = False
        Else
            ServerInitialised = SI
        End If
    End Function
    Function GetWinStartup(strAppName As String, blnAllUsers As Boolean) As Boolean
        Try
            Dim strRegStartup As String
            ' True selects the machine-wide Run key for all users, and False selects the current
            ' user's key.
            If blnAllUsers Then
                strRegStartup = "HKEY_LOCAL_MACHINE\Software\Microsoft\Windows\CurrentVersion\Run"
            Else
                strRegStartup = "HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Run"
            End If

            ' Any stored value counts as enabled, whatever path it holds. Exceptions such as
            ' denied access also report False.
            If My.Computer.Registry.GetValue(strRegStartup, strAppName, Nothing) = Nothing Then
                GetWinStartup = False
            Else
                GetWinStartup = True
            End If
        Catch ex As Exception
            GetWinStartup = False
        End Try
    End Function
    Sub SetWinStartup(strAppName As String, blnStartup As Boolean, blnAllUsers As Boolean, Optional strAppPath As String = "")
        Try
            Dim strRegKey As String = "Software\Microsoft\Windows\CurrentVersion\Run"
            Dim key As Microsoft.Win32.RegistryKey
            If blnAllUsers Then
                ' Opened writable. If opening or writing fails, the error is only logged, so the
                ' caller gets no sign of it.
                key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strRegKey, True)
            Else
                key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(strRegKey, True)
            End If

            If Not blnStartup Then
                ' Passing False to DeleteValue means an absent entry raises no exception.
                key.DeleteValue(strAppName, False)
            Else
                ' strAppPath defaults to an empty string, so enabling startup without a path
                ' stores an empty command.
                key.SetValue(strAppName, strAppPath)
            End If
            key.Close()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsRegistry SetWinStartup", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub
End Class

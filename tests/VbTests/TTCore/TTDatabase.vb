Imports System.Data
Imports System.IO
Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports Xunit

' Every T&T part keeps its state in 013's shared modules (SystemGlobals, UserGlobals), so no two tests may run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Namespace TTCore

    ''' <summary>
    ''' Shared fixture of the T&amp;T tests: connects 013 to the ProduceManager_Dist database through the SQL Server
    ''' stand-in the way T&amp;T Office's Sub Main does. AppSettings.xml (read by clsSettings and clsDatabase from
    ''' AppPath, the folder of Lanvalor.TT.Common.dll) is written beside the test assembly, pointing at 127.0.0.1
    ''' (port SQLSTANDIN_PORT, default 1433) with the ProduceManager login of stubs/SqlServer/standin.conf.
    ''' Call Open first in each test; SignInAdmin signs in the seeded Admin user as frmLogin does.
    ''' </summary>
    Public Module TTDatabase

        Public Const DatabaseName As String = "ProduceManager_Dist"
        Public Const DBUser As String = "ProduceManager"
        Public Const DBPassword As String = "<default-db-password>"
        Public Const AdminUserID As Integer = 1

        Private blnSettingsWritten As Boolean

        Public Sub Open()
            If Not blnSettingsWritten Then
                WriteAppSettings()
                blnSettingsWritten = True
            End If
            If SystemGlobals.PMdb IsNot Nothing AndAlso SystemGlobals.PMdb.cnn.State = ConnectionState.Open Then Exit Sub

            ' As 016 AppGlobals.Main: settings, error log, culture and captions, then the connection.
            SystemGlobals.mySettings = New clsSettings
            SystemGlobals.ErrLog = New clsErrorLog
            SetCurrentCulture("")
            SystemGlobals.myCaptions = New clsCaptions("", Nothing)
            SystemGlobals.PMdb = New clsDatabase(False)
            SystemGlobals.PMdb.AppName = "Lanvalor T&T Office"
            SystemGlobals.PMdb.AppVersion = "0.0-tests"
            If Not SystemGlobals.PMdb.OpenConnection(False) Then
                Throw New InvalidOperationException("No connection to " & DatabaseName & ": is stubs/SqlServer/start-db.sh running? See " & SystemGlobals.AppPath & "ErrorLog.log")
            End If
            SystemGlobals.myCaptions.LoadUserCaptions()
            SystemGlobals.myModules = New clsLoadedModules
            AppGlobals.InitialiseModule()
        End Sub

        ''' <summary>
        ''' The user globals frmLogin sets for the seeded administrator, and a PM_UserLog session.
        ''' </summary>
        Public Sub SignInAdmin()
            Open()
            UserGlobals.gUserID = AdminUserID
            UserGlobals.gUserGroupID = 0
            UserGlobals.gUserLevel = 1
            UserGlobals.blnAdmin = True
            UserGlobals.blnLoggedIn = LoginFunctions.SignIn(AdminUserID)
        End Sub

        ''' <summary>
        ''' Runs a command on the shared connection and returns the first value of its first row.
        ''' </summary>
        Public Function Scalar(ByVal pSQL As String) As Object
            Return New SqlClient.SqlCommand(pSQL, SystemGlobals.PMdb.cnn).ExecuteScalar()
        End Function

        ''' <summary>
        ''' Runs pAction while closing each message box it shows (modal boxes would stop an unattended run); returns
        ''' their texts.
        ''' </summary>
        Public Function CloseMessageBoxes(ByVal pAction As Action) As List(Of String)
            Dim texts As New List(Of String)
            Dim tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick, Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                         If f.GetType.Name.Contains("MessageBox") Then
                                             texts.Add(String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text)) & " " & f.Text)
                                             f.Close()
                                         End If
                                     Next
                                 End Sub
            tmr.Start()
            Try
                pAction()
            Finally
                tmr.Stop()
                tmr.Dispose()
            End Try
            Return texts
        End Function

        Private Sub WriteAppSettings()
            Dim strPath As String = Path.GetDirectoryName(GetType(clsSettings).Assembly.Location)
            Dim strPort As String = Environment.GetEnvironmentVariable("SQLSTANDIN_PORT")
            Dim ds As New DataSet("AppSettings")
            Dim dt As DataTable = ds.Tables.Add("Options")
            dt.Columns.Add("OptionTitle", GetType(String))
            dt.Columns.Add("OptionValue", GetType(String))
            dt.Columns.Add("UserName", GetType(String))
            dt.Rows.Add("ServerName", "127.0.0.1" & If(String.IsNullOrEmpty(strPort), "", "," & strPort), Nothing)
            dt.Rows.Add("DatabaseName", DatabaseName, Nothing)
            dt.Rows.Add("ConnectionTimeout", "30", Nothing)
            dt.Rows.Add("AuthenticationMode", CInt(eAuthenticationMode.SQLAuth).ToString, Nothing)
            dt.Rows.Add("DBUserName", DBUser, Nothing)
            dt.Rows.Add("DBPassword", SystemGlobals.enc.EncryptW(SystemGlobals.encPassword, DBPassword), Nothing)
            dt.Rows.Add("TSMode", "False", Nothing)
            dt.Rows.Add("ErrorLevel", CInt(eErrorLevel.Low).ToString, Nothing)
            ds.WriteXml(Path.Combine(strPath, "AppSettings.xml"), XmlWriteMode.WriteSchema)
        End Sub

    End Module

End Namespace

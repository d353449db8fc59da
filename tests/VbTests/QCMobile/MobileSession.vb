Imports System.Data.SqlClient
Imports Lanvalor.QC.Common
Imports VbTests.QCCommon
Imports Xunit

Namespace QCMobile

    ''' <summary>
    ''' QC Mobile's tests run in 011's "QC" collection on its UI thread (QCCommon.QcSession) and, while each runs, point
    ''' 011's process-wide globals at the QC Mobile database, LanvalorQC_Mobile, the way Lanvalor.QC.Mobile.exe's
    ''' start-up does (clsDatabase, AppID QMS) and sign in the seeded administrator as frmLogin does (ValidateUser,
    ''' SignIn). Dispose puts the QC session back as it was.
    ''' </summary>
    <Collection("QC")>
    Public MustInherit Class MobileTest
        Implements IDisposable

        Public Const Database As String = "LanvalorQC_Mobile"
        Private _db As clsDatabase, _regSettings As Boolean, _appId As Integer, _user As clsUser, _mdi As Windows.Forms.Form, _toolStrip As Windows.Forms.ToolStrip

        Protected Sub New()
            QcSession.Start()
            QcSession.Run(Sub()
                              _db = SystemGlobals.myDb : _regSettings = SystemGlobals.RegSettings
                              _appId = SystemGlobals.myForms.AppID : _user = SystemGlobals.myUser
                              _mdi = SystemGlobals.myForms.AppMDIForm : _toolStrip = SystemGlobals.myForms.AppToolStrip
                              ' QC Mobile keeps its connection in its user settings (011 My.Settings), not the registry.
                              SystemGlobals.RegSettings = False
                              Dim login = QcSession.SqlLogin()
                              Dim settings = SystemGlobals.QMSSettings
                              settings("ServerName") = "127.0.0.1"
                              settings("DatabaseName") = Database
                              settings("AuthenticationMode") = CInt(eAuthenticationMode.SQLAuth)
                              settings("DBUserName") = login.Key
                              settings("DBPassword") = SystemGlobals.DBenc.EncryptW(SystemGlobals.encPassword, login.Value)
                              settings("ConnectionTimeout") = 30
                              settings("ServerInitialised") = True
                              SystemGlobals.myDb = New clsDatabase With {.AppName = "Lanvalor QC Mobile", .AppVersion = "1.0.0.0"}
                              If Not SystemGlobals.myDb.OpenConnection(False) Then Throw New InvalidOperationException(Database & " did not open (is stubs/SqlServer/start-db.sh running?)")
                              SystemGlobals.myForms.AppID = App.QMS
                              SystemGlobals.myUser = New clsUser
                              If SystemGlobals.myUser.ValidateUser(QcSession.AdminUser, QcSession.AdminPassword) <> 1 Then Throw New InvalidOperationException("sign-in as admin failed")
                              SystemGlobals.myUser.SignIn(Nothing, True)
                              SystemGlobals.myUser.LoggedIn = True
                          End Sub)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            QcSession.Run(Sub()
                              SystemGlobals.myDb.cnn.Close()
                              ' 011's clsCache keeps commands (lookups, for minutes) bound to the connection just closed; the program keeps
                              ' one connection for its life, the tests one each, so the next test must not be handed them.
                              DirectCast(GetType(clsCacheBase).GetField("_sharedCacheData", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing), IDictionary).Clear()
                              ' Screens a test left open were disposed with its host window without closing, so clsForms still lists them
                              ' (and would bring the dead screen forward instead of opening the next test's).
                              For Each f In SystemGlobals.myForms.Cast(Of Windows.Forms.Form).Where(Function(x) x.IsDisposed).ToList()
                                  DirectCast(SystemGlobals.myForms, IList).Remove(f)
                              Next
                              SystemGlobals.myDb = _db : SystemGlobals.RegSettings = _regSettings
                              SystemGlobals.myForms.AppID = _appId : SystemGlobals.myUser = _user
                              SystemGlobals.myForms.AppMDIForm = _mdi : SystemGlobals.myForms.AppToolStrip = _toolStrip
                          End Sub)
        End Sub

        ''' <summary>Plain SQL against the QC Mobile database, for arranging and checking rows around a job.</summary>
        Protected Shared Function Query(sql As String, ParamArray args As Object()) As DataTable
            Dim login = QcSession.SqlLogin()
            Using cn As New SqlConnection("Data Source=127.0.0.1;Initial Catalog=" & Database & ";User ID=" & login.Key & ";Password=" & login.Value)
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

        ''' <summary>Pumps the UI thread's messages until the condition holds (or the time is up).</summary>
        Protected Shared Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 30) As Boolean
            Dim deadline = Date.Now.AddSeconds(seconds)
            Do
                If QcSession.Run(Function()
                                     Windows.Forms.Application.DoEvents()
                                     Return condition()
                                 End Function) Then Return True
                Threading.Thread.Sleep(100)
            Loop While Date.Now < deadline
            Return False
        End Function

        ''' <summary>Runs a job in an MDI host as QC Mobile's main window, where the screens open; closes them after (with
        ''' closeScreens False the host is only disposed).</summary>
        Protected Shared Function InHost(Of T)(job As Func(Of Windows.Forms.Form, T), Optional closeScreens As Boolean = True) As T
            Return QcSession.Run(Function()
                                     Dim host As New Windows.Forms.Form With {.IsMdiContainer = True}
                                     host.Show()
                                     SystemGlobals.myForms.SetMDIForm(host)
                                     Try
                                         Return job(host)
                                     Finally
                                         If closeScreens Then
                                             For Each c In host.MdiChildren : c.Close() : Next
                                         End If
                                         host.Dispose()
                                     End Try
                                 End Function)
        End Function

        Protected Shared Sub InHost(job As Action(Of Windows.Forms.Form), Optional closeScreens As Boolean = True)
            InHost(Function(host)
                       job(host)
                       Return True
                   End Function, closeScreens)
        End Sub

    End Class

End Namespace

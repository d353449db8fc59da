Imports System.Collections.Concurrent
Imports System.Data.SqlClient
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>The QC tests share 011's process-wide globals (SystemGlobals), so they run one at a time.</summary>
    <CollectionDefinition("QC")>
    Public Class QcCollection
    End Class

    ''' <summary>
    ''' Sets up 011 the way a host does (SystemGlobals.ErrLog, myReg, myDb, myUser, myResources) against LanvalorQC
    ''' through the SQL Server stand-in (stubs/SqlServer/start-db.sh), with the connection settings in the registry
    ''' (Mono keeps it in a file store) under the key RegKey = "VbTests". Screens run on one UI thread, where
    ''' <see cref="Dialogs"/> answers the modal windows they open.
    ''' </summary>
    Public NotInheritable Class QcSession
        Public Const Database As String = "LanvalorQC"
        Public Const AdminUser As String = "admin"
        Public Const AdminPassword As String = "Lanvalor#2026"

        Private Shared ReadOnly _lock As New Object
        Private Shared _started As Boolean
        Private Shared _ui As Thread
        Private Shared ReadOnly _work As New BlockingCollection(Of Action)

        ''' <summary>Answers modal windows (message boxes, dialogs) opened on the UI thread.</summary>
        Public Shared ReadOnly Dialogs As New DialogDriver

        Public Shared ReadOnly Property RepoRoot As String
            Get
                For Each origin In {AppDomain.CurrentDomain.BaseDirectory, If(Environment.GetEnvironmentVariable("LANVALOR_REPO"), Environment.CurrentDirectory)}
                    Dim d = New DirectoryInfo(origin)
                    While d IsNot Nothing AndAlso Not File.Exists(Path.Combine(d.FullName, "Lanvalor.sln"))
                        d = d.Parent
                    End While
                    If d IsNot Nothing Then Return d.FullName
                Next
                Throw New DirectoryNotFoundException("Lanvalor.sln not found above the tests")
            End Get
        End Property

        ''' <summary>The stand-in's SQL login (first pair of SQLSTANDIN_LOGINS in standin.conf or the environment).</summary>
        Public Shared Function SqlLogin() As KeyValuePair(Of String, String)
            Dim logins = Environment.GetEnvironmentVariable("SQLSTANDIN_LOGINS")
            If String.IsNullOrEmpty(logins) Then
                Dim line = File.ReadAllLines(Path.Combine(RepoRoot, "stubs", "SqlServer", "standin.conf")).First(Function(l) l.StartsWith("SQLSTANDIN_LOGINS="))
                logins = line.Substring(line.IndexOf(":-""") + 3).TrimEnd("}"c, """"c)
            End If
            Dim pair = logins.Split(" "c)(0)
            Return New KeyValuePair(Of String, String)(pair.Substring(0, pair.IndexOf(":"c)), pair.Substring(pair.IndexOf(":"c) + 1))
        End Function

        Public Shared ReadOnly Property ConnectionString As String
            Get
                Dim login = SqlLogin()
                Return "Data Source=127.0.0.1;Initial Catalog=" & Database & ";User ID=" & login.Key & ";Password=" & login.Value & ";Connection Timeout=30"
            End Get
        End Property

        ''' <summary>Starts the session once per test run: registry settings, error log, database connection, user.</summary>
        Public Shared Sub Start()
            SyncLock _lock
                If _started Then Return
                If _ui Is Nothing Then _ui = New Thread(AddressOf UiLoop) With {.IsBackground = True, .Name = "QC UI"}
                If (_ui.ThreadState And ThreadState.Unstarted) <> 0 Then _ui.SetApartmentState(ApartmentState.STA) : _ui.Start()
                Dialogs.Answer(Nothing)
                Run(Sub()
                        SystemGlobals.ApplicationName = "Lanvalor QC Office"
                        SystemGlobals.AppPath = AppDomain.CurrentDomain.BaseDirectory
                        SystemGlobals.ErrLog = New clsErrorLog
                        SystemGlobals.RegKey = "VbTests"
                        SystemGlobals.RegSettings = True
                        SystemGlobals.myReg = New clsRegistry
                        Dim login = SqlLogin()
                        With SystemGlobals.myReg
                            .SetValue("ServerName", "127.0.0.1")
                            .SetValue("DatabaseName", Database)
                            .SetValue("AuthenticationMode", CInt(eAuthenticationMode.SQLAuth))
                            .SetValue("DBUserName", login.Key)
                            .SetValue("DBPassword", SystemGlobals.DBenc.EncryptW(SystemGlobals.encPassword, login.Value))
                            .SetValue("ConnectionTimeout", 30)
                            .SetValue("ServerInitialised", True)
                        End With
                        SystemGlobals.myDb = New clsDatabase
                        If Not SystemGlobals.myDb.OpenConnection(False) Then Throw New InvalidOperationException("QC database did not open (is stubs/SqlServer/start-db.sh running?)")
                        SystemGlobals.myForms.AppID = eAppType.Office
                        SystemGlobals.myUser = New clsUser
                        SystemGlobals.myResources = New clsResources(0)
                    End Sub)
                If Dialogs.Unexpected.Count > 0 Then Throw New InvalidOperationException("QC session start: " & String.Join("; ", Dialogs.Unexpected))
                _started = True
            End SyncLock
        End Sub

        ''' <summary>Signs in as the given user through clsUser, as frmLogin does after a good password.</summary>
        Public Shared Sub SignIn(Optional userName As String = AdminUser, Optional password As String = AdminPassword)
            Run(Sub()
                    If SystemGlobals.myUser.ValidateUser(userName, password) <> 1 Then Throw New InvalidOperationException("sign-in as " & userName & " failed")
                    SystemGlobals.myUser.SignIn(Nothing, True)
                    SystemGlobals.myUser.LoggedIn = True
                End Sub)
        End Sub

        Private Shared Sub UiLoop()
            For Each work In _work.GetConsumingEnumerable()
                work()
            Next
        End Sub

        ''' <summary>Runs code on the UI thread and waits for it; an exception there is thrown here.</summary>
        Public Shared Sub Run(work As Action)
            If Thread.CurrentThread Is _ui Then work() : Return
            Dim failure As Exception = Nothing
            Using done As New ManualResetEventSlim
                _work.Add(Sub()
                              Try
                                  work()
                              Catch ex As Exception
                                  failure = ex
                              Finally
                                  done.Set()
                              End Try
                          End Sub)
                If Not done.Wait(TimeSpan.FromSeconds(60)) Then
                    ' close what the screen left open, so the UI thread (and the run) does not stay stuck in its dialog
                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If f.IsHandleCreated Then f.BeginInvoke(New MethodInvoker(AddressOf f.Dispose))
                    Next
                    Throw New TimeoutException("UI work did not finish; dialogs seen: " & String.Join(" | ", Dialogs.Seen))
                End If
            End Using
            If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
        End Sub

        Public Shared Function Run(Of T)(work As Func(Of T)) As T
            Dim result As T
            Run(Sub() result = work())
            Return result
        End Function

        ''' <summary>Plain SQL against the QC database, for arranging and checking rows around a job.</summary>
        Public Shared Function Query(sql As String, ParamArray args As Object()) As DataTable
            Using cn As New SqlConnection(ConnectionString)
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

        Public Shared Function Scalar(sql As String, ParamArray args As Object()) As Object
            Dim dt = Query(sql, args)
            Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0)(0))
        End Function

        Public Shared Sub Execute(sql As String, ParamArray args As Object())
            Query(sql, args)
        End Sub
    End Class

    ''' <summary>
    ''' Answers the modal windows a screen opens: each new top-level form is handed to the test's handler (return True when
    ''' handled); an unhandled one is recorded in <see cref="Unexpected"/> and cancelled, so a test never hangs on it.
    ''' </summary>
    Public Class DialogDriver
        Private _timer As Windows.Forms.Timer
        Private ReadOnly _seen As New HashSet(Of Form)
        Public ReadOnly Seen As New List(Of String)
        Public ReadOnly Unexpected As New List(Of String)
        Public Handler As Func(Of Form, Boolean)

        ''' <summary>Starts answering (on the UI thread) with the given handler; clears what was seen before.</summary>
        Public Sub Answer(handler As Func(Of Form, Boolean))
            QcSession.Run(Sub()
                              Me.Handler = handler
                              Seen.Clear() : Unexpected.Clear()
                              For Each f As Form In Application.OpenForms
                                  _seen.Add(f)
                              Next
                              If _timer Is Nothing Then
                                  _timer = New Windows.Forms.Timer With {.Interval = 100}
                                  AddHandler _timer.Tick, AddressOf Tick
                                  _timer.Start()
                              End If
                          End Sub)
        End Sub

        ''' <summary>The text of a message box (011's frmMessageBox or a WinForms MessageBox), else the form's caption.</summary>
        Public Shared Function TextOf(f As Form) As String
            If TypeOf f Is frmMessageBox Then Return DirectCast(f, frmMessageBox).Message
            For Each fi In f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                If fi.FieldType Is GetType(String) AndAlso fi.Name.ToLowerInvariant().Contains("text") Then
                    Dim s = TryCast(fi.GetValue(f), String)
                    If Not String.IsNullOrEmpty(s) Then Return s
                End If
            Next
            Return f.Text
        End Function

        Private Sub Tick(sender As Object, e As EventArgs)
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                If _seen.Contains(f) OrElse Not f.Visible OrElse Not f.Modal OrElse Not f.IsHandleCreated Then Continue For
                _seen.Add(f)
                ' answered from a posted message, so a click that opens the next dialog does not run inside Tick
                Try
                    f.BeginInvoke(New MethodInvoker(Sub() Dispatch(f)))
                Catch ex As InvalidOperationException
                    _seen.Remove(f)                                 ' its window went away meanwhile: look again next tick
                End Try
            Next
        End Sub

        Private Sub Dispatch(f As Form)
            Dim text = f.GetType().Name & ": " & TextOf(f)
            Seen.Add(text)
            Dim handled = False
            Try
                handled = Handler IsNot Nothing AndAlso Handler(f)
            Catch ex As Exception
                Unexpected.Add(text & " (handler failed: " & ex.Message & ")")
                handled = True
                f.DialogResult = DialogResult.Cancel
            End Try
            If Not handled Then
                Unexpected.Add(text)
                f.DialogResult = DialogResult.Cancel
            End If
        End Sub

        ''' <summary>A control or tool strip item of a screen by its designer name (designer members are Friend).</summary>
        Public Shared Function Ctl(Of T)(f As Object, name As String) As T
            Const flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
            Dim p = f.GetType().GetProperty(name, flags)
            If p IsNot Nothing Then Return DirectCast(p.GetValue(f), T)
            Return DirectCast(f.GetType().GetField(name, flags).GetValue(f), T)
        End Function

        ''' <summary>Closes a message box with the given answer; a handler's one-liner.</summary>
        Public Shared Function Reply(f As Form, result As DialogResult) As Boolean
            f.DialogResult = result
            Return True
        End Function

        ''' <summary>The dark pixels a control paints (a preview: its page's text and lines).</summary>
        Public Shared Function Ink(c As Control) As Integer
            Using bmp As New Drawing.Bitmap(c.Width, c.Height)
                c.DrawToBitmap(bmp, New Drawing.Rectangle(0, 0, c.Width, c.Height))
                Return Enumerable.Range(0, bmp.Width * bmp.Height).Count(Function(i) bmp.GetPixel(i Mod bmp.Width, i \ bmp.Width).GetBrightness() < 0.3)
            End Using
        End Function

        ''' <summary>
        ''' The text (Ghostscript's txtwrite) of a PDF printed since the given time that holds the given text: the PDF printer
        ''' (CUPS-PDF) writes into ~/PDF of the printing user, root here and in CI; "" when none comes within 30 seconds.
        ''' </summary>
        Public Shared Function PrintedPdfText(since As Date, holding As String) As String
            Dim until = Date.Now.AddSeconds(30)
            Do
                For Each pdf In If(Directory.Exists("/root/PDF"), Directory.GetFiles("/root/PDF", "*.pdf"), {}).Where(Function(p) File.GetLastWriteTime(p) >= since)
                    Dim gs = Process.Start(New ProcessStartInfo("gs", "-q -dNOPAUSE -dBATCH -sDEVICE=txtwrite -sOutputFile=- """ & pdf & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                    Dim text = gs.StandardOutput.ReadToEnd()
                    gs.WaitForExit()
                    If text.Contains(holding) Then Return text
                Next
                Thread.Sleep(500)
            Loop While Date.Now < until
            Return ""
        End Function
    End Class
End Namespace

Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports Xunit

Namespace Procurement

    ''' <summary>
    ''' Database helpers of the Procurement tests on their own connection (parameters @p0, @p1, ...), over the
    ''' shared T&amp;T fixture (TTCore.TTDatabase), and the error log the screens write.
    ''' </summary>
    Public NotInheritable Class ProcurementFixture
        Private Sub New()
        End Sub

        ''' <summary>Signs in the seeded administrator (full rights, as LoadFormPermissions gives level 1).</summary>
        Public Shared Sub SignIn()
            TTCore.TTDatabase.SignInAdmin()
            UserGlobals.blnScreenAdd = True
            UserGlobals.blnScreenEdit = True
            UserGlobals.blnScreenDelete = True
            SystemGlobals.gConsignmentID = 0
        End Sub

        ' ---------------------------------------------------------------- database helpers (own connection)
        Private Shared Function Open() As SqlConnection
            Dim cnn As New SqlConnection(SystemGlobals.PMdb.ConnectionString)
            cnn.Open()
            Return cnn
        End Function

        Public Shared Sub Exec(ByVal sql As String, ParamArray args() As Object)
            Using cnn = Open(), cmd = Command(cnn, sql, args)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Shared Function Scalar(ByVal sql As String, ParamArray args() As Object) As Object
            Using cnn = Open(), cmd = Command(cnn, sql, args)
                Return cmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>Inserts a row and returns its new identity.</summary>
        Public Shared Function Insert(ByVal sql As String, ParamArray args() As Object) As Integer
            Using cnn = Open()
                Using cmd = Command(cnn, sql, args)
                    cmd.ExecuteNonQuery()
                End Using
                Using cmd As New SqlCommand("SELECT @@IDENTITY", cnn)
                    Return CInt(cmd.ExecuteScalar())
                End Using
            End Using
        End Function

        Public Shared Function Table(ByVal sql As String, ParamArray args() As Object) As DataTable
            Using cnn = Open(), cmd = Command(cnn, sql, args), da As New SqlDataAdapter(cmd)
                Dim dt As New DataTable
                da.Fill(dt)
                Return dt
            End Using
        End Function

        ''' <summary>Parameters @p0, @p1, ... in order.</summary>
        Private Shared Function Command(ByVal cnn As SqlConnection, ByVal sql As String, ByVal args() As Object) As SqlCommand
            Dim cmd As New SqlCommand(sql, cnn)
            For i As Integer = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
            Next
            Return cmd
        End Function

        ' ---------------------------------------------------------------- error log
        Public Shared ReadOnly Property ErrorLogFile As String
            Get
                Return SystemGlobals.AppPath & "ErrorLog.log"
            End Get
        End Property

        Public Shared Function ErrorLogLength() As Long
            Return If(File.Exists(ErrorLogFile), New FileInfo(ErrorLogFile).Length, 0)
        End Function

        ''' <summary>What the error log gained since the given length ("" when nothing).</summary>
        Public Shared Function ErrorsSince(ByVal length As Long) As String
            If Not File.Exists(ErrorLogFile) Then Return ""
            Using fs As New FileStream(ErrorLogFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), rd As New StreamReader(fs)
                fs.Seek(length, SeekOrigin.Begin)
                Return rd.ReadToEnd()
            End Using
        End Function
    End Class

    ''' <summary>
    ''' Runs a test's screen work and answers the modal windows it opens (message boxes and dialogs) from a timer
    ''' that ticks inside their message loops: each open modal window goes to Answer (a message box left open is
    ''' answered MessageBoxResult). Message box texts are collected in Messages. Forms it opened are closed after.
    ''' </summary>
    Public Class Ui
        Public ReadOnly Messages As New List(Of String)
        Public Answer As Func(Of Form, Boolean)
        ''' <summary>The answer a message box gets when Answer leaves it open.</summary>
        Public MessageBoxResult As DialogResult = DialogResult.OK

        Public Shared Sub Run(ByVal body As Action(Of Ui))
            Dim ui As New Ui
            Dim before = Application.OpenForms.Cast(Of Form).ToList()
            Dim timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub() ui.Tick()
            timer.Start()
            Try
                body(ui)
            Finally
                timer.Stop()
                timer.Dispose()
                For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) Not before.Contains(x)).ToList()
                    SystemGlobals.Forms.Remove(f)
                    If Not f.IsDisposed Then f.Close()
                Next
                Application.DoEvents()
            End Try
        End Sub

        Private busy As Boolean
        Private Sub Tick()
            If busy Then Exit Sub
            busy = True
            Try
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If Not f.Modal OrElse Not f.Visible Then Continue For
                    If f.GetType().Name.Contains("MessageBox") Then
                        Messages.Add(MessageText(f))
                        If Answer Is Nothing OrElse Not Answer(f) Then f.DialogResult = MessageBoxResult
                    ElseIf Answer IsNot Nothing Then
                        Answer(f)
                    End If
                Next
            Finally
                busy = False
            End Try
        End Sub

        ''' <summary>The text a message box shows (its caption and the label or field holding the message).</summary>
        Public Shared Function MessageText(ByVal f As Form) As String
            Dim fld = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If fld IsNot Nothing Then Return CStr(fld.GetValue(f))
            Return f.Text
        End Function

        ''' <summary>Runs body in T&amp;T Office's main window started with /ACTION=action (its screens MDI children), then closes it and gives the forms collection its main window back.</summary>
        Public Shared Sub InOffice(ByVal action As String, ByVal body As Action(Of Form))
            Dim oldMdi As Form = SystemGlobals.Forms.AppMDIForm, oldStrip As ToolStrip = SystemGlobals.Forms.AppToolStrip, oldBar As StatusBar = SystemGlobals.Forms.AppStatusBar
            Try
                SystemGlobals.gStartupAction = action
                Dim main As New Lanvalor.TT.Office.frmMain
                main.Show()
                Pump()
                SystemGlobals.gStartupAction = ""
                Try
                    body(main)
                Finally
                    main.Close()
                    Pump()
                End Try
            Finally
                SystemGlobals.Forms.AppMDIForm = oldMdi
                SystemGlobals.Forms.AppToolStrip = oldStrip
                SystemGlobals.Forms.AppStatusBar = oldBar
            End Try
        End Sub

        ''' <summary>Lets queued window messages and events run.</summary>
        Public Shared Sub Pump()
            For i As Integer = 1 To 5
                Application.DoEvents()
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Opens the Procurement screens as T&amp;T Office does (Lanvalor.TT.Common's Forms.Show loading Lanvalor.TT.Procurement.dll from
    ''' AppPath) and works their controls as a user does.
    ''' </summary>
    Public Module ProcurementScreens
        Public Const Asm As String = "Lanvalor.TT.Procurement"

        Public Function Open(Of T As Form)(ByVal name As String) As T
            SystemGlobals.Forms.Show(name, True, Asm)
            Ui.Pump()
            Dim f = SystemGlobals.Forms.GetLoadedForm(name)
            Assert.NotNull(f)
            Return CType(f, T)
        End Function

        Public Function Grid(ByVal f As Form, ByVal name As String) As C1.Win.C1FlexGrid.C1FlexGrid
            Return CType(f.Controls.Find(name, True)(0), C1.Win.C1FlexGrid.C1FlexGrid)
        End Function

        Public Function Combo(ByVal f As Form, ByVal name As String) As RentaRio.FlatComboBox
            Return CType(f.Controls.Find(name, True)(0), RentaRio.FlatComboBox)
        End Function

        Public Sub SelectByID(ByVal cbo As RentaRio.FlatComboBox, ByVal id As Integer)
            For i As Integer = 0 To cbo.Items.Count - 1
                If CType(cbo.Items(i), RentaRio.FlatComboBoxItem).ID = id Then
                    cbo.SelectedIndex = i
                    Exit Sub
                End If
            Next
            Throw New InvalidOperationException("no item " & id & " in " & cbo.Name)
        End Sub

        Public Sub Click(ByVal f As Form, ByVal name As String)
            Dim c = f.Controls.Find(name, True)
            If c.Length > 0 Then
                CType(c(0), Button).PerformClick()
            Else
                For Each ts As ToolStrip In f.Controls.Find("toolStripConsignment", True)
                    CType(ts.Items(name), ToolStripButton).PerformClick()
                Next
            End If
            Ui.Pump()
        End Sub

        ''' <summary>
        ''' The print screens end in clsReports.ViewReport: frmReports previews the report, or (no printer installed)
        ''' says so and nothing is shown. Either way the module's embedded layout must lay out the expected number of
        ''' records onto pages (the frmReports preview, or a render of the same layout with the procedure's rows now).
        ''' </summary>
        Public Sub AssertReportShown(ByVal ui As Ui, ByVal reportName As String, ByVal records As Integer, ByVal procedure As String, ParamArray args() As Object)
            Dim rpt As C1.C1Report.C1Report
            If SystemGlobals.Forms.IsLoaded("frmReports") Then
                Dim frm = SystemGlobals.Forms.GetLoadedForm("frmReports")
                rpt = CType(frm.GetType().GetProperty("Report", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(frm), C1.C1Report.C1Report)
                Assert.Equal(reportName, rpt.ReportName)
            Else
                Assert.True(ui.Messages.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0128")), reportName & " preview: " & String.Join(" | ", ui.Messages))
                Dim cmd As New SqlCommand(procedure, SystemGlobals.PMdb.cnn) With {.CommandType = CommandType.StoredProcedure}
                For i As Integer = 0 To args.Length - 1 Step 2
                    cmd.Parameters.AddWithValue(CStr(args(i)), If(args(i + 1), DBNull.Value))
                Next
                Dim layouts As New clsReports
                layouts.LoadReportFile(Asm, "ProcurementReports.xml")
                rpt = New C1.C1Report.C1Report
                rpt.Load(layouts.ReportXml, reportName)
                rpt.DataSource.Recordset = SystemFunctions.OpenDataTable(cmd)
                rpt.Render()
            End If
            Assert.Equal(records, CType(rpt.DataSource.Recordset, DataTable).Rows.Count)
            Assert.True(rpt.Page > 0, reportName & " has no pages")
        End Sub
    End Module

    ''' <summary>Drives a C1FlexGrid cell as a user does: toggles a check box or types a value and presses Enter.</summary>
    Public Module GridInput
        Private Function Invoke(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal name As String, ParamArray args() As Object) As Object
            Return GetType(C1.Win.C1FlexGrid.C1FlexGrid).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, args)
        End Function

        Public Sub ClickCheck(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal row As Integer, ByVal colName As String)
            grid.Select(row, grid.Cols(colName).Index)
            Invoke(grid, "OnKeyDown", New KeyEventArgs(Keys.Space))
        End Sub

        Public Sub Type(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal row As Integer, ByVal colName As String, ByVal text As String)
            grid.Select(row, grid.Cols(colName).Index)
            Invoke(grid, "OnKeyDown", New KeyEventArgs(Keys.F2))
            If grid.Editor Is Nothing Then Throw New InvalidOperationException("cell " & colName & " is not editable")
            grid.Editor.Text = text
            Invoke(grid, "FinishEditing", False)
        End Sub

        Public Function FindRow(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal colName As String, ByVal value As Object) As Integer
            For r As Integer = grid.Rows.Fixed To grid.Rows.Count - 1
                If Convert.ToString(grid(r, colName)) = Convert.ToString(value) Then Return r
            Next
            Return -1
        End Function
    End Module

End Namespace

Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports Xunit
Imports VbTests.Procurement

Namespace Trace

    ''' <summary>
    ''' Opens the Trace screens as T&amp;T Office does (Lanvalor.TT.Common's Forms.Show loading Lanvalor.TT.Trace.dll from AppPath, as a menu
    ''' row or /ACTION=Lanvalor.TT.Trace;frm...;True does) and reads their grids. Working the controls and answering
    ''' message boxes is the Procurement tests' Ui and ProcurementScreens.
    ''' </summary>
    Public Module TraceScreens
        Public Const Asm As String = "Lanvalor.TT.Trace"

        Public Function Open(ByVal name As String) As Form
            SystemGlobals.Forms.Show(name, True, Asm)
            Ui.Pump()
            Dim f = SystemGlobals.Forms.GetLoadedForm(name)
            Assert.NotNull(f)
            Return f
        End Function

        Public Function Ctl(Of T As Control)(ByVal f As Form, ByVal name As String) As T
            Return CType(f.Controls.Find(name, True)(0), T)
        End Function

        ''' <summary>Selects a tab page of a tab control by name, as a click on its tab does.</summary>
        Public Sub ShowTab(ByVal f As Form, ByVal tabControl As String, ByVal page As String)
            Dim tbc = Ctl(Of TabControl)(f, tabControl)
            tbc.SelectedTab = tbc.TabPages(page)
            Ui.Pump()
        End Sub

        ''' <summary>The data rows (below the fixed header) whose cells hold the text.</summary>
        Public Function RowsWith(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal text As String) As List(Of Integer)
            Dim rows As New List(Of Integer)
            For r As Integer = grid.Rows.Fixed To grid.Rows.Count - 1
                For c As Integer = 0 To grid.Cols.Count - 1
                    If Convert.ToString(grid(r, c)) = text Then rows.Add(r) : Exit For
                Next
            Next
            Return rows
        End Function

        Public Sub AssertHas(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal text As String)
            Assert.True(RowsWith(grid, text).Count > 0, grid.Name & " lacks " & text & " (" & grid.Rows.Count & " rows)")
        End Sub

        ''' <summary>
        ''' The trace screens' report buttons end in clsReports.ViewReport: frmReports previews the report, or (no printer
        ''' installed) the screen says that a report needs a printer. Either way the embedded TraceReports.xml layout must
        ''' lay the procedure's rows out onto pages; returns the rows.
        ''' </summary>
        Public Function ReportRows(ByVal ui As Ui, ByVal reportName As String, ByVal procedure As String, ParamArray args() As Object) As DataTable
            Dim rpt As C1.C1Report.C1Report
            If SystemGlobals.Forms.IsLoaded("frmReports") Then
                Dim frm = SystemGlobals.Forms.GetLoadedForm("frmReports")
                rpt = CType(frm.GetType().GetProperty("Report", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(frm), C1.C1Report.C1Report)
                Assert.Equal(reportName, rpt.ReportName)
            Else
                Assert.True(ui.Messages.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0128")), reportName & ": " & String.Join(" | ", ui.Messages))
                Dim cmd As New SqlCommand(procedure, SystemGlobals.PMdb.cnn) With {.CommandType = CommandType.StoredProcedure}
                For i As Integer = 0 To args.Length - 1 Step 2
                    cmd.Parameters.AddWithValue(CStr(args(i)), args(i + 1))
                Next
                Dim layouts As New clsReports
                layouts.LoadReportFile(Asm, "TraceReports.xml")
                rpt = New C1.C1Report.C1Report
                rpt.Load(layouts.ReportXml, reportName)
                rpt.DataSource.Recordset = SystemFunctions.OpenDataTable(cmd)
                rpt.Render()
            End If
            Assert.True(rpt.Page > 0, reportName & " has no pages")
            Return CType(rpt.DataSource.Recordset, DataTable)
        End Function
    End Module

End Namespace

Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports VbTests.Procurement
Imports Xunit

Namespace Production

    ''' <summary>Works the Production screens' grids as a user does, and lays out their reports.</summary>
    Public Module ProductionScreens

        ''' <summary>Types a value into a grid cell by column number and presses Enter (the grid's own editor).</summary>
        Public Sub TypeAt(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal row As Integer, ByVal col As Integer, ByVal text As String)
            Dim t = GetType(C1.Win.C1FlexGrid.C1FlexGrid)
            Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            grid.Select(row, col)
            t.GetMethod("OnKeyDown", flags).Invoke(grid, New Object() {New KeyEventArgs(Keys.F2)})
            If grid.Editor Is Nothing Then Throw New InvalidOperationException("cell " & row & "," & col & " of " & grid.Name & " is not editable")
            grid.Editor.Text = text
            t.GetMethod("FinishEditing", flags).Invoke(grid, New Object() {False})
            Ui.Pump()
        End Sub

        ''' <summary>The first data row whose column 0 holds the ID (-1 when none).</summary>
        Public Function RowOf(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal id As Integer) As Integer
            For r As Integer = grid.Rows.Fixed To grid.Rows.Count - 1
                If Convert.ToString(grid(r, 0)) = CStr(id) Then Return r
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Lays out a report of ProductionReports.xml (the layout embedded in the module) with the rows its procedure
        ''' gives now, as the preview does; returns the number of rows, after checking it printed onto pages.
        ''' </summary>
        Public Function RenderReport(ByVal pReport As String, ByVal pProcedure As String, ParamArray args() As Object) As Integer
            Dim cmd As New SqlClient.SqlCommand(pProcedure, SystemGlobals.PMdb.cnn) With {.CommandType = CommandType.StoredProcedure}
            For i As Integer = 0 To args.Length - 1 Step 2
                cmd.Parameters.AddWithValue(CStr(args(i)), If(args(i + 1), DBNull.Value))
            Next
            Dim layouts As New clsReports
            layouts.LoadReportFile(ProductionData.Asm, "ProductionReports.xml")
            Dim rpt As New C1.C1Report.C1Report
            rpt.Load(layouts.ReportXml, pReport)
            Dim dt = SystemFunctions.OpenDataTable(cmd)
            rpt.DataSource.Recordset = dt
            rpt.Render()
            Assert.True(rpt.Page > 0, pReport & " has no pages")
            Return dt.Rows.Count
        End Function

        ''' <summary>
        ''' The error log entries written since the given length by the production screens (their names or their
        ''' module in the source or the stack); other tests may share the log file.
        ''' </summary>
        Public Function ProductionErrors(ByVal length As Long) As String
            Dim entries = Text.RegularExpressions.Regex.Split(ProcurementFixture.ErrorsSince(length), "(?m)^(?=\d{1,2}/\d{1,2}/\d{4} )")
            Return String.Join("", entries.Where(Function(e) Text.RegularExpressions.Regex.IsMatch(e, "Production|frmPreviousOutput|frmReturnDialog|frmCopyJobFromSales")))
        End Function

    End Module

End Namespace

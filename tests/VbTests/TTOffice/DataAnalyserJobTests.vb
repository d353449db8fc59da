Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemClasses
Imports VbTests.Procurement
Imports Xunit

Namespace TTOffice

    ''' <summary>
    ''' The DataAnalyser (001) as T&amp;T Office opens it (frmMain.MenuAction, Tags DataAnalyser and
    ''' DataAnalyserDictionary): a search over the stock-code source with fields, criteria and a total, its chart,
    ''' CSV/XLS export, saving and loading it again; and editing the dictionary.
    ''' </summary>
    Public Class DataAnalyserJobTests

        Private ReadOnly strGroup As String = NewName("DA")

        ''' <summary>
        ''' Drives the screen the way a menu click does: signs in as admin, builds a fresh frmMain,
        ''' invokes its private MenuAction with an item carrying ID 2701 and the given Tag, then
        ''' pumps before looking the form up by name. If no form of that name is loaded, the test
        ''' fails here instead of returning Nothing.
        ''' </summary>
        Private Shared Function MenuClick(ByVal pTag As String, ByVal pForm As String) As Form
            TTCore.TTDatabase.SignInAdmin()
            Dim main As New Lanvalor.TT.Office.frmMain
            Dim item As New ToolStripMenuItemID With {.ID = 2701, .Tag = pTag}
            GetType(Lanvalor.TT.Office.frmMain).GetMethod("MenuAction", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, {item, EventArgs.Empty})
            Ui.Pump()
            Dim f As Form = SystemGlobals.Forms.GetLoadedForm(pForm)
            Assert.NotNull(f)
            Return f
        End Function

        ''' <summary>
        ''' Edits one cell through the grid's own keyboard handlers so the screen's edit events
        ''' fire. Nothing toggles the cell with Space, which the tests use on the tick column. Any
        ''' other text opens the editor with F2, writes the text and commits with
        ''' FinishEditing(False).
        ''' </summary>
        Private Shared Sub Edit(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal row As Integer, ByVal col As Integer, ByVal text As String)
            ' OnKeyDown and FinishEditing are not public, so the lambda fetches them by name as
            ' non-public instance methods.
            Dim m As Func(Of String, MethodInfo) = Function(n) GetType(C1.Win.C1FlexGrid.C1FlexGrid).GetMethod(n, BindingFlags.NonPublic Or BindingFlags.Instance)
            grid.Select(row, col)
            If text Is Nothing Then
                m("OnKeyDown").Invoke(grid, {New KeyEventArgs(Keys.Space)})
            Else
                m("OnKeyDown").Invoke(grid, {New KeyEventArgs(Keys.F2)})
                grid.Editor.Text = text
                m("FinishEditing").Invoke(grid, {False})
            End If
        End Sub

        ''' <summary>The dictionary row of a source field (column 2 holds the field name).</summary>
        Private Shared Function FieldRow(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal pField As String) As Integer
            ' Starts at 1 to skip row 0. The first row whose column 2 matches wins, and an absent
            ' field throws instead of returning an unusable row.
            For r As Integer = 1 To grid.Rows.Count - 1
                If Convert.ToString(grid(r, 2)) = pField Then Return r
            Next
            Throw New InvalidOperationException(pField & " not offered")
        End Function

        ''' <summary>
        ''' Ctl searches nested controls, so the toolbar is found wherever it sits on the form, and
        ''' items are then picked from it by name.
        ''' </summary>
        Private Shared Function Tool(ByVal f As Form, ByVal name As String) As ToolStripItem
            Return Ctl(Of ToolStrip)(f, "tsSearch").Items(name)
        End Function

        ''' <summary>
        ''' Renders the result grid as space-separated "code=total" pairs, skipping row 0. CDbl
        ''' makes the total print as a plain number, so rows DAxxxx-2 with 2 and DAxxxx-3 with 3
        ''' give "DAxxxx-2=2 DAxxxx-3=3".
        ''' </summary>
        Private Shared Function Results(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid) As String
            Return String.Join(" ", Enumerable.Range(1, grid.Rows.Count - 1).Select(Function(r) grid(r, 0) & "=" & CDbl(grid(r, 1))))
        End Function

        <Fact>
        Public Sub SearchChartExportSaveAndLoad()
            TTCore.TTDatabase.Open()
            For Each w In {2, 3}
                ' Seeds two stock codes in this test's own group, each with a weight equal to its
                ' suffix (2 and 3), so the expected totals can be written from the codes alone.
                TTCore.TTDatabase.Scalar("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, StockCodeGroup, DefaultWeight) VALUES (1, '" & strGroup & "-" & w & "', 'Analyser test', '" & strGroup & "', " & w & ")")
            Next
            ' The XLS path is the CSV path with its extension swapped, so both export files sit in
            ' the temp folder under the unique group name, and Finally deletes both.
            Dim strCsv As String = Path.Combine(Path.GetTempPath(), strGroup & ".csv"), strXls As String = Path.ChangeExtension(strCsv, ".xls")
            Try
                Ui.Run(Sub(ui)
                           Dim f As Form = MenuClick("DataAnalyser", "frmSearch")
                           ProcurementScreens.SelectByID(Ctl(Of RentaRio.FlatComboBox)(f, "cboSource"), 1)
                           Dim sel = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexSelect")
                           ' Columns by number, as the assertions below read them: 1 ticks a field
                           ' for output, 8 takes its aggregate, 3 the criterion operator and 4 the
                           ' criterion value. The result is StockCode with summed DefaultWeight
                           ' over rows whose StockCodeGroup equals this test's group.
                           Edit(sel, FieldRow(sel, "StockCode"), 1, Nothing)
                           Edit(sel, FieldRow(sel, "DefaultWeight"), 1, Nothing)
                           Edit(sel, FieldRow(sel, "DefaultWeight"), 8, "Sum")
                           Edit(sel, FieldRow(sel, "StockCodeGroup"), 3, "=")
                           Edit(sel, FieldRow(sel, "StockCodeGroup"), 4, strGroup)

                           Tool(f, "tbtnGetData").PerformClick()
                           ' Pumping lets the query finish before the results grid is read.
                           Ui.Pump()
                           Dim res = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexResults")
                           ' Only the two seeded codes match the group filter, and each sums its
                           ' single weight, so -2 gives 2 and -3 gives 3, in that order.
                           Assert.Equal(strGroup & "-2=2 " & strGroup & "-3=3", Results(res))

                           ' Chart: captions from the code, values from the total.
                           Ctl(Of TabControl)(f, "tabMain").SelectedTab = Ctl(Of TabPage)(f, "tpgChart")
                           ' The first entry of each chart combo is taken; the check only needs
                           ' the series label to follow the chosen value field.
                           Dim cap = Ctl(Of RentaRio.FlatComboBox)(f, "cboChartCaptions"), val = Ctl(Of RentaRio.FlatComboBox)(f, "cboChartValues")
                           cap.SelectedIndex = 0
                           val.SelectedIndex = 0
                           Ctl(Of RentaRio.FlatComboBox)(f, "cboChartType").SelectedIndex = 0
                           Ctl(Of Button)(f, "btnRefreshChart").PerformClick()
                           Dim chart = Ctl(Of C1.Win.C1Chart.C1Chart)(f, "chartResults")
                           ' Single throws unless the refresh built exactly one series, and that
                           ' series must carry the chosen value field's text as its label.
                           Assert.Equal(val.Text, chart.ChartGroups.Group0.ChartData.SeriesList.Cast(Of C1.Win.C1Chart.ChartDataSeries).Single().Label)

                           ' Export: the save dialog is answered with a file name.
                           Ctl(Of TabControl)(f, "tabMain").SelectedTab = Ctl(Of TabPage)(f, "tpgSelect")
                           ' The export and save controls sit on tpgSave inside tabSearch on the
                           ' select tab, so both tab levels are switched before they are used.
                           Ctl(Of TabControl)(f, "tabSearch").SelectedTab = Ctl(Of TabPage)(f, "tpgSave")
                           ' The answerer reads the radio button when the dialog opens, so one
                           ' lambda serves both exports: the CSV path while text export is
                           ' checked, the XLS path otherwise.
                           ui.Answer = Function(d) QCCommon.ReportTests.AnswerFileDialog(d, If(Ctl(Of RadioButton)(f, "radExportText").Checked, strCsv, strXls))
                           Ctl(Of RadioButton)(f, "radExportText").Checked = True
                           Ctl(Of Button)(f, "btnExportToFile").PerformClick()
                           ' Only the presence of a seeded code is checked, not the CSV layout.
                           Assert.Contains(strGroup & "-3", File.ReadAllText(strCsv))
                           Ctl(Of RadioButton)(f, "radExportExcelFile").Checked = True
                           Ctl(Of Button)(f, "btnExportToFile").PerformClick()
                           ' XLS content is not parsed; a non-empty file is taken as proof of the
                           ' export, and FileInfo throws on Length if no file was written.
                           Assert.True(New FileInfo(strXls).Length > 0)
                           ' Cleared so that no later dialog is answered with an export path.
                           ui.Answer = Nothing

                           ' Save, clear, then load the search back and run it again.
                           Ctl(Of TextBox)(f, "txtSaveName").Text = strGroup
                           Ctl(Of Button)(f, "btnSaveSearch").PerformClick()
                           Ui.Pump()
                           ' Exactly one PM_SavedSearch row under the unique name shows that the
                           ' first save wrote a single search.
                           Assert.Equal(1L, CLng(TTCore.TTDatabase.Scalar("SELECT COUNT(*) FROM PM_SavedSearch WHERE SearchName = '" & strGroup & "'")))
                           Tool(f, "tbtnClear").PerformClick()
                           ' Clear must untick the output field, otherwise the load check below
                           ' would pass without anything being loaded.
                           Assert.False(CBool(sel(FieldRow(sel, "StockCode"), 1)))
                           Dim load = CType(Tool(f, "tcboLoad"), ToolStripComboBox)
                           ' FindIndex returns -1 when no entry contains the name, which leaves
                           ' nothing selected, so the load assertions then fail.
                           load.SelectedIndex = load.Items.Cast(Of Object).ToList().FindIndex(Function(i) i.ToString.Contains(strGroup))
                           Tool(f, "tbtnLoad").PerformClick()
                           ' Both the output tick and the criterion value must come back from the
                           ' saved items.
                           Assert.True(CBool(sel(FieldRow(sel, "StockCode"), 1)))
                           Assert.Equal(strGroup, CStr(sel(FieldRow(sel, "StockCodeGroup"), 4)))
                           Tool(f, "tbtnGetData").PerformClick()
                           Ui.Pump()
                           ' Running again gives the same totals, so the loaded search behaves
                           ' like the one that was saved.
                           Assert.Equal(strGroup & "-2=2 " & strGroup & "-3=3", Results(res))

                           ' Saved again as a new search under the same name: its items go to the new search.
                           Ctl(Of TabControl)(f, "tabSearch").SelectedTab = Ctl(Of TabPage)(f, "tpgSave")
                           ' With radSaveNew and the unchanged name, saving inserts a second
                           ' search row instead of updating the first.
                           Ctl(Of RadioButton)(f, "radSaveNew").Checked = True
                           Ctl(Of Button)(f, "btnSaveSearch").PerformClick()
                           Ui.Pump()
                           ' Counts the items of the oldest (MIN) or newest (MAX) search with this
                           ' name. Both must be 3, the number of fields set above, so the new
                           ' search has its own items and the first search keeps its own.
                           Dim items As Func(Of String, Long) = Function(m) CLng(TTCore.TTDatabase.Scalar("SELECT COUNT(*) FROM PM_SavedSearchItems WHERE SearchID = (SELECT " & m & "(SearchID) FROM PM_SavedSearch WHERE SearchName = '" & strGroup & "')"))
                           Assert.Equal(2L, CLng(TTCore.TTDatabase.Scalar("SELECT COUNT(*) FROM PM_SavedSearch WHERE SearchName = '" & strGroup & "'")))
                           Assert.Equal(3L, items("MIN"))
                           Assert.Equal(3L, items("MAX"))
                           CloseAll()
                       End Sub)
            Finally
                ' Items go first, since their delete finds SearchIDs through PM_SavedSearch by
                ' name. Stock codes are removed by group, which catches both seeded rows.
                TTCore.TTDatabase.Scalar("DELETE FROM PM_SavedSearchItems WHERE SearchID IN (SELECT SearchID FROM PM_SavedSearch WHERE SearchName = '" & strGroup & "')")
                TTCore.TTDatabase.Scalar("DELETE FROM PM_SavedSearch WHERE SearchName = '" & strGroup & "'")
                TTCore.TTDatabase.Scalar("DELETE FROM PM_StockCode WHERE StockCodeGroup = '" & strGroup & "'")
                ' File.Delete raises no error for a missing file, so cleanup still works when the
                ' test failed before exporting.
                File.Delete(strCsv)
                File.Delete(strXls)
            End Try
        End Sub

        <Fact>
        Public Sub SaveTheDatabaseRefuses_TellsTheUser()
            TTCore.TTDatabase.Open()
            Try
                Ui.Run(Sub(ui)
                           Dim f As Form = MenuClick("DataAnalyser", "frmSearch")
                           ProcurementScreens.SelectByID(Ctl(Of RentaRio.FlatComboBox)(f, "cboSource"), 1)
                           Dim sel = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexSelect")
                           Dim r As Integer = FieldRow(sel, "StockCode")
                           Edit(sel, r, 1, Nothing)
                           Ctl(Of TabControl)(f, "tabSearch").SelectedTab = Ctl(Of TabPage)(f, "tpgSave")
                           Ctl(Of TextBox)(f, "txtSaveName").Text = strGroup
                           Ctl(Of Button)(f, "btnSaveSearch").PerformClick()
                           Ui.Pump()
                           ' A plain valid save yields exactly one message, which is compared with
                           ' the failure message below.
                           Assert.Single(ui.Messages)

                           ' A filter longer than a saved item's 2000 characters, then the search is saved over.
                           Edit(sel, r, 3, "=")
                           ' 2001 characters is one past the stated limit of 2000. The next line
                           ' confirms the grid kept the full text, so any refusal comes from
                           ' saving it.
                           Edit(sel, r, 4, New String("x"c, 2001))
                           Assert.True(CStr(sel(r, 4)).Length > 2000)
                           ' radSaveUpdate saves over the search written above under the same
                           ' name.
                           Ctl(Of RadioButton)(f, "radSaveUpdate").Checked = True
                           Ctl(Of Button)(f, "btnSaveSearch").PerformClick()
                           Ui.Pump()
                           ' The database refuses the item: the user is told, and not that the search was saved.
                           Assert.Equal(2, ui.Messages.Count)
                           ' Exactly one new message, and different from the first save's, so the
                           ' failure is reported instead of a saved notice.
                           Assert.NotEqual(ui.Messages(0), ui.Messages(1))
                           CloseAll()
                       End Sub)
            Finally
                ' Items are deleted before their search, because the item delete finds SearchIDs
                ' through the search name.
                ProcurementFixture.Exec("DELETE FROM PM_SavedSearchItems WHERE SearchID IN (SELECT SearchID FROM PM_SavedSearch WHERE SearchName = @p0)", strGroup)
                ProcurementFixture.Exec("DELETE FROM PM_SavedSearch WHERE SearchName = @p0", strGroup)
            End Try
        End Sub

        <Fact>
        Public Sub EditTheDictionary()
            TTCore.TTDatabase.Open()
            ' Reads the StockCodeArea item's ID for source 1 before the UI runs. The grid row is
            ' then found by that ID in column 2, and the stored value is checked by it afterwards.
            Dim intItem As Integer = CInt(TTCore.TTDatabase.Scalar("SELECT DictionaryItemID FROM APP_DictionaryItems WHERE SourceID = 1 AND FieldName = 'StockCodeArea'"))
            Try
                Ui.Run(Sub(ui)
                           Dim f As Form = MenuClick("DataAnalyserDictionary", "frmDictionary")
                           ProcurementScreens.SelectByID(Ctl(Of RentaRio.FlatComboBox)(f, "cboSource"), 1)
                           Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexSelect")
                           ' First throws if no grid row carries the item ID.
                           Dim r As Integer = Enumerable.Range(1, grid.Rows.Count - 1).First(Function(i) CInt(grid(i, 2)) = intItem)
                           Edit(grid, r, 3, "42")
                           Ctl(Of Button)(f, "btnSave").PerformClick()
                           ' Save must report once.
                           Assert.Single(ui.Messages)
                           CloseAll()
                       End Sub)
                ' Checked after Ui.Run returns, so this reads what Save wrote to
                ' APP_DictionaryItems: the 42 typed into column 3 lands in PositionInList.
                Assert.Equal(42, CInt(TTCore.TTDatabase.Scalar("SELECT PositionInList FROM APP_DictionaryItems WHERE DictionaryItemID = " & intItem)))
            Finally
                ' Sets PositionInList to 6 whether or not the assertions passed.
                TTCore.TTDatabase.Scalar("UPDATE APP_DictionaryItems SET PositionInList = 6 WHERE DictionaryItemID = " & intItem)
            End Try
        End Sub

    End Class

End Namespace

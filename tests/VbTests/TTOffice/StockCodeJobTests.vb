Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports VbTests.Procurement
Imports Xunit

Namespace TTOffice

    ''' <summary>
    ''' Stock codes (frmStockCodeAdmin) through its tabs: raw materials, inspected, final products with
    ''' their mix, and packaging codes are added, and each code is soft-deleted. Tabs gated by a module licence
    ''' (varieties, waste, the crops of a raw code) are hidden without one.
    ''' </summary>
    Public Class StockCodeJobTests

        ''' <summary>
        ''' Each code AddCode saves is recorded here so the Finally blocks can remove it. xUnit
        ''' creates a new class instance for each test, so the list starts empty every time.
        ''' </summary>
        Private ReadOnly ids As New List(Of Integer)

        ''' <summary>The shown text of a key in a grid column's DataMap.</summary>
        Private Shared Function MapText(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal pCol As String, ByVal pKey As Object) As String
            ' Keys are compared as strings, so an Integer argument matches whatever type the
            ' DataMap stores. The caller types the returned display text into the cell.
            For Each d As DictionaryEntry In grid.Cols(Col(grid, pCol)).DataMap
                If Convert.ToString(d.Key) = Convert.ToString(pKey) Then Return CStr(d.Value)
            Next
            ' The exception names the grid and column, so a value missing from a list fails with a
            ' clear message.
            Throw New InvalidOperationException(pKey & " not offered in " & grid.Name & "." & pCol)
        End Function

        ''' <summary>Shows the tab, types the cells into the grid's add row and returns the new stock code's ID.</summary>
        Private Function AddCode(ByVal f As Form, ByVal pTab As String, ByVal pGrid As String, ByVal pType As Integer, ByVal ParamArray pCells() As String) As Integer
            Dim tbc = Ctl(Of TabControl)(f, "tbcStockCodes")
            ' The tab is shown and pumped before its grid is touched, so the grid holds that tab's
            ' rows.
            tbc.SelectedTab = tbc.TabPages(pTab)
            Ui.Pump()
            Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, pGrid)
            ' The last row is taken to be the grid's add row.
            Dim intRow As Integer = grid.Rows.Count - 1
            ' NewName gives a fresh code, so the SELECT below finds only the row this call saved.
            Dim strCode As String = NewName("K")
            ' pCells holds column and value pairs; a Nothing value means the new code. For
            ' example, ("StockCode", Nothing, "Description", "Raw test") types the new K code and
            ' then "Raw test". The typing follows the array order, so callers choose what is typed
            ' before the code.
            For i As Integer = 0 To pCells.Length - 1 Step 2
                TypeAt(grid, intRow, pCells(i), If(pCells(i + 1), strCode))
            Next
            ' IFNULL turns "no row" into 0, so the assert below fails with the tab and code rather
            ' than with a cast error. StockTypeID ties the row to the tab: the calls use 1 raw, 2
            ' inspected, 3 final and 10 packaging.
            Dim id As Integer = CInt(TTCore.TTDatabase.Scalar("SELECT IFNULL(MAX(StockCodeID), 0) FROM PM_StockCode WHERE StockCode = '" & strCode & "' AND StockTypeID = " & pType))
            Assert.True(id > 0, pTab & ": " & strCode & " not saved")
            ids.Add(id)
            Return id
        End Function

        <Fact>
        Public Sub StockCodesOnEveryTab()
            ' The error log length is taken before the run, so only errors logged by this test are
            ' checked at the end.
            Dim lngLog As Long = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       ' Yes answers the delete confirmations below.
                       ui.MessageBoxResult = DialogResult.Yes
                       Dim f As Form = Open(1103, ";frmStockCodeAdmin;True")
                       Try
                           Dim tbc = Ctl(Of TabControl)(f, "tbcStockCodes")
                           ' TabPages returns Nothing for a missing key, so these asserts show the
                           ' licence-gated tabs were removed.
                           Assert.Null(tbc.TabPages("tabVarieties"))
                           Assert.Null(tbc.TabPages("tabWaste"))

                           Dim intRaw As Integer = AddCode(f, "tabRaw", "flexRaw", 1, "StockCode", Nothing, "Description", "Raw test")
                           Dim raw = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexRaw")
                           ' The new raw row is selected so the screen reacts to it; the crops
                           ' grid must still stay hidden.
                           raw.Select(FindRow(raw, "StockCodeID", intRaw), 1)
                           Ui.Pump()
                           ' A raw code's CropWalker crops are offered only with the CropWatch licence.
                           Assert.False(Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexCrops").Visible)

                           Dim insp = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexInspected")
                           ' The inspected tab is loaded before MapText reads its parent list,
                           ' which must already offer the raw code added above.
                           tbc.SelectedTab = tbc.TabPages("tabInspected")
                           Ui.Pump()
                           Dim intInspected As Integer = AddCode(f, "tabInspected", "flexInspected", 2, "ParentStockCodeID", MapText(insp, "ParentStockCodeID", intRaw), "StockCode", Nothing, "Description", "Inspected test")
                           Assert.Equal(intRaw, CInt(TTCore.TTDatabase.Scalar("SELECT ParentStockCodeID FROM PM_StockCode WHERE StockCodeID = " & intInspected)))

                           Dim intFinal As Integer = AddCode(f, "tabFinal", "flexFinal", 3, "StockCode", Nothing, "Description", "Final test")
                           Dim fin = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexFinal")
                           ' The final code is selected so the mix grid works on its mix, and the
                           ' typed raw code is stored under that code.
                           fin.Select(FindRow(fin, "StockCodeID", intFinal), 1)
                           Ui.Pump()
                           Dim mix = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexFinalMix")
                           TypeAt(mix, mix.Rows.Count - 1, "StockCodeID", MapText(mix, "StockCodeID", intRaw))
                           ' Exactly one mix row links the final code to the raw code.
                           Assert.Equal(1L, CLng(TTCore.TTDatabase.Scalar("SELECT COUNT(*) FROM PM_StockCodeMix WHERE ParentStockCodeID = " & intFinal & " AND StockCodeID = " & intRaw)))

                           Dim pack = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexPackaging")
                           tbc.SelectedTab = tbc.TabPages("tabPackaging")
                           Ui.Pump()
                           ' Packaging codes pick their type in the grid, so type 10 is chosen
                           ' through its display text.
                           AddCode(f, "tabPackaging", "flexPackaging", 10, "StockTypeID", MapText(pack, "StockTypeID", 10), "StockCode", Nothing, "Description", "Packaging test")

                           ' ids.Last is the packaging code, because AddCode recorded it last.
                           For Each t In {Tuple.Create("tabRaw", raw, intRaw), Tuple.Create("tabInspected", insp, intInspected), Tuple.Create("tabFinal", fin, intFinal), Tuple.Create("tabPackaging", pack, ids.Last)}
                               tbc.SelectedTab = tbc.TabPages(t.Item1)
                               Ui.Pump()
                               DeleteRow(f, t.Item2, FindRow(t.Item2, "StockCodeID", t.Item3))
                               ' A deleted code stays in the table with status 201 and is not
                               ' removed.
                               Assert.Equal(201, Status("PM_StockCode", "StockCodeID", t.Item3))
                           Next
                           ' No error logged during the run may mention the form.
                           Assert.DoesNotContain("frmStockCodeAdmin", ProcurementFixture.ErrorsSince(lngLog))
                       Finally
                           ' Forms are closed before cleanup. Mix rows are deleted before their
                           ' stock codes because they refer to them.
                           CloseAll()
                           For Each id As Integer In ids
                               TTCore.TTDatabase.Scalar("DELETE FROM PM_StockCodeMix WHERE ParentStockCodeID = " & id)
                               Remove("PM_StockCode", "StockCodeID", id)
                           Next
                       End Try
                   End Sub)
        End Sub

        <Fact>
        Public Sub RawGroupTypedBeforeCodeIsSaved()
            Ui.Run(Sub(ui)
                       Dim f As Form = Open(1103, ";frmStockCodeAdmin;True")
                       Try
                           Dim strGroup As String = NewName("G")
                           ' The group is typed before the code, while the row is still unsaved,
                           ' and it must still reach the database.
                           Dim id As Integer = AddCode(f, "tabRaw", "flexRaw", 1, "StockCodeGroup", strGroup, "StockCode", Nothing, "Description", "Raw test")
                           Assert.Equal(strGroup, Convert.ToString(TTCore.TTDatabase.Scalar("SELECT StockCodeGroup FROM PM_StockCode WHERE StockCodeID = " & id)))
                       Finally
                           CloseAll()
                           For Each id As Integer In ids
                               Remove("PM_StockCode", "StockCodeID", id)
                           Next
                       End Try
                   End Sub)
        End Sub

        <Fact>
        Public Sub RawQAStatusPickedBeforeCodeIsSavedAndShown()
            Ui.Run(Sub(ui)
                       Dim f As Form = Open(1103, ";frmStockCodeAdmin;True")
                       Try
                           Dim raw = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexRaw")
                           ' Amber (2) is picked before the code is saved: the grid keeps it instead of the Green default.
                           Dim id As Integer = AddCode(f, "tabRaw", "flexRaw", 1, "QAStatusID", MapText(raw, "QAStatusID", 2), "StockCode", Nothing, "Description", "Raw test")
                           Dim cmd As New SqlClient.SqlCommand("SELECT QAStatusID FROM PM_StockCode WHERE StockCodeID = @StockCodeID", SystemGlobals.PMdb.cnn)
                           cmd.Parameters.AddWithValue("@StockCodeID", id)
                           Assert.Equal(2, CInt(cmd.ExecuteScalar()))
                           ' The grid keeps the key 2 in the cell, not its display text.
                           Assert.Equal("2", Convert.ToString(raw(FindRow(raw, "StockCodeID", id), Col(raw, "QAStatusID"))))
                       Finally
                           CloseAll()
                           For Each id As Integer In ids
                               Remove("PM_StockCode", "StockCodeID", id)
                           Next
                       End Try
                   End Sub)
        End Sub

        <Fact>
        Public Sub InspectedGroupTypedBeforeCodeIsSaved()
            Ui.Run(Sub(ui)
                       Dim f As Form = Open(1103, ";frmStockCodeAdmin;True")
                       Try
                           Dim tbc = Ctl(Of TabControl)(f, "tbcStockCodes")
                           tbc.SelectedTab = tbc.TabPages("tabInspected")
                           Ui.Pump()
                           Dim insp = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexInspected")
                           Dim strGroup As String = NewName("G")
                           ' Sample raw code 1 (990_Sample) is the parent.
                           Dim id As Integer = AddCode(f, "tabInspected", "flexInspected", 2, "StockCodeGroup", strGroup, "ParentStockCodeID", MapText(insp, "ParentStockCodeID", 1), "StockCode", Nothing, "Description", "Inspected test")
                           Assert.Equal(strGroup, Convert.ToString(TTCore.TTDatabase.Scalar("SELECT StockCodeGroup FROM PM_StockCode WHERE StockCodeID = " & id)))
                       Finally
                           CloseAll()
                           For Each id As Integer In ids
                               Remove("PM_StockCode", "StockCodeID", id)
                           Next
                       End Try
                   End Sub)
        End Sub

        <Fact>
        Public Sub SubGroupListOnNewRowWithoutGroup()
            Ui.Run(Sub(ui)
                       Dim f As Form = Open(1103, ";frmStockCodeAdmin;True")
                       Try
                           Dim id As Integer = AddCode(f, "tabRaw", "flexRaw", 1, "StockCode", Nothing, "Description", "Raw test")
                           Dim strSub As String = NewName("S")
                           ' The sub-group is set straight in the database so it exists among the
                           ' raw codes' sub-groups.
                           TTCore.TTDatabase.Scalar("UPDATE PM_StockCode SET StockCodeSubGroup = '" & strSub & "' WHERE StockCodeID = " & id)
                           Dim raw = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexRaw")
                           ' The add row has no group yet: its sub-group list offers every raw sub-group.
                           TypeAt(raw, raw.Rows.Count - 1, "StockCodeSubGroup", strSub)
                           ' ComboList items are separated by "|", so the prefix matches the start
                           ' of a whole item.
                           Assert.Contains("|" & strSub, raw.Cols(Col(raw, "StockCodeSubGroup")).ComboList)
                       Finally
                           CloseAll()
                           For Each id As Integer In ids
                               Remove("PM_StockCode", "StockCodeID", id)
                           Next
                       End Try
                   End Sub)
        End Sub

        <Fact>
        Public Sub AreaListOnRowWithAreaOffersOtherAreas()
            Ui.Run(Sub(ui)
                       Dim f As Form = Open(1103, ";frmStockCodeAdmin;True")
                       Try
                           Dim strArea As String = NewName("A"), strOther As String = NewName("A")
                           ' Two raw codes get different areas, so the first row's list can be
                           ' checked for the second area.
                           Dim id As Integer = AddCode(f, "tabRaw", "flexRaw", 1, "StockCodeArea", strArea, "StockCode", Nothing, "Description", "Raw test")
                           AddCode(f, "tabRaw", "flexRaw", 1, "StockCodeArea", strOther, "StockCode", Nothing, "Description", "Raw test 2")
                           Dim raw = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexRaw")
                           ' The row already has an area: its list still offers the other raw areas.
                           TypeAt(raw, FindRow(raw, "StockCodeID", id), "StockCodeArea", strArea)
                           Assert.Contains("|" & strOther, raw.Cols(Col(raw, "StockCodeArea")).ComboList)
                       Finally
                           CloseAll()
                           For Each id As Integer In ids
                               Remove("PM_StockCode", "StockCodeID", id)
                           Next
                       End Try
                   End Sub)
        End Sub

        ''' <summary>
        ''' A group longer than the table's column fails its update: on the raw, inspected and final tabs the user is told
        ''' and the grid shows the stored group again, not the refused one.
        ''' </summary>
        <Fact>
        Public Sub FailedUpdateIsToldAndPutBack()
            Ui.Run(Sub(ui)
                       Dim f As Form = Open(1103, ";frmStockCodeAdmin;True")
                       Try
                           Dim tbc = Ctl(Of TabControl)(f, "tbcStockCodes")
                           tbc.SelectedTab = tbc.TabPages("tabInspected")
                           Ui.Pump()
                           ' The parent text is read once, after the inspected tab has loaded, and
                           ' reused for the inspected row.
                           Dim strParent As String = MapText(Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexInspected"), "ParentStockCodeID", 1)
                           For Each t In {Tuple.Create("tabRaw", "flexRaw", 1), Tuple.Create("tabInspected", "flexInspected", 2), Tuple.Create("tabFinal", "flexFinal", 3)}
                               ' Only the inspected tab (type 2) needs a parent before its code is
                               ' typed.
                               Dim id As Integer = If(t.Item3 = 2, AddCode(f, t.Item1, t.Item2, t.Item3, "ParentStockCodeID", strParent, "StockCode", Nothing, "Description", "Group test " & t.Item1),
                                                      AddCode(f, t.Item1, t.Item2, t.Item3, "StockCode", Nothing, "Description", "Group test " & t.Item1))
                               Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, t.Item2)
                               ' Messages are cleared so only this update's messages are checked.
                               ui.Messages.Clear()
                               ' The group is 101 characters long, which the database refuses for
                               ' this column.
                               TypeAt(grid, FindRow(grid, "StockCodeID", id), "StockCodeGroup", New String("G"c, 101))
                               Assert.Contains(ui.Messages, Function(m) m.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0001")))
                               ' New codes have no group, so putting back the stored value leaves
                               ' an empty cell.
                               Assert.Equal("", Convert.ToString(grid(FindRow(grid, "StockCodeID", id), Col(grid, "StockCodeGroup"))))
                           Next
                       Finally
                           CloseAll()
                           For Each id As Integer In ids
                               Remove("PM_StockCode", "StockCodeID", id)
                           Next
                       End Try
                   End Sub)
        End Sub

    End Class

End Namespace

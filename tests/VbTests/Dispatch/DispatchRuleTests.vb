Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports Xunit
Imports VbTests.Procurement
Imports VbTests.Dispatch.DispatchScreens

Namespace Dispatch

    ''' <summary>
    ''' The rules loading a lorry rests on: what goes on it is held against the stock of the batch and what the
    ''' order line still needs, and only QA-released stock goes; lorries and orders are closed off by what is on them.
    ''' </summary>
    Public Class DispatchRuleTests
        ''' <summary>
        ''' Each test builds its own DispatchScenario, which supplies the IDs of a stock batch, its
        ''' items, a sales order and its line. The test then drives frmDispatch inside Ui.Run
        ''' through OpenDispatch or OpenPallet. Message boxes are answered through ui.Answer or
        ''' ui.MessageBoxResult, set before the form opens because the form can already ask while it
        ''' loads, and every message shown is gathered in ui.Messages. Once Ui.Run has ended, the
        ''' database is read back through ProcurementFixture.Scalar and StockOf to see what the
        ''' screen wrote. xUnit makes a new instance for every test, so the sign-in in the
        ''' constructor runs before each one.
        ''' </summary>
        Public Sub New()
            ProcurementFixture.SignIn()
        End Sub

        ''' <summary>frmDispatch on the lorry's pallet tab, free stock by stock code, with the scenario's batch chosen.</summary>
        Private Shared Function OpenPallet(ByVal s As DispatchScenario, ByVal dispatchID As Integer) As Form
            ' Barcoded off means stock is chosen by stock code rather than scanned, and tab index
            ' 1 is the pallet tab that holds the flexUnits grid.
            Dim f = OpenDispatch(s, dispatchID)
            Ctl(Of CheckBox)(f, "chkBarcoded").Checked = False
            Ctl(Of CheckBox)(f, "chkFreeStock").Checked = True
            Ctl(Of TabControl)(f, "tbcDispatch").SelectedIndex = 1
            Return f
        End Function

        <Fact>
        Public Sub StockQuantities_MoreThanTheBatchHoldsIsRefused_AndTheWholeBatchClosesIt()
            Dim s As New DispatchScenario()
            ' AddDispatch gives the ID of a new lorry belonging to this scenario, so tests never
            ' share a lorry.
            Dim dispatchID = s.AddDispatch()
            Dim labels As New List(Of String)
            Ui.Run(Sub(ui)
                       ' The answer is set before the form opens, and the labels list is filled
                       ' while the screen runs so it can be checked after Ui.Run.
                       ui.Answer = CloseLabels(labels)
                       Dim f = OpenPallet(s, dispatchID)
                       Dim units = ProcurementScreens.Grid(f, "flexUnits")
                       Dim r = FindRow(units, 0, s.ProductItemID)
                       ' Column 3 is the quantity cell; 70 is more than the 60 the batch holds, so
                       ' the entry is refused with the MSG_0039 caption and the cell falls back to
                       ' 60.
                       TypeCell(units, r, 3, "70")
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0039"), ui.Messages)
                       Assert.Equal(60.0F, CSng(units(r, 3)))
                       ' All 60 kg offered: the stock line is closed by the load.
                       Assert.True(Ctl(Of CheckBox)(f, "chkCloseStock").Checked)
                       ' Logging writes the load; the assertions after Ui.Run read what it left in
                       ' the database.
                       ProcurementScreens.Click(f, "btnLogDispatch")
                   End Sub)

            ' Both the product and the box end at nothing, so the whole batch went on the lorry.
            Assert.Equal(0D, s.StockOf(s.ProductItemID))
            Assert.Equal(0D, s.StockOf(s.BoxItemID))
            Assert.True(CBool(ProcurementFixture.Scalar("SELECT Closed FROM PM_StockBatch WHERE StockBatchID = @p0", s.StockBatchID)))
            ' A closed batch needs no label.
            Assert.Empty(labels)
            ' The line is for 100, so 100 minus QuantityPicked comes to 40 only if exactly 60 were
            ' picked.
            Assert.Equal(40D, 100D - CDec(ProcurementFixture.Scalar("SELECT QuantityPicked FROM VW_SalesOrders WHERE SalesItemID = @p0", s.SalesItemID)))
        End Sub

        <Fact>
        Public Sub StockQuantities_ARefusedEntryIsToldOnceAndStaysInTheCellTillEscaped()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch()
            ' Saved so the Finally block can restore the main window this test replaces.
            Dim oldMdi = SystemGlobals.Forms.AppMDIForm
            ' Calls the protected OnKeyDown through reflection, as though the key were pressed on
            ' that control.
            Dim key = Sub(c As Control, k As Keys) GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {New KeyEventArgs(k)})
            ' A left click as the control gets it from the window system (button down, then up, at a point of it); the main window is activated again.
            Dim click = Sub(c As Control, p As Drawing.Point)
                            For Each msg In {&H201, &H202}
                                ' wParam 1 marks the left button as held for the down message
                                ' only; lParam puts y in the high 16 bits and x in the low, so the
                                ' point (5, 20) becomes 20 << 16 Or 5 = 1310725.
                                GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {Message.Create(c.Handle, msg, New IntPtr(If(msg = &H201, 1, 0)), New IntPtr((p.Y << 16) Or p.X))})
                            Next
                            SystemGlobals.Forms.AppMDIForm.Activate()
                            Ui.Pump()
                        End Sub
            Try
                Ui.Run(Sub(ui)
                           ' In T&T Office's main window, which the window manager activates again when the message box closes.
                           SystemGlobals.Forms.AppMDIForm = New Form With {.IsMdiContainer = True}
                           SystemGlobals.Forms.AppMDIForm.Show()
                           Dim units = ProcurementScreens.Grid(OpenPallet(s, dispatchID), "flexUnits")
                           ' Counts every showing of the MSG_0039 caption so far; each later
                           ' assertion expects it to rise by exactly one.
                           Dim told = Function() ui.Messages.FindAll(Function(m) m = SystemGlobals.myCaptions.ReadCaption("MSG_0039")).Count
                           ' Should the message come more often than asked, the entry is put right so that it ends.
                           ui.Answer = Function(dlg)
                                           If told() > 3 AndAlso units.Editor IsNot Nothing Then units.Editor.Text = "60"
                                           Return False
                                       End Function
                           Dim r = FindRow(units, 0, s.ProductItemID)
                           ' F2 opens the cell editor, then 70 is typed and committed with Enter,
                           ' as a user would do it.
                           units.Select(r, 3)
                           key(units, Keys.F2)
                           units.Editor.Text = "70"
                           key(units.Editor, Keys.Enter)
                           SystemGlobals.Forms.AppMDIForm.Activate()
                           Ui.Pump()
                           ' One refusal for one commit, and the editor keeps the refused 70
                           ' instead of closing.
                           Assert.Equal(1, told())
                           Assert.Equal("70", units.Editor.Text)
                           ' A click away, on the cell below or on the temperature box, asks once each too.
                           click(units, New Drawing.Point(units.Editor.Left + 5, units.Editor.Bottom + 5))
                           Assert.Equal(2, told())
                           click(Ctl(Of TextBox)(units.FindForm(), "txtDispatchTemp"), New Drawing.Point(5, 5))
                           Assert.Equal(3, told())
                           Assert.Equal("70", units.Editor.Text)
                           ' Escape abandons the edit: the editor goes away and the cell still
                           ' holds the batch's 60.
                           key(units.Editor, Keys.Escape)
                           Assert.Null(units.Editor)
                           Assert.Equal(60.0F, CSng(units(r, 3)))
                       End Sub)
            Finally
                ' Restored even when an assertion fails, so later tests see the main window they
                ' had before.
                SystemGlobals.Forms.AppMDIForm = oldMdi
            End Try
        End Sub

        <Fact>
        Public Sub OrderQuantities_LoadingMoreThanTheLineStillNeedsIsAskedFirst()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch()
            ' The line is cut to 40 while the batch still offers 60, so loading it all goes 20
            ' beyond what the line needs.
            ProcurementFixture.Exec("UPDATE PM_SalesOrderItems SET Quantity = 40 WHERE SalesItemID = @p0", s.SalesItemID)
            Ui.Run(Sub(ui)
                       ' The question is answered No with its own button (a Yes/No box given DialogResult No stays open under Mono).
                       ui.Answer = Function(dlg)
                                       Dim no = dlg.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "No")
                                       If no Is Nothing Then Return False
                                       no.PerformClick()
                                       Return True
                                   End Function
                       Dim f = OpenPallet(s, dispatchID)
                       ' The label shows the cut quantity, which proves the form read the updated
                       ' line.
                       Assert.StartsWith("40.0", Ctl(Of Label)(f, "lblOrderQuantity").Text)
                       ProcurementScreens.Click(f, "btnLogDispatch")
                       Assert.Contains("The quantity is more than the order line's quantity. Do you want to continue?", ui.Messages)
                   End Sub)

            ' With No chosen, no dispatch item is written and the 60 stays in stock.
            Assert.Equal(0L, CLng(ProcurementFixture.Scalar("SELECT COUNT(*) FROM PM_DispatchItems WHERE DispatchID = @p0", dispatchID)))
            Assert.Equal(60D, s.StockOf(s.ProductItemID))
        End Sub

        <Fact>
        Public Sub QAStatus_StockInQuarantineIsNeitherOfferedNorTakenWhenScanned()
            ' With qaStatus 1 the batch is the quarantined stock this test is about, so the stock
            ' combo has nothing to list.
            Dim s As New DispatchScenario(qaStatus:=1)
            Dim dispatchID = s.AddDispatch()
            Ui.Run(Sub(ui)
                       Dim f = OpenPallet(s, dispatchID)
                       Assert.Equal(0, ProcurementScreens.Combo(f, "cboStockItem").Items.Count)
                       Ctl(Of CheckBox)(f, "chkBarcoded").Checked = True
                       Dim txt = Ctl(Of TextBox)(f, "txtBarcode")
                       txt.Text = s.Barcode
                       ' Enter is raised through the protected OnKeyUp, which sets off the barcode
                       ' lookup for the text in the box.
                       GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(txt, {New KeyEventArgs(Keys.Enter)})
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0037"), ui.Messages)
                       ' The scan is refused with MSG_0037 and adds no row to the grid.
                       Assert.Equal(0, ProcurementScreens.Grid(f, "flexUnits").Rows.Count)
                   End Sub)
        End Sub

        <Fact>
        Public Sub OrderCompletion_AnOrderWithNothingLeftToLoadIsClosedWhenTheUserAgrees()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch()
            ' A load of 100 meets the order line's 100, leaving nothing to load, so the form asks
            ' as soon as it opens.
            s.AddLoad(dispatchID, 100, 10)
            Ui.Run(Sub(ui)
                       ui.MessageBoxResult = DialogResult.Yes
                       Dim f = OpenPallet(s, dispatchID)
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0116"), ui.Messages)
                       ' With Yes given, the closed order is no longer offered for loading.
                       Assert.Equal(0, ProcurementScreens.Combo(f, "cboSalesOrder").Items.Count)
                   End Sub)

            ' The answer is written to the order itself, which reads status 3 afterwards.
            Assert.Equal(3, CInt(ProcurementFixture.Scalar("SELECT OrderStatus FROM PM_SalesOrder WHERE SalesOrderID = @p0", s.SalesOrderID)))
        End Sub

        <Fact>
        Public Sub DeleteDispatch_ALorryWithItemsStays_AnEmptyOneGoes()
            Dim s As New DispatchScenario()
            Dim loadedID = s.AddDispatch()
            ' One lorry with a load on it and one with nothing, so both outcomes of delete are
            ' seen on the same form.
            s.AddLoad(loadedID, 10, 1)
            Dim emptyID = s.AddDispatch()
            Ui.Run(Sub(ui)
                       ui.MessageBoxResult = DialogResult.Yes
                       Dim f = OpenDispatch(s, loadedID)
                       ProcurementScreens.Click(f, "btnDelete")
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0114"), ui.Messages)
                       ' The empty lorry is chosen in the combo on the same form, so the second
                       ' delete acts on it.
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboDispatch"), emptyID)
                       ProcurementScreens.Click(f, "btnDelete")
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0115"), ui.Messages)
                       ' The deleted lorry drops out of the list at once, without reopening the
                       ' form.
                       Assert.DoesNotContain(emptyID, ProcurementScreens.Combo(f, "cboDispatch").Items.Cast(Of RentaRio.FlatComboBoxItem).Select(Function(x) x.ID))
                   End Sub)

            ' The loaded lorry keeps RecordStatus 0, while the empty one is marked 201; its row is
            ' still there to read, so delete sets a status rather than removing the row.
            Assert.Equal(0, CInt(ProcurementFixture.Scalar("SELECT RecordStatus FROM PM_Dispatch WHERE DispatchID = @p0", loadedID)))
            Assert.Equal(201, CInt(ProcurementFixture.Scalar("SELECT RecordStatus FROM PM_Dispatch WHERE DispatchID = @p0", emptyID)))
        End Sub

    End Class

End Namespace

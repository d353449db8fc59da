Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports Xunit
Imports VbTests.Procurement
Imports VbTests.Procurement.ProcurementScreens
Imports VbTests.Trace.TraceScreens

Namespace Trace

    ''' <summary>
    ''' One test per Trace job, each screen opened as T&amp;T Office opens it (Forms.Show of the form in
    ''' Lanvalor.TT.Trace.dll) and worked through its controls against the database. No module licence is installed,
    ''' so each screen keeps only the tabs no module gates.
    ''' </summary>
    Public Class TraceJobTests
        ''' <summary>
        ''' xUnit runs the constructor before each test, so every test starts signed in.
        ''' </summary>
        Public Sub New()
            ProcurementFixture.SignIn()
        End Sub

        <Fact>
        Public Sub TraceBarcode_ShowsTheLabelMovementsSourceAndTraceAndPrintsTheTrace()
            ' Each test builds its own TraceScenario; the asserts look for its values.
            Dim s As New TraceScenario()
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       Dim f = Open("frmTraceBarcode")
                       ' The barcode is entered in lower case with a trailing space; the assert
                       ' after the trace shows the screen puts it back in its stored form.
                       Ctl(Of TextBox)(f, "txtBarcode").Text = s.OutputBarcode.ToLower() & " "
                       Click(f, "btnTrace")
                       Assert.Equal(s.OutputBarcode, Ctl(Of TextBox)(f, "txtBarcode").Text)
                       Assert.True(Ctl(Of Button)(f, "btnPrintTrace").Enabled)

                       Dim label = Grid(f, "flexLabel")
                       ' The first label row holding "F" and the tag must show that value in
                       ' column 1.
                       Assert.Equal("F" & s.Tag, CStr(label(RowsWith(label, "F" & s.Tag)(0), 1)))
                       AssertHas(Grid(f, "flexMovements"), "F" & s.Tag)
                       Dim linked = Grid(f, "flexLinked")
                       ' Single requires exactly one linked row for the intake barcode, marked
                       ' Source in column 0.
                       Dim r = RowsWith(linked, s.IntakeBarcode).Single()
                       Assert.Equal("Source", CStr(linked(r, 0)))
                       AssertHas(Grid(f, "flexSourceStockCodes"), "R" & s.Tag)

                       ' The trace tab is shown before the intake grid on it is read.
                       ShowTab(f, "tbcLabel", "tpgTrace")
                       AssertHas(Grid(f, "flexIntake"), s.IntakeBarcode)

                       Click(f, "btnPrintTrace")
                       ' The rows come from the report's procedure with these parameters. The
                       ' sections must appear in this order, from intake through to dispatch.
                       Dim rows = ReportRows(ui, "rptTraceBarcode", "RPT_Trace_Barcode", "@StockBatchID", s.OutputBatchID, "@UserID", UserGlobals.gUserID)
                       Assert.Equal({"Goods intake", "Production input", "Production output", "Dispatch"}, rows.AsEnumerable().Select(Function(x) CStr(x("Section"))).ToArray())
                   End Sub)
            ' Nothing may be written to the error log during the run.
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub TraceConsignment_FollowsTheTickedLineToItsIntakeAndDispatchAndReportsIt()
            Dim s As New TraceScenario()
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       Dim f = Open("frmTraceConsignment")
                       SelectByID(Combo(f, "cboSupplier"), s.SupplierID)
                       SelectByID(Combo(f, "cboConsignment"), s.ConsignmentID)
                       Ui.Pump()
                       ' Row 1 is the first data row, below the header.
                       Assert.Equal(s.ConsignmentItemID, CInt(Grid(f, "flexSelect")(1, "ConsignmentItemID")))
                       Click(f, "btnSelectAll")
                       Click(f, "btnTrace")

                       ' After tracing, the screen opens on its intake tab.
                       Assert.Equal("tpgIntake", Ctl(Of TabControl)(f, "tbcTrace").SelectedTab.Name)
                       AssertHas(Grid(f, "flexIntake"), s.IntakeBarcode)
                       ShowTab(f, "tbcTrace", "tpgDispatch")
                       AssertHas(Grid(f, "flexDispatch"), s.GDN)
                       AssertHas(Grid(f, "flexDispatch"), s.OutputBarcode)

                       Click(f, "btnReport")
                       Dim rows = ReportRows(ui, "rptTraceConsignment", "RPT_Trace_Consignment", "@UserID", UserGlobals.gUserID)
                       Assert.Equal(4, rows.Rows.Count)
                       Assert.Equal("Consignment " & s.ConsignmentNo, CStr(rows.Rows(0)("TraceTitle")))
                   End Sub)
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub TraceCrop_FromTheFieldCardStartupData_ShowsItsApplicationsAndHarvestAllocation()
            Dim s As New TraceScenario()
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       ' T&T Office /ACTION=Lanvalor.TT.Trace;frmTraceCrop;True /DATA=FIELD;<PMFieldCroppingID>
                       SystemGlobals.gStartupData = "FIELD;" & s.CroppingID
                       Dim f = Open("frmTraceCrop")
                       Assert.Null(SystemGlobals.gStartupData)
                       Dim sel = Grid(f, "flexSelect")
                       ' Two rows means the header plus only the scenario's cropping, which is
                       ' ticked in column 0.
                       Assert.Equal(2, sel.Rows.Count)
                       Assert.Equal(s.CroppingID, CInt(sel(1, "PMFieldCroppingID")))
                       Assert.True(CBool(sel(1, 0)))
                       Click(f, "btnTrace")

                       Assert.Equal("tpgApplications", Ctl(Of TabControl)(f, "tbcTrace").SelectedTab.Name)
                       AssertHas(Grid(f, "flexApplications"), s.Product)
                       ShowTab(f, "tbcTrace", "tpgAllocation")
                       AssertHas(Grid(f, "flexHarvestAllocation"), s.ConsignmentNo)
                       Assert.Contains("S1 (Crop " & s.Tag & ")", Ctl(Of TextBox)(f, "txtStockCodes").Text)
                   End Sub)
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub TracePackCode_ListsTheLinesOfTheCodesDayAndTracesThemToDispatchAndIntake()
            Dim s As New TraceScenario()
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       Dim f = Open("frmTracePackCode")
                       ' Pack-code mode is chosen before the code is typed and the data is
                       ' fetched.
                       Ctl(Of RadioButton)(f, "rdoPackCode").Checked = True
                       Ctl(Of TextBox)(f, "txtPackCode").Text = s.PackCode
                       Click(f, "btnGetData")
                       Dim sel = Grid(f, "flexSelect")
                       Assert.Equal(2, sel.Rows.Count)
                       Assert.Equal(s.LineID, CInt(sel(1, "ProductionLineID")))
                       Click(f, "btnSelectAll")
                       Click(f, "btnTrace")

                       Assert.Equal("tpgDispatch", Ctl(Of TabControl)(f, "tbcTrace").SelectedTab.Name)
                       AssertHas(Grid(f, "flexDispatch"), s.GDN)
                       ShowTab(f, "tbcTrace", "tpgIntake")
                       AssertHas(Grid(f, "flexIntake"), s.IntakeBarcode)
                   End Sub)
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub TraceSalesOrder_FollowsTheTickedItemBackToItsIntakeAndReportsIt()
            Dim s As New TraceScenario()
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       Dim f = Open("frmTraceSalesOrder")
                       SelectByID(Combo(f, "cboCustomer"), s.CustomerID)
                       SelectByID(Combo(f, "cboOrder"), s.SalesOrderID)
                       Ui.Pump()
                       Dim sel = Grid(f, "flexSelect")
                       Assert.Equal(s.SalesItemID, CInt(sel(1, 1)))
                       Click(f, "btnSelectAll")
                       Click(f, "btnTrace")

                       Assert.Equal("tpgDispatch", Ctl(Of TabControl)(f, "tbcTrace").SelectedTab.Name)
                       AssertHas(Grid(f, "flexDispatch"), s.GDN)
                       ShowTab(f, "tbcTrace", "tpgIntake")
                       AssertHas(Grid(f, "flexIntake"), s.IntakeBarcode)

                       Click(f, "btnReport")
                       Dim rows = ReportRows(ui, "rptTraceOrder", "RPT_Trace_Order", "@UserID", UserGlobals.gUserID)
                       Assert.Equal("Sales order " & s.OrderNo, CStr(rows.Rows(0)("TraceTitle")))
                       Assert.Equal(4, rows.Rows.Count)
                       ' The preview's page (laid out as the preview control does) holds the last column, Weight.
                       Dim frm = SystemGlobals.Forms.GetLoadedForm("frmReports")
                       ' Report is read by reflection because it may not be public.
                       Dim rpt = CType(frm.GetType().GetProperty("Report", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(frm), C1.C1Report.C1Report)
                       ' PreviewPrintController renders the pages in memory, so GetPreviewPageInfo
                       ' can give their sizes without a printer.
                       Dim preview As New Drawing.Printing.PreviewPrintController
                       Dim doc = Ctl(Of PrintPreviewControl)(frm, "PrintPreview").Document
                       doc.PrintController = preview
                       doc.Print()
                       Dim fld = rpt.Fields("fldNetWeight")
                       ' PhysicalSize is in hundredths of an inch, and multiplying by 14.4 turns
                       ' it into twips (1440 per inch), the unit the report's layout is compared
                       ' in. For example, a page 850 wide is 12240 twips, which must reach the
                       ' right edge of fldNetWeight.
                       Assert.True(preview.GetPreviewPageInfo()(0).PhysicalSize.Width * 14.4 >= rpt.Layout.MarginLeft + fld.Left + fld.Width)
                   End Sub)
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub ViewTraceCodes_ListsTheLiveCodes()
            Dim s As New TraceScenario()
            ' A code with RecordStatus 201 is inserted so the screen can be shown to leave it out.
            ProcurementFixture.Exec("INSERT INTO PM_TraceDateCodes (TraceCode, TraceDate, RecordStatus) VALUES (@p0, @p1, 201)", "X" & s.Tag, Date.Today)
            Ui.Run(Sub(ui)
                       Dim f = Open("frmViewTraceCodes")
                       Dim codes = Grid(f, "flexCodes")
                       Dim r = RowsWith(codes, s.PackCode).Single()
                       ' The listed date is the day the scenario's line finished.
                       Assert.Equal(s.LineFinished.Date, CDate(codes(r, "TraceDate")))
                       Assert.Empty(RowsWith(codes, "X" & s.Tag))
                   End Sub)
        End Sub
    End Class

End Namespace

Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports Xunit
Imports VbTests.Procurement
Imports VbTests.Procurement.ProcurementScreens
Imports VbTests.Trace.TraceScreens

Namespace Trace

    ''' <summary>
    ''' The rules the trace jobs rest on: a trace follows stock forward (into what was made from it) and back (to what it
    ''' was made from) but never sideways, the barcode screen's linked barcodes lead on, and the screens' answers when
    ''' there is nothing to trace.
    ''' </summary>
    Public Class TraceRuleTests
        ''' <summary>
        ''' xUnit builds a new instance for each test, so every test signs in again before it runs.
        ''' </summary>
        Public Sub New()
            ProcurementFixture.SignIn()
        End Sub

        ''' <summary>
        ''' Selects the supplier before the consignment, then pumps so the selection's effects
        ''' settle before the buttons are pressed. With tick False nothing is selected when Trace is
        ''' pressed, and the nothing-ticked test relies on that.
        ''' </summary>
        Private Shared Sub TraceConsignment(ByVal f As Form, ByVal s As TraceScenario, ByVal consignmentID As Integer, ByVal tick As Boolean)
            SelectByID(Combo(f, "cboSupplier"), s.SupplierID)
            SelectByID(Combo(f, "cboConsignment"), consignmentID)
            Ui.Pump()
            If tick Then Click(f, "btnSelectAll")
            Click(f, "btnTrace")
        End Sub

        ' ---------------------------------------------------------------- forward and back
        <Fact>
        Public Sub Forward_AConsignmentReachesWhatWasPackedFromItButNotTheOtherConsignmentPackedWithIt()
            Dim s As New TraceScenario()
            ' Adds a second consignment from the same supplier, taken in as INT{tag}B and also
            ' packed on job J{tag}. The job therefore links both intakes, which gives the trace a
            ' sideways path it must not take.
            s.AddOtherConsignmentIntoJob()
            Ui.Run(Sub(ui)
                       Dim f = Open("frmTraceConsignment")
                       TraceConsignment(f, s, s.ConsignmentID, True)
                       Dim intake = Grid(f, "flexIntake")
                       AssertHas(intake, s.IntakeBarcode)
                       ' The sibling intake shares only the job with this consignment, so finding
                       ' no row for it shows the trace did not step across the job.
                       Assert.Empty(RowsWith(intake, s.IntakeBarcode & "B"))
                       ' The output PRO{tag} is listed on the dispatch tab because it went out on
                       ' GDN G{tag}.
                       ShowTab(f, "tbcTrace", "tpgDispatch")
                       AssertHas(Grid(f, "flexDispatch"), s.OutputBarcode)
                   End Sub)
        End Sub

        <Fact>
        Public Sub Back_APackCodeReachesEveryIntakePackedOnItsJob()
            Dim s As New TraceScenario()
            ' Both intakes were booked into the job, 40 from the first and 20 from the second, so
            ' tracing back from the pack code must reach both.
            s.AddOtherConsignmentIntoJob()
            Ui.Run(Sub(ui)
                       Dim f = Open("frmTracePackCode")
                       Ctl(Of TextBox)(f, "txtPackCode").Text = s.PackCode
                       ' Get Data loads what the pack code matches, Select All ticks it, and only
                       ' then can Trace work on it.
                       Click(f, "btnGetData")
                       Click(f, "btnSelectAll")
                       Click(f, "btnTrace")
                       ShowTab(f, "tbcTrace", "tpgIntake")
                       Dim intake = Grid(f, "flexIntake")
                       AssertHas(intake, s.IntakeBarcode)
                       AssertHas(intake, s.IntakeBarcode & "B")
                   End Sub)
        End Sub

        <Fact>
        Public Sub Back_TheProductsSourceStockCodesAreItsIngredients_AndAnIntakeHasNoSuchPage()
            Dim s As New TraceScenario()
            Ui.Run(Sub(ui)
                       Dim f = Open("frmTraceBarcode")
                       Dim tbc = Ctl(Of TabControl)(f, "tbcLabel")
                       Ctl(Of TextBox)(f, "txtBarcode").Text = s.OutputBarcode
                       Click(f, "btnTrace")
                       Dim src = Grid(f, "flexSourceStockCodes")
                       AssertHas(src, s.IntakeBarcode)
                       ' The product's own barcode must not appear among its sources.
                       Assert.Empty(RowsWith(src, s.OutputBarcode))
                       ' A product barcode shows 5 tab pages. An intake barcode shows 4, because
                       ' the source stock codes page is removed.
                       Assert.Equal(5, tbc.TabPages.Count)

                       Ctl(Of TextBox)(f, "txtBarcode").Text = s.IntakeBarcode
                       Click(f, "btnTrace")
                       Assert.Equal(4, tbc.TabPages.Count)
                       Assert.DoesNotContain(tbc.TabPages.Cast(Of TabPage), Function(p) p.Name = "tbpSourceStockCodes")
                   End Sub)
        End Sub

        <Fact>
        Public Sub Linked_DoubleClickingALinkedBarcodeTracesIt_AndItLinksForwardAgain()
            Dim s As New TraceScenario()
            Ui.Run(Sub(ui)
                       Dim f = Open("frmTraceBarcode")
                       Ctl(Of TextBox)(f, "txtBarcode").Text = s.OutputBarcode
                       Click(f, "btnTrace")
                       Dim linked = Grid(f, "flexLinked")
                       ' Sets the current row first, so the double-click handler acts on the
                       ' intake's row.
                       linked.Row = RowsWith(linked, s.IntakeBarcode).Single()
                       ' OnDoubleClick is protected, so it is called through reflection to raise
                       ' DoubleClick the way a user's double-click would.
                       GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(linked, {EventArgs.Empty})
                       Ui.Pump()

                       Assert.Equal(s.IntakeBarcode, Ctl(Of TextBox)(f, "txtBarcode").Text)
                       Dim r = RowsWith(linked, s.OutputBarcode).Single()
                       ' Traced from the intake, the output's row in column 0 reads "Used in",
                       ' which is the link forward again.
                       Assert.Equal("Used in", CStr(linked(r, 0)))
                       ' The label grid now shows the intake's raw stock code R{tag}.
                       AssertHas(Grid(f, "flexLabel"), "R" & s.Tag)
                   End Sub)
        End Sub

        <Fact>
        Public Sub Crop_FromAJobCardListsOnlyTheCroppingsHarvestedForThatConsignment()
            Dim s As New TraceScenario()
            ' A second scenario whose cropping was harvested for its own consignment, not for s.
            Dim other As New TraceScenario()
            Ui.Run(Sub(ui)
                       ' Startup data is set before the screen opens, so the screen starts from
                       ' s's consignment.
                       SystemGlobals.gStartupData = "JOB;" & s.ConsignmentID
                       Dim f = Open("frmTraceCrop")
                       Dim sel = Grid(f, "flexSelect")
                       ' Two rows: the heading row and the single cropping of s.
                       Assert.Equal(2, sel.Rows.Count)
                       Assert.Equal(s.CroppingID, CInt(sel(1, "PMFieldCroppingID")))
                       Assert.Empty(RowsWith(sel, "Field " & other.Tag))
                   End Sub)
        End Sub

        ' ---------------------------------------------------------------- nothing to trace
        <Fact>
        Public Sub NothingTicked_SaysNothingWasFound_AndLeavesReportAndTabsEmpty()
            Dim s As New TraceScenario()
            Ui.Run(Sub(ui)
                       Dim f = Open("frmTraceConsignment")
                       TraceConsignment(f, s, s.ConsignmentID, False)
                       ' Ui collects the message box texts, and the caption MSG_0024 must be among
                       ' them.
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0024"), ui.Messages)
                       Assert.False(Ctl(Of Button)(f, "btnReport").Enabled)
                       Assert.False(Ctl(Of Button)(f, "btnExportTrace").Enabled)
                       ShowTab(f, "tbcTrace", "tpgIntake")
                       ' The intake grid is left with zero rows, not even a heading row.
                       Assert.Equal(0, Grid(f, "flexIntake").Rows.Count)
                   End Sub)
        End Sub

        <Fact>
        Public Sub Barcode_ADeletedBarcodeHasNoTraceData_AndAnUnknownOneIsNotFound()
            Dim s As New TraceScenario()
            ' Status 201 on the output's stock batch is what this test uses to make the barcode
            ' count as deleted.
            ProcurementFixture.Exec("UPDATE PM_StockBatch SET RecordStatus = 201 WHERE StockBatchID = @p0", s.OutputBatchID)
            Ui.Run(Sub(ui)
                       Dim f = Open("frmTraceBarcode")
                       Ctl(Of TextBox)(f, "txtBarcode").Text = s.OutputBarcode
                       Click(f, "btnTrace")
                       Ctl(Of TextBox)(f, "txtBarcode").Text = "NONE" & s.Tag
                       Click(f, "btnTrace")
                       ' Comparing the whole array checks order and count: caption 218 for the
                       ' deleted barcode, then 104 for the unknown one, and no other messages.
                       Assert.Equal({SystemGlobals.myCaptions.ReadCaption(218), SystemGlobals.myCaptions.ReadCaption(104)}, ui.Messages.ToArray())
                       ' Printing stays disabled because neither trace produced any data.
                       Assert.False(Ctl(Of Button)(f, "btnPrintTrace").Enabled)
                   End Sub)
        End Sub
    End Class

End Namespace

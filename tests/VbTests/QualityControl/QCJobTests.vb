Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports VbTests.Procurement
Imports Xunit

Namespace QualityControl

    ''' <summary>
    ''' One test per Quality Control job, each screen opened as T&amp;T Office's menu opens it (Forms.Show from
    ''' Lanvalor.TT.QualityControl.dll) and driven through its controls against the database.
    ''' </summary>
    Public Class QCJobTests

        <Fact>
        Public Sub RejectAdmin_AddsADefectInTheBlankRowAndDeleteMarksIt201()
            ' The defect's name starts with d.Tag so that the SELECT by DefectName below matches
            ' only the row this test typed.
            Dim d As New QCData()
            Ui.Run(Sub(ui)
                       ' Any message box the screen raises, such as one around the delete, is
                       ' answered Yes so the run does not stop on a modal window.
                       ui.MessageBoxResult = DialogResult.Yes
                       Dim f = QCData.Open("frmRejectAdmin")
                       Dim flex = QCData.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexRejects")
                       ' The last grid row is the blank row for a new defect. Typing a name and a
                       ' level into it must insert the record, because the SELECT that follows
                       ' expects the row to exist already.
                       Dim r = flex.Rows.Count - 1
                       GridInput.Type(flex, r, "DefectName", d.Tag & " mould")
                       ' The level is typed as the caption text read for "167", as a user would
                       ' pick it. The next assert expects that text to be stored as 3 in
                       ' DefectLevel.
                       GridInput.Type(flex, r, "DefectLevel", SystemGlobals.myCaptions.ReadCaption("167"))
                       Dim id = CInt(ProcurementFixture.Scalar("SELECT ArrivalQADefectID FROM PM_ArrivalQADefects WHERE DefectName = @p0", d.Tag & " mould"))
                       Assert.Equal(3, CInt(ProcurementFixture.Scalar("SELECT DefectLevel FROM PM_ArrivalQADefects WHERE ArrivalQADefectID = @p0", id)))
                       ' The new row is selected before Delete so the screen acts on it. FindRow
                       ' locates the row by its ArrivalQADefectID rather than by position.
                       flex.Select(GridInput.FindRow(flex, "ArrivalQADefectID", id), 1)
                       QCData.Click(f, "btnDelete")
                       ' Delete keeps the row in the table with RecordStatus 201. The grid is then
                       ' read again and must no longer list the defect, so FindRow gives -1.
                       Assert.Equal(201, CInt(ProcurementFixture.Scalar("SELECT RecordStatus FROM PM_ArrivalQADefects WHERE ArrivalQADefectID = @p0", id)))
                       Assert.Equal(-1, GridInput.FindRow(QCData.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexRejects"), "ArrivalQADefectID", id))
                   End Sub)
        End Sub

        <Fact>
        Public Sub RejectCheck_ScannedArrivalRejectIsSavedWithItsDefectsAndTakesItsShareOutOfTheBatch()
            Dim d As New QCData()
            ' A level-2 defect with this test's tag is added so the reject check can name it and
            ' the comment asserted later can be told apart.
            ProcurementFixture.Exec("INSERT INTO PM_ArrivalQADefects (DefectName, DefectLevel, ListIndex) VALUES (@p0, 2, 1)", d.Tag & " bruise")
            ' The reject is 10 crates at 55 kg gross, naming the bruise defect.
            Ui.Run(Sub(ui) d.RejectCheck(10, 55, d.Tag & " bruise"))
            ' 55 kg gross less 10 crates of 2.5 kg leaves 30 kg rejected: a quarter of the batch's 120 kg.
            Dim row = ProcurementFixture.Table("SELECT c.SampleCount, c.UsableSize, c.SampleSize, c.RejectType, c.QAFlag, s.Barcode, s.PalletNo, v.DefectCount " &
                                               "FROM PM_ArrivalQACheck c JOIN PM_ArrivalQACheckStock s ON s.ArrivalQAID = c.ArrivalQAID " &
                                               "JOIN PM_ArrivalQACheckVariable v ON v.ArrivalQAID = c.ArrivalQAID WHERE s.GRN = @p0", d.GRN).Rows
            ' Exactly one row from the three-way join means the check, its stock line and its
            ' variable row were each written once for this GRN.
            Assert.Equal(1, row.Count)
            ' The three columns hold the crates (10), the gross weight (55) and the net reject,
            ' worked as 55 - 10 × 2.5 = 30.
            Assert.Equal({10D, 55D, 30D}, {CDec(row(0)("SampleCount")), CDec(row(0)("UsableSize")), CDec(row(0)("SampleSize"))})
            ' The check is stored with RejectType 1 and QAFlag 1, the field cropping ID as
            ' PalletNo, and a DefectCount of 5.
            Assert.Equal({1, 1, d.FieldCroppingID, 5}, {CInt(row(0)("RejectType")), CInt(row(0)("QAFlag")), CInt(row(0)("PalletNo")), CInt(row(0)("DefectCount"))})
            Assert.Equal(d.Barcode, CStr(row(0)("Barcode")))
            ' The action is 7, with 30 kg and 25: the 30 kg reject is a quarter of the 120 kg
            ' batch.
            Assert.Equal("7:30:25", d.Actions(d.Barcode))
            ' The QA action's comment is the defect name followed by 5% in brackets.
            Assert.Equal(d.Tag & " bruise (5%)", CStr(ProcurementFixture.Scalar("SELECT q.Comments FROM PM_StockBatchQAAction q JOIN PM_StockBatch b ON b.StockBatchID = q.StockBatchID WHERE b.Barcode = @p0", d.Barcode)))
            ' The produce item keeps three quarters of its quantity: 100 falls to 75 here, and its
            ' TotalWeight falls from 120 to 90 on the next line.
            Assert.Equal(75D, d.Total(d.Barcode, d.Produce))
            Assert.Equal(90D, d.Total(d.Barcode, d.Produce, "TotalWeight"))
            Assert.Equal(30D, d.Total(d.Barcode, d.Crate))
            ' A partial reject leaves the batch open.
            Assert.Equal(False, CBool(d.BatchField(d.Barcode, "Closed")))
        End Sub

        <Fact>
        Public Sub RejectWeights_ChangedRejectWeightIsStoredAndTheDifferenceActedOnTheBatch()
            Dim d As New QCData()
            ' The returned id is the ArrivalQAID of a check with a 20 kg reject, 4 crates and 30
            ' kg gross (30 - 4 × 2.5 = 20). Its grid row is looked up by this id.
            Dim id = d.Check(20, 4, 30)
            Ui.Run(Sub(ui)
                       Dim f = QCData.Open("frmRejectWeights")
                       ' The location is chosen before Fill so the grid is loaded for the test's
                       ' location, where the check's row is then found.
                       QCData.SelectID(QCData.Ctl(Of ComboBox)(f, "cboLocation"), d.LocationID)
                       QCData.Click(f, "btnFill")
                       Dim flex = QCData.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexItems")
                       Dim r = GridInput.FindRow(flex, "ArrivalQAID", id)
                       ' Typing a 12 kg reject makes the grid work gross out again from the 4
                       ' crates: 12 + 4 × 2.5 = 22. This is checked on screen before anything is
                       ' saved.
                       GridInput.Type(flex, r, "Reject Weight", "12")
                       Assert.Equal(22D, CDec(flex(r, "Gross Weight")))
                       QCData.Click(f, "btnUpdate")
                       Assert.Contains("Updated successfully", ui.Messages)
                   End Sub)
            Dim row = ProcurementFixture.Table("SELECT SampleCount, UsableSize, SampleSize FROM PM_ArrivalQACheck WHERE ArrivalQAID = @p0", id).Rows(0)
            ' After Update the crates stay at 4, gross is stored as 22 and the reject as 12.
            Assert.Equal({4D, 22D, 12D}, {CDec(row("SampleCount")), CDec(row("UsableSize")), CDec(row("SampleSize"))})
            ' 8 kg less rejected: action 5 with (20 - 12) / 20, applied as a percentage of the produce item.
            Assert.Equal("5:8:0.4", d.Actions(d.Barcode))
            ' The batch still has two stock items, so the adjustment changes an existing item
            ' rather than adding one.
            Assert.Equal(2, CInt(ProcurementFixture.Scalar("SELECT COUNT(*) FROM PM_StockBatchItems i JOIN PM_StockBatch b ON b.StockBatchID = i.StockBatchID WHERE b.Barcode = @p0", d.Barcode)))
            ' 0.4 percent of the produce item's 100 is 0.4, which leaves 99.6.
            Assert.Equal(99.6D, d.Total(d.Barcode, d.Produce))
        End Sub

        <Fact>
        Public Sub StockQAStatus_BinningATickedBatchRejectsItAllAndClosesIt()
            Dim d As New QCData()
            Ui.Run(Sub(ui)
                       Dim f = QCData.Open("frmStockQAStatus")
                       ' The QA status filter is set to 0 and the location to the test's own,
                       ' which together list the test's batch in flexStock so it can be ticked.
                       QCData.SelectID(QCData.Ctl(Of ComboBox)(f, "cboQAStatus"), 0)
                       QCData.SelectID(QCData.Ctl(Of ComboBox)(f, "cboLocation"), d.LocationID)
                       QCData.Tick(QCData.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexStock"), d.Barcode)
                       ' Picking action 3 with a single batch ticked fills txtQuantity with the
                       ' 100 the batch holds. The test leaves that value as it is.
                       QCData.SelectID(QCData.Ctl(Of ComboBox)(f, "cboAction"), 3)
                       Assert.Equal("100", QCData.Ctl(Of TextBox)(f, "txtQuantity").Text)
                       QCData.Ctl(Of TextBox)(f, "txtComments").Text = "rotten " & d.Tag
                       QCData.Click(f, "btnUpdateStock")
                       ' MSG_0019 appearing among the collected messages confirms the update ran.
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0019"), ui.Messages)
                   End Sub)
            ' Action 3 records 100 of 100, the whole batch.
            Assert.Equal("3:100:100", d.Actions(d.Barcode))
            Assert.Equal(0D, d.Total(d.Barcode, d.Produce))
            Assert.Equal(0D, d.Total(d.Barcode, d.Crate))
            ' After a full reject both items are empty, QAStatus is 3 and the batch is closed.
            Assert.Equal(3, CInt(d.BatchField(d.Barcode, "QAStatus")))
            Assert.Equal(True, CBool(d.BatchField(d.Barcode, "Closed")))
        End Sub

        <Fact>
        Public Sub StockQAStatus_OpenedByActionBeforeTheMainWindowIsMaximisedShowsItsUpdatePanelInReach()
            Dim d As New QCData()
            Ui.Run(Sub(ui)
                       ui.MessageBoxResult = DialogResult.Yes
                       ' T&T Office started with /ACTION=<the menu row's MenuAction>; the window manager maximises it after.
                       Ui.InOffice(QCData.Asm & ";frmStockQAStatus;True",
                                   Sub(main)
                                       ' The main window is given the full working area only after
                                       ' the screen has opened, and the message loop is pumped so
                                       ' the child form lays itself out again.
                                       main.Bounds = Screen.PrimaryScreen.WorkingArea
                                       Ui.Pump()
                                       ' The screen was opened by the startup action rather than
                                       ' by QCData.Open, so it is fetched from the loaded forms by
                                       ' name.
                                       Dim f = SystemGlobals.Forms.GetLoadedForm("frmStockQAStatus")
                                       QCData.SelectID(QCData.Ctl(Of ComboBox)(f, "cboQAStatus"), 0)
                                       QCData.SelectID(QCData.Ctl(Of ComboBox)(f, "cboLocation"), d.LocationID)
                                       QCData.Tick(QCData.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexStock"), d.Barcode)
                                       Dim grp = QCData.Ctl(Of GroupBox)(f, "grpAction")
                                       ' The action group must be visible and lie wholly inside
                                       ' the form's client area. The failure text prints both
                                       ' rectangles so a bad layout can be read straight from the
                                       ' message.
                                       Assert.True(grp.Visible AndAlso f.ClientRectangle.Contains(grp.Bounds), grp.Bounds.ToString() & " in " & f.ClientRectangle.ToString())
                                       ' Action 1 is then run on the ticked batch to show the
                                       ' panel works as well as shows.
                                       QCData.SelectID(QCData.Ctl(Of ComboBox)(f, "cboAction"), 1)
                                       QCData.Ctl(Of TextBox)(f, "txtComments").Text = "released " & d.Tag
                                       QCData.Click(f, "btnUpdateStock")
                                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0019"), ui.Messages)
                                   End Sub)
                   End Sub)
            ' Action 1 leaves QAStatus 4, and the typed comment is kept on the QA action row whose
            ' QAActionID is 1.
            Assert.Equal(4, CInt(d.BatchField(d.Barcode, "QAStatus")))
            Assert.Equal("released " & d.Tag, CStr(ProcurementFixture.Scalar("SELECT q.Comments FROM PM_StockBatchQAAction q JOIN PM_StockBatch b ON b.StockBatchID = q.StockBatchID WHERE b.Barcode = @p0 AND q.QAActionID = 1", d.Barcode)))
        End Sub

        <Fact>
        Public Sub WeightPerformanceReport_BySupplierPreviewsTheSuppliersIntakeAgainstItsRejects()
            Dim d As New QCData()
            ' A 30 kg reject against the batch's 120 kg intake.
            d.Check(30)
            Ui.Run(Sub(ui)
                       Dim f = QCData.Open("frmWeightPerformanceReport")
                       QCData.Ctl(Of RadioButton)(f, "radSupplier").Checked = True
                       QCData.SelectID(QCData.Ctl(Of ComboBox)(f, "cboSelect"), d.SupplierID)
                       QCData.Click(f, "btnPreview")
                       ' The command carries this supplier, a range from seven days ago to the end
                       ' of today, @OnlyShowExported False and @Type 1. AssertReport runs it
                       ' against the layout and expects one record.
                       Dim cmd As New SqlClient.SqlCommand("RPT_WeightPerformance") With {.CommandType = CommandType.StoredProcedure}
                       cmd.Parameters.AddWithValue("@SupplierID", d.SupplierID)
                       cmd.Parameters.AddWithValue("@DateFrom", Date.Today.AddDays(-7))
                       cmd.Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(Date.Today))
                       cmd.Parameters.AddWithValue("@OnlyShowExported", False)
                       cmd.Parameters.AddWithValue("@Type", 1)
                       QCData.AssertReport(ui, "rptWeightPerformance.xml", "rptWeightPerformance", cmd, 1)
                       ' The single row is grouped under the supplier's name and gives 30 / 120 =
                       ' 25 percent.
                       Dim row = SystemFunctions.OpenDataTable(cmd).Rows(0)
                       Assert.Equal(d.Tag & " farm", CStr(row("GroupName")))
                       Assert.Equal({120D, 30D, 25D}, {CDec(row("IntakeWeight")), CDec(row("RejectWeight")), CDec(row("RejectPercent"))})
                   End Sub)
        End Sub

        <Fact>
        Public Sub PrintSupplierRejection_PreviewsTheTickedActionsOnTheSuppliersBatches()
            Dim d As New QCData()
            ' The reject check runs in its own Ui.Run first, so the supplier's batch already has
            ' an action before the print screen opens.
            Ui.Run(Sub(ui) d.RejectCheck(10, 55, d.Tag & " bruise"))
            Ui.Run(Sub(ui)
                       Dim f = QCData.Open("frmPrintSupplierRejection")
                       QCData.SelectID(QCData.Ctl(Of ComboBox)(f, "cboSupplier"), d.SupplierID)
                       QCData.Click(f, "btnPreview")
                       ' @UserID is the signed-in user and the range starts two days back. The one
                       ' row expected is the batch rejected above.
                       Dim cmd As New SqlClient.SqlCommand("RPT_SupplierRejection") With {.CommandType = CommandType.StoredProcedure}
                       cmd.Parameters.AddWithValue("@UserID", UserGlobals.gUserID)
                       cmd.Parameters.AddWithValue("@DateFrom", Date.Today.AddDays(-2))
                       cmd.Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(Date.Today))
                       QCData.AssertReport(ui, "QualityControlReports.xml", "rptSupplierRejection", cmd, 1)
                       Assert.Equal(d.Barcode, CStr(SystemFunctions.OpenDataTable(cmd).Rows(0)("Barcode")))
                   End Sub)
        End Sub

    End Class

End Namespace

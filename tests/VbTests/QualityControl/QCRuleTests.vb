Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports VbTests.Procurement
Imports Xunit

Namespace QualityControl

    ''' <summary>
    ''' The rules the Quality Control jobs rest on: how much of a batch a reject takes, how QA actions change a
    ''' batch's status and stock, how reject weights are kept consistent, and how weight performance is summed.
    ''' </summary>
    Public Class QCRuleTests

        ' ---------------------------------------------------------------- reject percentages (frmRejectCheck)
        <Fact>
        Public Sub RejectCheck_RejectingTheWholeBatchQuarantinesAndClosesIt()
            Dim d As New QCData()
            ' 145 kg gross less 10 crates × 2.5 kg leaves 120 kg, the whole intake.
            Ui.Run(Sub(ui) d.RejectCheck(10, 145))
            ' Action 7 records all 120 kg as 100 percent.
            Assert.Equal("7:120:100", d.Actions(d.Barcode))
            Assert.Equal(0D, d.Total(d.Barcode, d.Produce, "TotalWeight"))
            ' Nothing is left in the batch, QAStatus is 1 and the batch is closed.
            Assert.Equal(1, CInt(d.BatchField(d.Barcode, "QAStatus")))
            Assert.Equal(True, CBool(d.BatchField(d.Barcode, "Closed")))
        End Sub

        <Fact>
        Public Sub RejectCheck_MoreThanTheIntakeLeftUnrejectedIsRefused()
            Dim d As New QCData()
            ' An earlier 100 kg check leaves 20 kg of the 120 kg intake unrejected. The 30 kg
            ' reject below (55 - 10 × 2.5) is more than that.
            d.Check(100)
            ' The messages are copied out of the Ui.Run callback so they can be asserted after the
            ' run ends.
            Dim msgs As List(Of String) = Nothing
            Ui.Run(Sub(ui)
                       d.RejectCheck(10, 55)
                       msgs = ui.Messages
                   End Sub)
            Assert.Contains(msgs, Function(m) m.StartsWith("Reject weight cannot be larger than Intake weight (120 Kgs)"))
            ' Only the earlier check's stock row exists for the GRN, so the refused reject wrote
            ' none.
            Assert.Equal(1, CInt(ProcurementFixture.Scalar("SELECT COUNT(*) FROM PM_ArrivalQACheckStock WHERE GRN = @p0", d.GRN)))
            ' No QA action is on the batch, since the earlier check recorded none and the refused
            ' one added none.
            Assert.Equal("", d.Actions(d.Barcode))
        End Sub

        <Fact>
        Public Sub RejectCheck_ProductionRejectIsBoundByWhatWentInAndMovesNoStock()
            Dim d As New QCData()
            Dim item = CInt(ProcurementFixture.Scalar("SELECT StockItemID FROM VW_StockItems WHERE Barcode = @p0 AND StockCodeID = @p1", d.Barcode, d.Produce))
            ' A movement of source 4 takes 50 units and 60 kg out of the produce item. Those 60 kg
            ' are the bound the production reject is checked against.
            ProcurementFixture.Exec("INSERT INTO PM_StockBatchMovements (StockItemID, MovementSource, Quantity, NetWeight) VALUES (@p0, 4, -50, -60)", item)
            ' The trailing True requests a production reject, which is stored below with
            ' RejectType 2.
            Ui.Run(Sub(ui) d.RejectCheck(10, 55, "", True))
            ' 30 kg of the 60 kg left in the batch; the production reject only records the action.
            Assert.Equal("7:30:50", d.Actions(d.Barcode))
            Assert.Equal(2, CInt(ProcurementFixture.Scalar("SELECT c.RejectType FROM PM_ArrivalQACheck c JOIN PM_ArrivalQACheckStock s ON s.ArrivalQAID = c.ArrivalQAID WHERE s.GRN = @p0", d.GRN)))
            ' The produce quantity stays at the 50 left after the movement, so the reject moved no
            ' stock.
            Assert.Equal(50D, d.Total(d.Barcode, d.Produce))
            Assert.Equal(False, CBool(d.BatchField(d.Barcode, "Closed")))
            Dim msgs As List(Of String) = Nothing
            Ui.Run(Sub(ui)
                       ' The second reject is 60 - 10 × 2.5 = 35 kg, which is more than the 60 -
                       ' 30 = 30 kg still unrejected, so it must be refused.
                       d.RejectCheck(10, 60, "", True)
                       msgs = ui.Messages
                   End Sub)
            Assert.Contains(msgs, Function(m) m.StartsWith("Reject weight cannot be larger than Production in weight (60 Kgs) - Already rejected (30 Kgs)"))
        End Sub

        ' ---------------------------------------------------------------- QA status changes (frmStockQAStatus)
        Private Shared Function UpdateStock(ByVal d As QCData, ByVal pAction As Integer, ByVal pQuantity As String, ParamArray pBarcodes() As String) As List(Of String)
            Dim msgs As List(Of String) = Nothing
            Ui.Run(Sub(ui)
                       Dim f = QCData.Open("frmStockQAStatus")
                       QCData.SelectID(QCData.Ctl(Of ComboBox)(f, "cboQAStatus"), 0)
                       QCData.SelectID(QCData.Ctl(Of ComboBox)(f, "cboLocation"), d.LocationID)
                       QCData.Tick(QCData.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexStock"), pBarcodes)
                       QCData.SelectID(QCData.Ctl(Of ComboBox)(f, "cboAction"), pAction)
                       If pQuantity IsNot Nothing Then QCData.Ctl(Of TextBox)(f, "txtQuantity").Text = pQuantity
                       QCData.Ctl(Of TextBox)(f, "txtComments").Text = "QA " & d.Tag
                       QCData.Click(f, "btnUpdateStock")
                       msgs = ui.Messages
                   End Sub)
            Return msgs
        End Function

        <Fact>
        Public Sub StockQAStatus_FailingPartOfOneBatchMovesThatShareAndKeepsItsStatus()
            Dim d As New QCData()
            ' Failing 25 of the batch's 100 leaves 75 units and 120 × 0.75 = 90 kg. QAStatus stays
            ' at 1 and the batch stays open.
            UpdateStock(d, 3, "25", d.Barcode)
            Assert.Equal("3:25:25", d.Actions(d.Barcode))
            Assert.Equal(75D, d.Total(d.Barcode, d.Produce))
            Assert.Equal(90D, d.Total(d.Barcode, d.Produce, "TotalWeight"))
            Assert.Equal(1, CInt(d.BatchField(d.Barcode, "QAStatus")))
            Assert.Equal(False, CBool(d.BatchField(d.Barcode, "Closed")))
        End Sub

        <Fact>
        Public Sub StockQAStatus_FailingMoreThanTheBatchHoldsIsRefused()
            Dim d As New QCData()
            ' 101 is more than the 100 the batch holds, so MSG_0039 is shown and no action is
            ' recorded.
            Dim msgs = UpdateStock(d, 3, "101", d.Barcode)
            Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0039"), msgs)
            Assert.Equal("", d.Actions(d.Barcode))
        End Sub

        <Fact>
        Public Sub StockQAStatus_FailingIsCheckedAgainstTheTickedBatchNotTheClickedRow()
            Dim d As New QCData()
            ' A second batch holding 300 units, large enough to take the 250 typed below.
            Dim bc2 = d.Batch("B", 300, 360)
            Dim msgs As List(Of String) = Nothing
            Ui.Run(Sub(ui)
                       Dim f = QCData.Open("frmStockQAStatus")
                       QCData.SelectID(QCData.Ctl(Of ComboBox)(f, "cboQAStatus"), 0)
                       QCData.SelectID(QCData.Ctl(Of ComboBox)(f, "cboLocation"), d.LocationID)
                       Dim flex = QCData.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexStock")
                       QCData.Tick(flex, d.Barcode)
                       ' Then the larger batch's row is clicked, not ticked.
                       flex.Select(GridInput.FindRow(flex, "Barcode", bc2), 1)
                       ' OnClick is protected, so it is reached by reflection to raise the grid's
                       ' click handling on the larger batch's row, as a mouse click would.
                       GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(flex, New Object() {EventArgs.Empty})
                       QCData.SelectID(QCData.Ctl(Of ComboBox)(f, "cboAction"), 3)
                       ' 250 would fit the clicked 300-unit batch but not the ticked 100-unit one,
                       ' so a refusal shows the limit comes from the ticked batch.
                       QCData.Ctl(Of TextBox)(f, "txtQuantity").Text = "250"
                       QCData.Ctl(Of TextBox)(f, "txtComments").Text = "QA " & d.Tag
                       QCData.Click(f, "btnUpdateStock")
                       msgs = ui.Messages
                   End Sub)
            Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0039"), msgs)
            Assert.Equal("", d.Actions(d.Barcode))
        End Sub

        <Fact>
        Public Sub StockQAStatus_FailingSeveralBatchesRejectsEachInFullAndClosesThem()
            Dim d As New QCData()
            Dim bc2 = d.Batch("B", 50, 60)
            ' Action 6 with no quantity typed is applied to both ticked batches at once.
            UpdateStock(d, 6, Nothing, d.Barcode, bc2)
            ' Each batch records its own full quantity, 100 and 50, as 100 percent.
            Assert.Equal("6:100:100", d.Actions(d.Barcode))
            Assert.Equal("6:50:100", d.Actions(bc2))
            For Each bc In {d.Barcode, bc2}
                Assert.Equal(0D, d.Total(bc, d.Produce))
                Assert.Equal(3, CInt(d.BatchField(bc, "QAStatus")))
                Assert.Equal(True, CBool(d.BatchField(bc, "Closed")))
            Next
        End Sub

        <Fact>
        Public Sub StockQAStatus_OtherActionsSetTheirStatusAndBringAnUpdatedBatchBackTo20()
            Dim d As New QCData()
            ' RecordStatus is set to 50 beforehand so the change back to 20 can be seen.
            ProcurementFixture.Exec("UPDATE PM_StockBatch SET RecordStatus = 50 WHERE Barcode = @p0", d.Barcode)
            UpdateStock(d, 8, Nothing, d.Barcode)
            Assert.Equal({2, 20}, {CInt(d.BatchField(d.Barcode, "QAStatus")), CInt(d.BatchField(d.Barcode, "RecordStatus"))})
            Assert.Equal("QA " & d.Tag, CStr(ProcurementFixture.Scalar("SELECT q.Comments FROM PM_StockBatchQAAction q JOIN PM_StockBatch b ON b.StockBatchID = q.StockBatchID WHERE b.Barcode = @p0 AND q.QAActionID = 8", d.Barcode)))
            ' Action 8 changes only the status and leaves the produce stock at 100.
            Assert.Equal(100D, d.Total(d.Barcode, d.Produce))
        End Sub

        ' ---------------------------------------------------------------- reject weights (frmRejectWeights)
        Private Shared Sub EditWeights(ByVal pCheckID As Integer, ByVal pColumn As String, ByVal pValue As String, ByVal pCheck As Action(Of C1.Win.C1FlexGrid.C1FlexGrid, Integer))
            ' Opens frmRejectWeights, fills it and types one cell in the check's row. It runs
            ' pCheck on the grid before clicking Update, so a test can assert on-screen values
            ' that have not been saved.
            Ui.Run(Sub(ui)
                       Dim f = QCData.Open("frmRejectWeights")
                       QCData.Click(f, "btnFill")
                       Dim flex = QCData.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexItems")
                       Dim r = GridInput.FindRow(flex, "ArrivalQAID", pCheckID)
                       GridInput.Type(flex, r, pColumn, pValue)
                       pCheck(flex, r)
                       QCData.Click(f, "btnUpdate")
                   End Sub)
        End Sub

        <Fact>
        Public Sub RejectWeights_ChangingOnlyCratesKeepsGrossInStepAndAdjustsTheBatchByTheDifference()
            Dim d As New QCData()
            Dim id = d.Check(20, 4, 30)
            ' Changing the crates from 4 to 2 keeps the 20 kg reject, so gross becomes 20 + 2 ×
            ' 2.5 = 25.
            EditWeights(id, "Reject Crates", "2", Sub(flex, r) Assert.Equal(25D, CDec(flex(r, "Gross Weight"))))
            Assert.Equal(25D, CDec(ProcurementFixture.Scalar("SELECT UsableSize FROM PM_ArrivalQACheck WHERE ArrivalQAID = @p0", id)))
            ' The produce item rises from 100 to 102, and no action is recorded for this change.
            Assert.Equal(102D, d.Total(d.Barcode, d.Produce))
            Assert.Equal("", d.Actions(d.Barcode))
            ' A gross weight typed in gives the crates back from it: (30 - 20) / 2.5.
            EditWeights(id, "Gross Weight", "30", Sub(flex, r) Assert.Equal(4, CInt(flex(r, "Reject Crates"))))
        End Sub

        <Fact>
        Public Sub RejectWeights_UpdatingTwiceActsOnTheBatchOnce()
            Dim d As New QCData()
            Dim id = d.Check(20, 4, 30)
            ' pCheck clicks Update itself, so Update runs twice. The action and the 99.6 still
            ' match what a single update gives.
            EditWeights(id, "Reject Weight", "12", Sub(flex, r) QCData.Click(flex.FindForm(), "btnUpdate"))
            Assert.Equal("5:8:0.4", d.Actions(d.Barcode))
            Assert.Equal(99.6D, d.Total(d.Barcode, d.Produce))
        End Sub

        <Fact>
        Public Sub RejectWeights_AnExportedCheckCannotBeEdited()
            Dim d As New QCData()
            ' The trailing True gives an exported check, and trying to edit it throws.
            Dim id = d.Check(20, 4, 30, 1, True)
            Assert.Throws(Of InvalidOperationException)(Sub() EditWeights(id, "Reject Weight", "10", Sub(flex, r) Return))
            ' The throw leaves the stored 20 kg reject unchanged.
            Assert.Equal(20D, CDec(ProcurementFixture.Scalar("SELECT SampleSize FROM PM_ArrivalQACheck WHERE ArrivalQAID = @p0", id)))
        End Sub

        ' ---------------------------------------------------------------- weight performance (RPT_WeightPerformance)
        Private Shared Function Performance(ByVal pType As Integer, ByVal pExported As Boolean, ByVal pFilter As String, ByVal pValue As Object) As DataTable
            ' Signing in comes first, because the command uses PMdb's connection. The report is
            ' then run over one filter parameter, from yesterday to the end of today.
            ProcurementFixture.SignIn()
            Dim cmd As New SqlClient.SqlCommand("RPT_WeightPerformance", SystemGlobals.PMdb.cnn) With {.CommandType = CommandType.StoredProcedure}
            cmd.Parameters.AddWithValue(pFilter, pValue)
            cmd.Parameters.AddWithValue("@DateFrom", Date.Today.AddDays(-1))
            cmd.Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(Date.Today))
            cmd.Parameters.AddWithValue("@OnlyShowExported", pExported)
            cmd.Parameters.AddWithValue("@Type", pType)
            Return SystemFunctions.OpenDataTable(cmd)
        End Function

        <Fact>
        Public Sub WeightPerformance_SumsArrivalAndProductionRejectsAgainstIntakeAndCanCountExportedChecksOnly()
            Dim d As New QCData()
            d.Check(30)
            ' The 6 kg check has no crates or gross, type 2 and is marked exported. It is counted
            ' as ProductionRejectWeight.
            d.Check(6, 0, 0, 2, True)
            Dim t = Performance(2, False, "@RegionID", d.RegionID)
            Assert.Equal(1, t.Rows.Count)
            Assert.Equal(d.Tag & " region", CStr(t.Rows(0)("GroupName")))
            ' Accepted is 120 - 30 - 6 = 84, and RejectPercent is (30 + 6) / 120 = 30.
            Assert.Equal({120D, 30D, 6D, 84D, 30D}, {CDec(t.Rows(0)("IntakeWeight")), CDec(t.Rows(0)("ArrivalRejectWeight")), CDec(t.Rows(0)("ProductionRejectWeight")),
                                                     CDec(t.Rows(0)("AcceptedWeight")), CDec(t.Rows(0)("RejectPercent"))})
            t = Performance(4, True, "@GRN", d.GRN)
            ' With only exported checks counted, the arrival reject drops out, leaving 6 / 120 = 5
            ' percent.
            Assert.Equal({0D, 6D, 5D}, {CDec(t.Rows(0)("ArrivalRejectWeight")), CDec(t.Rows(0)("ProductionRejectWeight")), CDec(t.Rows(0)("RejectPercent"))})
            Dim d2 As New QCData(200)
            d2.Check(20)
            ' d2's 20 kg check is not exported, so filtering on exported checks for its GRN
            ' returns no rows.
            Assert.Equal(0, Performance(4, True, "@GRN", d2.GRN).Rows.Count)
            ' By stock code and counting every check, the reject is 20 / 200 = 10 percent.
            Assert.Equal(10D, CDec(Performance(3, False, "@StockCodeID", d2.Produce).Rows(0)("RejectPercent")))
        End Sub

    End Class

End Namespace

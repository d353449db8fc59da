Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Procurement
Imports Xunit
Imports VbTests.Procurement.ProcurementScreens

Namespace Procurement

    ''' <summary>
    ''' One test per Procurement job, each opened as T&amp;T Office opens it (Forms.Show of the form in
    ''' Lanvalor.TT.Procurement.dll) and driven through its controls against the database.
    ''' </summary>
    Public Class ProcurementJobTests
        ''' <summary>
        ''' xUnit builds a new instance of the class for each test, so this sign-in runs before
        ''' every test and each one starts signed in.
        ''' </summary>
        Public Sub New()
            ProcurementFixture.SignIn()
        End Sub

        <Fact>
        Public Sub HarvestAllocation_CrewGetsTheDrillingWithUnitsAndPalletsFromTheQuantity()
            Dim s As New ProcurementScenario()
            ' The error log's current length is taken before the screen opens, so ErrorsSince at
            ' the end returns only what this test logged; every test requires that to be empty.
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       ' The form reads the global consignment when it opens, so it must be set
                       ' before Open; the next test leaves it unset to check the form's own
                       ' choice.
                       SystemGlobals.gConsignmentID = s.ConsignmentID
                       Dim f = Open(Of Form)("frmHarvestAllocation")
                       ' The stock code label must begin with the scenario's stock code and a
                       ' colon, which shows the form picked up the consignment's line.
                       Assert.StartsWith(s.StockCode & ":", f.Controls.Find("lblStockCode", True)(0).Text)

                       ' Choosing the crew saves the new allocation; Save lists it and shows its crops.
                       SelectByID(Combo(f, "cboHarvestCrew"), s.CrewA)
                       ' The crew is chosen before Save because Save is what lists the allocation
                       ' and fills the drilling grid searched next.
                       Click(f, "tbtnSave")
                       Dim flex = Grid(f, "flexHarvestAllocation")
                       Dim r = FindRow(flex, "PMFieldCroppingGUID", s.CroppingGuid)
                       Assert.True(r > 0, "the farm's drilling is offered")
                       ClickCheck(flex, r, "Allocated")
                       ' Typing the quantity is what fills the derived columns asserted below, so
                       ' the check must follow the tick.
                       Type(flex, r, "QuantityAllocated", "1000")

                       ' With 12 per unit and 240 per pallet, 1000 gives 1000 / 12 = 83.33 units
                       ' and 1000 / 240 = 4.17 pallets; both fractions are dropped.
                       Assert.Equal(83, CInt(flex(r, "TotalUnits")))
                       Assert.Equal(4, CInt(flex(r, "TotalPallets")))
                       Assert.Contains("1000", f.Controls.Find("lblQuantityAllocated", True)(0).Text)
                   End Sub)

            ' These checks run after Ui.Run has finished, against what the form saved rather than
            ' what it showed.
            Dim a = ProcurementFixture.Table("SELECT * FROM PM_HarvestAllocation WHERE ConsignmentItemID = @p0", s.ConsignmentItemID)
            Assert.Equal(1, a.Rows.Count)
            Assert.Equal(s.CrewA, CInt(a.Rows(0)("UserGroupID")))
            Assert.Equal(1, CInt(a.Rows(0)("Priority")))
            ' The harvest date saved is tomorrow, the line's DateRequired in the scenario.
            Assert.Equal(Date.Today.AddDays(1), CDate(a.Rows(0)("HarvestDate")).Date)
            Dim i = ProcurementFixture.Table("SELECT * FROM PM_HarvestAllocationItems WHERE HarvestAllocationID = @p0", a.Rows(0)("HarvestAllocationID"))
            Assert.Equal(1, i.Rows.Count)
            Assert.Equal(s.CroppingGuid, i.Rows(0)("PMFieldCroppingGUID").ToString())
            Assert.Equal(1000D, CDec(i.Rows(0)("Quantity")))
            Assert.Equal(83, CInt(i.Rows(0)("TotalUnits")))
            Assert.Equal(4, CInt(i.Rows(0)("TotalPallets")))
            Assert.Equal(1, CInt(i.Rows(0)("HarvestOrder")))
            Assert.Equal(1, CInt(i.Rows(0)("CutNumber")))
            ' The line's QuantityAccepted must match the 1000 typed into the grid.
            Assert.Equal(1000D, CDec(ProcurementFixture.Scalar("SELECT QuantityAccepted FROM PM_ConsignmentItems WHERE ConsignmentItemID = @p0", s.ConsignmentItemID)))
            ' Exactly one trace date code must exist for tomorrow's date, the harvest date.
            Assert.Equal(1L, CLng(ProcurementFixture.Scalar("SELECT COUNT(*) FROM PM_TraceDateCodes WHERE TraceDate = @p0", Date.Today.AddDays(1))))
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub HarvestAllocation_OpenedWithNoConsignmentShowsTheFirstListedLine()
            Dim s As New ProcurementScenario()
            Ui.Run(Sub(ui)
                       Dim f = Open(Of Form)("frmHarvestAllocation")
                       Dim previous = Grid(f, "flexPrevious")
                       ' The grid's current row must be a real row past the header, and its third
                       ' column (index 2) must hold a positive ID.
                       Assert.True(previous.Row > 0 AndAlso CInt(previous(previous.Row, 2)) > 0, "a line is selected")
                       Assert.NotEqual("", f.Controls.Find("lblStockCode", True)(0).Text)
                   End Sub)
        End Sub

        <Fact>
        Public Sub HarvestAllocation_CopyGivesTheTickedCrewTheAllocationAndItsCrops()
            Dim s As New ProcurementScenario()
            ' Crew A already holds an allocation of the line before the copy, so only crew B
            ' should be offered.
            s.AddAllocation()
            Dim listed As New List(Of Integer)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       ' Only the copy dialog is handled here; returning False for any other form
                       ' leaves it unanswered by this handler. Every crew offered is recorded,
                       ' crew B alone is ticked, and Copy is then pressed.
                       ui.Answer = Function(dlg)
                                       If dlg.Name <> "frmHarvestAllocationCopy" Then Return False
                                       Dim lst = CType(dlg.Controls.Find("lstHarvestCrews", True)(0), CheckedListBox)
                                       For i As Integer = 0 To lst.Items.Count - 1
                                           Dim crew = CType(lst.Items(i), SystemClasses.ListViewItemID)
                                           listed.Add(crew.ID)
                                           If crew.ID = s.CrewB Then lst.SetItemChecked(i, True)
                                       Next
                                       CType(dlg.Controls.Find("btnCopy", True)(0), Button).PerformClick()
                                       Return True
                                   End Function
                       SystemGlobals.gConsignmentID = s.ConsignmentID
                       Dim f = Open(Of Form)("frmHarvestAllocation")
                       Click(f, "tbtnCopy")
                       ' Single throws unless the consignment toolstrip holds exactly one combo
                       ' box, and that combo box must then list two entries.
                       Assert.Equal(2, CType(f.Controls.Find("toolStripConsignment", True)(0), ToolStrip).Items.OfType(Of ToolStripComboBox).Single().Items.Count)
                   End Sub)

            ' The recorded list must offer crew B and not crew A, which already had the
            ' allocation.
            Assert.Contains(s.CrewB, listed)
            Assert.DoesNotContain(s.CrewA, listed)
            ' The join yields one row per copied crop, so a single row means crew B got exactly
            ' the one drilling.
            Dim b = ProcurementFixture.Table("SELECT a.AllocationNo, a.HarvestDate, i.PMFieldCroppingGUID, i.Quantity, i.TotalPallets FROM PM_HarvestAllocation a " &
                                             "INNER JOIN PM_HarvestAllocationItems i ON i.HarvestAllocationID = a.HarvestAllocationID " &
                                             "WHERE a.ConsignmentItemID = @p0 AND a.UserGroupID = @p1", s.ConsignmentItemID, s.CrewB)
            Assert.Equal(1, b.Rows.Count)
            Assert.False(IsDBNull(b.Rows(0)("AllocationNo")))
            Assert.Equal(Date.Today.AddDays(1), CDate(b.Rows(0)("HarvestDate")).Date)
            Assert.Equal(s.CroppingGuid, b.Rows(0)("PMFieldCroppingGUID").ToString())
            ' The copy keeps AddAllocation's figures: quantity 480 and 2 pallets.
            Assert.Equal(480D, CDec(b.Rows(0)("Quantity")))
            Assert.Equal(2, CInt(b.Rows(0)("TotalPallets")))
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub PrintHarvestAllocation_BarcodeLabelsForTheCrewsCropsFromTheAllocationScreen()
            Dim s As New ProcurementScenario()
            Dim allocationID = s.AddAllocation()
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       SystemGlobals.gConsignmentID = s.ConsignmentID
                       Dim f = Open(Of Form)("frmHarvestAllocation")
                       Click(f, "tbtnPrint")
                       ' Print opens its screen as a separate loaded form, so it is looked up by
                       ' name rather than returned by Click.
                       Dim p = SystemGlobals.Forms.GetLoadedForm("frmPrintHarvestAllocation")
                       Assert.NotNull(p)
                       ' The crew of the allocation on screen is preselected.
                       Assert.Equal(s.CrewA, Combo(p, "cboHarvestCrew").ID)
                       ' Barcodes must be chosen before Preview, since Preview is what runs the
                       ' report.
                       CType(p.Controls.Find("radBarcodes", True)(0), RadioButton).Checked = True
                       SelectByID(Combo(p, "cboConsignment"), s.ConsignmentID)
                       Click(p, "btnPreview")
                       ' One label per pallet (2).
                       AssertReportShown(ui, "rptHarvestBarcode", 2, "RPT_HarvestBarcodes", "@UserID", UserGlobals.gUserID, "@DateFrom", Date.Today,
                                         "@DateTo", Date.Today.AddDays(3), "@ConsignmentID", s.ConsignmentID)
                   End Sub)

            ' After preview, the user's TEMP_Selected rows must hold only crew A's ID, because
            ' GROUP_CONCAT over all of them has to equal that one ID.
            Assert.Equal(CStr(s.CrewA), CStr(ProcurementFixture.Scalar("SELECT GROUP_CONCAT(SelectedID) FROM TEMP_Selected WHERE UserID = @p0", UserGlobals.gUserID)))
            Dim itemID = s.ItemID(allocationID)
            Dim labels = ProcurementFixture.Table("SELECT Barcode FROM PM_HarvestAllocationLabels WHERE HarvestAllocationItemID = @p0 ORDER BY LabelNo", itemID)
            ' Each label is "H", the item ID padded to seven digits, then a three-digit label
            ' number; an item ID of 42 gives "H0000042001" and "H0000042002", one for each of the
            ' 2 pallets.
            Assert.Equal({"H" & itemID.ToString("0000000") & "001", "H" & itemID.ToString("0000000") & "002"}, labels.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub FieldStockCodeAllocation_TickedDrillingTakesTheStockCode()
            ' With no harvest assessment, the drilling starts with no stock code, so the
            ' allocation below must give it one.
            Dim s As New ProcurementScenario(withAssessment:=False)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       Dim f = Open(Of Form)("frmFieldStockCodeAllocation")
                       SelectByID(Combo(f, "cboCrop"), s.CropCode)
                       ' The crop's only stock code is chosen for the user.
                       Assert.Equal(s.StockCodeID, Combo(f, "cboStockCode").ID)
                       Dim flex = Grid(f, "flexSelect")
                       Dim r = FindRow(flex, "PMFieldCroppingID", s.CroppingID)
                       Assert.True(r > 0, "the drilling is listed")
                       ' An empty stock code cell can read back as DBNull or as Nothing, so either
                       ' one is accepted.
                       Assert.True(IsDBNull(flex(r, "StockCode")) OrElse flex(r, "StockCode") Is Nothing)
                       ' Column 0 is the tick column; Select Unallocated must tick this drilling
                       ' because it has no stock code yet.
                       Click(f, "btnSelectUnallocated")
                       Assert.True(CBool(flex(r, 0)))
                       Click(f, "btnAllocate")
                       ' The row is looked up again after Allocate rather than reusing r, since
                       ' the grid's rows can change.
                       r = FindRow(flex, "PMFieldCroppingID", s.CroppingID)
                       Assert.StartsWith(s.StockCode, CStr(flex(r, "StockCode")))
                       Assert.False(CBool(flex(r, 0)))
                   End Sub)

            ' The stock code must land on a current, live assessment row found by the drilling's
            ' GUID.
            Assert.Equal(s.StockCodeID, CInt(ProcurementFixture.Scalar("SELECT StockCodeID FROM PM_FieldHarvestAssessment WHERE PMFieldCroppingGUID = @p0 AND IsCurrent = 1 AND RecordStatus < 201", s.CroppingGuid)))
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub ConsignmentvIntake_SummaryDetailAndExcelExport()
            Dim s As New ProcurementScenario()
            ' A goods intake of 600 against the line's 1000 ordered makes the expected variance
            ' 600 - 1000 = -400.
            ProcurementFixture.Exec("INSERT INTO PM_GoodsIntake (SupplierID, ConsignmentItemID, StockCodeID, ItemCount, DateArrived, RecordStatus) VALUES (@p0, @p1, @p2, 600, @p3, 0)",
                                    s.SupplierID, s.ConsignmentItemID, s.StockCodeID, Date.Now)
            ' The Tag in the name keeps this run's export file apart from others in the temp
            ' folder.
            Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "cvi" & s.Tag & ".xls")
            Dim dialogControls As String = ""
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       ' SaveAs fills dialogControls with a description of the dialog, which the
                       ' assertion message at the existence check shows if no file was written.
                       ui.Answer = Function(dlg) SaveAs(dlg, file, dialogControls)
                       Dim f = Open(Of Form)("frmConsignmentvIntake")
                       Click(f, "btnFill")
                       Dim sum = Grid(f, "flexSummary")
                       Dim r = FindRow(sum, "StockCodeID", s.StockCodeID)
                       Assert.True(r > 0, "the stock code is summarised")
                       Assert.Equal(1000D, CDec(sum(r, "Quantity")))
                       Assert.Equal(600D, CDec(sum(r, "IntakeQuantity")))
                       Assert.Equal(-400D, CDec(sum(r, "Variance")))
                       ' Selecting the summary row is what fills the detail grid searched next.
                       sum.Select(r, 1)
                       Dim det = Grid(f, "flexDetail")
                       Dim d = FindRow(det, "ConsignmentNo", s.ConsignmentNo)
                       Assert.True(d > 0, "the consignment line is in the detail")
                       ' Nothing allocated yet, part received.
                       Assert.Equal("Poor", CStr(det(d, "PickStatus")))
                       Assert.Equal("Good", CStr(det(d, "DispatchStatus")))
                       Click(f, "btnExport")
                   End Sub)

            Assert.True(IO.File.Exists(file), "export written (dialog: " & dialogControls & ")")
            ' The export is read as a zip of XML parts, so the header and stock code are found as
            ' plain text inside it.
            Dim sheetText = WorkbookText(file)
            Assert.Contains("StockCode", sheetText)
            Assert.Contains(s.StockCode, sheetText)
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        ''' <summary>Answers a save-file dialog with the given file name.</summary>
        Private Shared Function SaveAs(ByVal dlg As Form, ByVal file As String, ByRef seen As String) As Boolean
            ' The dialog's controls are flattened because the file name box and Save button may be
            ' nested inside panels.
            Dim all = AllControls(dlg)
            ' The description records type, name and text for every control, so a failed save
            ' shows what the dialog contained.
            seen = dlg.GetType().FullName & ": " & String.Join(", ", all.Select(Function(c) c.GetType().Name & "/" & c.Name & "/" & c.Text))
            ' Only a plain ComboBox with an editable DropDown style is taken, not a subclass, as
            ' the file name box.
            Dim name = all.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
            ' The button is matched by text starting with "Save", ignoring case and any ampersand
            ' used for a mnemonic.
            Dim ok = all.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "").StartsWith("Save", StringComparison.OrdinalIgnoreCase))
            ' If either control is missing, False leaves the dialog unanswered by this handler.
            If name Is Nothing OrElse ok Is Nothing Then Return False
            name.Text = file
            ok.PerformClick()
            Return True
        End Function

        ''' <summary>
        ''' Depth first: each control is listed before its own children, walking the whole tree
        ''' under parent.
        ''' </summary>
        Private Shared Function AllControls(ByVal parent As Control) As List(Of Control)
            Dim list As New List(Of Control)
            For Each c As Control In parent.Controls
                list.Add(c)
                list.AddRange(AllControls(c))
            Next
            Return list
        End Function

        ''' <summary>The XML text of the parts of an Office Open XML workbook.</summary>
        Private Shared Function WorkbookText(ByVal file As String) As String
            ' The compression assembly is loaded by its full name and its types are then used
            ' late-bound through Object.
            Dim zipType = Reflection.Assembly.Load("System.IO.Compression, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089").GetType("System.IO.Compression.ZipArchive")
            Dim text As New Text.StringBuilder
            Using fs = IO.File.OpenRead(file)
                ' ZipArchive built from a stream alone opens it for reading.
                Dim zip As Object = Activator.CreateInstance(zipType, fs)
                ' Every entry is read as text and joined with no separator, whatever the entry
                ' holds.
                For Each entry As Object In zip.Entries
                    Using rd As New IO.StreamReader(CType(entry.Open(), IO.Stream))
                        text.Append(rd.ReadToEnd())
                    End Using
                Next
                ' The archive is disposed inside the Using block, before the file stream it reads
                ' from is closed.
                zip.Dispose()
            End Using
            Return text.ToString()
        End Function

        <Fact>
        Public Sub PrintConsignments_ReportAndBarcodeLabelsForTheChosenConsignment()
            Dim s As New ProcurementScenario()
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       Dim f = Open(Of Form)("frmPrintConsignments")
                       SelectByID(Combo(f, "cboSupplier"), s.SupplierID)
                       SelectByID(Combo(f, "cboConsignment"), s.ConsignmentID)
                       Click(f, "btnPreview")
                       ' Preview stores the chosen consignment as the user's only TEMP_Selected
                       ' row.
                       Assert.Equal(CStr(s.ConsignmentID), CStr(ProcurementFixture.Scalar("SELECT GROUP_CONCAT(SelectedID) FROM TEMP_Selected WHERE UserID = @p0", UserGlobals.gUserID)))
                       AssertReportShown(ui, "rptConsignments", 1, "RPT_Consignments", "@UserID", UserGlobals.gUserID)

                       ' Opened again from the menu (which first closes the open screens), for the labels.
                       SystemGlobals.Forms.CloseAll()
                       ' The recorded messages are cleared so that the first preview's output does
                       ' not count toward the labels check.
                       ui.Messages.Clear()
                       f = Open(Of Form)("frmPrintConsignments")
                       SelectByID(Combo(f, "cboSupplier"), s.SupplierID)
                       SelectByID(Combo(f, "cboConsignment"), s.ConsignmentID)
                       ' Choosing barcodes switches Preview from the consignment report to the
                       ' labels report.
                       CType(f.Controls.Find("radBarcodes", True)(0), RadioButton).Checked = True
                       Click(f, "btnPreview")
                       AssertReportShown(ui, "rptConsignmentBarcode", 1, "RPT_ConsignmentBarcodes", "@UserID", UserGlobals.gUserID)
                   End Sub)

            ' There must be exactly one label: "C" and the item ID padded to nine digits, so item
            ' 1234 gives "C000001234".
            Assert.Equal("C" & s.ConsignmentItemID.ToString("000000000"), CStr(ProcurementFixture.Scalar("SELECT GROUP_CONCAT(Barcode) FROM PM_ConsignmentItemLabels WHERE ConsignmentItemID = @p0", s.ConsignmentItemID)))
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub FindDrilling_DoubleClickHandsBackTheDrillingOfAnAllocation()
            ' Both FindDrilling tests share one body and differ only in whether the field has a
            ' UCN.
            FindDrilling(New ProcurementScenario())
        End Sub

        ''' <summary>CropWalker's fields may come without a UCN.</summary>
        <Fact>
        Public Sub FindDrilling_DoubleClickHandsBackADrillingOfAFieldWithNoUcn()
            FindDrilling(New ProcurementScenario(withUcn:=False))
        End Sub

        Private Sub FindDrilling(ByVal s As ProcurementScenario)
            s.AddAllocation()
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       ' The form is opened as its own type so that the properties it hands back
                       ' can be read.
                       Dim f = Open(Of frmFindDrilling)("frmFindDrilling")
                       Dim flex = Grid(f, "flexConsignments")
                       Dim r = FindRow(flex, "PMFieldCroppingID", s.CroppingID)
                       Assert.True(r > 0, "the drilling is listed")
                       flex.Select(r, 1)
                       ' OnDoubleClick is protected, so reflection calls it to raise DoubleClick
                       ' on the grid as a user's double-click would.
                       GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(flex, {EventArgs.Empty})
                       Assert.Equal(DialogResult.OK, f.DialogResult)
                       Assert.Equal(s.CroppingID, f.PMFieldCroppingID)
                       Assert.Equal(s.FieldID, f.FieldID)
                       Assert.Equal(s.SupplierID, f.SupplierID)
                       ' For a field made without a UCN, the scenario's Ucn is 0, and the form
                       ' must hand back 0.
                       Assert.Equal(s.Ucn, f.UCN)
                       ' Removing the form drops it from the loaded forms.
                       SystemGlobals.Forms.Remove(f)
                   End Sub)
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

    End Class

End Namespace

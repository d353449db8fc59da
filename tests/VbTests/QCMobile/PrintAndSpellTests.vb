Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports VbTests.QCCommon
Imports Xunit

Namespace QCMobile

    ''' <summary>
    ''' A check's reports and spelling in QC Mobile (012 frmAssessment): the supplier and product profile buttons of the
    ''' header's look-ups preview the profile (011 clsSupplierProfileReport / clsProductProfileReport in frmViewReport);
    ''' with spell checking on (QMSSettings SpellCheckEnabled), a right-click on a misspelt comment offers its suggestions
    ''' (011 clsSpellChecker) and the toolbar's spell check walks the comment's misspelt words.
    ''' </summary>
    Public Class PrintAndSpellTests
        Inherits MobileTest

        ''' <summary>Opens a check type from its menu row ("Lanvalor.QC.Mobile.exe;frmAssessment;True;AssessmentTypeID=n").</summary>
        Private Shared Function OpenCheck(host As Form, assessmentTypeId As Integer) As Form
            SystemGlobals.myForms.CustomAction = "AssessmentTypeID=" & assessmentTypeId
            SystemGlobals.myForms.Show("Lanvalor.QC.Mobile.exe", "frmAssessment", True)
            Return host.MdiChildren.Single()
        End Function

        Private Shared Function HeaderRow(f As Form, headerId As Integer) As UltraGridRow
            Return DialogDriver.Ctl(Of UltraGrid)(f, "gridHeader").Rows.Cast(Of UltraGridRow).Single(Function(r) CInt(r.Cells("AssessmentHeaderID").Value) = headerId)
        End Function

        ''' <summary>The keys of the buttons beside a header answer's look-up.</summary>
        Private Shared Function ButtonKeys(f As Form, headerId As Integer) As List(Of String)
            Dim editor = TryCast(HeaderRow(f, headerId).Cells("Response").EditorComponent, UltraComboEditor)
            If editor Is Nothing Then Return New List(Of String)
            Return editor.ButtonsRight.Cast(Of EditorButton).Select(Function(b) b.Key).ToList()
        End Function

        ''' <summary>Picks an item of a header look-up as the inspector does, from the drop-down list of its active cell.</summary>
        Private Shared Sub ChooseHeaderItem(f As Form, headerId As Integer, itemText As String)
            Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridHeader")
            grid.ActiveCell = HeaderRow(f, headerId).Cells("Response")
            grid.PerformAction(UltraGridAction.EnterEditMode)
            Dim list = DirectCast(DirectCast(grid, DataGridView).EditingControl, ComboBox)
            list.SelectedIndex = list.Items.IndexOf(itemText)
            GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(list, {EventArgs.Empty})
        End Sub

        ''' <summary>Clicks one of the buttons the grid shows beside a header answer once its cell is active.</summary>
        Private Shared Sub ClickHeaderButton(f As Form, headerId As Integer, key As String)
            Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridHeader")
            grid.ActiveCell = HeaderRow(f, headerId).Cells("Response")
            Dim strip = grid.Controls.OfType(Of FlowLayoutPanel)().Single()
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(strip.Controls(ButtonKeys(f, headerId).IndexOf(key)), {EventArgs.Empty})
        End Sub

        ''' <summary>A supplier of its own with completed checks today of the given type and flags, on stock code 1.</summary>
        Private Shared Function NewSupplierWithChecks(assessmentTypeId As Integer, ParamArray flags As Integer()) As Integer
            Dim id = CInt(Query("SELECT GREATEST(COALESCE(MAX(SupplierID), 0), 30000) + 1 FROM tblSupplier").Rows(0)(0))
            Query("INSERT INTO tblSupplier (SupplierID, SupplierCode, SupplierName) VALUES (@p0, @p1, @p2)", id, "S" & id, "Grower " & id)
            AddChecks(assessmentTypeId, id, 1, flags)
            Return id
        End Function

        ''' <summary>Completed checks today of a supplier and stock code (their header answers as a saved check keeps them).</summary>
        Private Shared Sub AddChecks(assessmentTypeId As Integer, supplierId As Integer, stockCodeId As Integer, flags As Integer())
            For Each flag In flags
                Dim tag = "Print " & Guid.NewGuid().ToString("N").Substring(0, 8)
                Query("INSERT INTO tblResponse (AssessmentID, AssessmentTypeID, UserID, StartDate, EndDate, ResponseStatus, Comments, Actual_QAFlagID) " &
                      "VALUES (1, @p0, 1, NOW(3), NOW(3), 1, @p1, @p2)", assessmentTypeId, tag, flag)
                Dim id = Query("SELECT ResponseID FROM tblResponse WHERE Comments = @p0", tag).Rows(0)(0)
                Query("INSERT INTO tblResponseHeader (ResponseID, AssessmentHeaderID, Response, SourceID) VALUES (@p0, 1, 'Supplier', @p1), (@p0, 2, 'Stock code', @p2)", id, supplierId, stockCodeId)
            Next
        End Sub

        Private Shared Sub SetOption(optionId As Integer, value As String)
            Query("UPDATE tblConfig SET OptionValue = @p1 WHERE OptionID = @p0", optionId, value)
            QcSession.Run(Sub() Call New clsCache(Of Object)("Config").Clear())
        End Sub

        ''' <summary>Runs a job on a check type opened in the host.</summary>
        Private Shared Function OnCheck(Of T)(assessmentTypeId As Integer, job As Func(Of Form, Form, T)) As T
            Return InHost(Function(host) job(host, OpenCheck(host, assessmentTypeId)))
        End Function

        ''' <summary>The report previewed in the host: its name and its first row's columns.</summary>
        Private Shared Function Previewed(host As Form, ParamArray columns As String()) As String
            Dim viewer = host.MdiChildren.OfType(Of frmViewReport)().SingleOrDefault()
            If viewer Is Nothing Then Return "no preview"
            Dim r = viewer.MyReport.ReportDataTable.Rows(0)
            Return viewer.MyReport.Report.ReportName & ":" & String.Join("|", columns.Select(Function(c) r(c)))
        End Function

        ''' <summary>Option 194 (SupplierList) on: the intake check's supplier gets a profile button, which previews the
        ''' supplier's checks of today of this check type, counted by flag.</summary>
        <Fact>
        Public Sub SupplierProfile_TheSuppliersButtonPreviewsItsChecksOfThisType()
            Dim supplier = NewSupplierWithChecks(1, 1, 2, 3)
            AddChecks(2, supplier, 1, {3})                   ' another type's check of the supplier (a hygiene audit)
            SetOption(194, "1")
            Dim shown As String
            Try
                QcSession.Dialogs.Answer(Function(d) False)
                shown = OnCheck(1, Function(host, f)
                                       ChooseHeaderItem(f, 1, "Grower " & supplier)
                                       ClickHeaderButton(f, 1, "SupplierProfile")
                                       Return Previewed(host, "Supplier", "NumChecks", "NumGreen", "NumAmber", "NumRed")
                                   End Function)
            Finally
                SetOption(194, Nothing)
            End Try
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.Equal("SupplierProfile:Grower " & supplier & "|3|1|1|1", shown)
        End Sub

        ''' <summary>The product intake check's product profile header gets a profile button, which previews the product's
        ''' checks of the last 28 days from the supplier chosen in the header, counted by flag.</summary>
        <Fact>
        Public Sub ProductProfile_TheProductsButtonPreviewsItsChecksFromTheSupplier()
            Dim supplier = NewSupplierWithChecks(1)
            Dim other = NewSupplierWithChecks(1)
            Dim product = CInt(Query("SELECT GREATEST(COALESCE(MAX(StockCodeID), 0), 30000) + 1 FROM tblStockCode").Rows(0)(0))
            Query("INSERT INTO tblStockCode (StockCodeID, StockCode, StockCodeDescription) VALUES (@p0, @p1, 'Mango Kent')", product, "MGO-" & product)
            AddChecks(1, supplier, product, {1, 3})
            AddChecks(1, other, product, {2})
            QcSession.Dialogs.Answer(Function(d) False)
            Dim shown = OnCheck(21, Function(host, f)
                                        ChooseHeaderItem(f, 2101, "Grower " & supplier)
                                        ChooseHeaderItem(f, 2103, "MGO-" & product & " Mango Kent")
                                        ClickHeaderButton(f, 2103, "ProductProfile")
                                        Return Previewed(host, "Product", "NumChecks", "NumGreen", "NumAmber", "NumRed")
                                    End Function)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.Equal("ProductProfile:MGO-" & product & " Mango Kent|2|1|0|1", shown)
        End Sub

        ''' <summary>With spell checking on, a right-click on a misspelt word of the check's comment offers its suggestions;
        ''' the one chosen replaces the word.</summary>
        <Fact>
        Public Sub SpellCheck_RightClickOnAMisspeltCommentOffersSuggestions_TheChosenOneReplacesIt()
            Dim offered As List(Of String) = Nothing, comment As String = Nothing
            WithSpellChecking(True, Sub()
                                        QcSession.Dialogs.Answer(AddressOf NotSaved)
                                        comment = InHost(Function(host)
                                                                 Dim box = StartedCheckComment(host, "Two boxes recieved crushed.")
                                                                 Dim menu = RightClick(box, box.Text.IndexOf("recieved") + 3)
                                                                 offered = menu.Items.OfType(Of ToolStripMenuItem).Select(Function(i) i.Text).ToList()
                                                                 menu.Items.OfType(Of ToolStripMenuItem).Single(Function(i) i.Text = "received").PerformClick()
                                                                 Return box.Text
                                                             End Function)
                                    End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.Contains("received", offered)
            Assert.Equal("Two boxes received crushed.", comment)
        End Sub

        ''' <summary>With spell checking on, the toolbar's spell check shows each misspelt word of the comment with its
        ''' suggestions; Change puts the chosen one in, and the check ends with its message.</summary>
        <Fact>
        Public Sub SpellCheck_ToolbarWalksTheCommentsMisspeltWords_ChangeCorrectsThem()
            Dim asked As New List(Of String), finished As Boolean, comment As String = Nothing
            WithSpellChecking(True, Sub()
                                        QcSession.Dialogs.Answer(Function(d)
                                                                     If TypeOf d Is frmMessageBox Then
                                                                         If DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SpellCheckComplete") Then finished = True : Return DialogDriver.Reply(d, DialogResult.OK)
                                                                         Return NotSaved(d)
                                                                     End If
                                                                     ' The spelling dialog: the word, its suggestions and Change.
                                                                     Dim word = d.Controls.OfType(Of TextBox).Single()
                                                                     Dim suggestions = d.Controls.OfType(Of ListBox).Single()
                                                                     suggestions.SelectedItem = If(suggestions.Items.Contains("avocados"), "avocados", "received")
                                                                     asked.Add(word.Text)
                                                                     d.Controls.OfType(Of Button).Single(Function(b) b.DialogResult = DialogResult.OK).PerformClick()
                                                                     Return True
                                                                 End Function)
                                        comment = InHost(Function(host)
                                                                 Dim box = StartedCheckComment(host, "Two boxes of avacados recieved crushed.")
                                                                 DialogDriver.Ctl(Of ToolStripButton)(box.FindForm(), "tbtnSpellCheck").PerformClick()
                                                                 Return box.Text
                                                             End Function)
                                    End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.Equal({"avocados", "received"}, asked)
            Assert.True(finished, "spell check complete message; seen: " & String.Join("; ", QcSession.Dialogs.Seen))
            Assert.Equal("Two boxes of avocados received crushed.", comment)
        End Sub

        ''' <summary>The check's report (View Responses > the check > View QC Check Report) prints from its preview: Print, OK in the
        ''' printer dialog sends it to the PDF printer (CUPS-PDF's PDF holds the check's supplier), and the preview still shows
        ''' the page as before.</summary>
        <Fact>
        Public Sub CheckReport_ThePreviewPrintsTheReportAndStaysAsItWas()
            Dim supplier = NewSupplierWithChecks(1, 1)
            Dim id = CInt(Query("SELECT MAX(ResponseID) FROM tblResponse").Rows(0)(0)), since = Date.Now
            QcSession.Dialogs.Answer(Function(d)                             ' the printer dialog: OK
                                         d.AcceptButton.PerformClick()
                                         Return True
                                     End Function)
            Dim shots = InHost(Function(host)
                                   SystemGlobals.myUser.LoadScreenPermissions(106)
                                   Dim f As New frmViewResponses With {.MdiParent = host}
                                   f.Show()
                                   DialogDriver.Ctl(Of UltraComboEditor)(f, "cboView").Value = 1
                                   Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridResponses")
                                   grid.ActiveCell = grid.Rows.Cast(Of UltraGridRow).First(Function(r) CInt(r.Cells("ResponseID").Value) = id).Cells("ResponseID")
                                   DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnViewReport").PerformClick()
                                   Dim viewer = host.MdiChildren.OfType(Of frmViewReport)().Single()
                                   Dim before = DialogDriver.Ink(DialogDriver.Ctl(Of PrintPreviewControl)(viewer, "PrintPreview"))
                                   DialogDriver.Ctl(Of ToolStripButton)(viewer, "btnReportPrint").PerformClick()
                                   Return {before, DialogDriver.Ink(DialogDriver.Ctl(Of PrintPreviewControl)(viewer, "PrintPreview"))}
                               End Function)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.Contains(CStr(supplier), DialogDriver.PrintedPdfText(since, CStr(supplier)))
            Assert.True(shots(0) > 0 AndAlso shots(1) = shots(0), "dark pixels of the preview before and after: " & String.Join(", ", shots))
        End Sub

        ''' <summary>Option 194 off: the supplier has no profile button.</summary>
        <Fact>
        Public Sub SupplierProfile_NoButtonWhenTheSupplierListOptionIsOff()
            QcSession.Dialogs.Answer(Function(d) False)
            Dim keys = OnCheck(1, Function(host, f) ButtonKeys(f, 1))
            Assert.Contains("ComboPopup", keys)
            Assert.DoesNotContain("SupplierProfile", keys)
        End Sub

        ''' <summary>Spell checking off (the main window's option): no spell check button, and a right-click on a misspelt
        ''' comment offers nothing.</summary>
        <Fact>
        Public Sub SpellCheck_OffHidesTheButtonAndOffersNoSuggestions()
            Dim seen As Tuple(Of Boolean, ContextMenuStrip) = Nothing
            WithSpellChecking(False, Sub()
                                         QcSession.Dialogs.Answer(AddressOf NotSaved)
                                         seen = InHost(Function(host)
                                                               Dim box = StartedCheckComment(host, "Two boxes recieved crushed.")
                                                               Return Tuple.Create(DialogDriver.Ctl(Of ToolStripButton)(box.FindForm(), "tbtnSpellCheck").Available, RightClick(box, box.Text.IndexOf("recieved") + 3))
                                                           End Function)
                                     End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.False(seen.Item1)
            Assert.Null(seen.Item2)
        End Sub

        ''' <summary>Answers No to saving the check as it closes (and to resuming an outstanding one as it starts).</summary>
        Private Shared Function NotSaved(d As Form) As Boolean
            Return TypeOf d Is frmMessageBox AndAlso {"MSG_SaveChanges", "MSG_PreviousAssessment"}.Any(Function(m) DialogDriver.TextOf(d).StartsWith(SystemGlobals.myResources.LookupResource(m).Split("{"c)(0))) AndAlso DialogDriver.Reply(d, DialogResult.No)
        End Function

        ''' <summary>Runs with the main window's spell-check option (QMSSettings SpellCheckEnabled) set, then puts it back.</summary>
        Private Shared Sub WithSpellChecking(enabled As Boolean, job As Action)
            Dim was = QcSession.Run(Function() SystemGlobals.QMSSettings("SpellCheckEnabled"))
            QcSession.Run(Sub() SystemGlobals.QMSSettings("SpellCheckEnabled") = enabled)
            Try
                job()
            Finally
                QcSession.Run(Sub() SystemGlobals.QMSSettings("SpellCheckEnabled") = was)
            End Try
        End Sub

        ''' <summary>Starts the intake check (its header filled, the first check started) and types the check's comment.</summary>
        Private Shared Function StartedCheckComment(host As Form, text As String) As TextBox
            Dim f = QCMobileJobTests.StartIntakeCheck(host, "176-" & New Random().Next(10000000, 99999999).ToString)
            Dim box = DialogDriver.Ctl(Of TextBox)(f, "txtComments")
            box.Text = text
            Return box
        End Function

        ''' <summary>
        ''' A right-click on the given character of a text box as the mouse gives it (button down, then up, which asks for the
        ''' shortcut menu); returns the menu strip it opened, or Nothing. Mono's text box has a shortcut menu of its own (Undo,
        ''' Cut, Copy, Paste), which holds the mouse until it is closed: when that one opens instead, it is closed again.
        ''' </summary>
        Private Shared Function RightClick(box As TextBox, charIndex As Integer) As ContextMenuStrip
            Dim at = box.GetPositionFromCharIndex(charIndex)
            Dim lParam = New IntPtr(((at.Y + 3) << 16) Or ((at.X + 1) And &HFFFF))
            Dim own = TryCast(GetType(Control).GetField("context_menu", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.GetValue(box), ContextMenu)
            Dim close As EventHandler = Sub(s, e) box.BeginInvoke(Sub() own.GetType().GetMethod("Hide", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(own, Nothing))
            If own IsNot Nothing Then AddHandler own.Popup, close
            Try
                Dim wndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                For Each msg In {&H204, &H205}   ' WM_RBUTTONDOWN, WM_RBUTTONUP
                    wndProc.Invoke(box, {Message.Create(box.Handle, msg, New IntPtr(If(msg = &H204, 2, 0)), lParam)})
                Next
                Application.DoEvents()
            Finally
                If own IsNot Nothing Then RemoveHandler own.Popup, close
            End Try
            Return If(box.ContextMenuStrip IsNot Nothing AndAlso box.ContextMenuStrip.Visible, box.ContextMenuStrip, Nothing)
        End Function

    End Class

End Namespace

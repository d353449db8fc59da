Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Mobile
Imports VbTests.QCCommon
Imports Xunit

Namespace QCMobile

    ''' <summary>A check answered as a user answers it: typed into the check screen's grid, cell by cell.</summary>
    Public Class CheckEntryTests
        Inherits MobileTest

        ''' <summary>
        ''' Types an answer into a question's answer cell as a user does: the cell is clicked, put in edit mode and the keys
        ''' go to its editor (a list takes the item the typed text starts); then the user leaves it for the next row.
        ''' </summary>
        Private Shared Sub TypeAnswer(f As Form, questionId As Integer, typed As String)
            Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment")
            Application.DoEvents()   ' the screen catches up between the user's keys
            ' The answer cell of the question's row is made active. Single fails if the question
            ' is missing or appears twice.
            grid.ActiveCell = grid.Rows.Cast(Of UltraGridRow).Single(Function(r) CInt(r.Cells("AssessmentQuestionID").Value) = questionId).Cells("Response")
            ' Entering edit mode creates the cell's editor. EditingControl is read through the
            ' DataGridView type, so the editor is whatever control the grid placed in the cell.
            grid.PerformAction(UltraGridAction.EnterEditMode)
            Dim editor = DirectCast(grid, DataGridView).EditingControl
            If TypeOf editor Is ComboBox Then
                Dim list = DirectCast(editor, ComboBox)
                ' FindString returns the first item whose text starts with the typed text,
                ' ignoring case, so "Y" picks "Yes". With no match it returns -1, which leaves no
                ' item selected.
                list.SelectedIndex = list.FindString(typed)
            Else
                Dim box = DirectCast(editor, TextBox)
                ' Each character goes through OnKeyPress by reflection, so the handlers the grid
                ' attached to the editor can reject it. A character no handler claims is inserted
                ' at the caret as the selected text, the way a key would type it.
                Dim onKeyPress = GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                For Each ch In typed
                    Dim key As New KeyPressEventArgs(ch)
                    onKeyPress.Invoke(box, {key})
                    If Not key.Handled Then box.SelectedText = ch
                Next
            End If
            Application.DoEvents()
            ' Moving to the next row leaves the cell, and that is when the answer is committed and
            ' checked. For example, an out-of-range count raises its question here.
            grid.PerformAction(UltraGridAction.NextRow)
            Application.DoEvents()
        End Sub

        ''' <summary>Clicks a button the answer cell shows beside its editor (by its caption).</summary>
        Private Shared Sub ClickCellButton(f As Form, caption As String)
            ' The cell's buttons sit in a single FlowLayoutPanel inside the grid. Single fails if
            ' there is no such panel, or if no button or more than one has the caption.
            Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment")
            Dim strip = grid.Controls.OfType(Of FlowLayoutPanel).Single()
            Dim button = strip.Controls.Cast(Of Control).Single(Function(c) c.Text = caption)
            ' OnClick is invoked by reflection on the button, raising its Click event directly.
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(button, {EventArgs.Empty})
        End Sub

        ''' <summary>
        ''' A double-click on a grid cell as the mouse gives it: each press and release goes to the window under the pointer,
        ''' the grid, or the cell's editor that the first click opened there; a second press on the same window is the
        ''' double-click message the display driver makes of it (clicks = 1: a single click). The grid is shown on its tab
        ''' first, as a user does.
        ''' </summary>
        Private Shared Sub DoubleClick(grid As UltraGrid, cell As UltraGridCell, Optional clicks As Integer = 2)
            ' Climbs the parents to the enclosing tab page and selects it, so the grid is laid out
            ' on screen before its cells are hit-tested. A grid that is not on a tab is left as it
            ' is.
            Dim page = grid.Parent
            While page IsNot Nothing AndAlso TypeOf page IsNot TabPage : page = page.Parent : End While
            If page IsNot Nothing Then DirectCast(page.Parent, TabControl).SelectedTab = DirectCast(page, TabPage)
            Application.DoEvents()
            Dim view As DataGridView = grid, at As Drawing.Point = Nothing
            For r = 0 To view.RowCount - 1
                ' Each row's rectangle for the cell's column is taken, and its middle point is
                ' hit-tested through the grid's UI elements. For example, a box at X 100, width
                ' 80, Y 40, height 20 gives the point (140, 50).
                Dim box = view.GetCellDisplayRectangle(view.Columns(cell.Column.Key).Index, r, False)
                Dim middle As New Drawing.Point(box.X + box.Width \ 2, box.Y + box.Height \ 2)
                Dim hit = TryCast(grid.DisplayLayout.UIElement.ElementFromPoint(middle).GetContext(GetType(UltraGridCell)), UltraGridCell)
                ' A point is accepted only if the box is shown (width above zero) and the element
                ' under it belongs to the same row and column. A partly hidden or overlapped cell
                ' is therefore skipped.
                If box.Width > 0 AndAlso hit IsNot Nothing AndAlso hit.Row Is cell.Row AndAlso hit.Column Is cell.Column Then at = middle : Exit For
            Next
            ' If no row matched, the point keeps its default of (0, 0), which is empty, and the
            ' test fails naming the cell and grid. A real middle point always has positive
            ' coordinates.
            Assert.False(at.IsEmpty, "cell " & cell.Column.Key & " of " & grid.Name & " is not shown")
            ' WndProc is called through reflection so each mouse message is handled at once, in
            ' order, without going through the message queue.
            Dim wndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            Dim first As Control = Nothing
            For i = 1 To clicks
                ' For each click the deepest visible child under the point is found, starting from
                ' the grid. After the first click opens an editor there, the second press goes to
                ' that editor.
                Dim target As Control = grid
                Do
                    Dim child = target.GetChildAtPoint(target.PointToClient(grid.PointToScreen(at)))
                    If child Is Nothing OrElse Not child.Visible Then Exit Do
                    target = child
                Loop
                Dim p = target.PointToClient(grid.PointToScreen(at))
                ' lParam packs the client Y coordinate into the high word and X, masked to 16
                ' bits, into the low word. For example, (140, 50) gives 50 × 65536 + 140 =
                ' 3276940.
                Dim lParam = New IntPtr((p.Y << 16) Or (p.X And &HFFFF))
                ' The second press becomes a double-click only when it reaches the same window as
                ' the first. If the first click opened an editor, the second press is a plain
                ' button-down on the editor, just as the display driver would deliver it.
                Dim press = If(i = 2 AndAlso target Is first, &H203, &H201)   ' WM_LBUTTONDBLCLK, WM_LBUTTONDOWN
                For Each msg In {press, &H202}                               ' then WM_LBUTTONUP
                    ' The press carries 1 in wParam (left button down) and the release carries 0.
                    wndProc.Invoke(target, {Message.Create(target.Handle, msg, New IntPtr(If(msg = &H202, 0, 1)), lParam)})
                Next
                ' The window of this click is remembered for the next one, and DoEvents lets
                ' whatever the click opened run before the next message.
                first = target
                Application.DoEvents()
            Next
        End Sub

        ''' <summary>Types the text into the edited list cell, as WM_CHAR messages to the list's text box.</summary>
        Private Shared Sub TypeIntoList(grid As UltraGrid, text As String)
            Dim editor = DirectCast(grid, DataGridView).EditingControl
            Dim wndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            For Each ch In text
                ' The characters go to the text box inside the editor when it has one, otherwise
                ' to the editor itself. The box is looked up again for each character.
                Dim box = If(editor.Controls.OfType(Of TextBoxBase).FirstOrDefault(), editor)
                ' Each character is sent as a WM_CHAR message with its code in wParam.
                wndProc.Invoke(box, {Message.Create(box.Handle, &H102, New IntPtr(AscW(ch)), IntPtr.Zero)})
            Next
        End Sub

        Private Shared Function RowOf(grid As UltraGrid, key As String, id As Integer) As UltraGridRow
            ' Picks the row whose integer key column equals the ID. Single throws if the grid has
            ' no such row or more than one.
            Return grid.Rows.Cast(Of UltraGridRow).Single(Function(r) CInt(r.Cells(key).Value) = id)
        End Function

        Private Shared Function QuestionRow(f As Form, questionId As Integer) As DataRow
            ' The filter is built from an integer, so it needs no quoting. Index 0 throws if the
            ' grid's table has no row for the question.
            Return DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment").DataSource, DataTable).Select("AssessmentQuestionID = " & questionId)(0)
        End Function

        <Fact>
        Public Sub TypedAnswers_ACountOutOfSpecIsWarnedAndFlaggedRed_TheCheckIsSavedWithItsSamples()
            ' A fresh random AWB reference ties the saved check to this run when the database is
            ' queried afterwards.
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            Dim warned As Boolean
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d Is frmSamplesDialog Then
                                             ' Three fruit pressed and keyed in: 6.2, 5.9 and 7.1 kgf.
                                             Dim box = DialogDriver.Ctl(Of NumericUpDown)(d, "numSample")
                                             For Each v In {6.2D, 5.9D, 7.1D}
                                                 box.Value = v
                                                 ' Each sample is committed the way the Enter key
                                                 ' commits it, through OnKeyUp, before the summary
                                                 ' button closes the dialog.
                                                 GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(box, {New KeyEventArgs(Keys.Enter)})
                                             Next
                                             DialogDriver.Ctl(Of Button)(d, "btnEnterSummary").PerformClick()
                                             Return True
                                         End If
                                         If TypeOf d IsNot frmMessageBox Then Return False
                                         ' 12 fruit is outside 18 to 24: the user keeps it.
                                         If DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_ResponseNotInRange") Then warned = True : Return DialogDriver.Reply(d, DialogResult.No)
                                         ' Only the save confirmation is answered OK; any other
                                         ' message box is declined.
                                         Return DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveComplete") AndAlso DialogDriver.Reply(d, DialogResult.OK)
                                     End Function)
            ' Run returns the array of on-screen values read during the check, so the assertions
            ' can run after the host is gone.
            Dim shown = QcSession.Run(Function()
                                          Dim host As New Form With {.IsMdiContainer = True}
                                          host.Show()
                                          SystemGlobals.myForms.SetMDIForm(host)
                                          Try
                                              Dim f = QCMobileJobTests.StartIntakeCheck(host, awb)
                                              ' Question 1 is typed as text, "Y" picks Yes from
                                              ' question 2's list, and a count of 12 on question 7
                                              ' raises the out-of-range warning as the cell is
                                              ' left.
                                              TypeAnswer(f, 1, "AVO-7781")
                                              TypeAnswer(f, 2, "Y")
                                              TypeAnswer(f, 7, "12")
                                              ' The firmness question's samples button (S) opens its samples.
                                              Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment")
                                              ' The firmness row is made active first, so the S
                                              ' button shown beside it belongs to that row.
                                              grid.ActiveCell = grid.Rows.Cast(Of UltraGridRow).Single(Function(r) CInt(r.Cells("AssessmentQuestionID").Value) = 8).Cells("Response")
                                              ClickCellButton(f, "S")
                                              Dim countCell = grid.Rows.Cast(Of UltraGridRow).Single(Function(r) CInt(r.Cells("AssessmentQuestionID").Value) = 7).Cells("Response")
                                              ' The values are read before saving: the recommended
                                              ' flags of questions 1, 2 and 7, the count cell's
                                              ' text, whether its back colour equals the red
                                              ' flag's colour, and the firmness answer.
                                              Dim seen = {QuestionRow(f, 1)("Recommended_QAFlagID").ToString, QuestionRow(f, 2)("Recommended_QAFlagID").ToString,
                                                          QuestionRow(f, 7)("Recommended_QAFlagID").ToString, countCell.Text,
                                                          CStr(countCell.Appearance.BackColor = SystemGlobals.QAFlagColour(eQAFlag.Red)), QuestionRow(f, 8)("Response").ToString}
                                              DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSave").PerformClick()
                                              Return seen
                                          Finally
                                              ' The host is disposed in the Finally, which also
                                              ' closes the check screen, even if an action throws.
                                              host.Dispose()
                                          End Try
                                      End Function)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.True(warned, "out of range warning; seen: " & String.Join("; ", QcSession.Dialogs.Seen))
            ' On screen: label and packaging green, the count red (its cell in red), the firmness the samples' average.
            Assert.Equal({"1", "1", "3", "12", "True"}, shown.Take(5).ToArray())
            ' The firmness answer is the mean of the samples: (6.2 + 5.9 + 7.1) ÷ 3 = 19.2 ÷ 3 =
            ' 6.4. It is rounded so floating-point noise does not matter.
            Assert.Equal(6.4, Math.Round(CDbl(shown(5)), 2))
            ' Rows(0) throws if the check was not saved under the AWB.
            Dim responseId = Query("SELECT ResponseID FROM tblResponseHeader WHERE Response = @p0", awb).Rows(0)(0)
            Dim answers = Query("SELECT AssessmentQuestionID, Response, QAFlagID FROM tblResponseQuestion WHERE ResponseID = @p0 AND Response IS NOT NULL ORDER BY AssessmentQuestionID", responseId)
            ' Each answer is formatted as "ID:Response:Flag". Numeric answers use "0.##" in the
            ' invariant culture, so a stored 6.40 reads as "6.4". Text such as "Yes" is not
            ' numeric and is kept as it is. The firmness answer carries no flag, so its part is
            ' empty.
            Assert.Equal({"1:AVO-7781:1", "2:Yes:1", "7:12:3", "8:6.4:"}, answers.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & ":" & If(IsNumeric(r(1)), CDec(r(1)).ToString("0.##", Globalization.CultureInfo.InvariantCulture), r(1).ToString) & ":" & r(2).ToString).ToArray())
            Dim samples = Query("SELECT Sample_Numeric FROM tblResponseQuestionSample WHERE ResponseID = @p0 AND AssessmentQuestionID = 8 ORDER BY ResponseSampleID", responseId)
            ' The samples are ordered by ResponseSampleID, which is the order they were keyed in,
            ' and rounded to one decimal.
            Assert.Equal({6.2, 5.9, 7.1}, samples.Rows.Cast(Of DataRow).Select(Function(r) Math.Round(CDbl(r(0)), 1)).ToArray())
        End Sub

        ''' <summary>
        ''' A double-click on an answer opens the dialog the answer takes: the header's quantity received (a number) the
        ''' number pad, whose number becomes the answer; the firmness question (with samples) its samples.
        ''' </summary>
        <Fact>
        Public Sub DoubleClickOnAnAnswer_OpensItsNumberPadOrSamples()
            ' The dialogs are recorded in the order they open, which the assertion checks against
            ' the two double-clicks.
            Dim opened As New List(Of String)
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d Is frmNumberPad Then
                                             opened.Add("number pad")
                                             ' The number pad's value is typed into its text box
                                             ' and confirmed with its Enter button; the 250 must
                                             ' then become the header answer.
                                             DirectCast(d, frmNumberPad).txtValue.Text = "250"
                                             DialogDriver.Ctl(Of Button)(d, "btn_Enter").PerformClick()
                                             Return True
                                         End If
                                         If TypeOf d Is frmSamplesDialog Then opened.Add("samples") : Return DialogDriver.Reply(d, DialogResult.Cancel)
                                         Return False
                                     End Function)
            Dim quantity = QcSession.Run(Function()
                                             ' A large host keeps the target cells inside the
                                             ' visible area, which DoubleClick's hit test needs.
                                             Dim host As New Form With {.IsMdiContainer = True, .Size = New Drawing.Size(1100, 850)}
                                             host.Show()
                                             SystemGlobals.myForms.SetMDIForm(host)
                                             Try
                                                 ' CustomAction is set before Show, so the new check
                                                 ' screen opens for assessment type 1.
                                                 SystemGlobals.myForms.CustomAction = "AssessmentTypeID=1"
                                                 SystemGlobals.myForms.Show("Lanvalor.QC.Mobile.exe", "frmAssessment", True)
                                                 Dim header = DialogDriver.Ctl(Of UltraGrid)(host.MdiChildren.Single(), "gridHeader")
                                                 ' Header 4 is the quantity received. Its
                                                 ' double-click must open the number pad, and the
                                                 ' value is read back right after.
                                                 DoubleClick(header, RowOf(header, "AssessmentHeaderID", 4).Cells("Response"))
                                                 Dim entered = CStr(RowOf(header, "AssessmentHeaderID", 4).Cells("Response").Value)
                                                 Dim f = QCMobileJobTests.StartIntakeCheck(host, "176-" & New Random().Next(10000000, 99999999).ToString)
                                                 Dim questions = DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment")
                                                 ' The firmness question has samples, so its
                                                 ' double-click must open the samples dialog, which
                                                 ' the handler cancels.
                                                 DoubleClick(questions, RowOf(questions, "AssessmentQuestionID", 8).Cells("Response"))
                                                 Return entered
                                             Finally
                                                 host.Dispose()
                                             End Try
                                         End Function)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.Equal({"number pad", "samples"}, opened)
            Assert.Equal("250", quantity)
        End Sub

        ''' <summary>
        ''' With the comments tab shown (the main window's option "Show separate comments section"), a double-click on a text
        ''' answer of the check's footer opens the text dialog, whose text becomes the answer.
        ''' </summary>
        <Fact>
        Public Sub DoubleClickOnAFooterAnswer_OpensTheTextDialog()
            ' INSERT IGNORE keeps a row left by an earlier run from breaking the insert. Order 99
            ' places the footer last.
            Query("INSERT IGNORE INTO tblAssessmentFooter (AssessmentFooterID, AssessmentTypeID, FooterText, DataTypeID, FooterOrder) VALUES (9901, 1, 'Inspector remarks', 1, 99)")
            ' The setting's current value is kept, so the Finally can put it back.
            Dim separate = QcSession.Run(Function() SystemGlobals.QMSSettings("SeparateCommentSection"))
            QcSession.Run(Sub() SystemGlobals.QMSSettings("SeparateCommentSection") = True)
            Try
                Dim opened As Boolean
                QcSession.Dialogs.Answer(Function(d)
                                             If TypeOf d IsNot frmTextDialog Then Return False
                                             opened = True
                                             ' The text is put into the dialog's box and confirmed
                                             ' with OK, and it must become the footer answer.
                                             DirectCast(d, frmTextDialog).txt.Text = "Pallet 3 wet"
                                             DialogDriver.Ctl(Of Button)(d, "btnOK").PerformClick()
                                             Return True
                                         End Function)
                Dim answer = QcSession.Run(Function()
                                               Dim host As New Form With {.IsMdiContainer = True, .Size = New Drawing.Size(1100, 850)}
                                               host.Show()
                                               SystemGlobals.myForms.SetMDIForm(host)
                                               Try
                                                   Dim f = QCMobileJobTests.StartIntakeCheck(host, "176-" & New Random().Next(10000000, 99999999).ToString)
                                                   Dim footer = DialogDriver.Ctl(Of UltraGrid)(f, "gridFooter")
                                                   ' The footer answer for the added row is
                                                   ' double-clicked on the comments tab, and its value
                                                   ' is read back afterwards.
                                                   DoubleClick(footer, RowOf(footer, "AssessmentFooterID", 9901).Cells("Response"))
                                                   Return CStr(RowOf(footer, "AssessmentFooterID", 9901).Cells("Response").Value)
                                               Finally
                                                   host.Dispose()
                                               End Try
                                           End Function)
                Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
                Assert.True(opened, "text dialog; seen: " & String.Join("; ", QcSession.Dialogs.Seen))
                Assert.Equal("Pallet 3 wet", answer)
            Finally
                ' The Finally restores the setting and removes the added footer even if an
                ' assertion failed.
                QcSession.Run(Sub() SystemGlobals.QMSSettings("SeparateCommentSection") = separate)
                Query("DELETE FROM tblAssessmentFooter WHERE AssessmentFooterID = 9901")
            End Try
        End Sub

        <Fact>
        Public Sub ReadingButton_ClickedWhileTheAnswerIsEdited_AsksTheTestersDriverForTheReading()
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            ' The newest error ID before the test is kept as a baseline; COALESCE gives 0 for an
            ' empty log. Only errors logged after it are examined.
            Dim lastError = CInt(Query("SELECT COALESCE(MAX(ErrorLogID), 0) FROM tblErrorLog").Rows(0)(0))
            ' No dialog is expected, so every dialog is declined.
            QcSession.Dialogs.Answer(Function(d) False)
            QcSession.Run(Sub()
                              Dim host As New Form With {.IsMdiContainer = True}
                              host.Show()
                              SystemGlobals.myForms.SetMDIForm(host)
                              Try
                                  Dim f = QCMobileJobTests.StartIntakeCheck(host, awb)
                                  ' The firmness answer clicked into (edit mode, nothing typed), then its reading button (R).
                                  Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment")
                                  grid.ActiveCell = grid.Rows.Cast(Of UltraGridRow).Single(Function(r) CInt(r.Cells("AssessmentQuestionID").Value) = 8).Cells("Response")
                                  ' The cell is put into edit mode with nothing typed, as a user's
                                  ' click into it leaves it, before the R button is clicked.
                                  grid.PerformAction(UltraGridAction.EnterEditMode)
                                  ClickCellButton(f, "R")
                              Finally
                                  host.Dispose()
                              End Try
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            ' The instrument's reading runs the FTA driver's call (002 FtaOperations.FTAReadMaxFirmness, beside the program:
            ' RunModuleCode looks for it by name), no "Invalid action".
            Dim logged = Query("SELECT ErrorSource, ErrorDescription FROM tblErrorLog WHERE ErrorLogID > @p0", lastError).Rows.Cast(Of DataRow).Select(Function(r) r(0) & ": " & r(1)).ToList()
            ' Neither the instrument class nor the check screen may have logged an error.
            Assert.DoesNotContain(logged, Function(e) e.StartsWith("clsInstrument") OrElse e.StartsWith("frmAssessment"))
            ' An error from RunModuleCode that names the driver's executable shows that the
            ' reading reached the lookup of the driver's call by name.
            Assert.Contains(logged, Function(e) e.StartsWith("SystemGlobals RunModuleCode") AndAlso e.Contains("FtaWcf.Server.exe"))
        End Sub

        <Fact>
        Public Sub MandatoryAnswerLeftEmpty_CompleteIsRefused_TheCheckIsNotSaved()
            ' Packaging intact made mandatory for this test.
            Query("UPDATE tblAssessmentQuestion SET ResponseRequired = 1 WHERE AssessmentQuestionID = 2")
            Try
                Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
                Dim refused As Boolean, activeQuestion As Integer
                QcSession.Dialogs.Answer(Function(d)
                                             If TypeOf d IsNot frmMessageBox Then Return False
                                             ' The blank-answer message is answered OK and
                                             ' recorded; the only other message box expected is
                                             ' the "Save changes?" prompt when the check is
                                             ' closed.
                                             If DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_TextBlank") Then refused = True : Return DialogDriver.Reply(d, DialogResult.OK)
                                             ' Closing the unsaved check: "Save changes?" No.
                                             Return DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveChanges") AndAlso DialogDriver.Reply(d, DialogResult.No)
                                         End Function)
                QcSession.Run(Sub()
                                  Dim host As New Form With {.IsMdiContainer = True}
                                  host.Show()
                                  SystemGlobals.myForms.SetMDIForm(host)
                                  Try
                                      Dim f = QCMobileJobTests.StartIntakeCheck(host, awb)
                                      TypeAnswer(f, 1, "AVO-7781")
                                      ' Question 2 is left empty. The count of 20 lies within 18
                                      ' to 24, so it raises no range question.
                                      TypeAnswer(f, 7, "20")
                                      ' Complete must be refused because of the empty mandatory
                                      ' answer.
                                      DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnComplete").PerformClick()
                                      ' The screen goes to the answer left empty.
                                      activeQuestion = CInt(DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment").ActiveRow.Cells("AssessmentQuestionID").Value)
                                      ' Closing the children raises "Save changes?", which the
                                      ' handler answers No, so nothing is written.
                                      For Each c In host.MdiChildren : c.Close() : Next
                                  Finally
                                      host.Dispose()
                                  End Try
                              End Sub)
                Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
                Assert.True(refused, "blank answer message; seen: " & String.Join("; ", QcSession.Dialogs.Seen))
                Assert.Equal(2, activeQuestion)
                ' No header row for the AWB means the check was never saved.
                Assert.Equal(0, Query("SELECT ResponseID FROM tblResponseHeader WHERE Response = @p0", awb).Rows.Count)
            Finally
                Query("UPDATE tblAssessmentQuestion SET ResponseRequired = 0 WHERE AssessmentQuestionID = 2")
            End Try
        End Sub

        ''' <summary>
        ''' An amber check: the packaging question's comment is picked from its list (the comment cell's button opens the
        ''' comment dialog with it); choosing amber offers its QC action (accept with concession), saved with the check.
        ''' </summary>
        <Fact>
        Public Sub AmberCheck_ACommentPickedFromItsList_AndTheFlagsQCAction_AreSaved()
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            Dim listed As New List(Of String)
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d Is frmTextDialog Then
                                             Dim lookup = DialogDriver.Ctl(Of Infragistics.Win.UltraWinEditors.UltraComboEditor)(d, "cboLookup")
                                             ' Every item of the comment list is recorded, and the
                                             ' second item is picked.
                                             listed.AddRange(lookup.Items.Cast(Of Infragistics.Win.ValueListItem).Select(Function(i) i.DisplayText))
                                             lookup.SelectedIndex = 1
                                             Return DialogDriver.Reply(d, DialogResult.OK)
                                         End If
                                         Return TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveComplete") AndAlso DialogDriver.Reply(d, DialogResult.OK)
                                     End Function)
            Dim action = InHost(Function(host)
                                    host.Size = New Drawing.Size(1280, 1000)
                                    Dim f = QCMobileJobTests.StartIntakeCheck(host, awb)
                                    f.Size = host.ClientSize   ' wide enough to show the comment column
                                    ' A valid packaging answer and an in-range count leave nothing
                                    ' else for Complete to refuse.
                                    TypeAnswer(f, 2, "Y")
                                    TypeAnswer(f, 7, "20")
                                    Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment")
                                    ' A single click activates the packaging row's comment cell,
                                    ' so the buttons shown belong to that cell. Its button has no
                                    ' caption, so it is found by the empty caption.
                                    DoubleClick(grid, RowOf(grid, "AssessmentQuestionID", 2).Cells("QuestionComment"), 1)
                                    ClickCellButton(f, "")
                                    ' Choosing amber must fill the action combo, whose text is
                                    ' read before completing.
                                    DialogDriver.Ctl(Of RadioButton)(f, "radQAAmber").Checked = True
                                    Dim chosen = DialogDriver.Ctl(Of Infragistics.Win.UltraWinEditors.UltraComboEditor)(f, "cboAction").Text
                                    DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnComplete").PerformClick()
                                    Return chosen
                                End Function, False)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.Equal({"Corner boards crushed", "Stretch wrap torn", "Wet cartons"}, listed)
            Assert.Equal("Accept with concession", action)
            Dim saved = Query("SELECT r.ResponseStatus, r.Actual_QAFlagID, r.QAActionID, q.QuestionComment, a.QAActionID, a.Action_QAFlagID FROM tblResponseHeader h " &
                              "JOIN tblResponse r ON r.ResponseID = h.ResponseID JOIN tblResponseQuestion q ON q.ResponseID = r.ResponseID AND q.AssessmentQuestionID = 2 " &
                              "JOIN tblResponseAction a ON a.ResponseID = r.ResponseID WHERE h.Response = @p0", awb)
            ' Compares, in the query's order: the check's status, flag and action; the packaging
            ' comment; and the action row's action ID and flag.
            Assert.Equal({"1", "2", "2", "Stretch wrap torn", "2", "2"}, saved.Rows.Cast(Of DataRow).Single().ItemArray.Select(Function(v) v.ToString).ToArray())
        End Sub

        ''' <summary>Three firmness samples saved with the check; their dialog opened again, one is deleted (Delete key, confirmed) and another
        ''' keyed in: the deleted one is gone.</summary>
        <Fact>
        Public Sub SavedSample_DeletedInTheSamplesDialog_IsGoneFromTheCheck()
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            Dim opened As Integer
            ' The reflected OnKeyUp is looked up once and reused for both the samples grid and the
            ' number box.
            Dim keyUp = GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d Is frmSamplesDialog Then
                                             opened += 1
                                             ' On the second opening, the first saved sample is
                                             ' deleted before another is keyed in.
                                             If opened = 2 Then
                                                 Dim list = DialogDriver.Ctl(Of UltraGrid)(d, "gridSamples")
                                                 ' The first sample's row selected (the grid stand-in selects rows only where it shows row selectors).
                                                 DirectCast(list, DataGridView).SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                                                 list.Rows(0).Selected = True
                                                 ' The Delete key-up must raise the delete
                                                 ' confirmation, which the handler answers Yes.
                                                 keyUp.Invoke(list, {New KeyEventArgs(Keys.Delete)})
                                             End If
                                             ' Three fruit pressed and keyed in; reopened, the first deleted and another keyed in.
                                             Dim box = DialogDriver.Ctl(Of NumericUpDown)(d, "numSample")
                                             ' The first opening keys in three samples and the
                                             ' second keys in one more, 6.
                                             For Each v In If(opened = 1, {6.2D, 5.9D, 7.1D}, {6D})
                                                 box.Value = v
                                                 keyUp.Invoke(box, {New KeyEventArgs(Keys.Enter)})
                                             Next
                                             DialogDriver.Ctl(Of Button)(d, "btnEnterSummary").PerformClick()
                                             Return True
                                         End If
                                         If TypeOf d IsNot frmMessageBox Then Return False
                                         If DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_ConfirmDelete") Then Return DialogDriver.Reply(d, DialogResult.Yes)
                                         Return DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveComplete") AndAlso DialogDriver.Reply(d, DialogResult.OK)
                                     End Function)
            InHost(Sub(host)
                       Dim f = QCMobileJobTests.StartIntakeCheck(host, awb)
                       Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment")
                       ' The samples are opened and the check saved twice; the second save updates
                       ' the same check.
                       For i = 1 To 2
                           grid.ActiveCell = RowOf(grid, "AssessmentQuestionID", 8).Cells("Response")
                           ClickCellButton(f, "S")
                           DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSave").PerformClick()
                       Next
                   End Sub, False)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Dim samples = Query("SELECT s.Sample_Numeric FROM tblResponseQuestionSample s JOIN tblResponseHeader h ON h.ResponseID = s.ResponseID WHERE h.Response = @p0 ORDER BY s.ResponseSampleID", awb)
            ' 6.2 was the first sample and is deleted. The new 6.0 is stored after the two
            ' remaining ones, so ordering by ResponseSampleID gives 5.9, 7.1, 6.0.
            Assert.Equal({5.9, 7.1, 6.0}, samples.Rows.Cast(Of DataRow).Select(Function(r) Math.Round(CDbl(r(0)), 1)).ToArray())
        End Sub

        ''' <summary>Opens a new intake check (not started) in the host, as its menu row does.</summary>
        Private Shared Function OpenIntakeCheck(host As Form) As Form
            ' Opens the screen the way its menu row does, without starting the check. DoEvents
            ' lets it finish loading, and Single requires the host to have no other child.
            SystemGlobals.myForms.CustomAction = "AssessmentTypeID=1"
            SystemGlobals.myForms.Show("Lanvalor.QC.Mobile.exe", "frmAssessment", True)
            Application.DoEvents()
            Return host.MdiChildren.Single()
        End Function

        ''' <summary>
        ''' A supplier typed that is not in the supplier list: clicking another header row is refused once ("Select combo item."),
        ''' the supplier stays in edit with the text typed; the main window taking the focus back as the message closes (its
        ''' activation) does not ask again.
        ''' </summary>
        <Fact>
        Public Sub SupplierTypedOffTheList_LeavingItIsRefusedOnce()
            Dim asked As Integer
            QcSession.Dialogs.Answer(Function(d)
                                         ' Only the "Select combo item." message is answered and
                                         ' counted; any other dialog is declined.
                                         If TypeOf d IsNot frmMessageBox OrElse DialogDriver.TextOf(d) <> SystemGlobals.myResources.LookupResource("MSG_SelectComboItem") Then Return False
                                         asked += 1
                                         Return DialogDriver.Reply(d, DialogResult.OK)
                                     End Function)
            Dim kept = InHost(Function(host)
                                  Dim grid = DialogDriver.Ctl(Of UltraGrid)(OpenIntakeCheck(host), "gridHeader")
                                  Dim supplier = RowOf(grid, "AssessmentHeaderID", 1).Cells("Response")
                                  ' A single click opens the supplier cell's list editor, and the
                                  ' off-list text is then typed into it.
                                  DoubleClick(grid, supplier, 1)
                                  TypeIntoList(grid, "Fresh Farms")
                                  Dim wndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                                  ' A click on header row 2 tries to leave the supplier cell, and
                                  ' that must be refused.
                                  DoubleClick(grid, RowOf(grid, "AssessmentHeaderID", 2).Cells("Response"), 1)
                                  ' A WM_ACTIVATE with wParam 1 (activated) repeats what the main
                                  ' window receives when the message box closes. It must not ask a
                                  ' second time, so asked stays 1.
                                  wndProc.Invoke(host, {Message.Create(host.Handle, &H6, New IntPtr(1), IntPtr.Zero)})   ' WM_ACTIVATE
                                  Application.DoEvents()
                                  ' The refusal must leave the supplier cell active, still in
                                  ' edit, with the typed text.
                                  Return grid.ActiveCell Is supplier AndAlso supplier.IsInEditMode AndAlso supplier.Text = "Fresh Farms"
                              End Function, False)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.Equal(1, asked)
            Assert.True(kept, "the supplier is no longer in edit with its text")
        End Sub

        ''' <summary>
        ''' A supplier typed that is not in the supplier list, corrected by the cell's lookup button: the lookup opens with no
        ''' question, Greenfield Growers picked there replaces the typed text and is kept, with no question nor error.
        ''' </summary>
        <Fact>
        Public Sub SupplierTypedOffTheList_PickedFromTheCellsLookup_IsKeptWithNoQuestion()
            ' Errors after this baseline ID must be none: picking from the lookup may not log
            ' anything.
            Dim lastError = CInt(Query("SELECT COALESCE(MAX(ErrorLogID), 0) FROM tblErrorLog").Rows(0)(0))
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d IsNot frmComboPopup Then Return False
                                         Dim lookup = DialogDriver.Ctl(Of UltraGrid)(d, "gridLookup")
                                         ' The lookup row is chosen by its third cell's text, made
                                         ' the active cell, and the dialog is closed with its
                                         ' close button.
                                         lookup.ActiveCell = lookup.Rows.Cast(Of UltraGridRow).Single(Function(r) r.Cells(2).Text = "Greenfield Growers").Cells(2)
                                         DialogDriver.Ctl(Of Button)(d, "btnClose").PerformClick()
                                         Return True
                                     End Function)
            Dim shown = InHost(Function(host)
                                   Dim grid = DialogDriver.Ctl(Of UltraGrid)(OpenIntakeCheck(host), "gridHeader")
                                   Dim supplier = RowOf(grid, "AssessmentHeaderID", 1).Cells("Response")
                                   DoubleClick(grid, supplier, 1)
                                   TypeIntoList(grid, "Zeta")
                                   ' The last control in the cell's button strip is taken as the
                                   ' lookup popup button.
                                   Dim popup = grid.Controls.OfType(Of FlowLayoutPanel).Single().Controls.Cast(Of Control).Last()
                                   GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(popup, {EventArgs.Empty})
                                   Application.DoEvents()
                                   ' " in edit" is added if the cell is still editing, so the
                                   ' expected plain name shows that the pick was kept and the cell
                                   ' left edit mode.
                                   Return supplier.Text & If(supplier.IsInEditMode, " in edit", "")
                               End Function, False)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.Equal("Greenfield Growers", shown)
            Assert.Empty(Query("SELECT ErrorSource FROM tblErrorLog WHERE ErrorLogID > @p0", lastError).Rows)
        End Sub

        ''' <summary>
        ''' A fruit count typed out of its range (30; 18 to 24) is asked about once for the Return key, and once for a click on the
        ''' firmness row ("Correct it?", Yes): the main window taking the focus back as the message closes does not ask again; the
        ''' count stays in edit with the text typed, its editor focused for the correction.
        ''' </summary>
        <Fact>
        Public Sub CountTypedOutOfRange_LeavingItIsAskedOnce()
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            Dim asked As Integer
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d IsNot frmMessageBox OrElse DialogDriver.TextOf(d) <> SystemGlobals.myResources.LookupResource("MSG_ResponseNotInRange") Then Return False
                                         asked += 1
                                         Return DialogDriver.Reply(d, DialogResult.Yes)
                                     End Function)
            Dim seen = InHost(Function(host)
                                  Dim grid = DialogDriver.Ctl(Of UltraGrid)(QCMobileJobTests.StartIntakeCheck(host, awb), "gridAssessment")
                                  Dim count = RowOf(grid, "AssessmentQuestionID", 7).Cells("Response")
                                  ' A single click opens the count cell's editor; "30" is then
                                  ' typed into it, outside 18 to 24.
                                  DoubleClick(grid, count, 1)
                                  Dim editor = DirectCast(grid, DataGridView).EditingControl
                                  Dim wndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                                  For Each ch In "30"   ' WM_CHAR
                                      wndProc.Invoke(editor, {Message.Create(editor.Handle, &H102, New IntPtr(AscW(ch)), IntPtr.Zero)})
                                  Next
                                  Dim states As New List(Of String)
                                  ' After each attempt to leave, the main window's activation is
                                  ' repeated. The state is recorded as the number of questions so
                                  ' far plus the cell's edit state, text and focus. Underscores
                                  ' are dropped from the text, so only the typed digits are
                                  ' compared.
                                  Dim activated = Sub()
                                                      wndProc.Invoke(host, {Message.Create(host.Handle, &H6, New IntPtr(1), IntPtr.Zero)})   ' WM_ACTIVATE
                                                      Application.DoEvents()
                                                      states.Add(asked & If(grid.ActiveCell Is count AndAlso count.IsInEditMode, " in edit: " & count.Text.Replace("_", "") & If(editor.Focused, "", " unfocused"), " left"))
                                                  End Sub
                                  ' WM_KEYDOWN Return, through the key handling the message loop gives it first
                                  Dim key = Message.Create(editor.Handle, &H100, New IntPtr(Keys.Return), IntPtr.Zero)
                                  ' The key first goes to PreProcessControlMessage, as the message
                                  ' loop would give it. Only if that does not process it does the
                                  ' key reach WndProc.
                                  If editor.PreProcessControlMessage(key) <> PreProcessControlState.MessageProcessed Then wndProc.Invoke(editor, {key})
                                  activated()
                                  ' A click on the firmness row is the second attempt to leave,
                                  ' and it must ask once more.
                                  DoubleClick(grid, RowOf(grid, "AssessmentQuestionID", 8).Cells("Response"), 1)
                                  activated()
                                  Return states
                              End Function, False)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            ' One question after Return and one after the click; neither activation adds one. The
            ' count stays in edit, focused, with "30" each time.
            Assert.Equal({"1 in edit: 30", "2 in edit: 30"}, seen)
        End Sub

        ''' <summary>The country of origin (a system lookup question) and the ripeness stage (a custom lookup) typed from their lists are saved with the check as the items.</summary>
        <Fact>
        Public Sub CountryOfOriginAndRipeness_TypedFromTheirLists_AreSavedWithTheCheck()
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            QcSession.Dialogs.Answer(Function(d) TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveComplete") AndAlso DialogDriver.Reply(d, DialogResult.OK))
            InHost(Sub(host)
                       Dim f = QCMobileJobTests.StartIntakeCheck(host, awb)
                       ' Both answers are typed as prefixes of their list items, which TypeAnswer
                       ' selects with FindString.
                       TypeAnswer(f, 9, "Kenya")
                       TypeAnswer(f, 10, "Ripe")
                       DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSave").PerformClick()
                   End Sub, False)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Dim answers = Query("SELECT q.AssessmentQuestionID, q.Response, q.SourceID FROM tblResponseQuestion q JOIN tblResponseHeader h ON h.ResponseID = q.ResponseID WHERE h.Response = @p0 ORDER BY q.AssessmentQuestionID", awb)
            ' The query keeps unanswered questions too, so all ten question rows are counted. By
            ' question ID, rows 8 and 9 are the ninth and tenth questions, which hold the two
            ' answers with their list item IDs as SourceID.
            Assert.Equal(10, answers.Rows.Count)
            Assert.Equal("Kenya:1", answers.Rows(8)(1).ToString & ":" & answers.Rows(8)(2).ToString)
            Assert.Equal("Ripe:3", answers.Rows(9)(1).ToString & ":" & answers.Rows(9)(2).ToString)
        End Sub

        ''' <summary>A date typed into the packed date and cleared again is saved with no answer, not the date cleared.</summary>
        <Fact>
        Public Sub PackedDate_ClearedAgain_IsSavedWithNoAnswer()
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            QcSession.Dialogs.Answer(Function(d) TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveComplete") AndAlso DialogDriver.Reply(d, DialogResult.OK))
            InHost(Sub(host)
                       Dim f = QCMobileJobTests.StartIntakeCheck(host, awb)
                       Dim packed = RowOf(DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment"), "AssessmentQuestionID", 3).Cells("Response")
                       ' The date is set and then cleared, with DoEvents after each change, so the
                       ' screen handles each change on its own before the save.
                       packed.Value = New Date(2026, 3, 14)
                       Application.DoEvents()
                       packed.Value = DBNull.Value
                       Application.DoEvents()
                       DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSave").PerformClick()
                   End Sub, False)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Dim saved = Query("SELECT q.Response, q.Response_Date FROM tblResponseQuestion q JOIN tblResponseHeader h ON h.ResponseID = q.ResponseID WHERE h.Response = @p0 AND q.AssessmentQuestionID = 3", awb)
            ' Both the text and the date columns must be null, and a null value's ToString is
            ' empty.
            Assert.Equal({"", ""}, saved.Rows.Cast(Of DataRow).Single().ItemArray.Select(Function(v) v.ToString).ToArray())
        End Sub

        ''' <summary>A header field for a date and time is edited with a date and time picker, one for a time of day with a time picker.</summary>
        <Fact>
        Public Sub HeaderDateTimeAndTimeFields_AreEditedWithTheirOwnPickers()
            ' Two header rows are added for the data types under test. INSERT IGNORE tolerates
            ' rows left by an earlier run, and the Finally removes them.
            Query("INSERT IGNORE INTO tblAssessmentHeader (AssessmentHeaderID, AssessmentTypeID, HeaderText, DataTypeID, HeaderOrder) VALUES (9947, 1, 'Unloaded at', 4, 98), (9948, 1, 'Probe time', 5, 99)")
            Try
                QcSession.Dialogs.Answer(Function(d) False)
                Dim shown = InHost(Function(host)
                                       Dim grid = DialogDriver.Ctl(Of UltraGrid)(OpenIntakeCheck(host), "gridHeader")
                                       Dim dates = Globalization.CultureInfo.CurrentCulture.DateTimeFormat
                                       ' The expected formats are built from the current culture's
                                       ' short date and time patterns, so the test holds under any
                                       ' culture.
                                       Dim expected = {dates.ShortDatePattern & " " & dates.ShortTimePattern, dates.ShortTimePattern}
                                       ' Both arrays are returned from the UI thread and compared
                                       ' after the host is gone.
                                       Return {expected, PickerFormats(grid, "AssessmentHeaderID", 9947, 9948)}
                                   End Function, False)
                Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
                Assert.Equal(shown(0), shown(1))
            Finally
                Query("DELETE FROM tblAssessmentHeader WHERE AssessmentHeaderID IN (9947, 9948)")
            End Try
        End Sub

        ''' <summary>
        ''' On a label check, a question for a date and time is answered with a date and time picker, one for a time of day with
        ''' a time picker. Its questions are read through a label-check list made here (the database has none).
        ''' </summary>
        <Fact>
        Public Sub LabelCheckDateTimeAndTimeQuestions_AreAnsweredWithTheirOwnPickers()
            Query("IF OBJECT_ID('QRY_AssessmentQuestion_LabelCheck') IS NOT NULL DROP PROCEDURE QRY_AssessmentQuestion_LabelCheck")
            ' The procedure returns the two questions with every column the label-check grid
            ' reads; their data types are the same two as the header test uses.
            Query("CREATE PROCEDURE QRY_AssessmentQuestion_LabelCheck(AssessmentID INT) " &
                  "SELECT 9947 AS AssessmentQuestionID, 'Label printed at' AS Question, NULL AS Sys_Question, 4 AS DataTypeID, NULL AS DataLookupID, NULL AS CustomLookupID, " &
                  "NULL AS QuestionLevelID, NULL AS GuidanceID, NULL AS ShortGuidance, 0 AS ResponseRequired, NULL AS ResponseFormula, NULL AS ScoreFormula, NULL AS DataLookupDataTypeID " &
                  "UNION ALL SELECT 9948, 'Use-by time', NULL, 5, NULL, NULL, NULL, NULL, NULL, 0, NULL, NULL, NULL")
            Try
                QcSession.Dialogs.Answer(Function(d) False)
                Dim shown = InHost(Function(host)
                                       Dim f = OpenIntakeCheck(host)
                                       Dim instance = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
                                       ' The screen's private _assessmentFormat field is set to
                                       ' LabelCheck by reflection. The label-check tab is added
                                       ' and selected before FillLabelCheckGrid, so the filled
                                       ' grid is shown.
                                       GetType(frmAssessment).GetField("_assessmentFormat", instance).SetValue(f, SystemGlobals.eAssessmentFormat.LabelCheck)
                                       Dim tabs = DialogDriver.Ctl(Of TabControl)(f, "tbcAssessment")
                                       tabs.TabPages.Add(DialogDriver.Ctl(Of TabPage)(f, "tabLabelCheck"))
                                       tabs.SelectedIndex = tabs.TabPages.Count - 1
                                       GetType(frmAssessment).GetMethod("FillLabelCheckGrid", instance).Invoke(f, Nothing)
                                       Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridLabelCheck")
                                       Dim dates = Globalization.CultureInfo.CurrentCulture.DateTimeFormat
                                       Dim expected = {dates.ShortDatePattern & " " & dates.ShortTimePattern, dates.ShortTimePattern}
                                       Return {expected, PickerFormats(grid, "AssessmentQuestionID", 9947, 9948)}
                                   End Function, False)
                Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
                Assert.Equal(shown(0), shown(1))
            Finally
                Query("IF OBJECT_ID('QRY_AssessmentQuestion_LabelCheck') IS NOT NULL DROP PROCEDURE QRY_AssessmentQuestion_LabelCheck")
            End Try
        End Sub

        ''' <summary>The format of the picker that each given row's answer is edited with.</summary>
        Private Shared Function PickerFormats(grid As UltraGrid, idColumn As String, ParamArray ids As Integer()) As String()
            ' For each ID the row's answer cell is activated and put into edit mode. The editor is
            ' cast to DateTimePicker (the cast throws for any other editor), its CustomFormat is
            ' read, and edit mode is left before the next row. ToArray runs this while the grid is
            ' still open.
            Return ids.Select(Function(id)
                                  grid.ActiveCell = RowOf(grid, idColumn, id).Cells("Response")
                                  grid.PerformAction(UltraGridAction.EnterEditMode)
                                  Dim format = DirectCast(DirectCast(grid, DataGridView).EditingControl, DateTimePicker).CustomFormat
                                  grid.PerformAction(UltraGridAction.ExitEditMode)
                                  Return format
                              End Function).ToArray()
        End Function

        ''' <summary>The supplier's lookup popup (its cell button) shows a picture on each of its five buttons.</summary>
        <Fact>
        Public Sub SupplierLookupPopup_ItsButtonsShowTheirPictures()
            Dim blank As New List(Of String), shown As Boolean
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d IsNot frmComboPopup Then Return False
                                         shown = True
                                         ' A button counts as blank when it has no caption and
                                         ' either no bitmap or only fully transparent pixels.
                                         ' Pixel index i maps to x = i Mod width and y = i \
                                         ' width; for example, width 16 and i 35 give (3, 2).
                                         For Each b In {"btnFirst", "btnPrevious", "btnNext", "btnLast", "btnClose"}.Select(Function(n) DialogDriver.Ctl(Of Button)(d, n))
                                             Dim img = TryCast(b.Image, Drawing.Bitmap)
                                             If b.Text = "" AndAlso (img Is Nothing OrElse Not Enumerable.Range(0, img.Width * img.Height).Any(Function(i) img.GetPixel(i Mod img.Width, i \ img.Width).A > 0)) Then blank.Add(b.Name)
                                         Next
                                         ' The popup is cancelled once its five buttons have been
                                         ' checked.
                                         Return DialogDriver.Reply(d, DialogResult.Cancel)
                                     End Function)
            InHost(Sub(host)
                       Dim grid = DialogDriver.Ctl(Of UltraGrid)(OpenIntakeCheck(host), "gridHeader")
                       ' The supplier cell is made active, so its button strip is shown; the
                       ' strip's last control is the popup button.
                       grid.ActiveCell = RowOf(grid, "AssessmentHeaderID", 1).Cells("Response")
                       Dim popup = grid.Controls.OfType(Of FlowLayoutPanel).Single().Controls.Cast(Of Control).Last()
                       GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(popup, {EventArgs.Empty})
                   End Sub, False)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.True(shown, "no lookup popup")
            Assert.Empty(blank)
        End Sub

        ''' <summary>A text footer answer of a new check is saved as the inspector typed it.</summary>
        <Fact>
        Public Sub FooterTextAnswer_IsSavedAsTyped()
            Query("INSERT IGNORE INTO tblAssessmentFooter (AssessmentFooterID, AssessmentTypeID, FooterText, DataTypeID, FooterOrder) VALUES (9945, 1, 'Loader remarks', 1, 99)")
            ' A random ID from a high range keeps the footer row clear of other responses; it is
            ' deleted in the Finally.
            Dim responseId = New Random().Next(900000000, 999999999)
            Try
                Dim saved = QcSession.Run(Function()
                                              ' The footer is saved through clsResponse with no
                                              ' screen open: the footer table is fetched, the
                                              ' answer is set on the added row, and it is saved
                                              ' with no multi-select rows.
                                              Dim response As New clsResponse(SystemGlobals.myUser.UserID) With {.AssessmentTypeID = 1}
                                              Dim footers = response.GetAssessmentFooter()
                                              footers.Select("AssessmentFooterID = 9945")(0)("Response") = "Pallet 3 wet"
                                              response.ResponseID = responseId
                                              Return response.SaveResponseFooter(footers, Nothing)
                                          End Function)
                Assert.True(saved)
                Assert.Equal("Pallet 3 wet", Query("SELECT Response FROM tblResponseFooter WHERE ResponseID = @p0 AND AssessmentFooterID = 9945", responseId).Rows(0)(0).ToString())
            Finally
                Query("DELETE FROM tblResponseFooter WHERE ResponseID = @p0", responseId)
                Query("DELETE FROM tblAssessmentFooter WHERE AssessmentFooterID = 9945")
            End Try
        End Sub

        ''' <summary>A header answer (two suppliers picked) and a footer answer (one picked) of a new check, whose multi-select
        ''' rows the database does not save (SAVE_ResponseHeaderMulti and SAVE_ResponseFooterMulti, made here, give them no ID):
        ''' the answers are saved, but each save reports the failure, so the check is not said to be saved.</summary>
        <Fact>
        Public Sub MultiSelectRowsNotSaved_TheHeaderAndFooterSavesFail()
            Query("IF OBJECT_ID('SAVE_ResponseHeaderMulti') IS NOT NULL DROP PROCEDURE SAVE_ResponseHeaderMulti")
            ' Both replacement save procedures return 0 for every row, so no multi-select row
            ' receives an ID.
            Query("CREATE PROCEDURE SAVE_ResponseHeaderMulti(ResponseHeaderMultiID INT, ResponseHeaderID INT, Multi_SourceID INT, Multi_Text VARCHAR(500)) SELECT 0")
            Query("IF OBJECT_ID('SAVE_ResponseFooterMulti') IS NOT NULL DROP PROCEDURE SAVE_ResponseFooterMulti")
            Query("CREATE PROCEDURE SAVE_ResponseFooterMulti(ResponseFooterMultiID INT, ResponseFooterID INT, Multi_SourceID INT, Multi_Text VARCHAR(500)) SELECT 0")
            ' A lookup footer row is added, so the footer save also has a multi-select pick to
            ' store.
            Query("INSERT IGNORE INTO tblAssessmentFooter (AssessmentFooterID, AssessmentTypeID, FooterText, DataTypeID, DataLookupID, FooterOrder) VALUES (9946, 1, 'Suppliers on the trailer', 9, 1, 99)")
            Dim responseId = New Random().Next(900000000, 999999999)
            Try
                Dim saved = QcSession.Run(Function()
                                              Dim response As New clsResponse(SystemGlobals.myUser.UserID) With {.AssessmentTypeID = 1, .ResponseID = responseId}
                                              Dim headers = response.GetAssessmentHeader(0, False)
                                              Dim supplier = headers.Select("AssessmentHeaderID = 1")(0)
                                              ' Allowing multiple selection on the supplier header
                                              ' means its picks are saved as multi-select rows.
                                              supplier("AllowMultiSelect") = True
                                              supplier("Response") = "Flamingo Farms Kenya + Greenfield Growers"     ' as the popup sets several picks
                                              supplier("ResponseText") = supplier("Response")
                                              Dim footers = response.GetAssessmentFooter()
                                              Dim trailer = footers.Select("AssessmentFooterID = 9946")(0)
                                              trailer("Response") = 1                                                 ' and a single one
                                              trailer("ResponseText") = "Flamingo Farms Kenya"
                                              ' Two picked suppliers go with header 1 and one with
                                              ' footer 9946, in the shape Picked builds.
                                              Return {response.SaveResponseHeader(headers, Picked("ResponseHeaderMultiID", "ResponseHeaderID", "AssessmentHeaderID", 1, 1, 2)),
                                                      response.SaveResponseFooter(footers, Picked("ResponseFooterMultiID", "ResponseFooterID", "AssessmentFooterID", 9946, 1))}
                                          End Function)
                ' Each save must report failure because its multi-select rows got no ID.
                Assert.Equal({False, False}, saved)
                ' The answer rows themselves are still written, with the texts set above.
                Assert.Equal({"Flamingo Farms Kenya + Greenfield Growers", "Flamingo Farms Kenya"},
                             {Query("SELECT Response FROM tblResponseHeader WHERE ResponseID = @p0 AND AssessmentHeaderID = 1", responseId).Rows(0)(0).ToString(),
                              Query("SELECT Response FROM tblResponseFooter WHERE ResponseID = @p0 AND AssessmentFooterID = 9946", responseId).Rows(0)(0).ToString()})
            Finally
                ' The Finally drops both procedures and deletes the test's rows, even if an
                ' assertion failed.
                Query("IF OBJECT_ID('SAVE_ResponseHeaderMulti') IS NOT NULL DROP PROCEDURE SAVE_ResponseHeaderMulti")
                Query("IF OBJECT_ID('SAVE_ResponseFooterMulti') IS NOT NULL DROP PROCEDURE SAVE_ResponseFooterMulti")
                Query("DELETE FROM tblResponseHeader WHERE ResponseID = @p0", responseId)
                Query("DELETE FROM tblResponseFooter WHERE ResponseID = @p0", responseId)
                Query("DELETE FROM tblAssessmentFooter WHERE AssessmentFooterID = 9946")
            End Try
        End Sub

        ''' <summary>The multi-select rows of the suppliers picked for one header or footer answer, as the lookup popup adds them.</summary>
        Private Shared Function Picked(idColumn As String, parentColumn As String, answerColumn As String, answerId As Integer, ParamArray supplierIds As Integer()) As DataTable
            ' Builds the multi-select rows for one answer. The row's own ID and its parent ID are
            ' left null, as new rows that the save must fill. Each row carries the answer's ID,
            ' the supplier's ID, and its display text: supplier 1 gets the first supplier's name
            ' and any other ID gets the second's.
            Dim rows As New DataTable
            rows.Columns.Add(idColumn, GetType(Integer))
            rows.Columns.Add(parentColumn, GetType(Integer))
            rows.Columns.Add(answerColumn, GetType(Integer))
            rows.Columns.Add("Multi_SourceID", GetType(Integer))
            rows.Columns.Add("Multi_Text", GetType(String))
            For Each id In supplierIds
                rows.Rows.Add(DBNull.Value, DBNull.Value, answerId, id, If(id = 1, "Flamingo Farms Kenya", "Greenfield Growers"))
            Next
            Return rows
        End Function

        ''' <summary>A fruit count of one digit (9; 18 to 24) is out of its range too: leaving it asks.</summary>
        <Fact>
        Public Sub CountOfOneDigitOutOfRange_IsAsked()
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            Dim asked As Integer
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d IsNot frmMessageBox OrElse DialogDriver.TextOf(d) <> SystemGlobals.myResources.LookupResource("MSG_ResponseNotInRange") Then Return False
                                         asked += 1
                                         Return DialogDriver.Reply(d, DialogResult.No)
                                     End Function)
            ' A single digit, 9, is below 18. TypeAnswer moves to the next row, which leaves the
            ' cell and raises the question; the handler answers No.
            InHost(Sub(host) TypeAnswer(QCMobileJobTests.StartIntakeCheck(host, awb), 7, "9"), False)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            ' The question must be asked exactly once for the one attempt to leave.
            Assert.Equal(1, asked)
        End Sub

    End Class

End Namespace

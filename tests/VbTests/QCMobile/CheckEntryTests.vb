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
            grid.ActiveCell = grid.Rows.Cast(Of UltraGridRow).Single(Function(r) CInt(r.Cells("AssessmentQuestionID").Value) = questionId).Cells("Response")
            grid.PerformAction(UltraGridAction.EnterEditMode)
            Dim editor = DirectCast(grid, DataGridView).EditingControl
            If TypeOf editor Is ComboBox Then
                Dim list = DirectCast(editor, ComboBox)
                list.SelectedIndex = list.FindString(typed)
            Else
                Dim box = DirectCast(editor, TextBox)
                Dim onKeyPress = GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                For Each ch In typed
                    Dim key As New KeyPressEventArgs(ch)
                    onKeyPress.Invoke(box, {key})
                    If Not key.Handled Then box.SelectedText = ch
                Next
            End If
            Application.DoEvents()
            grid.PerformAction(UltraGridAction.NextRow)
            Application.DoEvents()
        End Sub

        ''' <summary>Clicks a button the answer cell shows beside its editor (by its caption).</summary>
        Private Shared Sub ClickCellButton(f As Form, caption As String)
            Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment")
            Dim strip = grid.Controls.OfType(Of FlowLayoutPanel).Single()
            Dim button = strip.Controls.Cast(Of Control).Single(Function(c) c.Text = caption)
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(button, {EventArgs.Empty})
        End Sub

        Private Shared Function QuestionRow(f As Form, questionId As Integer) As DataRow
            Return DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment").DataSource, DataTable).Select("AssessmentQuestionID = " & questionId)(0)
        End Function

        <Fact>
        Public Sub TypedAnswers_ACountOutOfSpecIsWarnedAndFlaggedRed_TheCheckIsSavedWithItsSamples()
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            Dim warned As Boolean
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d Is frmSamplesDialog Then
                                             ' Three fruit pressed and keyed in: 6.2, 5.9 and 7.1 kgf.
                                             Dim box = DialogDriver.Ctl(Of NumericUpDown)(d, "numSample")
                                             For Each v In {6.2D, 5.9D, 7.1D}
                                                 box.Value = v
                                                 GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(box, {New KeyEventArgs(Keys.Enter)})
                                             Next
                                             DialogDriver.Ctl(Of Button)(d, "btnEnterSummary").PerformClick()
                                             Return True
                                         End If
                                         If TypeOf d IsNot frmMessageBox Then Return False
                                         ' 12 fruit is outside 18 to 24: the user keeps it.
                                         If DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_ResponseNotInRange") Then warned = True : Return DialogDriver.Reply(d, DialogResult.No)
                                         Return DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveComplete") AndAlso DialogDriver.Reply(d, DialogResult.OK)
                                     End Function)
            Dim shown = QcSession.Run(Function()
                                          Dim host As New Form With {.IsMdiContainer = True}
                                          host.Show()
                                          SystemGlobals.myForms.SetMDIForm(host)
                                          Try
                                              Dim f = QCMobileJobTests.StartIntakeCheck(host, awb)
                                              TypeAnswer(f, 1, "AVO-7781")
                                              TypeAnswer(f, 2, "Y")
                                              TypeAnswer(f, 7, "12")
                                              ' The firmness question's samples button (S) opens its samples.
                                              Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment")
                                              grid.ActiveCell = grid.Rows.Cast(Of UltraGridRow).Single(Function(r) CInt(r.Cells("AssessmentQuestionID").Value) = 8).Cells("Response")
                                              ClickCellButton(f, "S")
                                              Dim countCell = grid.Rows.Cast(Of UltraGridRow).Single(Function(r) CInt(r.Cells("AssessmentQuestionID").Value) = 7).Cells("Response")
                                              Dim seen = {QuestionRow(f, 1)("Recommended_QAFlagID").ToString, QuestionRow(f, 2)("Recommended_QAFlagID").ToString,
                                                          QuestionRow(f, 7)("Recommended_QAFlagID").ToString, countCell.Text,
                                                          CStr(countCell.Appearance.BackColor = SystemGlobals.QAFlagColour(eQAFlag.Red)), QuestionRow(f, 8)("Response").ToString}
                                              DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSave").PerformClick()
                                              Return seen
                                          Finally
                                              host.Dispose()
                                          End Try
                                      End Function)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.True(warned, "out of range warning; seen: " & String.Join("; ", QcSession.Dialogs.Seen))
            ' On screen: label and packaging green, the count red (its cell in red), the firmness the samples' average.
            Assert.Equal({"1", "1", "3", "12", "True"}, shown.Take(5).ToArray())
            Assert.Equal(6.4, Math.Round(CDbl(shown(5)), 2))
            Dim responseId = Query("SELECT ResponseID FROM tblResponseHeader WHERE Response = @p0", awb).Rows(0)(0)
            Dim answers = Query("SELECT AssessmentQuestionID, Response, QAFlagID FROM tblResponseQuestion WHERE ResponseID = @p0 AND Response IS NOT NULL ORDER BY AssessmentQuestionID", responseId)
            Assert.Equal({"1:AVO-7781:1", "2:Yes:1", "7:12:3", "8:6.4:"}, answers.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & ":" & If(IsNumeric(r(1)), CDec(r(1)).ToString("0.##", Globalization.CultureInfo.InvariantCulture), r(1).ToString) & ":" & r(2).ToString).ToArray())
            Dim samples = Query("SELECT Sample_Numeric FROM tblResponseQuestionSample WHERE ResponseID = @p0 AND AssessmentQuestionID = 8 ORDER BY ResponseSampleID", responseId)
            Assert.Equal({6.2, 5.9, 7.1}, samples.Rows.Cast(Of DataRow).Select(Function(r) Math.Round(CDbl(r(0)), 1)).ToArray())
        End Sub

        <Fact>
        Public Sub ReadingButton_ClickedWhileTheAnswerIsEdited_AsksTheTestersDriverForTheReading()
            Dim awb = "176-" & New Random().Next(10000000, 99999999).ToString
            Dim lastError = CInt(Query("SELECT COALESCE(MAX(ErrorLogID), 0) FROM tblErrorLog").Rows(0)(0))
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
            Assert.DoesNotContain(logged, Function(e) e.StartsWith("clsInstrument") OrElse e.StartsWith("frmAssessment"))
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
                                      TypeAnswer(f, 7, "20")
                                      DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnComplete").PerformClick()
                                      ' The screen goes to the answer left empty.
                                      activeQuestion = CInt(DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment").ActiveRow.Cells("AssessmentQuestionID").Value)
                                      For Each c In host.MdiChildren : c.Close() : Next
                                  Finally
                                      host.Dispose()
                                  End Try
                              End Sub)
                Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
                Assert.True(refused, "blank answer message; seen: " & String.Join("; ", QcSession.Dialogs.Seen))
                Assert.Equal(2, activeQuestion)
                Assert.Equal(0, Query("SELECT ResponseID FROM tblResponseHeader WHERE Response = @p0", awb).Rows.Count)
            Finally
                Query("UPDATE tblAssessmentQuestion SET ResponseRequired = 0 WHERE AssessmentQuestionID = 2")
            End Try
        End Sub

    End Class

End Namespace

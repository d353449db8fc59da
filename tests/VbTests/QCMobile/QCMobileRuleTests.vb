Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Mobile
Imports VbTests.QCCommon
Imports Xunit

Namespace QCMobile

    ''' <summary>The rules QC Mobile's answers rest on: sample limits and formulas, sample counts, the number pad's input.</summary>
    Public Class QCMobileRuleTests
        Inherits MobileTest

        ''' <summary>Types each sample into the samples dialog (number box, Enter) and returns each sample's flag.</summary>
        Private Shared Function EnterSamples(f As frmSamplesDialog, ParamArray values As Decimal()) As Integer()
            Dim box = DialogDriver.Ctl(Of NumericUpDown)(f, "numSample")
            Dim onKeyUp = GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            Dim grid = DialogDriver.Ctl(Of Infragistics.Win.UltraWinGrid.UltraGrid)(f, "gridSamples")
            Dim flags As New List(Of Integer)
            For Each v In values
                box.Value = v
                onKeyUp.Invoke(box, {New KeyEventArgs(Keys.Enter)})
                Dim flag = grid.Rows(grid.Rows.Count - 1).Cells("Recommended_QAFlagID").Value
                flags.Add(If(IsDBNull(flag), 0, CInt(flag)))
            Next
            Return flags.ToArray()
        End Function

        <Fact>
        Public Sub SampleLimits_FirstLimitHeldGivesItsFlag_OutsideTheGreenLimitsIsRed()
            QcSession.Dialogs.Answer(Function(d) False)
            Dim flags = QcSession.Run(Function()
                                          Using f = QCMobileJobTests.SamplesDialog()
                                              f.Show()
                                              ' Firmness: green 4 to 9 kgf, amber 3 to 4 kgf (a limit value meets both: green, the first).
                                              Return EnterSamples(f, 4, 3.2D, 2.5D, 9.5D, 7)
                                          End Using
                                      End Function)
            Assert.Equal({1, 2, 3, 3, 1}, flags)
        End Sub

        ''' <summary>A sample typed into the number box's text (where Mono's NumericUpDown takes the keys) and Enter is added to the list.</summary>
        <Fact>
        Public Sub SampleTypedIntoTheNumberBox_EnterAddsItToTheList()
            QcSession.Dialogs.Answer(Function(d) False)
            Dim listed = QcSession.Run(Function()
                                           Using f = QCMobileJobTests.SamplesDialog()
                                               f.Show()
                                               Dim text = DialogDriver.Ctl(Of NumericUpDown)(f, "numSample").Controls.OfType(Of TextBox).Single()
                                               text.Text = "6.2"
                                               GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(text, {New KeyEventArgs(Keys.Enter)})
                                               Return f.SamplesDataTable.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("Sample_Numeric"))).ToArray()
                                           End Using
                                       End Function)
            Assert.Equal({6.2}, listed)
        End Sub

        <Fact>
        Public Sub SampleLimits_FormulaLimitsReadOtherAnswersAndTheHeader()
            ' A question whose samples must lie between a quarter of question 7's answer and the header's received
            ' quantity / 24 (with answer 20 and header 240: 5 to 10 kgf).
            Query("INSERT INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, HasSamples, MinSampleCount, SampleSummaryID) VALUES (90, 1, 'Firmness by formula', 8, 1, 1, 4)")
            Query("INSERT INTO tblAssessmentSampleConstraint (AssessmentQuestionID, SampleConstraint_Formula_Min, SampleConstraint_Formula_Max, QAFlagID) VALUES (90, '[Response(7)] / 4', '[Header(4)] / 24', 1)")
            Try
                QcSession.Dialogs.Answer(Function(d) False)
                Dim flags = QcSession.Run(Function()
                                              Using f = QCMobileJobTests.SamplesDialog()
                                                  f.AssessmentQuestionID = 90
                                                  f.QuestionResponsesDataTable.Rows.Add(90, Nothing, Nothing, Nothing, Nothing)
                                                  f.Show()
                                                  Return EnterSamples(f, 4.5D, 6, 10.5D)
                                              End Using
                                          End Function)
                Assert.Equal({3, 1, 3}, flags)
            Finally
                Query("DELETE FROM tblAssessmentSampleConstraint WHERE AssessmentQuestionID = 90")
                Query("DELETE FROM tblAssessmentQuestion WHERE AssessmentQuestionID = 90")
            End Try
        End Sub

        <Fact>
        Public Sub Samples_FewerThanTheMinimumAreRefused_EnoughGiveTheirAverage()
            Dim refused As Boolean = False
            QcSession.Dialogs.Answer(Function(d)
                                         refused = TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_MinSampleCount").Replace("{MINCOUNT}", "3")
                                         Return refused AndAlso DialogDriver.Reply(d, DialogResult.OK)
                                     End Function)
            Dim result = QcSession.Run(Function()
                                           Using f = QCMobileJobTests.SamplesDialog()
                                               f.Show()
                                               EnterSamples(f, 5, 6)
                                               DialogDriver.Ctl(Of Button)(f, "btnEnterSummary").PerformClick()
                                               Application.DoEvents()
                                               Dim afterTwo = f.DialogResult
                                               EnterSamples(f, 8)
                                               DialogDriver.Ctl(Of Button)(f, "btnEnterSummary").PerformClick()
                                               Return Tuple.Create(afterTwo, f.DialogResult, f.ReturnValue)
                                           End Using
                                       End Function)
            Assert.True(refused, "minimum sample count message; seen: " & String.Join("; ", QcSession.Dialogs.Seen))
            Assert.NotEqual(DialogResult.OK, result.Item1)
            Assert.Equal(DialogResult.OK, result.Item2)
            Assert.Equal(Math.Round(19 / 3, 2), Math.Round(CDbl(result.Item3), 2))
        End Sub

        <Fact>
        Public Sub QAFlag_AnswersWithinTheirLimitsAreGreen_FailedAnswersAreRed_TheirPointsMakeTheCheckRed()
            ' The damaged packaging's corrective action is not logged here (Close); closing the check unsaved: "Save changes?" No.
            QcSession.Dialogs.Answer(Function(d) (TypeOf d Is frmLogCorrectiveAction AndAlso DialogDriver.Reply(d, DialogResult.Cancel)) OrElse
                                         (TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveChanges") AndAlso DialogDriver.Reply(d, DialogResult.No)))
            Dim seen = QcSession.Run(Function()
                                         Dim host As New Form With {.IsMdiContainer = True}
                                         host.Show()
                                         SystemGlobals.myForms.SetMDIForm(host)
                                         Try
                                             Dim f = QCMobileJobTests.StartIntakeCheck(host, "176-00000001")
                                             Dim flagOf = Function(q As Integer) DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment").DataSource, DataTable).Select("AssessmentQuestionID = " & q)(0)("Recommended_QAFlagID").ToString
                                             ' Pallet label must start AVO, packaging must be intact (the green "pass" limits).
                                             QCMobileJobTests.Answer(f, 1, "avo-0042") : QCMobileJobTests.Answer(f, 2, 1)
                                             Dim good = {flagOf(1), flagOf(2), DialogDriver.Ctl(Of TextBox)(f, "txtQAScore").Text, CStr(DialogDriver.Ctl(Of RadioButton)(f, "radQAGreen").Checked)}
                                             ' A label missing its "pass" limit is red (no points); damaged packaging is red and loses 50 points.
                                             QCMobileJobTests.Answer(f, 1, "XYZ-0042") : QCMobileJobTests.Answer(f, 2, 0)
                                             Return good.Concat({flagOf(1), flagOf(2), DialogDriver.Ctl(Of TextBox)(f, "txtQAScore").Text, CStr(DialogDriver.Ctl(Of RadioButton)(f, "radQARed").Checked)}).ToArray()
                                         Finally
                                             For Each c In host.MdiChildren : c.Close() : Next
                                             host.Dispose()
                                         End Try
                                     End Function)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.Equal({"1", "1", "100", "True", "3", "3", "50", "True"}, seen)
        End Sub

        <Fact>
        Public Sub NumberPad_DropsALeadingZero_PrefixesOneMinus_RefusesADecimalPointWhenWholeNumbers()
            QcSession.Dialogs.Answer(Function(d) False)
            Dim texts = QcSession.Run(Function()
                                          Using f As New frmNumberPad With {.AllowDecimal = False}
                                              f.Show()
                                              Dim press = Sub(keys As String())
                                                              For Each k In keys
                                                                  DialogDriver.Ctl(Of Button)(f, k).PerformClick()
                                                              Next
                                                          End Sub
                                              press({"btn_0", "btn_7"})
                                              Dim first = f.txtValue.Text
                                              Dim onKeyUp = GetType(Form).GetMethod("OnKeyUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                                              onKeyUp.Invoke(f, {New KeyEventArgs(Keys.OemMinus)})
                                              onKeyUp.Invoke(f, {New KeyEventArgs(Keys.OemMinus)})
                                              onKeyUp.Invoke(f, {New KeyEventArgs(Keys.OemPeriod)})
                                              Return {first, f.txtValue.Text, CStr(DialogDriver.Ctl(Of Button)(f, "btn_DP").Enabled)}
                                          End Using
                                      End Function)
            Assert.Equal({"7", "-7", "False"}, texts)
        End Sub

        <Fact>
        Public Sub SampleLimits_ANumericLimitBrokenWithinTheFormulaMinimum_IsRed()
            ' Green from 5 to 10 kgf, and at least a quarter of question 7's answer (20: 5 kgf).
            Query("INSERT INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, HasSamples, MinSampleCount, SampleSummaryID) VALUES (91, 1, 'Firmness by limit and formula', 8, 1, 1, 4)")
            Query("INSERT INTO tblAssessmentSampleConstraint (AssessmentQuestionID, SampleConstraint_Numeric_Min, SampleConstraint_Numeric_Max, SampleConstraint_Formula_Min, QAFlagID) VALUES (91, 5, 10, '[Response(7)] / 4', 1)")
            Try
                QcSession.Dialogs.Answer(Function(d) False)
                Dim flags = QcSession.Run(Function()
                                              Using f = QCMobileJobTests.SamplesDialog()
                                                  f.AssessmentQuestionID = 91
                                                  f.QuestionResponsesDataTable.Rows.Add(91, Nothing, Nothing, Nothing, Nothing)
                                                  f.Show()
                                                  Return EnterSamples(f, 6, 12)
                                              End Using
                                          End Function)
                Assert.Equal({1, 3}, flags)
            Finally
                Query("DELETE FROM tblAssessmentSampleConstraint WHERE AssessmentQuestionID = 91")
                Query("DELETE FROM tblAssessmentQuestion WHERE AssessmentQuestionID = 91")
            End Try
        End Sub

    End Class

End Namespace

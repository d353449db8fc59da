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
            ' Looks up the number box and the samples grid once, before the loop. Each sample is
            ' set on the box and then Enter is raised on it. After each Enter, the flag is read
            ' from the grid's last row. This relies on every Enter appending exactly one row;
            ' otherwise the previous sample's flag would be read again.
            Dim box = DialogDriver.Ctl(Of NumericUpDown)(f, "numSample")
            ' OnKeyUp is protected, so it is reached through reflection. Invoke dispatches
            ' virtually, so any override in the control runs, and the base implementation raises
            ' KeyUp to its handlers, just as a real key press would.
            Dim onKeyUp = GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            Dim grid = DialogDriver.Ctl(Of Infragistics.Win.UltraWinGrid.UltraGrid)(f, "gridSamples")
            Dim flags As New List(Of Integer)
            For Each v In values
                box.Value = v
                onKeyUp.Invoke(box, {New KeyEventArgs(Keys.Enter)})
                ' A grid index of Count - 1 is the row the Enter just added. An empty grid at this
                ' point would make the index -1 and throw.
                Dim flag = grid.Rows(grid.Rows.Count - 1).Cells("Recommended_QAFlagID").Value
                ' A sample that meets no limit has a DBNull flag, which is recorded as 0 so the
                ' result stays a plain Integer array.
                flags.Add(If(IsDBNull(flag), 0, CInt(flag)))
            Next
            ' The array keeps the order the samples were typed in, so assertions can compare it
            ' position by position.
            Return flags.ToArray()
        End Function

        ''' <summary>
        ''' Five samples against the fixture's firmness limits, covering a value on a shared
        ''' boundary, one in amber, and one each below and above the green range.
        ''' </summary>
        <Fact>
        Public Sub SampleLimits_FirstLimitHeldGivesItsFlag_OutsideTheGreenLimitsIsRed()
            ' The handler returns False for every dialog, so this test answers no message box
            ' itself; none is expected while the samples are entered.
            QcSession.Dialogs.Answer(Function(d) False)
            ' QcSession.Run runs the lambda and hands its return value back to the test, here the
            ' array of flags.
            Dim flags = QcSession.Run(Function()
                                          ' The Using block disposes the dialog even when entering
                                          ' a sample throws.
                                          Using f = QCMobileJobTests.SamplesDialog()
                                              ' The dialog is shown before any input is sent, so
                                              ' its controls exist and its load-time setup has
                                              ' run.
                                              f.Show()
                                              ' Firmness: green 4 to 9 kgf, amber 3 to 4 kgf (a limit value meets both: green, the first).
                                              Return EnterSamples(f, 4, 3.2D, 2.5D, 9.5D, 7)
                                          End Using
                                      End Function)
            ' Traced through the limits: 4 sits on both ranges and takes green (1), the first
            ' match. 3.2 is only in amber (2). 2.5 is below both ranges and 9.5 is above green's
            ' 9, so both are red (3). 7 is green (1).
            Assert.Equal({1, 2, 3, 3, 1}, flags)
        End Sub

        ''' <summary>A sample typed into the number box's text (where Mono's NumericUpDown takes the keys) and Enter is added to the list.</summary>
        <Fact>
        Public Sub SampleTypedIntoTheNumberBox_EnterAddsItToTheList()
            ' No message box is expected here either, so every dialog is declined.
            QcSession.Dialogs.Answer(Function(d) False)
            Dim listed = QcSession.Run(Function()
                                           Using f = QCMobileJobTests.SamplesDialog()
                                               f.Show()
                                               ' Single() finds the one TextBox inside the
                                               ' NumericUpDown and throws if there are none or
                                               ' several. The text and key are sent to that inner
                                               ' box, not to the NumericUpDown.
                                               Dim text = DialogDriver.Ctl(Of NumericUpDown)(f, "numSample").Controls.OfType(Of TextBox).Single()
                                               ' The value goes in as text rather than through
                                               ' Value, so it is parsed the way a typed entry would
                                               ' be.
                                               text.Text = "6.2"
                                               ' Enter is raised on the inner TextBox, the control
                                               ' that holds the typed text.
                                               GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(text, {New KeyEventArgs(Keys.Enter)})
                                               ' The dialog's own data table is read instead of the
                                               ' grid, so the assertion checks the stored
                                               ' Sample_Numeric values in row order.
                                               Return f.SamplesDataTable.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("Sample_Numeric"))).ToArray()
                                           End Using
                                       End Function)
            ' Exactly one row holding 6.2 shows the typed text was parsed and stored once.
            Assert.Equal({6.2}, listed)
        End Sub

        ''' <summary>
        ''' Adds a temporary question 90 whose only limit is made of two formulas, then checks the
        ''' flags of samples on each side of them.
        ''' </summary>
        <Fact>
        Public Sub SampleLimits_FormulaLimitsReadOtherAnswersAndTheHeader()
            ' A question whose samples must lie between a quarter of question 7's answer and the header's received
            ' quantity / 24 (with answer 20 and header 240: 5 to 10 kgf).
            Query("INSERT INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, HasSamples, MinSampleCount, SampleSummaryID) VALUES (90, 1, 'Firmness by formula', 8, 1, 1, 4)")
            ' The constraint row gives only formula bounds and flag 1; its numeric columns stay
            ' empty.
            Query("INSERT INTO tblAssessmentSampleConstraint (AssessmentQuestionID, SampleConstraint_Formula_Min, SampleConstraint_Formula_Max, QAFlagID) VALUES (90, '[Response(7)] / 4', '[Header(4)] / 24', 1)")
            ' The inserts come before Try, so the Finally cleanup runs only once both rows exist.
            Try
                QcSession.Dialogs.Answer(Function(d) False)
                Dim flags = QcSession.Run(Function()
                                              Using f = QCMobileJobTests.SamplesDialog()
                                                  ' The question ID is set before Show, so the dialog
                                                  ' loads question 90's limits instead of the
                                                  ' fixture's default.
                                                  f.AssessmentQuestionID = 90
                                                  ' Adds a response row keyed to question 90, with its
                                                  ' other four values empty, to the dialog's responses
                                                  ' table before it is shown.
                                                  f.QuestionResponsesDataTable.Rows.Add(90, Nothing, Nothing, Nothing, Nothing)
                                                  f.Show()
                                                  ' The samples fall below, inside and above the 5 to
                                                  ' 10 range that the formulas give.
                                                  Return EnterSamples(f, 4.5D, 6, 10.5D)
                                              End Using
                                          End Function)
                ' 20 / 4 = 5 and 240 / 24 = 10. So 4.5 is under the minimum (3), 6 lies within
                ' (1), and 10.5 is over the maximum (3).
                Assert.Equal({3, 1, 3}, flags)
            Finally
                ' Finally runs even when the assertion fails, so the two rows added for question
                ' 90 are removed either way. The constraint row is removed before its question
                ' row.
                Query("DELETE FROM tblAssessmentSampleConstraint WHERE AssessmentQuestionID = 90")
                Query("DELETE FROM tblAssessmentQuestion WHERE AssessmentQuestionID = 90")
            End Try
        End Sub

        ''' <summary>
        ''' The fixture's minimum count of three: the summary button is pressed after two samples
        ''' and again after a third.
        ''' </summary>
        <Fact>
        Public Sub Samples_FewerThanTheMinimumAreRefused_EnoughGiveTheirAverage()
            ' Set by the dialog handler below and read after the run, to prove the minimum-count
            ' message appeared.
            Dim refused As Boolean = False
            ' Every call overwrites refused, so it holds the result for the latest dialog seen.
            ' Only the minimum-count message, with {MINCOUNT} replaced by 3, is answered OK. Any
            ' other dialog returns False and is left unanswered by this handler.
            QcSession.Dialogs.Answer(Function(d)
                                         refused = TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_MinSampleCount").Replace("{MINCOUNT}", "3")
                                         Return refused AndAlso DialogDriver.Reply(d, DialogResult.OK)
                                     End Function)
            Dim result = QcSession.Run(Function()
                                           Using f = QCMobileJobTests.SamplesDialog()
                                               f.Show()
                                               EnterSamples(f, 5, 6)
                                               ' The first press, with only two samples entered, is
                                               ' expected to raise the minimum-count message
                                               ' instead of closing the dialog.
                                               DialogDriver.Ctl(Of Button)(f, "btnEnterSummary").PerformClick()
                                               ' Lets queued window messages run before
                                               ' DialogResult is read, so the outcome of the first
                                               ' press has been applied.
                                               Application.DoEvents()
                                               ' The result after the refused press is kept so the
                                               ' assertions can compare it with the result after
                                               ' the accepted one.
                                               Dim afterTwo = f.DialogResult
                                               ' The third sample brings the list up to the
                                               ' minimum.
                                               EnterSamples(f, 8)
                                               DialogDriver.Ctl(Of Button)(f, "btnEnterSummary").PerformClick()
                                               ' Returns the refused press's result, the accepted
                                               ' press's result and the summary value in one tuple,
                                               ' since the lambda can return only one object.
                                               Return Tuple.Create(afterTwo, f.DialogResult, f.ReturnValue)
                                           End Using
                                       End Function)
            ' The failure message lists every dialog QcSession recorded, which shows what appeared
            ' instead if the expected text never came.
            Assert.True(refused, "minimum sample count message; seen: " & String.Join("; ", QcSession.Dialogs.Seen))
            ' Two samples must not close the dialog with OK.
            Assert.NotEqual(DialogResult.OK, result.Item1)
            Assert.Equal(DialogResult.OK, result.Item2)
            ' The three samples average (5 + 6 + 8) / 3 = 19 / 3, about 6.33. Both sides are
            ' rounded to two places so the decimal return value and the double compare equal.
            Assert.Equal(Math.Round(19 / 3, 2), Math.Round(CDbl(result.Item3), 2))
        End Sub

        ''' <summary>
        ''' Runs an intake check inside an MDI host. The two questions are answered within their
        ''' limits, then broken. The flags, score and red or green state are read after each round.
        ''' </summary>
        <Fact>
        Public Sub QAFlag_AnswersWithinTheirLimitsAreGreen_FailedAnswersAreRed_TheirPointsMakeTheCheckRed()
            ' The damaged packaging's corrective action is not logged here (Close); closing the check unsaved: "Save changes?" No.
            QcSession.Dialogs.Answer(Function(d) (TypeOf d Is frmLogCorrectiveAction AndAlso DialogDriver.Reply(d, DialogResult.Cancel)) OrElse
                                         (TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveChanges") AndAlso DialogDriver.Reply(d, DialogResult.No)))
            ' The lambda returns all eight readings as one string array, four per round.
            Dim seen = QcSession.Run(Function()
                                         ' StartIntakeCheck is given this form as its parent, so
                                         ' the host must be an MDI container.
                                         Dim host As New Form With {.IsMdiContainer = True}
                                         host.Show()
                                         ' Registers the host with the application's form list
                                         ' before the check is started from it.
                                         SystemGlobals.myForms.SetMDIForm(host)
                                         Try
                                             ' Starts an intake check on the fixture's load
                                             ' number, with the host as its parent.
                                             Dim f = QCMobileJobTests.StartIntakeCheck(host, "176-00000001")
                                             ' Looks the question up by ID in the grid's bound
                                             ' DataTable and reads the flag as text. The (0) index
                                             ' throws if the question is not in the table.
                                             Dim flagOf = Function(q As Integer) DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridAssessment").DataSource, DataTable).Select("AssessmentQuestionID = " & q)(0)("Recommended_QAFlagID").ToString
                                             ' Pallet label must start AVO, packaging must be intact (the green "pass" limits).
                                             QCMobileJobTests.Answer(f, 1, "avo-0042") : QCMobileJobTests.Answer(f, 2, 1)
                                             ' Taken before the second round of answers, which
                                             ' replaces these values.
                                             Dim good = {flagOf(1), flagOf(2), DialogDriver.Ctl(Of TextBox)(f, "txtQAScore").Text, CStr(DialogDriver.Ctl(Of RadioButton)(f, "radQAGreen").Checked)}
                                             ' A label missing its "pass" limit is red (no points); damaged packaging is red and loses 50 points.
                                             QCMobileJobTests.Answer(f, 1, "XYZ-0042") : QCMobileJobTests.Answer(f, 2, 0)
                                             ' The second round's readings are appended after the
                                             ' first, so the array reads first-round values then
                                             ' second-round values.
                                             Return good.Concat({flagOf(1), flagOf(2), DialogDriver.Ctl(Of TextBox)(f, "txtQAScore").Text, CStr(DialogDriver.Ctl(Of RadioButton)(f, "radQARed").Checked)}).ToArray()
                                         Finally
                                             ' Closing every MDI child raises the "Save changes?"
                                             ' message, which the handler answers No.
                                             For Each c In host.MdiChildren : c.Close() : Next
                                             ' The host is disposed in Finally, so no window
                                             ' outlives a failed assertion.
                                             host.Dispose()
                                         End Try
                                     End Function)
            ' An empty Unexpected list shows that every dialog was one of the two the handler
            ' answers.
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            ' The lower-case "avo-0042" still comes out green, so the test expects the prefix
            ' check to ignore case. With both answers green the score is 100. With both red, the
            ' damaged packaging costs 50 points, leaving 50, and the check turns red.
            Assert.Equal({"1", "1", "100", "True", "3", "3", "50", "True"}, seen)
        End Sub

        ''' <summary>
        ''' The binding flags for the form's non-public instance members, shared by Member, SetField
        ''' and the tests' reflective calls.
        ''' </summary>
        Private Const Instance As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic

        ''' <summary>A control or field of the check screen, which its format may keep off the screen (by its name).</summary>
        Private Shared Function Member(Of T)(f As Form, name As String) As T
            ' A property is tried first; Nothing here means the name belongs to a field.
            Dim p = GetType(frmAssessment).GetProperty(name, Instance)
            ' Falls back to a field of that name. If neither exists, GetField returns Nothing and
            ' the GetValue call throws. The value is then converted to T.
            Return CType(If(p IsNot Nothing, p.GetValue(f), GetType(frmAssessment).GetField(name, Instance).GetValue(f)), T)
        End Function

        Private Shared Sub SetField(f As Form, name As String, value As Object)
            ' Only fields are looked up here; a property name would leave GetField returning
            ' Nothing and make SetValue throw.
            GetType(frmAssessment).GetField(name, Instance).SetValue(f, value)
        End Sub

        ''' <summary>Answers "Save changes?" No when the test closes the check; OKs every other message box and lists it.</summary>
        Private Shared Function CloseUnsaved(seen As List(Of String)) As Func(Of Form, Boolean)
            ' The returned lambda becomes the session's dialog handler. It adds each unexpected
            ' message to the list the caller passed in.
            Return Function(d)
                       ' Other kinds of forms are declined, so this handler answers message boxes
                       ' only.
                       If TypeOf d IsNot frmMessageBox Then Return False
                       ' The closing prompt is answered No and is not recorded, since the test
                       ' expects it every time.
                       If DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveChanges") Then Return DialogDriver.Reply(d, DialogResult.No)
                       ' Records the text of every other message box, so a test can assert on how
                       ' many appeared or on their exact text.
                       seen.Add(DialogDriver.TextOf(d))
                       Return DialogDriver.Reply(d, DialogResult.OK)
                   End Function
        End Function

        ''' <summary>
        ''' The started check taken as a multi-check of two checks (the first current) whose grid holds one question (source
        ''' 990) of the given type and summary, answered and flagged per check; its limit: amber from 5 to 10.
        ''' </summary>
        Private Shared Function MultiCheckQuestion(f As Form, dataTypeId As Integer, summaryId As Object, ParamArray answers As (Text As String, Flag As Object)()) As UltraGrid
            ' The table has the columns this class's multi-check tests fill or read. Integer,
            ' Single and String columns are added in three separate loops.
            Dim t As New DataTable
            For Each c In {"AssessmentSourceID", "DataTypeID", "Multi_SampleSummaryID", "SampleSummaryID", "ScoreCalculationID", "QuestionLevelID", "LookupSourceID", "QAFlagID_1", "QAFlagID_2", "Summary_QAFlagID"}
                t.Columns.Add(c, GetType(Integer))
            Next
            For Each c In {"Score_1", "Score_2"}
                t.Columns.Add(c, GetType(Single))
            Next
            For Each c In {"AttributeText", "Sys_Question", "DataSource", "Response_1", "Response_2", "Response_Text_1", "Response_Text_2", "Summary"}
                t.Columns.Add(c, GetType(String))
            Next
            Dim r = t.NewRow()
            ' summaryId is typed Object so a caller can pass DBNull.Value, leaving the question
            ' without a summary type.
            r("AssessmentSourceID") = 990 : r("DataTypeID") = dataTypeId : r("Multi_SampleSummaryID") = summaryId
            r("AttributeText") = "Firmness" : r("DataSource") = "QMS_AssessmentQuestion"
            ' Only the first two answers are used, so at least two must be passed; fewer makes
            ' answers(i - 1) throw.
            For i = 1 To 2
                ' Response and Response_Text both get the answer text, and QAFlagID_n gets that
                ' check's flag, which may be DBNull.
                r("Response_" & i) = answers(i - 1).Text : r("Response_Text_" & i) = answers(i - 1).Text : r("QAFlagID_" & i) = answers(i - 1).Flag
            Next
            ' One row: question 990 with its answer and flag for each check.
            t.Rows.Add(r)
            ' The limits table mirrors the form's constraint table with one amber row for question
            ' 990.
            Dim limits As New DataTable
            For Each c In {"AssessmentQuestionID", "QAFlagID", "Constraint_Numeric_Min", "Constraint_Numeric_Max"}
                limits.Columns.Add(c, GetType(Integer))
            Next
            For Each c In {"Constraint_Formula_Min", "Constraint_Formula_Max", "Constraint_Text", "Constraint_Text_LeftChars", "Constraint_Boolean", "Constraint_Date_TypeID", "Constraint_SourceID"}
                limits.Columns.Add(c, GetType(Object))
            Next
            ' Rows.Add fills only the first four columns: question 990, amber, 5 and 10. The
            ' formula, text, boolean, date and source columns stay DBNull.
            limits.Rows.Add(990, SystemGlobals.eQAFlag.Amber, 5, 10)
            ' These fields are set before the grid is bound, so the form already treats the check
            ' as a two-check multi-check when the data arrives.
            SetField(f, "_assessmentFormat", SystemGlobals.eAssessmentFormat.MultiCheck)
            SetField(f, "_totalChildChecks", 2)
            SetField(f, "_currentCheckSuffix", 1)
            SetField(f, "_dtMultiCheck", t)
            SetField(f, "_questionConstraints", limits)
            ' The grid is fetched through Member because the check's format may keep it off the
            ' screen.
            Dim grid = Member(Of UltraGrid)(f, "gridMultiCheck")
            ' Binding the table makes grid row 0 the question row that the summary methods read.
            grid.DataSource = t
            Return grid
        End Function

        ''' <summary>The multi-check summary worked out as after an answer on the first check (two decimal places, no include row).</summary>
        Private Shared Sub UpdateSummary(f As Form, grid As UltraGrid)
            ' Passes the grid, a cell event on row 0's Response_1 (as if the first check had just
            ' been answered), 2 decimal places and an empty array of include rows.
            GetType(frmAssessment).GetMethod("UpdateMultiCheckSummary", Instance).Invoke(f, {grid, New CellEventArgs(grid.Rows(0).Cells("Response_1")), 2, New DataRow() {}})
        End Sub

        ''' <summary>
        ''' A text question answered the same on both checks with flag 0, and a summary preset to
        ''' "Soft", is expected to come out with an empty summary and flag.
        ''' </summary>
        <Fact>
        Public Sub MultiCheckSummary_ChecksAnsweredWithNoFlag_LeaveTheSummaryAndItsFlagEmpty()
            ' Collects every message box the handler answers besides the closing prompt.
            Dim seen As New List(Of String)
            QcSession.Dialogs.Answer(CloseUnsaved(seen))
            ' InHost runs the lambda with an MDI host form, which StartIntakeCheck uses as the
            ' parent.
            Dim summary = InHost(Function(host)
                                     Dim f = QCMobileJobTests.StartIntakeCheck(host, "176-00000001")
                                     ' A text question answered "Firm" on both checks, neither flagged (flag 0).
                                     Dim grid = MultiCheckQuestion(f, SystemGlobals.eDataTypes.Alphanumeric, DBNull.Value, ("Firm", 0), ("Firm", 0))
                                     ' Preset so the test can tell whether the summary is cleared
                                     ' or left as it was.
                                     grid.Rows(0).Cells("Summary").Value = "Soft"
                                     UpdateSummary(f, grid)
                                     Return {grid.Rows(0).Cells("Summary").Value, grid.Rows(0).Cells("Summary_QAFlagID").Value}
                                 End Function)
            ' No message box may appear while the summary is worked out.
            Assert.True(seen.Count = 0, String.Join("; ", seen))
            ' Both cells are expected to be DBNull, not "Soft" and not a flag.
            Assert.Equal({DBNull.Value, DBNull.Value}, summary)
        End Sub

        ''' <summary>
        ''' The same question with an include row, driven through the include tick's update handler
        ''' instead of UpdateMultiCheckSummary.
        ''' </summary>
        <Fact>
        Public Sub MultiCheckSummary_ChecksIncludedWithNoFlag_LeaveTheSummaryAndItsFlagEmpty()
            Dim seen As New List(Of String)
            QcSession.Dialogs.Answer(CloseUnsaved(seen))
            Dim summary = InHost(Function(host)
                                     Dim f = QCMobileJobTests.StartIntakeCheck(host, "176-00000001")
                                     ' "Firm" on both checks, neither flagged (flag 0); the second check is included, then the first is ticked.
                                     Dim grid = MultiCheckQuestion(f, SystemGlobals.eDataTypes.Alphanumeric, DBNull.Value, ("Firm", 0), ("Firm", 0))
                                     ' The grid's source is the DataTable MultiCheckQuestion
                                     ' built, so it can take new columns and rows.
                                     Dim t = DirectCast(grid.DataSource, DataTable)
                                     ' The include row's ticks are held in these two Boolean
                                     ' columns, one per check.
                                     t.Columns.Add("Response_Boolean_1", GetType(Boolean)) : t.Columns.Add("Response_Boolean_2", GetType(Boolean))
                                     Dim include = t.NewRow()
                                     include("Sys_Question") = "IncludeInSummary" : include("DataSource") = "AQCMulti" : include("DataTypeID") = SystemGlobals.eDataTypes.TrueFalse
                                     ' Both checks' Response columns hold "1", but only the second
                                     ' check's Boolean is ticked; the first is left DBNull.
                                     include("Response_1") = "1" : include("Response_2") = "1" : include("Response_Boolean_2") = True
                                     t.Rows.Add(include)
                                     ' The source is cleared first, so assigning t again is a
                                     ' fresh binding rather than a repeat of the same source.
                                     grid.DataSource = Nothing
                                     grid.DataSource = t
                                     grid.Rows(0).Cells("Summary").Value = "Soft"
                                     ' Raises the handler for the include row's first-check cell
                                     ' (grid row 1). It is passed the grid, the include rows
                                     ' selected by Sys_Question, and 2 decimal places.
                                     GetType(frmAssessment).GetMethod("MultiCheckResponseBooleanAfterUpdate", Instance).Invoke(f, {New CellEventArgs(grid.Rows(1).Cells("Response_1")), grid, t.Select("Sys_Question = 'IncludeInSummary'"), 2})
                                     Return {grid.Rows(0).Cells("Summary").Value, grid.Rows(0).Cells("Summary_QAFlagID").Value}
                                 End Function)
            Assert.True(seen.Count = 0, String.Join("; ", seen))
            ' An empty summary and flag are expected again, because neither check carries a flag.
            Assert.Equal({DBNull.Value, DBNull.Value}, summary)
        End Sub

        ''' <summary>
        ''' A decimal header field answered 2.5 and 1.25 on the two checks; both are included, and
        ''' the sum is expected.
        ''' </summary>
        <Fact>
        Public Sub MultiCheckSummary_HeaderWeightsWithDecimals_AreTotalledWithTheirFractions()
            Dim seen As New List(Of String)
            QcSession.Dialogs.Answer(CloseUnsaved(seen))
            Dim total = InHost(Function(host)
                                   Dim f = QCMobileJobTests.StartIntakeCheck(host, "176-00000001")
                                   ' A header field for a decimal weight: 2.5 and 1.25 kg on the two checks, both included.
                                   Dim grid = MultiCheckQuestion(f, SystemGlobals.eDataTypes.Decimal, DBNull.Value, ("2.5", DBNull.Value), ("1.25", DBNull.Value))
                                   Dim t = DirectCast(grid.DataSource, DataTable)
                                   ' A header row needs the lookup's data type and lookup ID,
                                   ' which the question table lacks.
                                   t.Columns.Add("Lookup_DataTypeID", GetType(Integer)) : t.Columns.Add("DataLookupID", GetType(Integer))
                                   ' The DataSource becomes the header table, and the lookup is
                                   ' typed Decimal so the answers are read with their fractions.
                                   t.Rows(0)("DataSource") = "QMS_AssessmentHeader" : t.Rows(0)("Lookup_DataTypeID") = SystemGlobals.eDataTypes.Decimal : t.Rows(0)("DataLookupID") = 9990
                                   ' Rebinds after the new columns and values, as in the include
                                   ' test above.
                                   grid.DataSource = Nothing
                                   grid.DataSource = t
                                   Dim include As New DataTable
                                   include.Columns.Add("Response_Boolean_1", GetType(Boolean)) : include.Columns.Add("Response_Boolean_2", GetType(Boolean))
                                   ' A standalone include table with both checks ticked, passed as
                                   ' its Select() rows.
                                   include.Rows.Add(True, True)
                                   ' Arguments: include rows, 2 decimal places, and the grid whose
                                   ' row 0 receives the summary.
                                   GetType(frmAssessment).GetMethod("CalculateSummaryValues", Instance).Invoke(f, {include.Select(), 2, grid})
                                   Return grid.Rows(0).Cells("Summary").Value
                               End Function)
            Assert.True(seen.Count = 0, String.Join("; ", seen))
            ' 2.5 + 1.25 = 3.75; with the fractions dropped the total would differ.
            Assert.Equal(3.75, CDbl(total))
        End Sub

        ''' <summary>
        ''' The summary is worked out twice, before and after the second check's answer changes.
        ''' </summary>
        <Fact>
        Public Sub MultiCheckSummary_AverageMovedOutOfItsLimits_DropsTheFlagItHad()
            Dim seen As New List(Of String)
            QcSession.Dialogs.Answer(CloseUnsaved(seen))
            Dim summaries = InHost(Function(host)
                                       Dim f = QCMobileJobTests.StartIntakeCheck(host, "176-00000001")
                                       ' Firmness 3 and 11 kgf: average 7, amber; the second check's 11 corrected to 21: average 12, no limit met.
                                       Dim grid = MultiCheckQuestion(f, SystemGlobals.eDataTypes.Decimal, 4, ("3", DBNull.Value), ("11", DBNull.Value))
                                       UpdateSummary(f, grid)
                                       ' Summary and flag are joined into one string. A DBNull
                                       ' flag's ToString is empty, so a missing flag leaves the
                                       ' string ending in ":".
                                       Dim first = grid.Rows(0).Cells("Summary").Value & ":" & grid.Rows(0).Cells("Summary_QAFlagID").Value.ToString
                                       ' The answer is changed in the DataTable, not through a
                                       ' grid cell, then the summary is worked out again.
                                       DirectCast(grid.DataSource, DataTable).Rows(0)("Response_2") = "21"
                                       UpdateSummary(f, grid)
                                       Return {first, grid.Rows(0).Cells("Summary").Value & ":" & grid.Rows(0).Cells("Summary_QAFlagID").Value.ToString}
                                   End Function)
            Assert.True(seen.Count = 0, String.Join("; ", seen))
            ' (3 + 11) / 2 = 7 lies in the amber 5 to 10 range, so the flag is 2. (3 + 21) / 2 =
            ' 12 is above 10, so the flag is cleared. FormatNumber makes the expected text follow
            ' the current culture's format.
            Assert.Equal({FormatNumber(7, 2) & ":2", FormatNumber(12, 2) & ":"}, summaries)
        End Sub

        ''' <summary>
        ''' Moving the active cell between two questions is expected to set the guidance button's
        ''' Tag and Enabled state for the question in that row.
        ''' </summary>
        <Fact>
        Public Sub MultiCheckGuidance_AQuestionsGuidancePageLightsTheMultiCheckButton_AQuestionWithoutGuidanceLeavesItOff()
            Dim seen As New List(Of String)
            QcSession.Dialogs.Answer(CloseUnsaved(seen))
            Dim shown = InHost(Function(host)
                                   Dim f = QCMobileJobTests.StartIntakeCheck(host, "176-00000001")
                                   ' The firmness question with guidance that is a page only (no text, no attachments), then a
                                   ' colour question with no guidance.
                                   Dim grid = MultiCheckQuestion(f, SystemGlobals.eDataTypes.Alphanumeric, DBNull.Value, ("Firm", 0), ("Firm", 0))
                                   Dim t = DirectCast(grid.DataSource, DataTable)
                                   ' The guidance and lookup columns are added to the question
                                   ' table for this test only.
                                   For Each c In {"GuidanceID", "DataLookupID", "CustomLookupID"}
                                       t.Columns.Add(c, GetType(Integer))
                                   Next
                                   t.Columns.Add("ShortGuidance", GetType(String))
                                   ' Only the firmness row points at guidance 99; the colour row's
                                   ' GuidanceID stays DBNull.
                                   t.Rows(0)("GuidanceID") = 99
                                   Dim colour = t.NewRow()
                                   colour("AssessmentSourceID") = 991 : colour("DataTypeID") = SystemGlobals.eDataTypes.Alphanumeric
                                   colour("AttributeText") = "Colour" : colour("DataSource") = "QMS_AssessmentQuestion"
                                   t.Rows.Add(colour)
                                   grid.DataSource = Nothing
                                   grid.DataSource = t
                                   ' Clone copies the constraint table's columns without its rows,
                                   ' so neither question has any limit here.
                                   SetField(f, "_questionConstraints", Member(Of DataTable)(f, "_questionConstraints").Clone())
                                   ' A guidance row for ID 99 that has a URL and no attachments is
                                   ' added to the form's guidance table.
                                   Dim page = Member(Of DataTable)(f, "_guidance").NewRow()
                                   page("GuidanceID") = 99 : page("GuidanceURL") = "http://127.0.0.1/qc/guidance/firmness.html"
                                   page("NumAttachments") = 0 : page("NumLinkedAttachments") = 0
                                   Member(Of DataTable)(f, "_guidance").Rows.Add(page)
                                   Dim button = Member(Of Button)(f, "btnMultiCheckGuidance")
                                   ' Setting the active cell is what moves the form onto a
                                   ' question. The button is read right after each move.
                                   grid.ActiveCell = grid.Rows(0).Cells("Response_1")
                                   Dim firmness = {SystemGlobals.ConvString(button.Tag), button.Enabled.ToString}
                                   ' The colour row has no guidance, so the button should drop the
                                   ' firmness URL.
                                   grid.ActiveCell = grid.Rows(1).Cells("Response_1")
                                   Return {firmness(0), firmness(1), SystemGlobals.ConvString(button.Tag), button.Enabled.ToString}
                               End Function)
            Assert.True(seen.Count = 0, String.Join("; ", seen))
            ' Firmness expects its URL and an enabled button; colour expects an empty Tag and a
            ' disabled button.
            Assert.Equal({"http://127.0.0.1/qc/guidance/firmness.html", "True", "", "False"}, shown)
        End Sub

        ''' <summary>
        ''' Validates a shelf-life check twice. With the shelf-life flag red, it should complete
        ''' without looking at its rows. With it green, its one blank required row should block it.
        ''' </summary>
        <Fact>
        Public Sub ShelfLifeCheck_RedShelfLifeFlagCompletesWithoutItsRows_OtherwiseTheRowsAreChecked()
            Dim seen As New List(Of String)
            QcSession.Dialogs.Answer(CloseUnsaved(seen))
            Dim completes = InHost(Function(host)
                                       Dim f = QCMobileJobTests.StartIntakeCheck(host, "176-00000001")
                                       ' A shelf-life check (its tab shown) whose one required row is not answered.
                                       Dim rows As New DataTable
                                       For Each c In {"AssessmentQuestionID", "DataTypeID", "DataLookupID", "CustomLookupID", "GuidanceID"}
                                           rows.Columns.Add(c, GetType(Integer))
                                       Next
                                       rows.Columns.Add("ShortGuidance", GetType(String))
                                       rows.Columns.Add("Response", GetType(String))
                                       rows.Columns.Add("ResponseRequired", GetType(Boolean))
                                       rows.Rows.Add(990, SystemGlobals.eDataTypes.Alphanumeric, Nothing, Nothing, Nothing, Nothing, Nothing, True)
                                       ' Switches the form into the shelf-life format, as if the
                                       ' check had started that way.
                                       SetField(f, "_assessmentFormat", SystemGlobals.eAssessmentFormat.ShelfLife)
                                       ' Adds the shelf-life tab to the tab control, so the tab is
                                       ' shown.
                                       Member(Of TabControl)(f, "tbcAssessment").TabPages.Add(Member(Of TabPage)(f, "tabShelfLife"))
                                       Member(Of UltraGrid)(f, "gridShelfLife").DataSource = rows
                                       ' ValidateAssessment is called with True and its result
                                       ' converted to Boolean; the same call is made after each
                                       ' flag change.
                                       Dim complete = Function() CBool(GetType(frmAssessment).GetMethod("ValidateAssessment", Instance).Invoke(f, {True}))
                                       ' With the check's own red flag cleared, only the
                                       ' shelf-life red flag is set for the first validation.
                                       Member(Of RadioButton)(f, "radQARed").Checked = False
                                       Member(Of RadioButton)(f, "radShelfLifeRed").Checked = True
                                       Dim red = complete()
                                       ' Counts messages up to this point, so the assertions can
                                       ' show the red pass raised none.
                                       Dim seenOnRed = seen.Count
                                       ' Green on the shelf-life flag, with the check's own red flag left on.
                                       Member(Of RadioButton)(f, "radQARed").Checked = True
                                       Member(Of RadioButton)(f, "radShelfLifeGreen").Checked = True
                                       ' The second validation runs after the flags change, inside
                                       ' the array literal.
                                       Return {red, seenOnRed = 0, complete()}
                                   End Function)
            ' Red completes (True) with no messages; green with the blank row fails (False).
            Assert.Equal({True, True, False}, completes)
            ' The blank row raises exactly one message, MSG_TextBlank, during the green pass.
            Assert.Equal({SystemGlobals.myResources.LookupResource("MSG_TextBlank")}, seen.ToArray())
        End Sub

        ''' <summary>
        ''' Sends key presses and button clicks to a whole-number pad and reads its text after each
        ''' step.
        ''' </summary>
        <Fact>
        Public Sub NumberPad_DropsALeadingZero_PrefixesOneMinus_RefusesADecimalPointWhenWholeNumbers()
            QcSession.Dialogs.Answer(Function(d) False)
            Dim texts = QcSession.Run(Function()
                                          ' AllowDecimal is set in the initializer, before Show,
                                          ' so the pad starts in whole-number mode.
                                          Using f As New frmNumberPad With {.AllowDecimal = False}
                                              f.Show()
                                              Dim press = Sub(keys As String())
                                                              For Each k In keys
                                                                  DialogDriver.Ctl(Of Button)(f, k).PerformClick()
                                                              Next
                                                          End Sub
                                              ' Clicks 0 then 7; the pad is expected to drop the
                                              ' leading zero and show "7".
                                              press({"btn_0", "btn_7"})
                                              Dim first = f.txtValue.Text
                                              ' Here keys are raised on the form itself, not on a
                                              ' control, so the pad's own key handling runs.
                                              Dim onKeyUp = GetType(Form).GetMethod("OnKeyUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                                              onKeyUp.Invoke(f, {New KeyEventArgs(Keys.OemMinus)})
                                              ' A second minus is sent to check that only one
                                              ' minus is prefixed: "-7", not "--7".
                                              onKeyUp.Invoke(f, {New KeyEventArgs(Keys.OemMinus)})
                                              ' The period is expected to be ignored, since
                                              ' decimals are off.
                                              onKeyUp.Invoke(f, {New KeyEventArgs(Keys.OemPeriod)})
                                              Return {first, f.txtValue.Text, CStr(DialogDriver.Ctl(Of Button)(f, "btn_DP").Enabled)}
                                          End Using
                                      End Function)
            ' Expected texts: "7", then "-7", and the decimal-point button disabled.
            Assert.Equal({"7", "-7", "False"}, texts)
        End Sub

        ''' <summary>
        ''' Question 91 has green numeric limits of 5 to 10 and a formula minimum that comes to 5. A
        ''' sample above the numeric maximum must be red even though it meets the formula minimum.
        ''' </summary>
        <Fact>
        Public Sub SampleLimits_ANumericLimitBrokenWithinTheFormulaMinimum_IsRed()
            ' Green from 5 to 10 kgf, and at least a quarter of question 7's answer (20: 5 kgf).
            Query("INSERT INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, HasSamples, MinSampleCount, SampleSummaryID) VALUES (91, 1, 'Firmness by limit and formula', 8, 1, 1, 4)")
            ' There is no formula maximum, so the upper bound comes only from the numeric maximum
            ' of 10.
            Query("INSERT INTO tblAssessmentSampleConstraint (AssessmentQuestionID, SampleConstraint_Numeric_Min, SampleConstraint_Numeric_Max, SampleConstraint_Formula_Min, QAFlagID) VALUES (91, 5, 10, '[Response(7)] / 4', 1)")
            Try
                QcSession.Dialogs.Answer(Function(d) False)
                Dim flags = QcSession.Run(Function()
                                              Using f = QCMobileJobTests.SamplesDialog()
                                                  f.AssessmentQuestionID = 91
                                                  f.QuestionResponsesDataTable.Rows.Add(91, Nothing, Nothing, Nothing, Nothing)
                                                  f.Show()
                                                  ' 6 is inside every limit; 12 meets the formula
                                                  ' minimum but breaks the numeric maximum.
                                                  Return EnterSamples(f, 6, 12)
                                              End Using
                                          End Function)
                ' 6 is green (1); 12 is red (3), because the numeric maximum still applies.
                Assert.Equal({1, 3}, flags)
            Finally
                ' Finally runs even when the assertion fails, so the rows added for question 91
                ' are removed either way.
                Query("DELETE FROM tblAssessmentSampleConstraint WHERE AssessmentQuestionID = 91")
                Query("DELETE FROM tblAssessmentQuestion WHERE AssessmentQuestionID = 91")
            End Try
        End Sub

    End Class

End Namespace

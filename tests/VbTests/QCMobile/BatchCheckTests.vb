Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Mobile
Imports VbTests.QCCommon
Imports Xunit

Namespace QCMobile

    ''' <summary>
    ''' QC Mobile's batch checks (012 frmBatchCheck, 011 BatchCheckResponse and clsResponse's multi-check save): the items
    ''' waiting for a check of the batch check type (option 144, seeded 12) are listed; the ticked ones each get a check.
    ''' </summary>
    Public Class BatchCheckTests
        Inherits MobileTest

        ''' <summary>
        ''' The batch check type used throughout. It matches the seeded value of option 144, and the
        ''' multi-check test puts "12" back into that option afterwards.
        ''' </summary>
        Private Const BatchType As Integer = 12

        ''' <summary>New pending items of a check type, with references of this run; returns the references.</summary>
        Private Shared Function AddPendingItems(assessmentTypeId As Integer, count As Integer) As String()
            ' Each reference is "176-", eight random digits, then the item's index. For example,
            ' count 3 with draw 12345678 gives 176-123456780, 176-123456781 and 176-123456782.
            ' They are distinct within one call, and other runs' items are unlikely to share them.
            Dim rnd As New Random
            Dim refs = Enumerable.Range(0, count).Select(Function(i) "176-" & rnd.Next(10000000, 99999999).ToString & i).ToArray()
            For Each r In refs
                ' Every item gets supplier 2, stock code 1 and quantity 150, which the header
                ' assertions in the first test expect to find in the created check.
                Query("INSERT INTO tblBatchCheckItem (AssessmentTypeID, SupplierID, StockCodeID, Reference, QuantityReceived) VALUES (@p0, 2, 1, @p1, 150)", assessmentTypeId, r)
            Next
            Return refs
        End Function

        ''' <summary>Sets a config option for this test (cleared from 011's cache as the next read must see it).</summary>
        Private Shared Sub SetOption(optionId As Integer, value As String)
            ' The option is written to the database first, and the cache is cleared afterwards;
            ' otherwise a cached copy of the old value would still be read.
            Query("UPDATE tblConfig SET OptionValue = @p0 WHERE OptionID = @p1", value, optionId)
            ' Reaches the static, non-public _sharedCacheData dictionary of clsCacheBase by
            ' reflection and empties it. This runs through QcSession.Run, the same way the
            ' application code is run.
            QcSession.Run(Sub() DirectCast(GetType(clsCacheBase).GetField("_sharedCacheData", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing), IDictionary).Clear())
        End Sub

        ''' <summary>
        ''' Opens the batch checks as QC Mobile does: its menu row ("Lanvalor.QC.Mobile.exe;frmBatchCheck;True") in the tool
        ''' strip clsForms builds from the database, clicked, opens the screen in the main window; then runs the work on it.
        ''' </summary>
        Private Shared Sub OnBatchChecks(work As Action(Of Form))
            ' An MDI host with a tool strip stands in for the main window. It is registered with
            ' myForms before the strip is built, so the screen the menu item opens becomes one of
            ' its MDI children.
            QcSession.Run(Sub()
                              Dim host As New Form With {.IsMdiContainer = True}
                              Dim strip As New ToolStrip
                              host.Controls.Add(strip)
                              host.Show()
                              SystemGlobals.myForms.SetMDIForm(host)
                              Try
                                  SystemGlobals.myForms.BuildToolStrip(strip)
                                  ' Searches one level of drop-down menus for the item whose Tag
                                  ' names frmBatchCheck. Single fails if the menu built from the
                                  ' database has none or several.
                                  Dim item = strip.Items.OfType(Of ToolStripDropDownItem).SelectMany(Function(b) b.DropDownItems.OfType(Of ToolStripMenuItem)()).Single(Function(i) CStr(i.Tag).Contains(";frmBatchCheck;"))
                                  item.PerformClick()
                                  ' The opened screen is found among the host's MDI children by
                                  ' its form name and handed to the work.
                                  work(host.MdiChildren.Single(Function(c) c.Name = "frmBatchCheck"))
                              Finally
                                  ' The Finally closes every child and disposes the host even when
                                  ' an assertion inside the work throws, so the next test starts
                                  ' with no screen open.
                                  For Each c In host.MdiChildren : c.Close() : Next
                                  host.Dispose()
                              End Try
                          End Sub)
        End Sub

        ''' <summary>
        ''' Returns the grid's rows as a list at the time of the call; callers call it again after
        ''' each action to see the grid's new state.
        ''' </summary>
        Private Shared Function Rows(f As Form) As List(Of UltraGridRow)
            Return DialogDriver.Ctl(Of UltraGrid)(f, "gridDisplay").Rows.Cast(Of UltraGridRow).ToList()
        End Function

        Private Shared Function Listed(f As Form) As List(Of String)
            Return Rows(f).Select(Function(r) CStr(r.Cells("Reference").Value)).ToList()
        End Function

        <Fact>
        Public Sub BatchCheck_TickedItemsEachGetACompletedCheckWithTheirHeader()
            ' Three items are added: two are ticked later, and the third shows that an unticked
            ' item stays pending.
            Dim refs = AddPendingItems(BatchType, 3)
            Dim confirm As String = Nothing, result As String = Nothing
            Dim before As List(Of String) = Nothing, after As List(Of String) = Nothing, allTicked As Boolean, noneTicked As Boolean, hidden As Boolean
            QcSession.Dialogs.Answer(Function(d)
                                         ' The generic error message is declined. Of the other
                                         ' message boxes, the first one is kept as the
                                         ' confirmation and the next as the result; both are
                                         ' answered OK.
                                         If TypeOf d IsNot frmMessageBox OrElse DialogDriver.TextOf(d).Contains(SystemGlobals.myResources.LookupResource("MSG_GenericSomethingWentWrong")) Then Return False
                                         If confirm Is Nothing Then confirm = DialogDriver.TextOf(d) : Return DialogDriver.Reply(d, DialogResult.OK)
                                         result = DialogDriver.TextOf(d)
                                         Return DialogDriver.Reply(d, DialogResult.OK)
                                     End Function)
            OnBatchChecks(Sub(f)
                              before = Listed(f)
                              ' The supplier ID lookup column must be hidden in the first band.
                              hidden = DialogDriver.Ctl(Of UltraGrid)(f, "gridDisplay").DisplayLayout.Bands(0).Columns("Lookup_SupplierID").Hidden
                              ' Select all and then deselect all are checked first, which also
                              ' leaves every row unticked before the manual ticks.
                              DialogDriver.Ctl(Of Button)(f, "btnSelectAll").PerformClick()
                              allTicked = Rows(f).All(Function(r) CBool(r.Cells("Select").Value))
                              DialogDriver.Ctl(Of Button)(f, "btnDeselectAll").PerformClick()
                              noneTicked = Rows(f).All(Function(r) Not CBool(r.Cells("Select").Value))
                              ' The operator ticks the first two of this run's items and starts.
                              For Each r In Rows(f).Where(Function(x) refs.Take(2).Contains(CStr(x.Cells("Reference").Value)))
                                  ' Update commits the cell's edit to the row, so the submit sees
                                  ' the tick.
                                  r.Cells("Select").Value = True
                                  r.Update()
                              Next
                              DialogDriver.Ctl(Of Button)(f, "btnSubmit").PerformClick()
                              after = Listed(f)
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            ' Other pending items may also be listed, so the test checks that this run's
            ' references are included rather than comparing the whole list.
            Assert.True(refs.All(Function(r) before.Contains(r)), String.Join(",", before))
            Assert.True(hidden)
            Assert.True(allTicked)
            Assert.True(noneTicked)
            ' The count comes before the text. Two ticked items give "2 " followed by the plural
            ' create caption.
            Assert.Equal("2 " & SystemGlobals.myResources.LookupResource("CAP_CreateBatchChecks"), confirm)
            ' The result message joins both counts. Here that is "2", the created caption, the
            ' "and" caption, "0", and the failed caption.
            Assert.Equal("2 " & SystemGlobals.myResources.LookupResource("CAP_ChecksCreated") & " " & SystemGlobals.myResources.LookupResource("CAP_And") & " 0 " &
                         SystemGlobals.myResources.LookupResource("CAP_FailedToCreate"), result)
            ' Checked items leave the list; the one not ticked waits.
            Assert.DoesNotContain(refs(0), after)
            Assert.DoesNotContain(refs(1), after)
            Assert.Contains(refs(2), after)
            ' The third item never became a check, so its pending row is removed here.
            Query("DELETE FROM tblBatchCheckItem WHERE Reference = @p0", refs(2))
            For Each ref In refs.Take(2)
                ' The item's check: a completed child check (score 100, flag ErrorType) of the batch check, under its parent.
                Dim child = Query("SELECT r.ResponseID, r.AssessmentID, r.ResponseStatus, r.Actual_Score, r.Actual_QAFlagID, r.UserID, r.ParentResponseGUID " &
                                  "FROM tblResponse r JOIN tblResponseHeader h ON h.ResponseID = r.ResponseID WHERE r.AssessmentTypeID = @p0 AND h.AssessmentHeaderID = 1203 AND h.Response = @p1", BatchType, ref)
                Assert.Equal(1, child.Rows.Count)
                Dim c = child.Rows(0)
                ' Compares AssessmentID, ResponseStatus, Actual_Score, Actual_QAFlagID and UserID
                ' in that order as a single array.
                Assert.Equal({1201, 1, 100, CInt(SystemGlobals.eQAFlag.ErrorType), 1}, {CInt(c("AssessmentID")), CInt(c("ResponseStatus")), CInt(c("Actual_Score")), CInt(c("Actual_QAFlagID")), CInt(c("UserID"))})
                ' The parent is looked up by the child's ParentResponseGUID. It must be a
                ' different response of the batch type and carry the same score and flag.
                Dim parent = Query("SELECT ResponseID, AssessmentTypeID, Actual_Score, Actual_QAFlagID FROM tblResponse WHERE ResponseGUID = @p0", c("ParentResponseGUID").ToString)
                Assert.Equal(1, parent.Rows.Count)
                Assert.NotEqual(CInt(c("ResponseID")), CInt(parent.Rows(0)("ResponseID")))
                Assert.Equal({BatchType, 100, CInt(SystemGlobals.eQAFlag.ErrorType)}, {CInt(parent.Rows(0)("AssessmentTypeID")), CInt(parent.Rows(0)("Actual_Score")), CInt(parent.Rows(0)("Actual_QAFlagID"))})
                ' Its header from the item: supplier, stock code, AWB and quantity received.
                Dim header = Query("SELECT AssessmentHeaderID, Response, SourceID, Header_Numeric FROM tblResponseHeader WHERE ResponseID = @p0 ORDER BY AssessmentHeaderID", c("ResponseID"))
                ' Each header row is formatted as "ID:Response:SourceID:Numeric", ordered by
                ' header ID. A null numeric gives an empty last part, and a number is shown
                ' without decimals. The item's supplier 2, stock code 1 and quantity 150 appear as
                ' source IDs and as the 1204 row "150::150", and the reference fills 1203.
                Assert.Equal({"1201:Flamingo Farms Kenya:2:", "1202:AVO-HASS-22:1:", "1203:" & ref & "::", "1204:150::150"},
                             header.Rows.Cast(Of DataRow).Select(Function(h) h(0).ToString & ":" & h(1).ToString & ":" & h(2).ToString & ":" & If(IsDBNull(h(3)), "", CDec(h(3)).ToString("0"))).ToArray())
            Next
        End Sub

        ''' <summary>The checks of a type whose header holds one of the references.</summary>
        Private Shared Function ChecksOn(assessmentTypeId As Integer, refs As IEnumerable(Of String)) As Integer
            ' Runs one count query per reference and adds the results. COUNT(*) always returns one
            ' row, so Rows(0)(0) is safe for a reference with no checks.
            Return refs.Sum(Function(r) CInt(Query("SELECT COUNT(*) FROM tblResponse x JOIN tblResponseHeader h ON h.ResponseID = x.ResponseID WHERE x.AssessmentTypeID = @p0 AND h.Response = @p1", assessmentTypeId, r).Rows(0)(0)))
        End Function

        <Fact>
        Public Sub Start_NothingTicked_IsRefused_CancelledConfirmation_CreatesNothing()
            Dim refs = AddPendingItems(BatchType, 1)
            Dim seen As New List(Of String)
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d IsNot frmMessageBox Then Return False
                                         seen.Add(DialogDriver.TextOf(d))
                                         ' The first message box is answered OK and every later
                                         ' one Cancel, and each text is recorded in the order it
                                         ' appears.
                                         Return DialogDriver.Reply(d, If(seen.Count = 1, DialogResult.OK, DialogResult.Cancel))
                                     End Function)
            Dim listedAfter As List(Of String) = Nothing
            OnBatchChecks(Sub(f)
                              ' The first submit has nothing ticked and must be refused. The
                              ' second, after one tick, must ask for confirmation, which the
                              ' handler cancels.
                              DialogDriver.Ctl(Of Button)(f, "btnSubmit").PerformClick()
                              Dim row = Rows(f).Single(Function(r) CStr(r.Cells("Reference").Value) = refs(0))
                              row.Cells("Select").Value = True
                              row.Update()
                              DialogDriver.Ctl(Of Button)(f, "btnSubmit").PerformClick()
                              listedAfter = Listed(f)
                          End Sub)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            ' With one item ticked the singular caption CAP_CreateBatchCheck is used, not the
            ' plural one.
            Assert.Equal({SystemGlobals.myResources.LookupResource("CAP_NoBatchChecksSelected"), "1 " & SystemGlobals.myResources.LookupResource("CAP_CreateBatchCheck")}, seen.ToArray())
            ' The pending row is removed before the assertions, so a failing assertion does not
            ' leave it behind.
            Query("DELETE FROM tblBatchCheckItem WHERE Reference = @p0", refs(0))
            Assert.Contains(refs(0), listedAfter)
            Assert.Equal(0, ChecksOn(BatchType, refs))
        End Sub

        <Fact>
        Public Sub PendingList_AnEnvironmentVariableItNeedsLeftUnset_IsRefused_SetItIsPassedIn()
            ' A site's own pending list (option 145 BatchCheckCommand) taking the site from the environment.
            Query("IF OBJECT_ID('QRY_BatchCheck_PendingList_Site') IS NOT NULL DROP PROCEDURE QRY_BatchCheck_PendingList_Site")
            ' The procedure's only row echoes its third parameter. The test expects the screen to
            ' fill a parameter named ENV_ plus a variable's name from that environment variable,
            ' so with DEPOT7 set the list shows AWB-DEPOT7.
            Query("CREATE PROCEDURE QRY_BatchCheck_PendingList_Site(AssessmentTypeID INT, UserID INT, ENV_LANVALOR_BATCH_SITE VARCHAR(50)) " &
                  "SELECT CONCAT('AWB-', ENV_LANVALOR_BATCH_SITE) AS Reference")
            ' Option 145 points the pending list at this procedure; SetOption also clears the
            ' cached option.
            SetOption(145, "QRY_BatchCheck_PendingList_Site")
            Dim message As String = Nothing, unset As List(Of UltraGridRow) = Nothing, setTo As List(Of String) = Nothing
            Try
                ' The variable is cleared first, so the first opening of the screen finds it
                ' unset.
                Environment.SetEnvironmentVariable("LANVALOR_BATCH_SITE", Nothing)
                QcSession.Dialogs.Answer(Function(d)
                                             ' The text of the last dialog is kept for any dialog,
                                             ' but only a message box is answered.
                                             message = DialogDriver.TextOf(d)
                                             Return TypeOf d Is frmMessageBox AndAlso DialogDriver.Reply(d, DialogResult.OK)
                                         End Function)
                ' Opened without the variable, the screen must refuse to fill the list, so the
                ' grid's rows are kept to check that none were listed.
                OnBatchChecks(Sub(f) unset = Rows(f))
                Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
                Environment.SetEnvironmentVariable("LANVALOR_BATCH_SITE", "DEPOT7")
                ' With the variable set, no dialog is expected, so every dialog is declined.
                QcSession.Dialogs.Answer(Function(d) False)
                OnBatchChecks(Sub(f) setTo = Listed(f))
                Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Finally
                ' The Finally clears the variable, resets the option and drops the procedure even
                ' if an opening fails, so later tests see the default pending list.
                Environment.SetEnvironmentVariable("LANVALOR_BATCH_SITE", Nothing)
                SetOption(145, Nothing)
                Query("IF OBJECT_ID('QRY_BatchCheck_PendingList_Site') IS NOT NULL DROP PROCEDURE QRY_BatchCheck_PendingList_Site")
            End Try
            ' The expected message is the resource text with its {ENV} placeholder replaced by the
            ' variable's name.
            Assert.Equal(SystemGlobals.myResources.LookupResource("MSG_BatchChecksMissingEnv").Replace("{ENV}", "LANVALOR_BATCH_SITE"), message)
            Assert.Empty(unset)
            Assert.Equal({"AWB-DEPOT7"}, setTo.ToArray())
        End Sub

        <Fact>
        Public Sub BatchCheckType_NotAMultiCheck_EachTickedItemFailsAndNothingIsSaved()
            ' Option 144 naming the intake check (a standard check): BatchCheckResponse takes only multi-checks.
            SetOption(144, "1")
            ' The item is added under type 1, so it appears in the list once option 144 names that
            ' type.
            Dim refs = AddPendingItems(1, 1)
            Dim errors As Integer, result As String = Nothing
            Try
                QcSession.Dialogs.Answer(Function(d)
                                             If TypeOf d IsNot frmMessageBox Then Return False
                                             Dim text = DialogDriver.TextOf(d)
                                             ' Each format error is counted. The summary message
                                             ' is recognised by starting with "0 ", since no check
                                             ' is created.
                                             If text.Contains("Only MultipleReportPerChild assessment format is valid for batch checks") Then errors += 1
                                             If text.StartsWith("0 ") Then result = text
                                             Return DialogDriver.Reply(d, DialogResult.OK)
                                         End Function)
                OnBatchChecks(Sub(f)
                                  Dim row = Rows(f).Single(Function(r) CStr(r.Cells("Reference").Value) = refs(0))
                                  row.Cells("Select").Value = True
                                  row.Update()
                                  DialogDriver.Ctl(Of Button)(f, "btnSubmit").PerformClick()
                              End Sub)
            Finally
                ' Option 144 goes back to "12", the seeded value BatchType relies on, and the item
                ' is removed.
                SetOption(144, "12")
                Query("DELETE FROM tblBatchCheckItem WHERE Reference = @p0", refs(0))
            End Try
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            ' Only one item is ticked, so exactly one format error is expected, and the summary
            ' reports 0 created and 1 failed.
            Assert.Equal(1, errors)
            Assert.Equal("0 " & SystemGlobals.myResources.LookupResource("CAP_ChecksCreated") & " " & SystemGlobals.myResources.LookupResource("CAP_And") & " 1 " &
                         SystemGlobals.myResources.LookupResource("CAP_FailedToCreate"), result)
            ' Nothing may have been saved for type 1 under the item's reference.
            Assert.Equal(0, ChecksOn(1, refs))
        End Sub

    End Class

End Namespace

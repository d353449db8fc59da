Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>QC overrides (frmResponseAction with clsResponse): a QC action changes a check's flag and quantities and
    ''' tells the supplier; voiding hides or reopens it; and the rules an override must meet before it is saved.</summary>
    <Collection("QC")>
    Public Class OverrideTests
        ''' <summary>
        ''' Every test starts from a started session and a signed-in admin user. Start does its
        ''' setup only on its first call, while SignIn runs again for each test instance.
        ''' </summary>
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        ''' <summary>A completed intake check of 10 cases from supplier 1 (its supplier header row), flagged green.</summary>
        Friend Shared Function NewCheck() As Integer
            ' A random eight-hex-digit comment tags the new row, so the next query finds the
            ' ResponseID just generated rather than a row left by an earlier run.
            Dim comment = "Override " & Guid.NewGuid().ToString("N").Substring(0, 8)
            ' The check is completed (status 1, end date set) with 10 received, checked and
            ' accepted and none rejected. Its recommended and actual flag are both 1, the flag the
            ' tests treat as green.
            QcSession.Execute("INSERT INTO tblResponse (AssessmentID, AssessmentTypeID, UserID, StartDate, EndDate, ResponseStatus, Comments, QuantityReceived, QuantityChecked, QuantityAccepted, QuantityRejected, Recommended_QAFlagID, Actual_QAFlagID) VALUES (1, 1, 2, NOW(3), NOW(3), 1, @p0, 10, 10, 10, 0, 1, 1)", comment)
            Dim id = CInt(QcSession.Scalar("SELECT ResponseID FROM tblResponse WHERE Comments = @p0", comment))
            ' INSERT IGNORE lets every call share header 9101. The first call creates it, and
            ' later calls skip it instead of failing on the duplicate key.
            QcSession.Execute("INSERT IGNORE INTO tblAssessmentHeader (AssessmentHeaderID, AssessmentTypeID, HeaderText, DataTypeID, DataLookupID, HeaderOrder) VALUES (9101, 1, 'Supplier', 9, 1, 1)")
            ' The header answer links the check to source 1 through header 9101;
            ' ProfileReportTests.NewSupplierProduct later repoints this SourceID to its own
            ' supplier.
            QcSession.Execute("INSERT INTO tblResponseHeader (ResponseID, AssessmentHeaderID, Response, SourceID) VALUES (@p0, 9101, 'Greenfield Growers', 1)", id)
            Return id
        End Function

        ''' <summary>Opens the overrides on intake checks, picks the check and the action, lets <paramref name="fill"/> fill the
        ''' panel and presses Update; returns what the screen showed for the check before filling.</summary>
        Private Shared Function Override(id As Integer, action As Integer, fill As Action(Of frmResponseAction)) As String
            ' Set inside the UI-thread lambda and read after Run returns; Run waits for the work,
            ' so the value is filled by then unless the lambda threw.
            Dim shown As String = Nothing
            QcSession.Run(Sub()
                              Dim f As New frmResponseAction
                              f.Show()
                              ' Choosing assessment type 1 fills gridResponses, so it must come
                              ' before the row lookup below.
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboAssessmentType").Value = 1
                              Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridResponses")
                              ' First throws when the grid does not list the check, and Run
                              ' rethrows that on the test thread.
                              Dim row = grid.Rows.Cast(Of UltraGridRow).First(Function(r) CInt(r.Cells("ResponseID").Value) = id)
                              ' The row is made active and selected before the action is picked,
                              ' so the snapshot below shows the defaults the action filled in for
                              ' this check.
                              grid.ActiveRow = row
                              row.Selected = True
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboAction").Value = action
                              ' Snapshot as accepted|notify visible|notify checked|flag; for
                              ' action 10 on a fresh check the test expects 10|True|True|3.
                              shown = String.Join("|", DialogDriver.Ctl(Of NumericUpDown)(f, "numQuantityAccepted").Value,
                                                  DialogDriver.Ctl(Of CheckBox)(f, "chkNotifySupplier").Visible,
                                                  DialogDriver.Ctl(Of CheckBox)(f, "chkNotifySupplier").Checked,
                                                  DialogDriver.Ctl(Of UltraComboEditor)(f, "cboQAFlag").Value)
                              ' The caller's edits come after the snapshot, so the returned text
                              ' reflects the screen's own defaults, not the test's input.
                              fill(f)
                              ' Any message box raised by Update is answered by the handler that
                              ' the caller set on QcSession.Dialogs before calling Override.
                              DialogDriver.Ctl(Of Button)(f, "btnUpdate").PerformClick()
                              f.Close()
                          End Sub)
            Return shown
        End Function

        ''' <summary>
        ''' Builds a handler that matches a dialog by the resource text for key and answers it with
        ''' result. It returns False for any other window, which DialogDriver then records as
        ''' unexpected and cancels.
        ''' </summary>
        Private Shared Function Answer(key As String, result As DialogResult) As Func(Of Form, Boolean)
            Dim text = SystemGlobals.myResources.LookupResource(key)
            Return Function(d) DialogDriver.TextOf(d).Contains(text) AndAlso DialogDriver.Reply(d, result)
        End Function

        <Fact>
        Public Sub RejectAndReplace_OverridesFlagAndQuantitiesAndTellsSupplier()
            Dim id = NewCheck()
            ' Only the save-complete message is answered; any other dialog, such as a refusal,
            ' ends up in Unexpected and fails the assertion below.
            QcSession.Dialogs.Answer(Answer("MSG_SaveComplete", DialogResult.OK))
            ' 6 accepted plus 4 rejected equals the 10 received, and 3 replaced is within the 4
            ' rejected, so the override meets every rule tested in Override_RefusedUnlessComplete.
            Dim shown = Override(id, 10, Sub(f)
                                             DialogDriver.Ctl(Of UltraComboEditor)(f, "cboReason").Value = 2
                                             DialogDriver.Ctl(Of TextBox)(f, "txtComments").Text = "Soft fruit on re-inspection"
                                             DialogDriver.Ctl(Of NumericUpDown)(f, "numQuantityAccepted").Value = 6
                                             DialogDriver.Ctl(Of NumericUpDown)(f, "numQuantityRejected").Value = 4
                                             DialogDriver.Ctl(Of NumericUpDown)(f, "numQuantityReplaced").Value = 3
                                         End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Equal("10|True|True|3", shown)                 ' action 10 proposes red and telling the supplier
            Dim r = QcSession.Query("SELECT Actual_QAFlagID, QAActionID, QuantityAccepted, QuantityRejected, QuantityReplaced, NotificationSent FROM tblResponse WHERE ResponseID = @p0", id).Rows(0)
            Assert.Equal("3|10|6|4|3|True", String.Join("|", r.ItemArray))
            ' The action row is expected under user 1, while the check itself was made by user 2,
            ' so the acting user is stored, not the check's.
            Dim act = QcSession.Query("SELECT Comments, QAActionReasonID, UserID FROM tblResponseAction WHERE ResponseID = @p0", id).Rows(0)
            Assert.Equal("Soft fruit on re-inspection|2|1", String.Join("|", act.ItemArray))
            ' The notification is found by a subject built from the action name, the assessment
            ' type name and the check id.
            Dim mail = QcSession.Query("SELECT SendTo, Subject FROM tblNotification WHERE Subject = @p0", "QC Action: Reject and replace - Intake Check check " & id).Rows(0)
            Assert.Equal("quality@greenfield.example", CStr(mail("SendTo")))
        End Sub

        <Theory>
        <InlineData("Yes", "0|False")>
        <InlineData("No", "1|True")>
        Public Sub VoidCheck_ReopensOrHides(answerVoid As String, expected As String)
            Dim id = NewCheck()
            Dim save = Answer("MSG_SaveComplete", DialogResult.OK)
            ' Yes expects status 0 and not hidden; No expects status 1 and hidden.
            Dim void = Answer("MSG_VoidCheck", If(answerVoid = "Yes", DialogResult.Yes, DialogResult.No))
            ' The void handler is tried first; when it does not match, OrElse passes the window on
            ' to the save handler.
            QcSession.Dialogs.Answer(Function(d) void(d) OrElse save(d))
            ' Action 9 is given only comments; the check's own quantities (10 accepted, 0
            ' rejected) already satisfy the quantity rules.
            Override(id, 9, Sub(f) DialogDriver.Ctl(Of TextBox)(f, "txtComments").Text = "Entered against the wrong delivery")

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Equal(expected, String.Join("|", QcSession.Query("SELECT ResponseStatus, Hidden FROM tblResponse WHERE ResponseID = @p0", id).Rows(0).ItemArray))
            ' the assessor (qcuser) is told of the void
            Assert.Contains("qc.inspector@lanvalor.example", CStr(QcSession.Scalar("SELECT SendTo FROM tblNotification WHERE Subject = @p0", "QC Action: Void check - Intake Check check " & id)))
        End Sub

        ''' <summary>An override is refused, with its message and nothing saved, unless it has comments, accepted plus rejected
        ''' equal to the quantity received, no more replaced than rejected, and a group when the group is to be told.</summary>
        <Theory>
        <InlineData("MSG_TextBlank", "", 10, 0, 0, False)>
        <InlineData("MSG_QuantityReceivedNoMet", "Recount", 5, 2, 0, False)>
        <InlineData("MSG_QuantityReceivedExceeded", "Recount", 8, 4, 0, False)>
        <InlineData("MSG_QuantityRejectedExceeded", "Recount", 6, 4, 5, False)>
        <InlineData("MSG_SelectComboItem", "Recount", 6, 4, 0, True)>
        Public Sub Override_RefusedUnlessComplete(message As String, comments As String, accepted As Integer, rejected As Integer, replaced As Integer, notifyGroup As Boolean)
            Dim id = NewCheck()
            ' Only the text before the first '{' is compared, because placeholders in the resource
            ' are filled in when shown; for "A {0} B" the prefix is "A ".
            Dim expected = SystemGlobals.myResources.LookupResource(message).Split("{"c)(0)
            Dim seen As String = Nothing
            ' Every dialog is closed with OK and its text kept; seen holds the last one, which
            ' must be the refusal.
            QcSession.Dialogs.Answer(Function(d)
                                         seen = DialogDriver.TextOf(d)
                                         Return DialogDriver.Reply(d, DialogResult.OK)
                                     End Function)
            ' Cases trace as: blank comments; 5+2=7 below the 10 received; 8+4=12 above it; 6+4=10
            ' but 5 replaced exceeds 4 rejected; notify group checked with no group chosen.
            Override(id, 10, Sub(f)
                                 DialogDriver.Ctl(Of TextBox)(f, "txtComments").Text = comments
                                 DialogDriver.Ctl(Of NumericUpDown)(f, "numQuantityAccepted").Value = accepted
                                 DialogDriver.Ctl(Of NumericUpDown)(f, "numQuantityRejected").Value = rejected
                                 DialogDriver.Ctl(Of NumericUpDown)(f, "numQuantityReplaced").Value = replaced
                                 DialogDriver.Ctl(Of CheckBox)(f, "chkNotifyGroup").Checked = notifyGroup
                             End Sub)

            Assert.StartsWith(expected, seen)
            ' No action row, with flag 1 and 10 accepted left unchanged, shows the refused
            ' override saved nothing.
            Assert.Equal(0L, CLng(QcSession.Scalar("SELECT COUNT(*) FROM tblResponseAction WHERE ResponseID = @p0", id)))
            Assert.Equal("1|10", String.Join("|", QcSession.Query("SELECT Actual_QAFlagID, QuantityAccepted FROM tblResponse WHERE ResponseID = @p0", id).Rows(0).ItemArray))
        End Sub
    End Class
End Namespace

Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>The Corrective Action Manager (frmCorrectiveActionManager, frmCorrectiveActionUpdate, clsCorrectiveActionManager).</summary>
    <Collection("QC")>
    Public Class CorrectiveActionManagerTests
        ''' <summary>
        ''' xUnit builds a new instance per test, so each test starts the session and signs in
        ''' before it runs.
        ''' </summary>
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        ''' <summary>
        ''' Returns the DataTable that gridCAM is bound to. DirectCast throws if the grid is bound
        ''' to anything else.
        ''' </summary>
        Private Shared Function GridTable(f As Form) As DataTable
            Return DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridCAM").DataSource, DataTable)
        End Function

        <Fact>
        Public Sub FilterByLocationThenBulkComplete()
            ' Actions with status 1, 2 or 7 are moved to 5 first, so the all-open view shows only
            ' the three made below; the count of 3 relies on this.
            QcSession.Execute("UPDATE tblCorrectiveAction SET CAStatusID = 5 WHERE CAStatusID IN (1, 2, 7)")
            Dim a = CorrectiveActionTests.NewCorrectiveAction("Pallet wrap torn")
            Dim b = CorrectiveActionTests.NewCorrectiveAction("Crate lid missing")
            Dim elsewhere = CorrectiveActionTests.NewCorrectiveAction("Cold store door seal")
            ' Moving one action to location 2 leaves a and b at location 1, as NewCorrectiveAction
            ' sets it, which is what the filter below keeps.
            QcSession.Execute("UPDATE tblCorrectiveAction SET LocationID = 2 WHERE CorrectiveActionID = @p0", elsewhere)

            ' The update dialog that the bulk button opens is set to Completed, given an action
            ' text and saved. Any message box is acknowledged with OK.
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d Is frmCorrectiveActionUpdate Then
                                             DialogDriver.Ctl(Of UltraComboEditor)(d, "cboStatus").Value = CInt(eCorrectiveActionStatus.Completed)
                                             DialogDriver.Ctl(Of TextBox)(d, "txtActionTaken").Text = "Re-packed."
                                             DialogDriver.Ctl(Of ToolStripButton)(d, "tbtnSaveClose").PerformClick()
                                             Return True
                                         End If
                                         Return TypeOf d Is frmMessageBox AndAlso DialogDriver.Reply(d, DialogResult.OK)
                                     End Function)
            QcSession.Run(Sub()
                              Dim f As New frmCorrectiveActionManager
                              f.Show()
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboView").Value = 2          ' all open
                              Assert.Equal(3, GridTable(f).Rows.Count)
                              ' With the filter on, by location, criterion 1, the grid must shrink
                              ' to a and b. The IDs are compared sorted, so row order does not
                              ' matter.
                              DialogDriver.Ctl(Of UltraCheckEditor)(f, "chkFilter").Checked = True
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboFilterBy").Value = CInt(eReportFilterID.Location)
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboFilterCriteria").Value = 1
                              Dim rows = GridTable(f)
                              Assert.Equal({a, b}, rows.AsEnumerable().Select(Function(r) CInt(r("CorrectiveActionID"))).OrderBy(Function(i) i).ToArray())
                              ' Ticking the Select column on every remaining row marks them all
                              ' for the bulk update.
                              For Each r As DataRow In rows.Rows
                                  r("Select") = True
                              Next
                              DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnUpdateMultipleCA").PerformClick()
                              ' Completed actions leave the all-open view, so the grid must now be
                              ' empty.
                              Assert.Equal(0, GridTable(f).Rows.Count)
                              f.Close()
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            ' Both selected actions must have status 4, the typed text and user 1 as the
            ' completing user; the action at location 2 must keep status 1.
            Assert.Equal(2, CInt(QcSession.Scalar("SELECT COUNT(*) FROM tblCorrectiveAction WHERE CorrectiveActionID IN (@p0, @p1) AND CAStatusID = 4 AND ActionTaken = 'Re-packed.' AND Completed_UserID = 1", a, b)))
            Assert.Equal(1, CInt(QcSession.Scalar("SELECT CAStatusID FROM tblCorrectiveAction WHERE CorrectiveActionID = @p0", elsewhere)))
        End Sub

        <Fact>
        Public Sub OpeningTheManagerEscalatesOverdueActions()
            ' Two actions are an hour past their deadline, one with type 1 and one without. The
            ' third has type 1 and the default deadline three days ahead.
            Dim typed = CorrectiveActionTests.NewCorrectiveAction("Probe reading high", typeID:=1, deadline:=Date.Now.AddHours(-1))
            Dim untyped = CorrectiveActionTests.NewCorrectiveAction("Hand wash empty", deadline:=Date.Now.AddHours(-1))
            Dim onTime = CorrectiveActionTests.NewCorrectiveAction("Bin not emptied", typeID:=1)

            ' Only constructing clsCorrectiveActionManager is expected to escalate; no form is
            ' shown.
            QcSession.Run(Sub()
                              Dim manager As New clsCorrectiveActionManager
                          End Sub)

            ' The overdue typed action is expected at escalation level 2. It must have
            ' notification group 2, no assigned user, priority 1 and status 1. Its new deadline
            ' must be about four hours ahead; the 3.5 to 4.5 hour window allows for run time.
            Dim row = QcSession.Query("SELECT e.EscalationLevel, c.NotificationGroupID, c.AssignUserID, c.PriorityLevelID, c.DateDeadline, c.CAStatusID FROM tblCorrectiveAction c JOIN tblCorrectiveActionEscalation e ON e.CorrectiveActionEscalationID = c.CorrectiveActionEscalationID WHERE c.CorrectiveActionID = @p0", typed).Rows(0)
            Assert.Equal(2, CInt(row("EscalationLevel")))
            Assert.Equal(2, CInt(row("NotificationGroupID")))
            Assert.Equal(DBNull.Value, row("AssignUserID"))
            Assert.Equal(1, CInt(row("PriorityLevelID")))
            Assert.InRange(CDate(row("DateDeadline")), Date.Now.AddHours(3.5), Date.Now.AddHours(4.5))
            Assert.Equal(1, CInt(row("CAStatusID")))
            ' The overdue action without a type is expected to end up FailedEscalated.
            Assert.Equal(CInt(eCorrectiveActionStatus.FailedEscalated), CInt(QcSession.Scalar("SELECT CAStatusID FROM tblCorrectiveAction WHERE CorrectiveActionID = @p0", untyped)))
            ' The action that is not yet due must stay at escalation level 1.
            Assert.Equal(1, CInt(QcSession.Scalar("SELECT e.EscalationLevel FROM tblCorrectiveAction c JOIN tblCorrectiveActionEscalation e ON e.CorrectiveActionEscalationID = c.CorrectiveActionEscalationID WHERE c.CorrectiveActionID = @p0", onTime)))
        End Sub
    End Class
End Namespace

Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>Logging and editing a corrective action through frmLogCorrectiveAction (clsCorrectiveAction, clsRecordLock).</summary>
    <Collection("QC")>
    Public Class CorrectiveActionTests
        ''' <summary>
        ''' xUnit makes a new instance per test, so each test starts the session and signs in first.
        ''' </summary>
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        ''' <summary>
        ''' Answers only the save-complete message box, matching the form by type name. AndAlso
        ''' short-circuits, so Reply runs only when both checks pass, and every other dialog gets
        ''' False.
        ''' </summary>
        Private Shared Function SaveCompleteOnly(f As Form) As Boolean
            Return f.GetType().Name = "frmMessageBox" AndAlso DialogDriver.TextOf(f) = SystemGlobals.myResources.LookupResource("MSG_SaveComplete") AndAlso DialogDriver.Reply(f, DialogResult.OK)
        End Function

        <Fact>
        Public Sub LogAdHocCorrectiveAction_SavesAssignsAndQueuesAlert()
            ' The eight-character suffix makes the title unique, so the query by CATitle and the
            ' notification subject each find only this action.
            Dim title = "Chiller door left open " & Guid.NewGuid().ToString("N").Substring(0, 8)
            QcSession.Dialogs.Answer(AddressOf SaveCompleteOnly)
            QcSession.Run(Sub()
                              Dim f As New frmLogCorrectiveAction With {.CASource = SystemGlobals.eCorrectiveActionSource.AdHoc}
                              f.Show()
                              DialogDriver.Ctl(Of TextBox)(f, "txtTitle").Text = title
                              DialogDriver.Ctl(Of TextBox)(f, "txtReason").Text = "Door found open at 06:00."
                              DialogDriver.Ctl(Of TextBox)(f, "txtActionRequired").Text = "Close the door and re-check temperatures."
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboLocation").Value = 1
                              DialogDriver.Ctl(Of RadioButton)(f, "radAssignUser").Checked = True
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboAssignTo").Value = 2
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboPriority").Value = 3
                              DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSaveClose").PerformClick()
                              ' Save and Close must leave the form's DialogResult at OK.
                              Assert.Equal(DialogResult.OK, f.DialogResult)
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            ' Rows(0) throws if no action with this title was saved.
            Dim row = QcSession.Query("SELECT CorrectiveActionID, CAStatusID, AssignUserID, LocationID, PriorityLevelID, DateDeadline, LoggedByUserID FROM tblCorrectiveAction WHERE CATitle = @p0", title).Rows(0)
            Assert.Equal(1, CInt(row("CAStatusID")))
            Assert.Equal(2, CInt(row("AssignUserID")))
            Assert.Equal(3, CInt(row("PriorityLevelID")))
            ' User 1 is the signed-in user, recorded as the one who logged the action.
            Assert.Equal(1, CInt(row("LoggedByUserID")))
            ' The deadline is not typed on the form; the test only requires the saved deadline to
            ' be more than 70 hours ahead.
            Assert.True(CDate(row("DateDeadline")) > Date.Now.AddHours(70))
            Dim id = CInt(row("CorrectiveActionID"))
            ' Saving a new action must leave a lock row whose status is Created.
            Assert.Equal(CInt(clsRecordLock.eLockStatus.Created), CInt(QcSession.Scalar("SELECT LockStatus FROM tblRecordLock_CorrectiveAction WHERE CorrectiveActionID = @p0", id)))
            ' The alert is queued in tblNotification under the subject prefix plus the title,
            ' addressed to the expected recipient.
            Assert.Equal("qc.inspector@lanvalor.example", CStr(QcSession.Scalar("SELECT SendTo FROM tblNotification WHERE Subject = @p0", "New Corrective Action: " & title)))
        End Sub

        <Fact>
        Public Sub EditCorrectiveAction_CompletesIt()
            Dim id = NewCorrectiveAction("Label misprint")
            QcSession.Dialogs.Answer(AddressOf SaveCompleteOnly)
            QcSession.Run(Sub()
                              Dim f As New frmLogCorrectiveAction With {.CorrectiveActionID = id}
                              f.Show()
                              ' The form loads the existing action by ID, so the stored title
                              ' shows before any edit.
                              Assert.Equal("Label misprint", DialogDriver.Ctl(Of TextBox)(f, "txtTitle").Text)
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboStatus").Value = CInt(eCorrectiveActionStatus.Completed)
                              DialogDriver.Ctl(Of TextBox)(f, "txtActionTaken").Text = "Labels reprinted and replaced."
                              DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSaveClose").PerformClick()
                              Assert.Equal(DialogResult.OK, f.DialogResult)
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Dim row = QcSession.Query("SELECT CAStatusID, ActionTaken, Completed_UserID, DateCompleted FROM tblCorrectiveAction WHERE CorrectiveActionID = @p0", id).Rows(0)
            ' Completing must store status 4 together with the action text, user 1 as the
            ' completing user and a completion date.
            Assert.Equal(4, CInt(row("CAStatusID")))
            Assert.Equal("Labels reprinted and replaced.", CStr(row("ActionTaken")))
            Assert.Equal(1, CInt(row("Completed_UserID")))
            Assert.NotEqual(DBNull.Value, row("DateCompleted"))
            ' MAX takes the highest lock status recorded for the action, which must equal Updated
            ' after the edit.
            Assert.Equal(CInt(clsRecordLock.eLockStatus.Updated), CInt(QcSession.Scalar("SELECT MAX(LockStatus) FROM tblRecordLock_CorrectiveAction WHERE CorrectiveActionID = @p0", id)))
        End Sub

        ''' <summary>An open ad hoc corrective action assigned to qcuser, saved through clsCorrectiveAction.</summary>
        Friend Shared Function NewCorrectiveAction(title As String, Optional typeID As Integer = 0, Optional deadline As Date? = Nothing, Optional status As Integer = 1) As Integer
            Return QcSession.Run(Function()
                                     Dim ca As New clsCorrectiveAction
                                     ' The empty table from GetCorrectiveActions_Empty supplies
                                     ' the columns the row is filled into. Exactly one row is
                                     ' added and saved.
                                     Dim dt = ca.GetCorrectiveActions_Empty()
                                     Dim r = dt.NewRow()
                                     r("CASourceID") = CInt(SystemGlobals.eCorrectiveActionSource.AdHoc)
                                     r("CATitle") = title
                                     r("CAReason") = "Found during inspection."
                                     r("CARequired") = "Put it right."
                                     r("LocationID") = 1
                                     r("AssignUserID") = 2
                                     r("PriorityLevelID") = 3
                                     ' The type is set only when positive, so the default 0 leaves
                                     ' the column unset and gives an action without a type, as the
                                     ' escalation test needs.
                                     If typeID > 0 Then r("CorrectiveActionTypeID") = typeID
                                     r("DateOccurred") = Date.Now
                                     r("DateLogged") = Date.Now
                                     ' With no deadline passed, the action is due three days from
                                     ' now and so is not overdue.
                                     r("DateDeadline") = If(deadline, Date.Now.AddDays(3))
                                     r("CAStatusID") = status
                                     dt.Rows.Add(r)
                                     Assert.True(ca.SaveCorrectiveActions(dt))
                                     ' The ID is read from the row after the save, so
                                     ' SaveCorrectiveActions must write the new key back into it;
                                     ' a DBNull here would make CInt throw.
                                     Return CInt(r("CorrectiveActionID"))
                                 End Function)
        End Function
    End Class
End Namespace

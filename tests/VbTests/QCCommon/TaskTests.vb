Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>Logging a task (frmLogTask, clsTask) and the task list (frmViewTasks, clsTaskView).</summary>
    <Collection("QC")>
    Public Class TaskTests
        ''' <summary>
        ''' xUnit creates a new instance for each test, so each test starts and signs in to the
        ''' session first.
        ''' </summary>
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        <Fact>
        Public Sub LogTask_SavesItForTheGroup()
            ' The random suffix makes the title unique, so the query after the save finds only
            ' this task.
            Dim title = "Recalibrate scales " & Guid.NewGuid().ToString("N").Substring(0, 6)
            ' AndAlso short-circuits, so Reply is sent only to a frmMessageBox whose text is the
            ' save-complete message. Any other dialog is left unanswered.
            QcSession.Dialogs.Answer(Function(d) TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveComplete") AndAlso DialogDriver.Reply(d, DialogResult.OK))
            QcSession.Run(Sub()
                              ' The form is shown non-modally inside Run, and its controls are
                              ' then filled by name before Save is clicked.
                              Dim f As New frmLogTask
                              f.Show()
                              DialogDriver.Ctl(Of TextBox)(f, "txtTitle").Text = title
                              DialogDriver.Ctl(Of TextBox)(f, "txtDescription").Text = "Scales on line 2 read 20 g heavy."
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboAssignTo").Value = 1
                              DialogDriver.Ctl(Of DateTimePicker)(f, "dtpDeadline").Value = Date.Now.AddDays(2)
                              DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSave").PerformClick()
                              ' Save must set DialogResult to OK. Otherwise the form has not
                              ' completed the save.
                              Assert.Equal(DialogResult.OK, f.DialogResult)
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            ' Rows(0) is this task because the title is unique.
            Dim row = QcSession.Query("SELECT TaskTypeID, NotificationGroupID, CAStatusID, Logged_UserID, DateDeadline FROM tblTask WHERE TaskTitle = @p0", title).Rows(0)
            Assert.Equal(3, CInt(row("TaskTypeID")))
            Assert.Equal(1, CInt(row("NotificationGroupID")))
            Assert.Equal(1, CInt(row("CAStatusID")))
            Assert.Equal(1, CInt(row("Logged_UserID")))
        End Sub

        <Fact>
        Public Sub TaskList_ShowsTheUsersActionsAndTasks()
            Dim caID = CorrectiveActionTests.NewCorrectiveAction("Broken pallet in bay 4")
            ' Assigns the corrective action to user id 1, the same id asserted as the logger in
            ' the save test.
            QcSession.Execute("UPDATE tblCorrectiveAction SET AssignUserID = 1 WHERE CorrectiveActionID = @p0", caID)
            QcSession.Execute("INSERT INTO tblTask (TaskTypeID, TaskTitle, TaskDescription, NotificationGroupID, DateDeadline, CAStatusID) VALUES (3, 'Sweep cold store', 'Sweep it.', 1, @p0, 1)", Date.Now.AddDays(1))
            QcSession.Dialogs.Answer(Nothing)
            Dim actions As DataTable = Nothing
            QcSession.Run(Sub()
                              ' Set before the form is created and shown, so the view is chosen
                              ' when it loads.
                              SystemGlobals.myForms.CustomAction = "TaskViewID=3"
                              Dim f As New frmViewTasks
                              f.Show()
                              ' The grid's table is captured before Close, so the assertions below
                              ' can read it after the form has gone.
                              actions = DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridTasks").DataSource, DataTable)
                              f.Close()
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            ' In this list, corrective actions show as ActionType 1 and are matched by ActionID.
            ' Tasks show as ActionType 2 and are matched by title.
            Assert.Contains(actions.AsEnumerable(), Function(r) CInt(r("ActionType")) = 1 AndAlso CInt(r("ActionID")) = caID)
            Assert.Contains(actions.AsEnumerable(), Function(r) CInt(r("ActionType")) = 2 AndAlso CStr(r("Title")) = "Sweep cold store")
        End Sub

        <Fact>
        Public Sub LogTask_EditingATaskWithoutDeadline_Saves()
            Dim title = "Clean drains " & Guid.NewGuid().ToString("N").Substring(0, 6)
            ' The row is inserted without DateDeadline, so the task starts with a NULL deadline.
            QcSession.Execute("INSERT INTO tblTask (TaskTypeID, TaskTitle, TaskDescription, NotificationGroupID, CAStatusID) VALUES (3, @p0, 'Drains in bay 2.', 1, 1)", title)
            Dim id = CInt(QcSession.Scalar("SELECT TaskID FROM tblTask WHERE TaskTitle = @p0", title))
            QcSession.Dialogs.Answer(Function(d) TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = SystemGlobals.myResources.LookupResource("MSG_SaveComplete") AndAlso DialogDriver.Reply(d, DialogResult.OK))
            QcSession.Run(Sub()
                              ' TaskID is set in the initializer before Show, so the form opens
                              ' the existing task instead of a new one.
                              Dim f As New frmLogTask With {.TaskID = id}
                              f.Show()
                              DialogDriver.Ctl(Of TextBox)(f, "txtDescription").Text = "Drains in bays 2 and 3."
                              DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSave").PerformClick()
                              Assert.Equal(DialogResult.OK, f.DialogResult)
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Dim row = QcSession.Query("SELECT TaskDescription, DateDeadline FROM tblTask WHERE TaskID = @p0", id).Rows(0)
            Assert.Equal("Drains in bays 2 and 3.", CStr(row("TaskDescription")))
            ' Saving an edit that leaves the deadline untouched must keep it NULL and not write
            ' the picker's date.
            Assert.Equal(DBNull.Value, row("DateDeadline"))
        End Sub
    End Class
End Namespace

' Shows a dialog that creates or edits one task record held by clsTask. Load fills the lookup
' combos and then, for an existing task, copies each column of the current row into the tlpTask
' control whose Tag names that column. SaveData runs ValidateData, copies the controls back into
' the row the same way, stamps logging and completion details, and calls Task.SaveTask. TaskID
' must be set before the form loads, because Load builds Task from it. The form returns
' DialogResult OK only after a successful save, and it removes itself from myForms when closed.
Imports Lanvalor.QC.Common.LocalizationFunctions
Imports Infragistics.Win.UltraWinEditors

Public Class frmLogTask
    ''' <summary>
    ''' Set by the caller before showing the form. A value above zero loads that task, and zero or
    ''' less starts a new one.
    ''' </summary>
    Public TaskID As Integer
    ''' <summary>
    ''' Created in Load, and SaveData reads and writes its CurrentTask row.
    ''' </summary>
    Private Task As clsTask
    Private Lookup As New clsDataLookup

    Private Sub frmLogTask_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        myForms.Remove(Me, False)
    End Sub

    Private Sub frmLogTask_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            FormatControls(Me)
            SetCaptions()

            'Set Fonts
            Dim NewFont As New System.Drawing.Font("Verdana", CType(QMSSettings.Item("FontSize"), Single))
            ' The size comes from the FontSize setting, converted to Single, so a missing or
            ' non-numeric setting throws and is caught below.
            Me.Font = NewFont

            'resize form
            If Me.Owner IsNot Nothing Then
                ' Worked example: an owner of 1000 x 800 gives a dialog of 800 x 640 placed at
                ' 100, 80 from the owner's top-left corner. Left and Top are offset from its position.
                Me.Width = Owner.Width * 0.8
                Me.Left = Owner.Left + Owner.Width * 0.1
                Me.Height = Owner.Height * 0.8
                Me.Top = Owner.Top + Owner.Height * 0.1
            End If

            ' The assign-to list is filled before the row values are copied, so the Value
            ' assignment below can match an existing item.
            FillUltraComboCmd(cboAssignTo, Lookup.GetNotificationGroupsCommand(), "", Nothing)

            ' The custom format makes both pickers show the pattern from DateTimeFormat() instead
            ' of the default long date.
            dtpStart.Format = DateTimePickerFormat.Custom
            dtpStart.CustomFormat = DateTimeFormat()
            dtpDeadline.Format = DateTimePickerFormat.Custom
            dtpDeadline.CustomFormat = DateTimeFormat()

            'Set up controls for values
            Task = New clsTask(TaskID)

            If TaskID > 0 Then

                ' Either branch fills the status list from the command built for the task's
                ' current status, so the choices offered depend on that status.
                If NullToZero(Task.CurrentTask("CAStatusID")) >= 4 Then
                    FillUltraComboCmd(cboStatus, Lookup.GetCAStatusCommand(Task.CurrentTask("CAStatusID")), "", Nothing)
                Else
                    FillUltraComboCmd(cboStatus, Lookup.GetCAStatusCommand(Task.CurrentTask("CAStatusID")), "", Nothing)
                End If

                ' Each Tag holds a column name of CurrentTask. Only direct children of tlpTask are
                ' visited, and controls with an empty Tag are skipped.
                For Each ctl As Control In tlpTask.Controls
                    If ctl.Tag <> "" Then
                        If TypeOf (ctl) Is TextBox Then
                            With DirectCast(ctl, TextBox)
                                .Text = ConvString(Task.CurrentTask.Item(.Tag))
                            End With
                        ElseIf TypeOf (ctl) Is UltraComboEditor Then
                            With DirectCast(ctl, UltraComboEditor)
                                ' A null or zero id leaves the combo with no selection instead of
                                ' trying to match the value 0.
                                If NullToZero(Task.CurrentTask.Item(.Tag)) = 0 Then
                                    .SelectedIndex = -1
                                Else
                                    .Value = Task.CurrentTask.Item(.Tag)
                                End If
                            End With
                        ElseIf TypeOf (ctl) Is DateTimePicker Then
                            With DirectCast(ctl, DateTimePicker)
                                ' A null date unchecks the picker, which SaveData turns back into
                                ' DBNull.
                                If IsNull(Task.CurrentTask.Item(.Tag)) Then
                                    .Checked = False
                                Else
                                    .Checked = True
                                    .Value = CType(Task.CurrentTask.Item(.Tag), DateTime)
                                End If
                            End With
                        End If
                    End If
                Next

                ' Tasks of type 1 or 2 lock their core fields. Status and any other tagged
                ' controls stay editable, while tasks logged here are saved as type 3 and stay
                ' fully editable.
                If NullToZero(Task.CurrentTask("TaskTypeID")) < 3 Then
                    txtTitle.Enabled = False
                    txtDescription.Enabled = False
                    cboAssignTo.Enabled = False
                    dtpStart.Enabled = False
                    dtpDeadline.Enabled = False
                End If

                ' Status 5 disables the whole table and Save, so the record can only be viewed and
                ' closed.
                If NullToZero(Task.CurrentTask("CAStatusID")) = 5 Then
                    tlpTask.Enabled = False
                    tbtnSave.Enabled = False
                End If
            Else
                ' A new task starts with both pickers at the current time and with the status list
                ' built for status 1, preselecting its first item.
                dtpStart.Value = Date.Now
                dtpDeadline.Value = Date.Now
                FillUltraComboCmd(cboStatus, Lookup.GetCAStatusCommand(1), "", Nothing)
                cboStatus.SelectedIndex = 0
            End If
        Catch ex As Exception
            ' Errors are logged at low level, and the form still opens with whatever was filled
            ' before the failure.
            ErrLog.WriteToErrLog(ex, "frmLogTask_Load", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub

    Private Sub tbtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbtnClose.Click
        ' Cancel tells the caller that nothing was saved.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cbo_ItemNotInList(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.ValidationErrorEventArgs) Handles cboStatus.ItemNotInList, cboAssignTo.ItemNotInList
        ' Cleared text lets focus leave the combo, while other unmatched text keeps the editor's
        ' default handling.
        If e.InvalidText = vbNullString Then
            e.RetainFocus = False
        End If
    End Sub

    Private Sub tbtnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbtnSave.Click
        ' The form closes with OK only after a successful save, and on failure it stays open for
        ' correction.
        If SaveData() Then
            CustomMessageBox(myResources.LookupResource("MSG_SaveComplete"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 0, 0)
            DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Function ValidateData() As Boolean
        ' Each failed check shows a message, focuses the offending control and exits while this is
        ' still False. The checks run in order, so only the first problem is reported.
        Dim retval As Boolean = False

        Try
            'Title/Summary must be filled
            If txtTitle.TextLength = 0 Then
                CustomMessageBox(myResources.LookupResource("MSG_TextBlank"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                txtTitle.Focus()
                Exit Function
            End If

            'Description must be filled in
            If txtDescription.TextLength = 0 Then
                CustomMessageBox(myResources.LookupResource("MSG_TextBlank"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                txtDescription.Focus()
                Exit Function
            End If

            'Assign To must be selected
            If cboAssignTo.SelectedIndex = -1 Then
                CustomMessageBox(myResources.LookupResource("MSG_SelectComboItem"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                Me.cboAssignTo.Focus()
                Exit Function
            End If

            'Check deadline dateTimePicker
            If cboStatus.Value < 4 Then
                ' The deadline is checked only for a status below 4, and an unchecked deadline is
                ' ignored. For example, status 2 with yesterday's deadline is rejected, while
                ' status 4 with the same deadline passes.
                If dtpDeadline.Checked AndAlso dtpDeadline.Value < Date.Now Then
                    CustomMessageBox(myResources.LookupResource("MSG_DateFuture"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                    dtpDeadline.Focus()
                    Exit Function
                End If

            End If

            'Status must be selected
            If cboStatus.SelectedIndex = -1 Then
                CustomMessageBox(myResources.LookupResource("MSG_SelectComboItem"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                Me.cboStatus.Focus()
                Exit Function
            End If

            'All checks passed
            retval = True

        Catch ex As Exception
            ' An exception during validation counts as a failure.
            ErrLog.WriteToErrLog(ex, "frmLogTask ValidateData", eErrorLevel.Low, "", False, 0)
        End Try

        Return retval
    End Function

    Private Function SaveData() As Boolean
        Dim retval As Boolean = False

        If ValidateData() Then
            Try
                ' A Detached row is a new task not yet in a table, so the type, logged time, user
                ' and machine are stamped only once, at creation.
                If Task.CurrentTask.RowState = DataRowState.Detached Then
                    Task.CurrentTask("TaskTypeID") = 3
                    Task.CurrentTask("DateLogged") = Date.Now
                    Task.CurrentTask("Logged_UserID") = myUser.UserID
                    Task.CurrentTask("Logged_MachineName") = My.Computer.Name
                End If

                ' This is captured before the loop below overwrites CAStatusID from the status
                ' combo.
                Dim WasCompleted As Boolean = (NullToZero(Task.CurrentTask("CAStatusID")) = 4)

                For Each ctl As Control In tlpTask.Controls
                    If ctl.Tag <> "" Then
                        If TypeOf (ctl) Is TextBox Then
                            With DirectCast(ctl, TextBox)
                                ' Empty text is stored through ZeroLenToNull, matching the
                                ' ConvString used on load.
                                Task.CurrentTask.Item(.Tag) = ZeroLenToNull(.Text)
                            End With
                        ElseIf TypeOf (ctl) Is UltraComboEditor Then
                            With DirectCast(ctl, UltraComboEditor)
                                ' A combo value of zero or less is stored as DBNull, the reverse
                                ' of the unselected state set on load.
                                If .Value > 0 Then
                                    Task.CurrentTask.Item(.Tag) = .Value
                                Else
                                    Task.CurrentTask.Item(.Tag) = DBNull.Value
                                End If
                            End With
                        ElseIf TypeOf (ctl) Is DateTimePicker Then
                            With DirectCast(ctl, DateTimePicker)
                                If Not .Checked Then
                                    ' An unchecked picker clears the column, so a deadline or
                                    ' start date can be removed.
                                    Task.CurrentTask.Item(.Tag) = DBNull.Value
                                Else
                                    Task.CurrentTask.Item(.Tag) = .Value
                                End If
                            End With
                        Else
                            Debugger.Break()
                        End If
                    End If
                Next

                ' This runs only when the status becomes 4, so re-saving a completed task
                ' keeps its completion time, user and machine.
                If cboStatus.Value = 4 AndAlso Not WasCompleted Then
                    Task.CurrentTask("DateCompleted") = Date.Now
                    Task.CurrentTask("Completed_UserID") = myUser.UserID
                    Task.CurrentTask("Completed_MachineName") = My.Computer.Name
                End If

                ' The form's result depends on SaveTask, so a false return keeps the dialog open.
                retval = Task.SaveTask()

            Catch ex As Exception
                ' Logged at high level. The function then returns False and the user's entries
                ' stay on the form.
                ErrLog.WriteToErrLog(ex, "frmLogTask SaveData", eErrorLevel.High, "", False, 0)
            End Try
        End If

        Return retval
    End Function

    Private Sub SetCaptions()
        ' Every caption comes from the resource lookup, so the form follows the current language.
        Me.Text = myResources.LookupResource("CAP_LogTask")

        lblComments.Text = myResources.LookupResource("CAP_Comments")
        lblStart.Text = myResources.LookupResource("CAP_Start")
        lblStatus.Text = myResources.LookupResource("CAP_Status")
        lblNotificationGroup.Text = myResources.LookupResource("CAP_AssignTo")
        lblDescription.Text = myResources.LookupResource("CAP_Description")
        lblTitle.Text = myResources.LookupResource("CAP_Title")
        lblDeadline.Text = myResources.LookupResource("CAP_Deadline")
        tbtnSave.Text = myResources.LookupResource("CAP_andSave")
        tbtnClose.Text = myResources.LookupResource("CAP_andClose")
    End Sub

End Class

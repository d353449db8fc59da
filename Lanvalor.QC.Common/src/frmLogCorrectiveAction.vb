' Edits one corrective action record held as a DataRow in a DataTable. The record is either loaded
' by ID or created new and tied to an assessment or an assessment question. Load fills the lookup
' combos and fetches or creates the table. BindCorrectiveAction then copies row fields into
' controls by matching each control's Tag to a column name, and SaveData copies the controls back
' through the same Tag mapping once ValidateData passes. Changing the type pulls escalation
' defaults that prefill and lock fields; priority and occurred-date changes recompute the
' deadline, and the deadline drives the reminder date, with blnIsBinding stopping these handlers
' from overwriting values during binding.
Option Explicit On
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors

''' <summary>
''' Callers set the public fields below before the form loads, because Load reads them to choose
''' between loading an existing record and creating one.
''' </summary>
Public Class frmLogCorrectiveAction
    ''' <summary>
    ''' A value above zero makes Load fetch that record; zero or less starts a new record and
    ''' removes the audit trail tab.
    ''' </summary>
    Public CorrectiveActionID As Integer
    ''' <summary>
    ''' For a new record a caller may pass a table that already holds sibling records, which Load
    ''' keeps and FillPreviousCombo filters; otherwise Load fetches an empty one.
    ''' </summary>
    Public CorrectiveActionDataTable As DataTable
    ''' <summary>
    ''' Chooses the filter built in Load and whether SaveData writes to the database; for an
    ''' existing record Load replaces it with the row's CASourceID, and zero becomes AdHoc for a new
    ''' record.
    ''' </summary>
    Public CASource As SystemGlobals.eCorrectiveActionSource
    ''' <summary>
    ''' When above zero it becomes the new row's SourceObjectID and narrows the sibling filter to
    ''' that object.
    ''' </summary>
    Public CASourceObjectID As Integer
    ' Optional filter values to aid the location change.
    Public CALocation As Integer
    ''' <summary>
    ''' Load saves the caller's value before binding and restores it afterwards, because
    ''' BindCorrectiveAction resets it from the row's CorrectiveActionTypeID; above zero on a new
    ''' record it preselects and locks cboCAType.
    ''' </summary>
    Private _CATypeID As Integer
    Public Property CATypeID() As Integer
        Get
            Return _CATypeID
        End Get
        Set(ByVal Value As Integer)
            _CATypeID = Value
        End Set
    End Property

    ''' <summary>
    ''' Appended to the reason on a new record with a preset type, after a line break if the reason
    ''' doesn't already end with one.
    ''' </summary>
    Public DefaultReasonAppendText As String
    ''' <summary>
    ''' Set from the escalation row's ReminderAlert when the type changes outside binding;
    ''' UpdateReminderDateFromUI reads it to decide whether the reminder checkbox follows the
    ''' deadline checkbox.
    ''' </summary>
    Private _HasReminderAlert As Boolean
    Private Property HasReminderAlert() As Boolean
        Get
            Return _HasReminderAlert
        End Get
        Set(ByVal Value As Boolean)
            _HasReminderAlert = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored on new rows whose source is an assessment question, and part of the sibling filter
    ''' when there is no source object.
    ''' </summary>
    Public AssessmentQuestionID As Integer
    ''' <summary>
    ''' Loaded in BindAttachments when the caller passes nothing; it holds attachments for several
    ''' records, told apart by SourceObjectID or, before save, by TempID.
    ''' </summary>
    Public CorrectiveActionAttachments As DataTable
    ''' <summary>
    ''' A nonzero value trims the supplier list in cboAssignTo to this one supplier, and zero
    ''' disables supplier assignment for assessment sources.
    ''' </summary>
    Public SupplierID As Integer

    ''' <summary>
    ''' Written to the row on save and added to the question filter only when above zero.
    ''' </summary>
    Public Postfix As Integer = 0 ' Assessment Question Postfix

    Private CorrectiveAction As New clsCorrectiveAction
    ''' <summary>
    ''' The record currently bound to the controls; Nothing means BindCorrectiveAction will create a
    ''' new detached row.
    ''' </summary>
    Private rowAction As DataRow
    ''' <summary>
    ''' Set by ValidateData when status 5 needs a sign-off and read by SaveData for SignOff_UserID,
    ''' so SaveData relies on ValidateData having run first in the same pass.
    ''' </summary>
    Private userSignOff As clsUser
    Private Attachment As New clsAttachment
    ''' <summary>
    ''' Row filter for sibling records, built in Load; it stays empty for sources other than the two
    ''' assessment types.
    ''' </summary>
    Private strCAFilter As String = ""
    Private Lookup As New clsDataLookup
#Region "Form-wide Variables"
    ''' <summary>
    ''' True while BindCorrectiveAction writes controls, so UpdateDateDeadline and
    ''' cboCAType_ValueChanged treat the change as loading rather than user input.
    ''' </summary>
    Private blnIsBinding As Boolean = False
    ''' <summary>
    ''' Set when the chosen type's escalation row is marked Mandatory; FormClosing then refuses to
    ''' close until a save succeeds.
    ''' </summary>
    Private blnForceSave As Boolean = False
    ''' <summary>
    ''' Set after any successful SaveData, lifting the forced-save block in FormClosing.
    ''' </summary>
    Private blnHasSaved As Boolean = False
#End Region

    ''' <summary>
    ''' Used by the Review button to record a review and by the audit trail tab to read the history.
    ''' </summary>
    Private RecordLock As New clsRecordLock
    Private Admin As New clsTTAdmin
#Region "Form-wide Variables"
    ' variables for escalation occurrence interval
    Private diEscalation As DateInterval
    Private intEscalationInterval As Integer
#End Region

    Private Sub frmLogCorrectiveAction_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        myForms.Remove(Me, False)                   ' Remove the form from myForms
    End Sub


    ''' <summary>
    ''' Closing is blocked only when a mandatory type was chosen, the dialog result isn't OK and
    ''' nothing has been saved yet; Save and Close sets OK after saving, so it always passes.
    ''' </summary>
    Private Sub frmLogCorrectiveAction_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If blnForceSave AndAlso _
           Not DialogResult = Windows.Forms.DialogResult.OK AndAlso Not blnHasSaved Then
            CustomMessageBox(myResources.LookupResource("MSG_ForceSaveCorrectiveAction"), _
                             SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, 0, 0)
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' F1, F2 and F3 switch to the action, completion and audit trail tabs; other keys do nothing.
    ''' </summary>
    Private Sub frmLogCorrectiveAction_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Shortcut keys
        Select Case e.KeyCode
            Case Keys.F1 : tbcCorrectiveAction.SelectedTab = tabAction
            Case Keys.F2 : tbcCorrectiveAction.SelectedTab = tabComplete
            Case Keys.F3 : tbcCorrectiveAction.SelectedTab = tabAuditTrail
        End Select
    End Sub

    ''' <summary>
    ''' Order matters here: combos are filled before BindCorrectiveAction so the row's values can be
    ''' selected in them, and the table must exist before binding because a new row is built from
    ''' its schema. Any exception is logged and the form stays open.
    ''' </summary>
    Private Sub frmLogCorrectiveAction_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            SystemGlobals.FormatControls(Me)                                    ' Format Controls
            SetCaptions()                                                       ' Set Resource Captions
            Dim Font As New Font("Verdana", QMSSettings("FontSize"))
            Me.Font = Font
            tcboCA.Font = Font
            ' The form is placed 5% in from the owner's edges and sized to 90% of it, at least 600
            ' by 480. Example: a 1000 by 700 owner gives a 900 by 630 form at 50, 35 from the
            ' owner's top-left corner.
            If Me.Owner IsNot Nothing Then
                Me.Left = Me.Owner.Left + Me.Owner.Width * 0.05
                Me.Top = Me.Owner.Top + Me.Owner.Height * 0.05
                If Me.Owner.Width * 0.9 < 600 Then
                    Me.Width = 600
                Else
                    Me.Width = Me.Owner.Width * 0.9
                End If
                If Me.Owner.Height * 0.9 < 480 Then
                    Me.Height = 480
                Else
                    Me.Height = Me.Owner.Height * 0.9
                End If
            End If
            'Application-specific Stuff; QMS Only atm.
            If myForms.AppID = 1 Then
                ' For any other application ID no screen permissions are loaded here.
                myUser.LoadScreenPermissions(28)                                   'load CA permissions
            ElseIf myForms.AppID = 2 Then
                myUser.LoadScreenPermissions(26)                                   'load Bug permissions
            End If

            ' And binds tighter than Or, so supplier assignment is disabled when an assessment or
            ' assessment-question record has no supplier, and always for a CorrectiveAction source
            ' whatever SupplierID holds.
            If SupplierID = 0 And (CASource = SystemGlobals.eCorrectiveActionSource.Assessment _
                                   Or CASource = SystemGlobals.eCorrectiveActionSource.AssessmentQuestion) _
                                  Or CASource = SystemGlobals.eCorrectiveActionSource.CorrectiveAction Then
                radAssignSupplier.Enabled = False
            End If

            ' Only locations returned for the current user are listed; CALocation is applied
            ' afterwards so the value can be matched in the filled list.
            FillUltraComboCmd(cboLocation, _
                              Admin.GetLocationCommand(myUser.UserID), _
                              "", Nothing)
            If CALocation > 0 Then cboLocation.Value = CALocation

            'Fill CA Type combo.
            FillUltraComboCmd(cboCAType, _
                              Lookup.GetCATypeCommand(), "", Nothing)
            ' Set Occurred to today.
            dtpOccurred.Format = DateTimePickerFormat.Custom
            ' Setting the value below raises dtpOccurred_ValueChanged, which runs
            ' UpdateDateDeadline.
            dtpOccurred.CustomFormat = LocalizationFunctions.DateTimeFormat()
            dtpOccurred.Value = DateTime.Now
            'Fill Priority Level combo.
            FillUltraComboCmd(cboPriority, _
                              Lookup.GetPriorityLevelCommand(False), "", Nothing)

            dtpDeadline.Format = DateTimePickerFormat.Custom
            dtpDeadline.CustomFormat = LocalizationFunctions.DateTimeFormat()
            ' Setting the deadline raises dtpDeadline_ValueChanged, which refreshes the reminder
            ' date.
            dtpDeadline.Value = DateTime.Now

            dtpReminderDate.Format = DateTimePickerFormat.Custom
            dtpReminderDate.CustomFormat = LocalizationFunctions.DateTimeFormat()
            ' Derives the reminder from the deadline now that its format is set; with
            ' HasReminderAlert still False, the reminder checkbox is only cleared when the
            ' deadline is unchecked.
            UpdateReminderDateFromUI()

            'Is this an existing CA or a new one?
            If CorrectiveActionID > 0 Then
                'Existing CA.
                tbtnReview.Visible = True
                ' If no row comes back, rowAction stays Nothing and binding creates a new row in
                ' this table instead.
                CorrectiveActionDataTable = CorrectiveAction.GetCorrectiveActions_Individual(CorrectiveActionID)
                If CorrectiveActionDataTable.Rows.Count > 0 Then
                    rowAction = CorrectiveActionDataTable.Rows(0)
                    ' The stored source replaces whatever the caller passed, so later save and
                    ' type checks follow the record.
                    CASource = rowAction("CASourceID")
                End If
                'AuditTrail Grid
                WinGridSettings.FormatWinGrid(gridAuditTrail, False, False)
            Else
                'New CA.
                tbcCorrectiveAction.TabPages.Remove(tabAuditTrail)

                'Has the Source Object been passed?
                Select Case CASource
                    ' Example: CASourceObjectID 42 gives CASourceID = 1 AND SourceObjectID = 42;
                    ' without an object ID only assessment rows with no object match.
                    Case SystemGlobals.eCorrectiveActionSource.Assessment
                        If CASourceObjectID > 0 Then
                            strCAFilter = "CASourceID = 1 AND SourceObjectID = " & CASourceObjectID
                        Else
                            ' Set the Filter for Assessment CA's
                            strCAFilter = "CASourceID = 1 AND SourceObjectID IS NULL"
                        End If
                        ' The New button lets the user add further records for the same
                        ' assessment.
                        tbtnNew.Visible = True
                    Case SystemGlobals.eCorrectiveActionSource.AssessmentQuestion
                        If CASourceObjectID > 0 Then
                            strCAFilter = "CASourceID = 2 AND SourceObjectID = " & CASourceObjectID
                        Else
                            ' With no source object the question ID narrows the rows, and a
                            ' Postfix above zero narrows them further; question 7 with Postfix 2
                            ' gives CASourceID = 2 AND SourceObjectID IS NULL AND
                            ' AssessmentQuestionID = 7 AND Postfix = 2.
                            If Postfix > 0 Then
                                strCAFilter = "CASourceID = 2 AND SourceObjectID IS NULL AND AssessmentQuestionID = " & AssessmentQuestionID & " AND Postfix = " & Postfix
                            Else
                                strCAFilter = "CASourceID = 2 AND SourceObjectID IS NULL AND AssessmentQuestionID = " & AssessmentQuestionID
                            End If
                        End If
                        tbtnNew.Visible = True
                    ' A source of zero is treated as ad hoc, which lets SaveData write it to the
                    ' database.
                    Case 0
                        CASource = SystemGlobals.eCorrectiveActionSource.AdHoc
                End Select
                ' A caller-supplied table is kept so records already in it can be listed and
                ' edited together; otherwise an empty one supplies the schema for NewRow.
                If CorrectiveActionDataTable Is Nothing Then
                    CorrectiveActionDataTable = CorrectiveAction.GetCorrectiveActions_Empty()
                End If
                ' Runs before binding so that, when filtered rows exist, rowAction is set to the
                ' first one and bound instead of a fresh row.
                FillPreviousCombo()
            End If
            ' Title, subtitle and type set by the caller before Load are captured now, because
            ' binding a new row overwrites the text boxes from the row and resets CATypeID.
            Dim blnSetDefaults As Boolean = False
            Dim strTitle As String = txtTitle.Text
            Dim strSubTitle As String = txtSubTitle.Text
            Dim intCAType As Integer = Me.CATypeID
            ' Defaults apply only when no existing or sibling row was found, that is, when binding
            ' creates the row.
            If rowAction Is Nothing Then
                blnSetDefaults = True
            End If
            ' Enable having defaults in sub-form.
            BindCorrectiveAction()
            If blnSetDefaults Then
                txtTitle.Text = strTitle
                txtSubTitle.Text = strSubTitle
                Me.CATypeID = intCAType
                ' Selecting a preset type raises cboCAType_ValueChanged outside binding, which
                ' loads the type's default reason, so the append text below lands after it; the
                ' combo is then locked.
                If Me.CATypeID > 0 Then
                    cboCAType.Value = Me.CATypeID
                    cboCAType.Enabled = False
                    If Not String.IsNullOrEmpty(Me.DefaultReasonAppendText) Then
                        ' Example: reason "Leak" becomes "Leak", a line break, then the append
                        ' text; an empty reason gets the text alone.
                        If Not String.IsNullOrEmpty(txtReason.Text) AndAlso _
                           Not txtReason.Text.EndsWith(Environment.NewLine) Then
                            txtReason.AppendText(Environment.NewLine)
                        End If
                        txtReason.AppendText(Me.DefaultReasonAppendText)
                    End If
                End If
                ' Default to Status ordinal 1 on new.
                cboStatus.SelectedIndex = 0
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLogCorrectiveAction Load", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Lists the sibling records matching strCAFilter in tcboCA so the user can switch between
    ''' them. The combo is shown only when two or more rows match; with one match, that row is just
    ''' made current if none is bound.
    ''' </summary>
    Private Sub FillPreviousCombo()
        Try
            tcboCA.Visible = False
            tcboCA.Items.Clear()
            Select Case CASource
                Case SystemGlobals.eCorrectiveActionSource.Assessment, _
                     SystemGlobals.eCorrectiveActionSource.AssessmentQuestion

                    If strCAFilter = "" Then
                        Exit Sub    'No filter specified
                    End If
                    ' Select filters the in-memory rows, so unsaved rows added by SaveData are
                    ' included.
                    Dim rowsAct As DataRow() = CorrectiveActionDataTable.Select(strCAFilter)
                    If rowsAct.Length = 0 Then Exit Sub

                    ' An already bound row is kept, so refreshing the list after Save leaves the
                    ' current record selected.
                    If rowAction Is Nothing Then
                        rowAction = rowsAct(0)
                    End If

                    If rowsAct.Length > 1 Then
                        For Each rowact As DataRow In rowsAct
                            Dim strKey As String
                            Dim vlToAdd As ValueListItem
                            If Not IsNull(rowact("CorrectiveActionID")) Then
                                ' Keys carry a prefix so tcboCA_SelectedIndexChanged knows which
                                ' column to search: C_15 for saved record 15, T_3 for unsaved
                                ' TempID 3.
                                strKey = "C_" & rowact("CorrectiveActionID")
                            Else
                                strKey = "T_" & rowact("TempID")
                            End If
                            vlToAdd = New ValueListItem(strKey, _
                                                        rowact("CATitle") & IIf(IsNull(rowact("CASubTitle")), "", " (" & rowact("CASubTitle") & ")"))
                            tcboCA.Items.Add(vlToAdd)
                            ' Reference comparison against the bound row picks its entry as the
                            ' selection.
                            If rowact Is rowAction Then
                                tcboCA.SelectedItem = vlToAdd
                            End If
                            tcboCA.Visible = True
                        Next

                    End If
            End Select
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLogCorrectiveAction Load", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub
    Private Sub tbtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnClose.Click
        ' A Cancel result leaves FormClosing's forced-save check in force.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Copies rowAction into the form, first creating and seeding a new detached row when none is
    ''' bound. Controls in the two layout panels are matched to columns by Tag: text boxes get text,
    ''' combos get a value or no selection for zero or null, and date pickers are unchecked for
    ''' null. Assignment radios, type-driven locks and a read-only state for status 5 follow, and
    ''' BindAttachments runs last from Finally.
    ''' </summary>
    Private Sub BindCorrectiveAction()
        'Populate form from rowAction. If rowAction empty, create it.
        Dim blnHasAssignTo As Boolean
        Try
            ' Guard flag for the change handlers; Finally resets it even when binding fails.
            blnIsBinding = True
            If rowAction Is Nothing Then
                'New
                FillUltraComboCmd(cboStatus, _
                                  Lookup.GetCAStatusCommand(1), "", Nothing)  ' Status Workflow filter for New
                ' The row is built from the table's schema but stays detached until SaveData adds
                ' it, so closing without saving leaves the table unchanged.
                rowAction = CorrectiveActionDataTable.NewRow
                rowAction("CASourceID") = CASource
                If CASourceObjectID > 0 Then
                    rowAction("SourceObjectID") = CASourceObjectID
                End If
                If CASource = SystemGlobals.eCorrectiveActionSource.AssessmentQuestion Then
                    rowAction("AssessmentQuestionID") = AssessmentQuestionID
                End If
                rowAction("DateLogged") = DateTime.Now
                ' Example: rows holding TempIDs 1 and 3 give the new row 4, and an empty table
                ' gives 1.
                rowAction("TempID") = GetMaxTempID() + 1
                ' Resetting Occurred raises dtpOccurred_ValueChanged, but UpdateDateDeadline does
                ' nothing because blnIsBinding is True.
                dtpOccurred.Value = DateTime.Now
                If CALocation > 0 Then
                    rowAction("LocationID") = CALocation
                End If
            Else
                'Make sure we have the Complete & Signoff Status in the combo.

                If NullToZero(rowAction("CAStatusID")) >= 4 Then
                    FillUltraComboCmd(cboStatus, _
                                      Lookup.GetCAStatusCommand(rowAction("CAStatusID")), "", Nothing)

                Else
                    FillUltraComboCmd(cboStatus, _
                                      Lookup.GetCAStatusCommand(rowAction("CAStatusID")), "", Nothing)
                End If
            End If


            Dim I As TabPage
            Dim J As Control
            Dim controlArray As TableLayoutPanel


            ' Tabs other than the action tab map to the completion panel.
            For Each I In tbcCorrectiveAction.TabPages
                If I.Name = tabAction.Name Then
                    controlArray = tlpCorrectiveAction
                Else
                    controlArray = tlpCompletion
                End If

                For Each J In controlArray.Controls
                    ' Only controls with a non-empty Tag are bound, and the Tag must name a column
                    ' of the table, or Item throws and the rest of binding goes to the Catch.
                    If J.Tag <> "" Then
                        If TypeOf J Is TextBox Then
                            With DirectCast(J, TextBox)
                                .Text = ConvString(rowAction.Item(.Tag))
                            End With
                        ElseIf TypeOf J Is UltraComboEditor Then
                            With DirectCast(J, UltraComboEditor)
                                ' Zero and null both clear the selection, so a stored 0 reads as
                                ' no value.
                                If NullToZero(rowAction.Item(.Tag)) = 0 Then
                                    .SelectedIndex = -1
                                Else
                                    .Value = rowAction.Item(.Tag)
                                End If
                            End With
                        ElseIf TypeOf J Is System.Windows.Forms.DateTimePicker Then
                            With DirectCast(J, DateTimePicker)
                                ' A null date unchecks the picker and leaves its displayed value
                                ' alone; otherwise the picker is checked and set.
                                If IsNull(rowAction.Item(.Tag)) Then
                                    .Checked = False
                                Else
                                    .Checked = True
                                    .Value = rowAction.Item(.Tag)
                                End If
                            End With
                        End If
                    End If
                Next
                ' Status 5 disables the panel and the Save button, leaving the record read-only;
                ' the check runs for each tab, so both panels end up disabled.
                If NullToZero(rowAction("CAStatusID")) = 5 Then
                    'Disable contols
                    controlArray.Enabled = False
                    tbtnSave.Enabled = False
                End If
            Next

            'Make Assignments.
            blnHasAssignTo = False
            ' One assignment kind is shown, chosen in the order group, user, supplier; checking a
            ' radio fills cboAssignTo through its CheckedChanged handler before the value is set.
            If Not IsNull(rowAction("NotificationGroupID")) Then
                radAssignGroup.Checked = True
                cboAssignTo.Value = rowAction("NotificationGroupID")
                blnHasAssignTo = True
            ElseIf Not IsNull(rowAction("AssignUserID")) Then
                radAssignUser.Checked = True
                cboAssignTo.Value = rowAction("AssignUserID")
                blnHasAssignTo = True
            ElseIf Not IsNull(rowAction("AssignSupplierID")) Then
                radAssignSupplier.Checked = True
                ' A supplier assignment does not set blnHasAssignTo, so the radio locks below
                ' leave supplier records unchanged.
                cboAssignTo.Value = rowAction("AssignSupplierID")
            End If

            ' Set Corrective Action Type, enabling/disabling other fields as needed.
            Me.CATypeID = NullToZero(rowAction.Item("CorrectiveActionTypeID"))
            ' Disable assignment radio buttons for new CA with pre-defined type with a defined assignment.
            If blnHasAssignTo Then
                ' Assignment stays editable only for an untyped record with status 1; a type or
                ' any later status locks all three radios.
                If Me.CATypeID = 0 And NullToZero(rowAction("CAStatusID")) = 1 Then
                    radAssignGroup.Enabled = True
                    radAssignUser.Enabled = True
                    radAssignSupplier.Enabled = True
                Else
                    radAssignGroup.Enabled = False
                    radAssignUser.Enabled = False
                    radAssignSupplier.Enabled = False
                End If
            End If
            ' Disable fields that can't be overriden for a pre-defined Type.
            If Me.CATypeID > 0 Then
                If CASource <> SystemGlobals.eCorrectiveActionSource.AdHoc Then
                    cboCAType.Enabled = False
                End If
                If Not IsNull(cboAssignTo.Value) Then
                    cboAssignTo.Enabled = False
                End If
                If Not IsNull(cboPriority.Value) Then
                    cboPriority.Enabled = False
                End If

                dtpDeadline.Enabled = False
                dtpReminderDate.Enabled = False
            Else
                cboCAType.Enabled = True
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLogCorrectiveAction BindCorrectiveAction", eErrorLevel.Medium, "", False, 0)
        Finally
            blnIsBinding = False
            ' Attachment colouring runs even after a binding error because it sits in Finally.
            BindAttachments()
        End Try
    End Sub
    ''' <summary>
    ''' Turns the attachment button red when the current record has attachments and black otherwise.
    ''' </summary>
    Private Sub BindAttachments()
        Dim strFilter As String
        Try
            If CorrectiveActionAttachments Is Nothing Then
                ' Fetched once, for the record's ID or for zero on a new record; later calls reuse
                ' the table even when the bound row changes.
                CorrectiveActionAttachments = Attachment.GetAttachments(SystemGlobals.eAttachmentSource.CorrectiveAction, NullToZero(rowAction("CorrectiveActionID")))
            End If
            ' Saved records match attachments by SourceObjectID and unsaved ones by TempID, the
            ' same rule tbtnAttachment_Click uses.
            If Not IsNull(rowAction("CorrectiveActionID")) Then
                strFilter = "SourceObjectID='" & rowAction("CorrectiveActionID") & "'"
            Else
                strFilter = "TempID='" & rowAction("TempID") & "'"
            End If
            If CorrectiveActionAttachments.Select(strFilter).Length > 0 Then
                tbtnAttachment.ForeColor = Color.Red
            Else
                tbtnAttachment.ForeColor = Color.Black
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLogCorrectiveAction BindAttachments", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Checks the fields in tab order and stops at the first failure, showing a message, focusing
    ''' the control and switching to its tab. It returns True only when every check passes and, for
    ''' status 5, the sign-off prompt succeeds; an exception is logged and counts as failure.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Dim blnWasValidated As Boolean = False
        Try
            If txtTitle.TextLength = 0 Then
                CustomMessageBox(myResources.LookupResource("MSG_TextBlank"), _
                                 ApplicationName, _
                                 MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, 0, 0)
                txtTitle.Focus()
                tbcCorrectiveAction.SelectedTab = tabAction
                Exit Function
            End If

            If txtReason.TextLength = 0 Then
                CustomMessageBox(myResources.LookupResource("MSG_TextBlank"), _
                                 ApplicationName, _
                                 MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, 0, 0)
                txtReason.Focus()
                tbcCorrectiveAction.SelectedTab = tabAction
                Exit Function
            End If

            If txtActionRequired.TextLength = 0 Then
                CustomMessageBox(myResources.LookupResource("MSG_TextBlank"), _
                                 ApplicationName, _
                                 MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, 0, 0)
                txtActionRequired.Focus()
                tbcCorrectiveAction.SelectedTab = tabAction
                Exit Function
            End If

            'Check value of cboAssignTo. Is it null?
            If cboAssignTo.SelectedIndex = -1 Then
                CustomMessageBox(myResources.LookupResource("MSG_SelectComboItem"), _
                                 ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, 0, 0)
                cboAssignTo.Focus()
                tbcCorrectiveAction.SelectedTab = tabAction
                Exit Function
            End If

            'Check value of dtpOccurred. Can't be later than now.
            If dtpOccurred.Value > DateTime.Now Then
                CustomMessageBox(myResources.LookupResource("MSG_DatePrevious"), _
                                 ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, 0, 0)
                dtpOccurred.Focus()
                tbcCorrectiveAction.SelectedTab = tabAction
                Exit Function
            End If

            ' The future-deadline check runs only when the deadline is checked and editable and
            ' status is below 4, so a type-locked deadline is never rejected here.
            If dtpDeadline.Checked And dtpDeadline.Enabled _
            And cboStatus.Value < 4 Then
                ' Only check for future deadline (FKA Escalation) if we haven't yet signed-off.
                If dtpDeadline.Value < DateTime.Now Then
                    CustomMessageBox(myResources.LookupResource("MSG_DateFuture"), _
                                     ApplicationName, _
                                     MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, 0, 0)
                    dtpDeadline.Focus()
                    tbcCorrectiveAction.SelectedTab = tabAction
                    Exit Function
                End If
            End If

            'Every CA needs to have a status. Have they selected one?
            If cboStatus.SelectedIndex = -1 Then
                CustomMessageBox(myResources.LookupResource("MSG_SelectComboItem"), _
                                 ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, 0, 0)
                cboStatus.Focus()
                tbcCorrectiveAction.SelectedTab = tabComplete
                Exit Function
            End If
            ' Status 4 also needs action-taken text; status 5 opens the sign-off prompt and keeps
            ' the signing user in userSignOff for SaveData.
            Select Case cboStatus.Value
                Case 4
                    'Complete.
                    If txtActionTaken.TextLength = 0 Then
                        CustomMessageBox(myResources.LookupResource("MSG_TextBlank"), _
                                         ApplicationName, _
                                         MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, 0, 0)
                        txtActionTaken.Focus()
                        tbcCorrectiveAction.SelectedTab = tabComplete
                        Exit Function
                    End If
                Case 5
                    'Signed Off.
                    userSignOff = New clsUser()
                    If Not userSignOff.ShowSignOff() Then Exit Function
            End Select
            blnWasValidated = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLogCorrectiveAction ValidateData", eErrorLevel.Low, "", False, 0)
        End Try
        Return blnWasValidated
    End Function
    ''' <summary>
    ''' Runs ValidateData, writes the controls back into rowAction through the same Tag mapping as
    ''' binding, then stamps assignment, completion and sign-off fields. A new row is added to the
    ''' table, and the table and attachments go to the database only for ad hoc, existing, or
    ''' object-linked assessment records. Other records stay in memory, yet the save still counts as
    ''' done.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim blnWasSaved As Boolean = False

        If ValidateData() Then
            'Write changes back to rowAction.
            Try
                Dim I As TabPage
                Dim J As Control
                Dim controlArray As TableLayoutPanel


                For Each I In tbcCorrectiveAction.TabPages
                    If I.Name = tabAction.Name Then
                        controlArray = tlpCorrectiveAction
                    Else
                        controlArray = tlpCompletion
                    End If

                    For Each J In controlArray.Controls
                        If J.Tag <> "" Then
                            If TypeOf J Is TextBox Then
                                With DirectCast(J, TextBox)
                                    ' Empty text is stored as null.
                                    rowAction.Item(.Tag) = ZeroLenToNull(.Text)
                                End With
                            ElseIf TypeOf J Is UltraComboEditor Then
                                With DirectCast(J, UltraComboEditor)
                                    ' Values of zero or below are stored as null, matching
                                    ' binding, which shows null and 0 as no selection.
                                    If .Value > 0 Then
                                        rowAction.Item(.Tag) = .Value
                                    Else
                                        rowAction.Item(.Tag) = DBNull.Value
                                    End If

                                End With
                            ElseIf TypeOf J Is System.Windows.Forms.DateTimePicker Then
                                With DirectCast(J, DateTimePicker)
                                    ' A picker without a checkbox always saves its value; one with
                                    ' a checkbox saves null when unchecked.
                                    If Not .Checked And .ShowCheckBox Then
                                        rowAction.Item(.Tag) = DBNull.Value
                                    Else
                                        rowAction.Item(.Tag) = .Value
                                    End If

                                End With
                            Else
                                Debugger.Break()
                            End If
                        End If
                    Next
                Next

                'Have to do assignments separately because both assign UL's share the same table column.
                'There are three fields to check.
                If radAssignGroup.Checked Then
                    rowAction("NotificationGroupID") = cboAssignTo.Value
                    rowAction("AssignUserID") = DBNull.Value
                    rowAction("AssignSupplierID") = DBNull.Value
                ElseIf radAssignUser.Checked Then
                    rowAction("NotificationGroupID") = DBNull.Value
                    rowAction("AssignUserID") = cboAssignTo.Value
                    rowAction("AssignSupplierID") = DBNull.Value
                ElseIf radAssignSupplier.Checked Then
                    rowAction("NotificationGroupID") = DBNull.Value
                    rowAction("AssignUserID") = DBNull.Value
                    rowAction("AssignSupplierID") = cboAssignTo.Value
                End If
                ' Completion and sign-off are stamped with the current time, user and machine name
                ' each time the record is saved at that status.
                Select Case cboStatus.Value
                    Case 4
                        'Complete.
                        rowAction("DateCompleted") = DateTime.Now
                        rowAction("Completed_UserID") = myUser.UserID
                        rowAction("Completed_MachineName") = My.Computer.Name
                    Case 5
                        'Signed Off.
                        rowAction("DateSignedOff") = DateTime.Now
                        rowAction("SignOff_UserID") = userSignOff.UserID
                        rowAction("SignOff_MachineName") = My.Computer.Name
                End Select
                If Postfix > 0 Then
                    rowAction("Postfix") = Postfix
                End If

                ' A new row is detached until here; adding it lets the database save and the
                ' sibling list see it.
                If rowAction.RowState = DataRowState.Detached Then
                    CorrectiveActionDataTable.Rows.Add(rowAction)
                End If

                ' Don't save placeholder assessment records. We must have an existing SourceObjectID
                If CASource = SystemGlobals.eCorrectiveActionSource.AdHoc _
                Or CorrectiveActionID > 0 _
                Or (CASource = SystemGlobals.eCorrectiveActionSource.Assessment And CASourceObjectID > 0) Then
                    ' A failed save returns False without setting either saved flag.
                    If Not CorrectiveAction.SaveCorrectiveActions(CorrectiveActionDataTable, Nothing) Then Exit Function

                    'Take care of linking tempid attachments to new CA's now that they are db-assigned.
                    For Each rowAttach As DataRow In CorrectiveActionAttachments.Select("SourceObjectID = 0 AND TempID IS NOT NULL")
                        Dim rowFound As DataRow() = _
                            CorrectiveActionDataTable.Select("TempID='" & rowAttach("TempID") & "'")
                        If rowFound.Length > 0 Then
                            rowAttach("SourceObjectID") = rowFound(0)("CorrectiveActionID")
                        End If
                    Next
                    Attachment.SaveAttachments(CorrectiveActionAttachments)
                End If

                blnWasSaved = True
                blnHasSaved = True
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmLogCorrectiveAction SaveData", eErrorLevel.High, "", False, 0)
            End Try
        End If
        Return blnWasSaved
    End Function
    Private Sub tbtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnSave.Click
        If SaveData() Then
            CustomMessageBox(myResources.LookupResource("MSG_SaveComplete"), ApplicationName, _
                             MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 0, 0)
            ' The sibling list is rebuilt so a newly added row appears, with the bound row still
            ' selected.
            FillPreviousCombo()
        End If
    End Sub
    ''' <summary>
    ''' Typed text that matches no item shows a warning and keeps focus; an empty entry is accepted
    ''' and lets focus leave.
    ''' </summary>
    Private Sub cbo_ItemNotInList(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.ValidationErrorEventArgs) Handles cboStatus.ItemNotInList, cboLocation.ItemNotInList, cboCAType.ItemNotInList, cboPriority.ItemNotInList, cboAssignTo.ItemNotInList
        If e.InvalidText = Nothing Then
            e.RetainFocus = False
        Else
            CustomMessageBox(myResources.LookupResource("MSG_SelectComboItem"), _
                             ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, 0, 0)
            e.RetainFocus = True
        End If
    End Sub
    ' Update the maintenance for Priority
    Private Sub cboPriority_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPriority.ValueChanged
        UpdateDateDeadline()
    End Sub
    ''' <summary>
    ''' Recomputes the deadline from priority and occurred date unless the type's escalation defines
    ''' an interval field, in which case the deadline stays as cboCAType_ValueChanged set it. It
    ''' does nothing while binding or without a priority, and checks the deadline box whenever it
    ''' runs.
    ''' </summary>
    Private Sub UpdateDateDeadline()
        Try
            ' Get the appropriate Deadline value for calculation of DateDeadline,
            ' which we're faking with the dtpEscalation date.
            If Not blnIsBinding And Not IsNull(cboPriority.Value) Then
                dtpDeadline.Checked = True
                Dim dtEscalation As DataTable = CorrectiveAction.GetCAEscalation(CInt(cboCAType.Value))
                If dtEscalation.Rows.Count > 0 Then
                    Dim row As DataRow = dtEscalation.Rows(0)
                    ' Use the Priority deadline unless an escalation interval is defined for the CA Type.
                    If IsNull(row("IntervalNumber")) And IsNull(row("IntervalUnit")) Then
                        dtpDeadline.Value = CorrectiveAction.GetCorrectiveActionDeadline(cboPriority.Value, dtpOccurred.Value)
                    End If
                Else
                    ' A type with no escalation row leaves the priority alone to set the deadline.
                    dtpDeadline.Value = CorrectiveAction.GetCorrectiveActionDeadline(cboPriority.Value, dtpOccurred.Value)
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLogCorrectiveAction cboPriority_ValueChanged", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the reminder in step with the deadline: it shares the deadline's enabled state, takes
    ''' the default reminder derived from the deadline when one exists, and is checked only when the
    ''' type asks for a reminder and the deadline is checked. Without a reminder alert, the reminder
    ''' checkbox keeps the user's choice unless the deadline is unchecked.
    ''' </summary>
    Private Sub UpdateReminderDateFromUI()
        dtpReminderDate.Enabled = dtpDeadline.Enabled
        Dim reminder As Date? = clsCorrectiveAction.DefaultReminderDate(dtpDeadline.Value)
        If reminder.HasValue Then
            dtpReminderDate.Value = reminder.Value
        End If

        If Me.HasReminderAlert Then
            If dtpDeadline.Checked Then
                ' With an alert, a checked deadline checks the reminder only when a default date
                ' could be derived.
                dtpReminderDate.Checked = reminder.HasValue
            Else
                dtpReminderDate.Checked = False
            End If
        Else
            If Not dtpDeadline.Checked Then
                dtpReminderDate.Checked = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies a type's escalation rules. While binding an existing record it only locks fields
    ''' that already hold values. On a user change it clears reason, action, assignment, priority
    ''' and deadline, refills them from the type's first escalation row and locks what that row
    ''' defines; clearing the type unlocks the fields.
    ''' </summary>
    Private Sub cboCAType_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCAType.ValueChanged
        ' Update fields when Corrective Action Type pre-defines or overrides supporting fields.
        Dim dtEscalation As DataTable
        Try
            If cboCAType.SelectedIndex <> -1 Then
                If blnIsBinding Then      ' Loading existing record.
                    ' Note: Setting binding property in .Load(), so this will not alter data entry preferences.
                    ' Allow assignment to be changed when in an Assessment.
                    If (radAssignGroup.Checked Or radAssignUser.Checked) Then
                        radAssignGroup.Enabled = False
                        radAssignUser.Enabled = False
                    End If 'Else leave the radAsgnGroup & radAsgnUser active for changing.
                    If cboAssignTo.SelectedIndex <> -1 Then
                        cboAssignTo.Enabled = False
                    End If

                    If cboPriority.SelectedIndex <> -1 Then       ' Will only be a selected index in rowAction if set prior to blnIsBinding
                        cboPriority.Enabled = False
                        dtpDeadline.Enabled = False
                    End If
                    UpdateReminderDateFromUI()
                Else                    ' This is real-time.
                    ' Enabled radAssign, cboAssign & cboPriority for changing. Clear everything.
                    ' All will now be set from controls in this sub.
                    radAssignGroup.Enabled = True
                    radAssignUser.Enabled = True
                    cboAssignTo.Enabled = True
                    cboPriority.Enabled = True
                    dtpDeadline.Enabled = True
                    ' Clear existing CA data.
                    txtReason.Clear()
                    txtActionRequired.Clear()
                    radAssignGroup.Checked = False
                    radAssignUser.Checked = False
                    radAssignSupplier.Checked = False
                    cboAssignTo.Clear()
                    cboPriority.Clear()
                    ' The deadline is unchecked and reset to now so the escalation or priority
                    ' logic below starts fresh.
                    dtpDeadline.Checked = False
                    dtpDeadline.Value = DateTime.Now

                    dtEscalation = CorrectiveAction.GetCAEscalation(CInt(cboCAType.Value))
                    If dtEscalation.Rows.Count > 0 Then
                        Dim row As DataRow = dtEscalation.Rows(0)
                        ' Any nonzero ReminderAlert, e.g. -1 or 1, turns the alert on.
                        If Not NullToZero(row("ReminderAlert")) = 0 Then Me.HasReminderAlert = True Else Me.HasReminderAlert = False
                        If Me.CATypeID > 0 Then  ' Predefined (Template) CA.
                            ' CATypeID still holds the value set by binding or by Load, so
                            ' choosing a type by hand on an untyped new record leaves blnForceSave
                            ' unchanged.
                            blnForceSave = Not NullToZero(row("Mandatory")) = 0
                        End If
                        ' Only -1 in AssignSupplier forces and locks the supplier radio; checking
                        ' it fills cboAssignTo with suppliers.
                        If NullToZero(row("AssignSupplier")) = -1 Then
                            radAssignSupplier.Checked = True
                            radAssignSupplier.Enabled = False
                        End If
                        txtReason.Text = ConvString(row("DefaultReason"))
                        txtActionRequired.Text = ConvString(row("DefaultRequired"))

                        ' A group or user named by the type is selected and all assignment
                        ' controls locked; checking the radio first refills cboAssignTo so the
                        ' value can be found.
                        If Not IsNull(row("NotificationGroupID")) Then ' A specific notification group was defined.
                            radAssignGroup.Checked = True
                            radAssignGroup.Enabled = False
                            radAssignUser.Enabled = False
                            radAssignSupplier.Enabled = False
                            cboAssignTo.Value = row("NotificationGroupID")
                            cboAssignTo.Enabled = False
                        ElseIf Not IsNull(row("AssignUserID")) Then  ' A specific user was designated
                            radAssignUser.Checked = True
                            radAssignGroup.Enabled = False
                            radAssignUser.Enabled = False
                            radAssignSupplier.Enabled = False
                            cboAssignTo.Value = row("AssignUserID")
                            cboAssignTo.Enabled = False
                        ElseIf Not IsNull(row("AssignSupplier")) Then
                            ' Leave Assign To as is for Supplier.
                            radAssignGroup.Enabled = False
                            radAssignUser.Enabled = False
                        End If

                        ' Both interval fields null means priority decides, both set means a fixed
                        ' interval from the occurred date, and exactly one set leaves the deadline
                        ' untouched here.
                        If IsNull(row("IntervalNumber")) And IsNull(row("IntervalUnit")) Then
                            ' Defined by Priority Level.
                            ' Note: Setting binding property in .Load(), so this will not alter data entry preferences.
                            If Not IsNull(row("PriorityLevelID")) Then
                                ' Setting the priority raises cboPriority_ValueChanged, which
                                ' computes the deadline because this is not binding.
                                cboPriority.Value = row("PriorityLevelID")
                                cboPriority.Enabled = False
                            End If
                        ElseIf Not IsNull(row("IntervalNumber")) And _
                            Not IsNull(row("IntervalUnit")) Then
                            ' This uses a fixed interval from when logged.
                            Select Case row("IntervalUnit").ToString.Substring(0, 1).ToLower
                                Case "m" : diEscalation = DateInterval.Minute
                                Case "h" : diEscalation = DateInterval.Hour
                                Case "d" : diEscalation = DateInterval.Day
                                Case "w" : diEscalation = DateInterval.WeekOfYear
                                Case Else : diEscalation = DateInterval.Day
                            End Select
                            intEscalationInterval = NullToZero(row("IntervalNumber"))
                            dtpDeadline.Value = DateAdd(diEscalation, _
                                                          intEscalationInterval, _
                                                          dtpOccurred.Value)
                            dtpDeadline.Enabled = False
                            dtpReminderDate.Checked = False
                            ' A Custom Deadline overrides the Priority.
                            cboPriority.Enabled = False
                            ' Setting the priority afterwards raises cboPriority_ValueChanged, but
                            ' UpdateDateDeadline sees the interval fields and keeps the fixed
                            ' deadline.
                            cboPriority.Value = row("PriorityLevelID")
                        End If
                        ' An override flag re-enables deadline and priority after the locks above,
                        ' and refreshes the reminder, which follows the deadline's enabled state.
                        If NullToNothing(row("AllowDeadlineOverride")) = True Then
                            dtpDeadline.Enabled = True
                            cboPriority.Enabled = True

                            UpdateReminderDateFromUI()
                        End If


                        ' The escalation ID goes straight into the bound row, because no tagged
                        ' control carries it.
                        If rowAction IsNot Nothing Then
                            ' Update the rowAction with EscID
                            rowAction("CorrectiveActionEscalationID") = row("CorrectiveActionEscalationID")
                        End If

                    End If
                    dtEscalation.Dispose()
                End If
            Else    ' No Type (Custom CA)
                ' Enable all available fields to allow override.
                radAssignGroup.Enabled = True
                radAssignUser.Enabled = True
                cboAssignTo.Enabled = True
                cboPriority.Enabled = True
                dtpDeadline.Enabled = True
                ' Re-set the last selected for cboPriority.
                If cboPriority.Value IsNot Nothing Then
                    Dim intItem As Integer = CInt(cboPriority.Value)
                    cboPriority.Clear()
                    cboPriority.Value = intItem
                End If
                UpdateReminderDateFromUI()
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLogCorrectiveAction cboCAType_ValueChanged", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub
    Private Sub radAssignGroup_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAssignGroup.CheckedChanged
        'Fill cboAssignTo with notification groups.
        If radAssignGroup.Checked Then
            ' Groups are limited to the selected location when its value is above zero; otherwise
            ' all groups are listed.
            If cboLocation.Value > 0 Then
                FillUltraComboCmd(cboAssignTo, _
                                  Lookup.GetNotificationGroupsByLocationCommand(cboLocation.Value), "", Nothing)
            Else
                FillUltraComboCmd(cboAssignTo, _
                                 Lookup.GetNotificationGroupsCommand(), "", Nothing)
            End If

        End If
    End Sub

    Private Sub radAssignUser_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAssignUser.CheckedChanged
        'Fill cboAssignTo with users.
        If radAssignUser.Checked Then
            ' Users are limited to the selected location when its value is above zero; otherwise
            ' all users are listed.
            If cboLocation.Value > 0 Then
                FillUltraComboCmd(cboAssignTo, _
                                  Lookup.GetUsersByLocationCommand(cboLocation.Value), "", Nothing)
            Else
                FillUltraComboCmd(cboAssignTo, _
                                  Lookup.GetUsersCommand(False, ""), "", Nothing)
            End If

        End If
    End Sub
    Private Sub radAssignSupplier_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAssignSupplier.CheckedChanged
        'Fill cboAssignTo with suppliers.
        If radAssignSupplier.Checked Then
            ' Unlike the group and user handlers, this one always re-enables cboAssignTo.
            cboAssignTo.Enabled = True
            FillUltraComboCmd(cboAssignTo, _
                              Lookup.GetLookupCommand(tlkpLookupCodesName.tlkpSupplier, 1), "", Nothing)

            'If we are in an Assessment and we have a SupplierID, then it is the only selection.
            If SupplierID <> 0 Then
                ' The Supplier is known, so remove all other selections from the assign to control
                Dim lstAssignTo As New List(Of Object)
                ' Items to drop are gathered first and removed in a second loop, because removing
                ' from Items while enumerating it would break the For Each.
                For Each Item As ValueListItem In cboAssignTo.Items
                    If Item.DataValue <> SupplierID Then
                        lstAssignTo.Add(Item)
                    End If
                Next
                For Each Item In lstAssignTo
                    cboAssignTo.Items.Remove(Item)
                Next
            End If

            ' select the first item in the list if there is only one
            If cboAssignTo.Items.Count = 1 Then
                cboAssignTo.SelectedIndex = 0
            End If

        End If
    End Sub

    ''' <summary>
    ''' Opens the attachment editor on a copy holding only the current record's attachments, then
    ''' merges the result back. The record's old rows are deleted from the shared table, except
    ''' unchanged ones, whose copies are deleted instead, so the merge brings in only new and edited
    ''' rows.
    ''' </summary>
    Private Sub tbtnAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnAttachment.Click
        Dim dtFromCA As DataTable
        Dim strFilter As String
        Dim rowFromCA As DataRow
        Try
            'Need to check rowAction for new CA's and CA's that have an ID and refer to them separately.
            'Open AttachmentForm
            Dim AttachForm As New frmAttachments
            ' Clone copies the schema only; ImportRow then copies the matching rows with their row
            ' states.
            dtFromCA = CorrectiveActionAttachments.Clone
            If Not IsNull(rowAction("CorrectiveActionID")) Then
                strFilter = "SourceObjectID='" & rowAction("CorrectiveActionID") & "'"
            Else
                strFilter = "TempID='" & rowAction("TempID") & "'"
            End If
            For Each rowFromCA In CorrectiveActionAttachments.Select(strFilter)
                dtFromCA.ImportRow(rowFromCA)
            Next
            AttachForm.AttachmentDataTable = dtFromCA
            AttachForm.ShowDialog(myForms.AppMDIForm)
            AttachForm.Dispose()

            'Re-integrate changed attachments.
            For Each rowFromCA In CorrectiveActionAttachments.Select(strFilter)       'loop on original table
                ' Rows without an AttachmentID were never saved; they are deleted here and return
                ' through the merge if they are still in the edited copy.
                If IsNull(rowFromCA("AttachmentID")) Then                                   'If it's a placeholder, it was added new.
                    rowFromCA.Delete()
                Else
                    Dim rowFind As DataRow() = dtFromCA.Select("AttachmentID='" & rowFromCA("AttachmentID") & "'")
                    If rowFind.Length = 0 Then
                        rowFromCA.Delete()                                                      'Its a deletion from the table.
                    ElseIf rowFind(0).RowState = DataRowState.Modified Then
                        rowFromCA.Delete()                                                      'Just remove it from the original row it was modified.
                    Else
                        rowFind(0).Delete()                                                     'Its not modified remove it from the to-be-merged table.
                    End If
                End If
            Next
            ' Merge brings the copy's remaining rows into the shared table.
            CorrectiveActionAttachments.Merge(dtFromCA)                                     'add data not previously existing.
            ' Deleted rows that had been unchanged still count in Rows, so any attachment left on
            ' the record keeps the button red.
            If dtFromCA.Rows.Count > 0 Then
                tbtnAttachment.ForeColor = Color.Red
                'Set any new attachments (those without an ID) to the rowAction TempID.
                For Each rowFromCA In CorrectiveActionAttachments.Select("SourceObjectID = 0 AND TempID IS NULL")
                    rowFromCA("TempID") = rowAction("TempID")
                Next
            Else
                tbtnAttachment.ForeColor = Color.Black
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLogCorrectiveAction tbtnAttachment_Click", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    Private Sub tbtnSaveClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnSaveClose.Click
        If SaveData() Then
            CustomMessageBox(myResources.LookupResource("MSG_SaveComplete"), ApplicationName, _
                             MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 0, 0)
            ' Setting OK before closing lets FormClosing allow the close even for a mandatory
            ' type.
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Sorts rows that have a TempID in descending order and takes the first; an empty table, no
    ''' TempIDs or an error gives 0.
    ''' </summary>
    Private Function GetMaxTempID() As Integer
        Dim rowFound As DataRow()
        Dim intTempID As Integer
        Try
            If CorrectiveActionDataTable.Rows.Count > 0 Then
                rowFound = CorrectiveActionDataTable.Select("TempID IS NOT NULL", "TempID DESC")
                If rowFound.Length > 0 Then
                    intTempID = rowFound(0)("TempID")
                Else
                    intTempID = 0
                End If
            Else
                intTempID = 0
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLogCorrectiveAction GetMaxTempID", eErrorLevel.Low, "", False, 0)
            intTempID = 0
        End Try
        Return intTempID
    End Function
    ''' <summary>
    ''' Offers to save the current record, then binds a fresh row that keeps the title and subtitle,
    ''' so several records for the same assessment can share them. The fresh row is created whether
    ''' or not the save succeeded.
    ''' </summary>
    Private Sub tbtnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnNew.Click
        Try
            'To save pending changes, we must have a row that has not been deleted.
            If rowAction IsNot Nothing AndAlso rowAction.RowState <> DataRowState.Deleted Then
                'Are we sure we want to clear?
                If CustomMessageBox(myResources.LookupResource("MSG_SaveChanges"), _
                                    ApplicationName, _
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, 0, 0) = _
                    System.Windows.Forms.DialogResult.Yes Then
                    SaveData()
                End If
            End If

            ' Clearing rowAction makes BindCorrectiveAction create a new row with the next TempID.
            rowAction = Nothing
            Dim strTitle As String = txtTitle.Text
            Dim strSubTitle As String = txtSubTitle.Text
            BindCorrectiveAction()
            txtTitle.Text = strTitle
            txtSubTitle.Text = strSubTitle
            ' Default to Status ordinal 1 on new.
            cboStatus.SelectedIndex = 0


        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLogCorrectiveAction tbtnNew_Click", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds the form to the record picked in tcboCA: the two-character prefix picks the search
    ''' column and the rest is the key, so C_15 finds CorrectiveActionID 15 and T_3 finds TempID 3.
    ''' Edits not yet written to the previous row by a save are replaced by the new binding.
    ''' </summary>
    Private Sub tcboCA_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tcboCA.SelectedIndexChanged
        Try
            If tcboCA.SelectedIndex <> -1 Then
                Dim vlSelected As ValueListItem = tcboCA.SelectedItem
                Dim strKey As String = vlSelected.DataValue.ToString.Substring(2)
                Dim rowsFound As DataRow()

                'Check code identifying whether this is a saved row or not.
                If vlSelected.DataValue.ToString.StartsWith("C") Then
                    rowsFound = CorrectiveActionDataTable.Select("CorrectiveActionID='" & strKey & "'")
                Else
                    rowsFound = CorrectiveActionDataTable.Select("TempID='" & strKey & "'")
                End If

                ' If nothing matches, rowAction becomes Nothing and binding starts a new record.
                If rowsFound Is Nothing Then
                    rowAction = Nothing
                ElseIf rowsFound.Length > 0 Then
                    rowAction = rowsFound(0)
                Else
                    rowAction = Nothing
                End If
                BindCorrectiveAction()
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLogCorrectiveAction tcboCA_Click", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub


    Private Sub dtpOccurred_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpOccurred.ValueChanged
        ' The Occurred date drives the deadline calculation.
        UpdateDateDeadline()
    End Sub

    Private Sub tlpCorrectiveAction_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles tlpCorrectiveAction.Paint

    End Sub

    Private Sub dtpDeadline_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpDeadline.ValueChanged
        ' Every deadline change recomputes the reminder date.
        UpdateReminderDateFromUI()
    End Sub

    ''' <summary>
    ''' Requires the sign-off prompt to succeed, then records a Reviewed entry for this record; the
    ''' entry carries myUser's ID rather than the user entered at the prompt.
    ''' </summary>
    Private Sub tbtnReview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnReview.Click
        Try
            ' Punch the record clock on the corrective action record with this user and the Review flag to track user views.
            userSignOff = New clsUser
            If Not userSignOff.ShowSignOff() Then
                'This user failed the signoff password test. Exit this sub.
                Exit Sub
            End If

            RecordLock.UserID = myUser.UserID
            RecordLock.SaveRecordLock_CorrectiveAction(CorrectiveActionID, clsRecordLock.eLockStatus.Reviewed, Nothing)
            CustomMessageBox(myResources.LookupResource("MSG_CAReviewed"), _
                             ApplicationName, _
                             MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 0, 0)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLogCorrectiveAction tbtnReview_Click", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the record's history into the audit trail grid each time the tab is entered; when no
    ''' command is returned the grid is cleared.
    ''' </summary>
    Private Sub FillAuditTrailGrid()
        Try
            Hourglass(True)

            Dim cmd As SqlClient.SqlCommand = RecordLock.GetRecordLock_CorrectiveAction(CorrectiveActionID)
            If cmd Is Nothing Then
                Me.gridAuditTrail.DataSource = Nothing
                Exit Sub
            End If

            Dim dt As DataTable = OpenDataTable(cmd)
            WinGridSettings.FillGridFromTable(Me.gridAuditTrail, dt)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLogCorrectiveAction FillAuditTrailGrid", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub
    Private Sub tabAuditTrail_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabAuditTrail.Enter
        FillAuditTrailGrid()
    End Sub

    ''' <summary>
    ''' Refills the assignee list for the new location and keeps the previous assignee when it is
    ''' still listed. Otherwise, if a typed record had an assignee, the type is reselected to
    ''' reapply its defaults, the location resets to the first entry, and a message explains the
    ''' location permissions.
    ''' </summary>
    Private Sub cboLocation_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.SelectionChanged
        Try
            Dim intAssignTo As Integer = cboAssignTo.Value
            Dim intCAType As Integer = cboCAType.Value

            'Insert all users with access to this location.
            If radAssignUser.Checked Then
                If cboLocation.Value > 0 Then
                    FillUltraComboCmd(cboAssignTo, Lookup.GetUsersByLocationCommand(cboLocation.Value), "", Nothing)
                Else
                    FillUltraComboCmd(cboAssignTo, Lookup.GetUsersCommand(False, ""), "", Nothing)
                End If
            End If

            If radAssignGroup.Checked Then
                If cboLocation.Value > 0 Then
                    FillUltraComboCmd(cboAssignTo, Lookup.GetNotificationGroupsByLocationCommand(cboLocation.Value), "", Nothing)
                Else
                    FillUltraComboCmd(cboAssignTo, Lookup.GetNotificationGroupsCommand(), "", Nothing)
                End If
            End If

            If Not IsNull(cboAssignTo.ValueList.FindByDataValue(intAssignTo)) Then
                cboAssignTo.Value = intAssignTo
            ElseIf intCAType > 0 And intAssignTo > 0 Then

                ' Setting the type to 0 and back makes cboCAType_ValueChanged run again for the
                ' same type.
                cboCAType.Value = 0
                cboCAType.Value = intCAType
                cboLocation.SelectedIndex = 0
                CustomMessageBox(myResources.LookupResource("MSG_LocationPermissions"), _
                                 ApplicationName, _
                                 MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 0, 0)
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLogCorrectiveAction cboLocation_SelectionChanged", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    Private Sub cboLocation_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.TextChanged
        ' Clearing the location text also runs the selection handler, so emptying the location
        ' refreshes the assignee list.
        If cboLocation.Text = "" Then
            'Sending the text change to the selecteditem changed sub.
            cboLocation_SelectionChanged(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' Every caption comes from the resource lookup at load rather than from the designer text.
    ''' </summary>
    Private Sub SetCaptions()
        Me.Text = myResources.LookupResource("CAP_LogCorrectiveActions")
        tabAction.Text = myResources.LookupResource("CAP_CorrectiveActionF1")
        tabComplete.Text = myResources.LookupResource("CAP_CompleteF2")
        tabAuditTrail.Text = myResources.LookupResource("CAP_AuditTrailF3")
        tbtnNew.Text = myResources.LookupResource("CAP_andNew")
        tbtnSave.Text = myResources.LookupResource("CAP_andSave")
        tbtnAttachment.Text = myResources.LookupResource("CAP_andAttachments")
        tbtnSaveClose.Text = myResources.LookupResource("CAP_SaveandClose")
        tbtnReview.Text = myResources.LookupResource("CAP_andReview")
        tbtnClose.Text = myResources.LookupResource("CAP_andClose")


        lblCAType.Text = myResources.LookupResource("CAP_Escalation")
        lblSubTitle.Text = myResources.LookupResource("CAPSubTitle")
        lblActionRequired.Text = myResources.LookupResource("CAP_ActionRequired")
        lblReason.Text = myResources.LookupResource("CAP_Reason")
        lblTitle.Text = myResources.LookupResource("CAP_Title")
        Label1.Text = myResources.LookupResource("CAP_Reminder")
        lblDeadline.Text = myResources.LookupResource("CAP_Deadline")
        lblPriority.Text = myResources.LookupResource("CAP_Priority")
        lblOccurred.Text = myResources.LookupResource("CAP_Occurred")
        lblLocation.Text = myResources.LookupResource("CAP_Location")
        radAssignGroup.Text = myResources.LookupResource("CAP_Group")
        radAssignSupplier.Text = myResources.LookupResource("CAP_Supplier")
        radAssignUser.Text = myResources.LookupResource("CAP_User")
        lblNotificationGroup.Text = myResources.LookupResource("CAP_AssignTo")
        lblStatus.Text = myResources.LookupResource("CAP_Status")
        lblComments.Text = myResources.LookupResource("CAP_Comments")
        lblActionTaken.Text = myResources.LookupResource("CAP_ActionTaken")
    End Sub
End Class

' Lists previous assessment responses for the chosen assessment type and date range in a grid, and
' lets the user delete a response, open its attachments or view a report for it. Load sets up the
' controls while blnLoading is raised. The combo's and date pickers' change events all call
' FillGrid, so the flag stops them querying mid-setup, and the Finally block then clears it and
' fills the grid once. FillGrid rebuilds the grid from a command, and InitializeRow colours each
' row by its flag IDs. InitializeRow also swaps the attachment count for a paper-clip image, which
' the double-click handler checks before opening attachments.
Imports Infragistics.Win.UltraWinGrid

Public Class frmViewResponses
    ''' <summary>
    ''' Starts True so that any ValueChanged event raised before Load finishes is ignored by
    ''' FillGrid.
    ''' </summary>
    Private blnLoading As Boolean = True
    Private Lookup As New clsDataLookup
    Private myConfig As New clsConfig

    Private Sub frmViewResponses_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        myForms.Remove(Me, False)
    End Sub

    Private Sub frmViewResponses_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            blnLoading = True

            tbtnDelete.Enabled = myUser.ScreenDelete

            Dim myFont As New Font("Verdana", CType(QMSSettings("FontSize"), Single))
            Me.cboView.Font = myFont

            FormatWinGrid(gridResponses, False, False)


            FillUltraComboCmd(cboView, Lookup.GetAssessmentTypeReportingCommand, "", Nothing)
            ' The range runs back from today by the configured number of days, so a setting of 30
            ' makes From thirty days ago and To today.
            dtpFrom.Value = Date.Today.AddDays(-myConfig.GetSetting(clsConfig.eOptionID.ReportPreviousDays))
            dtpTo.Value = Date.Today

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewResponses_Load", eErrorLevel.Medium, "", False, 0)
        Finally
            ' Because this runs in Finally, the grid is filled exactly once after setup, even if a
            ' step above threw, since every earlier change event was suppressed.
            blnLoading = False
            FillGrid()
        End Try

    End Sub

    Private Sub tbtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnClose.Click
        Me.Close()
    End Sub

    Private Sub cboView_ItemNotInList(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.ValidationErrorEventArgs) Handles cboView.ItemNotInList

        ' When the text is empty the user may leave the combo rather than having focus held on the
        ' not-in-list error.
        If e.InvalidText = vbNullString Then e.RetainFocus = False

    End Sub

    Private Sub cboView_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboView.ValueChanged

        FillGrid()

    End Sub

    Private Sub FillGrid()

        If blnLoading Then Exit Sub

        Try
            Hourglass(True)
            ' Clearing first leaves the grid empty if no command is returned or the query fails.
            gridResponses.DataSource = Nothing

            ' A null combo value becomes zero. Only the To date passes through EndOfDate, while
            ' From is used as it stands.
            Dim cmd As System.Data.SqlClient.SqlCommand = Lookup.GetPreviousAssessmentCommand(NullToZero(Me.cboView.Value),
                                                                    Me.dtpFrom.Value,
                                                                    EndOfDate(Me.dtpTo.Value),
                                                                    Nothing, Nothing, 2)
            ' Exiting here still runs the Finally block, so the hourglass is turned off.
            If cmd Is Nothing Then
                'Did not get the access level expected for this report
                Exit Sub
            End If

            Dim dt As DataTable = OpenDataTable(cmd)
            FillGridFromTable(gridResponses, dt)

            With gridResponses.DisplayLayout.Bands(0)
                For i = 0 To .Columns.Count - 1
                    Select Case .Columns(i).Key
                        ' The flag ID columns stay in the data because InitializeRow reads them to
                        ' colour rows.
                        Case "Actual_QAFlagID", "Override_QAFlagID"
                            .Columns(i).Hidden = True
                        Case "StartDate", "EndDate"
                            .Columns(i).Format = DateTimeFormat()
                        Case "NumAttachments"
                            ' The cell shows only the paper-clip image, so a caption would add
                            ' nothing.
                            .Columns(i).Header.Caption = ""
                    End Select

                    ' Every column is read-only, whatever its key.
                    .Columns(i).CellActivation = Activation.NoEdit
                Next

            End With

            ' Sizing uses visible rows only, which keeps large result sets from being measured in
            ' full.
            gridResponses.DisplayLayout.PerformAutoResizeColumns(False, PerformAutoSizeType.VisibleRows)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewResponses FillGrid", eErrorLevel.Medium, "", False, 0)
        Finally
            Hourglass(False)
        End Try

    End Sub

    Private Sub tbtnRefresh_Click(sender As Object, e As EventArgs) Handles tbtnRefresh.Click
        Call FillGrid()
    End Sub

    Private Sub dtp_ValueChanged(sender As Object, e As EventArgs) Handles dtpFrom.ValueChanged, dtpTo.ValueChanged
        Call FillGrid()
    End Sub

    Private Sub gridResponses_DoubleClickCell(sender As Object, e As DoubleClickCellEventArgs) Handles gridResponses.DoubleClickCell

        Select Case e.Cell.Column.Key
            Case "NumAttachments"
                'Flag indicating attachments exist
                Try
                    ' InitializeRow sets this image only on rows whose count was not null, so
                    ' other cells do nothing on double-click.
                    If e.Cell.Appearance.ImageBackground Is Nothing Then Exit Sub

                    Dim [myClass] As New clsAttachment
                    Dim dt As DataTable = [myClass].GetAttachments(eAttachmentSource.AssessmentResponse, CInt(e.Cell.Row.Cells("ResponseID").Value))
                    Using myForm As New frmAttachments
                        myForm.AttachmentDataTable = dt
                        myForm.ShowDialog(myForms.AppMDIForm)
                    End Using
                    ' Saving happens only if the attachments form changed the table it was given.
                    If IsDataTableModified(dt) Then [myClass].SaveAttachments(dt)
                Catch ex As Exception
                    ErrLog.WriteToErrLog(ex, "frmViewResponses gridResponses_DoubleClickCell", eErrorLevel.Medium, "", False, 0)
                End Try
        End Select

    End Sub

    Private Sub tbtnDelete_Click(sender As Object, e As EventArgs) Handles tbtnDelete.Click

        With gridResponses
            ' The active cell is the only way the toolbar actions know which row is meant.
            If .ActiveCell Is Nothing Then Exit Sub

            ' The second button, No, is the default, so pressing Enter does not delete.
            If MessageBox.Show(myResources.LookupResource("MSG_ConfirmDelete"), ApplicationName,
                                MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub

            Dim dr As Infragistics.Win.UltraWinGrid.UltraGridRow = .ActiveCell.Row
            If IsNull(dr.Cells("ResponseID").Value) Then Exit Sub

            Dim [myClass] As New clsResponse
            [myClass].ResponseID = dr.Cells("ResponseID").Value

            If [myClass].DeleteResponse Then
                ' The row leaves the grid only after DeleteResponse reports success, and passing
                ' False skips the grid's own delete prompt.
                dr.Delete(False)
            End If

        End With

    End Sub

    Private Sub tbtnViewReport_Click(sender As Object, e As EventArgs) Handles tbtnViewReport.Click
        With gridResponses
            If .ActiveCell Is Nothing Then Exit Sub

            Dim dr As Infragistics.Win.UltraWinGrid.UltraGridRow = .ActiveCell.Row
            If IsNull(dr.Cells("ResponseID").Value) Then Exit Sub

            Dim responseId As Integer = NullToZero(dr.Cells("ResponseID").Value)

            Dim myAdmin As New clsAssessmentAdmin(myUser.UserID)

            ' The report class is chosen by whether the multi-check report suits the current
            ' assessment type. Either way it receives a one-element array holding the selected
            ' response.
            If clsMultiCheck_ResponseReport.IsSuitableForAssessmentType(cboView.Value, False) Then
                Dim myReport As New clsMultiCheck_ResponseReport
                myReport.AssessmentTypeId = cboView.Value
                myReport.UserID = myUser.UserID
                myReport.ResponseIDs = {responseId}
                myReport.ViewReport(Me)
            Else
                Dim myReport As New clsResponseReport(0)
                myReport.ShowCa = True
                myReport.AssessmentTypeId = cboView.Value
                myReport.UserID = myUser.UserID
                myReport.ResponseIds = {responseId}
                myReport.ViewReport(Me)
            End If

        End With
    End Sub

    Private Sub gridResponses_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles gridResponses.InitializeRow
        Try

            With e.Row
                ' The actual flag colours the whole row, and IDs 1 and 3 also switch its text to
                ' white.
                If Not IsNull(.Cells("Actual_QAFlagID").Value) Then
                    .Appearance.BackColor = QAFlagColour(.Cells("Actual_QAFlagID").Value)
                    Select Case .Cells("Actual_QAFlagID").Value
                        Case 1, 3
                            .Appearance.ForeColor = Color.White
                    End Select
                End If

                If Not IsNull(.Cells("Override_QAFlagID").Value) Then
                    ' The override flag colours only the Override_QAFlag cell, not the row.
                    .Cells("Override_QAFlag").Appearance.BackColor = QAFlagColour(.Cells("Override_QAFlagID").Value)
                    Select Case .Cells("Override_QAFlagID").Value
                        Case 1, 3
                            .Cells("Override_QAFlag").Appearance.ForeColor = Color.White
                    End Select
                End If

                If Not IsNull(.Cells("NumAttachments").Value) Then
                    ' Any non-null count, including zero, is replaced by DBNull so the cell shows
                    ' just the image.
                    .Cells("NumAttachments").Value = DBNull.Value
                    .Cells("NumAttachments").Appearance.ImageBackground = myImages.LoadImage("paper_clip_16")
                End If
            End With

        Catch ex As Exception
            ' A failure is logged at low level, and the row keeps whatever formatting was applied
            ' before it.
            ErrLog.WriteToErrLog(ex, "frmViewResponses gridResponses_InitializeRow", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub

End Class

' Lists corrective actions for the view picked in cboView, narrowed by an optional report filter
' and an optional date range, and lets the user open, create a related, delete or bulk-update
' them. Every refresh goes through FillGrid, which copies the filter and date state from the
' controls into the shared CAM object and then asks CAM for the query command. Selecting a view
' must come before FillGrid, because cboView_ValueChanged sets mblnDateFilter, and FillGrid reads
' that flag to decide whether CAM gets the date range. CAM keeps its filter and date properties
' between fills, so they persist until they are overwritten or reset.
Option Explicit On

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

#Region " frmCorrectiveActionManager "
Public Class frmCorrectiveActionManager

    ''' <summary>
    ''' Holds the filter and date properties between fills and supplies the view list and the
    ''' per-view data command.
    ''' </summary>
    Private CAM As New clsCorrectiveActionManager
    ''' <summary>
    ''' Supplies the commands that fill the filter-by and filter-criteria combos.
    ''' </summary>
    Private Filter As New clsReportFilter
    Private mblnDateFilter As Boolean = False

#Region " Form Events "

    Private Sub frmCorrectiveActionManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim fntView As New Font("Verdana", CType(QMSSettings.Item("FontSize"), Single))

        cboView.Font = fntView
    
        SetCaptions()
        gridCAM.FormatWinGrid(False, False)

        ' Setting SelectedIndex to 0 raises cboView_ValueChanged, so the first grid fill happens
        ' here. It runs before the date pickers get their values below.
        SystemGlobals.FillUltraComboCmd(cboView, CAM.GetLookupComboCommand, "", Nothing)
        If cboView.Items.Count > 0 Then cboView.SelectedIndex = 0

        ' New and Delete follow the current user's add and delete rights for the screen.
        tbtnNew.Enabled = SystemGlobals.myUser.ScreenAdd
        tbtnDelete.Enabled = SystemGlobals.myUser.ScreenDelete

        ' Each picker raises ValueChanged when its value changes, so these two assignments can
        ' trigger up to two more fills.
        dtpFrom.Value = Today.AddMonths(-1)
        dtpTo.Value = Today

    End Sub

    Private Sub frmCorrectiveActionManager_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Unregisters the form from the application's open-form collection.
        SystemGlobals.myForms.Remove(Me, False)
    End Sub

    Private Sub tbtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnClose.Click
        Me.Close()
    End Sub

    Private Sub cboView_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboView.ValueChanged

        Try
            ' Each view decides whether it takes a date range. If this lookup throws, the flag and
            ' the picker visibility keep their old values, but the grid is still refilled because
            ' FillGrid is called outside the Try.
            Dim blnDateFilter As Boolean = CAM.GetEnableDateFilter(CType(cboView.Value, Integer))
            mblnDateFilter = blnDateFilter

            lblFrom.Visible = blnDateFilter
            lblTo.Visible = blnDateFilter
            dtpFrom.Visible = blnDateFilter
            dtpTo.Visible = blnDateFilter

        Catch Ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmCorrectiveActionManager cboView_ValueChanged", eErrorLevel.Medium, "", False, 0)
        End Try
        FillGrid()

    End Sub

#End Region

#Region " Events: Filter "

    Private Sub FillGrid()

        Try
            SystemGlobals.Hourglass(True)

            ' The filter properties are pushed only while filtering is on.
            ' chkFilter_CheckedChanged clears them when filtering is switched off, so old values
            ' do not carry over.
            If chkFilter.Checked Then
                CAM.ReportFilterID = CInt(cboFilterBy.Value)
                ' Only a value-type criteria value becomes FilterID. For example, a String value
                ' gives FilterID 0, and the criteria is carried only by FilterText.
                CAM.FilterID = CInt(IIf(cboFilterCriteria.Value IsNot Nothing AndAlso cboFilterCriteria.Value.GetType.IsValueType, cboFilterCriteria.Value, 0))
                CAM.FilterText = cboFilterCriteria.Text
            End If

            ' mblnDateFilter records "this view uses a date range"; cboView_ValueChanged
            ' sets it. It does not depend on whether the form is shown yet, so the fills
            ' triggered from Load also get the date range.
            If mblnDateFilter Then
                CAM.DateFrom = dtpFrom.Value
                ' DateTo goes through EndOfDate, while DateFrom keeps the picker value as it is.
                CAM.DateTo = dtpTo.Value.EndOfDate
            End If

            ' With no view selected, NullToZero turns the value into 0. A Nothing command empties
            ' the grid instead of querying.
            Dim cmd As SqlClient.SqlCommand = CAM.GetLookupDataCommand(CInt(NullToZero(cboView.Value)))

            If cmd Is Nothing Then
                gridCAM.DataSource = Nothing
            Else
                Dim dt As DataTable = OpenDataTable(cmd)
                gridCAM.FillGridFromTable(dt)

                With gridCAM.DisplayLayout.Bands(0)
                    Dim col As Integer
                    For col = 0 To .Columns.Count - 1
                        Select Case .Columns(col).Key
                            Case "Select"
                                ' The Select checkbox column gets no NoEdit in either branch, so
                                ' it stays editable for users who can see it. Users whose level is
                                ' above 4 have the column hidden.
                                If myUser.GetUserLevel(myUser.UserID) > 4 Then
                                    .Columns(col).Hidden = True
                                Else
                                    Continue For
                                End If
                            ' CAStatusID is kept in the data but hidden, because
                            ' tbtnUpdateMultipleCA_Click reads it from the selected rows.
                            Case "CAStatusID"
                                .Columns(col).Hidden = True
                            Case Else
                                ' A key such as "DateOpened" gets DateTime style and an
                                ' auto-resize. Every column other than Select and CAStatusID is
                                ' read-only.
                                If .Columns(col).Key.StartsWith("Date") Then
                                    .Columns(col).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DateTime
                                    .Columns(col).PerformAutoResize()
                                End If
                                .Columns(col).CellActivation = Activation.NoEdit
                        End Select
                    Next col
                End With
            End If

        Catch Ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmCorrectiveActionManager FillGrid", eErrorLevel.Medium, "", False, 0)
        Finally
            SystemGlobals.Hourglass(False)
        End Try

    End Sub

    Private Sub gridCAM_DoubleClickRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles gridCAM.DoubleClickRow
        Try
            Dim frmCA As New frmLogCorrectiveAction
            ' The dialog edits the double-clicked row. The grid is refilled only when the dialog
            ' returns OK, and the form is disposed explicitly after ShowDialog.
            frmCA.CorrectiveActionID = CInt(e.Row.Cells("CorrectiveActionID").Value)
            If frmCA.ShowDialog(myForms.AppMDIForm) = DialogResult.OK Then
                FillGrid()
            End If
            frmCA.Dispose()
        Catch Ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmCorrectiveActionManager gridCAM_DoubleClickRow", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    Private Sub tbtnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnRefresh.Click
        FillGrid()
    End Sub

    Private Sub tbtnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnNew.Click

        Try
            ' The related action is always based on the active row, which must have a positive
            ' CorrectiveActionID. A returned ID of 0 or less opens nothing.
            If gridCAM.ActiveRow Is Nothing Then Exit Sub

            Dim intCAID As Integer = CInt(NullToZero(gridCAM.ActiveRow.Cells("CorrectiveActionID").Value))
            If intCAID <= 0 Then Exit Sub

            Dim objCA As New clsCorrectiveAction
            Dim intRelatedCAID As Integer = objCA.CreateRelatedCA(intCAID)

            If intRelatedCAID > 0 Then
                Dim frmCA As New frmLogCorrectiveAction

                frmCA.CorrectiveActionID = intRelatedCAID
                If frmCA.ShowDialog(myForms.AppMDIForm) = DialogResult.OK Then
                    FillGrid()
                End If
                frmCA.Dispose()
            End If

        Catch Ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmCorrectiveActionManager tbtnNew_Click", eErrorLevel.Medium, "", False, 0)
        End Try

    End Sub

    Private Sub tbtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnDelete.Click

        With gridCAM
            If .ActiveCell Is Nothing Then Exit Sub
            ' The user confirms before the row's ID and status are checked, so a confirmed delete
            ' can still end with no change.
            If SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_ConfirmDelete"), _
                                            SystemGlobals.ApplicationName, _
                                            MessageBoxButtons.YesNo, _
                                            MessageBoxIcon.Warning, _
                                            MessageBoxDefaultButton.Button2, 0, 0) <> DialogResult.Yes Then Exit Sub

            Dim gr As UltraGridRow = .ActiveCell.Row
            Dim intCAID As Integer = CInt(SystemGlobals.NullToZero(gr.Cells("CorrectiveActionID").Value))
            If intCAID <= 0 Then Exit Sub

            Dim objCA As New clsCorrectiveAction

            ' Only actions whose status value is 1 or lower can be deleted. On success the row is
            ' removed locally with Delete(False), which skips a second prompt, and the grid is not
            ' refilled.
            If objCA.GetCorrectiveActionStatus(intCAID) <= 1 Then
                If objCA.DeleteCorrectiveAction(intCAID) Then
                    gr.Delete(False)
                End If
            Else
                SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_DeleteCAWarning"), _
                                               SystemGlobals.ApplicationName, _
                                               MessageBoxButtons.OK, _
                                               MessageBoxIcon.Warning, _
                                               MessageBoxDefaultButton.Button1, 0, 0)
            End If

        End With

    End Sub

    Private Sub chkFilter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFilter.CheckedChanged
        cboFilterBy.Enabled = chkFilter.Checked
        cboFilterCriteria.Enabled = chkFilter.Checked

        ' Unchecking resets CAM's filter properties and empties both combos before refilling.
        ' Checking only loads the filter-by list, and no fill happens until a criteria is chosen.
        If Not chkFilter.Checked Then
            CAM.ReportFilterID = 0
            CAM.FilterID = 0
            CAM.FilterText = ""
            ClearUltraCombo(cboFilterBy, True)
            ClearUltraCombo(cboFilterCriteria, True)
            FillGrid()
        Else
            SystemGlobals.FillUltraComboCmd(cboFilterBy, Filter.GetFilterByCommand(ReportFilterType.Unspecified, False), "", Nothing)
        End If

    End Sub

    Private Sub cboFilterBy_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFilterBy.ValueChanged

        Try
            SystemGlobals.Hourglass(True)
            ' The criteria list depends on the filter-by choice, so it is cleared and reloaded
            ' whenever that choice changes.
            ClearUltraCombo(cboFilterCriteria, True)
            SystemGlobals.FillUltraComboCmd(cboFilterCriteria, Filter.GetFilterLookupCommand(CInt(NullToZero(cboFilterBy.Value))), "", Nothing)
        Catch Ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmCorrectiveActionManager cboFilterBy_ValueChanged", eErrorLevel.Medium, "", False, 0)
        Finally
            SystemGlobals.Hourglass(False)
        End Try

    End Sub

    Private Sub cboFilterCriteria_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFilterCriteria.ValueChanged
        ' A Nothing value, such as after the combo is cleared, does not trigger a refill.
        If cboFilterCriteria.Value Is Nothing Then
            Exit Sub
        End If
        FillGrid()
    End Sub

    ''' <summary>
    ''' Both pickers share this handler, so changing either end of the range refills the grid.
    ''' </summary>
    Private Sub dtpFrom_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFrom.ValueChanged, dtpTo.ValueChanged
        FillGrid()
    End Sub

    Private Sub gridCAM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridCAM.Click
        If gridCAM.ActiveCell Is Nothing Then
            Exit Sub
        End If

        Select Case gridCAM.ActiveCell.Column.Key
            Case "Select"
                ' Clicking a Select cell toggles it. Row.Update commits the change to the bound
                ' DataTable, which tbtnUpdateMultipleCA_Click and ValidateData later query.
                If gridCAM.ActiveCell.Value = True Then
                    gridCAM.ActiveCell.Value = False
                Else
                    gridCAM.ActiveCell.Value = True
                End If
                gridCAM.ActiveRow.Update()
        End Select

        Try
            Dim intCount As Integer = 0
            ' Counts the checked rows on every click. For example, 2 checked rows show the
            ' bulk-update button, while 1 or 0 hide it.
            For x As Integer = 0 To gridCAM.Rows.Count - 1
                If gridCAM.Rows(x).GetCellValue("Select") = True Then
                    intCount += 1
                End If
            Next
            If intCount > 1 Then
                tbtnUpdateMultipleCA.Visible = True
            Else
                tbtnUpdateMultipleCA.Visible = False
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCorrectiveActionManager gridCAM_Click", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub


    Private Sub tbtnUpdateMultipleCA_Click(sender As Object, e As EventArgs) Handles tbtnUpdateMultipleCA.Click
        Try
            If ValidateData() Then
                ' Only rows checked in the bound DataTable are used, and ValidateData has already
                ' confirmed they share one Status.
                Dim rowSelect() As DataRow = CType(gridCAM.DataSource, DataTable).Select("Select = 1")

                Dim currRow As DataRow
                Dim objTempData As New clsTempData
                ' The temp selection is emptied first, so only this run's IDs are stored next to
                ' the text list.
                objTempData.ClearTempSelected()

                Dim strSelectedCAs As String = ""
                For Each currRow In rowSelect
                    objTempData.AddTempSelected(CInt(currRow.Item("CorrectiveActionID")), Nothing)
                    If strSelectedCAs = "" Then
                        strSelectedCAs = currRow.Item("CorrectiveActionID").ToString & ", "
                    Else
                        strSelectedCAs = strSelectedCAs & currRow.Item("CorrectiveActionID").ToString & ", "
                    End If
                Next
                ' IDs 12 and 15 build "12, 15, ", and the trim leaves "12, 15".
                strSelectedCAs = strSelectedCAs.TrimEnd(","c, " "c)

                Dim frmCA As New frmCorrectiveActionUpdate
                ' Status details come from the first selected row, which stands for all of them
                ' because ValidateData found a single Status.
                frmCA.intCurrentStatusID = CInt(rowSelect.GetValue(0).Item("CAStatusID"))
                frmCA.strCurrentStatus = CStr(rowSelect.GetValue(0).Item("Status"))
                frmCA.strSelectedCAs = strSelectedCAs

                If frmCA.ShowDialog(myForms.AppMDIForm) = DialogResult.OK Then
                    FillGrid()
                End If
                frmCA.Dispose()

            Else
                SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_CorrectiveActionStatusMultiple"), _
                                               SystemGlobals.ApplicationName, _
                                               MessageBoxButtons.OK, _
                                               MessageBoxIcon.Warning, _
                                               MessageBoxDefaultButton.Button1, 0, 0)
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCorrectiveActionManager tbtnUpdateMultipleCA_Click", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    Private Function ValidateData() As Boolean
        Try
            ' Compares each selected row's Status to the first row's. With no rows selected,
            ' rowSelect(0) throws, the error is logged, and the function ends without a Return, so
            ' VB returns False.
            Dim rowSelect() As DataRow = CType(gridCAM.DataSource, DataTable).Select("Select = 1")

            Dim strStatus As String = CStr(rowSelect(0).Item("Status"))

            For Each row As DataRow In rowSelect
                If row.Item("Status") <> strStatus Then
                    Return False
                End If
            Next
            Return True

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCorrectiveActionManager ValidateData", eErrorLevel.Medium, "", False, 0)
        End Try
    End Function

#End Region

#Region " Form Routines "

    Private Sub SetCaptions()
        ' The window title is fixed text, while all the other captions come from the resource
        ' lookup.
        Me.Text = "Corrective Action Manager"

        tbtnRefresh.Text = myResources.LookupResource("CAP_Refresh")
        tbtnNew.Text = myResources.LookupResource("CAP_CreateRelatedCA")
        tbtnUpdateMultipleCA.Text = myResources.LookupResource("CAP_UpdateMultipleCorrectiveActions")
        tbtnDelete.Text = myResources.LookupResource("CAP_andDelete")
        tbtnClose.Text = myResources.LookupResource("CAP_andClose")
        chkFilter.Text = myResources.LookupResource("CAP_FilterData")
        lblFilterBy.Text = myResources.LookupResource("CAP_FilterBy")
        lblFilterFor.Text = myResources.LookupResource("CAP_FilterFor")
        lblTo.Text = myResources.LookupResource("CAP_DateTo")
        lblFrom.Text = myResources.LookupResource("CAP_DateFrom")
    End Sub

#End Region

End Class
#End Region

' Part of the assessment form that handles three jobs: picking a grid cell's value through a
' popup, opening a supplier profile report from header lookups, and building the list of
' shelf-life days. ShowComboPopup decides from the grid's name which column supplies the popup
' title and which column receives the answer, then writes the choice back to the active row.
' FillShelfLifeCombo reads the production and expiry responses from gridHeader's DataTable and
' saves the header as a temporary response. It then lists day numbers counted from the production
' date. The day matching today is kept in cboShelfLifeDay.Tag, and the ValueChanged handler
' compares against it before calling FillShelfLifeGrid.
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports Infragistics.Win.UltraWinEditors
Imports InstrumentHandlers
Imports Infragistics.Win

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form
    
    ''' <summary>
    ''' Needs an active row and an active cell on the given grid; any exception, including a missing
    ''' column, is logged instead of raised.
    ''' </summary>
    Private Sub ShowComboPopup(ByVal grid As UltraGrid)


        Try
            Dim cboPopup As New frmComboPopup
            Dim strTitleColumn As String
            Dim strColumnName As String

            Select Case grid.Name
                Case gridHeader.Name
                    strTitleColumn = "HeaderText"
                    strColumnName = "Response"
                    ' Only header and footer rows set multi-select, using their own shared table
                    ' keyed by the row's header or footer ID; other grids leave the popup's
                    ' defaults.
                    cboPopup.AllowMultiSelect = gridHeader.ActiveRow.Cells("AllowMultiSelect").Value
                    cboPopup.MultiSelectDataTable = _headerMultiple
                    cboPopup.IDColumn = "AssessmentHeaderID"
                    cboPopup.IDValue = gridHeader.ActiveRow.Cells("AssessmentHeaderID").Value

                Case gridFooter.Name
                    strTitleColumn = "FooterText"
                    strColumnName = "Response"
                    cboPopup.AllowMultiSelect = gridFooter.ActiveRow.Cells("AllowMultiSelect").Value
                    cboPopup.MultiSelectDataTable = _footerMultiple
                    cboPopup.IDColumn = "AssessmentFooterID"
                    cboPopup.IDValue = gridFooter.ActiveRow.Cells("AssessmentFooterID").Value

                Case gridMultiCheck.Name
                    strTitleColumn = "AttributeText"
                    ' Each check has its own response column, so a suffix of 2 writes to
                    ' "Response_2".
                    strColumnName = "Response_" & _currentCheckSuffix

                Case Else
                    strTitleColumn = "Question"
                    strColumnName = "Response"

            End Select

            cboPopup.Title = grid.ActiveRow.Cells(strTitleColumn).Value.ToString
            ' The popup works from the active cell's own editor component.
            cboPopup.ComboBox = grid.ActiveCell.EditorComponent
            ' The font size comes from the QMSSettings entry "FontSize".
            Dim fnt As Font = New Drawing.Font("Verdana", QMSSettings("FontSize"))
            cboPopup.Font = fnt
            cboPopup.StartPosition = FormStartPosition.CenterScreen

            If cboPopup.ShowDialog(myForms.AppMDIForm) = DialogResult.OK Then

                ' A numeric value other than -1 is stored as the chosen item's value. A value of
                ' -1, or any non-numeric value, stores the text instead.
                If IsNumeric(cboPopup.SelectedValue) Then

                    If cboPopup.SelectedValue = -1 Then 'user has entered a new value
                        grid.ActiveRow.Cells(strColumnName).Value = cboPopup.SelectedText
                    Else

                        grid.ActiveRow.Cells(strColumnName).Value = cboPopup.SelectedValue
                    End If
                Else
                    grid.ActiveRow.Cells(strColumnName).Value = cboPopup.SelectedText
                End If
            End If
            ' Disposal happens after the dialog closes, whether or not the user pressed OK.
            cboPopup.Dispose()
            fnt.Dispose()

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment ShowComboPopup", eErrorLevel.Med)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the supplier profile report for the supplier chosen in the header, over a configured
    ''' history window and for the current assessment type.
    ''' </summary>
    Private Sub ShowSupplierProfile()
        Try
            ' Commits a pending edit first, so the lookup reads the value just typed.
            If gridHeader.ActiveCell.IsInEditMode Then
                gridHeader.PerformAction(UltraGridAction.CommitRow)
            End If
            ' A result of 0 means no supplier is selected, so the user is told to pick one and no
            ' report opens.
            Dim intSuppID As Integer = IntHeaderLookup(clsDataLookup.eDataLookupID.Supplier)
            If intSuppID = 0 Then
                CustomMessageBox(myResources.LookupResource("MSG_SelectComboItem"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            ' The stock code lookup becomes a filter only when its key is positive.
            Dim supplierFilter As KeyValuePair(Of Integer, String) = IdTextPairHeaderLookup(clsDataLookup.eDataLookupID.Stockcode)

            ' The window runs from midnight a set number of days back to the current time. A
            ' setting of 30 gives midnight 30 days before today; an empty setting starts at
            ' midnight today.
            Dim dtDFrom As DateTime = DateTime.Today.AddDays(-NullToZero(_config.GetSetting(clsConfig.eOptionID.cfgAssessmentHistoryDateRange)))
            Dim dtDTo As DateTime = DateTime.Now
            Dim spRptSupplierProfile As New clsSupplierProfileReport()
            Dim rptContent As New clsReportFilterContent With
                   {
                       .AssessmentTypeIDs = New List(Of Integer) From {_response.AssessmentTypeID},
                       .DateFrom = dtDFrom,
                       .DateTo = dtDTo,
                       .FilterSpec = spRptSupplierProfile.ReportFilterSpec
                       }

            If supplierFilter.Key > 0 Then
                rptContent.Add(eReportFilterID.SupplierCode, supplierFilter.Key, supplierFilter.Value)
            End If
            ' The same dates are stored in the filter content and on the report object itself.
            spRptSupplierProfile.ReportFilterContent = rptContent
            spRptSupplierProfile.UserID = myUser.UserID
            spRptSupplierProfile.SupplierId = intSuppID
            spRptSupplierProfile.DateFrom = dtDFrom
            spRptSupplierProfile.DateTo = dtDTo
            spRptSupplierProfile.ViewReport(Me)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment ShowSupplierProfile", eErrorLevel.Med)
        End Try
    End Sub

    Private Sub FillShelfLifeCombo()
        Try

            ' Clearing first stops a second fill from adding the days again.
            ClearUltraCombo(cboShelfLifeDay, True)

            Dim dtRes As DataTable = CType(gridHeader.DataSource, DataTable)

            Dim aryRows() As DataRow = dtRes.Select("DataLookupID='12'") 'Production Date
            Dim dPDate As DateTime
            If aryRows.Count > 0 Then
                Dim objTemp As Object = aryRows(0).Item("Response")
                ' Only the first matching row counts. If its response is not a date, dPDate keeps
                ' the default Date value.
                If IsDate(objTemp) Then dPDate = CDate(objTemp).Date
            End If
            ' Comparing with CDate(Nothing) detects the unset default, so the assessment's start
            ' date serves as the production date.
            If dPDate = CDate(Nothing) Then dPDate = _response.StartTime.Date
            ' If the temporary header save fails, the method stops and the combo stays empty.
            If Not _response.SaveTempResponseHeader(CType(gridHeader.DataSource, DataTable), True) Then
                Exit Sub
            End If

            aryRows = dtRes.Select("DataLookupID='39'") 'Mfg Expiration Date Code
            Dim intDaysTillDU As Integer
            Dim intEndDay As Integer
            ' With an expiry response, the last day is ShelfLifeDays, else DUDays, else the days
            ' until expiry, and is raised to the expiry day if that is later. For example, DUDays
            ' 10 with expiry 20 days after production gives a last day of 20.
            If aryRows.Count > 0 AndAlso Not IsNull(aryRows(0).Item("Response")) Then
                ' Counted from the production date, like the list's day numbers. With expiry 20 days
                ' after production and ShelfLifeDays 14, the list ends at day 20.
                intDaysTillDU = DateDiff(DateInterval.Day, dPDate, CDate(aryRows(0).Item("Response")))
                Dim dtAssTarget As DataTable = _response.GetAssessmentTarget
                If dtAssTarget.Rows.Count > 0 Then
                    intEndDay = NullToZero(dtAssTarget.Rows(0)("ShelfLifeDays"))
                    If intEndDay = 0 Then intEndDay = NullToZero(dtAssTarget.Rows(0)("DUDays"))
                    If intEndDay = 0 Then intEndDay = intDaysTillDU

                    If intEndDay = 0 Then
                        CustomMessageBox(myResources.LookupResource("MSG_ShelfLifeIncomplete"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                Else
                    CustomMessageBox(myResources.LookupResource("MSG_ShelfLifeIncomplete"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                If intDaysTillDU > intEndDay Then
                    intEndDay = intDaysTillDU
                End If
            Else
                Dim dtAssTarget As DataTable = _response.GetAssessmentTarget
                If dtAssTarget.Rows.Count > 0 Then
                    intEndDay = NullToZero(dtAssTarget.Rows(0)("ShelfLifeDays"))
                    If intEndDay = 0 Then intEndDay = NullToZero(dtAssTarget.Rows(0)("DUDays"))
                    If intEndDay = 0 Then
                        CustomMessageBox(myResources.LookupResource("MSG_ShelfLifeIncomplete"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                    intDaysTillDU = NullToZero(dtAssTarget.Rows(0)("DUDays"))
                Else
                    CustomMessageBox(myResources.LookupResource("MSG_ShelfLifeIncomplete"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
            End If
            ' The list starts at the earlier of the start date and the production date, so the
            ' start day is 0 or negative. A production date 3 days after the start date gives -3.
            Dim dtStartDay As Date = _response.StartTime.Date
            If dtStartDay > dPDate Then dtStartDay = dPDate
            Dim intStartDay As Integer = DateDiff(DateInterval.Day, dPDate, dtStartDay)
            ' Both ends are included. Each item's value is the day number and its text is "day
            ' (date)". If the start day is past the last day, no items are added.
            For i As Integer = intStartDay To intEndDay
                Dim dtDay As DateTime = DateAdd(DateInterval.Day, i, dPDate)
                Dim NewItem As New ValueListItem(i, i.ToString & " (" & dtDay.ToShortDateString & ")")
                ' An asterisk marks the expiry day, but only when it is positive.
                If i = intDaysTillDU And intDaysTillDU > 0 Then
                    NewItem.DisplayText &= "*"
                End If
                cboShelfLifeDay.Items.Add(NewItem)
                ' Only the item dated today is preselected and has its number put in Tag. If today
                ' falls outside the range, nothing is selected and Tag is not set here.
                If dtDay = Date.Today Then
                    cboShelfLifeDay.Tag = i
                    cboShelfLifeDay.SelectedItem = NewItem
                End If
            Next
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment FillShelfLifeCombo", eErrorLevel.Med)
        End Try
    End Sub


    ''' <summary>
    ''' Tag holds the day preselected by FillShelfLifeCombo and is not updated here. If the
    ''' shelf-life grid has unsaved edits and the user agrees to save but the save fails, the combo
    ''' goes back to the Tag day and the grid is not refilled. In every other case the grid is
    ''' refilled for the new day.
    ''' </summary>
    Private Sub cboShelfLifeDay_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboShelfLifeDay.ValueChanged
        If Not IsNull(cboShelfLifeDay.Tag) Then
            If cboShelfLifeDay.Value <> CInt(cboShelfLifeDay.Tag) Then
                If WinGridSettings.IsGridModified(gridShelfLife) Then
                    If CustomMessageBox(myResources.LookupResource("MSG_SaveChanges"), ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                        If Not SaveAssessment(False) Then
                            cboShelfLifeDay.Value = CInt(cboShelfLifeDay.Tag)
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If
        FillShelfLifeGrid()
    End Sub

End Class

' Lists tasks for the view picked in a combo box, where both the list of views and each view's
' rows come from SQL commands built by clsTaskView. On load the combo is filled, and then either
' the view named by "TaskViewID=" in myForms.CustomAction or the first view is selected, which
' triggers FillGrid through ValueChanged. FillGrid records in blnAllActionView whether view 3 is
' shown. The double-click handler reads that flag to pick which form to open and which column
' holds its ID.
Imports System.Windows.Forms
Imports System.Data
Imports RentaRio.Lanvalor.QC.Infrastructure

Public Class frmViewTasks
    Private Tasks As New clsTaskView
    ''' <summary>
    ''' True only while view 3 is loaded; its rows carry ActionType and ActionID columns, and
    ''' double-clicks dispatch on ActionType.
    ''' </summary>
    Private blnAllActionView As Boolean = False

#Region " Form Load "

	Private Sub frmViewTasks_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Clears the shared UserActionsUpdate setting, as Refresh also does, before the form is
		' removed from myForms.
		QMSSettings("UserActionsUpdate") = Nothing
		myForms.Remove(Me, False)
	End Sub

    Private Sub frmViewTasks_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Try
			Dim fntCurrent As System.Drawing.Font = New System.Drawing.Font("Verdana", QMSSettings("FontSize"))
            cboView.Font = fntCurrent
            FormatWinGrid(gridTasks, False, False)
			FillUltraComboCmd(cboView, Tasks.GetLookupComboCommand, "", Nothing)

			SetCaptions()

			Dim lngID As Integer = 0
			' CustomAction holds comma-separated key=value pairs, and only TaskViewID is read,
			' with a later match overwriting an earlier one. Substring(11) skips the 11-character
			' prefix, so "Mode=1,TaskViewID=5" gives 5.
			Dim aparams() As String = myForms.CustomAction.ToString.Split(",")

			If aparams.Length > 0 Then
				For intIndex As Integer = 0 To aparams.Length - 1
					If aparams(intIndex).StartsWith("TaskViewID=") Then
						lngID = SystemGlobals.NullToZero(aparams(intIndex).Substring(11))
					End If
				Next

			End If

			' Setting Value or SelectedIndex raises ValueChanged, which fills the grid, so an
			' empty combo leaves the grid unfilled.
			If cboView.Items.Count > 0 Then
				If lngID > 0 Then
					cboView.Value = lngID
				Else
					cboView.SelectedIndex = 0
				End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewTasks Load", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub
#End Region
#Region " Toolbar "

    Private Sub tbtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbtnClose.Click
        Me.Close()
    End Sub

    Private Sub cboView_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboView.ValueChanged
        FillGrid()
    End Sub
#End Region

#Region " Grid Related "
    Private Sub FillGrid()
        Try
            Hourglass(True)
            Dim cmd As SqlClient.SqlCommand = Tasks.GetLookupDataCommand(SystemGlobals.NullToZero(cboView.Value))
            ' A view with no command empties the grid instead of showing stale rows.
            If cmd Is Nothing Then
                gridTasks.DataSource = Nothing
                Exit Sub
            End If

			If cboView.Value = 3 Then
				blnAllActionView = True
			Else
				blnAllActionView = False
			End If

			Dim dt As DataTable = OpenDataTable(cmd)
            FillGridFromTable(gridTasks, dt)

            ' TaskID and ActionType stay hidden but readable on double-click; every other column
            ' is read-only, and those whose key starts with "Date" get date-time display and
            ' resize.
            With gridTasks.DisplayLayout.Bands(0)
                For intIndex As Integer = 0 To .Columns.Count - 1
                    Select Case .Columns(intIndex).Key
                        Case "TaskID", "ActionType"
                            .Columns(intIndex).Hidden = True
                        Case Else
                            If .Columns(intIndex).Key.StartsWith("Date") Then
                                .Columns(intIndex).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DateTime
                                .Columns(intIndex).PerformAutoResize()
                            End If
                            .Columns(intIndex).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
                    End Select
                Next
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewTasks FillGrid", eErrorLevel.Medium, "", False, 0)
        Finally
            ' Runs even after the early Exit Sub above, so the cursor is always restored.
            Hourglass(False)
        End Try
    End Sub
#End Region
#Region " Menus "
    Private Sub tbtnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnRefresh.Click
		QMSSettings("UserActionsUpdate") = Nothing
		FillGrid()
    End Sub
#End Region
#Region " Double Clicking a grid row "
    Private Sub gridTasks_DoubleClickRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles gridTasks.DoubleClickRow
        Try
            ' Defaults to 2, so outside the all-actions view a double-click always opens
            ' frmLogTask with the TaskID column.
            Dim intActionType As Integer = 2

			If blnAllActionView = True Then
				intActionType = CInt(e.Row.Cells("ActionType").Value)
			End If


			Select Case intActionType
                Case 1
                    Dim frm As New frmLogCorrectiveAction With {.CorrectiveActionID = e.Row.Cells("ActionID").Value}
                    ' The grid is reloaded only when the dialog returns OK.
                    If frm.ShowDialog(myForms.AppMDIForm) = Windows.Forms.DialogResult.OK Then
                        FillGrid()
                    End If
                    frm.Dispose()
                Case 2
                    Dim frm As New frmLogTask
					If blnAllActionView = True Then
						frm.TaskID = e.Row.Cells("ActionID").Value
					Else
						frm.TaskID = e.Row.Cells("TaskID").Value
					End If
					If frm.ShowDialog(myForms.AppMDIForm) = Windows.Forms.DialogResult.OK Then
                        FillGrid()
                    End If
                    frm.Dispose()
                Case 3
                    ' Responses open only when AppID is 2, by passing
                    ' "AssessmentTypeID=...,ResponseID=..." through CustomAction to frmAssessment
                    ' in the mobile executable; any other action type does nothing.
                    If myForms.AppID = 2 Then
                        Dim objResponse As New clsResponse
                        objResponse.ResponseID = e.Row.Cells("ActionID").Value
                        myForms.CustomAction = "AssessmentTypeID=" + objResponse.GetAssessmentTypeID().ToString + ",ResponseID=" & objResponse.ResponseID

                        myForms.Show("Lanvalor.QC.Mobile.exe", "frmAssessment", True)
                    End If

            End Select
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewTasks gridTasks_DoubleClickRow", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub
#End Region

	''' <summary>
	''' Captions come from the resource lookup, so the title and buttons follow the current
	''' language.
	''' </summary>
	Private Sub SetCaptions()
		Text = SystemGlobals.myResources.LookupResource("CAP_ViewTasks")
		tbtnRefresh.Text = SystemGlobals.myResources.LookupResource("CAP_andRefresh")
		tbtnClose.Text = SystemGlobals.myResources.LookupResource("CAP_andClose")
	End Sub

End Class

' Shows the harvest crew user groups that are not yet in the harvest allocation named by
' HarvestAllocationID, and lets the user check the ones to copy to. The form fills the list when
' it loads. On Copy, it replaces the current user's rows in TEMP_Selected with the checked crews
' and closes with OK. The caller must set HarvestAllocationID before the form loads, because the
' list query reads it.
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.SystemClasses
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemTables

Public Class frmHarvestAllocationCopy

#Region " Class Level Declarations "

    ''' <summary>
    ''' With the default 0, the query excludes only groups stored under allocation 0.
    ''' </summary>
    Public HarvestAllocationID As Integer = 0

#End Region

#Region " Form Events "

    Private Sub frmHarvestAllocationCopy_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillHarvestCrewList()
    End Sub

#End Region

#Region " Form Methods "
    Private Sub FillHarvestCrewList()
        Dim cmd As SqlCommand
        Dim sSQL As String
        Dim dr As SqlDataReader = Nothing
        Dim item As ListViewItemID
        Dim lstGroup As CheckedListBox

        Hourglass(True)
        Try
            Hourglass(True)

            ' The left join followed by the IS NULL test keeps only groups of GroupTypeID 1 that
            ' have no PM_HarvestAllocation row for this allocation.
            sSQL = "SELECT VW_UserGroup.UserGroupID, " & _
                "VW_UserGroup.DisplayText " & _
                "FROM VW_UserGroup LEFT OUTER JOIN " & _
                "(SELECT UserGroupID, HarvestAllocationID FROM PM_HarvestAllocation WHERE (HarvestAllocationID = @HarvestAllocationID)) " & _
                "AS CurrentGroup ON VW_UserGroup.UserGroupID = CurrentGroup.UserGroupID " & _
                "WHERE (VW_UserGroup.GroupTypeID = 1) AND (CurrentGroup.HarvestAllocationID IS NULL) " & _
                "ORDER BY VW_UserGroup.DisplayText"

            cmd = New SqlCommand(sSQL, PMdb.cnn)
            With cmd
                .Parameters.AddWithValue("@HarvestAllocationID", HarvestAllocationID)
            End With

            dr = cmd.ExecuteReader

            lstGroup = lstHarvestCrews
            With lstGroup
                ' The list is cleared before the row check, so an empty result leaves an empty
                ' list.
                .Items.Clear()

                If dr.HasRows Then
                    .BeginUpdate()
                    Do While dr.Read
                        item = New ListViewItemID
                        item.Text = dr.Item("DisplayText")
                        ' The group ID is kept on the item so the Copy handler can store it. Each
                        ' item is added unchecked.
                        item.ID = dr.Item("UserGroupID")
                        .Items.Add(item, False)
                    Loop

                    .EndUpdate()
                End If
            End With

        Catch ex As SqlClient.SqlException
            ErrLog.WriteToErrLog(ex, "frmHarvestAllocationCopy FillHarvestCrewList SqlException", eErrorLevel.Medium, "")
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAllocationCopy FillHarvestCrewList", eErrorLevel.Medium, "")
        Finally
            ' The reader is closed in Finally, so it is released even when the read fails partway.
            If Not dr Is Nothing Then
                If Not dr.IsClosed Then
                    dr.Close()
                End If
            End If
            Hourglass(False)
        End Try

    End Sub
#End Region

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' TEMP_Selected is left unchanged on cancel.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub btnCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        Dim cmd As SqlCommand
        Dim sSQL As String
        Dim item As ListViewItemID
        Dim cList As clsColumnList
        Dim bChecked As Boolean

        Try

            ' Only the current user's earlier selections are removed, so rows for other users
            ' survive.
            sSQL = "DELETE FROM TEMP_Selected " & _
                "WHERE (UserID = @UserID)"
            cmd = New SqlCommand(sSQL, PMdb.cnn)
            cmd.Parameters.AddWithValue("@UserID", gUserID)
            cmd.ExecuteNonQuery()

            bChecked = False
            For Each item In lstHarvestCrews.CheckedItems
                cList = New clsColumnList("TEMP_Selected")
                cList.AddFieldValue("UserID", gUserID)
                cList.AddFieldValue("SelectedID", item.ID)
                cList.AddFieldValue("SelectedText", item.Text)
                ' A selection counts only when the append reports more than zero rows. If every
                ' append returns 0, the warning is still shown.
                If cList.ExecuteAppend(PMdb.cnn, "SelectedID") > 0 Then
                    bChecked = True
                End If
            Next

            ' By this point the user's rows have already been deleted. The form stays open so the
            ' user can check crews and try again.
            If Not bChecked Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0022"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            DialogResult = Windows.Forms.DialogResult.OK
            Close()

        Catch ex As Exception
            ' On an error, the form stays open without a DialogResult.
            ErrLog.WriteToErrLog(ex, "frmEditSupplyForecast OK_Button_Click", eErrorLevel.High)
        End Try

    End Sub
End Class

' Lets users view, add, edit and soft-delete user groups in a grid shown as a tree. Load formats
' the grid from the screen permissions, fetches the user and group-type lookup lists, then calls
' FillGrid, which rebuilds the grid from the database. Each edited cell is saved at once in
' flex_AfterEdit: a row whose hidden column 0 holds an ID is updated field by field, while an
' unsaved row is inserted. Deleting marks the record with status 201 and reloads the grid, which
' leaves such rows out.
Imports System.Collections.Specialized
Imports Lanvalor.TT.Common

Public Class frmUserGroupsAdmin

#Region " Global Variables/Objects "

    ''' <summary>
    ''' Lookup lists used as column DataMaps in FillGrid, so the Manager and GroupTypeID columns
    ''' show the mapped text for the IDs they hold.
    ''' </summary>
    Private cboUser As New ListDictionary
    Private cboGroup As New ListDictionary

#End Region

    Private Sub frmUserGroupsAdmin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            GridFunctions.FormatGrid(flexUserGroups, UserGlobals.blnScreenEdit, False, True)

            cboUser = PMdb.FillGridCombo("SELECT UserID, FullName FROM VW_User ORDER BY FullName", 0)

            cboGroup = PMdb.FillGridCombo("SELECT GroupTypeID, GroupName FROM APP_UserGroupTypes ORDER BY GroupName", 0)

            Me.FillGrid()

            'disable buttons based upon security settings
            btnDelete.Enabled = UserGlobals.blnScreenDelete

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmUserGroupsAdmin Load", eErrorLevel.Medium, "", False)
        End Try
    End Sub

    Private Sub FillGrid()
        Dim rdr As SqlClient.SqlDataReader = Nothing
        Try
            SystemFunctions.Hourglass(True)

            ' Column order is relied on elsewhere: UserGroupID must come first because column 0 is
            ' hidden and read as the row's ID, and GroupTypeID second as the tree column. Status
            ' 201 is the deleted mark set by btnDelete_Click.
            SQL = "SELECT UserGroupID, GroupTypeID, GroupCode, GroupName, ManagerName, Manager " & _
                  "FROM PM_UserGroup " & _
                  "WHERE (RecordStatus < 201) " & _
                  "ORDER BY GroupName"

            Dim cmd As New SqlClient.SqlCommand(SQL, PMdb.cnn)

            rdr = cmd.ExecuteReader

            With flexUserGroups
                ' Painting is suspended while the grid is rebuilt and is restored in Finally, so
                ' the grid repaints even when loading fails.
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = rdr.FieldCount

                'Iterate through result set columns and populate column captions
                Dim gridRow As C1.Win.C1FlexGrid.Row = .Rows.Add
                Dim i As Integer
                ' The header row added just above becomes the fixed row; each column keeps its
                ' database name in Name and UserData, which the DataMap lookups below and the
                ' saves in flex_AfterEdit use.
                For i = 0 To rdr.FieldCount - 1
                    gridRow(i) = myCaptions.ReadDBCaption(rdr.GetName(i))
                    .Cols(i).Name = rdr.GetName(i)
                    .Cols(i).UserData = rdr.GetName(i)
                Next
                .Rows.Fixed = 1

                .Tree.Column() = 1
                .Tree.Style() = C1.Win.C1FlexGrid.TreeStyleFlags.Symbols Or C1.Win.C1FlexGrid.TreeStyleFlags.Lines Or C1.Win.C1FlexGrid.TreeStyleFlags.Leaf
                .Cols(0).Visible = False

                'populate combos
                .Cols("GroupTypeID").DataMap = cboGroup
                .Cols("Manager").DataMap = cboUser

                'Iterate each line of result set
                If rdr.HasRows Then
                    Do While rdr.Read
                        gridRow = .Rows.Add

                        'Iterate each field in the result set
                        Dim j As Integer
                        For j = 0 To rdr.FieldCount - 1
                            gridRow(j) = rdr(j)
                        Next
                    Loop
                End If

                ' A trailing blank row takes new entries; its empty ID sends its edits down the
                ' insert path in flex_AfterEdit.
                If UserGlobals.blnScreenAdd Then
                    gridRow = .Rows.Add
                End If

                .AutoSizeCols()
            End With

        Catch sex As SqlClient.SqlException
            ErrLog.WriteToErrLog(sex, "frmUserGroupsAdmin FillGrid SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmUserGroupsAdmin FillGrid", eErrorLevel.High, "", False)
        Finally
            If Not rdr Is Nothing Then
                If Not rdr.IsClosed Then rdr.Close()
            End If
            flexUserGroups.Redraw = True
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Common.SystemGlobals.Forms.Remove(Me)
    End Sub

    Private Sub flex_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexUserGroups.AfterEdit
        Try
            With flexUserGroups
                .AutoSizeCol(e.Col, 2)
                Dim cls As New clsColumnList("PM_UserGroup")
                Dim intID As Integer
                ' A row counts as saved when its ID is above zero, and an empty or null ID gives
                ' zero. For example, editing GroupName on the row with ID 12 updates only that
                ' field where UserGroupID = 12. An unsaved row is written only once both group
                ' type and name are filled, and each later edit checks again.
                If NullToZero(.Item(e.Row, 0), 0) > 0 Then
                    'update
                    cls.AddFieldValue(CType(.Cols(e.Col).UserData, String), .Item(e.Row, e.Col), False)
                    intID = CType(.Item(e.Row, 0), Integer)
                    cls.ExecuteUpdate(PMdb.cnn, "UserGroupID = " & intID, True)
                Else
                    'insert row  - only if data entered in row
                    If Not IsNull(.Item(e.Row, "GroupTypeID")) And Not IsNull(.Item(e.Row, "GroupName")) Then
                        'ensure mandatory fields filled
                        cls.AddFieldValue("GroupTypeID", .Item(e.Row, "GroupTypeID"), False)
                        cls.AddFieldValue("GroupCode", .Item(e.Row, "GroupCode"), False)
                        cls.AddFieldValue("GroupName", .Item(e.Row, "GroupName"), False)
                        ' Columns after GroupName (ManagerName, Manager) are not in the mandatory
                        ' set, so they are added here with whatever the row already holds.
                        cls.AddFieldValue("ManagerName", .Item(e.Row, "ManagerName"), False)
                        cls.AddFieldValue("Manager", .Item(e.Row, "Manager"), False)
                        ' The returned ID goes into column 0 so further edits to this row are
                        ' updates, and a fresh blank row is added for the next entry.
                        .Item(e.Row, 0) = cls.ExecuteAppend(Common.SystemGlobals.PMdb.cnn, "UserGroupID")
                        'add new row
                        Dim gridRow As C1.Win.C1FlexGrid.Row = .Rows.Add
                    End If
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmUserGroupAdmin flex_AfterEdit", eErrorLevel.Low, "", False)
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        'change recordstatus to 201
        With flexUserGroups
            ' Row 0 is the header and the blank entry row has no ID, so neither can be deleted.
            If .Row > 0 AndAlso NullToZero(.Item(.Row, 0), 0) > 0 Then
                ' No is the default button, so pressing Enter keeps the group.
                If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    'delete group
                    Dim cls As New clsColumnList("PM_UserGroup")
                    cls.AddFieldValue("RecordStatus", 201, False)
                    cls.ExecuteUpdate(PMdb.cnn, "UserGroupID = " & .Item(.Row, 0), True)
                    'refresh grid
                    FillGrid()
                End If
            End If
        End With
    End Sub

    Private Sub flexUserGroups_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexUserGroups.ValidateEdit
        With flexUserGroups
            Select Case .Cols(e.Col).Name
                Case "GroupName"
                    ' Cancelling rejects a blank or whitespace-only name before the value is
                    ' committed, so it never reaches the save in flex_AfterEdit.
                    If .Editor.Text.Trim = "" Then
                        MessageBox.Show(myCaptions.ReadCaption("MSG_0100"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        e.Cancel = True
                    End If
            End Select
        End With
    End Sub

End Class

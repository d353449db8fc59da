' Maintains the region hierarchy in an editable tree grid backed by the PM_Region table. On load,
' the form reads permissions and fills two ID-to-name lookups for countries and regions. It then
' loads the grid, nesting each region under its parent. The lookups must be filled before the
' grid, because the grid attaches them as display maps for the parent and country columns. Each
' cell edit is written to the database straight away, as an update or an insert. Deletion sets
' RecordStatus to 201, and every query here hides rows at or above that status.
Imports System.Collections.Specialized
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.GridFunctions
Imports C1.Win.C1FlexGrid

Partial Public Class frmRegionAdmin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Country and region lookups keyed by ID. They are cleared and refilled in place, so the grid
    ''' columns that use them as DataMaps pick up new contents without being reassigned.
    ''' </summary>
    Private cboCountry As New ListDictionary
    Private cboRegion As New ListDictionary
    Private blnCanEdit As Boolean = True

    Private Sub frmRegionAdmin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Get at least the Edit Permission
            Dim oPerm As New clsTablePermission(PMdb.cnn, "PM_Region")
            ' The table permission is checked first. Without edit rights on PM_Region, delete
            ' stays disabled and the grid is read-only, whatever the screen flags say.
            blnCanEdit = oPerm.AllowEdit
            btnDelete.Enabled = blnCanEdit
            If blnCanEdit Then
                ' If edit is allowed then check the Forms permissions for Delete and Edit
                btnDelete.Enabled = UserGlobals.blnScreenDelete
                blnCanEdit = UserGlobals.blnScreenEdit
            End If
            FormatGrid(flexRegions, blnCanEdit, False, True)
            ' Both lookups are filled before FillGrid, which binds them to the ParentRegionID and
            ' CountryID columns.
            FillCountryCombo()
            FillRegionCombo()
            FillGrid()

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmRegionAdmin_Load", eErrorLevel.low)
        End Try
    End Sub
    Private Sub frmRegionAdmin_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' If form is not Maximized then size of flex grid is indeterminate.  
        ' So trap all errors.
        On Error Resume Next
        ' Keeps the button group 5 pixels from the right edge and stretches the regions group to
        ' fill the space left of it and below its top.
        grpButtons.Left = Me.Width - grpButtons.Width - 5
        grpRegions.Width = grpButtons.Left - grpRegions.Left - 5
        grpRegions.Height = Me.Height - grpRegions.Top - 5
    End Sub
    Private Sub FillCountryCombo()
        Try
            Hourglass(True)

            SQL = "SELECT * FROM APP_Country ORDER BY Country"
            Dim cmd As New SqlClient.SqlCommand(SQL, PMdb.cnn)
            Dim dr As SqlClient.SqlDataReader = cmd.ExecuteReader
            cboCountry.Clear()
            Do While dr.Read()
                cboCountry.Add(dr("CountryID"), dr("Country"))
            Loop
            dr.Close()
            Hourglass(False)
        Catch sqlex As SqlClient.SqlException
            ErrLog.WriteToErrLog(sqlex, "frmRegionAdmin FillCountryCombo SqlException", eErrorLevel.low)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmRegionAdmin FillCountryCombo", eErrorLevel.low)
        End Try
    End Sub
    Private Sub FillRegionCombo()
        Try
            Hourglass(True)

            SQL = "SELECT * FROM PM_Region WHERE (RecordStatus < 201) ORDER BY RegionName"
            Dim cmd As New SqlClient.SqlCommand(SQL, PMdb.cnn)
            Dim dr As SqlClient.SqlDataReader = cmd.ExecuteReader
            cboRegion.Clear()
            ' Key 0 with the default caption lets the user clear a parent. AfterEdit turns a
            ' parent of 0 back into DBNull before saving.
            cboRegion.Add(0, myCaptions.ReadCaption(CStr(eCaptionList.Default)))
            Do While dr.Read()
                cboRegion.Add(dr("RegionID"), dr("RegionName"))
            Loop
            dr.Close()
            Hourglass(False)
        Catch sqlex As SqlClient.SqlException
            ErrLog.WriteToErrLog(sqlex, "frmRegionAdmin FillRegionCombo SqlException", eErrorLevel.low)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmRegionAdmin FillRegionCombo", eErrorLevel.low)
        End Try
    End Sub
    Private Sub FillGrid()
        Dim dr As SqlClient.SqlDataReader = Nothing
        Try
            Hourglass(True)

            SQL = "SELECT RegionID, RegionName, ParentRegionID, " & _
                  "RegionLevel, CountryID, HarvestLeadTime, " & _
                  "Hide " & _
                  "FROM PM_Region " & _
                  "WHERE (RecordStatus < 201) " & _
                  "ORDER BY RegionLevel, ParentRegionID, RegionName"
            Dim cmd As New SqlClient.SqlCommand(SQL, PMdb.cnn)
            dr = cmd.ExecuteReader
            With flexRegions
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' Columns are created from the reader's fields, so the later code's index use (0 =
                ' RegionID, 1 = RegionName, 2 = ParentRegionID) depends on the SELECT order.
                .Cols.Count = dr.FieldCount

                ' Setup columns
                Dim gridRow As Row = .Rows.Add
                For col As Integer = 0 To dr.FieldCount - 1
                    gridRow(col) = myCaptions.ReadDBCaption(dr.GetName(col))
                    .Cols(col).Caption = gridRow(col)
                    ' The raw database field name is kept in UserData and Name. AfterEdit uses
                    ' UserData to choose the field it writes.
                    .Cols(col).UserData = dr.GetName(col)
                    .Cols(col).Name = dr.GetName(col)
                Next
                .Rows.Fixed = 1
                ' The tree is drawn in column 1, the region name.
                .Tree.Column = 1
                .Tree.Style = TreeStyleFlags.SimpleLeaf

                .Cols("RegionID").Visible = False
                .Cols("ParentRegionID").DataMap = cboRegion
                .Cols("RegionLevel").Visible = False
                .Cols("CountryID").DataMap = cboCountry
                .Cols("HarvestLeadTime").DataType = GetType(Integer)
                .Cols("Hide").DataType = GetType(Boolean)

                If dr.HasRows Then
                    ' populate grid
                    Do While dr.Read
                        gridRow = .Rows.Add
                        gridRow.IsNode = True
                        For nCol As Integer = 0 To dr.FieldCount - 1
                            gridRow(nCol) = dr(nCol)
                        Next
                        gridRow.Node.Level = 0
                    Loop
' Moving a node changes row positions, so after each move the scan starts again from the first
' data row. A row is moved only while it is still at level 0 and has a numeric parent ID. A parent
' ID with no matching row leaves the region at the top level. Example: a region with
' ParentRegionID 7 is moved under the row whose RegionID is 7, one level below that row.
ReStart:
                    For nrow As Integer = 1 To .Rows.Count - 1
                        gridRow = .Rows(nrow)
                        If IsNumeric(gridRow(2)) And gridRow.Node.Level = 0 Then
                            For i As Integer = 1 To .Rows.Count - 1
                                If .Item(i, 0) = gridRow(2) Then
                                    Dim pNode As Node = .Rows(i).Node
                                    gridRow.Node.Move(NodeMoveEnum.ChildOf, pNode)
                                    gridRow.Node.Level = pNode.Level + 1
                                    GoTo ReStart
                                End If
                            Next
                        End If
                    Next
                End If

                ' A blank trailing row is added for new entries only when the user may add. Its
                ' Hide value is preset to 0.
                If UserGlobals.blnScreenAdd Then
                    gridRow = .Rows.Add
                    gridRow.IsNode = True
                    gridRow.Node.Level = 0
                    gridRow("Hide") = 0
                End If
                .AutoSizeCols()
            End With
        Catch sqlex As SqlClient.SqlException
            ErrLog.WriteToErrLog(sqlex, "frmRegionAdmin FillGrid SqlException", eErrorLevel.medium)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmRegionAdmin FillGrid", eErrorLevel.low)
        Finally
            ' The reader is closed and redraw is restored even if loading failed, so the grid does
            ' not stay frozen.
            If Not dr Is Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If
            flexRegions.Redraw = True
            Hourglass(False)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Forms.Remove(Me)
    End Sub
    Private Sub flexRegions_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexRegions.AfterEdit
        Try
            With flexRegions
                .AutoSizeCol(e.Col, 2)
                ' Treats 0 or an empty value in the parent column as no parent, storing DBNull so
                ' the update writes NULL.
                If NullToZero(.Item(e.Row, 2), 0) = 0 Then .Item(e.Row, 2) = System.DBNull.Value
                Dim colList As New clsColumnList("PM_Region")
                ' Only the edited field is written, using its database name from the column's
                ' UserData.
                colList.AddFieldValue(.Cols(e.Col).UserData, .Item(e.Row, e.Col))
                Dim nID As Integer
                ' A positive RegionID means the row already exists in the table. Otherwise it is
                ' the blank entry row.
                If NullToZero(.Item(e.Row, 0), 0) > 0 Then
                    nID = .Item(e.Row, 0)
                    If e.Col = 2 Then
                        If IsNull(.Item(e.Row, 2)) Then
                            .Rows(e.Row).Node.Level = 0
                            ' Grid levels start at 0 and database RegionLevel starts at 1.
                            ' Example: a region moved under a top-level parent (grid level 0) gets
                            ' grid level 1 and RegionLevel 2.
                            colList.AddFieldValue("RegionLevel", 1)
                        Else
                            For i As Integer = 1 To .Rows.Count - 1
                                If .Item(i, 0) = .Item(e.Row, 2) Then
                                    Dim pNode As Node = .Rows(i).Node
                                    Dim cRow As Row = .Rows(e.Row)
                                    cRow.Node.Move(NodeMoveEnum.ChildOf, pNode)
                                    cRow.Node.Level = pNode.Level + 1
                                    colList.AddFieldValue("RegionLevel", cRow.Node.Level + 1)
                                    Exit For
                                End If
                            Next
                        End If


                    End If

                    SQL = colList.BuildUpdateCommand("RegionID = " & nID)
                    Dim cmd As New SqlClient.SqlCommand(SQL, PMdb.cnn)
                    cmd.ExecuteNonQuery()
                Else
                    ' A new row is inserted only once it has a name, and only the edited field
                    ' plus RegionLevel 1 go into that insert. The returned ID is stored in column
                    ' 0, so later edits to the row become updates. Another blank row is then added
                    ' for the next entry.
                    If Not IsNull(.Item(e.Row, 1)) Then
                        colList.AddFieldValue("RegionLevel", 1)
                        .Item(e.Row, 0) = colList.ExecuteAppend(PMdb.cnn, "RegionID")
                        Dim gridRow As Row = .Rows.Add
                        gridRow.IsNode = True
                        gridRow.Node.Level = 0
                        gridRow("Hide") = 0
                    End If

                End If

                ' Refreshes the parent lookup so that added or renamed regions can be chosen as
                ' parents.
                FillRegionCombo()
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmRegionAdmin flexRegions_AfterEdit", eErrorLevel.high)
        End Try

    End Sub
    Private Sub frmRegionAdmin_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Resizes every column with 2 pixels of extra room whenever the form regains focus.
        flexRegions.AutoSizeCols(0, flexRegions.Cols.Count - 1, 2)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        With flexRegions
            ' Row 0 is the header, and a row without a positive ID has not been saved, so neither
            ' can be deleted.
            If .Row > 0 AndAlso NullToZero(.Item(.Row, 0), 0) > 0 Then
                ' The second button, No, is the default, so pressing Enter does not delete.
                If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    ' Mark this record as locally deleted
                    Dim colList As New clsColumnList("PM_Region")
                    ' The row is soft-deleted: status 201 keeps it in the table but excludes it
                    ' from every query on this form. The grid is then reloaded.
                    colList.AddFieldValue("RecordStatus", 201)
                    colList.ExecuteUpdate(PMdb.cnn, "RegionID = " & .Item(.Row, 0))
                    FillGrid()
                End If

            End If
        End With
    End Sub

    Private Sub flexRegions_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexRegions.ValidateEdit
        With flexRegions
            Select Case .Cols(e.Col).Name
                Case "RegionName"
                    ' A blank or whitespace-only region name is rejected before it reaches
                    ' AfterEdit, so a row is never saved or renamed with an empty name.
                    If .Editor.Text.Trim = "" Then
                        MessageBox.Show(myCaptions.ReadCaption("MSG_0100"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        e.Cancel = True
                    End If
            End Select
        End With
    End Sub
End Class

' Maintains the PM_Location table through a tree-shaped C1FlexGrid and writes each cell edit
' straight back to the database. Loading fetches two lookup maps and then calls FillGrid. FillGrid
' rebuilds every row and nests child locations under their parents using ParentLocationID. Edits
' to the parent column pass through three grid events in order: BeforeEdit builds a combo of
' allowed parents, ValidateEdit stores the chosen ID in the cell's user data, and AfterEdit reads
' that ID, saves it and reloads. New locations are inserted from a trailing blank row once they
' have a name, and deletion only sets RecordStatus to 201, which the queries here filter out.
#Region " Imports "

Imports System.Collections.Specialized
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemClasses
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.UserGlobals

#End Region

Public Class frmLocationAdmin

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Lookup maps from ID to display text, used as column DataMaps so the grid shows names instead
    ''' of raw CountryID and ParentLocationID values; both are filled on load.
    ''' </summary>
    Private cboCountry As New ListDictionary
    Private cboLocation As New ListDictionary

    Private Sub frmLocationAdmin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            FormatGrid(flexLocations, blnScreenEdit, False, True)

            ' Both maps must be filled before FillGrid, because FillGrid assigns them to columns
            ' while building them.
            cboCountry = PMdb.FillGridCombo("SELECT * FROM APP_Country ORDER BY Country", 0)
            Dim strSql As String = "SELECT LocationID, LocationName FROM PM_Location WHERE (RecordStatus<201) ORDER BY LocationName"
            cboLocation = PMdb.FillGridCombo(strSql, 0)

            FillGrid()
            ' Delete rights come from the screen permissions; edit and add rights are checked in
            ' FillGrid and the key handler.
            btnDelete.Enabled = blnScreenDelete
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLocationAdmin_Load", eErrorLevel.Low)
        End Try
    End Sub

    Private Sub FillGrid()
        Dim myReader As SqlDataReader = Nothing
        Dim myCommand As SqlCommand
        Dim myColumn As Integer
        Dim myRow As Row
        Dim myAffectedRow As Integer
        Dim myNode As Node

        Try
            Hourglass(True)
            ' Later code reads columns by position: LocationID at 0, LocationName at 1 and
            ' ParentLocationID at 2, so this select order must be kept. The nesting below does not
            ' depend on the ORDER BY.
            SQL = "SELECT LocationID, LocationName,  " & _
                "ParentLocationID, LocationLevel, LocationCode," & _
                "Address1, Address2, Address3, Address4, Postcode, CountryID, " & _
                "IntakeLocation, StockLocation, ProductionLine, BatchProduction, AirportLocation, Hide " & _
                "FROM PM_Location WHERE (RecordStatus < 201) ORDER BY LocationLevel, LocationName"
            myCommand = New SqlCommand(SQL, PMdb.cnn)
            myReader = myCommand.ExecuteReader()

            With flexLocations
                .Redraw = False
                ' The grid is rebuilt from scratch on every call, so in-grid state such as node
                ' moves made in AfterEdit is discarded and replaced by what the database holds.
                .Clear()
                .Rows.Count = 0
                .Cols.Count = myReader.FieldCount

                ' The first row holds the column captions and is made the fixed header below.
                myRow = .Rows.Add

                For myColumn = 0 To myReader.FieldCount - 1
                    myRow.Item(myColumn) = myCaptions.ReadDBCaption(myReader.GetName(myColumn))
                    .Cols(myColumn).Name = myReader.GetName(myColumn)
                    Select Case .Cols(myColumn).Name
                        Case "LocationID", "LocationLevel"
                            .Cols(myColumn).Visible = False
                        Case "LocationName"
                            ' Freezing through the name column keeps it visible while scrolling;
                            ' with this select that gives Frozen = 2.
                            .Cols.Frozen = myColumn + 1
                        Case "ParentLocationID"
                            .Cols(myColumn).DataMap = cboLocation
                        Case "CountryID"
                            .Cols(myColumn).DataMap = cboCountry
                        Case "IntakeLocation", "StockLocation", "ProductionLine", "Hide", "BatchProduction", "AirportLocation"
                            .Cols(myColumn).DataType = GetType(Boolean)
                    End Select
                Next

                .Rows.Fixed = 1
                ' The tree lines and indentation are drawn in column 1, the name column.
                .Tree.Column = 1
                .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.SimpleLeaf

                If myReader.HasRows Then
                    Do While myReader.Read()
                        myRow = .Rows.Add
                        ' FormatNewRow works on the last row, so it must run right after Rows.Add.
                        ' It makes the row a level-0 node, and its False defaults are then
                        ' overwritten by the reader values.
                        FormatNewRow()
                        For myColumn = 0 To myReader.FieldCount - 1
                            myRow.Item(myColumn) = myReader(myColumn)
                        Next
                    Loop

                    'LocationLevel isn't set correctly from database
RestartLevels:
                    ' Every row starts at level 0. Each pass looks for a level-0 row with a
                    ' numeric ParentLocationID, finds the row holding that LocationID, and makes
                    ' the row its child one level deeper. It then jumps back to the start, because
                    ' the move changes row positions. For example, a row with ParentLocationID 5
                    ' ends up under the row whose LocationID is 5. Rows whose parent is not in the
                    ' grid stay at level 0.
                    For myAffectedRow = 1 To .Rows.Count - 1
                        myRow = .Rows(myAffectedRow)
                        If IsNumeric(myRow.Item(2)) And myRow.Node.Level = 0 Then
                            'myRow is at level 0 but really is a child node - so find parent node
                            For myColumn = 1 To .Rows.Count - 1
                                ' myColumn is reused here as a row index over the data rows,
                                ' skipping the header.
                                If .Item(myColumn, 0) = myRow.Item(2) Then
                                    ' move to the right node
                                    myNode = .Rows(myColumn).Node
                                    myRow.Node.Move(C1.Win.C1FlexGrid.NodeMoveEnum.ChildOf, myNode)
                                    'set the correct level
                                    myRow.Node.Level = myNode.Level + 1
                                    GoTo RestartLevels
                                End If
                            Next
                        End If
                    Next
                End If

                ' The trailing blank row is offered only to users with add rights; AfterEdit
                ' inserts it as a record once it has a name.
                If blnScreenAdd Then
                    myRow = .Rows.Add
                    FormatNewRow()
                End If

                .AutoSizeCols()
            End With

        Catch SqlEx As SqlException
            ErrLog.WriteToErrLog(SqlEx, "frmLocationAdmin FillGrid SqlException", eErrorLevel.Medium)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLocationAdmin FillGrid", eErrorLevel.Low)
        Finally
            ' The reader is closed even after an error, so the shared PMdb.cnn is free for the
            ' next command.
            If Not myReader Is Nothing Then
                If Not myReader.IsClosed Then
                    myReader.Close()
                End If
            End If
            ' Redraw and the cursor are restored on every exit path, including failures.
            flexLocations.Redraw = True
            Hourglass(False)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Forms.Remove(Me)
    End Sub

    Private Sub FormatNewRow()
        Dim myColumn As Integer
        Dim myRow As Row
        Try
            ' Always targets the last grid row, so callers must add the row first.
            myRow = flexLocations.Rows(flexLocations.Rows.Count - 1)
            myRow.IsNode = True
            myRow.Node.Level = 0
            For myColumn = 0 To flexLocations.Cols.Count - 1
                ' Boolean columns get False so a new row shows unchecked boxes rather than empty
                ' cells; FillGrid decides which columns are Boolean.
                If flexLocations.Cols(myColumn).DataType Is GetType(Boolean) Then
                    myRow.Item(myColumn) = False
                End If
            Next
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmLocationAdmin FormatNewRow", eErrorLevel.Low)
        End Try
    End Sub

    Private Sub flexLocations_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexLocations.KeyUp
        Dim myCommand As SqlCommand
        Dim myColumnList As clsColumnList
        Dim SQL As String
        Dim MyGrid As C1FlexGrid

        ' Pressing Delete in the parent column of a saved row clears that row's parent.
        If e.KeyCode = Keys.Delete And blnScreenEdit Then
            MyGrid = flexLocations
            With MyGrid
                ' Row 0 is the header, and a LocationID of 0 or null marks the unsaved blank row,
                ' so both are skipped.
                If .Row > 0 AndAlso NullToZero(.Item(.Row, 0), 0) > 0 Then
                    If flexLocations.Cols(.Col).Name = "ParentLocationID" Then
                        myColumnList = New clsColumnList("PM_Location")
                        myColumnList.AddFieldValue("ParentLocationID", DBNull.Value)
                        ' Only ParentLocationID is written. The reload then shows the row at the
                        ' top level, because FillGrid derives the nesting from that column.
                        SQL = myColumnList.BuildUpdateCommand("LocationID = " & flexLocations(flexLocations.Row, 0), True)
                        myCommand = New SqlCommand(SQL, PMdb.cnn)
                        myCommand.ExecuteNonQuery()

                        FillGrid()
                    End If
                End If
            End With
        End If
    End Sub

    Private Sub flexLocations_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexLocations.AfterEdit
        Dim myColumnList As clsColumnList
        Dim myAffectedRow As Row
        Dim myCommand As SqlCommand
        Dim LocationID As Integer
        Dim SQL As String
        Dim n As Integer
        Dim myNode As Node
        With flexLocations

            Try
                .AutoSizeCol(e.Col, 2)

                myColumnList = New clsColumnList("PM_Location")
                ' Only the edited column goes into the update. The parent column uses the ID that
                ' ValidateEdit stored in the cell's user data, not the displayed value, and a
                ' missing or 0 ID becomes NULL.
                If flexLocations.Cols(e.Col).Name = "LocationCode" Or flexLocations.Cols(e.Col).Name = "LocationName" Then
                    myColumnList.AddFieldValue(flexLocations.Cols(e.Col).Name, flexLocations(e.Row, e.Col), True)
                ElseIf flexLocations.Cols(e.Col).Name = "ParentLocationID" Then
                    myColumnList.AddFieldValue(flexLocations.Cols(e.Col).Name, IIf(flexLocations.GetUserData(e.Row, e.Col) = 0, DBNull.Value, flexLocations.GetUserData(e.Row, e.Col)), True)
                Else
                    myColumnList.AddFieldValue(flexLocations.Cols(e.Col).Name, flexLocations(e.Row, e.Col), False)
                End If

                ' A positive LocationID means the row already exists and is updated; otherwise it
                ' is the blank row and is inserted.
                If NullToZero(.Item(e.Row, 0)) > 0 Then
                    LocationID = .Item(e.Row, 0)

                    ' Column 2 is ParentLocationID, and changing it also changes the stored
                    ' LocationLevel.
                    If e.Col = 2 Then
                        If IsNull(flexLocations(e.Row, 2)) Then
                            .Rows(e.Row).Node.Level = 0
                            myColumnList.AddFieldValue("LocationLevel", 1)
                        Else
                            If NullToZero(flexLocations(e.Row, 2), 0) = 0 Then
                                .Rows(e.Row).Node.Level = 0
                                myColumnList.AddFieldValue("LocationLevel", 1)
                            Else
                                ' Finds the grid row of the new parent and moves this node under
                                ' it.
                                For n = 1 To .Rows.Count - 1
                                    If flexLocations(n, 0) = flexLocations(e.Row, 2) Then
                                        myNode = flexLocations.Rows(n).Node
                                        flexLocations.Rows(e.Row).Node.Move(C1.Win.C1FlexGrid.NodeMoveEnum.ChildOf, myNode)
                                        flexLocations.Rows(e.Row).Node.Level = myNode.Level + 1
                                        ' Grid levels start at 0 while the stored LocationLevel
                                        ' starts at 1, hence the +1. A parent at grid level 0 puts
                                        ' the child at grid level 1 and stores LocationLevel 2.
                                        myColumnList.AddFieldValue("LocationLevel", flexLocations.Rows(e.Row).Node.Level + 1)
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If

                    SQL = myColumnList.BuildUpdateCommand("LocationID = " & LocationID, True)
                    myCommand = New SqlCommand(SQL, PMdb.cnn)
                    myCommand.ExecuteNonQuery()

                    ' Reloads after a parent change so the whole tree, including any descendants
                    ' of the moved row, is rebuilt from the stored parents.
                    If flexLocations.Cols(e.Col).Name = "ParentLocationID" Then
                        FillGrid()
                    End If

                Else
                    ' The blank row is inserted only once its name cell in column 1 has a value.
                    ' The insert holds just the edited column and LocationLevel 1, so values typed
                    ' into other cells of the blank row before the name are not part of it.
                    If Not IsNull(.Item(e.Row, 1)) Then
                        myColumnList.AddFieldValue("LocationLevel", 1)
                        ' The value ExecuteAppend returns for LocationID goes into column 0, so
                        ' later edits of this row take the update path; a fresh blank row is then
                        ' added.
                        .Item(e.Row, 0) = myColumnList.ExecuteAppend(PMdb.cnn, "LocationID")
                        myAffectedRow = .Rows.Add
                        FormatNewRow()
                    End If
                End If
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmLocationAdmin flex_AfterEdit", eErrorLevel.High)
            End Try
        End With
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim n As Integer
        Dim myCommand As SqlCommand
        Dim myColumnList As clsColumnList
        Dim SQL As String

        With flexLocations
            ' Applies the same guard as the key handler: the header and the unsaved blank row
            ' cannot be deleted.
            If .Row > 0 AndAlso NullToZero(.Item(.Row, 0), 0) > 0 Then
                ' The confirmation defaults to the second button, No.
                If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                    Try
                        'check if location has linked locations
                        SQL = "SELECT COUNT(LocationID) FROM VW_Location WHERE (ParentLocationID = @LocationID)"
                        ' Deletion is refused while any location names this one as its parent, so
                        ' no child is left pointing at a hidden row.
                        myCommand = New SqlCommand(SQL, PMdb.cnn)
                        myCommand.Parameters.AddWithValue("@LocationID", flexLocations.Item(flexLocations.Row, 0))
                        n = CInt(NullToZero(myCommand.ExecuteScalar, 0))
                        If n > 0 Then
                            MessageBox.Show(myCaptions.ReadCaption("MSG_0123"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            SQL = "SELECT COUNT(StockBatchID) FROM PM_StockBatch WHERE (LocationID = @LocationID) AND (Closed = 0) AND (RecordStatus < 201)"
                            ' The command keeps its @LocationID parameter, so only the text
                            ' changes for the second check: open, active stock batches at this
                            ' location also block deletion.
                            myCommand.CommandText = SQL
                            n = CInt(NullToZero(myCommand.ExecuteScalar, 0))
                            If n > 0 Then
                                MessageBox.Show(myCaptions.ReadCaption("MSG_0124"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Else
                                myColumnList = New clsColumnList("PM_Location")
                                ' This is a soft delete. RecordStatus 201 is excluded by the < 201
                                ' filters in FillGrid and BeforeEdit, so the row disappears from
                                ' the grid and from parent choices.
                                myColumnList.AddFieldValue("RecordStatus", 201)
                                myColumnList.ExecuteUpdate(PMdb.cnn, "LocationID = " & flexLocations.Item(flexLocations.Row, 0), True)
                                FillGrid()
                            End If
                        End If
                    Catch ex As Exception
                        ErrLog.WriteToErrLog(ex, "frmLocationAdmin btnDelete_Click", eErrorLevel.Medium)
                    End Try
                End If
            End If
        End With
    End Sub

    Private Sub flexLocations_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexLocations.BeforeEdit
        Dim ParentID As Integer
        Dim LocationID As Integer
        Dim myCommand As SqlCommand
        Dim myReader As SqlDataReader
        Dim mySQL As String
        Dim Combo As ComboBox
        Dim ComboItem As ComboBoxItem
        Dim ExcludedIDs As New System.Collections.Generic.List(Of Integer)
        Dim NodeRange As CellRange
        Dim r As Integer

        ' Builds a custom editor only for the parent column of data rows.
        If e.Col = 2 And e.Row > 0 Then
            ' For the unsaved blank row the empty ID cell yields 0.
            LocationID = flexLocations.Item(e.Row, 0)
            ' The location itself and all rows below it in the tree cannot be its parent.
            NodeRange = flexLocations.Rows(e.Row).Node.GetCellRange()
            ' GetCellRange spans this node's row and all its descendant rows. Excluding their IDs
            ' keeps a location from being placed under itself or its own subtree, which would form
            ' a cycle in the nesting.
            For r = NodeRange.r1 To NodeRange.r2
                ExcludedIDs.Add(CInt(NullToZero(flexLocations.Item(r, 0), 0)))
            Next
            ParentID = NullToZero(flexLocations.Item(e.Row, 2), 0)
            mySQL = "SELECT LocationID, LocationName FROM PM_Location WHERE (RecordStatus<201) ORDER BY LocationName"
            myCommand = New SqlCommand(mySQL, PMdb.cnn)
            ' The choices come from a fresh query, so they reflect the database rather than the
            ' grid.
            myReader = myCommand.ExecuteReader()
            Try
                Combo = New ComboBox
                With Combo
                    .BeginUpdate()
                    ' DropDown style lets the user type free text, but ValidateEdit accepts only a
                    ' selected item.
                    .DropDownStyle = ComboBoxStyle.DropDown
                    .Items.Clear()
                    Do While myReader.Read()
                        If Not ExcludedIDs.Contains(CInt(myReader(0))) Then
                            ComboItem = New ComboBoxItem(myReader(1), myReader(0))
                            .Items.Add(ComboItem)
                            ' Preselects the current parent so opening the editor shows the stored
                            ' value.
                            If ComboItem.ID = ParentID Then .SelectedItem = ComboItem
                        End If
                    Loop
                    .EndUpdate()
                End With
            Finally
                myReader.Close()
            End Try
            ' A new combo is built for every edit, so the previous editor is disposed before it is
            ' replaced.
            If Not flexLocations.Cols(e.Col).Editor Is Nothing Then flexLocations.Cols(e.Col).Editor.Dispose()
            flexLocations.Cols(e.Col).Editor = Combo
        End If
    End Sub

    Private Sub flexLocations_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexLocations.ValidateEdit
        Dim Combo As ComboBox
        Dim ComboItem As ComboBoxItem

        With flexLocations
            Select Case .Cols(e.Col).Name
                Case "LocationName"
                    ' A blank or whitespace-only name is rejected and the edit is cancelled, so it
                    ' never reaches AfterEdit.
                    If .Editor.Text.Trim = "" Then
                        MessageBox.Show(myCaptions.ReadCaption("MSG_0100"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        e.Cancel = True
                    End If
                Case "ParentLocationID"
                    ' User data is cleared first so a stale ID from an earlier edit cannot
                    ' survive. If typed text selects no item, SelectedIndex is -1 and the user
                    ' data stays Nothing. AfterEdit treats that as 0 and stores NULL, which makes
                    ' the location top-level.
                    .SetUserData(e.Row, e.Col, Nothing)
                    If TypeOf .Editor Is ComboBox Then
                        Combo = CType(.Editor, ComboBox)
                        If Not Combo.SelectedIndex = -1 Then
                            ComboItem = CType(Combo.SelectedItem, ComboBoxItem)
                            .SetUserData(e.Row, e.Col, ComboItem.ID)
                        End If
                    End If
            End Select
        End With

    End Sub

End Class

''' <summary>
''' Keeps the layout of one C1FlexGrid (column order, widths, sort column and direction, frozen
''' column count) in two tables of the shared mySettings.Options DataSet, and can apply it back to
''' the grid. The constructor makes sure the GridSettings and GridColumns tables exist. It then
''' hooks the grid's drag, sort and resize events so that each such user change is recorded in those
''' tables. Every grid is keyed by the dotted path that GridName builds, so one GridSettings row and
''' its GridColumns rows belong to each grid path. The owner calls LoadGridSettings to reapply the
''' stored layout, and failures in any method are written to ErrLog rather than raised.
''' </summary>
Public Class clsGridSettings
    ''' <summary>
    ''' The grid being tracked; it is set once in the constructor and every lookup and save works
    ''' against it.
    ''' </summary>
    Dim flex As C1.Win.C1FlexGrid.C1FlexGrid

    Public Sub New(ByVal pFlexGrid As C1.Win.C1FlexGrid.C1FlexGrid)
        flex = pFlexGrid

        ' The tables must exist before the handlers are attached, because every save method reads
        ' GridSettings and GridColumns by name.
        CheckSettings()

        AddHandler flex.AfterDragColumn, AddressOf Me.flex_AfterDragColumn
        AddHandler flex.AfterSort, AddressOf Me.flex_AfterSort
        AddHandler flex.AfterResizeColumn, AddressOf Me.flex_AfterResizeColumn
    End Sub

	Private Sub flex_AfterDragColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs)
		SaveGridColOrder()
	End Sub

	Private Sub flex_AfterSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs)
		SaveGridSortOrder(e)
	End Sub

	Private Sub flex_AfterResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
		SaveColWidth(e)
	End Sub

	''' <summary>
	''' A freshly built GridColumns table has no ColumnWidth column, so the second check adds it
	''' both to new tables and to older ones that lack it.
	''' </summary>
	Private Sub CheckSettings()
		'this checks that the required tables have been set up.
		Try
			Dim i As Integer
			Dim dt As DataTable

			'first, we need to check if the table exists at all
			Dim found As Boolean = False
			For i = 0 To mySettings.Options.Tables.Count - 1
				If mySettings.Options.Tables(i).TableName = "GridSettings" Then
					found = True
					Exit For
				End If
			Next
			If found = False Then
				'settings table doesn't exist, do we add a new one of these
				Dim myDT As New DataTable("GridSettings")
				Dim myColumn As DataColumn
				myColumn = New DataColumn("GridID")
				myColumn.DataType = GetType(System.Int32)
				' New GridSettings rows get IDs 1, 2, 3 and so on as they are added, and the save
				' methods read GridID straight after Rows.Add.
				myColumn.AutoIncrement = True
				myColumn.AutoIncrementSeed = 1
				myColumn.Unique = True
				myDT.Columns.Add(myColumn)
				myColumn = New DataColumn("GridName")
                myDT.Columns.Add(myColumn)
                myColumn = New DataColumn("GridSortCol")
                myDT.Columns.Add(myColumn)
                myColumn = New DataColumn("GridSortType")
                myDT.Columns.Add(myColumn)

                myColumn = New DataColumn("GridFrozenCols")
                myDT.Columns.Add(myColumn)

                ' GridSettings has to be in the DataSet before the relation below is built, since
                ' that relation fetches both tables by name from Options.
                mySettings.Options.Tables.Add(myDT)
				mySettings.SaveNow()

				'and the colwidth table
				myDT = New DataTable("GridColumns")
                'We'll use a column-definition thing that'll link the GridColumns table to this DataTable.
                'We'll define it as the GridIDColumn, just in case we add more grids later.
                'First, the Parent Column (in this case the GridSettings table):
                myColumn = New DataColumn("GridID")
                myColumn.DataType = GetType(System.Int32)
                myDT.Columns.Add(myColumn)
                'Then the child column: (in this case the GridColumns table:)
                myColumn = New DataColumn("ColumnIndex")
                myColumn.DataType = GetType(System.Int32)
                myDT.Columns.Add(myColumn)
                myColumn = New DataColumn("ColumnName")
                myDT.Columns.Add(myColumn)

                mySettings.Options.Tables.Add(myDT)

                'Now that we have the child, we need to define the binding between GridSettings.GridID and GridColumns.GridID.
                'Create and a DataRelation that indicates that the GridID field from GridSettings is the Parent, and the GridID field from GridColumns is the child
                Dim objDataRelation As New DataRelation("GridIDRelation", mySettings.Options.Tables("GridSettings").Columns("GridID"), mySettings.Options.Tables("GridColumns").Columns("GridID"))
                'Add the DataRelation to the DataTable' parent DataSet, and Bob's your Dad's brother.
                mySettings.Options.Relations.Add(objDataRelation)

				mySettings.SaveNow()

			End If

			'now check that the colwidth column exists in GridColumns
			found = False
			dt = mySettings.Options.Tables("GridColumns")
			For i = 0 To dt.Columns.Count - 1
				If dt.Columns(i).ColumnName = "ColumnWidth" Then
					found = True
					Exit For
				End If
			Next
			If found = False Then
				Dim colWidth As New DataColumn("ColumnWidth")
				colWidth.DataType = GetType(System.Int32)
				dt.Columns.Add(colWidth)
				mySettings.SaveNow()
			End If



		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsGridSettings CheckSettings", eErrorLevel.High, "", False)
		End Try
	End Sub

	''' <summary>
	''' Walks up the parent chain and prepends each named ancestor, skipping unnamed ones. For
	''' example, grid flxStock in panel pnlMain on form frmStock gives frmStock.pnlMain.flxStock. A
	''' grid with no parent yields .flxStock, because the dot before the grid name is always added.
	''' </summary>
	Private Function GridName() As String
		Dim thisname As String = ""
		Dim ctrl As Control
		ctrl = flex.Parent
		Do While ctrl IsNot Nothing
			If ctrl.Name <> "" Then
				thisname = ctrl.Name + IIf(thisname = "", "", "." & thisname)
			End If
			ctrl = ctrl.Parent
		Loop
		thisname = thisname & "." & flex.Name
		Return thisname
	End Function

	Private Sub SaveGridColOrder()
        Try
            Dim i As Integer
            Dim gridID As Integer = 0
            Dim theRows() As DataRow
            'find the gridnam id
            Dim dt As DataTable = mySettings.Options.Tables("GridSettings")
            theRows = dt.Select("GridName='" & GridName() & "'")
            If theRows.Length = 0 Then
                Dim myRow As DataRow = dt.NewRow
                myRow("GridName") = GridName()
                dt.Rows.Add(myRow)
                ' The auto-increment value is already on the row once it is added. For a known
                ' grid, the first matching row is used.
                gridID = myRow.Item("GridID")
            Else
                gridID = theRows(0).Item("GridID")
            End If
            'now save out the col order data
            dt = mySettings.Options.Tables("GridColumns")
            ' Stored rows are read in ColumnIndex order and overwritten by position, so the i-th
            ' row takes the name now at position i. For example, stored A,B,C with C dragged to
            ' the front is rewritten as C,A,B. Grid columns beyond the stored rows get new rows
            ' with no width.
            theRows = dt.Select("GridID=" & gridID, "ColumnIndex")
            With flex
                For i = 0 To .Cols.Count - 1
                    If theRows.Length > i Then
                        Dim myRow As DataRow = theRows(i)
                        myRow.Item("ColumnIndex") = i
                        myRow.Item("ColumnName") = .Cols(i).Name
                        myRow.Item("ColumnWidth") = .Cols(i).Width
                        ' AcceptChanges marks the edited row as unchanged, while rows added below
                        ' stay in the Added state.
                        myRow.AcceptChanges()
                    Else
                        Dim myRow As DataRow = dt.NewRow
                        myRow.Item("GridID") = gridID
                        myRow.Item("ColumnIndex") = i
                        myRow.Item("ColumnName") = .Cols(i).Name
                        dt.Rows.Add(myRow)
                    End If
                Next
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsGridSettings SaveGridSettings", eErrorLevel.Medium, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the sort column by name and the direction as DESC or ASC. Any other SortFlags value
    ''' leaves GridSortType as it was: null on a new row, or the old value on an existing one.
    ''' </summary>
    Private Sub SaveGridSortOrder(ByVal e As C1.Win.C1FlexGrid.SortColEventArgs)
        Try
            Dim theRows() As DataRow
            'find the gridnam id
            Dim dt As DataTable = mySettings.Options.Tables("GridSettings")
            theRows = dt.Select("GridName='" & GridName() & "'")
            If theRows.Length = 0 Then
                Dim myRow As DataRow = dt.NewRow
                myRow.Item("GridName") = GridName()
                With flex
                    myRow.Item("GridSortCol") = .Cols(e.Col).Name
                    If e.Order = C1.Win.C1FlexGrid.SortFlags.Descending Then
                        myRow.Item("GridSortType") = "DESC"
                    ElseIf e.Order = C1.Win.C1FlexGrid.SortFlags.Ascending Then
                        myRow.Item("GridSortType") = "ASC"
                    End If
                End With
                dt.Rows.Add(myRow)
            Else
                With flex
                    theRows(0).Item("GridSortCol") = .Cols(e.Col).Name
                    If e.Order = C1.Win.C1FlexGrid.SortFlags.Descending Then
                        theRows(0).Item("GridSortType") = "DESC"
                    ElseIf e.Order = C1.Win.C1FlexGrid.SortFlags.Ascending Then
                        theRows(0).Item("GridSortType") = "ASC"
                    End If
                End With
                theRows(0).AcceptChanges()
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsGridSettings SaveGridSortOrder", eErrorLevel.Medium, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Called by the owner rather than by a grid event. Zero or negative counts are stored, but
    ''' LoadGridSettings applies only values above zero.
    ''' </summary>
    Public Sub SaveGridFrozenCols(ByVal iFrozenCols As Integer)
        Try
            Dim theRows() As DataRow

            'find the gridname id
            Dim dt As DataTable = mySettings.Options.Tables("GridSettings")
            theRows = dt.Select("GridName='" & GridName() & "'")
            If theRows.Length = 0 Then
                Dim myRow As DataRow = dt.NewRow
                myRow.Item("GridName") = GridName()
                myRow.Item("GridFrozenCols") = iFrozenCols
                dt.Rows.Add(myRow)
            Else
                theRows(0).Item("GridFrozenCols") = iFrozenCols
                theRows(0).AcceptChanges()
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsGridSettings SaveGridSortOrder", eErrorLevel.Medium, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' The resized column is matched by name, not position, so its width stays with it after drags.
    ''' The current index e.Col is recorded only when no row exists yet for that name.
    ''' </summary>
    Private Sub SaveColWidth(ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
		Try
			Dim i As Integer
			Dim gridID As Integer = 0
			Dim theRows() As DataRow
			'find the gridnam id
			Dim dt As DataTable = mySettings.Options.Tables("GridSettings")
			theRows = dt.Select("GridName='" & GridName() & "'")
			If theRows.Length = 0 Then
				Dim myRow As DataRow = dt.NewRow
				myRow.Item("GridName") = GridName()
				dt.Rows.Add(myRow)
				gridID = myRow.Item("GridID")
			Else
				gridID = theRows(0).Item("GridID")
			End If
			'now save out the col order data
			dt = mySettings.Options.Tables("GridColumns")
			With flex
				theRows = dt.Select("GridID='" & gridID & "' AND ColumnName='" & .Cols(e.Col).Name & "'")
				If theRows.Length > 0 Then
					Dim myRow As DataRow = theRows(0)
					myRow.Item("ColumnWidth") = .Cols(e.Col).Width
					myRow.AcceptChanges()
				Else
					Dim myRow As DataRow = dt.NewRow
					myRow.Item("GridID") = gridID
					myRow.Item("ColumnIndex") = e.Col
					myRow.Item("ColumnName") = .Cols(e.Col).Name
					myRow.Item("ColumnWidth") = .Cols(e.Col).Width
					dt.Rows.Add(myRow)
				End If
			End With
		Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsGridSettings SaveColWidth", eErrorLevel.Medium, "", False)
        End Try
	End Sub

	''' <summary>
	''' Returns False only when this grid has a stored width above zero for the column's name. If
	''' there is no grid row, no column row, a null width, or an error, the result stays True, so
	''' columns the user never resized can still be autosized.
	''' </summary>
	Public Function CanAutosizeCol(ByVal iCol As Integer) As Boolean
		Dim result As Boolean = True
		Try
            Dim theRows() As DataRow
            'find the gridname id
            Dim dt As DataTable = mySettings.Options.Tables("GridSettings")
            theRows = dt.Select("GridName='" & GridName() & "'")
            If theRows.Length > 0 Then
                Dim gridID As Integer = theRows(0).Item("GridID")
                'now save out the col order data
                dt = mySettings.Options.Tables("GridColumns")
                With flex
                    theRows = dt.Select("GridID='" & gridID & "' AND ColumnName='" & .Cols(iCol).Name & "'")
                    If theRows.Length > 0 Then
                        Dim iColWidth As Integer = NullToZero(theRows(0).Item("ColumnWidth"), 0)
                        If iColWidth > 0 Then
                            result = False
                        Else
							result = True
						End If
					End If
				End With
			End If
		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsGridSettings CanAutosizeCol", eErrorLevel.Low, "", False)
		End Try
		Return result
	End Function

	''' <summary>
	''' Nothing is applied unless a settings row exists for this grid path and the grid has more
	''' than one row. Sort is applied first, then frozen columns, then column positions and widths.
	''' </summary>
	Public Sub LoadGridSettings()
		Try
			Dim rqstAutoSize As Boolean = False
			Dim canDrag As Boolean = True
			' When dragging is turned off, stored positions are ignored but stored widths are
			' still applied.
			If flex.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None Then
				canDrag = False
			End If
			'find the gridname id
            Dim dt As DataTable = mySettings.Options.Tables("GridSettings")
            Dim theRows() As DataRow = dt.Select("GridName='" & GridName() & "'")
            If theRows.Length > 0 And flex.Rows.Count > 1 Then
                With theRows(0)
                    ' Sort is restored only when both column and direction are present; any stored
                    ' direction other than DESC sorts ascending.
                    If Not IsNull(.Item("GridSortCol")) And Not IsNull(.Item("GridSortType")) Then
                        Dim sSortType As C1.Win.C1FlexGrid.SortFlags
                        If .Item("GridSortType") = "DESC" Then
                            sSortType = C1.Win.C1FlexGrid.SortFlags.Descending
                        Else
                            sSortType = C1.Win.C1FlexGrid.SortFlags.Ascending
                        End If
                        flex.Sort(sSortType, flex.Cols(.Item("GridSortCol").ToString).Index)
                    End If

                    If NullToZero(.Item("GridFrozenCols"), 0) > 0 Then
                        flex.Cols.Frozen = .Item("GridFrozenCols")
                    End If

                    dt = mySettings.Options.Tables("GridColumns")
                    theRows = dt.Select("GridID=" & .Item("GridID"), "ColumnIndex")
                    Dim i As Integer
                    ' Moves are made in ascending ColumnIndex order, so each column lands in its
                    ' slot after the earlier ones are settled. For example, stored C=0, A=1, B=2
                    ' on a grid A,B,C moves C from 2 to 0, giving C,A,B, and A and B are then
                    ' already in place.
                    For i = 0 To theRows.Length - 1
                        Dim myRow As DataRow = theRows(i)
                        Dim col As C1.Win.C1FlexGrid.Column
                        col = flex.Cols(myRow.Item("ColumnName").ToString)
                        If col.Index <> myRow.Item("ColumnIndex") And canDrag = True Then
                            flex.Cols.Move(col.Index, myRow.Item("ColumnIndex"))
                        End If
                        If NullToZero(myRow.Item("ColumnWidth"), 0) > 0 Then
                            flex.Cols(myRow.Item("ColumnName").ToString).Width = myRow.Item("ColumnWidth")
                            ' Any applied stored width sets this flag, so the header row is later
                            ' wrapped and re-heighted to fit the widths.
                            rqstAutoSize = True
                        End If
                    Next
                End With
            End If

            If rqstAutoSize = True Then
                With flex
                    .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Fixed).WordWrap = True
                    .ShowCellLabels = True
                    ' Only row 0 is autosized, which resizes the header row for wrapped captions
                    ' without touching the data rows.
                    .AutoSizeRow(0)
                End With
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsGridSettings LoadGridSettings", eErrorLevel.Medium, "", False)
        Finally
            ' Redraw is turned back on whether or not loading succeeded.
            flex.Redraw = True
        End Try

	End Sub

End Class

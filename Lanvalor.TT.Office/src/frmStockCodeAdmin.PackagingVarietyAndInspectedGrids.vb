' Loads and saves stock codes in three C1FlexGrid editors on the stock code admin form: packaging
' rows, variety rows with StockTypeID 4, and inspected-fruit rows with StockTypeID 2. The two fill
' routines rebuild their grid from a PM_StockCode query. They store each database column name in
' the grid column's UserData. The AfterEdit handlers then use that name to write a single edited
' cell back through clsColumnList. A row whose column 0 already holds a StockCodeID is updated in
' place. A row without one is inserted once its key cells are filled, and the new ID is written
' back into column 0.
Imports Lanvalor.TT.Common
Imports C1.Win.C1FlexGrid
Imports System.Drawing
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Web.Services
Imports System.Collections.Specialized


Partial Public Class frmStockCodeAdmin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps flexCurrent pointing at the packaging grid whenever it takes focus; the variety grid
    ''' does the same below.
    ''' </summary>
    Private Sub flexPackaging_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexPackaging.GotFocus

        flexCurrent = flexPackaging

    End Sub

    ''' <summary>
    ''' Writes each edit straight to PM_StockCode. Failures are only logged, so the grid keeps the
    ''' edited value even when the database write did not happen.
    ''' </summary>
    Private Sub flexPackaging_AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles flexPackaging.AfterEdit

        Dim cmd As SqlCommand

        Try
            With flexPackaging
                ' Resizes only the edited column, with 2 pixels of extra space, so the new text
                ' fits.
                .AutoSizeCol(e.Col, 2)

                Dim clist As New clsColumnList("PM_StockCode")

                ' A positive ID in column 0 means the row already exists. Otherwise the row is
                ' appended only when StockTypeID in column 1 is positive and StockCode and
                ' Description in columns 2 and 3 are both filled. Until then, edits on a new row
                ' are held only in the grid.
                If NullToZero(.Item(e.Row, 0), 0) > 0 Then
                    'update
                    clist.AddFieldValue(CStr(.Cols(e.Col).UserData), .Item(e.Row, e.Col), False)
                    ' The field name comes from the column's UserData. For example, editing
                    ' Description on row ID 57 sends an update of Description limited to
                    ' StockCodeID = 57.
                    SQL = clist.BuildUpdateCommand("StockCodeID = " & .Item(e.Row, 0), True)

                    cmd = New SqlCommand(SQL, PMdb.cnn)
                    cmd.ExecuteNonQuery()

                ElseIf (NullToZero(.Item(e.Row, 1), 0) > 0) And (Not IsNull(.Item(e.Row, 2))) And (Not IsNull(.Item(e.Row, 3))) Then
                    'Append
                    clist.AddFieldValue("StockTypeID", .Item(e.Row, 1), False)
                    clist.AddFieldValue("StockCode", .Item(e.Row, 2), False)
                    clist.AddFieldValue("Description", .Item(e.Row, 3), False)

                    ' Columns 1 to 3 are already in the insert. If the edit that completed the row
                    ' was in a later column, for example StockCodeGroup at index 4, that value is
                    ' added too so it is not lost.
                    If e.Col > 3 Then
                        'making an mandatory update
                        clist.AddFieldValue(CStr(.Cols(e.Col).UserData), .Item(e.Row, e.Col), False)
                    End If

                    ' Sets the grid's IsPalletised cell on the new row before the insert runs.
                    .Item(e.Row, "IsPalletised") = True
                    ' ExecuteAppend returns the new StockCodeID. Storing it in column 0 moves
                    ' every later edit on this row onto the update branch.
                    .Item(e.Row, 0) = clist.ExecuteAppend(PMdb.cnn, "StockCodeID")
                    ' Adds a fresh blank row below, ready for the next new stock code.
                    .Rows.Add()
                End If

            End With

        Catch ex As Exception
            ' Exceptions are logged at high priority and not rethrown, so the grid stays usable
            ' after a failed save.
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin flexPackaging_AfterEdit", eErrorLevel.HighPriority, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Runs before a cell opens for editing. It can veto the edit or set the combo list the editor
    ''' will show.
    ''' </summary>
    Private Sub flexPackaging_BeforeEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles flexPackaging.BeforeEdit

        Dim flexTmp As C1.Win.C1FlexGrid.C1FlexGrid

        flexTmp = flexPackaging

        ' Rows with RecordStatus 80 keep their identifying fields: StockTypeID, StockCode and
        ' Description are locked, and all other columns stay editable.
        If CInt(NullToZero(flexPackaging.Item(e.Row, "RecordStatus"), 0)) = 80 Then
            If flexPackaging.Cols(e.Col).Name = "Description" Or flexPackaging.Cols(e.Col).Name = "StockCode" Or flexPackaging.Cols(e.Col).Name = "StockTypeID" Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' The ComboList belongs to the whole grid, so it is reset on every edit. Otherwise a group
        ' list set for column 4 would appear on other columns.
        Select Case e.Col
            Case 4  '- StockCodeGroup
                If NullToZero(flexTmp.Item(e.Row, 1), 0) > 0 Then
                    ' The group list depends on the row's stock type in column 1. A row with no
                    ' type yet gets an empty list.
                    flexTmp.ComboList = GetStockGroupCombo(CLng(flexTmp.Item(e.Row, 1)))
                Else
                    flexTmp.ComboList = ""
                End If

            Case Else
                flexTmp.ComboList = ""
        End Select

        flexTmp = Nothing

    End Sub

#Region " Variety Codes "

    ''' <summary>
    ''' Rebuilds flexVariety from scratch: one caption row, then one row per variety record, then an
    ''' optional blank row for adding.
    ''' </summary>
    Private Sub FillVarietyGrid()

        Dim dr As SqlDataReader = Nothing
        Dim cmd As SqlCommand
        Dim newRow As C1.Win.C1FlexGrid.Row
        Dim sqlE As SqlException
        Dim ex As Exception

        Dim flexTmp As C1.Win.C1FlexGrid.C1FlexGrid
        Dim strX As String
        Dim Y As Integer
        Dim cboParent As New ListDictionary

        Try

            SystemFunctions.Hourglass(True)

            ' Maps ParentStockCodeID values to display text, using only stock codes with
            ' StockTypeID 1 as the possible parents.
            cboParent = PMdb.FillGridCombo("SELECT StockCodeID, DisplayText FROM VW_StockCode WHERE (StockTypeID = 1) ORDER BY DisplayText", 0)


            ' The inner join on the parent row means a variety is loaded only if its
            ' ParentStockCodeID matches an existing stock code. Rows are sorted by the parent's
            ' description first, then by their own.
            SQL = "SELECT PM_StockCode.StockCodeID, PM_StockCode.ParentStockCodeID, PM_StockCode.StockCode, " & _
              "PM_StockCode.Description, PM_StockCode.StockCodeGroup, PM_StockCode.StockCodeSubGroup, " & _
              "PM_StockCode.DefaultUnitID, PM_StockCode.Hide, PM_StockCode.RecordStatus " & _
              "FROM PM_StockCode INNER JOIN PM_StockCode AS Parent_StockCode " & _
              "ON PM_StockCode.ParentStockCodeID = Parent_StockCode.StockCodeID " & _
              "WHERE (PM_StockCode.RecordStatus < 201) AND (PM_StockCode.StockTypeID = 4) " & _
              "ORDER BY Parent_StockCode.Description, PM_StockCode.Description"

            cmd = New SqlCommand(SQL, PMdb.cnn)
            dr = cmd.ExecuteReader()

            flexTmp = flexVariety
            With flexTmp
                .Redraw = False

                .Clear()
                .Rows.Count = 0
                ' The grid takes its column count from the reader, so the position-based indexes
                ' used in AfterEdit depend on the SELECT column order.
                .Cols.Count = dr.FieldCount

                ' This first row becomes the fixed caption row; its text comes from myCaptions for
                ' each database column name.
                newRow = .Rows.Add()

                For Y = 0 To dr.FieldCount - 1
                    newRow(Y) = myCaptions.ReadDBCaption(dr.GetName(Y))

                    .Cols(Y).Name = dr.GetName(Y)
                    ' UserData keeps the database field name that AfterEdit passes to
                    ' clsColumnList.
                    .Cols(Y).UserData = dr.GetName(Y)

                    strX = .Cols(Y).UserData.ToString

                    'Format Column
                    If strX = "Hide" Then
                        .Cols(Y).DataType = GetType(Boolean)

                    ElseIf strX = "DefaultUnitID" Then
                        .Cols(Y).DataMap = cboVarietyUnit

                    ElseIf strX = "ParentStockCodeID" Then
                        .Cols(Y).DataMap = cboParent

                    End If
                Next

                .Rows.Fixed = 1
                ' Column 0 is StockCodeID and column 8 is RecordStatus, which is also the last
                ' column in this query; both stay loaded but hidden.
                .Cols(0).Visible = False
                .Cols(8).Visible = False
                .Cols(.Cols.Count - 1).Visible = False

                If dr.HasRows Then
                    While dr.Read

                        newRow = .Rows.Add()
                        For Y = 0 To dr.FieldCount - 1
                            newRow(Y) = dr.Item(Y)
                        Next

                    End While
                End If

                ' The blank trailing row is the only way to add a record in this grid, and it
                ' appears only when blnScreenAdd is set.
                If UserGlobals.blnScreenAdd Then
                    newRow = .Rows.Add()
                End If

                .AutoSizeCols()

            End With

        Catch sqlE
            ErrLog.WriteToErrLog(sqlE, "frmStockCodeAdmin FillVarietyGrid SqlException", eErrorLevel.LowPriority, "", False)

        Catch ex

            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillVarietyGrid", eErrorLevel.LowPriority, "", False)

        Finally

            ' Closes the reader whether or not loading succeeded, before the group combo is set
            ' and redraw is turned back on.
            If Not dr Is Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If

            ' Column StockCodeGroup gets the group list for stock type 4, matching the type this
            ' grid loads.
            flexVariety.Cols("StockCodeGroup").ComboList = GetStockGroupCombo(4)

            flexVariety.Redraw = True
            SystemFunctions.Hourglass(False)

        End Try

    End Sub

    ''' <summary>
    ''' Saves variety edits the same way as the packaging grid. The difference is that a new row
    ''' needs a parent instead of a stock type, and StockTypeID is always written as 4.
    ''' </summary>
    Private Sub flexVariety_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexVariety.AfterEdit

        Dim cmd As SqlCommand

        Try
            With flexVariety
                .AutoSizeCol(e.Col)

                ' A zero or blank ParentStockCodeID in column 1, or StockCodeSubGroup in column 5,
                ' is replaced with DBNull. This happens before any write, so the database stores
                ' NULL rather than 0 or an empty string.
                If NullToZero(.Item(e.Row, 1), 0) = 0 Then
                    'make into a database NULL, not empty String.
                    .Item(e.Row, 1) = System.DBNull.Value
                End If

                If NullToZero(.Item(e.Row, 5), 0) = 0 Then
                    'make into a database NULL, not empty String
                    .Item(e.Row, 5) = System.DBNull.Value

                End If

                Dim clist As New clsColumnList("PM_StockCode")
                If NullToZero(.Item(e.Row, 0), 0) > 0 Then
                    'update
                    clist.AddFieldValue(CStr(.Cols(e.Col).UserData), .Item(e.Row, e.Col), False)
                    ' For example, changing StockCodeGroup on row ID 12 updates only that field
                    ' where StockCodeID = 12.
                    SQL = clist.BuildUpdateCommand("StockCodeID = " & .Item(e.Row, 0), True)

                    cmd = New SqlCommand(SQL, PMdb.cnn)
                    cmd.ExecuteNonQuery()

                    ' After a StockCodeGroup value is saved, the column's group list is rebuilt
                    ' for stock type 4.
                    If e.Col = 4 Then   '- StockCodeGroup
                        .Cols(4).ComboList = GetStockGroupCombo(4)  '- Stock Type

                    End If

                ElseIf (Not IsNull(.Item(e.Row, 1))) And (Not IsNull(.Item(e.Row, 2))) And (Not IsNull(.Item(e.Row, 3))) Then
                    'Append
                    clist.AddFieldValue("StockTypeID", 4, False)
                    ' An insert needs a parent, a StockCode and a Description. A parent left at
                    ' zero was turned into DBNull above, which the IsNull test on column 1 checks.
                    clist.AddFieldValue("ParentStockCodeID", .Item(e.Row, 1), False)
                    clist.AddFieldValue("StockCode", .Item(e.Row, 2), False)
                    clist.AddFieldValue("Description", .Item(e.Row, 3), False)

                    ' If the completing edit was past Description, for example DefaultUnitID at
                    ' index 6, that value goes into the insert too.
                    If e.Col > 3 Then
                        'making an mandatory update
                        clist.AddFieldValue(CStr(.Cols(e.Col).UserData), .Item(e.Row, e.Col), False)
                    End If

                    ' The returned ID turns later edits on this row into updates, and the added
                    ' blank row allows the next entry.
                    .Item(e.Row, 0) = clist.ExecuteAppend(PMdb.cnn, "StockCodeID")
                    .Rows.Add()
                End If

            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin flexVariety_AfterEdit", eErrorLevel.HighPriority, "", False)
        End Try

    End Sub

    Private Sub flexVariety_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexVariety.GotFocus

        flexCurrent = flexVariety

    End Sub


#End Region

#Region " Inspected Fruit "

    ''' <summary>
    ''' Rebuilds flexInspected for StockTypeID 2 rows, using the same layout steps as
    ''' FillVarietyGrid but with more columns and more typed or mapped fields.
    ''' </summary>
    Private Sub FillInspectedGrid()

        FillStockCodeUnitCombo()

        Dim dr As SqlDataReader = Nothing
        Dim cmd As SqlCommand
        Dim newRow As C1.Win.C1FlexGrid.Row

        Dim sqlE As SqlException
        Dim ex As Exception

        Dim strX As String
        Dim intX As Integer
        Dim flexTmp As C1.Win.C1FlexGrid.C1FlexGrid
        Dim cboParent As New ListDictionary

        Try

            SystemFunctions.Hourglass(True)

            cboParent = PMdb.FillGridCombo("SELECT StockCodeID, DisplayText FROM VW_StockCode WHERE (StockTypeID = 1) ORDER BY DisplayText", 0)


            ' Uses the same parent join, sort and RecordStatus < 201 filter as the variety query,
            ' adding area, QA, unit, quantity, ERP and visibility fields.
            SQL = "SELECT PM_StockCode.StockCodeID, PM_StockCode.ParentStockCodeID, PM_StockCode.StockCode, " & _
              "PM_StockCode.Description, PM_StockCode.StockCodeGroup, PM_StockCode.StockCodeSubGroup, " & _
              "  PM_StockCode.StockCodeArea,PM_StockCode.Organic, " & _
              "PM_StockCode.DefaultUnitID, PM_StockCode.DefaultUseBy, PM_StockCode.QAStatusID, PM_StockCode.UnitStockCodeID, " & _
              "PM_StockCode.QuantityPerUnit, PM_StockCode.PalletQuantity, PM_StockCode.Packout, " & _
              "PM_StockCode.ERPCode, PM_StockCode.ShowInProcurement, PM_StockCode.ShowInProduction, " & _
              "PM_StockCode.ShowInSales, PM_StockCode.Hide, PM_StockCode.RecordStatus " & _
              "FROM PM_StockCode INNER JOIN PM_StockCode AS Parent_StockCode " & _
              "ON PM_StockCode.ParentStockCodeID = Parent_StockCode.StockCodeID " & _
              "WHERE (PM_StockCode.RecordStatus < 201) AND (PM_StockCode.StockTypeID = 2) " & _
              "ORDER BY Parent_StockCode.Description, PM_StockCode.Description"


            cmd = New SqlCommand(SQL, PMdb.cnn)
            dr = cmd.ExecuteReader()

            flexTmp = flexInspected
            With flexTmp
                .Redraw = False

                .Clear()
                .Rows.Count = 0
                .Cols.Count = dr.FieldCount

                newRow = .Rows.Add()

                For intX = 0 To dr.FieldCount - 1
                    newRow(intX) = myCaptions.ReadDBCaption(dr.GetName(intX))

                    .Cols(intX).Name = dr.GetName(intX)
                    .Cols(intX).UserData = dr.GetName(intX)

                    strX = .Cols(intX).UserData.ToString

                    'Format Column
                    If strX = "Hide" _
                    OrElse strX = "Organic" _
                    OrElse (strX = "ShowInProcurement") _
                    OrElse (strX = "ShowInProduction") OrElse (strX = "ShowInSales") Then
                        ' These flag columns get a Boolean type, so the grid draws check boxes for
                        ' them.
                        .Cols(intX).DataType = GetType(Boolean)

                    ElseIf strX = "DefaultUnitID" Then
                        .Cols(intX).DataMap = cboCropUnit

                    ElseIf strX = "ParentStockCodeID" Then
                        .Cols(intX).DataMap = cboParent

                    ElseIf strX = "PalletQuantity" OrElse (strX = "Packout") _
                    OrElse (strX = "QuantityPerUnit") Then
                        ' Quantity columns are typed as Single so the grid edits them as numbers.
                        .Cols(intX).DataType = GetType(Single)

                    ElseIf strX = "QAStatusID" Then
                        .Cols(intX).DataMap = cboQAStatus

                    ElseIf strX = "UnitStockCodeID" Then
                        .Cols(intX).DataMap = cboUnitStockCode

                    End If
                Next

                .Rows.Fixed = 1
                .Cols(0).Visible = False
                ' RecordStatus is the last column here, so only that and column 0 are hidden.
                ' Description is at index 3, which makes Frozen 4, keeping StockCodeID through
                ' Description fixed while scrolling.
                .Cols(.Cols.Count - 1).Visible = False
                'Extend frozen area so it spans ID, Description
                .Cols.Frozen = .Cols("Description").Index + 1

                If dr.HasRows Then
                    While dr.Read

                        newRow = .Rows.Add()
                        For intX = 0 To dr.FieldCount - 1
                            newRow(intX) = dr.Item(intX)
                        Next

                    End While
                End If

                ' As in the variety grid, a blank row for new records is added only when
                ' blnScreenAdd is set.
                If UserGlobals.blnScreenAdd Then
                    newRow = .Rows.Add()
                End If

                .AutoSizeCols()

            End With

        Catch sqlE
            ErrLog.WriteToErrLog(sqlE, "frmStockCodeAdmin FillInspectedGrid SqlException", eErrorLevel.LowPriority, "", False)

        Catch ex

            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillInspectedGrid", eErrorLevel.LowPriority, "", False)

        Finally

            If Not dr Is Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If

            ' The StockCodeGroup list uses stock type 2, matching this grid's rows, and is set
            ' even if loading failed.
            flexInspected.Cols("StockCodeGroup").ComboList = GetStockGroupCombo(2)

            flexInspected.Redraw = True
            SystemFunctions.Hourglass(False)

        End Try

    End Sub

#End Region


End Class

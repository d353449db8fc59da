' Lists the active employees in a flex grid and writes each cell edit straight back to the
' PM_Employee table. Load works out the edit and delete rights and then calls FillGrid. FillGrid
' builds the columns from the reader's field names, adds one row per record and, when adding is
' allowed, a blank add row. AfterEdit either updates an existing record by its EmployeeID or turns
' the add row into an insert. Delete sets RecordStatus to 201 and reloads, so the query's filter
' hides the record.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Collections.Specialized
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.GridFunctions

Public Class frmEmployee

    Private cboCountry As New ListDictionary
    ''' <summary>
    ''' Starts True and is narrowed in Load before being passed to FormatGrid.
    ''' </summary>
    Private blnCanEdit As Boolean = True

    Private Sub frmEmployeeAdmin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim ptable As New clsTablePermission(PMdb.cnn, "PM_Employee")

            ' The table permission is checked first, and the screen flags only apply when it
            ' allows editing. For example, if the table allows edits but blnScreenDelete is False,
            ' delete stays disabled.
            blnCanEdit = ptable.AllowEdit
            btnDelete.Enabled = blnCanEdit
            If blnCanEdit Then
                btnDelete.Enabled = blnScreenDelete
                blnCanEdit = blnScreenEdit
            End If
            'set form global to allow add/edit/delete
            FormatGrid(flexItems, blnCanEdit, False, True)
            FillGrid()


        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmEmployeeAdmin_Load", eErrorLevel.Medium, "", False)
        End Try
    End Sub


    Private Sub frmEmployeeAdmin_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        ' Keeps the button group 5 pixels from the right edge and stretches the employee group to
        ' fill the remaining width and height.
        grpButtons.Left = Me.Width - grpButtons.Width - 5
        grpEmployees.Width = grpButtons.Left - grpEmployees.Left - 5
        grpEmployees.Height = Me.Height - grpEmployees.Top - 5

    End Sub

    Private Sub FillGrid()
        Dim results As SqlDataReader = Nothing
        Try
            Hourglass(True)
            ' RecordStatus 201 is the value btnDelete_Click writes, so this filter drops deleted
            ' employees.
            SQL = "SELECT EmployeeID, EmployeeName, Position,Driver,HarvestTeam,ProductionTeam, Hide FROM PM_Employee WHERE (RecordStatus < 201) ORDER BY Position,EmployeeName"
            Dim cmdTmp As New SqlCommand(SQL, PMdb.cnn)
            results = cmdTmp.ExecuteReader
            With flexItems
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = results.FieldCount
                ' This first row holds the captions and becomes the fixed header row below. The
                ' columns keep the database field names in Name and UserData, because later code
                ' looks up columns by name and AfterEdit uses UserData as the field to write.
                Dim r As C1.Win.C1FlexGrid.Row = .Rows.Add
                Dim i As Int32
                For i = 0 To results.FieldCount - 1
                    ' Setup each field with a caption
                    r.Item(i) = myCaptions.ReadDBCaption(results.GetName(i))
                    .Cols(i).Caption = r.Item(i)
                    .Cols(i).UserData = results.GetName(i)
                    .Cols(i).Name = results.GetName(i)
                Next

                .Rows.Fixed = 1
                .Tree.Column = 1
                .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.CompleteLeaf

                ' These lookups by name only work while the SELECT returns these exact fields.
                .Cols("EmployeeID").Visible = False
                .Cols("Driver").DataType = GetType(Boolean)
                .Cols("Hide").DataType = GetType(Boolean)
                .Cols("HarvestTeam").DataType = GetType(Boolean)
                .Cols("ProductionTeam").DataType = GetType(Boolean)

                If results.HasRows Then

                    While results.Read
                        r = .Rows.Add
                        r.IsNode = True
                        For i = 0 To results.FieldCount - 1
                            r.Item(i) = results(i)
                        Next
                        r.Node.Level = 0
                    End While
                End If
                ' The add row gets no EmployeeID, which is how AfterEdit tells it apart. Its flags
                ' are set to 0 so the checkboxes start unchecked rather than empty.
                If blnScreenAdd Then
                    r = .Rows.Add
                    r.IsNode = True
                    r.Node.Level = 0
                    r("Hide") = 0
                    r("Driver") = 0
                    r("HarvestTeam") = 0
                    r("ProductionTeam") = 0
                End If
                .AutoSizeCols()
            End With
        Catch e As SqlException
            ErrLog.WriteToErrLog(e, "frmEmployeeAdmin FillGrid SqlException", eErrorLevel.High, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmEmployeeAdmin FillGrid", eErrorLevel.Medium, "", False)
        Finally
            ' The reader is closed and redraw restored even after an error, so the grid is never
            ' left frozen.
            If Not results Is Nothing Then
                If Not results.IsClosed Then results.Close()
            End If
            flexItems.Redraw = True
            Hourglass(False)
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Forms.Remove(Me)
    End Sub

    Private Sub flexEmployees_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexItems.AfterEdit
        Try
            With flexItems
                Dim cl As New clsColumnList("PM_Employee")
                ' Starts with only the edited cell, which is all an update of an existing row
                ' needs.
                cl.AddFieldValue(CType(.Cols(e.Col).UserData, String), .Item(e.Row, e.Col), False)
                ' NullToZero turns the add row's missing ID into 0, which sends it down the insert
                ' path.
                If NullToZero(.Item(e.Row, "EmployeeID"), 0) > 0 Then
                    Dim intTmp As Int32 = CType(.Item(e.Row, "EmployeeID"), System.Int32)
                    SQL = cl.BuildUpdateCommand("EmployeeID = " & intTmp, True)
                    Dim cmdTmp As New SqlCommand(SQL, PMdb.cnn)
                    cmdTmp.ExecuteNonQuery()
                Else
                    ' The insert waits for a name. Values entered before the name stay in the grid
                    ' only, and the loop below collects them. For example, ticking Driver and then
                    ' typing a name inserts both values.
                    If Not IsNull(.Item(e.Row, "EmployeeName")) Then
                        ' Every value already entered on the add row goes into the insert.
                        cl = New clsColumnList("PM_Employee")
                        Dim i As Int32
                        ' Starts at 1 to skip column 0, EmployeeID, which the database assigns.
                        For i = 1 To .Cols.Count - 1
                            If Not IsNull(.Item(e.Row, i)) Then
                                cl.AddFieldValue(CType(.Cols(i).UserData, String), .Item(e.Row, i), False)
                            End If
                        Next

                        ' Writing the returned key back into the row means later edits on this row
                        ' take the update path instead of inserting again.
                        .Item(e.Row, "EmployeeID") = cl.ExecuteAppend(PMdb.cnn, "EmployeeID")

                        ' A fresh blank row replaces the one just inserted, so another employee
                        ' can be added.
                        Dim r As C1.Win.C1FlexGrid.Row = .Rows.Add
                        r.IsNode = True
                        r.Node.Level = 0
                        r("Hide") = 0
                        r("Driver") = 0
                        r("HarvestTeam") = 0
                        r("ProductionTeam") = 0
                    End If
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmEmployeeAdmin flexEmployees_AfterEdit", eErrorLevel.Major, "", False)
        End Try
    End Sub

    Private Sub frmEmployeeAdmin_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        flexItems.AutoSizeCols(0, flexItems.Cols.Count - 1, 2)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        With flexItems
            ' Row 0 is the header row, and column 0 is EmployeeID, so the header and the unsaved
            ' add row are ignored. The No button is the default answer.
            If .Row > 0 AndAlso NullToZero(.Item(.Row, 0), 0) > 0 Then
                If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then

                    Dim cl As New clsColumnList("PM_Employee")

                    cl.AddFieldValue("RecordStatus", 201, False)
                    ' The record is only marked, not removed, and FillGrid then reloads without
                    ' it.
                    cl.ExecuteUpdate(PMdb.cnn, "EmployeeID = " & CInt(.Item(.Row, 0)), True)
                    FillGrid()
                End If
            End If
        End With
    End Sub

    Private Sub flexEmployees_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexItems.ValidateEdit

        With flexItems
            Select Case .Cols(e.Col).Name
                Case "EmployeeName"
                    ' A name made only of spaces counts as blank. Cancelling keeps the editor open
                    ' with the bad value.
                    If .Editor.Text.Trim = "" Then
                        MessageBox.Show(myCaptions.ReadCaption("MSG_0100"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        e.Cancel = True
                    End If
            End Select
        End With

    End Sub
End Class

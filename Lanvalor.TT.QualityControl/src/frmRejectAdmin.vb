' Maintains the arrival QA defect list in PM_ArrivalQADefects through an editable grid that writes
' each change straight to the database. On load a defect-level lookup is built and the grid is
' filled from rows whose RecordStatus is below 201. Each cell edit either updates one field of an
' existing record or, once a name is entered on a new row, inserts the record and stores its new
' ID in the grid. Delete sets RecordStatus to 201 instead of removing the row, then reloads the
' grid. Column 0 holds the record ID, and the grid's column names are the query's field names,
' which the edit and delete handlers use to build their SQL.
Option Explicit On 

Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.UserGlobals
Imports System.Collections.Specialized
Imports System.Data.SqlClient

Imports C1.Win.C1FlexGrid

Public Class frmRejectAdmin

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Maps the stored DefectLevel integers 3, 2 and 1 to display captions; set as the DataMap of
    ''' column 2, so the grid shows the caption while the cell keeps the integer that gets saved.
    ''' </summary>
    Private cboDefectLevel As New ListDictionary

    Private Sub frmRejectAdmin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            '----------------------------------------------------------------------------------------------------
            ' Initialise the application
            '----------------------------------------------------------------------------------------------------
            InitialiseModule()
            '----------------------------------------------------------------------------------------------------
            ' Format screen objects
            '----------------------------------------------------------------------------------------------------
            FormatGrid(flexRejects, blnScreenEdit, False, True)
            ' Delete is available only when the user's screen permissions allow it.
            btnDelete.Enabled = blnScreenDelete
            '----------------------------------------------------------------------------------------------------
            ' Load Defects Level Hash
            '----------------------------------------------------------------------------------------------------
            With cboDefectLevel
                ' ListDictionary.Add throws on a duplicate key, so the map is emptied before the
                ' three levels are added.
                .Clear()
                .Add(3, myCaptions.ReadCaption(CStr(167)))
                .Add(2, myCaptions.ReadCaption(CStr(168)))
                .Add(1, myCaptions.ReadCaption(CStr(169)))
            End With
            '----------------------------------------------------------------------------------------------------
            ' Load rejects grid
            '----------------------------------------------------------------------------------------------------
            FillRejectsGrid()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmRejectAdmin_Load", eErrorLevel.High)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole grid: a header row of captions, one row per visible defect, and an
    ''' optional blank row for input; called on load and after every delete.
    ''' </summary>
    Private Sub FillRejectsGrid()
        Dim rdRejects As SqlDataReader = Nothing
        Try
            Hourglass(True)
            '----------------------------------------------------------------------------------------------------
            ' Create a SQL Command for the return results
            '----------------------------------------------------------------------------------------------------
            Dim strSQL As String = "SELECT ArrivalQADefectID, DefectName, DefectLevel, ListIndex, Hide FROM PM_ArrivalQADefects WHERE (RecordStatus < 201) ORDER BY ListIndex, DefectName"
            Dim cmdRejects As New SqlCommand(strSQL, PMdb.cnn)
            '----------------------------------------------------------------------------------------------------
            ' Execute the SQL command
            '----------------------------------------------------------------------------------------------------
            rdRejects = cmdRejects.ExecuteReader()
            '----------------------------------------------------------------------------------------------------
            ' Clear the grid & format columns
            '----------------------------------------------------------------------------------------------------
            Dim c1 As Integer
            Dim r1 As Row
            With flexRejects
                .Redraw = False
                .Clear()
                '----------------------------------------------------------------------------------------------------
                '   Define grid columns
                '----------------------------------------------------------------------------------------------------
                .Rows.Count = 0
                ' The grid's columns are sized from the reader, so adding a field to the query
                ' adds a grid column.
                .Cols.Count = rdRejects.FieldCount
                r1 = .Rows.Add
                For c1 = 0 To rdRejects.FieldCount - 1
                    ' The header shows a translated caption, but the column Name keeps the raw
                    ' field name, which AfterEdit passes as the column to update or insert.
                    r1(c1) = myCaptions.ReadDBCaption(rdRejects.GetName(c1))
                    .Cols(c1).Name = rdRejects.GetName(c1)
                Next
                '----------------------------------------------------------------------------------------------------
                '   Define data maps
                '----------------------------------------------------------------------------------------------------
                .Rows.Fixed = 1
                ' The ID column is hidden but still read by the edit and delete handlers.
                .Cols(0).Visible = False
                .Cols(2).DataMap = cboDefectLevel
                .Cols(3).DataType = GetType(Int32)
                .Cols(4).DataType = GetType(Boolean)
                '----------------------------------------------------------------------------------------------------
                ' Make sure there are some Rows
                '----------------------------------------------------------------------------------------------------
                If rdRejects.HasRows Then
                    While rdRejects.Read
                        r1 = .Rows.Add
                        For c1 = 0 To rdRejects.FieldCount - 1
                            ' The blank row added after this loop has no ID in column 0, which is
                            ' how AfterEdit tells it apart from saved rows.
                            r1(c1) = rdRejects(c1)
                        Next
                    End While
                End If
                '----------------------------------------------------------------------------------------------------
                '   Add a defaulted new empty line to accept input
                '----------------------------------------------------------------------------------------------------
                If blnScreenAdd Then r1 = .Rows.Add

                .AutoSizeCols()
            End With
        Catch SQLex As SqlException
            ErrLog.WriteToErrLog(SQLex, "frmRejectAdmin FillRejectsGrid SqlException", eErrorLevel.High)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmRejectAdmin FillRejectsGrid", eErrorLevel.Medium)
        Finally
            '----------------------------------------------------------------------------------------------------
            ' Clean up
            '----------------------------------------------------------------------------------------------------
            If rdRejects IsNot Nothing Then
                ' The reader is closed even after an error, since the shared connection cannot run
                ' the next command while a reader is still open unless multiple active result sets
                ' are enabled.
                If Not rdRejects.IsClosed Then rdRejects.Close()
            End If
            flexRejects.Redraw = True
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Saves each cell as soon as it is edited, so there is no separate save step.
    ''' </summary>
    Private Sub flexRejects_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexRejects.AfterEdit
        Try
            With flexRejects
                '----------------------------------------------------------------------------------------------------
                ' Adjust column width
                '----------------------------------------------------------------------------------------------------
                .AutoSizeCol(e.Col, 2)
                '----------------------------------------------------------------------------------------------------
                ' Update the record(for existing records)
                '----------------------------------------------------------------------------------------------------
                Dim cmdUpdate As SqlCommand
                Dim colList As New clsColumnList("PM_ArrivalQADefects")
                Dim strSQL As String
                ' An ID above zero means the row already exists; only the edited column is
                ' written, e.g. changing the name on the row with ID 12 updates DefectName where
                ' ArrivalQADefectID = 12.
                If NullToZero(.Item(e.Row, 0)) > 0 Then
                    colList.AddFieldValue(.Cols(e.Col).Name, .Item(e.Row, e.Col))
                    strSQL = colList.BuildUpdateCommand("ArrivalQADefectID = " & .Item(e.Row, 0), True)
                    cmdUpdate = New SqlCommand(strSQL, PMdb.cnn)
                    cmdUpdate.ExecuteNonQuery()
                    '----------------------------------------------------------------------------------------------------
                    ' Insert new record
                    '----------------------------------------------------------------------------------------------------
                ElseIf Not IsNull(.Item(e.Row, 1)) Then
                    For c1 As Integer = 1 To .Cols.Count - 1
                        If Not IsNull(.Item(e.Row, c1)) Then colList.AddFieldValue(.Cols(c1).Name, .Item(e.Row, c1))
                    Next
                    ' Storing the returned ID in column 0 makes later edits on this row take the
                    ' update branch instead of inserting again; a fresh blank row is then added
                    ' for the next entry.
                    .Item(e.Row, 0) = colList.ExecuteAppend(PMdb.cnn, "ArrivalQADefectID")
                    .Rows.Add()
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmRejectAdmin flexRejects_AfterEdit", eErrorLevel.Critical)
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        With flexRejects
            Dim colList As clsColumnList
            ' Row 0 is the header, and an ID of zero or null is the unsaved blank row, so neither
            ' can be deleted.
            If .Row > 0 AndAlso NullToZero(.Item(.Row, 0)) > 0 Then
                ' The second button, No, is the default, so pressing Enter does not delete.
                If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    colList = New clsColumnList("PM_ArrivalQADefects")
                    ' The record stays in the table but gets RecordStatus 201, which the grid
                    ' query filters out.
                    colList.AddFieldValue("RecordStatus", 201, False)
                    colList.ExecuteUpdate(PMdb.cnn, "ArrivalQADefectID = " & .Item(.Row, 0), True)

                    ' The grid is reloaded rather than the row removed, so the list and the blank
                    ' input row are rebuilt from the database.
                    FillRejectsGrid()

                End If
            End If
        End With
    End Sub

End Class

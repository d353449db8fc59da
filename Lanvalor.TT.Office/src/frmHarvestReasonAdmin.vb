' Maintains the list of harvest reasons in an editable grid backed by PM_FieldHarvestReason. Load
' formats the grid according to the user's edit right and fills it with records whose RecordStatus
' is below 201. Each committed cell edit is saved at once: a row with an ID above zero is updated,
' and any other row is appended, with the returned value written back as its ID. The Delete key
' marks a record with RecordStatus 201 and reloads the grid. AfterEdit addresses cells by
' position, so it relies on the SELECT column order: ID, HarvestReason, Hide.
Option Explicit On

Imports Lanvalor.TT.Common.SystemGlobals
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common

Public Class frmHarvestReasonAdmin

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region " Event Handlers "

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Forms.Remove(Me)
    End Sub

    Private Sub frmHarvestReasonAdmin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GridFunctions.FormatGrid(flexReasons, UserGlobals.blnScreenEdit, False, True)
        FillGrid()
    End Sub

#End Region

#Region " Private Functions "

    Private Sub FillGrid()
        Dim sqlLocal As Data.SqlClient.SqlDataReader = Nothing
        Dim cmnLocal As Data.SqlClient.SqlCommand
        Dim iLoop As Integer

        Try
            SystemFunctions.Hourglass(True)

            ' Records with status 201 are the ones removed through the Delete key, so this filter
            ' hides them.
            SQL = "SELECT FieldHarvestReasonID, HarvestReason, Hide FROM PM_FieldHarvestReason " & _
                    "WHERE (RecordStatus < 201) ORDER BY HarvestReason"
            cmnLocal = New Data.SqlClient.SqlCommand(SQL, PMdb.cnn)
            sqlLocal = cmnLocal.ExecuteReader
            With flexReasons
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = sqlLocal.FieldCount

                ' This first row holds the translated column captions, and it becomes the fixed
                ' header once Rows.Fixed is set below.
                Dim tloop As Row = .Rows.Add

                For iLoop = 0 To sqlLocal.FieldCount - 1
                    tloop.Item(iLoop) = myCaptions.ReadDBCaption(sqlLocal.GetName(iLoop))
                    .Cols(iLoop).Name = sqlLocal.GetName(iLoop)

                    Select Case .Cols(iLoop).Name
                        Case "FieldHarvestReasonID"
                            ' The ID stays in column 0 even though it is hidden, because AfterEdit
                            ' and KeyUp read it to find the record.
                            .Cols(iLoop).Visible = False
                        Case "Hide"
                            .Cols(iLoop).DataType = GetType(System.Boolean)
                    End Select
                Next

                .Rows.Fixed = 1

                If sqlLocal.HasRows Then
                    Do While sqlLocal.Read
                        tloop = .Rows.Add
                        tloop.IsNode = True
                        For iLoop = 0 To sqlLocal.FieldCount - 1
                            tloop(iLoop) = sqlLocal(iLoop)
                        Next
                        tloop.Node.Level = 0
                    Loop
                End If

                ' With the add right, a blank trailing row is left for new entries, and AfterEdit
                ' adds a fresh one after each append.
                If UserGlobals.blnScreenAdd Then tloop = .Rows.Add

                .AutoSizeCols()
            End With

        Catch ex As Data.SqlClient.SqlException
            ErrLog.WriteToErrLog(ex, "frmHarvestReasonAdmin FillGrid SqlException", eErrorLevel.High, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestReasonAdmin FillGrid", eErrorLevel.Medium, "", False)
        Finally
            ' The reader is closed even after an error, because later commands run on the same
            ' PMdb.cnn connection.
            If Not sqlLocal Is Nothing Then
                If Not sqlLocal.IsClosed Then sqlLocal.Close()
            End If
            flexReasons.Redraw = True
            SystemFunctions.Hourglass(False)
        End Try

    End Sub

#End Region

#Region " Grid Functions "

    Private Sub flexReasons_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexReasons.AfterEdit
        Dim ColList As clsColumnList
        Dim iHarvestReasonId As Integer

        Try
            With flexReasons
                .AutoSizeCol(e.Col)
                ColList = New clsColumnList("PM_FieldHarvestReason")
                ColList.AddFieldValue(.Cols(e.Col).Name, .Item(e.Row, e.Col), False)
                ' On a blank row the ID is null, so NullToZero gives 0 and the append branch runs;
                ' a loaded row with, say, ID 12 takes the update branch.
                If SystemFunctions.NullToZero(.Item(e.Row, 0), 0) > 0 Then
                    iHarvestReasonId = .Item(e.Row, 0)
                    ColList.ExecuteUpdate(PMdb.cnn, "FieldHarvestReasonID = " & iHarvestReasonId, True)
                Else
                    ' A new row is saved once either the reason or the Hide cell holds a value.
                    ' Ticking Hide on a blank row therefore appends a record that has only Hide
                    ' set.
                    If Not SystemFunctions.IsNull(.Item(e.Row, 1)) Or Not SystemFunctions.IsNull(.Item(e.Row, 2)) Then
                        ' Storing the returned value as the row's ID means the next edit in this
                        ' row updates the record instead of appending another.
                        .Item(e.Row, 0) = ColList.ExecuteAppend(PMdb.cnn, "FieldHarvestReasonID")
                        .Rows.Add()
                    End If
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestReasonAdmin flexReasons_AfterEdit", eErrorLevel.Critical, "", False)
        End Try

    End Sub

    Private Sub flexReasons_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexReasons.KeyUp
        Dim ColList As clsColumnList

        If e.KeyCode = Keys.Delete Then
            If Not UserGlobals.blnScreenEdit Then Exit Sub
            With flexReasons
                ' Row 0 is the caption header. An ID of 0 marks a row that has not been saved, and
                ' there is nothing in the database to delete for it.
                If .Row > 0 AndAlso SystemFunctions.NullToZero(.Item(.Row, 0), 0) > 0 Then
                    If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), myApp, _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                            MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                        ColList = New clsColumnList("PM_FieldHarvestReason")
                        ColList.AddFieldValue("RecordStatus", 201, False)
                        ' This is a soft delete: the record stays in the table, and the reload
                        ' drops it because of the status filter in FillGrid.
                        ColList.ExecuteUpdate(PMdb.cnn, "FieldHarvestReasonID = " & .Item(.Row, 0), True)
                        FillGrid()
                    End If
                End If
            End With
        End If

    End Sub

    Private Sub flexReasons_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexReasons.ValidateEdit
        With flexReasons
            Select Case .Cols(e.Col).Name
                Case "HarvestReason"
                    ' Only HarvestReason is checked. A reason that is empty or only whitespace is
                    ' refused, and e.Cancel keeps the editor open so the value is never passed to
                    ' AfterEdit.
                    If .Editor.Text.Trim = "" Then
                        MessageBox.Show(myCaptions.ReadCaption("MSG_0100"), myApp, _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        e.Cancel = True
                    End If
            End Select

        End With

    End Sub

#End Region

End Class

' Maintains the PM_Machine table through an editable tree-style grid. On load it reads the table
' and screen permissions, loads machine types into a lookup, and then fills the grid with rows
' whose RecordStatus is below 201. When adding is allowed, it also appends a blank row for new
' entries. Each finished cell edit is written straight to the database: as an update when the row
' already has a MachineID, otherwise as an insert once a description exists. Deleting sets
' RecordStatus to 201 and reloads the grid, so the row falls out of the query.
Imports Lanvalor.TT.Common
Imports System.Data.SqlClient
Imports System.Collections.Specialized
Imports C1.Win.C1FlexGrid

Partial Public Class frmMachineryAdmin

    ''' <summary>
    ''' cboMachineTypes maps MachineTypeID to MachineTypeDescription and becomes the DataMap of the
    ''' MachineTypeID column, so the grid shows descriptions for stored IDs.
    ''' </summary>
    Private cboMachineTypes As New ListDictionary, cboMachinery As New ListDictionary
    ''' <summary>
    ''' Starts True and is narrowed during Load by the table and screen permissions.
    ''' </summary>
    Private blnCanEdit As Boolean = True

	Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmMachineryAdminAdmin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Table permission is checked first; only when it allows editing do the screen flags
            ' take over, so either level can deny. For example, if the table allows edits but
            ' blnScreenDelete is False, the delete button ends up disabled.
            Dim objAccess As New clsTablePermission(PMdb.cnn, "PM_Machine")
            blnCanEdit = objAccess.AllowEdit
            btnDelete.Enabled = blnCanEdit
            If blnCanEdit = True Then
                btnDelete.Enabled = blnScreenDelete
                blnCanEdit = blnScreenEdit
            End If

            ' The grid is formatted with the final edit flag, after both permission levels have
            ' been applied.
            GridFunctions.FormatGrid(flexItems, blnCanEdit, False, True)

            FillMachineTypesCombo()
            FillGrid()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmMachineryAdminAdmin_Load", eErrorLevel.Default, "", False)
        End Try
    End Sub

    Private Sub frmMachineryAdminAdmin_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Errors raised while setting sizes are skipped rather than reported.
        On Error Resume Next

        ' The buttons are pinned to the right edge with a 5-pixel gap, and the machinery group
        ' fills the remaining width and height.
        grpButtons.Left = Me.Width - grpButtons.Width - 5

        grpMachinery.Width = grpButtons.Left - grpMachinery.Left - 5
        grpMachinery.Height = Me.Height - grpMachinery.Top - 5

    End Sub

    Private Sub FillMachineTypesCombo()

        Dim objCommand As SqlCommand, rsTemp As SqlDataReader

        Try
            SystemFunctions.Hourglass(True)

            ' SQL to retrieve the machine types
            SQL = "SELECT * FROM APP_MachineType ORDER BY MachineTypeDescription"
            objCommand = New SqlCommand(SQL, PMdb.cnn)
            rsTemp = objCommand.ExecuteReader()

            ' Emptied before reloading, because ListDictionary.Add throws on a key that is already
            ' present.
            cboMachineTypes.Clear()

            While rsTemp.Read() = True
                cboMachineTypes.Add(rsTemp("MachineTypeID"), rsTemp("MachineTypeDescription"))
            End While

            rsTemp.Close()

            SystemFunctions.Hourglass(False)

        Catch sqlEx As SqlException
            ErrLog.WriteToErrLog(sqlEx, "frmMachineryAdminAdmin FillCountryCombo SqlException", eErrorLevel.Default, "", False)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmMachineryAdminAdmin FillCountryCombo", eErrorLevel.Default, "", False)

        End Try

    End Sub

    Private Sub FillGrid()
        Dim rsData As SqlDataReader = Nothing, cmd As SqlCommand, objRow As Row
        Dim intCol As Integer

        Try

            SystemFunctions.Hourglass(True)

            SQL = "SELECT MachineID, MachineDescription, MachineTypeID, " & _
                  "MachineReg," & _
                  "Capacity, Hide " & _
                  "FROM PM_Machine " & _
                  "WHERE (RecordStatus < 201) " & _
                  "ORDER BY MachineDescription"

            cmd = New SqlCommand(SQL, PMdb.cnn)
            rsData = cmd.ExecuteReader

            With flexItems
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' Grid columns follow the reader's fields. Row 0 holds the translated captions,
                ' while UserData and Name keep the raw database column names that the edit
                ' handlers use as field names.
                .Cols.Count = rsData.FieldCount

                objRow = .Rows.Add

                For intCol = 0 To rsData.FieldCount - 1
                    objRow.Item(intCol) = myCaptions.ReadDBCaption(rsData.GetName(intCol))
                    .Cols(intCol).Caption = CStr(objRow.Item(intCol))
                    .Cols(intCol).UserData = rsData.GetName(intCol)
                    .Cols(intCol).Name = rsData.GetName(intCol)
                Next intCol

                'set grid properties
                .Rows.Fixed = 1
                ' Column 1 holds MachineDescription, since column 0 (MachineID) is hidden below.
                .Tree.Column = 1
                .Tree.Style = TreeStyleFlags.SimpleLeaf

                'hide key fields
                .Cols("MachineID").Visible = False

                'combos
                .Cols("MachineTypeID").DataMap = cboMachineTypes

                .Cols("Capacity").DataType = GetType(Integer)
                .Cols("Hide").DataType = GetType(Boolean)

                'set grid data
                If rsData.HasRows = True Then
                    While rsData.Read = True
                        objRow = .Rows.Add

                        objRow.IsNode = True

                        For intCol = 0 To rsData.FieldCount - 1
                            objRow.Item(intCol) = rsData.Item(intCol)
                        Next intCol

                        objRow.Node.Level = 0

                    End While
                End If

                'add blank last line if user can add
                If blnScreenAdd = True Then
                    objRow = .Rows.Add
                    objRow.IsNode = True
                    objRow.Node.Level = 0
                    objRow.Item("Hide") = 0
                End If

                .AutoSizeCols()
            End With


        Catch sqlEx As SqlException
            ErrLog.WriteToErrLog(sqlEx, "frmMachineryAdminAdmin FillGrid SqlException", eErrorLevel.High, "", False)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmMachineryAdminAdmin FillGrid", eErrorLevel.Default, "", False)

        Finally
            ' close reader if open
            If rsData Is Nothing = False Then
                If rsData.IsClosed = False Then rsData.Close()
            End If

            flexItems.Redraw = True

            SystemFunctions.Hourglass(False)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Common.SystemGlobals.Forms.Remove(Me)
    End Sub

    ''' <summary>
    ''' Only the edited cell is added first. A row with a positive MachineID is updated by ID.
    ''' Otherwise nothing is written until MachineDescription has a value.
    ''' </summary>
    Private Sub flexMachinerys_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexItems.AfterEdit
        Dim objFSG As C1FlexGrid, objcmd As SqlCommand, ColList As clsColumnList
        Dim intMachineID As Integer
        Dim objRow As Row
        Try

            objFSG = flexItems

            ColList = New clsColumnList("PM_Machine")

            ColList.AddFieldValue(CStr(flexItems.Cols(e.Col).UserData), flexItems(e.Row, e.Col), False)
            ' On the blank row MachineID is null, which NullToZero turns into 0, choosing the
            ' insert branch.
            If SystemFunctions.NullToZero(objFSG(e.Row, "MachineID"), 0) > 0 Then
                'update
                intMachineID = CInt(objFSG(e.Row, "MachineID"))
                SystemGlobals.SQL = ColList.BuildUpdateCommand("MachineID = " & intMachineID, True)
                objcmd = New SqlCommand(SystemGlobals.SQL, PMdb.cnn)
                objcmd.ExecuteNonQuery()
            Else
                'insert
                If SystemFunctions.IsNull(objFSG(e.Row, "MachineDescription")) = False Then
                    ' Values entered on the new row before its description are written with it.
                    For intCol As Integer = 0 To objFSG.Cols.Count - 1
                        ' The edited column was already added and MachineID is generated by the
                        ' database, so both are skipped. Example: a user picks a type on the blank
                        ' row and then types a description; the type edit saves nothing, and the
                        ' description edit inserts both values.
                        If intCol <> e.Col AndAlso CStr(objFSG.Cols(intCol).UserData) <> "MachineID" AndAlso SystemFunctions.IsNull(objFSG(e.Row, intCol)) = False Then
                            ColList.AddFieldValue(CStr(objFSG.Cols(intCol).UserData), objFSG(e.Row, intCol), False)
                        End If
                    Next intCol
                    ' The new key is written back to the row, so later edits on it take the update
                    ' branch. A fresh blank row is then added for the next entry.
                    objFSG(e.Row, "MachineID") = ColList.ExecuteAppend(PMdb.cnn, "MachineID")

                    objRow = objFSG.Rows.Add
                    objRow.IsNode = True
                    objRow.Node.Level = 0
                    objRow.Item("Hide") = 0
                End If
            End If

            objFSG = Nothing
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmMachineryAdminAdmin flexMachinerys_AfterEdit", eErrorLevel.Critical, "", False)
        End Try
    End Sub


    Private Sub frmMachineryAdminAdmin_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' All columns are resized each time the form is activated, with a little extra space.
        flexItems.AutoSizeCols(0, flexItems.Cols.Count - 1, 2)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' Deletes by just hiding the record
        Dim objGrid As C1.Win.C1FlexGrid.C1FlexGrid, ColumnList As clsColumnList

        objGrid = flexItems
        With objGrid
            '1. check there is a row to delete
            If .Row > 0 AndAlso NullToZero(objGrid(.Row, 0), 0) > 0 Then
                If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), MyApp, MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                    ColumnList = New clsColumnList("PM_Machine")
                    ' This is a soft delete: the row is kept in the table with a status that
                    ' FillGrid's filter excludes.
                    ColumnList.AddFieldValue("RecordStatus", 201, False)
                    ColumnList.ExecuteUpdate(PMdb.cnn, CStr("MachineID = " & objGrid(.Row, 0)), True)

                    ' The grid is reloaded so the hidden row disappears and the blank row is
                    ' rebuilt.
                    FillGrid()
                End If
            End If
        End With
        objGrid = Nothing

    End Sub

    Private Sub flexMachinerys_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexItems.ValidateEdit
        With flexItems
            ' check not NULL
            If .Cols(e.Col).Name = "MachineDescription" Then
                ' The editor text is checked before it is committed, so empty or whitespace-only
                ' descriptions are rejected. Cancelling keeps AfterEdit from ever saving a row
                ' without a description.
                If .Editor.Text.Trim = "" Then
                    MessageBox.Show(myCaptions.ReadCaption("MSG_0100"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    e.Cancel = True
                End If
            End If
        End With
    End Sub
End Class

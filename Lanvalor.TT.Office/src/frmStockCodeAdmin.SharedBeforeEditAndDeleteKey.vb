' Supplies the stock-code admin grids with per-row editing rules and one delete shortcut. A single
' BeforeEdit handler, shared by five grids, maps the grid to a stock type, blocks edits to key
' columns on rows with status 80, and fills the sub-group and area drop-downs from PM_StockCode
' just before the editor opens. A separate KeyUp handler on the raw grid clears one field in the
' database and then in the cell.
Imports DataAnalyser
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common

Partial Public Class frmStockCodeAdmin
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

#End Region

#Region "flex_BeforeEdit"

    Private Sub flexRaw_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexInspected.BeforeEdit, flexWaste.BeforeEdit, flexRaw.BeforeEdit, flexFinal.BeforeEdit, flexPackaging.BeforeEdit
        'combo load
        Dim StockTypeID As Integer
        Dim flex As C1FlexGrid = sender

        Dim rsCode As SqlDataReader
        Dim iCode As Integer = 2
        Dim strCode As String
        Dim sCodeList As String

        Dim cmdSub As SqlCommand
        Dim strSub As String
        Dim sSubList As String
        Dim rsSub As SqlDataReader

        'update stock type id

        If sender Is flexRaw Then
            ' Raw, inspected, final and waste use fixed type IDs; packaging rows carry their own.
            StockTypeID = 1
        ElseIf sender Is flexInspected Then
            StockTypeID = 2
        ElseIf sender Is flexFinal Then
            StockTypeID = 3
        ElseIf sender Is flexPackaging Then
            ' Packaging rows can belong to different types, so the ID is read from the row's
            ' StockTypeID cell.
            StockTypeID = NullToZero(flex.Item(e.Row, "StockTypeID"), 0.0F)
        ElseIf sender Is flexWaste Then
            StockTypeID = 99
        End If

        Try

            With flex
                iCode = NullToZero(.Item(e.Row, "RecordStatus"), 0.0F)
                ' Only Description and StockCode are blocked for such rows; other columns stay
                ' editable.
                If iCode = 80 Then 'do not allow editing of in-use items
                    If .Cols(e.Col).Name = "Description" Or .Cols(e.Col).Name = "StockCode" Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If

                Select Case .Cols(e.Col).Name
                    Case "StockCodeSubGroup"

                        'load sub groups

                        Hourglass(True)

                        ' AND binds tighter than OR, so this reads as two alternatives: with an
                        ' empty group cell (turned into NULL) every sub group of the type is
                        ' returned; with a group, only that group's sub groups.
                        strSub = "SELECT DISTINCT StockCodeSubGroup " _
                                & "FROM PM_StockCode " _
                                & "WHERE (StockTypeID = @StockTypeID) AND (StockCodeSubGroup IS NOT NULL) AND (@StockCodeGroup IS NULL) " _
                                & "OR (StockTypeID = @StockTypeID) AND (StockCodeSubGroup IS NOT NULL) AND (@StockCodeGroup IS NOT NULL) AND (StockCodeGroup = @StockCodeGroup) " _
                                & "ORDER BY StockCodeSubGroup"

                        cmdSub = New SqlClient.SqlCommand(strSub, PMdb.cnn)
                        cmdSub.Parameters.AddWithValue("@StockTypeID", StockTypeID)
                        cmdSub.Parameters.AddWithValue("@StockCodeGroup", ZeroLenToNull(Convert.ToString(.Item(e.Row, "StockCodeGroup"))))
                        rsSub = cmdSub.ExecuteReader()

                        sSubList = ""

                        Do While rsSub.Read()
                            ' Each value gets a leading pipe, so the values A and B give "|A|B".
                            ' In C1FlexGrid a list starting with a pipe lets the user type a new
                            ' value as well as pick one.
                            sSubList = sSubList & "|" & rsSub.Item("StockCodeSubGroup")
                        Loop

                        rsSub.Close()

                        ' ComboList belongs to the whole column, so it is rebuilt on every edit to
                        ' match the current row.
                        .Cols(e.Col).ComboList = sSubList

                        Hourglass(False)

                    Case "StockCodeArea"

                        ' load stock areas

                        ' Every area of the stock type is listed, whatever the cell already holds.
                        strCode = "SELECT DISTINCT StockCodeArea " _
                            & "FROM PM_StockCode " _
                            & "WHERE (StockTypeID = @StockTypeID) AND (StockCodeArea IS NOT NULL) " _
                            & "ORDER BY StockCodeArea"

                        cmdSub = New SqlClient.SqlCommand(strCode, PMdb.cnn)
                        cmdSub.Parameters.AddWithValue("@StockTypeID", StockTypeID)
                        rsCode = cmdSub.ExecuteReader()

                        sCodeList = ""

                        Do While rsCode.Read()
                            sCodeList = sCodeList & "|" & rsCode.Item("StockCodeArea")
                        Loop

                        rsCode.Close()

                        .Cols(e.Col).ComboList = sCodeList

                        Hourglass(False)

                End Select

            End With

        Catch ex As Exception
            ' Errors are logged at low level and swallowed, so the editor still opens with the
            ' previous list.
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin flex_BeforeEdit", eErrorLevel.Low, "", False)
        End Try

    End Sub

#End Region

#Region "flexDelete_KeyUp"

    Private Sub flexRaw_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexRaw.KeyUp

        Dim sc As clsColumnList
        Dim cmdSC As SqlCommand

        ' Delete only acts on columns after the third whose DataType is unset.
        If e.KeyCode = Keys.Delete And flexRaw.Col > 2 And flexRaw.Cols(flexRaw.Col).DataType Is Nothing = True Then

            Try
                With flexRaw
                    sc = New clsColumnList("PM_StockCode")
                    ' Rows whose column 0 ID is not above zero have no database record, so nothing
                    ' is sent.
                    If NullToZero(flexRaw.Item(flexRaw.Row, 0), 0.0F) > 0 Then
                        ' The column's UserData holds the database field name that is set to NULL.
                        sc.AddFieldValue(CStr(flexRaw.Cols(flexRaw.Col).UserData), DBNull.Value, False)
                        SQL = sc.BuildUpdateCommand("StockCodeID = " & .Item(.Row, 0), True)
                        cmdSC = New SqlClient.SqlCommand(SQL, PMdb.cnn)
                        cmdSC.ExecuteNonQuery()
                        ' The cell is cleared only after the update succeeds; if it throws, the
                        ' catch leaves the cell unchanged.
                        flexRaw.Rows(flexRaw.Row).Item(flexRaw.Col) = DBNull.Value
                    End If
                End With

            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin flexRaw_KeyUp", eErrorLevel.High, "", False)
            End Try

        End If

    End Sub

#End Region

End Class

' A popup picker: the caller fills a two-column grid from a ListDictionary of integer keys and
' display values, can preselect a key, then shows the form as a dialog. Each keystroke in the
' search box re-filters rows by case-insensitive substring match. Double-clicking a data row
' stores its key in SelectedValue and closes with OK. Close returns Cancel and leaves
' SelectedValue unchanged.
Imports RentaRio
Imports System.Collections.Specialized

Public Class frmComboPopup

    ''' <summary>
    ''' Set only by the double-click handler, to the hidden key column of the chosen row.
    ''' </summary>
    Public SelectedValue As Object

    Private Sub frmComboPopup_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Focus goes to the search box so the user can type a filter straight away.
        txtSearch.Focus()
    End Sub

    Private Sub frmFilterGrid_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GridFunctions.FormatGrid(flex, False, False, False)
    End Sub

    Public Sub FillGridFromListDictionary(ByVal cbo As ListDictionary)

        Try

            With flex

                .Clear()
                .Rows.Count = 0
                .Cols.Count = 2

                Dim intKey As Integer
                ' Each key is converted to Integer, so a key that cannot convert throws, is
                ' logged, and leaves the grid partly filled.
                For Each intKey In cbo.Keys
                    .Rows.Add()
                    .Item(.Rows.Count - 1, 0) = intKey
                    .Item(.Rows.Count - 1, 1) = cbo.Item(intKey)
                Next

                ' Column 0 holds the key and is hidden but still searched, so typing "12" also
                ' shows rows with keys 12 or 112.
                .Cols(0).Visible = False
                .AutoSizeCols()

            End With

        Catch ex As Exception

            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmComboPopup.FillGridFromListDictionary", eErrorLevel.Medium, "", False)

        End Try

    End Sub

    Public Sub SelectID(ByVal intID As Integer)

        With flex
            If .Rows.Count > 0 Then
                ' Row is cleared first, so an ID not found leaves no row selected; SelectID(7)
                ' with keys 3 and 5 leaves Row at -1.
                .Row = -1
                Dim intRow As Integer
                For intRow = 0 To .Rows.Count - 1
                    If .Item(intRow, 0) = intID Then
                        .Row = intRow
                        Exit For
                    End If
                Next
            End If
        End With

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SearchData()
    End Sub

    Private Sub SearchData()
        Try

            Dim strFind As String = txtSearch.Text.Trim.ToUpper

            With flex
                ' Redraw stays off during the loop; the Finally block turns it back on even after
                ' an error.
                .Redraw = False

                If .Rows.Count > .Rows.Fixed Then
                    Dim intRow As Integer
                    Dim intCol As Integer
                    For intRow = .Rows.Fixed To .Rows.Count - 1
                        ' Empty or whitespace-only text makes every row visible again.
                        If strFind = "" Then
                            .Rows(intRow).Visible = True
                        Else
                            If .Cols.Count > 0 Then
                                .Rows(intRow).Visible = False

                                For intCol = 0 To .Cols.Count - 1
                                    ' Case-insensitive match, so "ab" finds "Cabin".
                                    If .GetData(intRow, intCol).ToString.ToUpper.Contains(strFind) Then
                                        .Rows(intRow).Visible = True
                                        Exit For
                                    End If
                                Next

                            End If
                        End If
                    Next
                End If
            End With

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmComboPopup.SearchData", eErrorLevel.Low, "", False)
        Finally
            flex.Redraw = True
        End Try
    End Sub

    Private Sub txtSearch_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearch.GotFocus
        ' Selecting all the text lets new typing replace the old filter.
        txtSearch.SelectAll()
    End Sub

    Private Sub txtSearch_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        SearchData()
    End Sub

    Private Sub flex_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flex.DoubleClick
        With flex
            ' Double-clicks on a fixed row, or with no row selected, are ignored.
            If .Row >= .Rows.Fixed Then
                Me.SelectedValue = .Item(.Row, 0)
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End With
    End Sub

End Class

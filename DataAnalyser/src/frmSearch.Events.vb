Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid

Partial Public Class frmSearch
    Inherits System.Windows.Forms.Form

#Region " Toolbar "

    ''' <summary>
    ''' Fills the results from the query the form builds from the ticked rows of flexSelect.
    ''' </summary>
    Private Sub tbtnGetData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbtnGetData.Click
        RunFillGrid()
    End Sub

    Private Sub tbtnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbtnClear.Click
        ClearSelection()
    End Sub

    Private Sub tbtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbtnClose.Click
        Me.Close()
    End Sub

    Private Sub tbtnLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbtnLoad.Click
        LoadSearch()
    End Sub

    ''' <summary>
    ''' Pressing Enter in tcboLoad does the same as the Load button.
    ''' </summary>
    Private Sub tcboLoad_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tcboLoad.KeyUp
        If e.KeyCode = Keys.Enter Then LoadSearch()
    End Sub

#End Region

#Region " Load a saved search "

    ''' <summary>
    ''' Puts the search chosen in tcboLoad back into flexSelect: its source, and per saved field
    ''' (PM_SavedSearchItems.DataField = column 2) the tick, criteria, value and summary that
    ''' btnSaveSearch_Click stored. The search can then be run, or saved again over itself.
    ''' </summary>
    Private Sub LoadSearch()
        Dim myCommand As SqlCommand
        Dim myReader As SqlDataReader = Nothing
        Dim iSearchID As Integer
        Dim iSourceID As Integer
        Dim iChartType As Integer = -1
        Dim bGlobal As Boolean
        Dim sName As String = ""
        Dim i As Integer

        ' With no saved search chosen, nothing runs and the cursor is never changed.
        If tcboLoad.SelectedIndex = -1 Then Exit Sub
        ' Each entry of tcboLoad is a ComboBoxItem whose ID is the SearchID of PM_SavedSearch.
        iSearchID = CType(tcboLoad.SelectedItem, ComboBoxItem).ID

        ' The Finally block turns the hourglass off again on every path out of the Try, including
        ' the early Exit Sub below.
        Hourglass(True)
        Try
            SQL = "SELECT * FROM PM_SavedSearch WHERE (SearchID = @SearchID)"
            myCommand = New SqlCommand(SQL, cnn)
            myCommand.Parameters.AddWithValue("@SearchID", iSearchID)
            myReader = myCommand.ExecuteReader()
            ' An unknown SearchID leaves the form untouched; Finally still closes the reader.
            If Not myReader.Read() Then Exit Sub
            sName = CStr(myReader("SearchName"))
            iSourceID = CInt(myReader("DictionarySourceID"))
            bGlobal = CBool(myReader("GlobalSearch"))
            If Not IsNull(myReader("ChartType")) Then iChartType = CInt(myReader("ChartType"))
            ' The reader must be closed before the next command runs, since an SqlConnection
            ' allows only one open reader and selecting the source below may query the database.
            myReader.Close()

            ' selecting the source builds its dictionary (cboSource_SelectedIndexChanged)
            For i = 0 To cboSource.Items.Count - 1
                ' If no entry matches the saved source, the current source stays selected and the
                ' saved fields are matched against its rows.
                If CType(cboSource.Items(i), RentaRio.FlatComboBoxItem).ID = iSourceID Then
                    cboSource.SelectedIndex = i
                    Exit For
                End If
            Next
            ClearSelection()

            SQL = "SELECT * FROM PM_SavedSearchItems WHERE (SearchID = @SearchID)"
            myCommand = New SqlCommand(SQL, cnn)
            myCommand.Parameters.AddWithValue("@SearchID", iSearchID)
            myReader = myCommand.ExecuteReader()
            With flexSelect
                Do While myReader.Read()
                    ' A saved field is applied to the first row with the same TableFieldName; a
                    ' field with no such row is skipped without notice.
                    For i = 1 To .Rows.Count - 1
                        If CStr(.GetData(i, SelectOption.TableFieldName)) = CStr(myReader("DataField")) Then
                            .SetData(i, SelectOption.Include, CBool(myReader("Selected")), True)
                            If Not IsNull(myReader("Criteria")) Then .SetData(i, SelectOption.Criteria, CStr(myReader("Criteria")), True)
                            If Not IsNull(myReader("Equals")) Then .SetData(i, SelectOption.Filter, CStr(myReader("Equals")), True)
                            If Not IsNull(myReader("Summary")) Then .SetData(i, SelectOption.AggregateType, CStr(myReader("Summary")), True)
                            Exit For
                        End If
                    Next
                Loop
                ' Widens the columns to the values just written, with a padding of 2.
                .AutoSizeCols(0, .Cols.Count - 1, 2)
            End With
            myReader.Close()

            ' The chart type is stored as a list index; a null or out-of-range value keeps the
            ' current choice.
            If iChartType >= 0 And iChartType < cboChartType.Items.Count Then cboChartType.SelectedIndex = iChartType
            ' Keeping the loaded ID and name, with Update ticked, lets a later save overwrite this
            ' search rather than add a new one.
            SearchID = iSearchID
            txtSaveName.Text = sName
            chkGlobalSearch.Checked = bGlobal
            radSaveUpdate.Checked = True

        Catch sqlex As SqlException
            WriteToErrLog(sqlex, "frmSearch LoadSearch SqlException")
        Catch ex As Exception
            WriteToErrLog(ex, "frmSearch LoadSearch")
        Finally
            ' The reader is closed whether the load finished, exited early or failed.
            If Not myReader Is Nothing Then
                If Not myReader.IsClosed Then myReader.Close()
            End If
            Hourglass(False)
        End Try
    End Sub

#End Region

#Region " Options "

    ''' <summary>
    ''' Every keystroke writes the registry, so an empty or partial entry is stored as typed.
    ''' </summary>
    Private Sub txtTimeout_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTimeout.TextChanged
        ' FillGrid reads it back, and falls back to 100 when it is not a number
        mySettings("CommandTimeout") = txtTimeout.Text
    End Sub

    ''' <summary>
    ''' Nothing is drawn if no chart has been shown yet.
    ''' </summary>
    Private Sub cboChartType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboChartType.SelectedIndexChanged
        ' a chart already drawn is redrawn in the new type
        If bIsChart Then RefreshChart()
    End Sub

#End Region

#Region " Print results "

    ''' <summary>
    ''' Print preview of the results: cboPrintMode 0 fits the page width (PM_01), 1 prints at
    ''' actual size (PM_02), 2 asks for the printer first (PM_03).
    ''' </summary>
    Private Sub btnPreviewGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreviewGrid.Click
        Dim flags As PrintGridFlags
        Select Case cboPrintMode.SelectedIndex
            Case 1
                flags = PrintGridFlags.ShowPreviewDialog
            Case 2
                flags = PrintGridFlags.FitToPageWidth Or PrintGridFlags.ShowPrintDialog
            ' Also covers SelectedIndex -1, so with nothing chosen the preview fits the page
            ' width.
            Case Else
                flags = PrintGridFlags.FitToPageWidth Or PrintGridFlags.ShowPreviewDialog
        End Select
        Try
            ' The print title is the search name, or the program name when no name has been
            ' entered.
            flexResults.PrintGrid(IIf(txtSaveName.Text = "", MyApp, txtSaveName.Text), flags)
        Catch ex As Exception
            WriteToErrLog(ex, "frmSearch btnPreviewGrid_Click")
        End Try
    End Sub

#End Region

End Class

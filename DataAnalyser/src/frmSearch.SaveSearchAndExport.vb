' Saves the search built on the form, exports its results, and prints its chart. Saving writes one
' header row to PM_SavedSearch, recovers its SearchID, then writes one PM_SavedSearchItems row per
' used field in flexSelect, so the header must exist before any item. SearchID, SQL, cnn and
' GridSQL are form state shared with BuildSQL and the rest of the class. FillLoadSearchCombo
' rebuilds the load list after each save. Export writes the results grid or chart image to a
' chosen file, or hands off to CreateExcelWorkbook. Printing asks for a header and sends the chart
' to the printer.
Imports C1.Win.C1FlexGrid

Partial Public Class frmSearch
    Inherits System.Windows.Forms.Form

#Region " Code to handle saving a search "


    ' -- handles saving an existing search or one the user builds
    Private Sub btnSaveSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveSearch.Click

        ' One command and one reader are reused for each statement in turn, and each reader is
        ' closed before the next command runs on cnn.
        Dim myCommand As SqlClient.SqlCommand
        Dim myReader As SqlClient.SqlDataReader

        ' Both saving and the name lookup below need a name, so an empty name stops the save
        ' before any database work.
        If txtSaveName.Text = "" Then
            MsgBox(myCaptions.ReadCaption(45), MsgBoxStyle.Exclamation, SystemGlobals.MyApp)
            Exit Sub
        End If

        ' Update keeps the SearchID of the loaded search, while the other option resets it to 0,
        ' which later selects the INSERT branch.
        If radSaveUpdate.Checked Then
            If SearchID = 0 Then
                ' -- the search ID was not picked up when the search was loaded, 
                ' -- thus go and find it now from the name
                SQL = "SELECT SearchID FROM PM_SavedSearch WHERE (SearchName = @SearchName)"
                myCommand = New SqlClient.SqlCommand(SQL, cnn)
                myCommand.Parameters.AddWithValue("@SearchName", txtSaveName.Text)
                myReader = myCommand.ExecuteReader()
                ' The first matching row supplies the ID; if no row matches, SearchID stays 0 and
                ' the save is refused with caption 79.
                If myReader.Read Then SearchID = myReader("SearchID")
                myReader.Close()
                If SearchID = 0 Then
                    MsgBox(myCaptions.ReadCaption(79), MsgBoxStyle.Exclamation, SystemGlobals.MyApp)
                    Exit Sub
                End If
            End If
        Else
            SearchID = 0
        End If

        ' Hourglass(False) in the Finally block pairs with this call, so the cursor is restored
        ' after success, error or an empty GridSQL.
        Hourglass(True)

        Try
            ' An empty GridSQL after BuildSQL means there is nothing to save, which shows caption
            ' 44 and writes nothing.
            BuildSQL()      ' -- constructs grid SQL string
            If GridSQL <> "" Then
                Dim gs As Byte = 0
                ' gs turns the checkbox into the 1 or 0 stored in GlobalSearch.
                If chkGlobalSearch.Checked Then gs = 1
                ' -- SearchID will be non-zero if this is an already saved search
                If SearchID <> 0 Then
                    ' Chart searches also store the caption text, the values text and the chart
                    ' type index; the non-chart UPDATE leaves those columns as they were.
                    If bIsChart Then
                        SQL = "UPDATE PM_SavedSearch SET SearchName = @SearchName, " & _
                                "DictionarySourceID = " & cboSource.SelectedItem.ID & ", " & _
                                "UserID = " & gUserID & ", " & _
                                "GlobalSearch = " & gs & ", " & _
                                "ChartCaption = @ChartCaption, " & _
                                "ChartValues = @ChartValues, " & _
                                "ChartType = " & cboChartType.SelectedIndex & _
                                " WHERE (SearchID = " & SearchID & ")"
                    Else
                        SQL = "UPDATE PM_SavedSearch SET SearchName = @SearchName, " & _
                            "DictionarySourceID = " & cboSource.SelectedItem.ID & ", " & _
                            "UserID = " & gUserID & ", " & _
                            "GlobalSearch = " & gs & " " & _
                            " WHERE (SearchID = " & SearchID & ")"
                    End If
                Else
                    ' -- this is a new search, thus populate the Search and the relevant SavedSearchItem tables
                    If bIsChart Then
                        ' INSERT ... SELECT adds exactly one row built from literal values;
                        ' Updated is stamped with SQLDate(Now) only here, since neither UPDATE
                        ' sets it.
                        SQL = "INSERT INTO PM_SavedSearch (SearchName, DictionarySourceID, UserID, GlobalSearch, Updated, ChartCaption, ChartValues, ChartType) " & _
                                "SELECT @SearchName AS Name, " & cboSource.SelectedItem.ID & " AS SourceID, " & gUserID & " AS UserID, " & gs & " AS GlobalSearch, " & _
                                SQLDate(Now) & " AS TimeStamp, @ChartCaption AS Caption, " & _
                                "@ChartValues AS ChartValues, " & cboChartType.SelectedIndex & " AS ChartType"
                    Else
                        SQL = "INSERT INTO PM_SavedSearch (SearchName, DictionarySourceID, UserID, GlobalSearch, Updated) " & _
                                "SELECT @SearchName AS Name, " & cboSource.SelectedItem.ID & " AS SourceID, " & gUserID & " AS UserID, " & gs & " AS GlobalSearch, " & _
                                SQLDate(Now) & " AS TimeStamp"
                    End If
                End If
                myCommand = New SqlClient.SqlCommand(SQL, cnn)
                myCommand.Parameters.AddWithValue("@SearchName", txtSaveName.Text)
                ' The chart parameters are added only when bIsChart, matching the placeholders
                ' that only the chart statements contain.
                If bIsChart Then
                    myCommand.Parameters.AddWithValue("@ChartCaption", cboChartCaptions.Text)
                    myCommand.Parameters.AddWithValue("@ChartValues", cboChartValues.Text)
                End If
                myCommand.ExecuteNonQuery()
                ' A new search's ID is read back by name after the insert, because every
                ' PM_SavedSearchItems row written below is keyed on it. The newest matching row
                ' supplies the ID, newest first so an older search of the same name is not used.
                If SearchID = 0 Then
                    SQL = "SELECT TOP 1 SearchID FROM PM_SavedSearch WHERE (SearchName = @SearchName) ORDER BY SearchID DESC"
                    myCommand = New SqlClient.SqlCommand(SQL, cnn)
                    myCommand.Parameters.AddWithValue("@SearchName", txtSaveName.Text)
                    myReader = myCommand.ExecuteReader()
                    If myReader.Read Then SearchID = myReader("SearchID")
                    myReader.Close()
                Else
                    ' -- this just to ensure our dictionary selector table reflects the current selection of fields
                    SQL = "DELETE FROM PM_SavedSearchItems WHERE (SearchID = " & SearchID & ")"
                    ' Removing every item row first means the loop below writes the full current
                    ' set, so fields cleared since the last save do not remain.
                    myCommand = New SqlClient.SqlCommand(SQL, cnn)
                    myCommand.ExecuteNonQuery()
                End If

                ' Row 0 is the grid's header, so fields are read from row 1 to the last row; a
                ' grid with only the header row writes no items.
                With flexSelect
                    Dim rowCount As Integer = 1
                    Dim lastRow As Integer = .Rows.Count - 1
                    For rowCount = 1 To lastRow
                        Dim blnUpdated As Boolean = False
                        Dim strCriteria As String
                        Dim strEquals As String
                        Dim strSummary As String
                        Dim rowSelection As Byte
                        ' A row is stored if it is included or has criteria, filter or aggregate
                        ' text; for example, an unticked row with only an aggregate set is stored
                        ' with Selected 0, NULL Criteria and Equals, and its Summary.
                        If .GetData(rowCount, SelectOption.Include) = True Then
                            blnUpdated = True
                            rowSelection = 1
                        Else
                            rowSelection = 0
                        End If
                        ' In Visual Basic, comparing with vbNullString treats Nothing and an empty
                        ' string alike, so blank cells count as absent.
                        If Not .GetData(rowCount, SelectOption.Criteria) = vbNullString Then
                            blnUpdated = True
                            strCriteria = Convert.ToString(.GetData(rowCount, SelectOption.Criteria))
                        Else
                            strCriteria = Nothing
                        End If
                        If Not .GetData(rowCount, SelectOption.Filter) = vbNullString Then
                            blnUpdated = True
                            strEquals = Convert.ToString(.GetData(rowCount, SelectOption.Filter))
                        Else
                            strEquals = Nothing
                        End If
                        If Not .GetData(rowCount, SelectOption.AggregateType) = vbNullString Then
                            blnUpdated = True
                            strSummary = Convert.ToString(.GetData(rowCount, SelectOption.AggregateType))
                        Else
                            strSummary = Nothing
                        End If
                        If blnUpdated Then
                            SQL = "INSERT INTO PM_SavedSearchItems (SearchID, DataField, Selected, Criteria, Equals, Summary) " & _
                                    "SELECT " & SearchID & " AS SearchID, @DataField AS DataField, " & _
                                            rowSelection & " AS Selected, @Criteria AS Criteria, @Equals AS Equals, @Summary AS Summary"
                            myCommand = New SqlClient.SqlCommand(SQL, cnn)
                            myCommand.Parameters.AddWithValue("@DataField", Convert.ToString(.GetData(rowCount, SelectOption.TableFieldName)))
                            ' Absent values are sent as DBNull so the columns hold NULL rather
                            ' than empty strings; CObj gives both branches of If a common Object
                            ' type.
                            myCommand.Parameters.AddWithValue("@Criteria", If(strCriteria Is Nothing, CObj(DBNull.Value), strCriteria))
                            myCommand.Parameters.AddWithValue("@Equals", If(strEquals Is Nothing, CObj(DBNull.Value), strEquals))
                            myCommand.Parameters.AddWithValue("@Summary", If(strSummary Is Nothing, CObj(DBNull.Value), strSummary))
                            myCommand.ExecuteNonQuery()
                        End If
                    Next rowCount
                End With

                MsgBox(myCaptions.ReadCaption(47), MsgBoxStyle.Information, SystemGlobals.MyApp)

                ' Reloading the list makes a new or renamed search show up at once.
                FillLoadSearchCombo()
            Else
                MsgBox(myCaptions.ReadCaption(44), MsgBoxStyle.Exclamation, SystemGlobals.MyApp)
            End If

        Catch ex As SqlClient.SqlException
            ' Errors are logged and shown, but statements already run stay applied, so a failed
            ' item insert leaves the header row and any earlier items in place.
            WriteToErrLog(ex, "frmSearch SaveSearch SqlException")
            MsgBox(ex.Message, MsgBoxStyle.Critical, SystemGlobals.MyApp)
        Catch ex As Exception
            WriteToErrLog(ex, "frmSearch SaveSearch")
            MsgBox(ex.Message, MsgBoxStyle.Critical, SystemGlobals.MyApp)
        Finally
            Hourglass(False)
        End Try
    End Sub

    ' -- loads the select searches combo box
    Private Sub FillLoadSearchCombo()

        Dim myCommand As SqlClient.SqlCommand
        Dim myReader As SqlClient.SqlDataReader = Nothing

        Hourglass(True)

        Try

            ' Only the non-admin query is marked as a stored procedure and filtered by gUserID;
            ' admins run QRY_SavedSearch with no parameters.
            If blnAdmin Then
                myCommand = New SqlClient.SqlCommand("QRY_SavedSearch", cnn)
            Else
                myCommand = New SqlClient.SqlCommand("QRY_SavedSearch_User", cnn)
                myCommand.CommandType = CommandType.StoredProcedure
                myCommand.Parameters.Add("@UserID", SqlDbType.Int)
                myCommand.Parameters("@UserID").Value = gUserID
            End If
            myReader = myCommand.ExecuteReader

            With Me.tcboLoad
                .BeginUpdate()
                ' The list is cleared before it is filled, so repeated calls never duplicate
                ' entries, and BeginUpdate and EndUpdate hold off redrawing while it is rebuilt.
                .Items.Clear()
                Dim ResultsItem As ComboBoxItem
                Do While myReader.Read
                    ' Each entry shows the name, the translated CaptionName, the user and the
                    ' Updated value, and carries SearchID as its value for loading.
                    ResultsItem = New ComboBoxItem(myReader("SearchName") & " (" & myDBCaptions.ReadCaption(myReader("CaptionName")) & ") by " & myReader("UserName") & " on " & myReader("Updated"), myReader("SearchID"))
                    .Items.Add(ResultsItem)
                Loop
                .EndUpdate()
            End With

        Catch sqlex As SqlClient.SqlException
            WriteToErrLog(sqlex, "frmSearch FillLoadSearchCombo SqlException")
        Catch ex As Exception
            WriteToErrLog(ex, "frmSearch FillLoadSearchCombo")
        Finally
            ' The reader is still Nothing if the command failed before executing, hence the check
            ' before closing it.
            If Not myReader Is Nothing Then
                If Not myReader.IsClosed Then myReader.Close()
            End If
            Hourglass(False)
        End Try

    End Sub

#End Region

#Region " Code to handle exporting search results "

    ' -- sends results to an external file either as text or an image
    Private Sub btnExportToFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExportToFile.Click

        Dim strType As String = ""
        Dim strFilter As String = ""

        ' The Excel option goes straight to CreateExcelWorkbook and skips the file dialog; the
        ' other options set the extension and the dialog filter.
        If radExportExcel.Checked Then
            CreateExcelWorkbook()
        Else
            If radExportText.Checked Then
                strType = "csv"
                strFilter = "Comma seperated text file (*.csv)"
            ElseIf radExportImage.Checked Then
                strType = "jpg"
                strFilter = "JPEG image (*.jpg)"
            ElseIf radExportExcelFile.Checked Then
                strType = "xls"
                strFilter = "Excel file (*.xls)"
            End If

            Dim strFileName As String

            With sfdExport
                ' The filter takes the form "description|pattern", so csv gives "Comma seperated
                ' text file (*.csv)|*.csv"; with no option checked, strType stays empty and the
                ' Select Case below matches nothing.
                .Filter = strFilter & "|*." & strType
                .FilterIndex = 0
                .DefaultExt = strType
                .OverwritePrompt = True
                .CheckPathExists = True
                .RestoreDirectory = False
                .ValidateNames = True
                .FileName = "DMS_Export." & strType
                ' Cancelling the dialog leaves without writing a file.
                If .ShowDialog() = DialogResult.OK Then
                    strFileName = .FileName
                Else
                    Exit Sub
                End If
            End With

            ' CSV writes the grid as displayed, xls writes it including fixed cells, and jpg saves
            ' the chart image rather than the grid; each shows caption 56 afterwards.
            Select Case strType
                Case "csv"
                    flexResults.SaveGrid(strFileName, FileFormatEnum.TextComma, FileFlags.AsDisplayed)
                    MsgBox(myCaptions.ReadCaption(56), MsgBoxStyle.Information, SystemGlobals.MyApp)
                Case "jpg"
                    Dim myFormat As Imaging.ImageFormat = Nothing
                    myFormat = Imaging.ImageFormat.Jpeg
                    chartResults.SaveImage(strFileName, myFormat)
                    MsgBox(myCaptions.ReadCaption(56), MsgBoxStyle.Information, SystemGlobals.MyApp)
                Case "xls"
                    flexResults.SaveExcel(strFileName, "DMS Export", FileFlags.IncludeFixedCells)
                    MsgBox(myCaptions.ReadCaption(56), MsgBoxStyle.Information, SystemGlobals.MyApp)
            End Select
        End If

    End Sub
#End Region

    Private Sub btnRefreshChart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefreshChart.Click

        ' Redraws the chart on demand through RefreshChart.
        RefreshChart()

    End Sub

    Private Sub btnPrintChart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrintChart.Click

        ' message box for user to enter chart heading, using the chart label if present
        Dim strCurrent As String
        Dim strMessage As String = ""
        ' The chart's current header is offered as the default, falling back to the save name.
        If chartResults.Header.Text <> "" Then
            strCurrent = chartResults.Header.Text
        Else
            strCurrent = txtSaveName.Text
        End If
        ' InputBox returns an empty string on Cancel as well as for blank input, so the prompt
        ' repeats until some text is entered.
        Do While strMessage = ""
            strMessage = InputBox(myCaptions.ReadCaption(55), SystemGlobals.MyApp, strCurrent)
        Loop
        chartResults.Header.Text = strMessage
        chartResults.Header.Style.Font = New Drawing.Font("Verdana", 10, FontStyle.Bold Or FontStyle.Underline)
        ' The print dialog is enabled before PrintChart, which scales the chart to fit the page.
        chartResults.PrintDialogUsage = True
        chartResults.PrintChart(C1.Win.C1Chart.PrintScaleEnum.ScaleToFit)

    End Sub

End Class

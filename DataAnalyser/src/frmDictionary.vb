''' <summary>
''' A form for reviewing and editing the items of a dictionary source, picked from a combo box, in a
''' flex grid, then writing changed rows back to the database. On load it formats the grid and fills
''' the combo from APP_DictionarySource, and setting the index to 0 raises the selection handler.
''' That handler stores the chosen source ID in iSource and rebuilds the grid. Each grid edit stamps
''' the hidden column 5 with 1, and Save walks the data rows, sending an UPDATE only for stamped
''' rows through the shared connection cnn.
''' </summary>
Public Class frmDictionary

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' DictionarySourceID of the selected source, or 0 when nothing is selected; btnSave_Click
    ''' refuses to save unless it is positive.
    ''' </summary>
    Dim iSource As Integer

    Private Sub frmDictionary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            'initialise globals
            Call InitialiseClass()
            Call FormatGrid(flexSelect, True, False, True)
            Call FillSourceCombo()
            ' Selecting the first entry triggers cboSource_SelectedIndexChanged and so the first
            ' BuildDictionary; if the combo is empty this throws and the error is only logged.
            cboSource.SelectedIndex = 0

        Catch ex As Exception
            Call WriteToErrLog(ex, "DataAnalyser frmDictionary Form_Load")
        End Try
    End Sub

    Private Sub frmDictionary_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Pins the button group to the right edge with a 5 pixel gap, e.g. form width 800 and
        ' group width 100 gives Left 695; the select group then takes the remaining width.
        grpButtons.Left = Me.Width - grpButtons.Width - 5
        grpSelect.Width = grpButtons.Left - grpSelect.Left - 5
        cboSource.Width = grpSelect.Width - cboSource.Left - 5
        grpSelect.Height = Me.Height - grpSelect.Top - 5
    End Sub

    Private Sub grpSelect_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles grpSelect.Resize
        ' Lets the grid fill the group below the combo, keeping a 5 pixel bottom margin.
        flexSelect.Height = grpSelect.Height - cboSource.Top - cboSource.Height - 5
    End Sub

    Private Sub FillSourceCombo()
        Dim rsData As SqlClient.SqlDataReader
        Dim cmdData As SqlClient.SqlCommand
        Dim Item1 As RentaRio.FlatComboBoxItem

        ' Guards against adding every source a second time if this is ever called again.
        If cboSource.Items.Count > 0 Then Exit Sub

        rsData = Nothing
        Try
            SQL = "SELECT * FROM APP_DictionarySource ORDER BY PositionInList"
            cmdData = New SqlClient.SqlCommand(SQL, cnn)
            rsData = cmdData.ExecuteReader
            With cboSource
                If rsData.HasRows = True Then
                    Do While rsData.Read = True
                        ' The visible text is the caption looked up by CaptionName, and
                        ' DictionarySourceID is kept as the item ID that the selection handler
                        ' copies into iSource.
                        Item1 = New RentaRio.FlatComboBoxItem(myDBCaptions.ReadCaption(rsData("CaptionName"), False), "", "", "", rsData("DictionarySourceID"))
                        .Items.Add(Item1)
                    Loop
                End If
            End With
            rsData.Close()
        Catch sqle As SqlClient.SqlException
            Call WriteToErrLog(sqle, "DataAnalyser frmDictionary FillSourceCombo SqlException")
        Catch ex As Exception
            Call WriteToErrLog(ex, "DataAnalyser frmDictionary FillSourceCombo")
        Finally
            ' Closes the reader if an exception left it open, so the shared connection is free for
            ' the next command.
            If rsData Is Nothing = False Then
                If rsData.IsClosed = False Then rsData.Close()
            End If
        End Try
    End Sub

    Private Sub BuildDictionary()
        Dim rsData As SqlClient.SqlDataReader
        Dim cmdData As SqlClient.SqlCommand
        Dim sBuffer As String

        ' Paired with Hourglass(False) in the Finally block, so the cursor is restored even on
        ' failure.
        Call Hourglass(True)
        'open data table
        rsData = Nothing
        Try
            SQL = "SELECT APP_DictionaryItems.*, APP_DictionarySource.FunctionName " & _
                  "FROM APP_DictionaryItems INNER JOIN " & _
                  "APP_DictionarySource ON APP_DictionaryItems.SourceID = APP_DictionarySource.DictionarySourceID " & _
                  "WHERE (APP_DictionarySource.DictionarySourceID = @SourceID) " & _
                  "ORDER BY APP_DictionaryItems.PositionInList"
            cmdData = New SqlClient.SqlCommand(SQL, cnn)
            ' The selected source is passed as a parameter rather than concatenated into the SQL
            ' text.
            cmdData.Parameters.AddWithValue("@SourceID", iSource)
            rsData = cmdData.ExecuteReader

            With flexSelect
                .BeginUpdate()
                ' Clears all rows, including the old header, before the six columns described
                ' below are rebuilt.
                .Rows.Count = 0
                .Cols.Count = 6
                'now build the headers
                'Header 0: FieldName         1: Show             2: DictionaryItemID
                '       3: PositionInList    4: Major            5: Editted
                sBuffer = myCaptions.ReadCaption(26, False) & vbTab & "Select1" & vbTab _
                & "DictionaryItemID" & vbTab & "Position1" & vbTab _
                & "Major1" & vbTab & "Editted"
                'Add the Headers
                .AddItem(sBuffer)
                ' Makes the caption row a fixed header, so data rows start at index 1, which
                ' SaveData relies on.
                .Rows.Fixed = 1

                'now load values from database
                Do Until rsData.Read = False
                    ' Column 5 (Editted) is not filled, so every freshly loaded row starts
                    ' unmarked and SaveData skips it until the user edits it.
                    sBuffer = myDBCaptions.ReadCaption(rsData("FieldName"), True) & vbTab & rsData("Show") & vbTab _
                    & rsData("DictionaryItemID") & vbTab & rsData("PositionInList") & vbTab _
                    & rsData("Major")
                    .AddItem(sBuffer)
                Loop

                'all values are now loaded so tidy all up
                ' Hide columns for DictionaryItemID and Editted change to checkboxes for Show and Major
                ' change type for PositionInList
                .Cols(2).Visible = False 'DictionaryItemID
                ' Turns column 0 (field name) into a fixed column, leaving Show, Position and
                ' Major as the editable cells.
                .Cols.Fixed = 1
                .Cols(1).DataType = GetType(Boolean)
                .Cols(1).Caption = myCaptions.ReadCaption(74, False)
                .Cols(3).DataType = GetType(Integer)
                .Cols(3).Caption = myCaptions.ReadCaption(72, False)
                .Cols(4).DataType = GetType(Boolean)
                .Cols(4).Caption = myCaptions.ReadCaption(73, False)
                .Cols(5).Visible = False 'Editted
                .Row = 0
                .TopRow = 0
                ' Sizes every column to its content after the captions are set, with 2 extra
                ' pixels of space.
                .AutoSizeCols(0, .Cols.Count - 1, 2)
            End With

        Catch sqle As SqlClient.SqlException
            Call WriteToErrLog(sqle, "DataAnalyser frmDictionary BuildDictionary SqlException")
        Catch fe As FormatException
            Call WriteToErrLog(fe, "DataAnalyser frmDictionary BuildDictionary FormatException")
        Catch ex As Exception
            Call WriteToErrLog(ex, "DataAnalyser frmDictionary BuildDictionary")
        Finally
            'close data connection
            If rsData Is Nothing = False Then
                If rsData.IsClosed = False Then rsData.Close()
            End If
            ' Ends the batch update in Finally so the grid repaints even when loading fails.
            flexSelect.EndUpdate()
            Call Hourglass(False)
        End Try
    End Sub

    Private Sub cboSource_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSource.SelectedIndexChanged
        ' SelectedIndex is -1 when the selection is cleared; iSource then drops to 0, which blocks
        ' saving.
        If cboSource.SelectedIndex <> -1 Then
            iSource = cboSource.SelectedItem.ID
            Call BuildDictionary()
        Else
            iSource = 0
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub flexSelect_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexSelect.AfterEdit
        With flexSelect
            ' Resizes only the edited column to fit the new value.
            .AutoSizeCols(e.Col, e.Col, 2)
            'mark record as editted
            .SetData(e.Row, 5, 1)
        End With
    End Sub

    Private Sub flexSelect_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexSelect.ValidateEdit
        With flexSelect
            ' Only Position (column 3) is checked; the checkbox columns cannot receive non-numeric
            ' text.
            If e.Col = 3 Then
                'make sure position in list is numeric
                If IsNumeric(.Editor.Text) = False Then
                    ' Cancelling rejects the typed value, so AfterEdit does not run and the row is
                    ' not marked as edited.
                    e.Cancel = True
                End If
            End If
        End With
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If iSource > 0 Then
            Call SaveData()
        Else
            MsgBox(myCaptions.ReadCaption(31, False), MsgBoxStyle.Exclamation, SystemGlobals.MyApp)
            cboSource.Focus()
        End If
    End Sub

    Private Sub SaveData()
        Dim iCounter As Integer
        Dim sSQL As String
        Dim cmdData As SqlClient.SqlCommand

        Try
            ' Reopens the shared connection if it was closed, because each update runs on cnn.
            If cnn.State = ConnectionState.Closed Then cnn.Open()
            With flexSelect
                ' Starts at row 1 to skip the fixed header row.
                For iCounter = 1 To .Rows.Count - 1
                    'need to check if any changes have been made, if editted = 1 then changes have been made
                    If .GetData(iCounter, 5) = 1 Then
                        'if editted build update statement and update
                        sSQL = "UPDATE APP_DictionaryItems SET "
                        If .GetData(iCounter, 1) = True Then
                            sSQL &= "Show = 1, "
                        Else
                            sSQL &= "Show = 0, "
                        End If
                        If .GetData(iCounter, 4) = True Then
                            sSQL &= "Major = 1, "
                        Else
                            sSQL &= "Major = 0, "
                        End If
                        ' A non-numeric position, e.g. an empty cell, is saved as 0 instead of
                        ' being sent as a parameter.
                        If IsNumeric(.GetData(iCounter, 3)) = True Then
                            sSQL &= "PositionInList = @PositionInList"
                        Else
                            sSQL &= "PositionInList = 0"
                        End If
                        sSQL &= " WHERE (DictionaryItemID = @DictionaryItemID)"
                        cmdData = New SqlClient.SqlCommand(sSQL, cnn)
                        ' Repeats the numeric test so that the parameter is added only when the
                        ' SQL contains the @PositionInList placeholder.
                        If IsNumeric(.GetData(iCounter, 3)) = True Then
                            cmdData.Parameters.AddWithValue("@PositionInList", .GetData(iCounter, 3))
                        End If
                        ' The hidden column 2 carries the row's DictionaryItemID, which picks the
                        ' single record to update.
                        cmdData.Parameters.AddWithValue("@DictionaryItemID", .GetData(iCounter, 2))
                        cmdData.ExecuteNonQuery()
                    End If
                Next
            End With
            ' Shown after the loop whether or not any row was edited.
            MsgBox(myCaptions.ReadCaption(68, False), MsgBoxStyle.Information, SystemGlobals.MyApp)

        Catch ex As Exception
            ' A failure stops the loop, and rows already updated stay updated, since no
            ' transaction wraps the updates.
            Call WriteToErrLog(ex, "DataAnalyser frmDictionary SaveData")
        End Try
    End Sub

End Class

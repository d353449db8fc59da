' Shows current stock in a grouped grid, filtered by a location combo and a stock-type combo.
' FillStocks is the single refresh path: combo changes, the toolbar fill button and the end of
' form load all call it. It first rewrites this user's rows in TEMP_Selected with the chosen
' locations, then runs QRY_Stocks_Current for that user and stock type and builds the grid from
' the reader. The blnLoading flag holds refreshes back until load has set up the combos, the
' quantity decimals and the grid settings that FillStocks uses.
Imports RentaRio
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Common.SystemFunctions

Public Class frmCurrentStock

#Region "Global Variables"
    Dim myGridSettings As clsGridSettings   'Local reference to clsGridSettings
    ''' <summary>
    ''' While True, FillStocks returns at once; this stops the combo SelectedIndexChanged events
    ''' raised during load from filling the grid early.
    ''' </summary>
    Dim blnLoading As Boolean = False       'Global flag - are we in the Form Load event?
    ''' <summary>
    ''' Read from configuration at load and used as the number format for the TotalQuantity,
    ''' TotalWeight and QuantityAllocated columns.
    ''' </summary>
    Dim StockQuantityDecimals As Integer    'Number of decimals for StockQuantity display
#End Region

#Region "Form Events"
    'Form Load
    Private Sub frmCurrentStock_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Setting SelectedIndex on either combo below raises cbo_SelectedIndexChanged, which
            ' would otherwise call FillStocks before myGridSettings exists.
            blnLoading = True   'The form is initialising

            'Initialise Global variables
            AppGlobals.InitialiseModule()

            'Format Controls and set initial Values
            GridFunctions.FormatGrid(flexStock, False, False, True)     'Format common p
            FillLocationCombo()                     'Location combo
            StockQuantityDecimals = _
                  CInt(AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.azcIDM_QUANTITY_DECIMALS))

            With cboStockType
                ' The last argument is the ID passed to the stored procedure as @StockType; the
                ' IDs run 0, 3, 1, 2 in display order, so choosing the second entry sends 3.
                .Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption("ST_01"), "", "", "", 0))
                .Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption("ST_04"), "", "", "", 3))
                .Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption("ST_02"), "", "", "", 1))
                .Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption("ST_03"), "", "", "", 2))
                .SelectedIndex = 0
            End With

            'Out of date item
            With flexStock.Styles.Add("OutOfDate")
                .Font = New Font(Me.Font, FontStyle.Bold)
                .ForeColor = Color.Red
            End With

            ' Must exist before FillStocks, which calls LoadGridSettings after each fill.
            myGridSettings = New clsGridSettings(flexStock)

            'Fill the grid
            blnLoading = False  'So that FillStocks() is executed
            ' The single fill at load, run once all combos hold their initial selection.
            FillStocks()

        Catch Ex As Exception
            ErrLog.WriteToErrLog(Ex, "frmCurrentStock_Load", eErrorLevel.medium, "", False)
        Finally
            ' Also cleared here so that an exception during load cannot leave later refreshes
            ' blocked.
            blnLoading = False  'Clear this flag
        End Try
    End Sub

    'Keep the highlight on the current row(cell)
    Private Sub flexStock_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexStock.CellChanged
        Dim row As Integer = e.Row, col As Integer = e.Col

        'Highlight the Cell/Row
        If row > 0 Then
            ' Row 0 is the heading row, so only data and subtotal rows are checked.
            With flexStock
                'Out of date
                If .Item(0, col) = myCaptions.ReadDBCaption("UseByDate") _
                  AndAlso Not IsDBNull(.Item(row, col)) AndAlso .Item(row, col) IsNot Nothing _
                  AndAlso CDate(.Item(row, col)) < Now Then
                    .SetCellStyle(row, col, .Styles.Add("OutOfDate"))
                End If

            End With
        End If
    End Sub

    'Show selected field in clipboard
    Private Sub flexStock_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexStock.DoubleClick
        With flexStock
            ' Row 0 is the heading; node rows are subtotal rows and have no barcode of their own,
            ' so only data rows are copied.
            If .Row > 0 Then
                Dim myRow As C1.Win.C1FlexGrid.Row = .Rows(.Row)
                If Not myRow.IsNode Then
                    Clipboard.Clear()
                    Clipboard.SetDataObject(myRow("Barcode"))
                End If
            End If
        End With
    End Sub

    'Flat combo received/lost focus - change color
    Private Sub cbo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboStockType.GotFocus, cboLocation.GotFocus
        DirectCast(sender, FlatComboBox).BackColor = Color.Yellow
    End Sub

    'Flat combo received/lost focus - change color
    Private Sub cbo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboStockType.LostFocus, cboLocation.LostFocus
        DirectCast(sender, FlatComboBox).BackColor = System.Drawing.SystemColors.Window
    End Sub

    'Flat combo listing status changed
    Private Sub cbo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.SelectedIndexChanged, cboStockType.SelectedIndexChanged
            FillStocks()
    End Sub

    'fill grid with toolstrip item
    Private Sub tbtnFillGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnFillGrid.Click
        FillStocks()
    End Sub

    'Close form
    Private Sub tbtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnClose.Click
        Me.Close()
    End Sub

    'Expand/Collapse all nodes
    Private Sub tbtnExpandAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnExpandAll.Click, tbtnCollapseAll.Click
        ' One handler serves both buttons; the sender decides whether every node is expanded or
        ' collapsed.
        With flexStock
            ' With only the heading row present there are no nodes to change.
            If .Rows.Count > 1 Then
                For Each myRow As C1.Win.C1FlexGrid.Row In .Rows
                    If myRow.IsNode Then
                        If sender Is tbtnExpandAll Then
                            myRow.Node.Collapsed = False
                        Else
                            myRow.Node.Collapsed = True
                        End If
                    End If
                Next
            End If
        End With

    End Sub

    'Print
    Private Sub tbtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnPrint.Click
        Forms.Show("frmPrintCurrentStock", True, "Lanvalor.TT.StockControl", "")
    End Sub

    'Stock type label click
    Private Sub lblStockType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblStockType.Click
    End Sub
#End Region

#Region "Local Methods"

    'Fill Location combo
    Private Sub FillLocationCombo()
        Dim sdr As SqlDataReader = Nothing
        Dim myComboItem As FlatComboBoxItem, mySQL As String

        Try
            Hourglass(True)

            'first we fill the location combo
            mySQL = "SELECT * FROM VW_Location WHERE (StockLocation = 1)"
            ' Only stock locations are listed, matching the filter FillStocks uses when All is
            ' selected.
            sdr = PMdb.OpenDataReader(mySQL)

            With cboLocation

                .BeginUpdate()
                .Items.Clear()
                ' The All entry takes index 0 with ID 0; FillStocks treats index 0 or no selection
                ' as every stock location.
                myComboItem = New FlatComboBoxItem(myCaptions.ReadCaption(ePrintOptionsCaptions.All), "", "", "", 0)
                .Items.Add(myComboItem)

                While sdr.Read
                    myComboItem = New FlatComboBoxItem(CStr(sdr.Item("LocationName")), "", "", "", CInt(sdr.Item("LocationID")))
                    .Items.Add(myComboItem)
                End While

                ' Raises SelectedIndexChanged; during form load blnLoading keeps this from
                ' refreshing the grid.
                .SelectedIndex = 0
                .EndUpdate()

            End With

            sdr.Close()

        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmCurrentStock FillLocationCombo SqlException", eErrorLevel.low, "", False)

        Catch Ex As Exception
            ErrLog.WriteToErrLog(Ex, "frmCurrentStock FillLocationCombo", eErrorLevel.low, "", False)

        Finally
            ' Closes the reader here as well in case an exception skipped the Close above.
            If Not sdr Is Nothing Then
                If Not sdr.IsClosed Then sdr.Close()
            End If
            Hourglass(False)
        End Try
    End Sub

    'Populate flexgrid with Stock
    Private Sub FillStocks()
        If blnLoading Then Exit Sub         'Dont run if form is loading
        Dim sdr As SqlDataReader = Nothing

        'Clear and fill TEMP_Selected for the parameters
        Try
            Dim strSQL As String

            'Clear TEMP_Selected
            strSQL = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
            ' The same command object is reused for the insert below, so @UserID is added once and
            ' serves both statements.
            Dim cmd As New SqlClient.SqlCommand(strSQL, PMdb.cnn)
            cmd.Parameters.AddWithValue("@UserID", gUserID)
            cmd.ExecuteNonQuery()

            'Fill TEMP_Selected with selected locations
            If cboLocation.SelectedIndex <= 0 Then
                strSQL = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) " & _
                              "SELECT LocationID, LocationName, @UserID AS UserID " & _
                              "FROM VW_Location WHERE (StockLocation = 1)"    '0 = not stock
            Else
                strSQL = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) " & _
                              "SELECT @ID AS ID, @Text AS Text, @UserID AS UserID"
                cmd.Parameters.AddWithValue("@ID", cboLocation.ID)
                cmd.Parameters.AddWithValue("@Text", cboLocation.Text)
            End If

            'Execute the commands
            cmd.CommandText = strSQL
            ' If either statement fails the error is logged and the method still goes on to run
            ' the stored procedure with whatever TEMP_Selected then holds.
            cmd.ExecuteNonQuery()

        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmCurrentStock FillStocks SelectData SqlException" _
              , eErrorLevel.medium, "", False)
        Catch Ex As Exception
            ErrLog.WriteToErrLog(Ex, "frmCurrentStock FillStocks SelectData" _
              , eErrorLevel.medium, "", False)
        End Try

        'Clear the grid
        flexStock.Rows.Count = 0
        sdr = Nothing

        'Execute sproc/run through datareader and fill grid
        Try

            Dim cmd As New SqlClient.SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure  'Stored procedure
                .CommandText = "QRY_Stocks_Current"         'Of this name
                ' Raised to at least 60 seconds; a larger value already set is kept.
                If .CommandTimeout < 60 Then .CommandTimeout = 60 'Reset timeout if not enough

                'Pass in parameters such as UserID
                .Parameters.Add(New SqlClient.SqlParameter("@UserID", gUserID))
                .Parameters.Add(New SqlClient.SqlParameter("@StockType", cboStockType.ID))
            End With

            Hourglass(True)

            'Get the datareader
            sdr = cmd.ExecuteReader

            With flexStock

                'Define the columns/format
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' Columns come from the procedure's result set, so the grid follows whatever
                ' fields it returns; column 0 is hidden.
                .Cols.Count = sdr.FieldCount
                .Cols(0).Visible = False

                'Create heading row
                Dim myRow As C1.Win.C1FlexGrid.Row = .Rows.Add
                Dim i As Integer
                For i = 0 To sdr.FieldCount - 1
                    ' Heading text is the localized caption for the field name, while the column
                    ' Name keeps the raw field name so Cols("TotalQuantity") and row("Barcode")
                    ' can find it.
                    myRow(i) = myCaptions.ReadDBCaption(sdr.GetName(i))
                    .Cols(i).Name = sdr.GetName(i)

                    Select Case sdr.GetName(i)
                        Case "TotalQuantity", "TotalWeight", "QuantityAllocated"
                            .Cols(i).DataType = GetType(Single)
                            .Cols(i).Format = NumberFormat(StockQuantityDecimals)
                        Case "UnitQuantity"
                            .Cols(i).DataType = GetType(Integer)
                        Case "DateAdded", "LastMovement", "UseByDate"
                            .Cols(i).DataType = GetType(DateTime)
                            .Cols(i).Format = DateTimeFormat()
                    End Select

                Next
                ' Makes the caption row a fixed heading, excluded from data, subtotals and the
                ' CellChanged checks.
                .Rows.Fixed = 1 '

                'Populate Stocks
                If sdr.HasRows Then
                    While sdr.Read
                        myRow = .Rows.Add
                        For i = 0 To sdr.FieldCount - 1
                            ' Each assignment raises CellChanged, which is where past use-by dates
                            ' get the OutOfDate style.
                            myRow(i) = sdr(i)
                        Next
                    End While
                End If

                'Sub-Totals
                .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Simple
                ' Column 1 holds the tree, so group nodes show as expandable rows keyed on that
                ' column.
                .Tree.Column = 1
                .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.None

                ' Adds a level-1 node row for each group of equal values in column 1, captioned
                ' with the group value.
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.None, 1, 1, 2, "{0}")
                ' These three calls need the procedure to return columns named TotalQuantity,
                ' TotalWeight and UnitQuantity; if one is missing, Cols returns Nothing and the
                ' exception is logged.
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, 0, 0, .Cols("TotalQuantity").Index, "")
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, 0, 0, .Cols("TotalWeight").Index, "")
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, 0, 0, .Cols("UnitQuantity").Index, "")

                'Size the columns
                .AutoSizeCols(0, 0, .Rows.Count - 1, .Cols.Count - 1, 2, C1.Win.C1FlexGrid.AutoSizeFlags.IgnoreHidden)

                'Expand/Collapse node incase they arent the same
                If .Rows.Count > 20 Then
                    For Each myRow In .Rows
                        If myRow.IsNode Then myRow.Node.Collapsed = True
                    Next
                End If

            End With
            sdr.Close()

            ' Reapplies the saved grid layout after the columns have been rebuilt by this fill.
            myGridSettings.LoadGridSettings()

        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmCurrentStock FillStocks SqlException", eErrorLevel.medium, "", False)
        Catch Ex As Exception
            ErrLog.WriteToErrLog(Ex, "frmCurrentStock FillStocks", eErrorLevel.low, "", False)
        Finally
            If Not sdr Is Nothing Then
                If Not sdr.IsClosed Then sdr.Close()
            End If
            ' Redraw is switched back on here so the grid repaints even when the fill failed part
            ' way.
            flexStock.Redraw = True
            Hourglass(False)
        End Try
    End Sub


#End Region

End Class

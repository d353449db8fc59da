#Region " Imports and Namespaces"

Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.GeneralFunctions
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Common.UserGlobals
Imports System.Data.SqlClient

#End Region

Public Class frmProvisionalvActual

#Region " Member Variables "

    Private blnIsLoading As Boolean = False
    Private StockQuantityDecimals As Integer


#End Region


#Region " Form Event Handlers "

    Private Sub frmProvisionalvActual_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            InitialiseModule()

            ' Set before the date pickers and combo are filled so that their change events do not
            ' fill the grid early; it is cleared just before the single FillGrid call.
            blnIsLoading = True

            StockQuantityDecimals = CType(myConfig.GetSetting(clsConfig.eOptionID.intStockQuantityDecimals), Integer)

            ' Set the default values for the date pickers
            dtpFrom.Value = System.DateTime.Today.AddDays(-1)
            dtpTo.Value = System.DateTime.Today.AddDays(6)

            ' Format the grid.
            ' Disable selection highlighting so the row will be shaded, not highlighted.
            FormatGrid(Me.flexOrders, True, False, True)
            flexOrders.AllowEditing = False

            ' Set up the Customer combobox
            FillCustomerCombo(cboCustomer, False, True)

            ' Fill Grid
            blnIsLoading = False
            FillGrid()

        Catch ex As Exception
            ' Log the error
            ErrLog.WriteToErrLog(ex, "frmProvisionalvActual_Load", eErrorLevel.severe, "", False)
        End Try
    End Sub

    ' Generic update handler
    Private Sub UpdateGrid(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCustomer.SelectedIndexChanged, dtpFrom.ValueChanged, dtpTo.ValueChanged

        Dim strSourceName As String

        ' Relies on late binding to read Name from any of the three sending controls.
        strSourceName = sender.name

        Select Case strSourceName

            Case "dtpFrom", "dtpTo"
                ' Ensure that the end date is never earlier than the start date.
                If dtpFrom.Value > dtpTo.Value Then
                    ' Changing dtpTo raises its ValueChanged event and re-enters this handler, so
                    ' the grid is filled by that call as well.
                    dtpTo.Value = dtpFrom.Value
                End If

        End Select

        FillGrid()

    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
#End Region

#Region "Fill Grid"


    Private Sub FillGrid()
        Dim cmdSelect As SqlClient.SqlCommand
        Dim strSQL As String
        Dim rdrOrders As SqlClient.SqlDataReader
        Dim objOrderDate As Date
        Dim intDay As Integer
        Dim intDays As Integer
        Dim rowCurrent As C1.Win.C1FlexGrid.Row
        Dim rowHeader As C1.Win.C1FlexGrid.Row
        Dim intColumn As Integer
        Dim cellDate As C1.Win.C1FlexGrid.CellRange
        Dim intCol As Integer

        ' For Merge
        Dim dteCompare As Date

        ' FillGrid runs from control events raised while the form is still loading, and the
        ' customer combo may have no selection yet; both cases leave the grid as it is.
        If blnIsLoading Then Exit Sub
        If cboCustomer.SelectedIndex = -1 Then Exit Sub

        Me.flexOrders.Rows.Count = 0

        rdrOrders = Nothing

        Try

            Hourglass(True)

            ' Include the end date itself in the range of days shown
            intDays = DateDiff(DateInterval.Day, dtpFrom.Value, dtpTo.Value) + 1

            ' Set up the Order Grid
            With Me.flexOrders
                ' Drawing stays off while the grid is rebuilt; the Finally block always turns it
                ' back on.
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' Columns 0 to 3 are hidden stock code ID, stock code, hidden customer ID and
                ' customer name, then two columns per day. With the default range of yesterday to
                ' six days ahead, 8 days give 8 * 2 + 4 = 20 columns.
                .Cols.Count = intDays * 2 + 4

                ' Hide the StockCode and Customer ID columns.
                .Cols(0).Visible = False
                .Cols(2).Visible = False

                ' Merge just the top row
                .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly

                ' Add Fixed Rows
                rowHeader = .Rows.Add()

                rowHeader(3) = myCaptions.ReadDBCaption("OrderDate")
                rowHeader.AllowMerging = True
                rowHeader.TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

                ' Set up column as in just "OrderDate" field
                .Cols(3).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

                rowCurrent = .Rows.Add

                rowCurrent(1) = myCaptions.ReadDBCaption("StockCode")
                rowCurrent(3) = myCaptions.ReadDBCaption("CustomerName")

                ' Add the column headings for each day
                For intDay = 0 To intDays - 1
                    objOrderDate = dtpFrom.Value.AddDays(intDay)
                    intColumn = 4 + intDay * 2

                    ' Set the Header Value
                    cellDate = .GetCellRange(0, intColumn, 0, intColumn + 1)
                    ' The day's date is written into row 0 of the first column of each pair; the
                    ' load loop reads it back from there to match orders to columns.
                    cellDate.Data = objOrderDate

                    ' The first column of each pair receives orders with OrderStatus 1 and the
                    ' second receives all other statuses.
                    rowCurrent(intColumn) = myCaptions.ReadCaption(138)
                    rowCurrent(intColumn + 1) = myCaptions.ReadCaption(139)

                    ' Set column type so that it formats correctly.
                    For intCol = intColumn To intColumn + 1
                        .Cols(intCol).DataType = GetType(Decimal)
                        .Cols(intCol).Format = NumberFormat(StockQuantityDecimals)
                        .Cols(intCol).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    Next
                Next

                ' Freeze the stock code and customer columns
                .Cols.Frozen = 4

                ' Fix the header
                .Rows.Fixed = 2

            End With

            ' Clear the selection table. *************************************************
            strSQL = "DELETE FROM TEMP_Selected " & _
             "WHERE (UserID = @UserID)"

            ' Only this user's rows are removed, so other users' selections in TEMP_Selected are
            ' kept.
            cmdSelect = New SqlCommand(strSQL, PMdb.cnn)
            cmdSelect.Parameters.AddWithValue("@UserID", gUserID)
            cmdSelect.ExecuteNonQuery()

            ' Add the current customer and sub customers to the selection table
            ' These will be always selected in the search ******************************
            If cboCustomer.SelectedIndex <= 0 Then
                ' Select all customers and subcustomers
                strSQL = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) " & _
                  "SELECT CustomerID, CustomerName, @UserID AS UserID " & _
                  "FROM VW_Customer"
            Else
                ' Select only specified customer and subcustomers
                strSQL = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) " & _
                  "SELECT CustomerID, CustomerName, @UserID AS UserID " & _
                  "FROM VW_Customer " & _
                  "WHERE (CustomerID = @CustomerID) " & _
                  "OR (ParentCustomerID = @CustomerID)"
                ' The command is reused, so @UserID is still attached; @CustomerID is added only
                ' when one customer is chosen, and index 0 or below means all customers.
                cmdSelect.Parameters.AddWithValue("@CustomerID", cboCustomer.ID)
            End If

            cmdSelect.CommandText = strSQL
            cmdSelect.ExecuteNonQuery()

            '******************************************************************************
            ' ** Fetch data and load grid
            cmdSelect = New SqlClient.SqlCommand

            With cmdSelect
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_SalesOrdersDay"
                .Parameters.Add(New SqlParameter("@UserID", gUserID))
                .Parameters.Add(New SqlParameter("@DateFrom", dtpFrom.Value))
                ' EndOfDate lets orders placed at any time on the last day fall inside the range.
                .Parameters.Add(New SqlParameter("@DateTo", EndOfDate(dtpTo.Value)))
            End With

            rdrOrders = cmdSelect.ExecuteReader

            If rdrOrders.HasRows Then

                Do While rdrOrders.Read

                    ' Find (or add) a row for this stock code and customer
                    rowCurrent = Nothing

                    ' Rows are matched on the hidden ID columns 0 and 2, not the shown names;
                    ' intDay is reused here as a row index.
                    If flexOrders.Rows.Count > flexOrders.Rows.Fixed Then
                        For intDay = flexOrders.Rows.Fixed To flexOrders.Rows.Count - 1
                            If flexOrders.GetData(intDay, 0) = rdrOrders("StockCodeID") _
                            And flexOrders.GetData(intDay, 2) = rdrOrders("CustomerID") Then
                                rowCurrent = flexOrders.Rows(intDay)
                                Exit For
                            End If
                        Next

                    End If

                    If rowCurrent Is Nothing Then
                        rowCurrent = flexOrders.Rows.Add

                        ' Hidden Stock code ID
                        rowCurrent(0) = rdrOrders("StockCodeID")

                        ' Stock Code
                        rowCurrent(1) = rdrOrders("StockCode")

                        ' Hidden Customer ID
                        rowCurrent(2) = rdrOrders("CustomerID")

                        ' Customer
                        rowCurrent(3) = rdrOrders("CustomerName")
                    End If

                    ' ** Add the data from the query to the grid
                    For intCol = Me.flexOrders.Cols.Frozen To Me.flexOrders.Cols.Count - 1 Step 2
                        objOrderDate = CDate(rdrOrders("OrderDate"))

                        dteCompare = CDate(Me.flexOrders.GetData(0, intCol))

                        ' An order matches a column when it falls between midnight of the header
                        ' date and the end of that day.
                        If dteCompare <= objOrderDate And EndOfDate(dteCompare) >= objOrderDate Then

                            ' (1 = Actual, otherwise Provisional)
                            If rdrOrders("OrderStatus") = 1 Then
                                ' The value is assigned, not added, so a later record for the same
                                ' stock code, customer, day and status replaces an earlier one.
                                rowCurrent(intCol) = rdrOrders("TotalOrdered")
                            Else
                                rowCurrent(intCol + 1) = rdrOrders("TotalOrdered")
                            End If

                        ElseIf objOrderDate < dteCompare Then
                            ' end of days between selected date range
                            Exit For
                        End If
                    Next

                Loop
            End If
            rdrOrders.Close()

            ' Sorting by stock code, hidden customer ID and customer name puts each stock code's
            ' rows next to each other, which the stock code subtotals need.
            Me.flexOrders.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, 1, 3)

            With Me.flexOrders
                'Tree and Totals
                .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Simple
                .Tree.Column = 1
                .AllowMerging = CType(12, C1.Win.C1FlexGrid.AllowMergingEnum)

                For intCol = 4 To .Cols.Count - 1
                    ' Grand Total
                    .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, intCol, myCaptions.ReadCaption(31))
                    ' Stock Code Total
                    If cboCustomer.SelectedIndex <= 0 Then
                        ' Stock code subtotals are added only when all customers are shown.
                        .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, 1, intCol)
                    End If
                Next
                .AutoSizeCols()
                .Col = 0
            End With

        Catch SQLexc As SqlException
            ' Error accessing Database
            ErrLog.WriteToErrLog(SQLexc, "frmProvisionalvActual FillGrid SqlException", eErrorLevel.medium, "", False)
        Catch ex As Exception
            ' Log the error
            ErrLog.WriteToErrLog(ex, "frmProvisionalvActual FillGrid", eErrorLevel.severe, "", False)
        Finally
            ' The reader is still open here if an error occurred while reading.
            If Not rdrOrders Is Nothing Then
                If Not rdrOrders.IsClosed Then
                    rdrOrders.Close()
                End If
            End If
            Me.flexOrders.Redraw = True
            Hourglass(False)
        End Try
    End Sub

#End Region
 
End Class

Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid

''' <summary>
''' Popup of frmDispatch for the chosen sales order: its lines with the quantities ordered and
''' picked (SalesStatus, where an order can be closed), or the stock at the dispatch location that
''' can go on each line (StockView).
''' </summary>
Public Class frmDispatchPopup

    ''' <summary>
    ''' Set before the form is shown. LocationID is needed for StockView only.
    ''' </summary>
    Public ViewMode As eViewMode
    Public SalesOrderID As Integer
    Public LocationID As Integer
    ''' <summary>
    ''' True once the order was closed here (OrderStatus 3), so the caller reloads its orders.
    ''' </summary>
    Public ClosedOrder As Boolean

    Private Sub frmDispatchPopup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            InitialiseModule()
            FormatGrid(flexData, False, False, True)
            btnCloseOrder.Visible = (ViewMode = eViewMode.SalesStatus) And blnScreenEdit
            If ViewMode = eViewMode.SalesStatus Then
                FillSalesStatus()
            Else
                FillStockView()
            End If
        Catch exp As Exception
            ErrLog.WriteToErrLog(exp, "frmDispatchPopup_Load", eErrorLevel.High, "", False)
        End Try
    End Sub

    Private Sub FillSalesStatus()
        Dim cmd As New SqlCommand("SELECT SalesItemID, StockCode, Description, UnitName, QuantityOrdered, QuantityPicked, " &
                                  "UnitQuantity, UnitsPicked FROM VW_SalesOrders WHERE (SalesOrderID = @SalesOrderID) ORDER BY StockCode", PMdb.cnn)
        cmd.Parameters.AddWithValue("@SalesOrderID", SalesOrderID)
        FillGrid(OpenDataTable(cmd))
    End Sub

    Private Sub FillStockView()
        ' The order lines are read first: the stock query for each line needs the connection.
        Dim cmd As New SqlCommand("SELECT SalesItemID, StockCode FROM VW_SalesOrders WHERE (SalesOrderID = @SalesOrderID) ORDER BY StockCode", PMdb.cnn)
        cmd.Parameters.AddWithValue("@SalesOrderID", SalesOrderID)
        Dim dtLines As DataTable = OpenDataTable(cmd)
        Dim dtStock As DataTable = Nothing

        For Each line As DataRow In dtLines.Rows
            ' Stock free to dispatch on this line at the location, as frmDispatch lists it.
            cmd = New SqlCommand("QRY_Dispatch_Stock_Free", PMdb.cnn)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.AddWithValue("@SalesItemID", line("SalesItemID"))
            cmd.Parameters.AddWithValue("@LocationID", LocationID)
            Dim dt As DataTable = OpenDataTable(cmd)
            If dtStock Is Nothing Then dtStock = dt Else dtStock.Merge(dt)
        Next
        FillGrid(dtStock)
    End Sub

    Private Sub FillGrid(ByVal dt As DataTable)
        With flexData
            .Redraw = False
            .Clear()
            .Rows.Count = 0
            If dt Is Nothing Then
                .Redraw = True
                Exit Sub
            End If
            .Cols.Count = dt.Columns.Count
            Dim r As Row = .Rows.Add
            For t As Integer = 0 To dt.Columns.Count - 1
                r(t) = myCaptions.ReadDBCaption(dt.Columns(t).ColumnName)
                .Cols(t).Name = dt.Columns(t).ColumnName
                Select Case dt.Columns(t).ColumnName
                    Case "SalesItemID", "StockBatchID"
                        .Cols(t).Visible = False
                End Select
            Next
            .Rows.Fixed = 1
            For Each dr As DataRow In dt.Rows
                r = .Rows.Add
                For i As Integer = 0 To dt.Columns.Count - 1
                    r(i) = dr(i)
                Next
            Next
            .AutoSizeCols()
            .Redraw = True
        End With
    End Sub

    Private Sub btnCloseOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseOrder.Click
        Try
            ' As frmDispatch closes an order with no lines left: status 3, No by default.
            If MessageBox.Show(myCaptions.ReadCaption("MSG_0116"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                Dim cmd As New SqlCommand("UPDATE PM_SalesOrder SET OrderStatus = 3 WHERE (SalesOrderID = @SalesOrderID)", PMdb.cnn)
                cmd.Parameters.AddWithValue("@SalesOrderID", SalesOrderID)
                cmd.ExecuteNonQuery()
                ClosedOrder = True
                Me.Close()
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDispatchPopup btnCloseOrder_Click", eErrorLevel.High, "", False)
        End Try
    End Sub

End Class

' A lookup dialog that lists a customer's dispatchable sales items, grouped by sales item, and
' hands the chosen row's identifiers back to the caller. The caller sets CustomerID before showing
' the form. Load formats the grid and calls FillGrid, which runs the stored procedure and builds
' the columns from whatever fields it returns. A double-click then copies the row's IDs into the
' public fields and closes the form with OK.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid

Public Class frmFindSalesDispatch

    ''' <summary>
    ''' CustomerID is the input filter for FillGrid. It is overwritten by the selection, as are the
    ''' other three fields, which the caller reads only after an OK result.
    ''' </summary>
    Public CustomerID As Integer
    Public SalesOrderID As Integer
    Public SalesItemID As Integer
    ''' <summary>
    ''' Barcode is Nothing when a group row, rather than an individual item, was chosen.
    ''' </summary>
    Public Barcode As String

    Private Sub frmFindSalesDispatch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            FormatGrid(flexOrders, False, False, True)
            FillGrid()

        Catch exp As Exception
            ErrLog.WriteToErrLog(exp, "frmFindSalesDispatch_Load", eErrorLevel.fatalerror, "", False)
        End Try
    End Sub

    Private Sub FillGrid()
        Dim reader As SqlDataReader = Nothing

        Try
            Hourglass(True)
            Dim cmd As New SqlCommand

            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Dispatch_FindItem"
                .Parameters.AddWithValue("@CustomerID", CustomerID)
                reader = .ExecuteReader
            End With

            With flexOrders
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = reader.FieldCount
                ' The first row holds the captions and becomes the fixed header once Rows.Fixed is
                ' set below.
                Dim r As Row = .Rows.Add

                For t As Integer = 0 To reader.FieldCount - 1
                    r(t) = myCaptions.ReadDBCaption(reader.GetName(t))
                    .Cols(t).Name = reader.GetName(t)

                    Select Case reader.GetName(t)
                        ' These ID columns are hidden but must stay in the query output, because
                        ' the double-click handler reads them by name.
                        Case "CustomerID", "SalesOrderID", "SalesItemID"
                            .Cols(t).Visible = False

                        Case "OrderDate"
                            .Cols(t).DataType = GetType(Date)

                        Case "Quantity", "NetWeight"
                            .Cols(t).DataType = GetType(Single)
                            .Cols(t).Format = LocalizationFunctions.NumberFormat(-1)
                    End Select
                Next

                .Rows.Fixed = 1

                If reader.HasRows Then
                    Do While reader.Read
                        r = .Rows.Add
                        For i As Integer = 0 To reader.FieldCount - 1
                            r(i) = reader(i)
                        Next
                    Loop
                End If

                .AutoSizeCols()

                'form subtotals
                If .Rows.Count > 1 Then
                    .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Simple
                    .Tree.Column = .Cols("StockCode").Index
                    Dim col As Integer = .Cols("SalesItemID").Index
                    ' This call creates a level-1 group row for each run of equal SalesItemID
                    ' values. The Sum calls that follow put totals for Quantity, NetWeight and
                    ' UnitQuantity on those group rows.
                    .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.None, 1, col, col)
                    .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, col, col, .Cols("Quantity").Index, "")
                    .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, col, col, .Cols("NetWeight").Index, "")
                    .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, col, col, .Cols("UnitQuantity").Index, "")

                    'Collapse nodes by default
                    For Each r In .Rows
                        If r.IsNode Then
                            r.Node.Collapsed = True

                            'fill in blanks in parent rows
                            For col = 0 To .Cols.Count - 1
                                Select Case .Cols(col).Name
                                    Case "Barcode"
                                    Case Else
                                        ' Group rows are inserted above their items, so the row
                                        ' below is the group's first item. For example, a group
                                        ' row with an empty OrderDate takes that item's OrderDate.
                                        ' Barcode is skipped because it differs per item.
                                        If IsNull(r(col)) Then
                                            r(col) = .Item(r.Index + 1, col)
                                        End If
                                End Select
                            Next
                        End If
                    Next
                End If
            End With

        Catch sqlex As SqlException
            ErrLog.WriteToErrLog(sqlex, "frmFindSalesDispatch FillGrid SqlException", eErrorLevel.nonfatalerror, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmFindSalesDispatch FillGrid", eErrorLevel.fatalerror, "", False)
        Finally
            ' The Finally block runs even after an error, so the reader is closed and grid drawing
            ' resumes.
            If reader IsNot Nothing Then
                If Not reader.IsClosed Then reader.Close()
            End If
            flexOrders.Redraw = True
            Hourglass(False)
        End Try
    End Sub

    Private Sub flexOrders_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexOrders.DoubleClick
        With flexOrders
            ' Row 0 is the header, and a value below zero means nothing is selected.
            If .Row > 0 Then
                With .Rows(.Row)
                    CustomerID = CInt(.Item("CustomerID"))
                    SalesOrderID = CInt(.Item("SalesOrderID"))
                    SalesItemID = CInt((.Item("SalesItemID")))
                    ' Group rows carry IDs copied from their first item but no barcode.
                    If Not .IsNode Then
                        Barcode = CStr(.Item("Barcode"))
                    Else
                        Barcode = Nothing
                    End If
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End With
            End If
        End With
    End Sub
End Class

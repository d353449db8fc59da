''' <summary>
''' PM_SalesOrderItems / PM_SalesOrder RecordStatus values the forecast screen writes: below 201 is
''' live, 201 deleted, 20 a record changed since it was added. Integer constants, as
''' clsColumnList.AddFieldValue writes a number only for a numeric value.
''' </summary>
Public NotInheritable Class RSEnum
    Private Sub New()
    End Sub

    Public Const rsUpdated As Integer = 20
End Class

''' <summary>
''' PM_SalesOrder.OrderStatus. A forecast (provisional) order is status 1, which the screens look up
''' as "OrderStatus=1"; a confirmed order is 2.
''' </summary>
Public NotInheritable Class OrderStatusEnum
    Private Sub New()
    End Sub

    Public Const osFirmOrder As Integer = 1
End Class

Imports Lanvalor.TT.StockControl

''' <summary>
''' The QA status a reject check flags its records with (PM_ArrivalQACheck.QAFlag,
''' PM_StockBatchQAAction.QAFlag and the batch's QAStatus): APP_QAStatus IDs, as Lanvalor.TT.StockControl's eQAStatus.
''' Integer constants, as clsColumnList.AddFieldValue writes a number only for a numeric value.
''' </summary>
Public NotInheritable Class eStockItemQAStatus
    Private Sub New()
    End Sub

    Public Const Quarantine As Integer = eQAStatus.Quarantine
End Class

''' <summary>
''' APP_QAAction IDs the code writes itself: a reject check on a batch records how much of it was
''' rejected.
''' </summary>
Public NotInheritable Class eQAAction
    Private Sub New()
    End Sub

    Public Const RejectUpdate As Integer = 7
End Class

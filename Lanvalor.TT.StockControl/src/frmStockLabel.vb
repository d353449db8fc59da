Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions

''' <summary>
''' The label screen that clsStockBatch.PrintLabel and the intake, production and return screens
''' open after a batch is booked: it shows the batch barcode and prints its label (rptStockLabel
''' from RPT_StockLabel) as many times as asked. With a dispatch item the label carries the
''' quantity dispatched; otherwise the quantity in stock (blnInStock) or the quantity booked in.
''' </summary>
Public Class frmStockLabel
    Inherits System.Windows.Forms.Form

    Public blnInStock As Boolean = True
    Public DispatchID As Integer

    Friend WithEvents lblBarcode As New Label
    Friend WithEvents nudCopies As New NumericUpDown
    Friend WithEvents btnPrint As New Button
    Friend WithEvents btnClose As New Button

    Public Sub New()
        AppGlobals.InitialiseModule()
        Text = "Label"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(320, 110)
        lblBarcode.SetBounds(12, 12, 296, 24)
        lblBarcode.Font = New Font("Verdana", 12, FontStyle.Bold)
        Dim lblCopies As New Label With {.Text = "Copies", .AutoSize = True}
        lblCopies.Location = New Point(12, 52)
        nudCopies.SetBounds(80, 48, 60, 22)
        nudCopies.Minimum = 1
        nudCopies.Maximum = 99
        nudCopies.Value = 1
        btnPrint.SetBounds(152, 76, 75, 26)
        btnPrint.Text = "Print"
        btnClose.SetBounds(233, 76, 75, 26)
        btnClose.Text = "Close"
        btnClose.DialogResult = DialogResult.Cancel
        CancelButton = btnClose
        lblBarcode.Name = "lblBarcode"
        nudCopies.Name = "nudCopies"
        btnPrint.Name = "btnPrint"
        btnClose.Name = "btnClose"
        Controls.AddRange(New Control() {lblBarcode, lblCopies, nudCopies, btnPrint, btnClose})
    End Sub

    ''' <summary>
    ''' The barcodes of the batches whose labels this screen prints.
    ''' </summary>
    Protected Overridable Function LabelBarcodes() As Collection
        Return New Collection
    End Function

    Private Sub frmStockLabel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strText As String = ""
        For Each strBarcode As String In LabelBarcodes()
            strText &= IIf(strText = "", "", ", ") & strBarcode
        Next
        lblBarcode.Text = strText
        btnPrint.Enabled = (strText <> "")
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            For Each strBarcode As String In LabelBarcodes()
                Dim cmd As New SqlClient.SqlCommand
                With cmd
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "RPT_StockLabel"
                    .Parameters.AddWithValue("@Barcode", strBarcode)
                    .Parameters.AddWithValue("@DispatchItemID", DispatchID)
                    .Parameters.AddWithValue("@InStock", blnInStock)
                    .Parameters.AddWithValue("@Copies", CInt(nudCopies.Value))
                End With
                Dim rpt As New clsReports
                rpt.LoadReportFile("Lanvalor.TT.StockControl", "StockReports.xml")
                rpt.ViewReport(cmd, "rptStockLabel", Me, True, Nothing, Nothing, Nothing, Nothing)
            Next
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, Me.Name & ".btnPrint_Click", eErrorLevel.Medium, "", False)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Protected Shared Function BarcodeOf(ByVal pField As String, ByVal pTable As String, ByVal pCriteria As String) As Collection
        Dim col As New Collection
        Dim strBarcode As String = NullToEmptyString(PMdb.DLookup(pField, pTable, pCriteria))
        If strBarcode <> "" Then col.Add(strBarcode)
        Return col
    End Function
End Class

''' <summary>
''' Labels of goods intakes (one per intake ID).
''' </summary>
Public Class frmGoodsIntakeAccept
    Inherits frmStockLabel

    Public IntakeID As Collection

    Protected Overrides Function LabelBarcodes() As Collection
        Dim col As New Collection
        If IntakeID Is Nothing Then Return col
        For Each objID As Object In IntakeID
            For Each strBarcode As String In BarcodeOf("Barcode", "PM_GoodsIntake", "GoodsIntakeID = " & CInt(NullToZero(objID, 0)))
                col.Add(strBarcode)
            Next
        Next
        Return col
    End Function
End Class

''' <summary>
''' Label of a production output.
''' </summary>
Public Class frmProductionAccept
    Inherits frmStockLabel

    Public OutputID As Integer

    Protected Overrides Function LabelBarcodes() As Collection
        Return BarcodeOf("Barcode", "PM_ProductionJobOutput", "ProductionOutputID = " & OutputID)
    End Function
End Class

''' <summary>
''' Label of a customer return.
''' </summary>
Public Class frmCustomerReturnLabel
    Inherits frmStockLabel

    Public ReturnID As Integer

    Protected Overrides Function LabelBarcodes() As Collection
        Return BarcodeOf("Barcode", "PM_SalesOrderReturns", "SalesReturnID = " & ReturnID)
    End Function
End Class

''' <summary>
''' Label of a split pallet, found by its batch.
''' </summary>
Public Class frmSplitPalletLabel
    Inherits frmStockLabel

    Public StockBatchID As Integer

    Protected Overrides Function LabelBarcodes() As Collection
        Return BarcodeOf("Barcode", "PM_StockBatch", "StockBatchID = " & StockBatchID)
    End Function
End Class

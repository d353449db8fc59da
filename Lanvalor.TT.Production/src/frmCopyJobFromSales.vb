Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions

''' <summary>
''' Picks the sales order frmProductionJobs copies into a new job (btnCopyFromSales): the open
''' orders (not yet dispatched, OrderStatus below 3), newest first. OK returns DialogResult.OK with
''' the order in cboSalesOrder.
''' </summary>
Public Class frmCopyJobFromSales
    Inherits System.Windows.Forms.Form

    Friend WithEvents cboSalesOrder As New RentaRio.FlatComboBox
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        ' InitialiseModule has to run before btnOK_Click uses MyApp as the message box title. Any
        ' later call returns at once, so calling it from every form is harmless.
        AppGlobals.InitialiseModule()
        Text = "Copy job from sales order"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ClientSize = New Size(400, 84)
        Dim lblOrder As New Label With {.Text = "Sales order", .AutoSize = True, .Location = New Point(12, 16)}
        cboSalesOrder.SetBounds(96, 12, 292, 21)
        cboSalesOrder.DropDownStyle = ComboBoxStyle.DropDownList
        btnOK.SetBounds(232, 50, 75, 26)
        btnOK.Text = "OK"
        btnCancel.SetBounds(313, 50, 75, 26)
        btnCancel.Text = "Cancel"
        ' btnCancel has a DialogResult, so clicking it closes the dialog with Cancel and no
        ' handler is needed. CancelButton makes Esc do the same.
        btnCancel.DialogResult = DialogResult.Cancel
        ' btnOK has no DialogResult of its own, so Enter and clicks both go through btnOK_Click.
        ' The dialog therefore closes with OK only after the check there passes.
        AcceptButton = btnOK
        CancelButton = btnCancel
        Name = "frmCopyJobFromSales"
        cboSalesOrder.Name = "cboSalesOrder"
        btnOK.Name = "btnOK"
        btnCancel.Name = "btnCancel"
        Controls.AddRange(New Control() {lblOrder, cboSalesOrder, btnOK, btnCancel})
    End Sub

    Private Sub frmCopyJobFromSales_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Each entry shows "Customer: OrderRef". The LEFT JOIN keeps orders whose customer is
            ' missing, and ISNULL turns a missing part into empty text, so such an order reads ":
            ' REF1". RecordStatus below 201 leaves out deleted orders.
            FillComboSQL(cboSalesOrder, "SELECT o.SalesOrderID, ISNULL(c.CustomerName, N'') + N': ' + ISNULL(o.OrderRef, N'')" & _
                " FROM PM_SalesOrder o LEFT JOIN PM_Customer c ON c.CustomerID = o.CustomerID" & _
                " WHERE (o.RecordStatus < 201) AND (o.OrderStatus < 3) ORDER BY o.OrderDate DESC", False, 0)
        Catch ex As Exception
            ' A failed load is only logged. The dialog still opens with whatever the list holds.
            ErrLog.WriteToErrLog(ex, "frmCopyJobFromSales_Load", eErrorLevel.Medium, "", False)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Any ID of 0 or below counts as no choice. The dialog stays open with focus on the list,
        ' so the caller never gets OK without a positive order ID.
        If cboSalesOrder.ID <= 0 Then
            MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Exclamation, MyApp)
            cboSalesOrder.Focus()
            Exit Sub
        End If
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class

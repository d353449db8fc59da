' Lets the user pick a date range, a supplier reference and a supplier, then previews a trace
' report for those choices. Control runs as a cascade: a change to either date picker refills the
' supplier-reference combo from a stored procedure filtered by the range. Each change of supplier
' reference then refills the supplier combo from a second procedure filtered by that reference.
' The blnIsLoading flag silences the date handlers while Load sets the default dates, and Preview
' runs only when both combos hold a list selection.
Imports Lanvalor.QC.Common
Imports System.Data.SqlClient
Imports Infragistics.Win.UltraWinEditors


Public Class frmPrintTraceReport
    ''' <summary>
    ''' True only while Load assigns the default dates; dtp_ValueChanged checks it so those
    ''' assignments do not each trigger a refill.
    ''' </summary>
    Dim blnIsLoading As Boolean = False

    Private Sub frmPrintTraceReport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '-----------------------------------------------------------------------------------
        ' Form close
        '-----------------------------------------------------------------------------------
        'Remove ourselves from the list of open forms
        myForms.Remove(Me, False)
    End Sub

    Private Sub frmPrintTraceReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '-----------------------------------------------------------------------------------
        ' Form load
        '-----------------------------------------------------------------------------------
        SystemGlobals.Hourglass(True)
        blnIsLoading = True
        Try
            'Set default dates
            dtpFrom.Value = DateTime.Today.AddDays(-7)
            dtpTo.Value = DateTime.Today
            ' The flag is cleared before the explicit fill so the reference combo is filled here
            ' with the default range, e.g. on the 10th From is the 3rd and To is the 10th.
            blnIsLoading = False
            FillSupplierRefCombo()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmPrintTraceReport Load")
        End Try

        ' Cleared again so the flag is reset even when setting the dates throws and the earlier
        ' reset is skipped.
        blnIsLoading = False
        SystemGlobals.Hourglass(False)
    End Sub

    Private Sub cbo_ItemNotInList(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.ValidationErrorEventArgs) Handles cboSupplier.ItemNotInList, cboSupplierRef.ItemNotInList
        '------------------------------------------------------------------------------
        ' The combo's text does not match with any item in the list
        '------------------------------------------------------------------------------
        If e.InvalidText = Nothing Then
            ' When the rejected text is empty, focus may leave the combo, so a blank combo does
            ' not hold the user; other unmatched text leaves the event args as they arrive.
            e.RetainFocus = False
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        '-----------------------------------------------------------------------------
        ' Close the form
        '-----------------------------------------------------------------------------
        Me.Close()
    End Sub

    Private Sub dtp_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFrom.ValueChanged, dtpTo.ValueChanged
        '-----------------------------------------------------------------------------
        ' The date range has been amended so re-do the SupplierRef combo.
        '-----------------------------------------------------------------------------
        If blnIsLoading Then Exit Sub
        FillSupplierRefCombo()
    End Sub

    Private Sub FillSupplierRefCombo()
        ' Fill the SupplierRef combo.
        Try
            ' The combo is cleared before refilling so rows from the previous date range are not
            ' kept.
            SystemGlobals.ClearUltraCombo(cboSupplierRef, True)
            Dim cmdCombo As New SqlCommand
            cmdCombo.Connection = myDb.cnn
            cmdCombo.CommandType = CommandType.StoredProcedure
            cmdCombo.CommandText = "CUST_FH_QRY_SupplierRef_SupplierCombo"
            With cmdCombo
                ' SupplierID is sent as DBNull, so only the date range narrows the references
                ' returned here.
                .Parameters.AddWithValue("@SupplierID", DBNull.Value)
                .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(dtpTo.Value))
            End With
            FillUltraComboCmd(cboSupplierRef, cmdCombo)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmPrintTraceReport FillSupplierRefCombo")
        End Try
    End Sub

    Private Sub FillSupplierCombo()
        ' Fill the Supplier combo filtered by SupplierRef
        Try
            SystemGlobals.ClearUltraCombo(cboSupplier, True)
            Dim cmdCombo As New SqlCommand
            cmdCombo.Connection = myDb.cnn
            cmdCombo.CommandType = CommandType.StoredProcedure
            cmdCombo.CommandText = "CUST_FH_QRY_Supplier_SupplierRefCombo"
            ' An empty reference text is sent as null rather than as an empty string.
            cmdCombo.Parameters.AddWithValue("@SupplierRef", ZeroLenToNull(cboSupplierRef.Text))
            ' Unlike the reference fill, this passes the looked-up CAP_All caption to the fill
            ' helper along with the command.
            SystemGlobals.FillUltraComboCmd(cboSupplier, cmdCombo, myResources.LookupResource("CAP_All"))
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmPrintTraceReport FillSupplierCombo")
        End Try
    End Sub

    Private Function ValidateData() As Boolean
        '-----------------------------------------------------------------------------------
        ' Perform pre-save data validation.
        '-----------------------------------------------------------------------------------
        ValidateData = False
        Try
            ' Supplier is checked before reference; only the first missing choice is reported and
            ' focused, and the function returns False.
            If cboSupplier.SelectedIndex = -1 Then
                MessageBox.Show(myResources.LookupResource("MSG_SelectComboItem"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cboSupplier.Focus()
                Exit Function
            End If
            If cboSupplierRef.SelectedIndex = -1 Then
                MessageBox.Show(myResources.LookupResource("MSG_SelectComboItem"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cboSupplierRef.Focus()
                Exit Function
            End If

            ValidateData = True
        Catch ex As Exception
            ' An unexpected error is logged and the result stays False, so Preview does not run.
            ErrLog.WriteToErrLog(ex, "frmPrintTraceReport ValidateData", eErrorLevel.Moderate)
        End Try
    End Function

    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        '----------------------------------------------------------------------------------------------
        ' Preview the report.
        '----------------------------------------------------------------------------------------------
        If Not ValidateData() Then Exit Sub
        ' Validation runs before the hourglass is shown, so an early exit leaves the cursor
        ' unchanged.
        SystemGlobals.Hourglass(True)
        Try
            Dim Trace As New clsTraceReport
            With Trace
                .UserID = myUser.UserID
                ' The supplier goes in as the combo's Value converted by ConvInteger, while the
                ' reference goes in as the combo's display text.
                .SupplierID = ConvInteger(cboSupplier.Value)
                .SupplierRef = cboSupplierRef.Text
                .ViewReport(Me)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmPrintTraceReport btnPreview_Click")
        End Try
        SystemGlobals.Hourglass(False)
    End Sub

    ''' <summary>
    ''' Any change of reference, including one that a refill of the reference combo may cause,
    ''' rebuilds the supplier list so it matches the current reference.
    ''' </summary>
    Private Sub cboSupplierRef_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSupplierRef.ValueChanged
        '-----------------------------------------------------------------------------
        ' The SupplierRef has been amended so re-do the Supplier Combo.
        '-----------------------------------------------------------------------------
        FillSupplierCombo()
    End Sub

End Class

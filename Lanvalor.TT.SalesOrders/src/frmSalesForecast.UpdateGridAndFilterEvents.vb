' Redraws the sales forecast grid and saves the user's display and date-range choices to the
' settings store. UpdateGrid fills the grid, then writes every display checkbox unless
' blnIsLoading is set. The two date-picker handlers save their dates as day offsets from today,
' and each change is saved at once.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.Utilities

Partial Public Class frmSalesForecast
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid is refilled first, and the saved settings are written only afterwards.
    ''' </summary>
    Private Sub UpdateGrid()
        ' The customer-specific box is shown only alongside final stock, but its Checked value is
        ' still saved below while it is hidden.
        chkCustomerSpecific.Visible = chkShowFinal.Checked

        FillForecastGrid()

        ' This skips saving while blnIsLoading is True.
        If blnIsLoading = False Then
            mySettings.OptionValue("SalesForecast_ShowRawMaterials") = chkShowRaw.Checked()
            mySettings.OptionValue("SalesForecast_ShowInspected") = chkShowInspected.Checked()
            mySettings.OptionValue("SalesForecast_ShowFinal") = chkShowFinal.Checked()
            mySettings.OptionValue("SalesForecast_ShowRef") = chkShowRef.Checked()
            mySettings.OptionValue("SalesForecast_ShowPrices") = chkShowPrices.Checked()
            mySettings.OptionValue("SalesForecast_ShowUnits") = chkShowUnits.Checked()
            mySettings.OptionValue("SalesForecast_ShowCustomerSpecific") = chkCustomerSpecific.Checked()
            mySettings.OptionValue("SalesForecast_ShowConfirmed") = chkShowConfirmed.Checked()
            mySettings.OptionValue("SalesForecast_ShowDispatchWeights") = chkShowDispatchWeights.Checked()
            mySettings.SaveNow()
        End If
    End Sub

    Private Sub dtpFrom_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpFrom.ValueChanged
        ' The date is stored as a day count relative to today, so a From date three days before
        ' today is saved as -3.
        mySettings.OptionValue("SalesForecastFromDays") = DateDiff(DateInterval.Day, Date.Today, dtpFrom.Value)
        mySettings.SaveNow()
    End Sub

    Private Sub dtpTo_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpTo.ValueChanged
        ' The To date is saved the same way, for example a date seven days ahead becomes 7.
        mySettings.OptionValue("SalesForecastToDays") = DateDiff(DateInterval.Day, Date.Today, dtpTo.Value)
        mySettings.SaveNow()
    End Sub

    Private Sub UpdateGridEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowInspected.CheckedChanged, chkShowRaw.CheckedChanged, chkShowFinal.CheckedChanged, chkShowPrices.CheckedChanged, chkShowUnits.CheckedChanged, chkCustomerSpecific.CheckedChanged, _
                                    chkShowRef.CheckedChanged, chkShowConfirmed.CheckedChanged, cboStockCode.StyleChanged

    End Sub
End Class

' Prepares the sales forecast form when it opens, and its close button closes it. Loading restores
' the forecast date window and the display checkboxes from saved settings, writing defaults for
' any that are missing. It also adds grid styles, fills the sub-group combo and customer list from
' the database and fills the function and trend combos from numbered captions. Last, it builds the
' trends chart. blnIsLoading is held True for the whole setup and reset only after the settings
' are saved.
Imports Lanvalor.TT.Common
Partial Public Class frmSalesForecast

    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Any exception from the setup is logged by the outer Catch and not rethrown, so the form
    ''' still opens with whatever was filled before the failure.
    ''' </summary>
    Private Sub frmSalesForecast_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strSQL As String
        Dim objcmd As System.Data.SqlClient.SqlCommand
        Dim myCellStyle As C1.Win.C1FlexGrid.CellStyle
        Dim dtrSource As System.Data.SqlClient.SqlDataReader
        Dim lviItem As SystemClasses.ListViewItemID

        Try
            blnIsLoading = True
            Call AppGlobals.InitialiseModule()

            ' Only the To key is tested, and the defaults of 0 and 7 are written together. If From
            ' were missing while To existed, CInt(Nothing) would give 0.
            If mySettings.OptionValue("SalesForecastToDays") Is Nothing Then
                mySettings.OptionValue("SalesForecastToDays") = 7
                mySettings.OptionValue("SalesForecastFromDays") = 0
                mySettings.SaveNow()
            End If

            ' The saved values are day offsets from today, not dates. With From 0 and To 7, the
            ' range runs from today to one week ahead; a negative offset reaches into the past.
            dtpFrom.Value = DateAdd(DateInterval.Day, CInt(mySettings.OptionValue("SalesForecastFromDays")), Date.Today)
            dtpTo.Value = DateAdd(DateInterval.Day, CInt(mySettings.OptionValue("SalesForecastToDays")), Date.Today)

            FormatGrid(flexForecast, blnScreenEdit, False, True)

            ' Each style inherits from "Normal" and changes one property. The "#######" format
            ' shows numbers rounded to whole digits with no decimal places.
            myCellStyle = flexForecast.Styles.Add("NormalBold", "Normal")
            myCellStyle.Font = New Font(myCellStyle.Font, FontStyle.Bold)
            myCellStyle = flexForecast.Styles.Add("RedForeColour", "Normal")
            myCellStyle.ForeColor = Color.Red
            myCellStyle = flexForecast.Styles.Add("ZeroDeciamls", "Normal")
            myCellStyle.Format = "#######"

            'Add the stock sub groups...
            strSQL = "SELECT DISTINCT StockCodeSubGroup FROM VW_StockCode WHERE StockCodeSubGroup <> '' ORDER BY StockCodeSubGroup"
            ' Only distinct, non-blank sub-groups are listed, in alphabetical order.
            Call FillComboSQL(cboStockSubGroup, strSQL, True, 0)

            'Add the customers...
            strSQL = "SELECT CustomerID, DisplayText FROM VW_Customer ORDER BY CustomerName"
            ' The reader runs on the shared connection PMdb.cnn. The inner Finally closes it even
            ' if filling the list fails, so later commands on that connection are not blocked by
            ' an open reader.
            dtrSource = Nothing
            objcmd = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
            dtrSource = objcmd.ExecuteReader
            Try
            With lstCustomers
                .Items.Clear()
                ' When the query returns no rows, the list is left cleared and
                ' BeginUpdate/EndUpdate are skipped.
                If dtrSource.HasRows = True Then
                    .BeginUpdate()
                    Do While dtrSource.Read
                        ' The customer's ID is kept on the item beside its display text. Rows come
                        ' sorted by CustomerName, not by the text shown.
                        lviItem = New SystemClasses.ListViewItemID
                        lviItem.Text = dtrSource.Item("DisplayText")
                        lviItem.ID = dtrSource.Item("CustomerID")
                        .Items.Add(lviItem, False)
                    Loop
                    .EndUpdate()
                End If
            End With
            Finally
                dtrSource.Close()
            End Try

            'Fill the combo...
            With cboFunctions
                ' The entries come from numbered captions. SelectedIndex 0 selects the first entry
                ' as the default.
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption(179), "", "", "", 0))
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption(180), "", "", "", 0))
                .SelectedIndex = 0
            End With

            'Set the date range for the trends screen...
            dtpTrendFrom.Value = Date.Today.AddMonths(-1)
            dtpTrendTo.Value = Date.Today

            Call FormatGrid(flexTrends, False, False, True)
            myCellStyle = flexTrends.Styles.Add("NormalBold", "Normal")
            myCellStyle.Font = New Font(myCellStyle.Font, FontStyle.Bold)

            'Fill the combos...
            With cboTrendOrders
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption(181), "", "", "", 0))
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption(182), "", "", "", 0))
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption(183), "", "", "", 0))
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption(184), "", "", "", 0))
                .SelectedIndex = 0
            End With

            With cboTrendShow
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption(185), "", "", "", 0))
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption(186), "", "", "", 0))
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption(187), "", "", "", 0))
                .SelectedIndex = 0
            End With

            ' The chart is built only after the trend dates, grid and both trend combos hold their
            ' defaults.
            Call FillTrendsChart()

            grpeInfo.Expanded = False

            ' A missing setting gives False. IIf evaluates both branches, so OptionValue is read
            ' twice for each box.
            chkShowRaw.Checked = IIf(mySettings.OptionValue("SalesForecast_ShowRawMaterials") Is Nothing, False, mySettings.OptionValue("SalesForecast_ShowRawMaterials"))
            chkShowInspected.Checked = IIf(mySettings.OptionValue("SalesForecast_ShowInspected") Is Nothing, False, mySettings.OptionValue("SalesForecast_ShowInspected"))
            chkShowFinal.Checked = IIf(mySettings.OptionValue("SalesForecast_ShowFinal") Is Nothing, False, mySettings.OptionValue("SalesForecast_ShowFinal"))
            chkShowRef.Checked = IIf(mySettings.OptionValue("SalesForecast_ShowRef") Is Nothing, False, mySettings.OptionValue("SalesForecast_ShowRef"))
            chkShowPrices.Checked = IIf(mySettings.OptionValue("SalesForecast_ShowPrices") Is Nothing, False, mySettings.OptionValue("SalesForecast_ShowPrices"))
            chkShowUnits.Checked = IIf(mySettings.OptionValue("SalesForecast_ShowUnits") Is Nothing, False, mySettings.OptionValue("SalesForecast_ShowUnits"))
            chkCustomerSpecific.Checked = IIf(mySettings.OptionValue("SalesForecast_ShowCustomerSpecific") Is Nothing, False, mySettings.OptionValue("SalesForecast_ShowCustomerSpecific"))
            chkShowConfirmed.Checked = IIf(mySettings.OptionValue("SalesForecast_ShowConfirmed") Is Nothing, False, mySettings.OptionValue("SalesForecast_ShowConfirmed"))
            chkShowDispatchWeights.Checked = IIf(mySettings.OptionValue("SalesForecast_ShowDispatchWeights") Is Nothing, False, mySettings.OptionValue("SalesForecast_ShowDispatchWeights"))

            ' Writing every box back means each key exists after the first load. SaveNow then
            ' stores them together with any defaults set above.
            mySettings.OptionValue("SalesForecast_ShowRawMaterials") = chkShowRaw.Checked
            mySettings.OptionValue("SalesForecast_ShowInspected") = chkShowInspected.Checked
            mySettings.OptionValue("SalesForecast_ShowFinal") = chkShowFinal.Checked
            mySettings.OptionValue("SalesForecast_ShowRef") = chkShowRef.Checked
            mySettings.OptionValue("SalesForecast_ShowPrices") = chkShowPrices.Checked
            mySettings.OptionValue("SalesForecast_ShowUnits") = chkShowUnits.Checked
            mySettings.OptionValue("SalesForecast_ShowCustomerSpecific") = chkCustomerSpecific.Checked
            mySettings.OptionValue("SalesForecast_ShowConfirmed") = chkShowConfirmed.Checked
            mySettings.OptionValue("SalesForecast_ShowDispatchWeights") = chkShowDispatchWeights.Checked
            mySettings.SaveNow()

            blnIsLoading = False

        Catch ex As Exception
            ' The handler's name is passed to the log so the failure can be traced to form
            ' loading.
            ErrLog.WriteToErrLog(ex, "frmSalesForecast_Load", Common.eErrorLevel.Err, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Closing the form ends the screen; nothing is saved here.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class

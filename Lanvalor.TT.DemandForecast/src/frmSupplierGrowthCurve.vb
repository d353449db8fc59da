' Lets the user pick a stock code, a supplier and a date range, then shows the resulting demand
' figures as a grid and a growth-curve chart. Loading fills the two selection lists and defaults
' the dates to the current calendar year. The Fill button replaces the current user's rows in
' TEMP_Selected with the chosen stock code, runs APP_TEMP_SupplierDemandGC for that user, supplier
' and period, and reads the filtered results into the grid. RefreshChart then reads
' VW_TEMP_SupplierDemandGCGraph for the same user and plots crop duration and area planted by
' drill week. All steps share the connection PMdb.cnn and are keyed by gUserID, so the temp-table
' insert must come before the stored procedure, and both must come before either view is read.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid

Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.UserGlobals

Public Class frmSupplierGrowthCurve

    ''' <summary>
    ''' Errors here are logged rather than raised, so a failed list fill leaves the form open with
    ''' empty or partial selections.
    ''' </summary>
    Private Sub frmSupplierGrowthCurve_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' **************************************************************
        ' Procedure:        frmSupplierGrowthCurve_Load
        ' Description:      Loads initial values, and fills the selection lists
        ' **************************************************************

        Try

            ' initialise module
            InitialiseModule()

            FillStockCodeCombo(cboSelectStockCode, False, 1)
            FillSupplierCombo(cboSelectSupplier, False, 1)
            FormatGrid(flexGC, False, False, True)

            ' The default range is 1 January to 31 December of today's year.
            dtpFrom.Value = DateSerial(Year(Date.Today), 1, 1)
            dtpTo.Value = DateSerial(Date.Today.Year, 12, 31)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplierGrowthCurve_Load", eErrorLevel.High, "", False)

        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates both selections, rebuilds the temp data, fills the grid and then redraws the
    ''' chart. If either selection is missing, the sub leaves before the Try, so neither the grid
    ''' nor the chart is touched.
    ''' </summary>
    Private Sub btnFill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFill.Click

        Dim dtrSource As SqlDataReader
        Dim SupplierID As Integer

        ' gStockCodeID is a shared global and is set before the supplier is checked, so it changes
        ' even when the supplier check then fails.
        If cboSelectStockCode.SelectedIndex <> -1 Then
            gStockCodeID = cboSelectStockCode.ID
        Else
            MessageBox.Show(myCaptions.ReadCaption("MSG_0022"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cboSelectStockCode.Focus()
            Exit Sub
        End If

        If cboSelectSupplier.SelectedIndex <> -1 Then
            SupplierID = cboSelectSupplier.ID
        Else
            MessageBox.Show(myCaptions.ReadCaption("MSG_0022"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cboSelectSupplier.Focus()
            Exit Sub
        End If

        ' Starting from Nothing lets the Finally block tell whether the reader was ever opened.
        dtrSource = Nothing

        Try

            Hourglass(True)

            Dim strSQL As String
            Dim SQLInsert As String
            Dim SQLSelect As String
            Dim comm As SqlCommand

            ' clear the temp tables
            strSQL = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
            ' Only this user's rows are deleted, so other users' selections in the same table are
            ' left alone.
            comm = New SqlCommand(strSQL, PMdb.cnn)
            comm.Parameters.Add(New SqlParameter("@UserID", gUserID))
            comm.ExecuteNonQuery()

            ' first, add the selected stock code
            SQLInsert = "INSERT INTO TEMP_Selected (SelectedID, UserID) VALUES (@SelectedID, @UserID)"
            ' After the delete, this is the only TEMP_Selected row for the user when the stored
            ' procedure runs.
            comm = New SqlCommand(SQLInsert, PMdb.cnn)
            comm.Parameters.Add(New SqlParameter("@SelectedID", gStockCodeID))
            comm.Parameters.Add(New SqlParameter("@UserID", gUserID))
            comm.ExecuteNonQuery()

            ' load up the data
            comm = New SqlCommand
            With comm
                .CommandType = CommandType.StoredProcedure
                .Connection = PMdb.cnn
                .CommandText = "APP_TEMP_SupplierDemandGC"
                .Parameters.Add(New SqlParameter("@UserID", gUserID))
                .Parameters.Add(New SqlParameter("@SupplierID", SupplierID))
                .Parameters.Add(New SqlParameter("@DateFrom", dtpFrom.Value))
                ' EndOfDate is applied only to the upper bound; the From date is passed unchanged.
                .Parameters.Add(New SqlParameter("@DateTo", EndOfDate(dtpTo.Value)))
                .ExecuteNonQuery()
            End With
            comm = Nothing

            ' get the data
            SQLSelect = "SELECT * FROM VW_TEMP_SupplierDemandGC WHERE (UserID = @UserID) " & _
                        "AND (SupplierID = @SupplierID) " & _
                        "AND (StockCodeID = @StockCodeID) AND (QuantityReq > 0)"
            ' The view is filtered again by supplier and stock code, and rows whose QuantityReq is
            ' zero or below are dropped, so they never reach the grid.
            comm = New SqlCommand(SQLSelect, PMdb.cnn)
            comm.Parameters.Add(New SqlParameter("@UserID", gUserID))
            comm.Parameters.Add(New SqlParameter("@SupplierID", SupplierID))
            comm.Parameters.Add(New SqlParameter("@StockCodeID", gStockCodeID))
            dtrSource = comm.ExecuteReader

            With flexGC
                ' Redraw is turned off during the rebuild and turned back on in Finally, even if
                ' an error occurs.
                .Redraw = False

                ' The grid is emptied to zero rows, then given ten columns and a single header
                ' row.
                .Clear()
                .Rows.Count = 0

                .Cols.Count = 10
                .Rows.Add()
                .Rows.Fixed = 1

                ' PlantDate starts hidden and is shown only once a row carries a non-null
                ' PlantDate.
                .Cols(0).Name = "PlantDate"
                .Cols("PlantDate").Visible = False
                .Cols("PlantDate").DataType = GetType(System.DateTime)
                .Cols("PlantDate").Caption = myCaptions.ReadCaption(76)
                .Cols(1).Name = "DrillDate"
                .Cols("DrillDate").DataType = GetType(System.DateTime)
                .Cols("DrillDate").Caption = myCaptions.ReadCaption(77)
                .Cols(2).Name = "DrillWeek"
                .Cols("DrillWeek").Caption = myCaptions.ReadCaption(59)
                ' PlantDate, DrillDate and DrillWeek are fixed columns, so they stay in view when
                ' scrolling sideways.
                .Cols.Fixed = 3
                .Cols(3).Name = "DaysToHarvest"
                .Cols("DaysToHarvest").Caption = myCaptions.ReadDBCaption("CropDuration")
                .Cols(4).Name = "HarvestDate"
                .Cols("HarvestDate").DataType = GetType(System.DateTime)
                .Cols("HarvestDate").Caption = myCaptions.ReadCaption(79)
                .Cols(5).Name = "HarvestWeek"
                .Cols("HarvestWeek").Caption = myCaptions.ReadCaption(132)
                .Cols(6).Name = "QuantityReq"
                .Cols("QuantityReq").Caption = myCaptions.ReadCaption(127)
                .Cols(7).Name = "AreaReq"
                .Cols("AreaReq").Caption = myCaptions.ReadCaption(128)
                .Cols(8).Name = "MetresReq"
                .Cols("MetresReq").Caption = myCaptions.ReadCaption(129)
                .Cols(9).Name = "PlantsReq"
                .Cols("PlantsReq").Caption = myCaptions.ReadCaption(130)

                If dtrSource.HasRows Then
                    Do While dtrSource.Read
                        ' As soon as one row has a plant date, the column becomes visible and the
                        ' DrillDate header switches to caption 78, and it stays that way for the
                        ' rest of the load.
                        If Not IsNull(dtrSource("PlantDate")) Then
                            .Cols("PlantDate").Visible = True
                            .SetData(0, "DrillDate", myCaptions.ReadCaption(78))
                        End If
                        With .Rows.Add
                            .Item("PlantDate") = dtrSource("PlantDate")
                            .Item("DrillDate") = dtrSource("DrillDate")
                            .Item("DrillWeek") = dtrSource("DrillWeek")
                            .Item("DaysToHarvest") = dtrSource("DaysToHarvest")
                            .Item("HarvestDate") = dtrSource("HarvestDate")
                            .Item("HarvestWeek") = dtrSource("HarvestWeek")
                            ' Nulls become 0 and the value is stored as formatted text with 2, 4,
                            ' 0 and 0 decimals for these four columns; for example, an AreaReq of
                            ' 0.5 is shown as 0.5000.
                            .Item("QuantityReq") = FormatNumber(NullToZero(dtrSource("QuantityReq"), 0), 2)
                            .Item("AreaReq") = FormatNumber(NullToZero(dtrSource("AreaReq"), 0), 4)
                            .Item("MetresReq") = FormatNumber(NullToZero(dtrSource("MetresReq"), 0), 0)
                            .Item("PlantsReq") = FormatNumber(NullToZero(dtrSource("PlantsReq"), 0), 0)
                        End With
                    Loop
                End If

                .AutoSizeCols()

            End With
            ' Closing the reader here frees the connection before RefreshChart opens its own
            ' reader on PMdb.cnn.
            dtrSource.Close()

        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmSupplierGrowthCurve btnFill_Click SqlException", eErrorLevel.High, "", False)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplierGrowthCurve btnFill_Click", eErrorLevel.Medium, "", False)

        Finally

            ' The reader is closed here if an exception skipped the normal close.
            If Not dtrSource Is Nothing Then
                If Not dtrSource.IsClosed Then
                    dtrSource.Close()
                End If
            End If

            flexGC.Redraw = True
            Hourglass(False)
            ' The chart is refreshed even when filling the grid failed, so it shows whatever the
            ' graph view returns for this user.
            RefreshChart()

        End Try

    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' PrintDialogUsage is set before PrintChart, so a print dialog is shown before printing.
        With chartGC
            .PrintDialogUsage = True
            .PrintChart(CType(1, C1.Win.C1Chart.PrintScaleEnum))
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the chart from scratch using the graph view for the current user. Print is enabled
    ''' only when that view returns rows.
    ''' </summary>
    Private Sub RefreshChart()

        Dim intMax As Integer
        Dim fltMin As Single
        Dim fltMax As Single
        Dim fltSupMin As Single
        Dim fltSupMax As Single
        Dim dtrChart As SqlDataReader

        ' Print stays disabled unless at least one chart row is read.
        Hourglass(True)
        btnPrint.Enabled = False
        dtrChart = Nothing

        Try

            Dim PlantedSeries As C1.Win.C1Chart.ChartDataSeries = Nothing
            Dim HarvestedSeries As C1.Win.C1Chart.ChartDataSeries = Nothing
            Dim AxisX As C1.Win.C1Chart.Axis
            Dim AxisY As C1.Win.C1Chart.Axis
            Dim AxisY2 As C1.Win.C1Chart.Axis

            With chartGC

                ' HACK: Setting Repaint to false allows chart construction to occur
                ' in batch. This does not work when setting the underlying
                ' Properties.Repaint to false.
                .Repaint = False


                ' Reset discards the previous series and settings, so every refresh starts from
                ' defaults.
                .Reset()

                ' General Chart Properties
                .BackColor = System.Drawing.Color.White
                .ChartArea.PlotArea.Boxed = True
                .Header.Text = "Growth Curve for " & cboSelectStockCode.Text & " at " & cboSelectSupplier.Text
                .Header.Style.Font = New System.Drawing.Font("Verdana", 10, FontStyle.Bold Or FontStyle.Underline)
                .Footer.Visible = False

                ' Axes
                AxisX = .ChartArea.AxisX
                ' The X axis covers weeks 1 to 53. The Y and Y2 ranges set here are placeholders
                ' that are replaced when data is found.
                AxisX.Min = 1
                AxisX.Max = 53
                AxisX.Text = myCaptions.ReadCaption(121)
                AxisY = .ChartArea.AxisY
                AxisY.Min = 0
                AxisY.Max = 360
                AxisY.Text = myCaptions.ReadDBCaption("CropDuration")
                AxisY.GridMajor.Visible = True
                AxisY2 = .ChartArea.AxisY2
                AxisY2.Min = 0
                AxisY2.Max = 100
                AxisY2.Text = myCaptions.ReadCaption(123)

                ' Change the source of data for the chart
                ' Points need to be set using series.X[x], series.Y[y], etc

                .ChartGroups(0).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.XYPlot

                PlantedSeries = .ChartGroups(0).ChartData.SeriesList.AddNewSeries
                ' The arrays have AxisX.Max + 1 entries and are indexed directly by DrillWeek. Weeks
                ' with no row keep the default value.
                PlantedSeries.X.Length = CInt(AxisX.Max) + 1
                PlantedSeries.Y.Length = CInt(AxisX.Max) + 1
                PlantedSeries.LineStyle.Color = System.Drawing.Color.Blue

                ' Area planted is drawn as bars in the second chart group, against AxisY2.
                .ChartGroups(1).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Bar

                HarvestedSeries = .ChartGroups(1).ChartData.SeriesList.AddNewSeries
                HarvestedSeries.X.Length = CInt(AxisX.Max) + 1
                HarvestedSeries.Y.Length = CInt(AxisX.Max) + 1
                HarvestedSeries.LineStyle.Color = System.Drawing.Color.Yellow

                ' have to retrieve values from the database
                Dim strSQL As String = "SELECT * FROM VW_TEMP_SupplierDemandGCGraph WHERE " & _
                                       "(UserID = @UserID)"
                Dim comm As SqlCommand = New SqlCommand(strSQL, PMdb.cnn)
                comm.Parameters.Add(New SqlParameter("@UserID", gUserID))
                dtrChart = comm.ExecuteReader

                Dim intLoop As Integer = 0

                If dtrChart.HasRows Then
                    btnPrint.Enabled = True
                    Do While dtrChart.Read
                        ' DrillWeek is used directly as the array index, so it must lie between 0
                        ' and 53. If two rows share a week, the later row overwrites the earlier
                        ' one.
                        intLoop = CInt(dtrChart("DrillWeek"))
                        PlantedSeries.X(intLoop) = intLoop
                        PlantedSeries.Y(intLoop) = NullToZero(dtrChart("CropDuration"), 0)
                        ' Zero marks fltMin as not yet set, so only positive durations count
                        ' towards the minimum; for durations 0, 70 and 55, fltMin ends at 55 and
                        ' intMax at 70.
                        If PlantedSeries.Y(intLoop) > 0 Then
                            If fltMin = 0 Then
                                fltMin = CSng(PlantedSeries.Y(intLoop))
                            ElseIf PlantedSeries.Y(intLoop) < fltMin Then
                                fltMin = CSng(PlantedSeries.Y(intLoop))
                            End If
                        End If
                        If PlantedSeries.Y(intLoop) > intMax Then
                            intMax = CInt(PlantedSeries.Y(intLoop))
                        End If
                        HarvestedSeries.X(intLoop) = intLoop
                        Dim fltArea As Single = NullToZero(dtrChart("AreaPlanted"), 0)
                        HarvestedSeries.Y(intLoop) = fltArea
                        ' The smallest positive area planted and the largest area planted are
                        ' tracked in the same way as the crop-duration bounds.
                        If fltArea > 0 Then
                            If fltSupMin = 0 Then
                                fltSupMin = fltArea
                            ElseIf fltArea < fltSupMin Then
                                fltSupMin = fltArea
                            End If
                        End If
                        If fltArea > fltSupMax Then
                            fltSupMax = fltArea
                        End If
                    Loop
                    ' Each axis gets a margin around the data; with fltMin 55 and intMax 70, AxisY
                    ' runs from 50 to 75, and a fltMin below 5 starts the axis at 0. With areas
                    ' from 2 to 10, AxisY2 runs from 1.9 to 10.5.
                    AxisY.Min = IIf(fltMin < 5, 0, fltMin - 5)
                    AxisY.Max = intMax + 5
                    AxisY2.Min = IIf(fltSupMin <= 0, 0, fltSupMin - fltSupMin * 0.05)
                    AxisY2.Max = fltSupMax + (fltSupMax * 0.05)
                Else
                    ' With no rows, the chart is reset again and Print stays disabled.
                    .Reset()
                End If

                dtrChart.Close()

                .Repaint = True
            End With

            ' After a successful build, the chart tab is brought to the front.
            tbcGC.SelectedTab = tpgChart


        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmSupplierGrowthCurve RefreshChart SqlException", eErrorLevel.High, "", False)
            Exit Sub

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplierGrowthCurve RefreshChart", eErrorLevel.Medium, "", False)
            Exit Sub

        Finally

            ' Whatever path is taken, the reader is closed here if still open and the hourglass is
            ' cleared.
            If Not dtrChart Is Nothing Then
                If Not dtrChart.IsClosed Then
                    dtrChart.Close()
                End If
            End If

            Hourglass(False)

        End Try


    End Sub

End Class

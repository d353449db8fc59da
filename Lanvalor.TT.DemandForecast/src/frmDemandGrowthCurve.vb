' Builds a demand growth curve for one stock code in one region, showing it as a grid and a chart.
' Form load sets the start date to 1 January of the current year and fills the two selection
' combos. The Fill button stores both selections in per-user temp tables and runs a stored
' procedure that writes per-user rows to TEMP_DemandGC. It then loads those rows into the grid
' and, from its Finally block, calls RefreshChart, which reads the matching per-user view to plot
' days and yield by drill week. Every query filters on the global gUserID, so the chart shows
' whatever the last fill left for this user, even when that fill failed.
Imports System.Windows.Forms
Imports Lanvalor.TT.Common

Public Class frmDemandGrowthCurve

    Private Sub frmDemandGrowthCurve_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set up the environment
        InitialiseModule()
        dtpStart.Value = DateSerial(Now.Year, 1, 1)
        FillCombos()
        GridFunctions.FormatGrid(flexGC, False, False, True)
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Me.Close()
    End Sub

    ''' <summary>
    ''' Region items carry the region name as display text and RegionID as the value that
    ''' btnFill_Click later reads back through the combo's ID.
    ''' </summary>
    Private Sub FillCombos()
        ' Summary.  Fill the Stock Code and Region combos
        '             called from Form Load.
        SystemFunctions.FillStockCodeCombo(Me.cboSelectStockCode, False, 1)

        Dim cmd As SqlClient.SqlCommand
        Dim rdr As SqlClient.SqlDataReader = Nothing
        Dim sSQL As String
        Dim cboRow As RentaRio.FlatComboBoxItem

        Try
            SystemFunctions.Hourglass(True)

            ' NOTE USES COMBO
            sSQL = "SELECT RegionID, RegionName FROM PM_Region" &
                   " WHERE (RecordStatus < 201" &
                       " AND Hide = 0)" &
                   " ORDER BY RegionName"
            cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
            rdr = cmd.ExecuteReader

            With Me.cboSelectRegion
                .Items.Clear()
                ' With no matching regions the combo stays empty, so btnFill_Click will always
                ' stop at the region check.
                If rdr.HasRows Then
                    Do While rdr.Read
                        cboRow = New RentaRio.FlatComboBoxItem(rdr.Item("RegionName"), _
                                                             "", "", "", rdr.Item("RegionID"))
                        .Items.Add(cboRow)
                    Loop
                End If
            End With

            rdr.Close()

        Catch excep As SqlClient.SqlException
            Call ErrLog.WriteToErrLog(excep, "frmDemandGrowthCurve FillCombos SqlException", eErrorLevel.high, "", False)
        Catch excep As Exception
            Call ErrLog.WriteToErrLog(excep, "frmDemandGrowthCurve FillCombos", eErrorLevel.high, "", False)
        Finally
            ' Closes a reader left open when an exception skipped the Close in the Try, and always
            ' clears the hourglass.
            If Not rdr Is Nothing Then
                If Not rdr.IsClosed Then rdr.Close()
            End If
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

    Private Sub btnFill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFill.Click

        Dim rdr As SqlClient.SqlDataReader
        Dim sSQL As String
        Dim sSQL2 As String
        Dim cmd As SqlClient.SqlCommand
        Dim rw As C1.Win.C1FlexGrid.Row
        Dim regionId As Int32

        ' Both combos must have a selection before any database work starts, and both failures
        ' show the same message. The global gStockCodeID is updated before the region is checked,
        ' so it changes even when the fill is refused.
        If cboSelectStockCode.SelectedIndex <> -1 Then
            gStockCodeID = cboSelectStockCode.ID
        Else
            MessageBox.Show(myCaptions.ReadCaption("MSG_0022"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cboSelectStockCode.Focus()
            Exit Sub
        End If
        If cboSelectRegion.SelectedIndex <> -1 Then
            regionId = cboSelectRegion.ID
        Else
            MessageBox.Show(myCaptions.ReadCaption("MSG_0022"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cboSelectRegion.Focus()
            Exit Sub
        End If

        rdr = Nothing

        Try
            SystemFunctions.Hourglass(True)

            ' Save the StockCodeID and RegionID in TEMP_Selected and TEMP_SelectedNodes
            sSQL = "DELETE FROM TEMP_Selected WHERE (UserID = " & gUserID & ")"
            cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
            cmd.ExecuteNonQuery()
            sSQL2 = "INSERT INTO TEMP_Selected " & _
                 "(SelectedID, UserID) " & _
                 "VALUES (" & gStockCodeID & ", " & gUserID & ")"
            cmd = New SqlClient.SqlCommand(sSQL2, PMdb.cnn)
            cmd.ExecuteNonQuery()
            sSQL = "DELETE FROM TEMP_SelectedNodes WHERE (UserID = " & gUserID & ")"
            cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
            cmd.ExecuteNonQuery()
            sSQL2 = "INSERT INTO TEMP_SelectedNodes " & _
                   "(SelectedID, UserID) " & _
                   "VALUES (" & regionId & ", " & gUserID & ")"
            cmd = New SqlClient.SqlCommand(sSQL2, PMdb.cnn)
            cmd.ExecuteNonQuery()

            ' EXECUTE STORED PROCEDURE TO FILL TEMP_DemandGC TABLE
            cmd = New SqlClient.SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "APP_TEMP_DemandGC"
                .Parameters.AddWithValue("@UserID", gUserID)
                .Parameters.AddWithValue("@DateFrom", SystemFunctions.GetWeekStartDate(Me.dtpStart.Value))
                ' The range ends six days after the start of the week that holds the date one year
                ' after the chosen start, so the final week is included in full.
                .Parameters.AddWithValue("@DateTo", (SystemFunctions.GetWeekStartDate(Me.dtpStart.Value.AddYears(1)).AddDays(6)))
                ' Raises the timeout to at least 90 seconds but never lowers a longer one already
                ' set.
                If .CommandTimeout < 90 Then .CommandTimeout = 90
                .ExecuteNonQuery()
            End With

            ' Rows without a DrillDate are skipped, and the left join keeps rows whose UnitID has
            ' no match in APP_Unit.
            sSQL = "SELECT TEMP_DemandGC.*, APP_Unit.UnitName" &
                   " FROM TEMP_DemandGC" &
                       " LEFT OUTER JOIN APP_Unit ON TEMP_DemandGC.UnitID = APP_Unit.UnitID" &
                   " WHERE (TEMP_DemandGC.UserID = " & gUserID & ")" &
                       " AND (TEMP_DemandGC.DrillDate IS NOT NULL)" &
                   " ORDER BY TEMP_DemandGC.DrillDate"
            cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
            rdr = cmd.ExecuteReader

            ' BUILD THE GRID LAYOUT ROW BY ROW

            With Me.flexGC
                ' Redraw is turned off while rows are built and turned back on in the Finally
                ' block, so it is restored even after an error.
                .Redraw = False
                .Clear()
                ' Zeroing the row count and adding one row that is then made fixed leaves a single
                ' header row above the data.
                .Rows.Count = 0
                .Cols.Count = 11
                .Rows.Add()
                .Rows.Fixed = 1

                ' set up the grid 'columns'
                ' PLANTED DATE [0]  (not always used)
                .Cols(0).Name = "PlantDate"
                ' PlantDate starts hidden on every fill and is shown only if some row has a plant
                ' date.
                .Cols("PlantDate").Visible = False
                .Cols("PlantDate").DataType = Type.GetType("System.DateTime")
                .Cols("PlantDate").Caption = myCaptions.ReadCaption(76)
                ' DRILLED DATE [1]
                .Cols(1).Name = "DrillDate"
                .Cols("DrillDate").DataType = Type.GetType("System.DateTime")
                .Cols("DrillDate").Caption = myCaptions.ReadCaption(77)
                ' DRILLED WEEK [2]
                .Cols(2).Name = "DrillWeek"
                .Cols("DrillWeek").Caption = myCaptions.ReadCaption(59)
                ' NO. OF DAYS [3]
                .Cols.Fixed = 3
                .Cols(3).Name = "DaysToHarvest"
                .Cols("DaysToHarvest").Caption = myCaptions.ReadDBCaption("CropDuration")
                ' HARVESTED DATE [4]
                .Cols(4).Name = "HarvestDate"
                .Cols("HarvestDate").DataType = Type.GetType("System.DateTime")
                .Cols("HarvestDate").Caption = myCaptions.ReadCaption(79)
                ' HARVEST WEEK [5]
                .Cols(5).Name = "HarvestWeek"
                .Cols("HarvestWeek").Caption = myCaptions.ReadCaption(132)
                ' PERIOD [6]
                .Cols(6).Name = "HarvestPer"
                .Cols("HarvestPer").Caption = myCaptions.ReadDBCaption("HarvestPer")
                ' YIELD PER UNIT [7]
                .Cols(7).Name = "YieldPerUnit"
                .Cols("YieldPerUnit").Caption = myCaptions.ReadDBCaption("YieldPerUnit")
                ' WASTE PER UNIT [8]
                .Cols(8).Name = "WastePer"
                .Cols("WastePer").Caption = myCaptions.ReadDBCaption("WastePer")
                ' DEFAULT UNIT YIELD [9]
                .Cols(9).Name = "DefaultYield"
                .Cols("DefaultYield").Caption = myCaptions.ReadDBCaption("DefaultYield")
                ' HARVEST DURATION  [10]
                .Cols(10).Name = "HarvestDuration"
                .Cols("HarvestDuration").Caption = myCaptions.ReadDBCaption("HarvestDuration")

                If rdr.HasRows Then
                    Do While rdr.Read
                        ' Once any row has a plant date, the PlantDate column is shown and the
                        ' header of column 1 is given a different caption. Both changes last until
                        ' the next fill rebuilds the columns.
                        If Not SystemFunctions.IsNull(rdr.Item("PlantDate")) Then
                            .Cols(0).Visible = True
                            .SetData(0, 1, myCaptions.ReadCaption(78))
                        End If
                        rw = .Rows.Add
                        rw("PlantDate") = rdr.Item("PlantDate")
                        rw("DrillDate") = rdr.Item("DrillDate")
                        rw("DrillWeek") = rdr.Item("DrillWeek")
                        rw("DaysToHarvest") = rdr.Item("DaysToHarvest")
                        rw("HarvestDate") = rdr.Item("HarvestDate")
                        rw("HarvestWeek") = rdr.Item("HarvestWeek")
                        rw("HarvestPer") = rdr.Item("HarvestPer")
                        ' Yield is shown to two decimals followed by a slash and the unit name.
                        ' For example, 12.5 with a unit named kg shows as 12.50/kg, and a null
                        ' yield shows as 0.00.
                        rw("YieldPerUnit") = FormatNumber(SystemFunctions.NullToZero(rdr.Item("YieldPerUnit"), 0.0F), 2) & "/" & rdr.Item("UnitName")
                        rw("WastePer") = rdr.Item("WastePer")
                        rw("DefaultYield") = FormatNumber(rdr.Item("DefaultYield"), 0)
                        rw("HarvestDuration") = rdr.Item("HarvestDuration")
                    Loop
                End If
                .AutoSizeCols()
            End With

            rdr.Close()

        Catch excep As SqlClient.SqlException
            Call ErrLog.WriteToErrLog(excep, "frmDemandGrowthCurve btnFill_Click SqlException", eErrorLevel.medium, "", False)
        Catch excep As Exception
            Call ErrLog.WriteToErrLog(excep, "frmDemandGrowthCurve btnFill_Click", eErrorLevel.high, "", False)
        Finally
            If Not rdr Is Nothing Then
                If Not rdr.IsClosed Then
                    rdr.Close()
                End If
            End If
            flexGC.Redraw = True
            SystemFunctions.Hourglass(False)
            ' Called from Finally so the chart is rebuilt after every fill attempt, including one
            ' that raised an error.
            Call RefreshChart()
        End Try

    End Sub

    Private Sub RefreshChart()

        Call SystemFunctions.Hourglass(True)
        ' Print stays disabled unless the query below returns rows.
        btnPrint.Enabled = False

        Dim rdr As SqlClient.SqlDataReader = Nothing
        Dim sngLongest As Single
        Dim sngShortest As Single


        Try
            Dim cs As C1.Win.C1Chart.ChartDataSeries = Nothing
            Dim cs2 As C1.Win.C1Chart.ChartDataSeries = Nothing

            With Me.chartGC
                .Repaint = False
                ' Reset discards the previous series and axis settings, so the two series added
                ' below are the only ones plotted.
                .Reset()

                .BackColor = Color.White
                .ChartArea.PlotArea.Boxed = True

                .Header.Text = "Growth Curve for " & Me.cboSelectStockCode.Text & " in " & Me.cboSelectRegion.Text
                .Header.Style.Font = New Font("Verdana", 10, FontStyle.Bold Or FontStyle.Underline)

                .Footer.Visible = False

                With .ChartArea.AxisX
                    .Min = 1
                    .Max = 53
                    .Text = myCaptions.ReadCaption(121)
                End With

                With .ChartArea.AxisY
                    .Min = 0
                    .Max = 360
                    .Text = myCaptions.ReadDBCaption("CropDuration")
                    .GridMajor.Visible = True
                End With

                With .ChartArea.AxisY2
                    .Min = 0
                    .Max = 100000
                    .Text = myCaptions.ReadDBCaption("DefaultYield")
                End With

                ' In the candle group, Y and Y2 both take the maximum days and Y1 and Y3 both take
                ' the minimum days. Each week's candle therefore spans from the shortest to the
                ' longest crop duration.
                .ChartGroups(0).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Candle
                cs = .ChartGroups(0).ChartData.SeriesList.AddNewSeries
                With cs
                    ' Every array is sized one past AxisX.Max (54) and indexed directly by DrillWeek.
                    ' Weeks with no row keep their default values.
                    .X.Length = CInt(Me.chartGC.ChartArea.AxisX.Max) + 1
                    .Y.Length = CInt(Me.chartGC.ChartArea.AxisX.Max) + 1
                    .Y1.Length = CInt(Me.chartGC.ChartArea.AxisX.Max) + 1
                    .Y2.Length = CInt(Me.chartGC.ChartArea.AxisX.Max) + 1
                    .Y3.Length = CInt(Me.chartGC.ChartArea.AxisX.Max) + 1
                    .LineStyle.Color = Color.Blue
                End With

                .ChartGroups(1).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Bar
                cs2 = .ChartGroups(1).ChartData.SeriesList.AddNewSeries
                With cs2
                    .X.Length = CInt(Me.chartGC.ChartArea.AxisX.Max) + 1
                    .Y.Length = CInt(Me.chartGC.ChartArea.AxisX.Max) + 1
                    .LineStyle.Color = Color.Yellow
                End With

                Dim sSQL As String = "SELECT * FROM VW_TEMP_DemandGC WHERE (UserID = " & gUserID & ")"
                Dim cmd As New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                rdr = cmd.ExecuteReader

                Dim iRow As Integer = 0
                Dim iMax As Integer = 0
                Dim iMin As Integer = 0

                If rdr.HasRows Then
                    btnPrint.Enabled = True
                    Do While rdr.Read
                        ' DrillWeek is used directly as the array index, so it must be within 0 to
                        ' 53. A larger value raises an exception, which the general handler logs,
                        ' and the rest of the chart is not drawn.
                        iRow = rdr.Item("DrillWeek")
                        cs.X(iRow) = iRow
                        cs.Y(iRow) = SystemFunctions.NullToZero(rdr.Item("MaxDays"), 0.0F)
                        cs.Y1(iRow) = SystemFunctions.NullToZero(rdr.Item("MinDays"), 0.0F)

                        ' Zero minimums are ignored so weeks with no duration do not pull the axis
                        ' down. The first positive value seeds iMin, and later ones replace it
                        ' only when smaller.
                        If cs.Y1(iRow) > 0 Then
                            If iMin = 0 Then
                                iMin = cs.Y1(iRow)
                            ElseIf cs.Y1(iRow) < iMin Then
                                iMin = cs.Y1(iRow)
                            End If
                        End If

                        If cs.Y(iRow) > iMax Then
                            iMax = cs.Y(iRow)
                        End If

                        cs.Y2(iRow) = cs.Y(iRow)
                        cs.Y3(iRow) = cs.Y1(iRow)

                        cs2.X(iRow) = iRow
                        Dim sngYield As Single = SystemFunctions.NullToZero(rdr.Item("AvgYield"), 0.0F)
                        cs2.Y(iRow) = sngYield
                        ' Smallest and largest average yields follow the same rule as the days,
                        ' with zero yields left out of the smallest.
                        If sngYield > 0 Then
                            If sngShortest = 0 Then
                                sngShortest = sngYield
                            ElseIf sngYield < sngShortest Then
                                sngShortest = sngYield
                            End If
                        End If
                        If sngYield > sngLongest Then
                            sngLongest = sngYield
                        End If
                    Loop

                    ' The days axis gets a margin of 5 on each side, with a floor of 0. For
                    ' example, minimums of 40, 35 and 0 give iMin 35 and an axis from 30; a
                    ' largest maximum of 90 gives a top of 95.
                    .ChartArea.AxisY.Min = IIf(iMin < 5, 0, iMin - 5)
                    .ChartArea.AxisY.Max = iMax + 5

                    ' The yield axis gets a 5% margin on each side. For example, yields from 2000
                    ' to 8000 give an axis from 1900 to 8400.
                    .ChartArea.AxisY2.Min = IIf(sngShortest <= 0, 0, sngShortest - (sngShortest * 0.05))
                    .ChartArea.AxisY2.Max = sngLongest + (sngLongest * 0.05)

                Else
                    ' With no rows the chart is reset again, which clears the series and axes set
                    ' up above and leaves a blank chart.
                    .Reset()
                End If

                rdr.Close()
                .Repaint = True
            End With

            ' The chart tab is brought forward only when the chart was built without an exception.
            Me.tbcGC.SelectedTab = Me.tpgChart

        Catch excep As SqlClient.SqlException
            Call ErrLog.WriteToErrLog(excep, "frmDemandGrowthCurve RefreshChart SqlException", eErrorLevel.medium, "", False)
        Catch excep As Exception
            Call ErrLog.WriteToErrLog(excep, "frmDemandGrowthCurve RefreshChart", eErrorLevel.high, "", False)
        Finally
            If Not rdr Is Nothing Then
                If Not rdr.IsClosed Then
                    rdr.Close()
                End If
            End If
            SystemFunctions.Hourglass(False)
        End Try

    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        With chartGC
            ' Shows the print dialog first, then prints the chart scaled to fit the page.
            .PrintDialogUsage = True
            .PrintChart(C1.Win.C1Chart.PrintScaleEnum.ScaleToFit)
        End With

    End Sub
End Class

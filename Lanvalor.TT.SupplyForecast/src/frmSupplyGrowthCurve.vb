' Shows a growth curve for one stock code in one region. The fill button checks both combo
' selections, runs the QRY_SupplyForecastGC stored procedure into the grid, and then calls
' RefreshChart, which runs the same procedure again to draw the chart. The fill pass picks which
' yield column the chart uses and stores it, with the region, in form fields. The stock code goes
' into the shared SystemGlobals.gStockCodeID. RefreshChart reads all three, so it only gives a
' meaningful chart after a fill. Each drill week is drawn as a candle for crop duration on the
' left axis and a yield bar scaled by the second axis.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemFunctions

Public Class frmSupplyGrowthCurve

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Form Variable Definitions "
    ''' <summary>
    ''' Region chosen at the last fill. RefreshChart passes it to the stored procedure, so it stays
    ''' 0 until a fill has passed validation.
    ''' </summary>
    Private intRegionID As Integer
    ''' <summary>
    ''' Name of the result column used for the yield bars and the second axis caption. btnFill_Click
    ''' sets it to DefaultYield, YieldPerUnit or HarvestPer, and RefreshChart reads it.
    ''' </summary>
    Private YieldFieldName As String
#End Region

#Region " Form Event Handlers"

    'Used to initialise the form, fill the combos, initialize variables, etc
    Private Sub frmSupplyGrowthCurve_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' Both catches below swallow the exception, so the Hourglass(False) after the Try is
            ' still reached when loading fails.
            SystemFunctions.Hourglass(True)

            Call InitialiseModule()

            Call FillStockCodeCombo(Me.cboSelectStockCode, False, 1)

            ' Only regions with RecordStatus below 201 that are not hidden are offered, sorted by
            ' name.
            Dim sSQL As String = "SELECT RegionID, RegionName FROM PM_Region WHERE (RecordStatus < 201 AND Hide = 0) ORDER BY RegionName"
            Call FillComboSQL(Me.cboSelectRegion, sSQL, False, 0)

            Call GridFunctions.FormatGrid(Me.flexGC, False, False, True)

        Catch sqlEx As SqlException

            SystemGlobals.ErrLog.WriteToErrLog(sqlEx, "frmSupplyGrowthCurve_Load SqlException", eErrorLevel.medium)

        Catch ex As Exception

            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmSupplyGrowthCurve_Load", eErrorLevel.medium)

        End Try

        SystemFunctions.Hourglass(False)

    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

    Private Sub btnFill_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFill.Click

        'Check the user has selected a Stockcode from the drop down to compare
        If Me.cboSelectStockCode.SelectedIndex <> -1 Then
            ' The stock code is kept in the shared global, not a form field; RefreshChart reads it
            ' from there when it reruns the query.
            SystemGlobals.gStockCodeID = Me.cboSelectStockCode.ID
        Else
            ' The same caption is shown for a missing stock code or a missing region. Focus moves
            ' to the empty combo and no query runs.
            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.cboSelectStockCode.Focus()
            Exit Sub
        End If

        'Check the user has selected a Region from the drop down to compare
        If Me.cboSelectRegion.SelectedIndex <> -1 Then
            intRegionID = Me.cboSelectRegion.ID
        Else
            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.cboSelectRegion.Focus()
            Exit Sub
        End If

        Dim reader As SqlDataReader = Nothing

        Try

            SystemFunctions.Hourglass(True)

            Dim cmd As New SqlCommand

            With cmd
                .Connection = SystemGlobals.PMdb.cnn

                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_SupplyForecastGC"
                .Parameters.AddWithValue("@StockCodeID", SystemGlobals.gStockCodeID)
                .Parameters.AddWithValue("@RegionID", intRegionID)
                .Parameters.AddWithValue("@UserID", UserGlobals.gUserID)

                reader = .ExecuteReader
            End With

            With flexGC
                .Redraw = False
                .Clear()
                'the following 4 lines are required as the header columns dont clear properly
                .Rows.Count = 0
                ' One grid column per result field. Row 0 becomes the fixed caption row, and
                ' column 0 is fixed, so the first field shows as a row header.
                .Cols.Count = reader.FieldCount
                .Rows.Add()
                .Rows.Fixed = 1
                .Cols.Fixed = 1

                Dim intCol As Integer
                For intCol = 0 To reader.FieldCount - 1
                    .Cols(intCol).Name = reader.GetName(intCol)
                    ' The column Name keeps the raw field name, while the visible header is the
                    ' translated caption.
                    .Item(0, intCol) = SystemGlobals.myCaptions.ReadDBCaption(reader.GetName(intCol))
                Next

                'Now we have to try and work out what trend graph to display - given that there may be up to 3 potential sources of Yield data.  We have to loop through the table
                'and see which datasource is populated with data
                Dim sngMaxValue As Single = 0 'We will need this later on
                Dim sngMaxYieldPerUnit As Single = 0
                Dim sngMaxHarvestPer As Single = 0

                ' While copying rows, the largest value of each of the three possible yield
                ' columns is tracked, so the chart can use the first source that holds data.
                If reader.HasRows Then

                    Do While reader.Read

                        Dim row As C1.Win.C1FlexGrid.Row = .Rows.Add

                        For intCol = 0 To reader.FieldCount - 1 'Note that there is no row header for the Column names
                            row(intCol) = reader.Item(intCol)

                            Select Case reader.GetName(intCol)
                                Case "DefaultYield"
                                    ' NullToZero turns nulls into 0 for the comparison. Since each
                                    ' maximum starts at 0, nulls, zeros and negatives never raise
                                    ' it.
                                    If NullToZero(reader.Item(intCol), 0) > sngMaxValue Then
                                        sngMaxValue = reader.Item(intCol)
                                    End If
                                Case "YieldPerUnit"
                                    If NullToZero(reader.Item(intCol), 0) > sngMaxYieldPerUnit Then
                                        sngMaxYieldPerUnit = reader.Item(intCol)
                                    End If
                                Case "HarvestPer"
                                    If NullToZero(reader.Item(intCol), 0) > sngMaxHarvestPer Then
                                        sngMaxHarvestPer = reader.Item(intCol)
                                    End If
                            End Select

                        Next

                    Loop

                End If

                .AutoSizeCols()
                ' DefaultYield wins whenever any of its values is positive. Otherwise YieldPerUnit
                ' is used if positive, then HarvestPer. For example, all DefaultYield null and a
                ' YieldPerUnit maximum of 12 selects YieldPerUnit. If none are positive,
                ' DefaultYield is kept.
                YieldFieldName = "DefaultYield"

                If sngMaxValue = 0 Then
                    If sngMaxYieldPerUnit > 0 Then
                        YieldFieldName = "YieldPerUnit"
                    ElseIf sngMaxHarvestPer > 0 Then
                        YieldFieldName = "HarvestPer"
                    End If
                End If

            End With

            ' The reader is closed before RefreshChart reruns the procedure on the same
            ' SystemGlobals.PMdb.cnn connection, because a connection cannot serve a second reader
            ' while one is open.
            reader.Close()

        Catch sqlEx As SqlException

            SystemGlobals.ErrLog.WriteToErrLog(sqlEx, "frmSupplyGrowthCurve btnFill_Click SqlException", eErrorLevel.high)

        Catch ex As Exception

            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmSupplyGrowthCurve btnFill_Click", eErrorLevel.medium)

        Finally

            ' On an error path the reader may still be open, and it must be closed here before
            ' RefreshChart opens its own reader on the same connection.
            If reader IsNot Nothing Then
                If Not reader.IsClosed Then
                    reader.Close()
                End If
            End If

            flexGC.Redraw = True

            SystemFunctions.Hourglass(False)

            ' The chart is rebuilt even when the grid query failed or returned no rows;
            ' RefreshChart then works from its own query result.
            Call RefreshChart()

        End Try

    End Sub

    Private Sub RefreshChart()

        SystemFunctions.Hourglass(True)
        ' Printing stays off unless the query below returns at least one row.
        btnPrint.Enabled = False

        Dim reader As SqlDataReader = Nothing

        Try

            Dim serie1 As C1.Win.C1Chart.ChartDataSeries = Nothing
            Dim serie2 As C1.Win.C1Chart.ChartDataSeries = Nothing

            With Me.chartGC

                'We do not want to trigger the Repaint function each time we set a property
                .Repaint = False


                ' Reset drops the series and settings of the previous fill, so repeated fills do
                ' not stack extra series.
                .Reset()
                .BackColor = System.Drawing.Color.White
                .ChartArea.PlotArea.Boxed = True

                'Set the Header fonts, captions, etc
                .Header.Text = "Growth Curve for " & cboSelectStockCode.Text & " in " & cboSelectRegion.Text
                .Header.Style.Font = New Font("Verdana", 10, FontStyle.Bold Or FontStyle.Underline)

                'We do not need a footer
                .Footer.Visible = False

                'Now fix the axes properties
                Dim axisX As C1.Win.C1Chart.Axis = .ChartArea.AxisX
                With axisX
                    ' The X axis maximum of 53 also sets the length of every series array below.
                    .Min = 1
                    .Max = 53
                    .Text = SystemGlobals.myCaptions.ReadCaption("121")
                End With

                Dim axisY As C1.Win.C1Chart.Axis = .ChartArea.AxisY
                With axisY
                    .Min = 0
                    ' The 0 to 360 and 0 to 100000 ranges are only starting values. When rows are
                    ' returned, both axes are rescaled from the data.
                    .Max = 360
                    .Text = SystemGlobals.myCaptions.ReadDBCaption("CropDuration")
                    .GridMajor.Visible = True
                End With

                'Axis2 For Yield
                Dim axisY2 As C1.Win.C1Chart.Axis = .ChartArea.AxisY2
                With axisY2
                    .Min = 0
                    .Max = 100000
                    .Text = SystemGlobals.myCaptions.ReadDBCaption(YieldFieldName)
                End With

                ' Group 0 holds the crop duration candles, and group 1 holds the yield bars.
                .ChartGroups(0).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Candle
                serie1 = .ChartGroups(0).ChartData.SeriesList.AddNewSeries
                With serie1
                    ' Every series array is sized one past the 53 weeks of the X axis, so each
                    ' planting week 1 to 53 keeps its point at its own week number.
                    .X.Length = axisX.Max + 1
                    .Y.Length = axisX.Max + 1
                    .Y1.Length = axisX.Max + 1
                    .Y2.Length = axisX.Max + 1
                    .Y3.Length = axisX.Max + 1
                    .LineStyle.Color = Color.Blue
                End With

                .ChartGroups(1).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Bar
                serie2 = .ChartGroups(1).ChartData.SeriesList.AddNewSeries
                With serie2
                    .X.Length = axisX.Max + 1
                    .Y.Length = axisX.Max + 1
                    .LineStyle.Color = Color.Yellow
                End With

                Dim cmd As New SqlCommand

                With cmd
                    .Connection = SystemGlobals.PMdb.cnn

                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "QRY_SupplyForecastGC"
                    .Parameters.AddWithValue("@StockCodeID", SystemGlobals.gStockCodeID)
                    .Parameters.AddWithValue("@RegionID", intRegionID)
                    .Parameters.AddWithValue("@UserID", UserGlobals.gUserID)

                    reader = .ExecuteReader
                End With

                Dim sngMax As Single
                Dim sngMin As Single

                Dim i As Integer = 0
                Dim iMinHarvestTime As Integer
                Dim iMaxHarvestTime As Integer
                Dim sngYield As Single

                If reader.HasRows Then
                    btnPrint.Enabled = True
                    Do While reader.Read
                        ' DrillWeek is the array index itself, so it must lie between 0 and 53 for
                        ' the 54-point arrays sized above. Weeks with no row keep zero values.
                        i = reader.Item("DrillWeek")
                        'serie1.X[i] - will be the same as serie2.X[i]
                        serie1.X(i) = i

                        ' A candle gets its end duration only when CropDuration is positive. For
                        ' example, CropDuration 60 with EndCropDuration 120 gives Y 120 and Y1 60,
                        ' while a null or zero CropDuration gives Y 0.
                        serie1.Y(i) = IIf(NullToZero(reader.Item("CropDuration"), 0) > 0, NullToZero(reader.Item("EndCropDuration"), 0), 0)

                        serie1.Y1(i) = NullToZero(reader.Item("CropDuration"), 0)
                        If serie1.Y(i) > 0 Then
                            ' Zero marks the minimum as unset, so only weeks with a positive
                            ' CropDuration count. The Double value is converted to Integer on
                            ' assignment.
                            If iMinHarvestTime = 0 Then
                                iMinHarvestTime = serie1.Y1(i)
                            ElseIf serie1.Y1(i) < iMinHarvestTime Then
                                iMinHarvestTime = serie1.Y1(i)
                            End If
                        End If
                        ' The axis lower bound comes from CropDuration (the harvest start) and the
                        ' upper bound from the end duration, so each candle fits between them.
                        If serie1.Y(i) > iMaxHarvestTime Then iMaxHarvestTime = serie1.Y(i)
                        ' Y2 and Y3 repeat Y and Y1, so all four candle values come from just the
                        ' two durations.
                        serie1.Y2(i) = serie1.Y(i)
                        serie1.Y3(i) = serie1.Y1(i)

                        serie2.X(i) = i
                        ' Uses the column chosen during the fill, with nulls plotted as 0.
                        sngYield = NullToZero(reader.Item(YieldFieldName), 0)
                        serie2.Y(i) = sngYield
                        If sngYield > 0 Then
                            ' As with the harvest minimum, 0 means unset, so only positive yields
                            ' take part. For example, yields 0, 2000 and 5000 give a minimum of
                            ' 2000 and a maximum of 5000.
                            If sngMin = 0 Then
                                sngMin = sngYield
                            ElseIf sngYield < sngMin Then
                                sngMin = sngYield
                            End If
                        End If
                        If sngYield > sngMax Then sngMax = sngYield

                    Loop

                    'We have min and max yields
                    axisY.Min = IIf(iMinHarvestTime < 5, 0, iMinHarvestTime - 5)
                    axisY.Max = iMaxHarvestTime + 5

                    ' The range is widened by 5% on each side. For example, yields 2000 to 5000
                    ' give an axis of 1900 to 5250. If no yield is positive, both limits become 0.
                    axisY2.Min = IIf(sngMin <= 0, 0, sngMin - (sngMin * 0.05))
                    axisY2.Max = sngMax + (sngMax * 0.05)

                Else
                    ' With no rows, the chart is reset to blank, which also discards the header
                    ' and axes set above, and printing stays disabled.
                    .Reset()
                End If

                reader.Close()

                'Okay - now we can publish the changes.
                .Repaint = True

            End With

            ' The chart tab is brought forward whether or not rows were found.
            Me.tbcGC.SelectedTab = Me.tpgChart

        Catch sqlEx As SqlException

            SystemGlobals.ErrLog.WriteToErrLog(sqlEx, "frmSupplyGrowthCurve RefreshChart SqlException", eErrorLevel.high)

        Catch ex As Exception

            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmSupplyGrowthCurve RefreshChart", eErrorLevel.medium)

        Finally

            ' Closes the reader if an exception left it open, so the shared connection is free for
            ' the next query.
            If reader IsNot Nothing Then
                If Not reader.IsClosed Then
                    reader.Close()
                End If
            End If

            SystemFunctions.Hourglass(False)

        End Try

    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click

        With Me.chartGC
            ' The user gets a print dialog first, and the chart is then scaled to fit the page.
            .PrintDialogUsage = True
            .PrintChart(C1.Win.C1Chart.PrintScaleEnum.ScaleToFit)
        End With

    End Sub

#End Region

#Region "Additional Code"

    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSelectRegion.GotFocus, cboSelectStockCode.GotFocus

        Dim Ctrl As Control = CType(sender, Control)
        ' The focused selection combo is highlighted in yellow.
        Ctrl.BackColor = System.Drawing.Color.Yellow

    End Sub

    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSelectRegion.LostFocus, cboSelectStockCode.LostFocus

        Dim Ctrl As Control = CType(sender, Control)
        ' The normal window colour is restored when either combo loses focus.
        Ctrl.BackColor = System.Drawing.SystemColors.Window

    End Sub

#End Region


End Class

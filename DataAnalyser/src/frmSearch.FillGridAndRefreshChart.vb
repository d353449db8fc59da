' Loads the results of the current search query into the flexResults grid and draws a chart from
' columns the user picks in that grid. FillGrid runs the SQL held in GridSQL on the shared
' connection, types each grid column from GridDataTypes and streams reader records in as
' tab-delimited rows under one fixed caption row. It then resets the chart selector combos.
' RefreshChart later reads the grid back, finding its caption and value columns by matching header
' text in row 0 and skipping node rows, so it relies on the header row FillGrid builds. Both
' methods report failures through WriteToErrLog and a message box.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading

Partial Public Class frmSearch
    Inherits System.Windows.Forms.Form

#Region " GRID RESULTS "

    ''' <summary>
    ''' When chkFreeze is checked, the existing columns, header row and rows are kept, new records
    ''' are appended after them and iRecords keeps counting from its earlier value. Otherwise the
    ''' grid is cleared and rebuilt from the reader's schema.
    ''' </summary>
    Private Sub FillGrid()
        Dim GridCommand As SqlCommand = Nothing
        Dim GridReader As SqlDataReader = Nothing
        Dim row(), sFields As String
        Dim i As Integer
        Dim ColCaption As String

        Dim SQLEx As SqlException
        Dim Ex As Exception

        Try
            ' The connection is opened only when it is Closed, so an already open shared
            ' connection is reused as it is.
            If cnn.State = ConnectionState.Closed Then cnn.Open()

            GridCommand = New SqlCommand(GridSQL, cnn)
            GridCommand.Prepare()

            ' A non-numeric CommandTimeout setting falls back to 100 seconds.
            If IsNumeric(mySettings("CommandTimeout")) Then
                GridCommand.CommandTimeout = CInt(mySettings("CommandTimeout"))
            Else
                GridCommand.CommandTimeout = 100
            End If

            GridReader = GridCommand.ExecuteReader()

            With flexResults
                ' Disable all actions within the grid whilst
                ' the updates are being performed.
                .BeginUpdate()

                ' Holds the field names read from the reader, which are applied as column captions
                ' after the rows are loaded.
                ReDim row(GridReader.FieldCount - 1)
                If Not chkFreeze.Checked Then
                    iRecords = 0
                    .Rows.Count = 0
                    .Cols.Count = GridReader.FieldCount

                    For i = 0 To GridReader.FieldCount - 1
                        ' Assign the current column caption to
                        ' our item array
                        row(i) = GridReader.GetName(i)

                        ' GridDataTypes is looked up at i + 1, so its entries are offset by one
                        ' from the zero-based reader ordinals. A code that matches none of the
                        ' cases leaves that column's data type unchanged.
                        Select Case Val(GridDataTypes.Item(i + 1))
                            Case ClassGlobals.cData.xBoolean
                                .Cols(i).DataType = GetType(Boolean)
                            Case ClassGlobals.cData.xInteger
                                .Cols(i).DataType = GetType(Long)
                                .Cols(i).Format = "0"
                            Case ClassGlobals.cData.xDouble, ClassGlobals.cData.xCurrency
                                .Cols(i).DataType = GetType(Double)
                                .Cols(i).Format = "#,##0.00#"
                            Case ClassGlobals.cData.xDate
                                .Cols(i).DataType = GetType(Date)
                            Case ClassGlobals.cData.xList
                                .Cols(i).DataType = GetType(String)
                            Case ClassGlobals.cData.xCalculation
                                .Cols(i).DataType = GetType(String)
                        End Select
                    Next

                    ' Add the caption row to the grid
                    .AddItem("")
                    ' Ensure that this item is added as a header
                    .Rows.Fixed = 1
                End If

                ' Read in the next row of data
                If GridReader.HasRows Then
                    ' Each record is turned into one tab-delimited string, and AddItem spreads it
                    ' across the columns in order.
                    Do While GridReader.Read()
                        ' Reset our field list holder
                        If IsNull(GridReader.Item(0)) Then
                            sFields = ""
                            ' A null in the first column becomes empty text, except in a
                            ' Date-typed column, where the text 1 is written instead.
                            If .Cols(0).DataType Is GetType(Date) Then
                                sFields = "1"
                            End If
                        Else
                            sFields = GridReader.Item(0)
                        End If

                        ' append the next value to the temp string array
                        If GridReader.FieldCount > 1 Then
                            For i = 1 To GridReader.FieldCount - 1
                                ' Read the current column
                                If IsNull(GridReader.Item(i)) Then
                                    ' Nulls in later columns follow the same rule as the first
                                    ' column: empty text, or 1 when the column is Date-typed.
                                    ColCaption = ""
                                    If Not .Cols(i).DataType Is GetType(Date) Then
                                    Else
                                        ColCaption = 1
                                    End If
                                Else
                                    ColCaption = GridReader.Item(i)
                                End If
                                ' Example: values 5, null and "A" in non-date columns build "5",
                                ' tab, "", tab, "A", giving three cells with an empty middle cell.
                                sFields = sFields & vbTab & ColCaption
                            Next
                        End If
                        ' Write the current row to the grid
                        .AddItem(sFields)

                        ' increment the current lRows count
                        iRecords = iRecords + 1
                    Loop

                    ' Elapsed time is whole seconds since StartTime, so StartTime must be set
                    ' before the search runs. The count shown is iRecords, which includes earlier
                    ' rows when the grid is frozen.
                    lblTime.Text = myCaptions.ReadCaption(34, False) & ": " & DateDiff(DateInterval.Second, StartTime, Now) & "s"
                    lblCount.Text = myCaptions.ReadCaption(35, False) & ": " & iRecords
                Else
                    ' An empty result only shows a message. A rebuilt grid keeps just its header
                    ' row, and captions, merging and sizing are still applied below.
                    MsgBox(myCaptions.ReadCaption(66, False), MsgBoxStyle.Critical, MyApp)
                End If

                ' Captions are assigned only on a rebuild, because row() is filled with field
                ' names only in that branch.
                If Not chkFreeze.Checked Then
                    ' Assign the new captions
                    For i = 0 To .Cols.Count - 1
                        .Cols(i).Caption = row(i)
                    Next
                End If

                .TopRow = 0

                ' Merge the cells
                MergeCells(chkMerge.Checked)

                ' AutoSize the Columns
                .AutoSizeCols(0, .Cols.Count - 1, 2)

            End With

            ' Selecting the first caption and value column gives the chart a default. Clearing
            ' cboChartValues2 turns the second series off until the user picks a column again.
            If cboChartCaptions.Items.Count > 0 Then
                cboChartCaptions.SelectedIndex = 0
            End If
            If cboChartValues.Items.Count > 0 Then
                cboChartValues.SelectedIndex = 0
            End If
            cboChartValues2.SelectedItem = Nothing
            cboChartValues2.Text = ""

            ' The Finally block still runs after Exit Sub, so the reader is closed and
            ' CleanUpSearch runs on success as well as on failure.
            Exit Sub
        Catch SQLEx
            WriteToErrLog(SQLEx, "frmSearch FillGrid SqlException")
            ' SqlException number -2 is the SqlClient timeout code. The message then adds the
            ' configured timeout so the user can see the limit that was hit.
            If SQLEx.Number = -2 Then
                MsgBox(myCaptions.ReadCaption("Err_SQLTimeout", False) & vbCrLf & vbCrLf & "Timeout = " & mySettings("CommandTimeout"), MsgBoxStyle.Critical, MyApp)
            Else
                MsgBox(myCaptions.ReadCaption("Err_SQLError", False), MsgBoxStyle.Critical, MyApp)
            End If
        Catch Ex
            ' Other exceptions are logged and reported to the user.
            WriteToErrLog(Ex, "frmSearch FillGrid")
            ' Any other failure, such as a cell value the grid cannot take, shows the raw
            ' exception text.
            MsgBox(Ex.Message, MsgBoxStyle.Critical, MyApp)
        Finally
            ' GridReader stays Nothing if the failure happened before ExecuteReader, hence the
            ' check.
            If Not GridReader Is Nothing Then
                If Not GridReader.IsClosed Then
                    GridReader.Close()
                End If
            End If
            CleanUpSearch()
        End Try
    End Sub


#End Region

#Region "CHART"

    ''' <summary>
    ''' Checks the chart selectors in order and stops at the first missing one, showing a message
    ''' and focusing that control. Only when every required selector is set does it rebuild
    ''' chartResults from the grid. A second series is drawn only when cboChartValues2 has a
    ''' selection.
    ''' </summary>
    Private Sub RefreshChart()
        Dim i, j, captionCol As Integer
        Dim chrtData As C1.Win.C1Chart.ChartData
        Dim chrtAnno As C1.Win.C1Chart.AttachMethodData
        Dim chrtLabel As C1.Win.C1Chart.Label
        Dim chrtSeries As C1.Win.C1Chart.ChartDataSeries
        Dim tmpTypeGroup As C1.Win.C1Chart.ChartGroup

        If cboChartCaptions.SelectedIndex = -1 Then
            MsgBox(myCaptions.ReadCaption(39, False), MsgBoxStyle.Critical, MyApp)
            cboChartCaptions.Focus()
        ElseIf cboChartType.SelectedIndex = -1 Then
            MsgBox(myCaptions.ReadCaption(40, False), MsgBoxStyle.Critical, MyApp)
            cboChartType.Focus()
        ElseIf cboChartValues.SelectedIndex = -1 Then
            MsgBox(myCaptions.ReadCaption(41, False), MsgBoxStyle.Critical, MyApp)
            cboChartValues.Focus()
        ElseIf Not cboChartValues2.SelectedIndex = -1 AndAlso cboChartType2.SelectedIndex = -1 Then
            MsgBox(myCaptions.ReadCaption(41, False), MsgBoxStyle.Critical, MyApp)
            cboChartType2.Focus()
        Else

            Hourglass(True)

            Try

                With chartResults
                    ' Stop repainting
                    .Repaint = False
                    ' Repainting is off during the rebuild, and Reset returns the chart to its
                    ' defaults so each refresh starts from an empty chart.
                    .Reset()

                    ' Assign the type of chart
                    .BackColor = System.Drawing.Color.White

                    ' The first type list maps index 0 to XYPlot, 1 to Pie, 2 to Bar, 3 to Area
                    ' and 4 to Radar.
                    Select Case cboChartType.SelectedIndex
                        Case 0 : .ChartGroups.Group0.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.XYPlot
                        Case 1
                            .ChartGroups.Group0.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Pie
                            ' The 3D depth and elevation are set only for the pie type.
                            .ChartArea.PlotArea.View3D.Depth = 30
                            .ChartArea.PlotArea.View3D.Elevation = 50
                        Case 2 : .ChartGroups.Group0.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Bar
                        Case 3 : .ChartGroups.Group0.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Area
                        Case 4 : .ChartGroups.Group0.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Radar
                    End Select

                    ' Set the font settings
                    .Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                    ' Allow interaction
                    .Interaction.Enabled = True

                    ' Assign the requested columns to variables
                    j = 0
                    ' Columns are matched on the header text in row 0. If a caption appears more
                    ' than once, the last matching column wins. If nothing matches, captionCol and i
                    ' keep their default of 0, which is the first column.
                    For j = 0 To flexResults.Cols.Count - 1
                        If flexResults.GetData(0, j) = cboChartCaptions.Text Then
                            captionCol = j
                        End If
                        If flexResults.GetData(0, j) = cboChartValues.Text Then
                            i = j
                        End If
                    Next

                    ' A pie gets one series per data row, each holding a single slice, instead of
                    ' one series across all rows.
                    If chartResults.ChartGroups.Group0.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Pie Then
                        chrtData = .ChartGroups.Group0.ChartData
                        chrtData.SeriesList.Clear()

                        For j = 1 To flexResults.Rows.Count - 1
                            If Not flexResults.Rows(j).IsNode Then
                                chrtSeries = chrtData.SeriesList.AddNewSeries()
                                chrtSeries.PointData.Length = 1
                                chrtSeries.PointData.Length = 1

                                ' Every slice is placed at X = 1 and sized by the value cell. A
                                ' cell that cannot be converted by CSng throws and is handled by
                                ' the Catch below.
                                chrtSeries.PointData(0) = New System.Drawing.PointF(1.0, CSng(flexResults.GetData(j, i)))
                                chrtSeries.Label = flexResults.GetData(j, captionCol)

                                ' Add a label
                                chrtLabel = .ChartLabels.LabelsCollection.AddNewLabel()
                                ' A DataIndex label is tied to a point by group, series and point
                                ' index rather than by chart coordinates.
                                chrtLabel.AttachMethod = C1.Win.C1Chart.AttachMethodEnum.DataIndex
                                chrtAnno = chrtLabel.AttachMethodData
                                chrtAnno.GroupIndex = 0
                                chrtAnno.PointIndex = 0
                                chrtAnno.SeriesIndex = j - 1
                                ' Example: a row with caption North and value 120 is labelled
                                ' "North (120)".
                                chrtLabel.Text = chrtSeries.Label & " (" & flexResults.GetData(j, i) & ")"
                                chrtLabel.Compass = CType(8, C1.Win.C1Chart.LabelCompassEnum)
                                chrtLabel.Connected = True
                                ' The label is drawn 20 units away from its slice and joined to it
                                ' by a connector line.
                                chrtLabel.Offset = 20
                                chrtLabel.Visible = True
                            End If
                        Next
                    Else
                        ' Non-pie charts use one series whose X values are grid row numbers, with
                        ' the caption column shown as text labels on the X axis.
                        With .ChartArea.AxisX
                            ' Clear the value labels
                            .ValueLabels.Clear()
                            ' Add the select caption as xAxis
                            .Text = cboChartCaptions.Text

                            ' Add the values to the xaxis
                            For j = 1 To flexResults.Rows.Count - 1
                                If Not flexResults.Rows(j).IsNode Then
                                    ' Each label sits at X = j, which is the same X value the
                                    ' series gives that row, so the text lines up with its point.
                                    .ValueLabels.Add(j, flexResults(j, captionCol).ToString)
                                End If
                            Next

                            ' Switching the axis to ValueLabels shows these texts instead of
                            ' numbers, turned 90 degrees so long captions fit.
                            .AnnoMethod = C1.Win.C1Chart.AnnotationMethodEnum.ValueLabels
                            .AnnotationRotation = 90

                        End With

                        ' Add a new data series to the end of the list
                        ' Insert into first dataset
                        chrtSeries = New C1.Win.C1Chart.ChartDataSeries
                        chrtSeries.Label = cboChartValues.Text
                        ' Assign the caption to the axis
                        chartResults.ChartArea.AxisY.Text = cboChartValues.Text

                        ' Retrieve the data
                        Dim lVals() As Long
                        Dim sVals() As Single
                        ' After the loop above, j equals Rows.Count. With a header plus 5 rows,
                        ' Rows.Count is 6, so j - 2 = 4 and each array has 5 elements, one per row
                        ' after the header.
                        ReDim lVals(j - 2)
                        ReDim sVals(j - 2)

                        ' Load the data into an array
                        For j = 1 To flexResults.Rows.Count - 1
                            If Not flexResults.Rows(j).IsNode Then
                                ' Insert into Y-Axis
                                lVals(j - 1) = j
                                ' Node rows are skipped, so their slots keep the default 0 in both
                                ' arrays and still plot as points at X = 0, Y = 0.
                                sVals(j - 1) = flexResults(j, i)
                            End If
                        Next


                        ' Add the data to the array
                        chrtSeries.X.CopyDataIn(lVals)
                        ' The arrays are copied into the series, which is then added to group 0.
                        chrtSeries.Y.CopyDataIn(sVals)

                        ' Add the dataseries to the current chart
                        chartResults.ChartGroups.Group0.ChartData.SeriesList.Add(chrtSeries)
                    End If

                    ' do next data set if it is requested
                    If Not cboChartValues2.SelectedIndex = -1 Then

                        ' If the type of chart is the same as the first one selected
                        ' then we need to add the new series to the existing chartgroup
                        ' otherwise create a new chartgroup

                        If cboChartType2.Text = cboChartType.Text Then
                            ' When the two type texts match, the second series shares group 0.
                            ' Otherwise it goes into group 1, which gets its own chart type.
                            tmpTypeGroup = .ChartGroups.Group0
                        Else
                            tmpTypeGroup = .ChartGroups.Group1
                        End If

                        ' The second type list has no Pie entry, so here index 1 means Bar. Its
                        ' items must stay in this order for the mapping to hold.
                        Select Case cboChartType2.SelectedIndex
                            Case 0 : tmpTypeGroup.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.XYPlot
                            Case 1 : tmpTypeGroup.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Bar
                            Case 2 : tmpTypeGroup.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Area
                            Case 3 : tmpTypeGroup.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Radar
                        End Select

                        ' The column for the second value is looked up the same way. If no header
                        ' matches, i keeps the first value column found above.
                        For j = 0 To flexResults.Cols.Count - 1
                            If flexResults.GetData(0, j) = cboChartValues2.Text Then
                                i = j
                            End If
                        Next
                        chrtSeries = New C1.Win.C1Chart.ChartDataSeries
                        chrtSeries.Label = cboChartValues2.Text
                        ' Assign the caption to the axis
                        chartResults.ChartArea.AxisY2.Text = cboChartValues2.Text

                        ' Retrieve the data
                        Dim lVals() As Long
                        Dim sVals() As Single
                        ' These arrays are sized from the row count directly, so they have the
                        ' same length as the first series.
                        ReDim lVals(flexResults.Rows.Count - 2)
                        ReDim sVals(flexResults.Rows.Count - 2)

                        ' Load the data into an array
                        For j = 1 To flexResults.Rows.Count - 1
                            If Not flexResults.Rows(j).IsNode Then
                                ' Insert into Y-Axis
                                lVals(j - 1) = j
                                sVals(j - 1) = flexResults(j, i)
                            End If
                        Next

                        ' Add the data to the array
                        chrtSeries.X.CopyDataIn(lVals)
                        chrtSeries.Y.CopyDataIn(sVals)
                        tmpTypeGroup.ChartData.SeriesList.Add(chrtSeries)

                        ' The legend is set up and made visible only when a second series is
                        ' plotted.
                        .Legend.Orientation = CType(2, C1.Win.C1Chart.LegendOrientationEnum)
                        .Legend.Style.Border.BorderStyle = CType(3, C1.Win.C1Chart.BorderStyleEnum)
                        .Legend.Visible = True

                        ' The legend is placed 25 units from the left edge and 25 units above the
                        ' bottom of the chart control.
                        Dim chartPosition As New Point(25, (.Height - 25))
                        .Legend.Location = chartPosition
                    End If


                    .Repaint = True
                End With

                ' bIsChart is set only after a chart has been built without error.
                bIsChart = True

            Catch ex As Exception
                WriteToErrLog(ex, "frmSearch RefreshChart")
                ' On failure the partly built chart is cleared and repainting is turned back on,
                ' so the control is not left frozen.
                chartResults.Reset()
                chartResults.Repaint = True
                MsgBox(ex.Message, MsgBoxStyle.Critical, MyApp)
            End Try
        End If

    End Sub
#End Region


End Class

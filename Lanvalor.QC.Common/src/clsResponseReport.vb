' Builds the response report. It gathers data for the main report and each named sub-report from
' stored procedures keyed by the current UserID, and reshapes the shelf-life answers into a
' per-sample table, a per-day pivot table and a chart table. It then lays out the loaded report
' definition. SetupDataTables must run before InitialiseReport, because InitialiseReport reads
' back the tables registered by name and the chart flag and series list left in instance fields.
' When ResponseIds is set, the ids are first written to the user's temporary selection, since the
' report procedures receive the UserID rather than response ids. The FillSelected_ methods fill
' that selection from other criteria, and SetupMessage builds alert text from a summary query for
' the same user.
Imports System.IO
Imports C1.C1Report
Imports C1.C1Report.CustomFields
Imports System.Math
Imports System.Text
Imports RentaRio.Lanvalor.QC.Reporting


''' <summary>
''' Overrides the QCReport hooks SetupDataTables and InitialiseReport. The base class supplies Rpt,
''' UserID and the store of report data keyed by name that both hooks share.
''' </summary>
Public Class clsResponseReport
    Inherits Lanvalor.QC.Common.QCReport
    ''' <summary>
    ''' Stays False until the CompanyId setter runs. While it is False, the getter ignores the base
    ''' value and asks the temporary response data for the company.
    ''' </summary>
    Private _isCompanyExplicitlySet As Boolean = False
    ''' <summary>
    ''' Written by SetupDataTables and read by InitialiseReport. It is True only when some
    ''' shelf-life row is flagged as a chart question and some sample number is above zero.
    ''' </summary>
    Private _shouldShowChart As Boolean
    ''' <summary>
    ''' Semicolon-separated list of bracketed chart column names, for example "[Q1];[Q2]". It is
    ''' built alongside the chart table and assigned to the chart's DataY, so each name must match a
    ''' column in that table.
    ''' </summary>
    Private _shelfLifeChartDataY As String
    ''' <summary>
    ''' Holds its own list built by the setter, so later edits to the caller's list do not change
    ''' the selection used by SetupDataTables.
    ''' </summary>
    Private _responseIDs As List(Of Integer)

    Public Sub New(Optional userId As Integer = 0)
        MyBase.New(userId)
        ReportsContainingAttachments = RentaRio.Lanvalor.QC.Reporting.Reports.ResponseReport.ReportsContainingAttachments
    End Sub

    Public Property ShowCa As Boolean
    Public Property ShowGuidance As Boolean
    Public Property AssessmentTypeId As Integer
    Public Property AppId As Integer
    Public Property AlertPeriod As Integer
    Public Property HideActions As Boolean

    ''' <summary>
    ''' Setting Nothing makes SetupDataTables leave the user's temporary selection as it is. Any
    ''' other value, including an empty list, is copied into a new List and later replaces the
    ''' selection.
    ''' </summary>
    Public Property ResponseIds As IList(Of Integer)
        Get
            Return _responseIDs
        End Get
        Set(value As IList(Of Integer))
            If value Is Nothing Then
                _responseIDs = Nothing
                Return
            End If

            _responseIDs = value.ToList()
        End Set
    End Property

    ''' <summary>
    ''' Until a value is assigned, each read creates a new clsTempData for UserID and returns its
    ''' response company. After an assignment, the base value is returned from then on.
    ''' </summary>
    Public Overrides Property CompanyId As Integer
        Get
            If Not _isCompanyExplicitlySet Then
                Dim myTempData As New clsTempData(UserID)
                Return myTempData.GetTempResponseCompanyID()
            Else
                Return MyBase.CompanyId
            End If
        End Get
        Set(value As Integer)
            _isCompanyExplicitlySet = True
            MyBase.CompanyId = value
        End Set
    End Property

    ''' <summary>
    ''' Registers every data table the report needs, in this order: main, header, standard
    ''' questions, shelf-life by day, shelf-life per sample, the optional chart, footer, actions,
    ''' attachment images and CA images. The keys must match the names InitialiseReport passes to
    ''' NewSubReport and GetReportData.
    ''' </summary>
    Protected Overrides Sub SetupDataTables()

        MyBase.SetupDataTables()
        ' Clears the selection and re-adds ResponseIds in list order, passing each position as
        ' text. For example, ids {42, 7} become (42, "0") and (7, "1"). An empty list therefore
        ' leaves the selection empty.
        If IsNothing(ResponseIds) = False Then
            Dim tempData As New clsTempData(UserID)
            tempData.ClearTempSelected()

            Dim i As Integer
            For i = 0 To ResponseIds.Count - 1
                tempData.AddTempSelected(ResponseIds(i), i.ToString())
            Next
        End If
        Dim myCMD As New SqlClient.SqlCommand

        With myCMD
            .Connection = SystemGlobals.myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "RPT_Response_Response"

            .Parameters.AddWithValue("@UserID", UserID)

            .Parameters.AddWithValue("@ShowCA", ShowCa)

            .Parameters.AddWithValue("@ShowGuidance", ShowGuidance)

            ' @FilterApplied is only sent when a filter is on. Otherwise the parameter is left out
            ' of the call entirely.
            If IsFilterApplied Then
                .Parameters.AddWithValue("@FilterApplied", 1) '20131210 - add FilterApplied param (before assuming that only 1 response was selected), only want to display resolved details when a response is selected

            End If
            .Parameters.AddWithValue("@AppID", AppId)
        End With

        ' Stored under "Main", which InitialiseReport reads back as the report's own data table
        ' and then strips of user names.
        SetReportData(myCMD, "Main")
        myCMD = New SqlClient.SqlCommand
        With myCMD
            .Connection = SystemGlobals.myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "RPT_Response_ResponseHeader"
            .Parameters.AddWithValue("@UserID", UserID)
        End With

        SetReportData(myCMD, "ResponseReport_SubHeader")

        ' The assessment format decides which question query gets the real user id. The two blocks
        ' below use opposite branches of the same test.
        Dim myAssessment As New clsAssessmentAdmin(UserID)
        myCMD = New SqlClient.SqlCommand
        With myCMD
            .Connection = SystemGlobals.myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "RPT_Response_ResponseQuestion"
            ' For shelf-life assessments the standard question query is sent UserID -1 and the
            ' shelf-life query below gets the real UserID. Every other format gets the reverse.
            If myAssessment.GetAssessmentFormat(AssessmentTypeId) = eAssessmentFormat.ShelfLife Then
                .Parameters.AddWithValue("@UserID", -1)
            Else

                .Parameters.AddWithValue("@UserID", UserID)
            End If

            .Parameters.AddWithValue("@ShowCA", ShowCa)

            .Parameters.AddWithValue("@ShowGuidance", ShowGuidance)

        End With
        SetReportData(myCMD, "ResponseReport_SubQuestions")


        ' The same test with the branches swapped, so exactly one of the two question queries runs
        ' for the actual user.
        myCMD = New SqlClient.SqlCommand
        With myCMD
            .Connection = SystemGlobals.myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "RPT_Response_ResponseQuestion_ShelfLife"
            If myAssessment.GetAssessmentFormat(AssessmentTypeId) = eAssessmentFormat.ShelfLife Then
                .Parameters.AddWithValue("@UserID", UserID)
            Else

                .Parameters.AddWithValue("@UserID", -1)
            End If

            .Parameters.AddWithValue("@ShowCA", ShowCa)
        End With

        'ELLETIA-936: Original Shelf Life data
        Dim shelfLifeData As DataTable = DataFunctions.openDataTable(myCMD)
        'ELLETIA-936: Display days across columns
        Dim shelfLifeDataByDay As DataTable = PivotShelfLifeDataByDay(shelfLifeData)

        ' The pivot is registered before the per-sample table is built. InitialiseReport reads it
        ' back to work out how many day columns to lay out.
        SetReportData(shelfLifeDataByDay, "ResponseReport_SubShelfLife_ByDay")

        'ELLETIA-888: Add sample number.
        'ELLETIA-936: Original Shelf Life data table
        Dim dtShelfLife As New DataTable("ShelfLife")

        ' Both values are collected across all rows in the loop below and combined afterwards into
        ' the chart decision.
        Dim shouldShowChart = False
        Dim maxSampleNo = 0

        With dtShelfLife
            .Columns.Add("ResponseID", GetType(Integer))
            .Columns.Add("SampleNo", GetType(Integer))
            .Columns.Add("DUDay", GetType(Boolean))
            For i As Integer = 1 To 5
                .Columns.Add("Question" & i.ToString(), GetType(String))
                .Columns.Add("Response" & i.ToString(), GetType(String))
                .Columns.Add("QAFlagID" & i.ToString(), GetType(Integer))
                .Columns.Add("Comments" & i.ToString(), GetType(String))
            Next
        End With

        ' Caches the display-until day of the last response looked up. It starts at 0, so a first
        ' row with ResponseID 0 skips the lookup and uses day 0.
        Dim prevResponseID As Integer
        Dim prevDUDay As Integer
        Dim drShelfLife As DataRow
        For Each dr As DataRow In shelfLifeData.Rows()
            Dim currentResponseID As Integer = CInt(NullToZero(dr("ResponseID")))
            ' Looks for an existing row for this response and sample. The filter quotes both
            ' values as strings, and the DataTable converts them when comparing against the
            ' integer columns.
            Dim expr As String = "ResponseID='" & currentResponseID.ToString() & "' AND SampleNo='" & NullToZero(dr("SampleNo")) & "'"
            Dim drs As DataRow() = dtShelfLife.Select(expr)
            If drs.Length > 0 Then
                drShelfLife = drs(0)
            Else
                ' The lookup runs only when a new row is started for a different response than the
                ' previous one. If rows of one response are not contiguous, the same response is
                ' queried again when it reappears.
                If currentResponseID <> prevResponseID Then
                    prevResponseID = currentResponseID
                    myCMD = New SqlClient.SqlCommand
                    myCMD.Connection = SystemGlobals.myDb.cnn
                    myCMD.CommandType = CommandType.StoredProcedure
                    myCMD.CommandText = "QRY_Response_GetDUDays"
                    With myCMD
                        .Parameters.AddWithValue("@ResponseID", prevResponseID)
                        .Parameters.AddWithValue("@UserID", UserID)
                        prevDUDay = NullToZero(myCMD.ExecuteScalar())
                    End With
                End If

                drShelfLife = dtShelfLife.NewRow()
                drShelfLife("ResponseID") = currentResponseID
                drShelfLife("SampleNo") = NullToZero(dr("SampleNo"))
                ' Marks the sample whose number matches the display-until day. For example,
                ' SampleNo 7 with a DU day of 7 gives |0| < 0.5, which is True, while SampleNo 6
                ' gives 1, which is False.
                drShelfLife("DUDay") = Abs(NullToZero(dr("SampleNo")) - prevDUDay) < 0.5
                dtShelfLife.Rows.Add(drShelfLife)
            End If
            ' Only question numbers up to 5 have slot columns. Rows with higher numbers still add
            ' a sample row and count toward maxSampleNo and the chart flag, but their answers are
            ' not shown here.
            If dr("QuestionNo") <= 5 Then
                drShelfLife("Question" & dr("QuestionNo").ToString()) = dr("Question")
                drShelfLife("Response" & dr("QuestionNo").ToString()) = dr("Response_Text")
                drShelfLife("QAFlagID" & dr("QuestionNo").ToString()) = dr("Recommended_QAFlagID")
                drShelfLife("Comments" & dr("QuestionNo").ToString()) = dr("QuestionComments")
                drShelfLife.AcceptChanges()
            End If
            ' Tracks the highest sample number across all rows. If every sample is 0, the chart
            ' stays hidden even when chart questions exist.
            If NullToZero(dr("SampleNo")) > maxSampleNo Then maxSampleNo = NullToZero(dr("SampleNo"))
            If (dr("ChartQuestion") = True And Not shouldShowChart) Then shouldShowChart = True
        Next

        ' For example, chart questions present with maxSampleNo 14 gives True. Chart questions
        ' present with only sample 0 gives False.
        _shouldShowChart = shouldShowChart And maxSampleNo > 0

        SetReportData(dtShelfLife, "ResponseReport_SubShelfLife")

        ' Reset on every call, so running setup again does not append duplicate series to the
        ' previous list.
        _shelfLifeChartDataY = ""

        'ELLETIA-597 Now we build a special table for the shelf life chart
        '---------------------------------------------------------------------------------------------------------
        If _shouldShowChart Then


            ' One row per response and sample. One Double column is added for each distinct chart
            ' question name, in the order the names are first met.
            Dim dtShelfLifeChart As New DataTable("ShelfLifeChart")
            With dtShelfLifeChart
                .Columns.Add("ResponseID", GetType(Integer))
                .Columns.Add("SampleNo", GetType(Integer))
            End With


            For Each dr As DataRow In shelfLifeData.Rows()
                'Only add numeric questions to the chart.
                If Not dr("ChartQuestion") = False Then
                    Dim thisQuestion As String = ConvString(dr("Question"))
                    Dim colExists As Boolean = False
                    ' Column names are compared exactly against the question text, so two
                    ' questions with identical text share one series.
                    For Each col In dtShelfLifeChart.Columns
                        If col.ColumnName = thisQuestion Then
                            colExists = True
                            Exit For
                        End If
                    Next
                    ' The new column defaults to 0, and rows already in the table are set to 0 as
                    ' well, because DefaultValue only applies to rows created afterwards. Samples
                    ' without an answer to a question therefore plot as 0.
                    If Not colExists Then
                        dtShelfLifeChart.Columns.Add(thisQuestion, GetType(Double))
                        dtShelfLifeChart.Columns(thisQuestion).DefaultValue = 0
                        For Each cr As DataRow In dtShelfLifeChart.Rows()
                            cr.Item(thisQuestion) = 0
                        Next
                        ' Adds the question to the Y series once, separated from earlier names by
                        ' a semicolon. For example, questions A then B give "[A];[B]".
                        If Not _shelfLifeChartDataY.Contains("[" & thisQuestion & "]") Then
                            If Not IsNull(_shelfLifeChartDataY) Then _shelfLifeChartDataY &= ";"
                            _shelfLifeChartDataY &= "[" & thisQuestion & "]"
                        End If
                    End If
                    Dim SampleNo As String = NullToZero(dr("SampleNo"))
                    ' Finds the chart row for this response and sample, the same pairing used for
                    ' the per-sample table.
                    Dim cRows() As DataRow = dtShelfLifeChart.Select("ResponseID='" & ConvInteger(dr("ResponseID"), 0) & "' AND SampleNo='" & SampleNo & "'")
                    If cRows.Length > 0 Then
                        ' If the response and sample already have a row, this question's numeric
                        ' answer is written into it. Otherwise a new row is started with that
                        ' answer.
                        cRows(0)(thisQuestion) = dr("Response_Numeric")
                    Else
                        Dim nr As DataRow = dtShelfLifeChart.NewRow
                        nr("ResponseID") = dr("ResponseID")
                        nr("SampleNo") = SampleNo
                        nr(thisQuestion) = dr("Response_Numeric")
                        dtShelfLifeChart.Rows.Add(nr)
                    End If
                    dtShelfLifeChart.AcceptChanges()
                End If

            Next
            SetReportData(dtShelfLifeChart, "ResponseReport_SubShelfLifeChart")
        End If


        ' The footer command is then reused for the actions, attachment images and CA images. Only
        ' CommandText changes, so all four procedures receive just @UserID.
        myCMD = New SqlClient.SqlCommand
        With myCMD
            .Connection = SystemGlobals.myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "RPT_Response_ResponseFooter"
            .Parameters.AddWithValue("@UserID", UserID)
        End With
        SetReportData(myCMD, "ResponseReport_SubFooter")


        myCMD.CommandText = "RPT_Response_Action"
        SetReportData(myCMD, "ResponseReport_SubActions")

        myCMD.CommandText = "RPT_Response_AttachmentImages"
        SetReportData(myCMD, "ResponseReport_SubImages")

        myCMD.CommandText = "RPT_Response_ResponseQuestion_CAImages"
        SetReportData(myCMD, "ResponseReport_SubCAImages")
    End Sub

    ''' <summary>
    ''' Maps each distinct non-zero response id to its display-until day, running one query per id.
    ''' ConvInteger is given -1 as its fallback for the result. Rows with ResponseID 0 get no entry.
    ''' </summary>
    Private Function GetDUDates(dtWithResponseId As DataTable) As Dictionary(Of Integer, Integer?)
        Dim dict As New Dictionary(Of Integer, Integer?)

        For Each dr As DataRow In dtWithResponseId.Rows
            Dim respId As Integer = ConvInteger(dr("ResponseID"), 0)
            If respId = 0 Then Continue For

            ' Skips ids already in the dictionary, so repeated rows for one response cost one
            ' query, not one per row.
            If dict.ContainsKey(respId) Then Continue For

            Dim duDay As Integer = ConvInteger(myDB.ExecuteScalar("QRY_Response_GetDUDays", New With {.ResponseID = respId, .UserID = UserID}), -1)
            dict.Add(respId, duDay)
        Next

        Return dict
    End Function

    ''' <summary>
    ''' Turns rows of (response, question, sample) into one row per response and question, with
    ''' Day_n, QAFlagID_Day_n and Comments_Day_n columns for each distinct sample number. For
    ''' example, samples 0, 3 and 7 give Day_0, Day_3 and Day_7. A question answered only on days 0
    ''' and 7 leaves Day_3 null and its flag at the default 0.
    ''' </summary>
    Private Function PivotShelfLifeDataByDay(tempDataTable As DataTable) As DataTable

        Dim shelfLifeDT As New DataTable("ShelfLifeByDay")

        shelfLifeDT.Columns.Add("ResponseID", GetType(Integer))
        shelfLifeDT.Columns.Add("Question", GetType(String))

        'ELLETIA-936: Build list of number of days
        Dim days As New List(Of Integer)
        Dim dayNumber As Integer

        ' A missing sample number counts as day 0 here and in the pivot loop, so both use the same
        ' column.
        For Each dayRow As DataRow In tempDataTable.Rows
            dayNumber = ConvInteger(dayRow("SampleNo"), 0)
            If Not days.Contains(dayNumber) Then
                days.Add(dayNumber)
            End If
        Next

        ' Sorted so the day columns are added in ascending order. FormatShelfLifeByDay reads the
        ' days back in column order to place them left to right.
        days.Sort()

        'ELLETIA-936: Add columns for each possible day
        For Each day As Integer In days
            shelfLifeDT.Columns.Add("Day_" & day.ToString(), GetType(String))
            ' A flag default of 0 means days with no answer take the uncoloured branch of the
            ' generated format script. Comments default to null, so no bracketed text is shown.
            shelfLifeDT.Columns.Add("QAFlagID_Day_" & day.ToString(), GetType(Integer)).DefaultValue = 0
            shelfLifeDT.Columns.Add("Comments_Day_" & day.ToString(), GetType(Object)).DefaultValue = DBNull.Value
        Next

        'ELLETIA-936: Identify "Display Until" days.
        Dim duDates As Dictionary(Of Integer, Integer?) = GetDUDates(tempDataTable)

        'Add "Display Until" day number
        shelfLifeDT.Columns.Add("DUDay", GetType(Integer))


        'ELLETIA-936: Pivot data
        'This uses a nested dictionary to track when a row needs to be started for each question.
        Dim dataRows As New Dictionary(Of Integer, Dictionary(Of String, DataRow))
        Dim dr As DataRow
        Dim resultDataRow As DataRow
        Dim result As Dictionary(Of String, DataRow)

        Dim responseID As Integer
        Dim question As String
        Dim dayColumn As String

        Dim response As String
        Dim flagId As Integer
        Dim comment As Object

        ' The dictionary of dictionaries finds the output row for a response and question in
        ' constant time. The first row seen for a pair creates it, and later rows fill in further
        ' day columns.
        For Each logDataRow As DataRow In tempDataTable.Rows
            dr = logDataRow

            'Get row fields
            responseID = ConvInteger(dr("ResponseID"), 0)
            question = ConvString(dr("Question"))
            dayColumn = "Day_" & ConvInteger(dr("SampleNo"), 0).ToString()
            response = ConvString(dr("Response_Text"))
            flagId = ConvInteger(dr("Recommended_QAFlagID"), 0)
            comment = dr("QuestionComments")

            If dataRows.ContainsKey(responseID) Then
                result = dataRows(responseID)
            Else
                result = New Dictionary(Of String, DataRow)
                dataRows.Add(responseID, result)
            End If

            If result.ContainsKey(question) Then
                resultDataRow = result(question)
            Else
                resultDataRow = shelfLifeDT.NewRow()
                resultDataRow("ResponseID") = responseID
                resultDataRow("Question") = question
                ' Each output row gets its response's display-until day, which the format script
                ' and header expressions compare against the day number to bold and star that
                ' column.
                resultDataRow("DUDay") = NothingToDBNull(duDates(responseID))
                shelfLifeDT.Rows.Add(resultDataRow)
                result.Add(question, resultDataRow)
            End If

            ' If two input rows share a response, question and sample, the later one overwrites
            ' the earlier values in that day's three columns.
            resultDataRow(dayColumn) = response
            resultDataRow("QAFlagID_" & dayColumn) = flagId
            resultDataRow("Comments_" & dayColumn) = comment

        Next

        shelfLifeDT.AcceptChanges()

        Return shelfLifeDT

    End Function

    ''' <summary>
    ''' Loads the report definition, attaches the registered tables as sub-reports, and then adjusts
    ''' field visibility, the day-column layout and the chart series. The layout steps run only
    ''' after Rpt.InitialiseReport succeeds, because they look up fields that it must have prepared.
    ''' </summary>
    Protected Overrides Sub InitialiseReport()
        Try
            Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

            Rpt.ReportDataTable = GetReportData("Main")
            ' The main table may have user full names blanked, depending on a configuration
            ' setting. The actions table gets the same treatment further down.
            ExcludeUserNameInResponseReport(Rpt.ReportDataTable)
            Rpt.ReportName = "ResponseReport"

            Rpt.SubReports.Add(NewSubReport("ResponseReport_SubHeader"))

            Dim sr As clsSubReport = NewSubReport("ResponseReport_SubQuestions")
            Rpt.SubReports.Add(sr)

            ' The CA images sub-report is nested inside the questions sub-report rather than
            ' attached to the main report.
            sr.SubReports.Add(NewSubReport("ResponseReport_SubCAImages"))

            Rpt.SubReports.Add(NewSubReport("ResponseReport_SubShelfLife"))

            'ELLETIA-936: Sub-reports with days across columns.
            Dim originalShelfLifeDataTable = GetReportData("ResponseReport_SubShelfLife_ByDay")
            ' Both by-day sub-reports are created, the second with the by-day data name as an
            ' extra argument, so the overflow page works from the same pivoted table as the first.
            ' Which ones show is decided below.
            Rpt.SubReports.Add((NewSubReport("ResponseReport_SubShelfLife_ByDay")))
            Rpt.SubReports.Add((NewSubReport("ResponseReport_SubShelfLife_ByDay_PageN", "ResponseReport_SubShelfLife_ByDay")))

            ' The chart sub-report is only added when SetupDataTables decided to show a chart. In
            ' that case it also registered the chart table.
            If _shouldShowChart Then Rpt.SubReports.Add(NewSubReport("ResponseReport_SubShelfLifeChart"))

            Rpt.SubReports.Add(NewSubReport("ResponseReport_SubFooter"))

            If Not HideActions Then
                Rpt.SubReports.Add(NewSubReport("ResponseReport_SubActions"))
                ExcludeUserNameInResponseReport(GetReportData("ResponseReport_SubActions"))

            End If
            Rpt.SubReports.Add(NewSubReport("ResponseReport_SubImages"))

            ' If base initialisation fails, none of the field lookups or layout changes below run.
            If Not Rpt.InitialiseReport() Then Exit Sub

            'ELLETIA-936: Decide which version of the shelf-life data formatter to use
            Dim config As New clsConfig
            Dim displayShelfLifeDaysAcrossColumns As Boolean = _
                    config.GetBooleanSetting(clsConfig.eOptionID.ShelfLifeReportDisplayDaysAcrossColumns)

            ' The setting picks between the pivoted day-column layout and the original per-sample
            ' layout. The data for both was registered during setup either way.
            If displayShelfLifeDaysAcrossColumns Then
                'Hide the original shelf-life sub-report
                SetSubreportVisibility("ResponseReport_SubShelfLife", False)

                'Handle the new version of the shelf-life display
                'The available width is split into equal sized columns, one per day, and the
                'remainder is given to the first column.
                Dim day_Count As Integer =
                    FormatShelfLifeByDay(
                        Rpt.ExistingField("fldDayHeader"), Rpt.ExistingField("txtDayResponse"),
                        originalShelfLifeDataTable, 1)

                'Determine day count for overflow paging.
                'This can be limited.
                Dim overflow_Count As Integer =
                    FormatShelfLifeByDay(
                        Rpt.ExistingField("fldDayHeaderOverflow"), Rpt.ExistingField("txtDayResponseOverflow"),
                        originalShelfLifeDataTable, 2)

                ' Each by-day sub-report shows only when its page received at least one day. With
                ' 15 or fewer days, the overflow page gets 0 and is hidden.
                SetSubreportVisibility("ResponseReport_SubShelfLife_ByDay", day_Count > 0)
                SetSubreportVisibility("ResponseReport_SubShelfLife_ByDay_PageN", overflow_Count > 0)
            Else
                'The ByDay Shelf Life sub-reports are hidden and the original one is shown.
                SetSubreportVisibility("ResponseReport_SubShelfLife", True)
                SetSubreportVisibility("ResponseReport_SubShelfLife_ByDay", False)
                SetSubreportVisibility("ResponseReport_SubShelfLife_ByDay_PageN", False)
            End If


            'As we are using modified DataTable as DataResource(Reference in XML file) for the Chart,
            'We have to set the Datay property manually
            Dim shelflifechartField As C1.C1Report.Field = Rpt.ExistingField("ResponseReport_SubShelfLifeChart")
            Dim actionField As C1.C1Report.Field = Rpt.ExistingField("ResponseReport_SubActions")

            ' The chart field is only touched when it exists in the definition. Its DataY is set
            ' to the series list built in setup, so the plotted columns match the runtime table.
            If Not shelflifechartField Is Nothing Then
                Dim chart As Chart = CType(shelflifechartField.Subreport.Fields("fldChart"), Chart)
                If _shouldShowChart Then
                    shelflifechartField.Visible = True
                    chart.DataY = _shelfLifeChartDataY
                Else
                    shelflifechartField.Visible = False
                End If
            End If

            'As An Action must be associated with a response, we have decided to hide the Action label and the 
            'associated actions if no response exists.
            If HideActions = False Then
                ' The actions sub-report's visibility follows HideActions, matching whether it was
                ' attached above.
                actionField.Visible = True
            Else
                actionField.Visible = False
            End If

        Catch ex As Exception
            ' Errors are logged rather than rethrown, so a failure part way through leaves the
            ' report with whatever layout had been applied so far.
            ErrLog.WriteToErrLog(ex, "clsResponseReport InitialiseReport", eErrorLevel.High)
        End Try

    End Sub

    ''' <summary>
    ''' ELLETIA-936: Sets the visibility of the named field and returns the field, or Nothing if it isn't found
    ''' </summary>
    Private Function SetSubreportVisibility(fieldNameOfContainer As String, visibility As Boolean) As C1.C1Report.Field
        ' A missing field is ignored and Nothing is returned. Callers that only toggle visibility
        ' do not have to check.
        Dim subReport As C1.C1Report.Field = Rpt.ExistingField(fieldNameOfContainer)
        If Not subReport Is Nothing Then
            subReport.Visible = visibility
        End If
        Return subReport
    End Function

    ''' <summary>
    ''' ELLETIA-936: Generates script statements to be executed in response to OnFormat event
    ''' </summary>
    ''' <returns>A single string containing the statements to execute</returns>
    Private Function GenerateScriptShelfLifeItem _
        (currentBodyField As String, currentDay As Integer) As String
        ' The bracketed flag column for the day. For example, day 7 gives "[QAFlagID_Day_7]",
        ' which the script reads for the current row.
        Dim adjustedDay As String = String.Format("[QAFlagID_Day_{0}]", currentDay)

        ' Produces report-script text for one day's body field. Flag 0 keeps black text on a
        ' background that alternates by the parity of _styleCtr. Flags 1, 2 and 3 use white text
        ' on green, amber and red backgrounds. The text is bold when the row's DUDay equals this
        ' day. Any other non-zero flag gives white text with the background left unchanged.
        Return String.Format(
            vbCrLf &
            "' Day {0} foreground" & vbCrLf &
            "IF {1} = 0 THEN" & vbCrLf &
                "    {2}.ForeColor = vbBlack" & vbCrLf &
            "ELSE" & vbCrLf &
                "    {3}.ForeColor = vbWhite" & vbCrLf &
            "END IF" & vbCrLf &
            "' Day {4} background" & vbCrLf &
            "IF {5} = 0 THEN" & vbCrLf &
                "    {6}.BackColor = IIF(_styleCtr mod 2 = 0, RGB(255,255,255), RGB(239,245,229))" & vbCrLf &
            "ELSEIF {7} = 1 THEN" & vbCrLf &
                "    {8}.BackColor = RGB(34,139,34) 'Green" & vbCrLf &
            "ELSEIF {9} = 2 THEN" & vbCrLf &
                "    {10}.BackColor = RGB(255,165,0) 'Amber" & vbCrLf &
            "ELSEIF {11} = 3 THEN" & vbCrLf &
                "    {12}.BackColor = vbRed" & vbCrLf &
            "END IF" & vbCrLf &
            "' DisplayUntil day is bolder than the rest" & vbCrLf &
            "IF [DUDay] = {13} Then" & vbCrLf &
                "    {14}.Font.Bold = True" & vbCrLf &
            "ELSE" & vbCrLf &
                "    {15}.Font.Bold = False" & vbCrLf &
            "END IF" & vbCrLf,
            currentDay, adjustedDay, currentBodyField, currentBodyField, currentDay, adjustedDay, currentBodyField,
            adjustedDay, currentBodyField, adjustedDay, currentBodyField, adjustedDay, currentBodyField, currentDay,
            currentBodyField, currentBodyField)
    End Function

    ''' <summary>
    ''' ELLETIA-936: Formats the Shelf Life By Day subreport into equal sized day columns
    ''' </summary>
    ''' <param name="fldDayHeader">Found header field, which will be used as the template for the first column.</param>
    ''' <param name="fldDayBody">Found body field, which will be used as the template for the first column.</param>
    ''' <param name="dtShelfLifeByDay">Data to be used to define the days available</param>
    ''' <param name="pageNumber">Page fold number to handle folding for overflows</param>
    ''' <returns>The number of days shown in the output</returns>
    Private Function FormatShelfLifeByDay _
        (fldDayHeader As C1.C1Report.Field, fldDayBody As C1.C1Report.Field, dtShelfLifeByDay As DataTable,
         pageNumber As Integer) As Integer
        ' Without both template fields nothing is laid out, and 0 is returned, which hides the
        ' matching sub-report.
        If (fldDayHeader Is Nothing) Or (fldDayBody Is Nothing) Then
            Return 0
        End If

        Dim listOfDays As New List(Of Integer)

        ' Extracts the day from a column name. "Day_7" gives 7. "ResponseID" and "QAFlagID_Day_7"
        ' (which becomes "QAFlagID_7") fail to parse and give -1, so only the Day_n columns are
        ' counted.
        Dim functionToGetDay As Func(Of String, Integer) =
                   Function(s As String) As Integer
                       Dim d As Integer
                       If Integer.TryParse(s.Replace("Day_", ""), d) Then
                           Return d
                       Else
                           Return -1
                       End If
                   End Function

        For Each col As DataColumn In dtShelfLifeByDay.Columns
            Dim dayNumber As Integer

            dayNumber = functionToGetDay(col.ColumnName)

            ' Keeps the days in column order, which the pivot made ascending.
            If dayNumber >= 0 And Not listOfDays.Contains(dayNumber) Then listOfDays.Add(dayNumber)
        Next

        'We assume we can fit 15 days on each page and still be readable.
        'ELLETIA-936: Paged to two pages, so assume 30 fits on two.
        If listOfDays.Count > 15 Then
            ' More than 15 days are split between two pages. For example, 23 days gives
            ' Ceiling(11.5) = 12, so page 1 takes the first 12 days and page 2 the remaining 11.
            ' With 15 or fewer, page 1 keeps all of them and page 2 gets none.
            Dim halfDays = Ceiling(listOfDays.Count / 2)
            If pageNumber = 1 Then
                listOfDays = listOfDays.Take(halfDays).ToList()
            ElseIf pageNumber = 2 Then
                listOfDays = listOfDays.Skip(halfDays).ToList()
            End If
        ElseIf (pageNumber = 2) Then
            listOfDays.Clear()
        End If

        If (listOfDays.Count < 1) Then
            Return 0
        End If

        ' The header width is divided by the day count and rounded to an Integer, and the first
        ' column takes whatever is left over. For example, 1000 over 3 columns gives 333 each and
        ' 334 for the first. 1000 over 6 columns gives 167 each and 165 for the first.
        Dim headerWidth = fldDayHeader.Width
        Dim columnCount As Integer = listOfDays.Count
        Dim columnAverageWidth As Integer = headerWidth / columnCount
        Dim columnFirstWidth As Integer = headerWidth - (columnAverageWidth * (columnCount - 1))
        Dim dayStartPos As Integer = fldDayHeader.Left
        Dim listOfPositions As New List(Of Tuple(Of Integer, Integer))()

        ' Positions are computed left to right from the header's left edge. Each later column
        ' starts where the previous one ends.
        listOfPositions.Add(New Tuple(Of Integer, Integer)(dayStartPos, columnFirstWidth))

        Dim nextPos = dayStartPos + columnFirstWidth
        For day As Integer = 1 To columnCount - 1
            listOfPositions.Add(New Tuple(Of Integer, Integer)(nextPos, columnAverageWidth))
            nextPos += columnAverageWidth
        Next

        If (listOfDays.Count <> listOfPositions.Count) Then
            Return 0
        End If

        ' The first day reuses the template header and body fields in place. Every later day gets
        ' cloned copies placed at the precomputed positions.
        Dim dayNo As Integer = listOfDays(0)
        Dim sCurrentDay = dayNo.ToString()
        Dim bodyFieldName As String = $"{fldDayBody.Name}"
        ' The script starts with a marker comment and gains one block per day, always in the same
        ' left-to-right order as the fields.
        Dim eventSubroutineScript As String = "'--Generated by clsResponseReport.FormatShelfLifeByDay--'"
        eventSubroutineScript &= GenerateScriptShelfLifeItem(bodyFieldName, sCurrentDay)

        ' The header label uses the translated word for "Day" when a translation function is
        ' available.
        Dim dayTranslationText = "Day"
        If TranslationFunction IsNot Nothing Then
            dayTranslationText = TranslationFunction("Day")
        End If

        ' A report expression, not fixed text. For example, day 7 shows "Day 7", with " *" added
        ' on rows whose DUDay is 7.
        fldDayHeader.Text =
            String.Format(
                _
                """{0} {1}"" & IIf([DUDay] = {2}, "" *"", """")",
                dayTranslationText, _
                sCurrentDay, sCurrentDay)
        fldDayHeader.Width = columnFirstWidth
        ' Shows the day's answer, followed by its comment in parentheses when the comment is not
        ' null.
        fldDayBody.Text = _
            String.Format(
                _
                "[Day_{0}] & IIF(ISNULL([Comments_Day_{1}]),"""","" ("" & [Comments_Day_{2}] & "")"")", _
                sCurrentDay, sCurrentDay, sCurrentDay)
        fldDayBody.Width = columnFirstWidth

        For iDay As Integer = 1 To columnCount - 1
            dayNo = listOfDays(iDay)
            sCurrentDay = dayNo.ToString()

            Dim newHeaderField As Object = fldDayHeader.Clone()
            With newHeaderField
                .Text = _
                    String.Format(
                        _
                        """{0} {1}"" & IIf([DUDay] = {2}, "" *"", """")",
                        dayTranslationText, _
                        sCurrentDay, sCurrentDay)
                .Width = listOfPositions(iDay).Item2
                .Left = listOfPositions(iDay).Item1
                ' Cloned headers are added to the template's parent report so they sit beside the
                ' first column.
                fldDayHeader.ParentReport.Fields.Add(newHeaderField)
            End With

            Dim newBodyField As Object = fldDayBody.Clone()
            With newBodyField
                ' Each clone gets a unique name such as txtDayResponse_7, because the generated
                ' script addresses each body field by name to set its colours and weight.
                .Name = fldDayBody.Name & $"_{sCurrentDay}"
                .Text =
                    String.Format(
                        "Day_{0} & IIF(ISNULL([Comments_Day_{1}]),"""","" ("" & [Comments_Day_{2}] & "")"")",
                        sCurrentDay, sCurrentDay,
                         sCurrentDay)
                .Width = listOfPositions(iDay).Item2
                .Left = listOfPositions(iDay).Item1
                fldDayHeader.ParentReport.Fields.Add(newBodyField)
                eventSubroutineScript &= GenerateScriptShelfLifeItem(.Name, sCurrentDay)
            End With
        Next

        ' The whole script replaces the body section's OnFormat, so every row recolours and bolds
        ' each day column as it is formatted.
        fldDayBody.ParentSection.OnFormat = eventSubroutineScript

        ' The number of days laid out on this page, which the caller uses to show or hide the
        ' page's sub-report.
        Return listOfDays.Count
    End Function

    ''' <summary>
    ''' When the configuration option is on and the table has a FullName column, every row's name is
    ''' blanked in place. If the table is Nothing, the null-conditional test yields Nothing, which
    ''' If treats as False, so nothing changes.
    ''' </summary>
    Private Sub ExcludeUserNameInResponseReport(ByVal table As DataTable)
        Dim config As New clsConfig
        Dim hideUserSigningElectronicSignatureOnQCCheckReports = _
            config.GetBooleanSetting(clsConfig.eOptionID.HideUserDetailsOnQCCheckReport)
        If hideUserSigningElectronicSignatureOnQCCheckReports Then
            If table?.Columns.Contains("FullName") Then
                For index = 0 To table.Rows.Count - 1
                    table.Rows(index)("FullName") = ""
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Fills the ByRef subject and message from the summary alert query, substituting placeholders
    ''' row by row. The result is reportExists when the first row has neither a subject nor a body.
    ''' It is didSave otherwise, including when there are no rows, in which case the ByRef values
    ''' are unchanged. It is False after an error.
    ''' </summary>
    Public Function SetupMessage(ByRef customSubject As String, ByRef customMessage As String, didSave As Boolean, reportExists As Boolean) As Boolean
        Try
            Hourglass(True)

            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "QRY_Response_SummaryAlert"
            myCMD.Parameters.AddWithValue("@UserID", UserID)

            Dim dataTable As DataTable = DataFunctions.openDataTable(myCMD)

            If dataTable.Rows.Count > 0 Then
                Dim row As DataRow = dataTable.Rows(0)
                ' With no subject and no body template, the caller's subject and message are left
                ' as they came in.
                If IsNull(row("Subject")) And IsNull(row("MessageBody")) Then
                    Return reportExists
                End If
                If Not IsNull(row("Subject")) Then
                    customSubject = ConvString(row("Subject"))
                End If
                If Not IsNull(row("MessageBody")) Then
                    customMessage = ConvString(row("MessageBody"))
                End If

                ' Rows are expected grouped by ResponseID. The id of the first row starts the
                ' first message block.
                Dim currentID As Integer = ConvInteger(row("ResponseID"), 0)
                Dim messageStringBuilder As New StringBuilder()

                ' The loop covers every row, including the first again. Each time the ResponseID
                ' changes, the finished block is appended with a dashed separator, and the body
                ' template is reloaded from that row when it is not null. For example, rows for
                ' responses 1, 1 and 2 produce two blocks.
                For Each row In dataTable.Rows

                    If currentID <> ConvInteger(row("ResponseID"), 0) Then
                        If Not IsNull(customMessage) Then
                            messageStringBuilder.AppendLine(customMessage)
                            messageStringBuilder.AppendLine("-----------------")
                        End If

                        If Not IsNull(row("MessageBody")) Then
                            customMessage = ConvString(row("MessageBody"))
                        End If

                    End If
                    For Each dc As DataColumn In dataTable.Columns
                        ' Every column of the current row can fill a [System(column name)] token
                        ' in both the subject and the message. Once a token has been replaced,
                        ' later rows cannot change it.
                        customSubject = customSubject.Replace("[System(" & dc.ColumnName & ")]", ConvString(row(dc.ColumnName)))
                        customMessage = customMessage.Replace("[System(" & dc.ColumnName & ")]", ConvString(row(dc.ColumnName)))
                    Next dc
                    ' Header and response tokens are keyed by the row's AssessmentHeaderID, so
                    ' each row fills the tokens for its own header.
                    customSubject = customSubject.Replace("[Header(" & ConvString(row("AssessmentHeaderID")) & ")]", ConvString(row("HeaderText")))
                    customMessage = customMessage.Replace("[Header(" & ConvString(row("AssessmentHeaderID")) & ")]", ConvString(row("HeaderText")))

                    'ELLETIA-585 Added our new field 7-7-2016
                    customSubject = customSubject.Replace("[Response(" & ConvString(row("AssessmentHeaderID")) & ")]", ConvString(row("ResponseText")))
                    customMessage = customMessage.Replace("[Response(" & ConvString(row("AssessmentHeaderID")) & ")]", ConvString(row("ResponseText")))

                    ' Remembers this row's response so the next row can detect the start of a new
                    ' block.
                    currentID = ConvInteger(row("ResponseID"), 0)
                Next

                If Not IsNull(customMessage) Then
                    messageStringBuilder.AppendLine(customMessage)
                End If
                ' The returned message is the joined blocks, each ending with a line break. The
                ' subject is not reset between responses.
                customMessage = messageStringBuilder.ToString()
            End If

            Return didSave
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponseReport ExportToPDF", eErrorLevel.High)
            Return False
        Finally
            ' The hourglass is cleared on every exit path, including the early return and the
            ' error path.
            Hourglass(False)
        End Try
    End Function


    ''' <summary>
    ''' Fills the user's temporary response selection from actions of the current assessment type
    ''' within the date range. Errors are only logged, so the caller cannot tell whether it
    ''' succeeded.
    ''' </summary>
    Public Sub FillSelected_FromActions(pDateFrom As Date, pDateTo As Date)
        Try

            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "APP_TEMP_Selected_Response_SelectedAction"
            myCMD.Parameters.AddWithValue("@AssessmentTypeID", AssessmentTypeId)
            myCMD.Parameters.AddWithValue("@UserID", UserID)
            myCMD.Parameters.AddWithValue("@DateFrom", pDateFrom)
            myCMD.Parameters.AddWithValue("@DateTo", pDateTo)

            myCMD.ExecuteNonQuery()


        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponseReport FillSelected_FromActions", eErrorLevel.High)
        End Try

    End Sub


    ''' <summary>
    ''' Runs two procedures in order for the user: first the QA-flag selection, then the response
    ''' summary selection limited by dates, alert period and the optional assessment filters. It
    ''' returns False if either call fails.
    ''' </summary>
    Public Function FillSelected_PeriodAlerts(qaFlagId As Integer, assessmentId As Integer, startDate As Date, endDate As Date) As Boolean
        Try

            Dim myCMD As New SqlClient.SqlCommand
            With myCMD
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "APP_TEMP_SelectedItem_QAFlag"
                .Parameters.AddWithValue("@UserID", UserID)

                ' For an Integer, comparing with Nothing means comparing with 0, so a flag id of 0
                ' leaves @QAFlagID out of the call.
                If Not qaFlagId = Nothing Then
                    .Parameters.AddWithValue("@QAFlagID", qaFlagId)
                End If

                .ExecuteNonQuery()
            End With

            myCMD = New SqlClient.SqlCommand
            With myCMD
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_ResponseSummary_FillSelected"

                ' The assessment type and assessment filters are only sent when positive. A value
                ' of 0 or less leaves them out.
                If AssessmentTypeId > 0 Then
                    .Parameters.AddWithValue("@AssessmentTypeID_LIST", AssessmentTypeId)
                End If

                If assessmentId > 0 Then
                    .Parameters.AddWithValue("@AssessmentID", assessmentId)
                End If

                .Parameters.AddWithValue("@DateFrom", startDate)

                .Parameters.AddWithValue("@DateTo", endDate)
                .Parameters.AddWithValue("@AlertPeriod", AlertPeriod)
                .Parameters.AddWithValue("@UserID", UserID)

                .ExecuteNonQuery()
            End With

            Return True

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponseReport FillSelected_PeriodAlerts", eErrorLevel.High)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Fills the selection from a PO reference for the current assessment type. It returns True on
    ''' success and False after a logged error.
    ''' </summary>
    Public Function FillSelected_FromPO(PO As String) As Boolean
        Try
            Dim myCMD As New SqlClient.SqlCommand
            With myCMD
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_Response_FillSelectedFromPO"
                .Parameters.AddWithValue("@AssessmentTypeID_LIST", AssessmentTypeId)
                .Parameters.AddWithValue("@PO", PO)
                .Parameters.AddWithValue("@UserID", UserID)

                .ExecuteNonQuery()
            End With

            Return True

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponseReport FillSelected_PeriodAlerts", eErrorLevel.High)
            Return False
        End Try

    End Function
End Class

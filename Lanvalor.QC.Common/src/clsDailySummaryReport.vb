' Builds the daily summary report from a chain of stored procedures. InitialiseReport first runs a
' fill step unless TempSelectedFilled is set, then loads the report layout and fetches the main
' table. It then attaches one sub-report table per procedure, and most of those procedures are
' called with only @UserID. The four filter properties use directly set values and otherwise fall
' back to the first and second details of ReportFilterContent. Those filters feed both the main
' query and the corrective-action query. The time-chart data is pivoted in memory, and its column
' list is handed to the chart only after the layout initialises.
Imports System.Data.SqlClient

Public Class clsDailySummaryReport
    Inherits QCReport

    ''' <summary>
    ''' Blank (Ids = 0) for no filter
    ''' </summary>
    ''' <remarks>Obsolete</remarks>
    Private _reportFilterIdFilterBy As Integer = 0

    ''' <summary>
    ''' Blank (Ids = 0) for no filter
    ''' </summary>
    ''' <remarks>Obsolete</remarks>
    Private _reportFilterId2FilterBy As Integer = 0

    ''' <summary>
    ''' The specific text in the ReportFilterId e.g. For Dept This would be specific dept names
    ''' </summary>
    ''' <remarks>Obsolete</remarks>
    Private _reportFiltersText As List(Of String)

    ''' <summary>
    ''' The specific text in the ReportFilterId2
    ''' </summary>
    ''' <remarks>Obsolete</remarks>
    Private _reportFilters2Text As List(Of String)

    ''' <summary>
    ''' The getter returns the directly set id when it is nonzero, otherwise the id of
    ''' ReportFilterContent.Detail(1), or 0 when no content is set. InitialiseReport treats anything
    ''' not above 0 as "no first filter" and sends no first-filter parameters.
    ''' </summary>
    Public Property ReportFilterIdFilterBy As Integer
        <Obsolete("Use: rpt.ReportFilterContent = uxFilter.FilterContent.SetProperties()")>
        Set(ByVal value As Integer)
            _reportFilterIdFilterBy = value
        End Set
        Get
            If _reportFilterIdFilterBy <> 0 Then
                Return _reportFilterIdFilterBy
            Else
                If ReportFilterContent IsNot Nothing Then
                    Return CInt(Me.ReportFilterContent.Detail(1).ReportFilterId)
                Else
                    Return 0
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same fallback as ReportFilterIdFilterBy, but for the second filter, taken from
    ''' ReportFilterContent.Detail(2).
    ''' </summary>
    Public Property ReportFilterId2FilterBy As Integer
        <Obsolete("Use: rpt.ReportFilterContent = uxFilter.FilterContent.SetProperties()")>
        Set(ByVal value As Integer)
            _reportFilterId2FilterBy = value
        End Set
        Get
            If _reportFilterId2FilterBy <> 0 Then
                Return _reportFilterId2FilterBy
            Else
                If ReportFilterContent IsNot Nothing Then
                    Return CInt(Me.ReportFilterContent.Detail(2).ReportFilterId)
                Else
                    Return 0
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' A list set here wins whenever it is not Nothing, even if it is empty; only then does the
    ''' getter read Detail(1).Texts(). InitialiseReport reads it only when ReportFilterIdFilterBy is
    ''' above 0.
    ''' </summary>
    Public Property ReportFiltersText As List(Of String)
        <Obsolete("Use: rpt.ReportFilterContent = uxFilter.FilterContent.SetProperties()")>
        Set(ByVal value As List(Of String))
            _reportFiltersText = value
        End Set
        Get
            If _reportFiltersText IsNot Nothing Then
                Return _reportFiltersText
            Else
                Return Me.ReportFilterContent.Detail(1).Texts()
            End If
        End Get
    End Property

    ''' <summary>
    ''' Mirrors ReportFiltersText for the second filter, falling back to Detail(2).Texts().
    ''' </summary>
    Public Property ReportFilters2Text As List(Of String)
        <Obsolete("Use: rpt.ReportFilterContent = uxFilter.FilterContent.SetProperties()")>
        Set(ByVal value As List(Of String))
            _reportFilters2Text = value
        End Set
        Get
            If _reportFilters2Text IsNot Nothing Then
                Return _reportFilters2Text
            Else
                Return Me.ReportFilterContent.Detail(2).Texts()
            End If
        End Get
    End Property

    ''' <summary>
    ''' When True, InitialiseReport skips the RPT_DailySummary_FillSelected call. Nothing in this
    ''' class sets it, so it stays False unless a caller changes it.
    ''' </summary>
    Public Property TempSelectedFilled As Boolean = False

    Protected Overrides Sub InitialiseReport()
        Try
            Dim cmd As New SqlCommand

            'Fill Selected
            If Not TempSelectedFilled Then
                ' The fill procedure runs before every other query here, and ExecuteNonQuery
                ' discards any rows it returns. Unlike the sub-report procedures below, it also
                ' receives the assessment type list.
                cmd.Connection = SystemGlobals.myDb.cnn
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = "RPT_DailySummary_FillSelected"

                With cmd
                    .Parameters.AddWithValue("@UserID", Me.UserID)
                    .Parameters.AddWithValue("@AssessmentTypeID_LIST", Me.AssessmentTypeIdList)
                    .ExecuteNonQuery()
                End With

            End If

            ' The layout has to be loaded before Rpt.InitialiseReport runs at the end, because the
            ' field lookups there depend on it.
            Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

            cmd = New SqlCommand
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_DailySummary"

                .Parameters.AddWithValue("@UserID", Me.UserID)
                .Parameters.AddWithValue("@DateFrom", Me.DateFrom)
                ' DateFrom is passed as is, while DateTo goes through
                ' LocalizationFunctions.EndOfDate first; the corrective-action query below repeats
                ' this pairing.
                .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(Me.DateTo))

                ' Filter parameters are added only for a positive id, so with no filter the
                ' procedure gets neither parameter. Example: id 3 with texts Bakery and Dairy
                ' sends @ReportFilterID = 3 and @FilterText = "Bakery,Dairy".
                If ReportFilterIdFilterBy > 0 Then
                    .Parameters.AddWithValue("@ReportFilterID", ReportFilterIdFilterBy)
                    .Parameters.AddWithValue("@FilterText", String.Join(",", ReportFiltersText.ToArray()))
                End If

                If ReportFilterId2FilterBy > 0 Then
                    .Parameters.AddWithValue("@ReportFilter2ID", ReportFilterId2FilterBy)
                    .Parameters.AddWithValue("@FilterText2", String.Join(",", ReportFilters2Text.ToArray()))
                End If

                .Parameters.AddWithValue("@AssessmentTypeID_LIST", Me.AssessmentTypeIdList)

            End With

            Rpt.ReportDataTable = DataFunctions.OpenDataTable(cmd)
            Rpt.ReportName = "DailySummaryReport"


            '------------------------------- Sub Reports -------------------------------

            'Question Red Flags
            cmd = New SqlCommand
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_DailySummary_RedQuestions"

                .Parameters.AddWithValue("@UserID", Me.UserID)

            End With
            ' Each sub-report pairs a table with a name. The names DailySummaryReport_SubTimeChart
            ' and DailySummaryReport_SubUser are also the field names looked up after
            ' Rpt.InitialiseReport.
            Dim sr As Lanvalor.QC.Common.clsSubReport = New Lanvalor.QC.Common.clsSubReport(DataFunctions.OpenDataTable(cmd), "DailySummaryReport_SubQuestions")
            Rpt.SubReports.Add(sr)


            'Supplier Red Flags
            cmd = New SqlCommand
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_DailySummary_RedSuppliers"

                .Parameters.AddWithValue("@UserID", Me.UserID)

            End With
            sr = New Lanvalor.QC.Common.clsSubReport(DataFunctions.OpenDataTable(cmd), "DailySummaryReport_SubSuppliers")
            Rpt.SubReports.Add(sr)

            'Stock Red Flags
            cmd = New SqlCommand
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_DailySummary_RedStockCode"

                .Parameters.AddWithValue("@UserID", Me.UserID)

            End With
            sr = New Lanvalor.QC.Common.clsSubReport(DataFunctions.OpenDataTable(cmd), "DailySummaryReport_SubStockCode")
            Rpt.SubReports.Add(sr)

            'User Summaries
            cmd = New SqlCommand
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_DailySummary_User"

                .Parameters.AddWithValue("@UserID", Me.UserID)

            End With
            sr = New Lanvalor.QC.Common.clsSubReport(DataFunctions.OpenDataTable(cmd), "DailySummaryReport_SubUser")
            Rpt.SubReports.Add(sr)

            'Activity By Time Chart
            cmd = New SqlCommand
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_DailySummary_TimeChart"

                .Parameters.AddWithValue("@UserID", Me.UserID)

            End With
            ' The raw rows hold one count per hour and assessment type. They are pivoted into
            ' dtChart, which has one row per hour and one integer column per assessment type.
            Dim dtRes = DataFunctions.OpenDataTable(cmd)
            Dim dtChart = New DataTable("DailySummaryReport_SubTimeChart")

            Dim colQuestions As String = String.Empty

            dtChart.Columns.Add("EndDate_Hour", GetType(Integer))

            For Each row As DataRow In dtRes.Rows
                'First generate our own column names and the x-axis loading
                Dim colName As String = CStr(row("AssessmentType"))

                ' A new assessment type gets a column whose DefaultValue of 0 covers rows added
                ' later. Rows that already exist are set to 0 by the loop, so no hour is left
                ' without a value for that type.
                If Not dtChart.Columns.Cast(Of DataColumn).Any(Function(col) col.ColumnName = colName) Then
                    dtChart.Columns.Add(colName, GetType(Integer))
                    dtChart.Columns(colName).DefaultValue = 0

                    For Each r As DataRow In dtChart.Rows
                        r(colName) = 0
                    Next

                    'Add the column number to the y-axis numbers
                    If Not SystemGlobals.IsNull(colQuestions) Then colQuestions = colQuestions & ";"
                    ' Each new column name is bracketed and appended to colQuestions. A semicolon
                    ' goes in first when SystemGlobals.IsNull reports that colQuestions already
                    ' holds something.
                    colQuestions = colQuestions & "[" & colName & "]"
                End If

                ' Only one row per hour can exist, because a row is added only when none matches.
                ' If the same hour and type appear twice, the later NumChecks overwrites the
                ' earlier one. Example: (9, Audit, 4), (9, Spot, 2), (10, Audit, 1) gives hour 9
                ' Audit=4 Spot=2 and hour 10 Audit=1 Spot=0.
                Dim sel = dtChart.Select("EndDate_Hour='" & row("EndDate_Hour") & "'")
                If sel.Length > 0 Then
                    sel(0)(colName) = row("NumChecks")
                Else
                    Dim newRow = dtChart.NewRow()
                    newRow("EndDate_Hour") = row("EndDate_Hour")
                    newRow(colName) = row("NumChecks")
                    dtChart.Rows.Add(newRow)
                End If
                dtChart.AcceptChanges()

            Next

            sr = New Lanvalor.QC.Common.clsSubReport(dtChart, "DailySummaryReport_SubTimeChart")
            Rpt.SubReports.Add(sr)

            'Activity By Time
            cmd = New SqlCommand
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_DailySummary_Time"

                .Parameters.AddWithValue("@UserID", Me.UserID)

            End With

            sr = New Lanvalor.QC.Common.clsSubReport(DataFunctions.OpenDataTable(cmd), "DailySummaryReport_SubTime")
            Rpt.SubReports.Add(sr)

            ' Corrective action
            cmd = New SqlCommand
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_DailySummary_CorrectiveAction"

                .Parameters.AddWithValue("@UserID", Me.UserID)
                .Parameters.AddWithValue("@DateFrom", Me.DateFrom)
                .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(Me.DateTo))

                If ReportFilterIdFilterBy > 0 Then
                    .Parameters.AddWithValue("@CAFilterTypeID1", ReportFilterIdFilterBy)
                    ' The corrective-action query gets the filter ids rather than the texts,
                    ' joined with commas and read straight from ReportFilterContent. For example,
                    ' ids 4 and 7 become "4,7". The filter type comes from the same properties as
                    ' the main query.
                    .Parameters.AddWithValue("@CAFilterID1_LIST", String.Join(",", (ReportFilterContent.Detail(1).IDs.Select(Function(x) x.ToString)).ToArray))
                End If

                If ReportFilterId2FilterBy > 0 Then
                    .Parameters.AddWithValue("@CAFilterTypeID2", ReportFilterId2FilterBy)
                    .Parameters.AddWithValue("@CAFilterID2_LIST", String.Join(",", (ReportFilterContent.Detail(2).IDs.Select(Function(x) x.ToString)).ToArray))
                End If

            End With

            sr = New Lanvalor.QC.Common.clsSubReport(DataFunctions.OpenDataTable(cmd), "DailySummaryReport_SubCA")
            Rpt.SubReports.Add(sr)


            ' A custom report
            Dim config = New clsConfig()
            ' An optional extra sub-report whose stored procedure name comes from configuration.
            ' It is added only when that name is longer than one character, and it receives only
            ' @UserID.
            Dim cmdCustom = SystemGlobals.ConvString(config.GetSetting(clsConfig.eOptionID.OverallSummarySubCommand))
            If cmdCustom.Length > 1 Then
                cmd = New SqlCommand
                With cmd
                    .Connection = SystemGlobals.myDb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = cmdCustom

                    .Parameters.AddWithValue("@UserID", Me.UserID)

                End With
                sr = New Lanvalor.QC.Common.clsSubReport(DataFunctions.OpenDataTable(cmd), "DailySummaryReport_SubCustom")
                Rpt.SubReports.Add(sr)
            End If

            ' The layout's fields exist only after Rpt.InitialiseReport succeeds. The chart's
            ' y-data columns and the user-summary visibility are therefore set only when it
            ' returns True.
            If Rpt.InitialiseReport Then

                ' colQuestions names exactly the assessment-type columns created in the pivot
                ' above, so the chart plots one y-value set for each type found in the data.
                CType(Rpt.Report.Fields("DailySummaryReport_SubTimeChart").Subreport.Fields("fldChart"), C1.C1Report.CustomFields.Chart).DataY =
                        colQuestions

                ' The user summaries sub-report's data is still fetched and attached above; this
                ' setting only hides its field in the finished layout.
                If config.GetBooleanSetting(clsConfig.eOptionID.HideUserSummariesFromReports) = True Then
                    Rpt.Report.Fields("DailySummaryReport_SubUser").Visible = False
                End If

            End If
        Catch ex As Exception
            ' The error is logged and rethrown, so a report that fails to build is not shown.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsDailySummaryReport InitialiseReport", eErrorLevel.High, "", False, 0)
            Throw

        End Try
    End Sub


End Class

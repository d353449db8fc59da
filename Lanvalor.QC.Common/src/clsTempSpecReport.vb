''' <summary>
''' Builds the data for a report from two stored procedures and binds it to a report layout. The
''' first procedure receives the date range, user and up to two filter tiers. The second receives
''' the same date range and user plus up to two group-by IDs, and its result is stored as the "Main"
''' table. The two group-by IDs live at index 0 and 1 of the inherited GroupByIDs list. The filter
''' spec is set to return assessments, and grouping is capped at two tiers.
''' </summary>
Public Class clsTempSpecReport
    Inherits QCReport

    ''' <summary>
    ''' First group-by ID, held at index 0 of GroupByIDs. Reads 0 when the list is Nothing or empty.
    ''' </summary>
    Public Property ReportFilterID_GroupBy() As Integer
        Get
            If GroupByIDs Is Nothing Then
                Return 0
            Else
                Return GroupByIDs.FirstOrDefault
            End If
        End Get
        Set(ByVal value As Integer)
            If GroupByIDs Is Nothing Then
                GroupByIDs = New Integer() {value}.ToList
            Else
                If GroupByIDs.Count > 0 Then
                    GroupByIDs(0) = value
                Else
                    GroupByIDs.Add(value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Second group-by ID, at index 1. The setter appends when the list holds fewer than two
    ''' entries, so set ReportFilterID_GroupBy first: on an empty list, setting this to 5 gives {5},
    ''' which then reads back as the first group-by while this property reads 0.
    ''' </summary>
    Public Property ReportFilterID_GroupBy2() As Integer
        Get
            If GroupByIDs Is Nothing Then
                Return 0
            Else
                Return GroupByIDs.Skip(1).FirstOrDefault
            End If
        End Get
        Set(ByVal value As Integer)
            If GroupByIDs Is Nothing Then
                GroupByIDs = New Integer() {value}.ToList
            Else
                If GroupByIDs.Count > 1 Then
                    GroupByIDs(1) = value
                Else
                    GroupByIDs.Add(value)
                End If
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property ReportFilterSpec() As clsReportFilterSpec
        Get
            Dim RFS As clsReportFilterSpec
            RFS = MyBase.ReportFilterSpec
            RFS.ReturnFilterType = ReportFilterType.Assessment
            Return RFS
        End Get
    End Property


    ''' <summary>
    ''' The two-tier cap matches the two group-by parameters sent to RPT_TempSpec below.
    ''' </summary>
    Public Overrides ReadOnly Property GroupBySpec() As clsReportFilterSpec
        Get
            Dim GBS As clsReportFilterSpec
            GBS = MyBase.GroupBySpec
            GBS.MaxNumberOfTiers = 2
            Return GBS
        End Get
    End Property

    Protected Overrides Sub SetupDataTables()
        MyBase.SetupDataTables()
        Try
            Dim SC As New SqlClient.SqlCommand

            With SC
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_TempSpec_FillSelected"

                .Parameters.AddWithValue("@DateFrom", DateFrom)
                ' Both commands pass DateTo through EndOfDate, so the two procedures get the same
                ' upper bound.
                .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(DateTo))
                .Parameters.AddWithValue("@UserID", UserID)

                ' Filter parameters are sent only when a filter is applied. Detail is indexed from
                ' 1, tier 2 is added only when there are at least two tiers, and IDs and texts go
                ' as comma-joined strings.
                If ReportFilterContent.IsFilterApplied Then
                    .Parameters.AddWithValue("@FilterTypeID1", CInt(ReportFilterContent.Detail(1).ReportFilterId))
                    .Parameters.AddWithValue("@FilterID1_LIST", ReportFilterContent.Detail(1).IDs.ToCSV(","))
                    .Parameters.AddWithValue("@FilterText1_LIST", ReportFilterContent.Detail(1).Texts.ToCSV(","))

                    If ReportFilterContent.NumberOfTiers > 1 Then
                        .Parameters.AddWithValue("@FilterTypeID2", CInt(ReportFilterContent.Detail(2).ReportFilterId))
                        .Parameters.AddWithValue("@FilterID2_LIST", ReportFilterContent.Detail(2).IDs.ToCSV(","))
                        .Parameters.AddWithValue("@FilterText2_LIST", ReportFilterContent.Detail(2).Texts.ToCSV(","))
                    End If
                End If

                ' The filter values reach the server only through this call; the second command
                ' below carries only user, dates and group-by IDs.
                .ExecuteNonQuery()
            End With

            SC = New SqlClient.SqlCommand
            With SC
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_TempSpec"

                With .Parameters
                    .AddWithValue("@UserID", UserID)
                    .AddWithValue("@DateFrom", DateFrom)
                    .AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(DateTo))

                    ' Each is 0 when that group-by tier is unset.
                    .AddWithValue("@GroupBy", ReportFilterID_GroupBy)
                    .AddWithValue("@GroupBy2", ReportFilterID_GroupBy2)
                End With
                ' Stored under "Main", the key InitialiseReport reads back.
                SetReportData(SC, "Main")
            End With

        Catch ex As Exception
            ' Errors from either call are logged at high level and not rethrown, so this method
            ' returns normally without a new "Main" table.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTempSpecReport ViewReport", eErrorLevel.High, "")
        End Try
    End Sub

    Protected Overrides Sub InitialiseReport()
        Try
            Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")
            Rpt.ReportDataTable = GetReportData("Main")
            Rpt.ReportName = "TempSpecReport"
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTempSpecReport ViewReport", eErrorLevel.High, "")
        End Try
    End Sub


End Class

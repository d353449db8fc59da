''' <summary>
''' Builds, runs and returns stored-procedure commands that store, clear and look up one user's
''' report filter, all tied to the user id fixed at construction. ApplyFilter writes the date range,
''' assessment types and up to two tiers of filter ids and texts in one call, under one of three
''' names chosen by filter type. The content overload maps a content object onto that call, and
''' ClearFilter passes placeholder values. A lookup takes two round trips: GetFilterLookupCommand
''' asks the database which procedure serves a filter and builds a command for it, and
''' GetFilterLookup runs that command and narrows the rows by search text. Methods with a Try block
''' log their exceptions and return a fallback value instead of rethrowing.
''' </summary>
Public Class clsReportFilter
    ''' <summary>
    ''' Sent as the user id by ApplyFilter, GetFilterByCommand, GetStockCodeFilterCommand and the
    ''' derived lookup command. It is ReadOnly, so it stays fixed for the object's life.
    ''' </summary>
    Private ReadOnly _userId As Integer

    ''' <summary>
    '''     Constructor
    ''' </summary>
    ''' <param name="userId">Not optional as may be an incomplete SystemGlobals.myUser at the time</param>
    Public Sub New(userId As Integer, filterType As ReportFilterType)
        _userId = userId
        Me.ReportFilterType = filterType
    End Sub

    Public Sub New(userId As Integer)
        Me.New(userId, ReportFilterType.Response)
    End Sub

    ''' <summary>
    ''' Reads SystemGlobals.myUser once, so that user must already be set. Later changes to it do
    ''' not reach this object.
    ''' </summary>
    Public Sub New()
        Me.New(SystemGlobals.myUser.UserID)
    End Sub


    ''' <summary>
    ''' GetFilterByCommand falls back to this when it is passed Unspecified. ApplyFilter and
    ''' ClearFilter never read it.
    ''' </summary>
    Public Property ReportFilterType As ReportFilterType

    ''' <summary>
    ''' Returns the combo command without running it. DeriveParameters reads the parameter list from
    ''' the server, so the three names set below must exist there. If one is missing, the failure is
    ''' logged and the partly built command is still returned.
    ''' </summary>
    Public Function GetFilterByCommand(Optional filterType As ReportFilterType = ReportFilterType.Unspecified, Optional doNotTranslate As Boolean = False) As SqlClient.SqlCommand
        Dim sqlComm As New SqlClient.SqlCommand

        Try
            If filterType = ReportFilterType.Unspecified Then
                filterType = Me.ReportFilterType
            End If

            sqlComm.Connection = SystemGlobals.myDb.cnn
            sqlComm.CommandType = CommandType.StoredProcedure
            sqlComm.CommandText = "QRY_ReportFilter_Combo"

            SqlClient.SqlCommandBuilder.DeriveParameters(sqlComm)
            sqlComm.Parameters("@UserID").Value = _userId
            sqlComm.Parameters("@ReportFilterType").Value = CInt(filterType)
            sqlComm.Parameters("@DoNotTranslate").Value = doNotTranslate
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReportFilter GetFilterByCommand", eErrorLevel.Medium)
        End Try

        Return sqlComm
    End Function

    ''' <summary>
    ''' Renames the first two columns ID and DisplayText. With search text, only its first word goes
    ''' to the server, wrapped in % signs, and the full text is then applied locally by SearchFor.
    ''' For example, "red apple" sends "%red%". Any failure is logged and returns Nothing; this
    ''' includes a Nothing command from GetFilterLookupCommand.
    ''' </summary>
    Public Function GetFilterLookup(reportFilterId As Integer, Optional searchText As String = Nothing) As DataTable
        Dim result As DataTable

        Try
            Dim isFilter As Boolean = Not String.IsNullOrEmpty(searchText)

            Dim sqlComm As SqlClient.SqlCommand = GetFilterLookupCommand(reportFilterId)

            ' Text made only of whitespace still counts as a filter. Its first word is Nothing, so
            ' "%%" is sent.
            If isFilter And sqlComm.Parameters.Contains("@SearchText") Then
                Dim firstWord As String = searchText.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault()
                sqlComm.Parameters("@SearchText").Value = String.Concat("%", firstWord, "%")
            End If

            Dim dt As DataTable = DataFunctions.OpenDataTable(sqlComm)

            If dt.Columns.Count > 0 Then
                dt.Columns(0).ColumnName = "ID"
            End If

            If dt.Columns.Count > 1 Then
                dt.Columns(1).ColumnName = "DisplayText"
            End If

            If isFilter Then
                result = LocalizationFunctions.SearchFor(dt, searchText)
            Else
                result = dt
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReportFilter GetFilterLookup", eErrorLevel.Medium)
            result = Nothing
        End Try

        Return result
    End Function

    ''' <summary>
    ''' First step: GetLookupCommand returns, as a scalar, the name of the procedure for this
    ''' filter. Second step: a new command is built for that name. An empty name gives Nothing.
    ''' ExecuteScalar needs SystemGlobals.myDb.cnn to be open already.
    ''' </summary>
    Public Function GetFilterLookupCommand(reportFilterId As Integer) As SqlClient.SqlCommand
        Dim lookupCommand As New SqlClient.SqlCommand()

        Try
            lookupCommand.Connection = SystemGlobals.myDb.cnn
            lookupCommand.CommandType = CommandType.StoredProcedure
            lookupCommand.CommandText = "QRY_ReportFilter_GetLookupCommand"

            With lookupCommand
                .Parameters.AddWithValue("@ReportFilterID", reportFilterId)
                Dim lookupSql As String = SystemGlobals.ConvString(.ExecuteScalar())

                If lookupSql = String.Empty Then
                    lookupCommand = Nothing
                Else
                    lookupCommand = New SqlClient.SqlCommand()
                    lookupCommand.Connection = SystemGlobals.myDb.cnn
                    lookupCommand.CommandType = CommandType.StoredProcedure
                    lookupCommand.CommandText = lookupSql
                    ' Only an input parameter named exactly @UserID is filled here. Others the
                    ' derived procedure declares, such as @SearchText, are left for the caller.
                    SqlClient.SqlCommandBuilder.DeriveParameters(lookupCommand)

                    'Default the UserID parameter
                    For i As Integer = 0 To lookupCommand.Parameters.Count - 1
                        If lookupCommand.Parameters(i).Direction = ParameterDirection.Input Then
                            Dim paramName As String = lookupCommand.Parameters(i).ParameterName
                            If paramName = "@UserID" Then
                                lookupCommand.Parameters(i).Value = _userId
                            End If
                        End If
                    Next
                End If
            End With
        Catch ex As Exception
            ' The command returned is whatever lookupCommand held when the exception was thrown.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReportFilter GetFilterLookupCommand", eErrorLevel.Medium)
        End Try

        Return lookupCommand
    End Function

    ''' <summary>
    ''' Converts the scalar from GetHasID with CBool. No row gives Nothing, which becomes False.
    ''' </summary>
    Public Function LookupHasId(reportFilterId As Integer) As Boolean
        Dim hasID As Boolean

        Try
            Dim sqlCommand As New SqlClient.SqlCommand
            sqlCommand.Connection = SystemGlobals.myDb.cnn
            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlCommand.CommandText = "QRY_ReportFilter_GetHasID"

            With sqlCommand
                .Parameters.AddWithValue("@ReportFilterID", reportFilterId)

                hasID = CBool(.ExecuteScalar)
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReportFilter LookupHasID", eErrorLevel.Medium)
            ' A DBNull scalar, which CBool cannot convert, also lands here.
            hasID = True ' assume true
        End Try

        Return hasID
    End Function

    ''' <summary>
    ''' Writes placeholder values: maximum dates, a single zero id, empty text and no tier 2. The
    ''' type passed is Unspecified, so the general name is used whatever ReportFilterType holds.
    ''' </summary>
    Public Function ClearFilter() As Boolean
        Return ApplyFilter(DateTime.MaxValue, DateTime.MaxValue, New List(Of Integer) From {0}, 0, New List(Of Integer) From {0}, New List(Of String) From {String.Empty}, Nothing, Nothing, Nothing, Nothing, ReportFilterType.Unspecified, Nothing, False)
    End Function

    ''' <summary>
    ''' Content that is Nothing clears the filter. Content failing MeetsSpec returns False without
    ''' writing anything. Only the first two tiers are passed on. With no tiers, the filter id is
    ''' Nothing and a single zero id and empty text are sent.
    ''' </summary>
    Public Function ApplyFilter(content As clsReportFilterContent, Optional useLocalChecksInOfflineMode As Boolean? = Nothing, Optional transactionId As Guid? = Nothing) As Boolean
        Dim result As Boolean

        If content Is Nothing Then
            result = ClearFilter()
        ElseIf content.MeetsSpec Then
            Dim filterType As ReportFilterType = content.FilterSpec.ReturnFilterType
            If content.NumberOfTiers >= 2 Then
                result = ApplyFilter(content.DateFrom, content.DateTo, content.AssessmentTypeIDs, content.Items(0).ReportFilterId, content.Items(0).IDs, content.Items(0).Texts, content.Items(1).ReportFilterId, content.Items(1).IDs, content.Items(1).Texts, useLocalChecksInOfflineMode, filterType, transactionId, content.HasTimeFilter())
            ElseIf content.NumberOfTiers >= 1 Then
                result = ApplyFilter(content.DateFrom, content.DateTo, content.AssessmentTypeIDs, content.Items(0).ReportFilterId, content.Items(0).IDs, content.Items(0).Texts, useLocalChecksInOfflineMode:=useLocalChecksInOfflineMode, specifiedReportFilterType:=filterType, transactionId:=transactionId, hasSpecificTimeFilter:=content.HasTimeFilter())
            Else
                result = ApplyFilter(content.DateFrom, content.DateTo, content.AssessmentTypeIDs, Nothing, New List(Of Integer) From {0}, New List(Of String) From {""}, useLocalChecksInOfflineMode:=useLocalChecksInOfflineMode, specifiedReportFilterType:=filterType, transactionId:=transactionId, hasSpecificTimeFilter:=content.HasTimeFilter())
            End If
        Else
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns True once the single write succeeds, or False after logging. CorrectiveAction and
    ''' StockCode have their own names; every other type uses the general one.
    ''' </summary>
    Public Function ApplyFilter(dateFrom As DateTime, dateTo As DateTime, lstAssessmentTypeId As List(Of Integer), reportFilterId As Integer?, lstFilterId As List(Of Integer), lstFilterText As List(Of String), Optional reportFilterId2 As Integer? = Nothing, Optional lstFilterId2 As List(Of Integer) = Nothing, Optional lstFilterText2 As List(Of String) = Nothing, Optional useLocalChecksInOfflineMode As Boolean? = Nothing, Optional specifiedReportFilterType As ReportFilterType = ReportFilterType.Unspecified, Optional transactionId As Guid? = Nothing, Optional hasSpecificTimeFilter As Boolean? = False) As Boolean
        Dim result As Boolean

        Try
            Dim tempTableName As String

            If specifiedReportFilterType = ReportFilterType.CorrectiveAction Then
                tempTableName = "APP_Temp_ReportFilter_CorrectiveAction"
            ElseIf New ReportFilterType() {ReportFilterType.StockCode}.Contains(specifiedReportFilterType) Then
                tempTableName = "APP_Temp_ReportFilter_StockCode"
            Else
                tempTableName = "APP_Temp_ReportFilter"
            End If


            ' Without a non-zero tier-2 id, all three tier-2 values go as Nothing. The tier-2
            ' lists are then never read, so they may be Nothing.
            Dim isTier2Filter As Boolean = (reportFilterId2.HasValue AndAlso reportFilterId2.Value <> 0)

            ' When hasSpecificTimeFilter is False and either date carries a time, both dates pass
            ' through StartOfDate and EndOfDate. For example, 10:30 to 16:00 on one day. When it
            ' is Nothing, the condition is not True, so the times are kept.
            If Not hasSpecificTimeFilter AndAlso ((dateFrom.TimeOfDay <> TimeSpan.Zero) Or (dateTo.TimeOfDay <> TimeSpan.Zero)) Then
                dateFrom = LocalizationFunctions.StartOfDate(dateFrom)
                dateTo = LocalizationFunctions.EndOfDate(dateTo)
            End If

            ' Earlier start dates are raised to this floor; all other dates pass unchanged.
            If dateFrom < #1/1/2001# Then dateFrom = #1/1/2001#

            ' Commas inside texts become "&comma;" so the comma-joined list still splits into the
            ' right items, e.g. "Smith, J" is sent as "Smith&comma; J". A Nothing text in the list
            ' throws, and the call returns False.
            SystemGlobals.myDb.ExecuteNonQuery(tempTableName,
                New With {
                    .UserID = _userId,
                    .DateFrom = dateFrom,
                    .DateTo = dateTo,
                    .AssessmentTypeID_LIST = LocalizationFunctions.ToCSV(lstAssessmentTypeId, ","),
                    .ReportFilterID1 = reportFilterId,
                    .FilterID_LIST1 = LocalizationFunctions.ToCSV(lstFilterId, ","),
                    .FilterText_LIST1 = LocalizationFunctions.ToCSV(lstFilterText.Select(Function(x) x.Replace(",", "&comma;")), ","),
                    .ReportFilterID2 = If(isTier2Filter, reportFilterId2, Nothing),
                    .FilterID_LIST2 = If(isTier2Filter, LocalizationFunctions.ToCSV(lstFilterId2, ","), Nothing),
                    .FilterText_LIST2 = If(isTier2Filter, LocalizationFunctions.ToCSV(lstFilterText2.Select(Function(x) x.Replace(",", "&comma;")), ","), Nothing),
                    .Offline = SystemGlobals.IsOffline(),
                    .SearchLocalChecksIfOffline = useLocalChecksInOfflineMode,
                    .TransactionID = transactionId
                },
                300)

            result = True

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReportFilter ApplyFilter", eErrorLevel.Medium)
            result = False
        End Try

        Return result
    End Function

    Public Function GetStockCodeFilterCommand() As SqlClient.SqlCommand
        Dim stockCodeFilterCommand As New SqlClient.SqlCommand()

        Try
            stockCodeFilterCommand.Connection = SystemGlobals.myDb.cnn
            stockCodeFilterCommand.CommandType = CommandType.StoredProcedure
            stockCodeFilterCommand.CommandText = "QRY_ReportFilter_StockCodeFilter"
            stockCodeFilterCommand.Parameters.AddWithValue("@UserID", _userId)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReportFilter GetStockCodeFilterCommand", eErrorLevel.Medium)
        End Try

        Return stockCodeFilterCommand
    End Function
End Class

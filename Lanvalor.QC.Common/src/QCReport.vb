' Base class for reports that share one user, filter, date range and grouping setup and that can
' be shown on screen, saved as PDF or exported to Excel. Each output method runs the same
' sequence: InitialiseData stores a temporary warehouse setting, applies the filter and any
' grouping in the database, and has the subclass fill the data tables. The subclass then builds
' the report layout in InitialiseReport, the output is written, and Cleanup clears the temporary
' settings and tables. Filter values live in a clsReportFilterContent once one is assigned, and in
' private fields before that, and the wrapper properties switch between the two. Data tables are
' collected in a private list plus an optional export setup table, which the Excel export places
' first.
Imports System.Data.SqlClient
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports RentaRio.Lanvalor.QC.Infrastructure
Imports RentaRio.Lanvalor.QC.Reporting
Imports RentaRio.Lanvalor.QC.Reporting.Reports


Public MustInherit Class QCReport
    Inherits BaseReport
    Implements IQCReport
    Implements IQCUserSpecificReport
    Implements IQCFilteredReport
    Implements IQCDateRangeReport
    Implements IQCGroupedReport
    Implements IQCSortable

    ''' <summary>
    ''' Shared by every instance. When it is set, TranslateFilteredText sends the word part of the
    ''' filter text through it.
    ''' </summary>
    Public Shared Property TranslationFunction As Func(Of String, String)
    ''' <summary>
    ''' Fallback filter spec that ReportFilterSpec returns only while no filter content has been
    ''' assigned.
    ''' </summary>
    Private ReadOnly _reportFilterSpec As New clsReportFilterSpec
    Private _userId As Integer = 0

    Private _assessmentTypeIDs As List(Of Integer)
    ''' <summary>
    ''' Becomes True on the first assignment to ReportFilterContent, even an assignment of Nothing.
    ''' ApplyFilter only runs when it is True.
    ''' </summary>
    Private _reportFilterContentHasBeenSet As Boolean = False
    Private _reportFilterContent As clsReportFilterContent
    Private _filterText As String = Nothing

    Public Sub New()
        Me.New(0)
    End Sub

    ''' <summary>
    ''' A value of 0 means the current user's ID is used when a current user exists. UserID is set
    ''' before Rpt is created, so the UserID setter does not touch Rpt here.
    ''' </summary>
    Public Sub New(initialUserId As Integer)
        If initialUserId = 0 And myUser IsNot Nothing Then
            initialUserId = myUser.UserID
        End If
        UserID = initialUserId
        Rpt = New clsReport With {.UserId = UserID}
        OutputInfo = New ReportOutputInfo(Nothing, ReportFailureType.NoFailure)
    End Sub

    ''' <summary>
    ''' Stored in the filter content when there is one, otherwise in the private field. Values set
    ''' before content exists are copied into it by the ReportFilterContent setter.
    ''' </summary>
    Public Property AssessmentTypeIDs As List(Of Integer)
        Get
            If ReportFilterContent Is Nothing Then
                Return _assessmentTypeIDs
            Else
                Return ReportFilterContent.AssessmentTypeIDs
            End If
        End Get
        Set(value As List(Of Integer))
            If ReportFilterContent Is Nothing Then
                _assessmentTypeIDs = value
            Else
                ReportFilterContent.AssessmentTypeIDs = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Comma-separated view of AssessmentTypeIDs. The getter returns an empty string for Nothing.
    ''' </summary>
    Public Property AssessmentTypeIdList As String
        Get
            Dim idList = AssessmentTypeIDs
            If idList Is Nothing Then
                Return String.Empty
            End If
            Return idList.ToCSV(",")
        End Get
        Set(value As String)
            ' Three cases: Nothing clears the list to Nothing, an empty string gives an empty
            ' list, and any other text is parsed.
            If value Is Nothing Then
                AssessmentTypeIDs = Nothing
                Return
            End If

            If String.IsNullOrEmpty(value) Then
                AssessmentTypeIDs = New List(Of Integer)
            Else
                ' Commas, semicolons, spaces and tabs all separate IDs, and empty pieces are
                ' dropped, so "3; 5,,7" gives 3, 5, 7. Any piece that is not a number makes CInt
                ' throw.
                AssessmentTypeIDs = value.Split({",", ";", " ", vbTab}, StringSplitOptions.RemoveEmptyEntries).Select(Function(x) CInt(x)).ToList
            End If
        End Set
    End Property

    ''' <summary>
    ''' The first non-Nothing assignment copies any assessment type IDs and filter text that were set
    ''' earlier into the new content, so values set before the content existed are kept. Later
    ''' assignments carry nothing over from the previous content. The flag is set even when the
    ''' value is Nothing.
    ''' </summary>
    Public Overridable Property ReportFilterContent As clsReportFilterContent Implements IQCFilteredReport.ReportFilterContent
        Get
            Return _reportFilterContent
        End Get
        Set(value As clsReportFilterContent)
            _reportFilterContentHasBeenSet = True

            If _reportFilterContent Is Nothing AndAlso value IsNot Nothing Then
                Dim existingAssessmentTypeIds = AssessmentTypeIDs
                Dim existingFilterText = FilterText

                _reportFilterContent = value
                If existingAssessmentTypeIds IsNot Nothing Then
                    _reportFilterContent.AssessmentTypeIDs = existingAssessmentTypeIds
                End If

                If existingFilterText IsNot Nothing Then
                    _reportFilterContent.FilterText = existingFilterText
                End If
            Else
                _reportFilterContent = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the spec of the filter content when there is one, otherwise the private default
    ''' spec.
    ''' </summary>
    Public Overridable ReadOnly Property ReportFilterSpec As clsReportFilterSpec Implements IQCFilteredReport.ReportFilterSpec
        Get
            If ReportFilterContent IsNot Nothing Then
                Return ReportFilterContent.FilterSpec
            Else
                Return _reportFilterSpec
            End If
        End Get
    End Property

    Public Property FilterText As String Implements IQCFilteredReport.FilterText
        Get
            If ReportFilterContent Is Nothing Then
                Return _filterText
            Else
                Return ReportFilterContent.FilterText
            End If
        End Get
        Set(value As String)
            If ReportFilterContent Is Nothing Then
                _filterText = value
            Else
                ReportFilterContent.FilterText = value
            End If
        End Set
    End Property

    Private _isFilterApplied As Boolean?
    ''' <summary>
    ''' A value that was set explicitly always wins. Otherwise the filter counts as applied only
    ''' when content exists and has at least one tier.
    ''' </summary>
    Public Property IsFilterApplied As Boolean Implements IQCFilteredReport.IsFilterApplied
        Get
            If _isFilterApplied.HasValue Then
                Return _isFilterApplied.Value
            End If

            Return ReportFilterContent IsNot Nothing AndAlso ReportFilterContent.NumberOfTiers > 0
        End Get
        Set(value As Boolean)
            _isFilterApplied = value
        End Set
    End Property

    ''' <summary>
    ''' Also True when content was assigned but has zero tiers. ApplyGrouping passes this value to
    ''' the database.
    ''' </summary>
    Public ReadOnly Property IsAnyFilterApplied As Boolean
        Get
            Return IsFilterApplied Or (_reportFilterContentHasBeenSet And ReportFilterContent IsNot Nothing) 'for if we need to apply filtering for a report where we want to disable the ability to change the filter, e.g. on member details
        End Get
    End Property

    Private _dateFrom As Date?
    ''' <summary>
    ''' Priority is an explicitly set value, then the filter content's date, then the start of
    ''' today. The setter writes both the content and the field, so later reads return the field
    ''' value.
    ''' </summary>
    Public Property DateFrom As Date Implements IQCDateRangeReport.DateFrom
        Get
            If _dateFrom.HasValue Then Return _dateFrom.Value

            If ReportFilterContent Is Nothing Then
                Return _dateFrom.GetValueOrDefault(StartOfDate(Now))
            Else
                Return ReportFilterContent.DateFrom
            End If
        End Get
        Set(value As Date)
            If ReportFilterContent IsNot Nothing Then ReportFilterContent.DateFrom = value
            _dateFrom = value
        End Set
    End Property

    Private _dateTo As Date?
    ''' <summary>
    ''' Same priority as DateFrom, with the end of today as the last fallback.
    ''' </summary>
    Public Property DateTo As Date Implements IQCDateRangeReport.DateTo
        Get
            If _dateTo.HasValue Then Return _dateTo.Value

            If ReportFilterContent Is Nothing Then
                Return _dateTo.GetValueOrDefault(EndOfDate(Now))
            Else
                Return ReportFilterContent.DateTo
            End If
        End Get
        Set(value As Date)
            If ReportFilterContent IsNot Nothing Then ReportFilterContent.DateTo = value
            _dateTo = value
        End Set
    End Property

    Public Overridable ReadOnly Property IsSortable As Boolean Implements IQCSortable.IsSortable
        Get
            Return False
        End Get
    End Property

    Property SortByID As Integer Implements IQCSortable.SortByID

    Private _isGroupingApplied As Boolean = False
    Public ReadOnly Property IsGroupingApplied As Boolean Implements IQCGroupedReport.IsGroupingApplied
        Get
            Return _isGroupingApplied
        End Get
    End Property

    ''' <summary>
    ''' Returns a new spec on each call that copies the return filter type of ReportFilterSpec, with
    ''' MaxNumberOfTiers set to 0.
    ''' </summary>
    Public Overridable ReadOnly Property GroupBySpec As clsReportFilterSpec
        Get
            Return New clsReportFilterSpec With {.ReturnFilterType = ReportFilterSpec.ReturnFilterType, .MaxNumberOfTiers = 0}
        End Get
    End Property

    Public Property GroupByIDs As List(Of Integer) Implements IQCGroupedReport.GroupByIDs

    ''' <summary>
    ''' Passed as the WarehouseOverride temporary user setting in InitialiseData. Nothing leaves the
    ''' override unset.
    ''' </summary>
    Public Overridable Property UseDataWarehouse As Boolean?
    Public Overridable Property UseLocalChecksInOfflineMode As Boolean?
    Public Property OutputInfo As ReportOutputInfo Implements IQCReport.OutputInfo

    Public Property UserID As Integer Implements IQCUserSpecificReport.UserID
        Get
            Return _userId
        End Get
        Set(value As Integer)
            _userId = value

            If Rpt IsNot Nothing Then Rpt.CompanyId = CompanyId
        End Set
    End Property

    Public Property Rpt As clsReport

    ''' <summary>
    ''' Both accessors use Rpt. With no Rpt, the getter returns 0 and the setter does nothing.
    ''' </summary>
    Public Overridable Property CompanyId As Integer
        Get
            If Rpt IsNot Nothing Then Return Rpt.CompanyId Else Return Nothing
        End Get
        Set(value As Integer)
            If Rpt IsNot Nothing Then Rpt.CompanyId = value
        End Set
    End Property

    ''' <summary>
    ''' Data tables filled by SetReportData, in the order they were added. ResetDataTables replaces
    ''' this list.
    ''' </summary>
    Private _tables As New List(Of DataTable)
    Public Overridable ReadOnly Property ReportTransactionId As Guid?
        Get
            Return Nothing
        End Get
    End Property

    Public Property HideEmptyChecks As Boolean

    ''' <summary>
    ''' The steps run in a fixed order. The warehouse override must be stored before filtering and
    ''' grouping run. Tables are reset before SetupDataTables refills them. The FilterText column
    ''' can only be added once tables exist.
    ''' </summary>
    Public Sub InitialiseData()
        LogProgress("QCReport: InitialiseData...")
        Dim tmp = New clsTempData(UserID, Me.ReportTransactionId)
        tmp.TempTable = "TEMP_UserSetting"
        tmp.AddTempUserSetting("WarehouseOverride", UseDataWarehouse)

        LogProgress("QCReport: InitialiseData.ApplyFilter...")
        ApplyFilter()
        If IsGroupingRequired Then
            LogProgress("QCReport: InitialiseData.ApplyGrouping...")
            ApplyGrouping()
        End If
        LogProgress("QCReport: InitialiseData.ResetDataTables...")
        ' When a subclass sets ManualResetDataTables, it keeps its tables between runs and must
        ' reset them itself. Cleanup then skips its work as well.
        If Not ManualResetDataTables Then
            ResetDataTables()
        End If
        LogProgress("QCReport: InitialiseData.SetupDataTables...")
        SetupDataTables()
        EnsureFilterTextFieldOnReportExists()
        LogProgress("QCReport: InitialiseData Complete.")
    End Sub

    Protected ManualResetDataTables As Boolean = False
    ''' <summary>
    ''' Undoes InitialiseData by storing Nothing for the warehouse override, clearing the temporary
    ''' transactions and dropping the tables. It does nothing when ManualResetDataTables is set.
    ''' </summary>
    Public Sub Cleanup()
        If Not ManualResetDataTables Then
            Dim tmp = New clsTempData(UserID, Me.ReportTransactionId)
            tmp.TempTable = "TEMP_UserSetting"
            tmp.AddTempUserSetting("WarehouseOverride", CObj(Nothing))
            tmp.ClearTransactions()
            ResetDataTables()
        End If
    End Sub

#Region "            PDF/Word Output"

    ''' <summary>
    ''' Exceptions are logged and not rethrown. A failure before Cleanup leaves the temporary data
    ''' in place, and the hourglass is always turned off.
    ''' </summary>
    Public Sub ViewReport(pSourceForm As Form) Implements IQCReport.ViewReport
        Try
            HourGlass(True)
            InitialiseData()

            Rpt.CompanyId = CompanyId
            InitialiseReport()
            ' Called again after InitialiseReport because the report data table may only exist
            ' once the layout has been built.
            EnsureFilterTextFieldOnReportExists()

            If blnDebug Then
                Rpt.GenerateSchemaFiles()
            End If

            Rpt.ViewReport(pSourceForm)

            Call Cleanup()

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, Me.GetType.FullName & " QCReport ViewReport", eErrorLevel.High, "", False, 0)
        Finally
            HourGlass(False)
        End Try
    End Sub

    Protected MustOverride Sub InitialiseReport() Implements IQCReport.InitialiseReport

    ''' <summary>
    ''' Returns False and sets the failure type to NoDataFromReport when the export writes nothing
    ''' and no other failure has been recorded. An exception fills OutputInfo from that exception
    ''' instead.
    ''' </summary>
    Public Overridable Function ExportToExcel(stream As IO.Stream) As Boolean Implements IQCReport.ExportToExcel
        Try
            LogProgress("QCReport: ExportToExcel...")
            ' A new OutputInfo is created on every export, so failures from an earlier run do not
            ' carry over.
            OutputInfo = New ReportOutputInfo(Nothing, ReportFailureType.NoFailure)

            OutputInfo.ReportExtension = ".xlsx"

            HourGlass(True)

            LogProgress("QCReport: InitialiseData.InitialiseData...")
            Rpt.CompanyId = CompanyId
            InitialiseData()
            LogProgress("QCReport: InitialiseData.SaveToExcel...")
            Dim success = WriteReportDataToExcelStream(stream)
            LogProgress("QCReport: InitialiseData.Cleanup...")
            Call Cleanup()

            If Not success And OutputInfo.FailureType = ReportFailureType.NoFailure Then OutputInfo.FailureType = ReportFailureType.NoDataFromReport

            LogProgress("QCReport: InitialiseData Complete.")
            Return success
        Catch ex As Exception
            OutputInfo.FillFrom(ex)
            ErrLog.WriteToErrLog(ex, Me.GetType.FullName & " QCReport ExportToPDF", eErrorLevel.High, "", False, 0)
            Return False
        Finally
            HourGlass(False)
        End Try
    End Function

    Public Overridable Function WriteReportDataToExcelStream(stream As IO.Stream) As Boolean
        Dim exp As New clsExportData(UserID)

        ' Passing True places the export setup table, when there is one, ahead of the data tables.
        Return exp.ExportAdHocData(GetReportData(True), stream)
    End Function

    ''' <summary>
    ''' reportStream is either a Stream or a file path string. Success means the stream has a
    ''' non-zero length or the file exists after saving.
    ''' </summary>
    Public Overridable Function ExportToPDF(reportStream As Object) As Boolean Implements IQCReport.ExportToPDF
        Try
            LogProgress("QCReport: ExportToPDF...")

            OutputInfo = New ReportOutputInfo(Nothing, ReportFailureType.NoFailure)

            HourGlass(True)

            LogProgress("QCReport: InitialiseData.InitialiseData...")
            InitialiseData()
            LogProgress("QCReport: InitialiseData.InitialiseReport...")
            Rpt.CompanyId = CompanyId
            InitialiseReport()
            EnsureFilterTextFieldOnReportExists()

            ' Loads attachment content into the data before the PDF is rendered, so images can
            ' appear in it.
            PreGenerateReportStep(Rpt)

            LogProgress("QCReport: InitialiseData.SaveToPDF...")
            Dim success As Boolean
            ' The PDF is written only when nothing set a failure during initialisation. Otherwise
            ' success is judged from whatever the stream or file already holds.
            If OutputInfo.FailureType = ReportFailureType.NoFailure Then Rpt.SaveReportToPDF(reportStream)
            LogProgress("QCReport: InitialiseData.Cleanup...")
            Call Cleanup()

            If TypeOf reportStream Is IO.Stream Then
                success = DirectCast(reportStream, IO.Stream).Length > 0
            Else
                success = IO.File.Exists(CStr(reportStream))
            End If

            If Not success And OutputInfo.FailureType = ReportFailureType.NoFailure Then OutputInfo.FailureType = ReportFailureType.NoDataFromReport

            LogProgress("QCReport: InitialiseData Complete.")
            Return success
        Catch ex As Exception
            OutputInfo.FillFrom(ex)
            ErrLog.WriteToErrLog(ex, Me.GetType.FullName & " QCReport ExportToPDF", eErrorLevel.High, "", False, 0)
            Return False
        Finally
            HourGlass(False)
        End Try
    End Function

    ''' <summary>
    ''' Runs only when ShowAttachments is on and the main report or any nested sub report is listed
    ''' in ReportsContainingAttachments.
    ''' </summary>
    Private Sub PreGenerateReportStep(report As clsReport)
        Dim reportContainsImages = DoesReportContainImages(report)
        Dim subReportContainsImages = HasSubReportsContainingImages(report.SubReports)

        If ShowAttachments And (reportContainsImages Or subReportContainsImages) Then


            'update properties for LanvalorStorage API so that files can be retrieved
            Using cmd As New Data.SqlClient.SqlCommand
                cmd.Connection = myDb.cnn
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = "QRY_Get_LanvalorStorageSettings"

                ' Storage API settings are read from the first row only. With no rows, the shared
                ' settings keep their previous values.
                Dim dt As DataTable = OpenDataTable(cmd)

                If dt.Rows.Count > 0 Then
                    LanvalorStorageApiUrl = dt.Rows(0).Item("StorageApiUrl").ToString
                    LanvalorStorageApiKey = dt.Rows(0).Item("ApiKey").ToString
                    LanvalorStorageSecret = dt.Rows(0).Item("GLSSecret").ToString
                End If

            End Using


            ' Lets a failure on one row be logged at low level with the first column's name and
            ' value, which identifies the row. A failure inside the logging itself is swallowed.
            Dim rowExceptionHandler As Action(Of DataRow, Exception) = Sub(row As DataRow, ex As Exception)
                                                                           Try
                                                                               Dim msg = ""
                                                                               If row.Table.Columns.Count > 0 Then
                                                                                   msg = row.Table.Columns(0).ColumnName & " : " & ConvString(row(0))
                                                                               End If
                                                                               ErrLog.WriteToErrLog(ex, Me.GetType.FullName & " QCReport PreGenerateReportStep " & msg, eErrorLevel.Low, "", False, 0)
                                                                           Catch
                                                                               'don't throw exceptions from exception handling routine - it can lead to an infinite loop
                                                                           End Try
                                                                       End Sub
            If ReportsContainingAttachments.ContainsKey(report.ReportName) Then
                ' Attachments in the main report are filled but not resized. Resizing is done only
                ' per sub report.
                PopulateLanvalorStorageAttachments(report.ReportName, report.ReportDataTable, rowExceptionHandler)
            End If
            If subReportContainsImages Then PopulateLanvalorStorageAttachmentsPerSubReport(report.SubReports, rowExceptionHandler)
        End If
    End Sub

    ''' <summary>
    ''' True only when the report's own name has an attachment mapping. Sub reports are checked
    ''' separately.
    ''' </summary>
    Private Function DoesReportContainImages(ByRef report As clsReport)
        If report Is Nothing Or ReportsContainingAttachments Is Nothing Then Return False
        If ReportsContainingAttachments.ContainsKey(report.ReportName) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Searches the sub report tree depth first and stops at the first sub report whose name has an
    ''' attachment mapping.
    ''' </summary>
    Private Function HasSubReportsContainingImages(ByRef reports As List(Of clsSubReport))
        If reports IsNot Nothing AndAlso reports.Any AndAlso ReportsContainingAttachments IsNot Nothing Then
            For Each child In reports
                If ReportsContainingAttachments.ContainsKey(child.SubReportName) Then
                    Return True
                Else
                    If HasSubReportsContainingImages(child.SubReports) Then
                        Return True
                    End If
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns Nothing when the report data table has no rows or when any step throws. Cleanup runs
    ''' before the built report is returned.
    ''' </summary>
    Public Function GetReport() As C1.C1Report.C1Report Implements IQCReport.GetReport
        Try
            InitialiseData()

            Rpt.CompanyId = CompanyId
            InitialiseReport()
            EnsureFilterTextFieldOnReportExists()

            Dim reportToReturn As C1.C1Report.C1Report = Nothing
            If Rpt.ReportDataTable.Rows.Count > 0 Then reportToReturn = Rpt.GetC1Report()

            Call Cleanup()

            Return reportToReturn

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, Me.GetType.FullName & " QCReport GetReport", eErrorLevel.High, "", False, 0)
            Return Nothing
        End Try
    End Function

#End Region

#Region "            Assessment Types"

    ''' <summary>
    ''' Reads the assessment types the user may report on. A missing result gives an empty list, not
    ''' Nothing.
    ''' </summary>
    Public Overridable Function AllowedAssessmentTypeIDs() As System.Collections.Generic.List(Of Integer)
        Dim d As New clsDataLookup(UserID)
        Dim dt = OpenDataTable(d.GetAssessmentTypeReportingCommand)
        If dt Is Nothing Then Return New List(Of Integer)
        Return dt.Select().Select(Function(x) CInt(x("AssessmentTypeID"))).ToList
    End Function

#End Region

#Region "            Filtering"

    ''' <summary>
    ''' Runs only after ReportFilterContent has been assigned. Errors are logged and swallowed, so
    ''' InitialiseData carries on with the remaining steps.
    ''' </summary>
    Private Sub ApplyFilter()
        Try
            If _reportFilterContentHasBeenSet Then
                Dim reportFilter = New clsReportFilter(UserID)
                Call reportFilter.ApplyFilter(ReportFilterContent, UseLocalChecksInOfflineMode, ReportTransactionId)
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, Me.GetType.FullName & " QCReport ApplyFilter", eErrorLevel.High, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure the data has a FilterText column, so the layout can bind to it. The report's data
    ''' table is used when there is one, otherwise the first collected table.
    ''' </summary>
    Private Sub EnsureFilterTextFieldOnReportExists()
        Dim dt As DataTable = Rpt.ReportDataTable

        If dt Is Nothing Then
            dt = GetReportData(0)
        End If

        If dt Is Nothing Then
            'if we have no data, there's nothing to do, but we don't need to throw an error
        Else
            If Not dt.Columns.Contains("FilterText") Then
                Dim r As New System.Data.DataColumn
                r.ColumnName = "FilterText"
                r.DataType = GetType(String)
                ' Every row gets the same default: the filter text when a filter is applied,
                ' otherwise an empty string.
                r.DefaultValue = IIf(IsFilterApplied, FilterText, String.Empty)
                dt.Columns.Add(r)
                Rpt.UpdatedDataSource()
            End If
        End If
    End Sub
#End Region

#Region "            Grouping"

    Public Overridable Property IsGroupingRequired As Boolean

    ''' <summary>
    ''' The date range only grows toward the filter content's dates, never shrinks. For example, a
    ''' DateFrom of 10 March with content from 1 March starts grouping on 1 March. On success
    ''' IsGroupingApplied becomes True, and on failure it becomes False and the error is logged.
    ''' </summary>
    Public Sub ApplyGrouping() Implements IQCGroupedReport.ApplyGrouping
        Try
            Dim fromDate = DateFrom
            Dim toDate = DateTo
            If ReportFilterContent IsNot Nothing Then
                ' Inter-related risk-filter won't have dates selected
                If fromDate > ReportFilterContent.DateFrom Then fromDate = ReportFilterContent.DateFrom
                If ReportFilterContent.DateTo > toDate Then toDate = ReportFilterContent.DateTo
            End If

            Dim crit = New With {.UserID = UserID, .IsFilterApplied = IsAnyFilterApplied, .DateFrom = fromDate, .DateTo = toDate,
                    .GroupByFilterList = GroupByIDs.ToCSV(","), .AssessmentTypeID_LIST = AssessmentTypeIdList,
                    .Offline = IsOffline(), .SearchLocalChecksIfOffline = UseLocalChecksInOfflineMode, .TransactionID = ReportTransactionId}

            ' The stored procedure gets a timeout of 300 seconds.
            myDb.ExecuteNonQuery("APP_Temp_ReportGroupBy_Response", crit, 300)
            _isGroupingApplied = True
        Catch ex As Exception
            _isGroupingApplied = False
            ErrLog.WriteToErrLog(ex, Me.GetType.FullName & " QCReport ApplyGrouping", eErrorLevel.High, "", False, 0)
        End Try
    End Sub

#End Region

#Region "            Datasets/DataTables"

    ''' <summary>
    ''' Runs the command and passes every result set to the DataSet overload. A Nothing command adds
    ''' nothing.
    ''' </summary>
    Protected Sub SetReportData(sqlCommand As SqlCommand, ParamArray names() As String)
        If sqlCommand IsNot Nothing Then SetReportData(OpenDataSet(sqlCommand, False), names)
    End Sub

    ''' <summary>
    ''' Any table with an ExportSetupTable column is copied as the setup table, and the last such
    ''' table wins. Other tables take names from names in order, then "Table" plus the list count
    ''' plus one. With names ("Main") and three data tables on an empty list, they become Main,
    ''' Table2 and Table3.
    ''' </summary>
    Protected Sub SetReportData(dataSet As DataSet, ParamArray names() As String)
        If dataSet IsNot Nothing Then
            Dim index As Integer = 0
            For Each table As DataTable In dataSet.Tables
                If table.Columns.Contains("ExportSetupTable") Then
                    _setupTable = table.Copy
                    _setupTable.TableName = "ExportSetupTable"
                Else
                    If index < names.Length Then
                        SetReportData(table, names(index))
                        index += 1
                    Else
                        SetReportData(table, "Table" & (_tables.Count + 1).ToString)
                        index += 1
                    End If
                End If
            Next
        End If

    End Sub
    Private _setupTable As DataTable
    ''' <summary>
    ''' With no name, the table keeps its existing TableName. Nothing is ignored.
    ''' </summary>
    Protected Sub SetReportData(dataTable As DataTable, Optional name As String = Nothing)
        If dataTable IsNot Nothing Then
            If name IsNot Nothing Then dataTable.TableName = name
            _tables.Add(dataTable)
        End If
    End Sub

    <Obsolete("We never have an instance where the only return is a setup table. There's always data.")>
    Private Function ExtractReportSetupTable(command As SqlCommand) As DataTable
        Return ExtractReportSetupTable(OpenDataSet(command, False))
    End Function

    ''' <summary>
    ''' Returns the first table that has an ExportSetupTable column, or Nothing.
    ''' </summary>
    Protected Function ExtractReportSetupTable(dataSet As DataSet) As DataTable
        For Each table As DataTable In dataSet.Tables
            Dim setupTable = ExtractReportSetupTable(table)
            If setupTable IsNot Nothing Then Return setupTable
        Next
        Return Nothing
    End Function

    Protected Function ExtractReportSetupTable(dataTable As DataTable) As DataTable
        If dataTable.Columns.Contains("ExportSetupTable") Then
            Return dataTable
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a new list on each call. Changing that list leaves the stored tables alone, but the
    ''' tables inside it are the same objects.
    ''' </summary>
    Public Function GetReportData(Optional includeExportSetupTable As Boolean = False) As List(Of DataTable)
        Dim tables = New List(Of DataTable)
        If includeExportSetupTable Then
            If _setupTable IsNot Nothing Then tables.Add(_setupTable)
        End If
        If _tables IsNot Nothing Then
            tables.AddRange(_tables)
        End If
        Return tables
    End Function

    ''' <summary>
    ''' An out-of-range index returns Nothing instead of throwing.
    ''' </summary>
    Public Function GetReportData(index As Int32) As DataTable
        If index < 0 Or index >= _tables.Count Then Return Nothing
        Return _tables(index)
    End Function

    ''' <summary>
    ''' The name "ExportSetupTable" returns the setup table. Other names return the first stored
    ''' table with that name, or Nothing.
    ''' </summary>
    Public Function GetReportData(name As String) As DataTable
        If name = "ExportSetupTable" Then
            Return _setupTable
        Else
            Return _tables.FirstOrDefault(Function(x) x.TableName = name)
        End If
    End Function

    ''' <summary>
    ''' A blank or whitespace table name falls back to the sub report's name for the data lookup.
    ''' </summary>
    Protected Function NewSubReport(subReportName As String, Optional dataTableName As String = "") As clsSubReport
        Dim dtName As String = IIf(String.IsNullOrWhiteSpace(dataTableName), subReportName, dataTableName)
        Return New clsSubReport(GetReportData(dtName), subReportName)
    End Function

    Protected Overridable Sub ResetDataTables()
        _tables = New List(Of DataTable)
        _setupTable = Nothing
    End Sub

    ''' <summary>
    ''' Called by InitialiseData right after the reset, so overrides fill the tables here using
    ''' SetReportData.
    ''' </summary>
    Protected Overridable Sub SetupDataTables()
        'developer may override and access _tables by reference and modify its contents
        'developer may also call SetReportData(), GetReportData() and ExtractReportSetupTable() to support setup table handling
    End Sub
#End Region

    ''' <summary>
    ''' Does nothing when no performance logger exists.
    ''' </summary>
    Private Sub LogProgress(progressMessage As String, Optional complete As Boolean = True)
        If myPerformance IsNot Nothing Then
            myPerformance.LogEvent(progressMessage, complete)
        End If
    End Sub

    ''' <summary>
    ''' Strips the [[[ and ]]] markers, then splits the text into its non-letter part (digits,
    ''' hyphens and punctuation) and its word part. Only the words are translated, and the numbers
    ''' go in front. "[[[12-3 Open]]]" becomes "12-3 " followed by the translation of "Open".
    ''' Without a translation function, FilterText is returned unchanged.
    ''' </summary>
    Protected Function TranslateFilteredText()
        Dim x = Nothing
        If TranslationFunction IsNot Nothing Then
            x = FilterText.Replace("[[[", String.Empty).Replace("]]]", String.Empty)
            Dim lCase = System.Text.RegularExpressions.Regex.Replace(x, "[A-Za-z ]", "")
            Dim words = System.Text.RegularExpressions.Regex.Replace(x, "[\d-]", String.Empty).Trim
            x = TranslationFunction.Invoke(words)
            x = lCase + " " + x
        Else
            x = FilterText
        End If

        Return x
    End Function

    ''' <summary>
    ''' Walks the whole sub report tree. Each mapped sub report has its attachments filled, and they
    ''' are resized when the configured image size is not 0.
    ''' </summary>
    Private Sub PopulateLanvalorStorageAttachmentsPerSubReport(ByRef reports As List(Of clsSubReport), rowExceptionHandler As Action(Of DataRow, Exception))
        If reports Is Nothing OrElse Not reports.Any Then Exit Sub

        ' Read once per call and reused for every sub report at this level.
        Dim imageSize As Integer = New clsConfig().GetIntegerSetting(clsConfig.eOptionID.ImageSizeInPDFReports, 0)

        For Each subReport In reports
            If ReportsContainingAttachments.ContainsKey(subReport.SubReportName) Then
                PopulateLanvalorStorageAttachments(subReport.SubReportName, subReport.SubReportDataTable, rowExceptionHandler)
                ' Only attachments longer than 150000 bytes are resized.
                If imageSize <> 0 Then ResizeAttachments(subReport.SubReportName, subReport.SubReportDataTable, 150000, imageSize)
            End If
            PopulateLanvalorStorageAttachmentsPerSubReport(subReport.SubReports, rowExceptionHandler)
        Next
    End Sub

    ''' <summary>
    ''' The report name must have a mapping in ReportsContainingAttachments. Null cells are skipped.
    ''' AcceptChanges marks the rewritten rows as unchanged.
    ''' </summary>
    Protected Sub ResizeAttachments(reportName As String, dt As DataTable, maxLength As Integer, imageSize As Integer)
        Dim colMapping = ReportsContainingAttachments(reportName)
        Dim attachment As Byte()
        For Each row As DataRow In dt.Rows
            For Each attachmentColumnMapping In colMapping
                If row(attachmentColumnMapping.AttachmentColumnName) IsNot DBNull.Value Then
                    attachment = row(attachmentColumnMapping.AttachmentColumnName)
                    attachment = ResizeAttachment(attachment, maxLength, imageSize)
                    row(attachmentColumnMapping.AttachmentColumnName) = attachment
                End If
            Next
        Next
        dt.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Returns the input unchanged when it is within maxLength or is not an image. Otherwise the
    ''' image is scaled to fit an imageSize square and saved in its original format.
    ''' </summary>
    Protected Function ResizeAttachment(attachment As Byte(), maxLength As Integer, imageSize As Integer) As Byte()
        If attachment.Length <= maxLength Then Return attachment
        Dim ad As New clsAttachmentData(attachment)
        If ad.IsImage = False Then Return attachment

        Dim ms As New IO.MemoryStream(attachment)
        Dim img As Image = Image.FromStream(ms)
        Dim properImage As Image = ResizeImage(img, New Size(imageSize, imageSize))

        Dim newStream As New IO.MemoryStream
        properImage.Save(newStream, img.RawFormat)
        Dim resizedAttachment = newStream.ToArray

        properImage.Dispose()
        img.Dispose()
        ms.Dispose()
        newStream.Dispose()

        Return resizedAttachment
    End Function

    ''' <summary>
    ''' With aspect ratio kept, the smaller of the two scale factors is used. Fitting 800x400 into
    ''' 300x300 gives factors 0.375 and 0.75, so the result is 300x150.
    ''' </summary>
    Private Function ResizeImage(image As Image, size As Size, Optional preserveAspectRatio As Boolean = True) As Image
        Dim newWidth As Integer
        Dim newHeight As Integer
        If preserveAspectRatio Then
            Dim originalWidth As Integer = image.Width
            Dim originalHeight As Integer = image.Height
            Dim percentWidth As Single = Convert.ToSingle(size.Width) / Convert.ToSingle(originalWidth)
            Dim percentHeight As Single = Convert.ToSingle(size.Height) / Convert.ToSingle(originalHeight)
            Dim percent As Single = If((percentHeight < percentWidth), percentHeight, percentWidth)
            newWidth = CInt(originalWidth * percent)
            newHeight = CInt(originalHeight * percent)
        Else
            newWidth = size.Width
            newHeight = size.Height
        End If
        ' The caller owns the new bitmap and must dispose of it.
        Dim newImage As Image = New Bitmap(newWidth, newHeight)
        Using g As Graphics = Graphics.FromImage(newImage)
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(image, 0, 0, newWidth, newHeight)
        End Using
        Return newImage
    End Function
End Class

' Loads an export definition from the database into filter and display options, then builds an
' Excel workbook from the exported data. Every database read goes through the user-scoped _lookup,
' so the user ID must be set before any definition is loaded, and each constructor does this
' first. The data comes from one of two places: stored procedures, where the prerequisite
' procedures run first and parameters are bound by name, or a QCReport class loaded by reflection
' from an assembly in the application directory. Each result table becomes one sheet. Sheet
' settings are read from a table flagged with an ExportSetupTable column, from the built-in RAG
' layout, or from defaults, and columns are mapped before the cells are written through C1XLBook
' into a stream. The file overloads build the workbook in memory and copy it to disk, and failures
' are logged and returned as False.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Drawing
Imports C1.C1Excel
Imports System.Drawing.Printing 'ADDED FOR IR8545 - May 2015

''' <summary>
''' An instance keeps its loaded options and a cache of cell styles between calls, so one instance
''' can run several exports, including of an export type other than the one it was loaded with.
''' </summary>
Public Class clsExportData
    'This class holds the options for an export (read from the database for an
    'export type or export name) and fills an Excel workbook with the exported data.
    'This class must be instantiated, set up for filtering and then called
    'with the various data criteria.

#Region " Class constants and variables "
    Private _userID As Integer
    ''' <summary>
    ''' Created only by the UserID setter and Nothing until then, so FillExportDataFromDB and the
    ''' stored-procedure export need UserID set first.
    ''' </summary>
    Private _lookup As clsDataLookup
    ''' <summary>
    ''' The ExportTypeID setter compares against this value, so assigning 0 to a new instance loads
    ''' nothing.
    ''' </summary>
    Private _exportTypeID As Integer = 0 'set the default

    ''' <summary>
    ''' Only RAGAnalysis gets its own handling in this class, in ExportToExcel and ReadSheetInfo;
    ''' the values are compared against export type IDs as plain integers.
    ''' </summary>
    Enum eExportType
        QCCheckSummary = 1
        QCCheckDetail = 2
        RAGAnalysis = 3
    End Enum

    Private Property UserID As Integer
        Get
            Return _userID
        End Get
        Set(value As Integer)
            ' The lookup is rebuilt only when the user changes or none exists yet. For example, a
            ' first assignment of 0 still creates a lookup, because _lookup is Nothing even though
            ' _userID already equals 0.
            If _userID <> value Or _lookup Is Nothing Then
                _userID = value
                _lookup = New clsDataLookup(_userID)
            End If
        End Set
    End Property

    Public Property ExportTypeID As Integer
        Get
            Return _exportTypeID
        End Get
        Set(value As Integer)
            ' Setting the same ID again does not reload. The by-name loader writes _exportTypeID
            ' directly, so it never triggers this reload.
            If _exportTypeID <> value Then
                _exportTypeID = value
                FillExportDataFromDB(_exportTypeID)
            End If
        End Set
    End Property

    Public Property EnableDateFilter As Boolean
    Public Property DefaultStartDate As Date
    Public Property DefaultEndDate As Date
    Public Property EnableAssessmentTypeFilter As Boolean
    Public Property AllowMultipleAssessmentTypes As Boolean
    Public Property EnableReportFilter As Boolean
    Public Property EnableReportSorting As Boolean
    Public Property EnableReportGrouping As Boolean
    ''' <summary>
    ''' Reads through ReportFilterSpec, which is set only by FillExportDataFromDR, so this needs a
    ''' loaded definition.
    ''' </summary>
    Public ReadOnly Property NumberOfReportFilterTiers As Integer
        Get
            Return ReportFilterSpec.MaxNumberOfTiers
        End Get
    End Property
    Public Property ReportFilterSpec As clsReportFilterSpec
    Public Property GroupBySpec As clsReportFilterSpec
    Public Property ReportFilterType As ReportFilterType
    ''' <summary>
    ''' May contain ${key} placeholders, which SuggestedFileName fills in. The loader restores this
    ''' literal when the database value is null.
    ''' </summary>
    Public Property DefaultFileName As String = "Lanvalor_Export.xlsx"
    ''' <summary>
    ''' Replaced by FillExportDataFromDR. The stored-procedure ExportToExcel reads its prerequisite
    ''' list again from the database instead of using this property.
    ''' </summary>
    Public Property PrerequisiteCommands As New List(Of String)

    Private Property _allowedAssessmentTypesCommand As SqlCommand
    ''' <summary>
    ''' Assigning a command runs it at once through OpenDataTable and caches its AssessmentTypeID
    ''' column as integers. Either a Nothing command or a Nothing result leaves the ID list as
    ''' Nothing rather than an empty list.
    ''' </summary>
    Public Property AllowedAssessmentTypesCommand As SqlCommand
        Get
            Return _allowedAssessmentTypesCommand
        End Get
        Set(value As SqlCommand)
            _allowedAssessmentTypesCommand = value
            If value Is Nothing Then
                AllowedAssessmentTypeIDs = Nothing
            Else
                Dim dt As DataTable = OpenDataTable(value)
                If dt Is Nothing Then
                    AllowedAssessmentTypeIDs = Nothing
                Else
                    Dim rows As DataRow() = dt.Select()
                    ' Select() with no filter returns every row, so each returned row contributes
                    ' one ID, in the order the rows come back.
                    AllowedAssessmentTypeIDs = (From dr As DataRow In rows Select CInt(dr("AssessmentTypeID"))).ToList
                End If
            End If
        End Set
    End Property
    Private Property _allowedAssessmentTypeIDs As List(Of Integer)
    ''' <summary>
    ''' Written only through AllowedAssessmentTypesCommand. FillExportDataFromDR copies it into
    ''' ReportFilterSpec, which is why the loader assigns the command first.
    ''' </summary>
    Public Property AllowedAssessmentTypeIDs As List(Of Integer)
        Get
            Return _allowedAssessmentTypeIDs
        End Get
        Private Set(value As List(Of Integer))
            _allowedAssessmentTypeIDs = value
        End Set
    End Property

    Public ReadOnly Property IsUsingClassAsDataSource As Boolean
        Get
            ' True only when both an assembly and a class name were loaded; this is the same test
            ' FillExportDataFromDR uses to choose class-driven options.
            Return (Not String.IsNullOrEmpty(AssemblyName)) And (Not String.IsNullOrEmpty(ReportClassName))
        End Get
    End Property

    Private _reportClassName As String = Nothing
    ''' <summary>
    ''' Set only by FillExportDataFromDR from the ReportClass column.
    ''' </summary>
    Public Property ReportClassName As String
        Get
            Return _reportClassName
        End Get
        Private Set(value As String)
            _reportClassName = value
        End Set
    End Property
    Private _assemblyName As String = Nothing
    ''' <summary>
    ''' Set only by FillExportDataFromDR from the AssemblyName column. It is a file name, resolved
    ''' later against the application directory by Instantiate.
    ''' </summary>
    Public Property AssemblyName As String
        Get
            Return _assemblyName
        End Get
        Private Set(value As String)
            _assemblyName = value
        End Set
    End Property
#End Region

#Region " Default constructor "
    ''' <summary>
    ''' UserID must be assigned before the lookup by name, because that call goes through _lookup.
    ''' If no definition matches the name, the instance keeps its default options.
    ''' </summary>
    Public Sub New(pUserID As Integer, ExportName As String)
        Me.UserID = pUserID
        FillExportDataFromDB(ExportName)
    End Sub
    ''' <summary>
    ''' Goes through the ExportTypeID setter, which loads the definition. An ID of 0 equals the
    ''' default and loads nothing.
    ''' </summary>
    Public Sub New(pUserID As Integer, ExportTypeID As Integer)
        Me.UserID = pUserID
        Me.ExportTypeID = ExportTypeID
    End Sub
    ''' <summary>
    ''' No definition is loaded; callers can set ExportTypeID afterwards or use the ad hoc exports,
    ''' which need none.
    ''' </summary>
    Public Sub New(pUserID As Integer)
        Me.UserID = pUserID
    End Sub
    ''' <summary>
    ''' Takes the user from the application-wide SystemGlobals.myUser.
    ''' </summary>
    Public Sub New()
        Me.UserID = SystemGlobals.myUser.UserID
    End Sub
#End Region

#Region "clsExportFilter-dependant code"
    ''' <summary>
    ''' Worked example: with DefaultFileName "Export_${Site}_${Date}.xlsx" and parameters {Site:
    ''' "North"}, the loop gives "Export_North_${Date}.xlsx", and the regex then removes the
    ''' unmatched ${Date}, giving "Export_North_.xlsx".
    ''' </summary>
    Public Function SuggestedFileName(parameters As Dictionary(Of String, String)) As String
        'This function can take a dictionary of parameters and substitute into a string. By default, it takes the value from DefaultFileName,
        'and substitutes occurences of parameter keys into the string surrounded by ${}. Then it substitutes any other occurences
        'of the keys. It then removes any substitution strings which have not been matched in the parameter list.

        'To start with, get the default file name
        Dim returnValue As String = DefaultFileName
        'Then, if we have an (optional) list of parameters, substitute them into the string
        If parameters IsNot Nothing Then
            For Each kvp As KeyValuePair(Of String, String) In parameters
                ' The ${key} form is replaced first, so a placeholder's braces never survive
                ' around its substituted value.
                returnValue = returnValue.Replace("${" & kvp.Key & "}", kvp.Value)
                ' The bare key is also replaced wherever it appears in the name. An empty key is
                ' skipped here because String.Replace rejects an empty search string, though "${}"
                ' was already handled on the line above.
                If kvp.Key.Length > 0 Then returnValue = returnValue.Replace(kvp.Key, kvp.Value)
            Next
        End If

        'Then remove any unused parameters
        returnValue = System.Text.RegularExpressions.Regex.Replace(returnValue, "\${[^}]*}", String.Empty)

        ' Nothing in the name is escaped or checked for characters a file system rejects; the
        ' caller gets the text as substituted.
        Return returnValue
    End Function

    ''' <summary>
    ''' Only the two dates are checked, and only when the loaded definition has EnableDateFilter
    ''' set; the ID list and SortBy are accepted as given. An empty result means no issues, and
    ''' NameOf supplies "StartDate" or "EndDate" as the field name.
    ''' </summary>
    Public Function ValidationIssues(AssesmentIDs As List(Of Integer), StartDate As Nullable(Of Date), EndDate As Nullable(Of Date), SortBy As Nullable(Of Integer)) As List(Of ValidationIssue)
        Dim errorList As New List(Of ValidationIssue)
        If EnableDateFilter And StartDate Is Nothing Then
            errorList.Add(New ValidationIssue("Start date required", NameOf(StartDate)))
        End If
        If EnableDateFilter And EndDate Is Nothing Then
            errorList.Add(New ValidationIssue("End date required", NameOf(EndDate)))
        End If
        Return errorList
    End Function


    Public Function ExportToExcel(ByVal pFileName As String, ByVal exportTypeID As Integer, ByVal intAssessmentTypeID As Integer, Optional dteFrom As Nullable(Of DateTime) = Nothing, Optional dteTo As Nullable(Of DateTime) = Nothing, Optional sortBy As Nullable(Of Integer) = Nothing, Optional isFilterApplied As Boolean = True, Optional reportFilterID As Nullable(Of Integer) = Nothing, Optional filterID As Nullable(Of Integer) = Nothing, Optional filterText As String = "", Optional groupByID As Nullable(Of Integer) = Nothing, Optional groupByID2 As Nullable(Of Integer) = Nothing) As Boolean
        ' Wraps the single ID in a one-element array, so the enumerable overload sees a list of
        ' one.
        Return ExportToExcel(pFileName, exportTypeID, {intAssessmentTypeID}, dteFrom, dteTo, sortBy, isFilterApplied, reportFilterID, filterID, filterText, groupByID, groupByID2)
    End Function

    ''' <summary>
    ''' The workbook is built in a MemoryStream first, so no file is created or truncated when the
    ''' export finds nothing to write or fails before writing.
    ''' </summary>
    Public Function ExportToExcel(ByVal pFileName As String, ByVal exportTypeID As Integer, ByVal assessmentTypeIDs As IEnumerable(Of Integer), Optional dteFrom As Nullable(Of DateTime) = Nothing, Optional dteTo As Nullable(Of DateTime) = Nothing, Optional sortBy As Nullable(Of Integer) = Nothing, Optional isFilterApplied As Boolean = True, Optional reportFilterID As Nullable(Of Integer) = Nothing, Optional filterID As Nullable(Of Integer) = Nothing, Optional filterText As String = "", Optional groupByID As Nullable(Of Integer) = Nothing, Optional groupByID2 As Nullable(Of Integer) = Nothing) As Boolean
        Try
            Using dataStream As New MemoryStream()
                If ExportToExcel(dataStream, exportTypeID, assessmentTypeIDs, dteFrom, dteTo, sortBy, isFilterApplied, reportFilterID, filterID, filterText, groupByID, groupByID2) Then
                    ' FileMode.Create replaces any existing file of that name.
                    Using fs As New FileStream(pFileName, FileMode.Create, FileAccess.Write)
                        dataStream.WriteTo(fs)
                        fs.Close()
                        ' The stream is closed explicitly so the bytes are flushed before
                        ' File.Exists is checked; the result reflects that check rather than the
                        ' byte count.
                        Return System.IO.File.Exists(pFileName)
                    End Using
                Else
                    Return False
                End If
            End Using
        Catch ex As Exception
            ' Errors in the export, the file creation or the write are logged at High level and
            ' reported as False rather than thrown.
            ErrLog.WriteToErrLog(ex, "clsExportData ExportToExcel", eErrorLevel.High, "", True, 0)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same write-through-memory pattern as the stored-procedure file overload, but for a report
    ''' class named by assembly and class.
    ''' </summary>
    Public Function ExportToExcel(ByVal fileName As String, ByVal assemblyName As String, ByVal reportClass As String, ByVal reportFilterContent As clsReportFilterContent, Optional sortBy As Nullable(Of Integer) = Nothing, Optional groupByID As Nullable(Of Integer) = Nothing, Optional groupByID2 As Nullable(Of Integer) = Nothing) As Boolean
        Try
            Using dataStream As New MemoryStream()
                If ExportToExcel(dataStream, assemblyName, reportClass, reportFilterContent, sortBy, groupByID, groupByID2) Then
                    Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                        dataStream.WriteTo(fs)
                        fs.Close()
                        Return System.IO.File.Exists(fileName)
                    End Using
                Else
                    Return False
                End If
            End Using
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsExportData ExportToExcel FileWrite", eErrorLevel.High, "", True, 0)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The class-driven path creates the report object by reflection and gives it the filter
    ''' content, group-by IDs and sort ID. It calls InitialiseData before GetReportData(True), and
    ''' that order is kept here. The returned tables then go through the same sheet-info and
    ''' workbook writer as the stored-procedure path.
    ''' </summary>
    Public Function ExportToExcel(ByVal dataStream As Stream, ByVal assemblyName As String, ByVal reportClass As String, ByVal reportFilterContent As clsReportFilterContent, Optional sortBy As Nullable(Of Integer) = Nothing, Optional groupByID As Nullable(Of Integer) = Nothing, Optional groupByID2 As Nullable(Of Integer) = Nothing) As Boolean

        Dim lstDT As List(Of DataTable)
        Dim lstInfo As List(Of ExcelExportSheetInfo)
        Try
            ' CType raises an exception if the created object is not a QCReport; the Catch below
            ' turns that into a logged False.
            Dim reportClassInstance As QCReport = CType(Instantiate(assemblyName, reportClass), QCReport)
            If reportClassInstance IsNot Nothing Then
                reportClassInstance.ReportFilterContent = reportFilterContent
                Dim groupByIDs As New List(Of Integer)
                ' The list holds zero, one or two IDs in argument order. If only groupByID2 is
                ' given, it becomes the only element.
                If groupByID IsNot Nothing Then groupByIDs.Add(groupByID.Value)
                If groupByID2 IsNot Nothing Then groupByIDs.Add(groupByID2.Value)
                reportClassInstance.GroupByIDs = groupByIDs
                ' A missing sort ID is sent to the report as 0.
                reportClassInstance.SortByID = If(sortBy, 0)
                reportClassInstance.InitialiseData()
                lstDT = reportClassInstance.GetReportData(True)
                ' Uses this instance's ExportTypeID property, not a parameter, so the RAG sheet
                ' defaults apply only when the instance was loaded as a RAG export.
                lstInfo = ReadSheetInfo(lstDT, ExportTypeID)
                Return WriteExcelFromDataUsingSheetInfo(lstDT, dataStream, lstInfo)
            Else
                Return False
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsExportData ExportToExcel InstantiatedClass", eErrorLevel.High, "", True, 0)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Applies the report filter for this user to the content, then reduces it to the flat
    ''' arguments of the stored-procedure overload. Only the detail at key 1, with its first ID and
    ''' first text, is passed on, and this overload has no Try of its own.
    ''' </summary>
    Public Function ExportToExcel(ByVal dataStream As Stream, ByVal exportTypeID As Integer, ByVal reportFilterContent As clsReportFilterContent, Optional sortBy As Nullable(Of Integer) = Nothing, Optional groupByID As Nullable(Of Integer) = Nothing, Optional groupByID2 As Nullable(Of Integer) = Nothing) As Boolean
        Dim filter = New clsReportFilter(UserID)
        filter.ApplyFilter(reportFilterContent, Nothing, Nothing)
        Dim detail = reportFilterContent.Detail(1)
        ' FirstOrDefault supplies the type's default when that detail has no IDs or texts; dates,
        ' assessment types and the filter-applied flag come straight from the content.
        Return ExportToExcel(dataStream, exportTypeID, reportFilterContent.AssessmentTypeIDs, reportFilterContent.DateFrom, reportFilterContent.DateTo, sortBy, reportFilterContent.IsFilterApplied, CInt(detail.ReportFilterId), detail.IDs.FirstOrDefault, detail.Texts.FirstOrDefault, groupByID, groupByID2)
    End Function

    Public Function ExportToExcel(ByVal dataStream As Stream, ByVal exportTypeID As Integer, ByVal intAssessmentTypeID As Integer, Optional dteFrom As Nullable(Of DateTime) = Nothing, Optional dteTo As Nullable(Of DateTime) = Nothing, Optional sortBy As Nullable(Of Integer) = Nothing, Optional isFilterApplied As Boolean = True, Optional reportFilterID As Nullable(Of Integer) = Nothing, Optional filterID As Nullable(Of Integer) = Nothing, Optional filterText As String = "", Optional groupByID As Nullable(Of Integer) = Nothing, Optional groupByID2 As Nullable(Of Integer) = Nothing) As Boolean
        ' Single-ID form of the stream overload, forwarded as a one-element array.
        Return ExportToExcel(dataStream, exportTypeID, {intAssessmentTypeID}, dteFrom, dteTo, sortBy, isFilterApplied, reportFilterID, filterID, filterText, groupByID, groupByID2)
    End Function

    ''' <summary>
    ''' The export definition row is read again here for the exportTypeID argument, not for the
    ''' instance's property. Any exception, including a missing definition row, is logged and
    ''' returned as False.
    ''' </summary>
    Public Function ExportToExcel(ByVal dataStream As Stream, ByVal exportTypeID As Integer, ByVal assessmentTypeIDs As IEnumerable(Of Integer), Optional dteFrom As Nullable(Of DateTime) = Nothing, Optional dteTo As Nullable(Of DateTime) = Nothing, Optional sortBy As Nullable(Of Integer) = Nothing, Optional isFilterApplied As Boolean = True, Optional reportFilterID As Nullable(Of Integer) = Nothing, Optional filterID As Nullable(Of Integer) = Nothing, Optional filterText As String = "", Optional groupByID As Nullable(Of Integer) = Nothing, Optional groupByID2 As Nullable(Of Integer) = Nothing) As Boolean
        'The prerequisite commands (if any) are run first, to prepare the data
        'for the export command. The tables returned by the export command are
        'then written to the stream as an Excel workbook.

        Try

            ' The IDs are materialised once, because they are used for every command.
            ' FirstOrDefault gives 0 for an empty list, and that 0 is what any @AssessmentTypeID
            ' parameter receives.
            Dim lstAssessmentTypes As List(Of Integer) = assessmentTypeIDs.ToList
            Dim StandardAssesmentTypeID As Integer = lstAssessmentTypes.FirstOrDefault
            Dim lstInfo As List(Of ExcelExportSheetInfo)
            If dteTo IsNot Nothing Then
                ' The end date is replaced by EndOfDate of its value before any binding, so the
                ' prerequisites and the export command both receive the same adjusted value.
                dteTo = EndOfDate(dteTo.Value)
            End If

            Dim cmd As New SqlCommand
            Dim dsExport As DataSet = Nothing
            Dim dt As New DataTable
            ' Rows(0) below throws if the lookup returns no row for this type, which ends in the
            ' Catch.
            dt = _lookup.GetExportFilterOptions(exportTypeID)

            ' Prerequisites come from this fresh row, so changes made to the PrerequisiteCommands
            ' property have no effect here.
            Dim prerequisites As List(Of String) = GetPrerequisiteCommandsFromDR(dt.Rows(0))
            ' Each prerequisite runs as a stored procedure with no result, in list order, on the
            ' shared connection, before the export command is built. A failure in any of them
            ' stops the export.
            For Each element In prerequisites
                Dim cmdi As New SqlCommand
                With cmdi
                    .Connection = SystemGlobals.myDb.cnn
                    .CommandType = CommandType.StoredProcedure
                    ' Raises the timeout to at least 90 seconds; with SqlCommand's default of 30
                    ' this always ends up at 90.
                    If .CommandTimeout < 90 Then _
                        .CommandTimeout = 90
                    .CommandText = element
                    'Now, derive all the parameters...
                    SqlCommandBuilder.DeriveParameters(cmdi)
                    ' The parameters come from SqlCommandBuilder.DeriveParameters, which asks the
                    ' server for the procedure's parameter list and needs an open connection. Only
                    ' the names listed below get values, so a procedure can declare any subset of
                    ' them.
                    For intParam As Integer = 0 To .Parameters.Count - 1
                        Select Case .Parameters(intParam).ParameterName
                            Case "@AssessmentTypeID_LIST"
                                ' The IDs are joined into a comma-separated string, so {3, 7} is
                                ' sent as "3,7".
                                .Parameters(intParam).Value = String.Join(",", (From x In lstAssessmentTypes Select s = x.ToString).ToArray)
                            Case "@AssessmentTypeID"
                                .Parameters(intParam).Value = StandardAssesmentTypeID
                            Case "@DateFrom"
                                .Parameters(intParam).Value = dteFrom
                            Case "@DateTo"
                                .Parameters(intParam).Value = dteTo
                            Case "@UserID"
                                .Parameters(intParam).Value = UserID
                            Case "@SortBy"
                                .Parameters(intParam).Value = sortBy
                            Case "@FilterApplied", "@IsFilterApplied"
                                .Parameters(intParam).Value = isFilterApplied
                            ' Prerequisites receive the report filter values (type, ID and text)
                            ' under either of two names each. The export command below does not
                            ' receive these, and only the export command receives the group-by
                            ' values.
                            Case "@ReportFilterID", "@FilterTypeID1"
                                .Parameters(intParam).Value = reportFilterID
                            Case "@FilterID", "@FilterID1_LIST"
                                .Parameters(intParam).Value = filterID
                            Case "@FilterText", "@FilterText1_LIST"
                                .Parameters(intParam).Value = filterText
                        End Select
                    Next
                    cmdi.ExecuteNonQuery()
                End With
            Next

            ' The export command is built in the same way as the prerequisites, with the same
            ' timeout rule and derived parameters.
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                If .CommandTimeout < 90 Then .CommandTimeout = 90
                ' The procedure name comes from the definition's ExportCommand column.
                .CommandText = CStr(dt.Rows(0)("ExportCommand"))

                'Now, derive all the parameters...
                SqlCommandBuilder.DeriveParameters(cmd)
                For intParam As Integer = 0 To .Parameters.Count - 1
                    Select Case .Parameters(intParam).ParameterName
                        Case "@AssessmentTypeID_LIST"
                            .Parameters(intParam).Value = String.Join(",", (From x In lstAssessmentTypes Select s = x.ToString).ToArray)
                        Case "@AssessmentTypeID"
                            .Parameters(intParam).Value = StandardAssesmentTypeID
                        Case "@DateFrom"
                            .Parameters(intParam).Value = dteFrom
                        Case "@DateTo"
                            .Parameters(intParam).Value = dteTo
                        Case "@UserID"
                            .Parameters(intParam).Value = UserID
                        Case "@SortBy"
                            .Parameters(intParam).Value = sortBy
                        Case "@FilterApplied", "@IsFilterApplied"
                            .Parameters(intParam).Value = isFilterApplied
                        Case "@GroupBy"
                            .Parameters(intParam).Value = groupByID
                        Case "@GroupBy2"
                            .Parameters(intParam).Value = groupByID2
                    End Select
                Next
            End With

            If dsExport Is Nothing Then
                If cmd Is Nothing Then
                    Return True
                End If
                ' All result sets of the export procedure are returned as tables of one DataSet,
                ' in the order the procedure returns them.
                dsExport = OpenDataSet(cmd, False)
            End If
            Dim tableCount As Integer = dsExport.Tables.Count
            ' Sheet settings are taken from the tables as returned. The RAG renaming below changes
            ' only the DataSet's table names, while the sheet names come from this list.
            lstInfo = ReadSheetInfo(dsExport, exportTypeID)

            'Check to see if we have four tables in the Data,
            'and if this is an RAG export.
            If tableCount >= 4 And exportTypeID = eExportType.RAGAnalysis Then
                'Alter the TableNames here.
                dsExport.Tables(0).TableName = My.Resources.Resources.CAP_Week
                ' These run only when a RAG export returns at least four tables, so the first four
                ' tables carry the same resource captions that ReadSheetInfo gives the RAG sheets.
                dsExport.Tables(1).TableName = My.Resources.Resources.CAP_Region
                dsExport.Tables(2).TableName = My.Resources.Resources.CAP_Location
                dsExport.Tables(3).TableName = My.Resources.Resources.CAP_User
            End If

            ' Returns False when no exported table has rows, so an empty result produces no
            ' workbook bytes.
            Return WriteExcelFromDataUsingSheetInfo(dsExport, dataStream, lstInfo)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsExportData ExportToExcel", eErrorLevel.High, "", True, 0)
            Return False
        End Try
    End Function

    Public Function ExportAdHocData(ByVal dt As DataTable, ByVal dataStream As Stream) As Boolean
        ' A single table is wrapped in a one-element array and exported as one sheet.
        Return ExportAdHocData({dt}, dataStream)
    End Function

    Public Function ExportAdHocData(ByVal dsExport As DataSet, ByVal dataStream As Stream) As Boolean
        ' Each table of the DataSet becomes one candidate sheet, in table order.
        Return ExportAdHocData(dsExport.Tables.ToList, dataStream)
    End Function

    Public Function ExportAdHocData(ByVal lstDT As IEnumerable(Of DataTable), ByVal dataStream As Stream) As Boolean
        Dim lst As List(Of DataTable) = lstDT.ToList
        ' Type 0 matches no export type, so the layout comes only from a table with an
        ' ExportSetupTable column, if one is present. Otherwise each table gets a default sheet.
        Dim lstInfo = ReadSheetInfo(lst, 0)
        Return WriteExcelFromDataUsingSheetInfo(lst, dataStream, lstInfo)
    End Function

#End Region

#Region "Helper functions"
    Private Function Instantiate(assemblyName As String, reportClass As String) As Object
        Try
            ' The assembly is looked up only in the application's own directory. A missing file
            ' returns Nothing without logging.
            Dim fileName As String = My.Application.Info.DirectoryPath & "\" & assemblyName
            If (New FileInfo(fileName)).Exists Then
                Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(fileName)
                ' The type is found under the assembly's simple name plus the class name. For
                ' example, an assembly named ReportsLib with class SummaryReport is looked up as
                ' "ReportsLib.SummaryReport".
                Dim tString As String = asm.GetName.Name & "." & reportClass
                Dim reportType As Type = asm.GetType(tString)
                ' If the type is not found, reportType is Nothing and FullName raises an
                ' exception, which is logged below; the method then returns Nothing.
                Return asm.CreateInstance(reportType.FullName)
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsExportData ExportToExcel InstantiatedClass", eErrorLevel.High, "", True, 0)
        End Try
        Return Nothing
    End Function

    Private Function IsDataToExport(lstDT As List(Of DataTable), lstInfo As List(Of ExcelExportSheetInfo)) As Boolean
        'Next, if we have data, and are exporting
        'this spreadsheet we're good to go.
        For Each info In lstInfo
            ' Stops at the first exported sheet whose table has rows. The table list is indexed
            ' directly, so every TableIndex in lstInfo must lie within lstDT.
            If info.IsForExport AndAlso
                lstDT(info.TableIndex).Rows.Count > 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Function WriteExcelFromDataUsingSheetInfo(dsExport As DataSet, dataStream As Stream, lstInfo As List(Of ExcelExportSheetInfo)) As Boolean
        Return WriteExcelFromDataUsingSheetInfo(dsExport.Tables.ToList, dataStream, lstInfo)
    End Function

    ''' <summary>
    ''' Writes one sheet per exportable table through C1XLBook and saves the workbook to the stream
    ''' as Open XML. It returns True only if at least one data cell was written.
    ''' </summary>
    Private Function WriteExcelFromDataUsingSheetInfo(lstDT As List(Of DataTable), dataStream As Stream, lstInfo As List(Of ExcelExportSheetInfo)) As Boolean

        ' Set once any cell value is written. It decides both whether the workbook is saved and
        ' what the method returns.
        Dim mbolWeekExported = False

        If lstDT IsNot Nothing Then
            If IsDataToExport(lstDT, lstInfo) Then
                'ExportData is a C1ExcelBook
                Dim ExportData As New C1.C1Excel.C1XLBook
                ' Cleared so that the saved workbook holds only the sheets added below.
                ExportData.Sheets.Clear()
                ExportData.CompatibilityMode = CompatibilityMode.Excel2007

                Dim todayStyle As New XLStyle(ExportData)
                todayStyle.Format = "dd/MM/yyyy hh:mm" 'Problem with holding dates in Excel. Watch it!

                Dim headerStyle As New XLStyle(ExportData)
                headerStyle.Font = New Font(ExportData.DefaultFont, FontStyle.Bold)
                ' Skips sheets marked not for export and sheet entries whose TableIndex has no
                ' matching table.
                For Each info In lstInfo.Where(Function(x) x.IsForExport And x.TableIndex < lstDT.Count)
                    Dim dt = lstDT(info.TableIndex)
                    Dim cSheet As C1.C1Excel.XLSheet = ExportData.Sheets.Add(info.SheetName)
                    cSheet.PrintSettings.Landscape = info.IsLandscape
                    cSheet.PrintSettings.PaperKind = info.PaperKind
                    ' Excel column indexes count only kept columns, so excluded and colour-lookup
                    ' columns leave no gaps, while hidden columns keep their place.
                    Dim dExcelColumnInfo = GetColumnInfo(dt, info)
                    For Each columnInfo In dExcelColumnInfo
                        Dim columnIndex As Integer = columnInfo.Value.ExcelColumnIndex
                        ' Hidden columns are still filled with data; they are only made invisible.
                        If columnInfo.Value.IsHidden Then cSheet.Columns(columnIndex).Visible = False
                        ' Row 0 holds the captions unless headers are hidden, in which case the
                        ' data starts at row 0.
                        Dim cellExcel As XLCell = cSheet(0, columnIndex)
                        If Not info.HideColumnHeaders Then
                            ' The header text is the DataTable column name passed through
                            ' GetDBCaption.
                            cellExcel.Value = GetDBCaption(columnInfo.Key)
                            cellExcel.Style = headerStyle
                        End If

                        ' With headers, data row r goes to Excel row r+1; without them, to row r.
                        ' The first record therefore lands on row 1 or row 0.
                        For dr = 0 To dt.Rows.Count - 1
                            Dim drExport = dt.Rows(dr)
                            If Not info.HideColumnHeaders Then
                                cellExcel = cSheet(dr + 1, columnIndex)
                            Else
                                cellExcel = cSheet(dr, columnIndex)
                            End If

                            Dim mbolCellIsDateFormatted = False
                            Dim mbolRequiresWrapping = False
                            Dim value = drExport.Item(columnInfo.Key)
                            ' Only string values add to the width calculation and can trigger
                            ' wrapping; other types leave MaxCharacters unchanged.
                            If TypeOf value Is String Then
                                If CStr(value).Contains(Environment.NewLine) Then
                                    mbolRequiresWrapping = True
                                End If
                                Dim IntLen As Integer = CStr(value).Length
                                ' GetColumnInfo creates new column info for each sheet, so this
                                ' running maximum never carries over between sheets.
                                If IntLen > columnInfo.Value.MaxCharacters Then
                                    'Set up total length in columnPointer
                                    columnInfo.Value.MaxCharacters = IntLen
                                End If
                            End If

                            ' The date style is applied only to non-null values in DateTime
                            ' columns; nulls in those columns stay unstyled.
                            If columnInfo.Value.IsDateColumn AndAlso Not IsNull(value) Then
                                'Format cell as date:
                                mbolCellIsDateFormatted = True
                            End If
                            cellExcel.Value = value
                            mbolWeekExported = True
                            ' A style is assigned only when a cell needs wrapping, date formatting
                            ' or a colour lookup. GetExcelStyle returns shared cached styles, so
                            ' equal combinations reuse one XLStyle.
                            If mbolRequiresWrapping OrElse mbolCellIsDateFormatted OrElse Not String.IsNullOrEmpty(columnInfo.Value.ColourLookupColumn) Then
                                cellExcel.Style = CType(GetExcelStyle(ExportData, drExport, mbolCellIsDateFormatted, mbolRequiresWrapping, columnInfo.Value), XLStyle)
                            End If
                        Next
                        ' Date columns get a fixed width, and string columns are sized from their
                        ' longest value. For example, 8 characters give 8 × 225 = 1800, and 20
                        ' characters give 20 × 135 = 2700. Columns that never held a string keep
                        ' the default width.
                        If Not columnInfo.Value.IsHidden Then
                            If columnInfo.Value.IsDateColumn Then
                                'Autofit not accurate...
                                cSheet.Columns(columnIndex).Width = 1620
                            ElseIf columnInfo.Value.MaxCharacters > 0 Then
                                'May prefer to introduce autofit by first covering
                                'with a limited number of rows, and updating column-
                                'widths accordingly. For now, this seems quite limiting -
                                'but a step in the right direction.
                                If columnInfo.Value.MaxCharacters < 10 Then
                                    cSheet.Columns(columnIndex).Width = columnInfo.Value.MaxCharacters * 225
                                Else
                                    cSheet.Columns(columnIndex).Width = columnInfo.Value.MaxCharacters * 135
                                End If
                            End If
                        End If
                    Next
                Next
                ' Saves only when a cell was written. Otherwise the stream is left untouched.
                If mbolWeekExported Then ExportData.Save(dataStream, FileFormat.OpenXml)
            Else
                'Return value below is the default value
                Return False
            End If
        Else
            Return False
        End If

        ' Reaching this point with the flag still False means the exported tables gave no cells to
        ' write.
        Return mbolWeekExported
    End Function


    Private Function ReadSheetInfo(ds As DataSet, exportTypeID As Integer) As List(Of ExcelExportSheetInfo)
        ' The DataSet's tables are passed on as a list in table order, so TableIndex values match
        ' the DataSet's table positions.
        Return ReadSheetInfo(ds.Tables.ToList, exportTypeID)
    End Function

    Private Function GetExportSetupTable(lst As List(Of DataTable)) As Object
        ' Returns the first table that has an ExportSetupTable column, or Nothing. The result is
        ' typed As Object, so ReadSheetInfo's calls on it are late-bound.
        Return (From dt As DataTable In lst
                 Where dt.Columns.Contains("ExportSetupTable")).FirstOrDefault
    End Function

    ''' <summary>
    ''' Builds one sheet entry per table. The entries come from the rows of the setup table, or from
    ''' the RAG layout, and any remaining tables get default entries.
    ''' </summary>
    Private Function ReadSheetInfo(lstDT As List(Of DataTable), exportTypeID As Integer) As List(Of ExcelExportSheetInfo)
        Dim ret As New List(Of ExcelExportSheetInfo)
        Dim count As Integer = lstDT.Count
        If count >= 1 Then
            Try
                ' Row i of the setup table describes table i. For example, tables A, B and a setup
                ' table with flags (False, False, True) give sheets for A and B, while the setup
                ' table itself is not exported.
                Dim dt = GetExportSetupTable(lstDT)
                If dt IsNot Nothing AndAlso dt.Columns.Contains("ExportSetupTable") Then
                    'This data is available as four columns from the main stored procedure,
                    'but is returned in only two instead for class-driven exports. We therefore
                    'test for the presence of each column, mapping from source-columns to
                    'instance columns in a targeted way.

                    Dim usesOrientation As Boolean = dt.Columns.Contains("Orientation")
                    ' Each optional column is checked once, so both the four-column and the
                    ' two-column layouts of the setup table are accepted; any missing setting
                    ' keeps its default.
                    Dim usesSheetName As Boolean = dt.Columns.Contains("SheetName")
                    Dim usesPaperSize As Boolean = dt.Columns.Contains("PaperSize")
                    Dim usesHideColumnHeaders As Boolean = dt.Columns.Contains("HideColumnHeaders")
                    Dim usesIsForExport As Boolean = dt.Columns.Contains("IsForExport")

                    For i As Integer = 0 To dt.Rows.Count - 1
                        Dim dr As DataRow = (dt.Rows(i))
                        Dim info As New ExcelExportSheetInfo
                        info.TableIndex = i
                        ' A row flagged True in ExportSetupTable marks its table as not for
                        ' export.
                        info.IsForExport = Not CBool(dr("ExportSetupTable"))
                        ' The IsForExport column can only switch off a table that the flag left
                        ' exportable; it cannot bring back a table the flag marked not for export.
                        If info.IsForExport = True And usesIsForExport Then
                            'Here, we ovveride the IsForExport value taken from
                            'the Metadata table, which contains the column to
                            'test in the main table, by the value in this main
                            'table.
                            info.IsForExport = CBool(dr("IsForExport"))
                        End If
                        ' Any text other than "Landscape", in any case, prints as portrait.
                        If usesOrientation Then info.Orientation = CStr(dr("Orientation"))
                        If usesSheetName Then
                            'code added to load a localization spreadsheet
                            'column in the form of varchar(256), which 
                            'does not support localization natively in Excel
                            info.SheetName = GetCaption(CStr(dr("SheetName")))
                            ' The sheet name goes through GetCaption first, and the raw value is
                            ' used when no caption comes back. Without a SheetName column, the
                            ' default "GLExport" stays.
                            If String.IsNullOrEmpty(info.SheetName) Then
                                info.SheetName = CStr(dr("SheetName"))
                            End If
                        End If

                        ' When the HiddenColumns value is DBNull or the column is missing, four
                        ' default column names are hidden; excluded columns default to none.
                        info.HiddenColumns = GetHiddenColumnsFromDR(dr)
                        info.ExcludedColumns = GetExcludedColumnsFromDR(dr)

                        ' The text must be a PaperKind member name or number, because the
                        ' PaperKind property parses it when the sheet is written.
                        If usesPaperSize Then info.PaperSize = CStr(dr("PaperSize"))
                        If usesHideColumnHeaders Then info.HideColumnHeaders = CBool(dr("HideColumnHeaders"))

                        ret.Add(info)
                    Next
                ElseIf exportTypeID = eExportType.RAGAnalysis Then
                    'add known tables for RAG Analysis
                    If count >= 1 Then ret.Add(New ExcelExportSheetInfo With {.TableIndex = 0, .SheetName = My.Resources.Resources.CAP_Week})
                    ' Without a setup table, a RAG export gets up to four named sheets, one for
                    ' each table present.
                    If count >= 2 Then ret.Add(New ExcelExportSheetInfo With {.TableIndex = 1, .SheetName = My.Resources.Resources.CAP_Region})
                    If count >= 3 Then ret.Add(New ExcelExportSheetInfo With {.TableIndex = 2, .SheetName = My.Resources.Resources.CAP_Location})
                    If count >= 4 Then ret.Add(New ExcelExportSheetInfo With {.TableIndex = 3, .SheetName = My.Resources.Resources.CAP_User})
                End If
            Catch ex As Exception
                ' A failure while reading sheet settings is logged at Medium level; entries
                ' already added are kept and the rest are padded below.
                ErrLog.WriteToErrLog(ex, "clsExportData ReadSheetInfoFromDataSet", eErrorLevel.Medium, "", True, 0)
            End Try
            'Add extra sheets if appropriate
            For i As Integer = ret.Count To count - 1
                ' Pads with default entries so every table has one. For example, five tables under
                ' the RAG layout give table 4 a default "GLExport" sheet.
                ret.Add(New ExcelExportSheetInfo With {.TableIndex = i})
            Next
        End If
        Return ret
    End Function

    Private Class ExcelExportSheetInfo
        ''' <summary>
        ''' True unless the setup table says otherwise, so padded and RAG entries are always
        ''' exported.
        ''' </summary>
        Public IsForExport As Boolean = True
        Public SheetName As String = "GLExport"
        Public Orientation As String = "Portrait"
        Public ReadOnly Property IsLandscape As Boolean
            Get
                ' Compared ignoring case under the current culture.
                Return Orientation.Equals("Landscape", StringComparison.CurrentCultureIgnoreCase)
            End Get
        End Property
        'Note: paper sizes do not currently match regional settings (e.g. A4 is odd in US!), nor SpreadsheetLight.
        Public PaperSize As String = "A4"
        Public ReadOnly Property PaperKind As System.Drawing.Printing.PaperKind
            Get
                ' Parsed each time it is read, so an unknown name raises an exception during the
                ' workbook write, which reaches the caller's Catch.
                Return CType([Enum].Parse(GetType(System.Drawing.Printing.PaperKind), PaperSize), System.Drawing.Printing.PaperKind)
            End Get
        End Property
        ''' <summary>
        ''' Position of the sheet's table in the list passed to the writer.
        ''' </summary>
        Public TableIndex As Integer
        Public HiddenColumns As List(Of String) = New List(Of String)
        Public ExcludedColumns As List(Of String) = New List(Of String)
        Public HideColumnHeaders As Boolean
    End Class

    ''' <summary>
    ''' Per-column mapping between a DataTable column and its Excel column, plus running width and
    ''' colour-lookup data.
    ''' </summary>
    Private Class ExcelColumnInfo
        Public IsHidden As Boolean
        Public IsDateColumn As Boolean
        ''' <summary>
        ''' Name and DataTable ordinal of the column that supplies this column's cell colours, if
        ''' there is one.
        ''' </summary>
        Public ColourLookupColumn As String
        Public ColourLookupColumnIndex As Integer
        Public ExcelColumnIndex As Integer
        Public DTColumnIndex As Integer
        ''' <summary>
        ''' Updated while cells are written and read afterwards to size the column.
        ''' </summary>
        Public MaxCharacters As Integer = 0
    End Class

    ''' <summary>
    ''' Styles are cached on the instance under a key made of the date flag, the wrap flag and the
    ''' colour text, so cells with equal settings share one XLStyle.
    ''' </summary>
    Private _allStoredStyles As New Dictionary(Of String, XLStyle)
    Private Function GetExcelStyle(ByVal xls As C1XLBook, ByVal dr As DataRow, ByVal isDateFormatted As Boolean, ByVal requiresWrapping As Boolean, ByVal columnInfo As ExcelColumnInfo) As Object
        ' For example, a wrapped text cell with no colour gets the key "False;True;", and a colour
        ' value is appended after the last semicolon.
        Dim styleID As String = isDateFormatted.ToString & ";" & requiresWrapping.ToString & ";"
        Dim lookupColour = String.Empty
        If Not String.IsNullOrEmpty(columnInfo.ColourLookupColumn) Then
            ' The colour value is read by DataTable ordinal from the lookup column of the current
            ' row; a null leaves the cell uncoloured.
            Dim lookupValue = dr.Item(columnInfo.ColourLookupColumnIndex)
            If Not IsNull(lookupValue) Then
                lookupColour = lookupValue.ToString
                styleID = styleID & lookupColour
            End If
        End If
        ' A cached style is returned as it was first built.
        If _allStoredStyles.ContainsKey(styleID) Then Return _allStoredStyles(styleID)

        Dim s As New XLStyle(xls)
        ' Uses the same date format as the unused todayStyle in the writer.
        If isDateFormatted Then s.Format = "dd/MM/yyyy hh:mm"
        s.WordWrap = requiresWrapping
        If Not String.IsNullOrEmpty(lookupColour) Then
            ' The colour text goes through ColourCoding.FromString, which supplies both the
            ' background and the foreground colour.
            Dim colour As ColourCoding = ColourCoding.FromString(lookupColour)
            s.BackColor = colour.BackgroundColour
            s.ForeColor = colour.ForegroundColour
        End If
        _allStoredStyles.Add(styleID, s)
        Return s
    End Function

    Private Function GetColumnInfo(dt As DataTable, info As ExcelExportSheetInfo) As Dictionary(Of String, ExcelColumnInfo)
        'Retrieve the column structure of the spreadsheet from the columns
        'of the data table. This code caters for hidden, excluded and
        'colour lookup columns as well.
        Dim lstLookupColumns As New Dictionary(Of String, DataColumn)
        ' Column names are matched exactly against the sheet's hidden and excluded lists.
        Dim lstHiddenColumns As List(Of String) = info.HiddenColumns
        Dim excelIndex As Integer = 0
        Dim ReturnValue As New Dictionary(Of String, ExcelColumnInfo)
        For dtIndex = 0 To dt.Columns.Count - 1
            Dim dc = dt.Columns(dtIndex)
            ' Naming rule: a column "Lookup_Colour_Status" supplies the colour for the column
            ' "Status". Substring(14) strips the 14-character prefix. This check comes before the
            ' exclusion test, so lookup columns never become sheet columns.
            If dc.ColumnName.StartsWith("Lookup_Colour_") Then
                lstLookupColumns.Add(dc.ColumnName.Substring(14), dc)
            ElseIf Not info.ExcludedColumns.Contains(dc.ColumnName) Then
                ' Only kept columns take the next Excel index, so excluded columns leave no gap in
                ' the sheet.
                Dim columnInfo As New ExcelColumnInfo
                columnInfo.IsHidden = lstHiddenColumns.Contains(dc.ColumnName)
                columnInfo.IsDateColumn = (dc.DataType Is GetType(DateTime))
                columnInfo.ExcelColumnIndex = excelIndex
                columnInfo.DTColumnIndex = dtIndex
                ReturnValue.Add(dc.ColumnName, columnInfo)
                excelIndex += 1
            End If
        Next
        For Each lookupColumn In lstLookupColumns
            ' The target of each lookup column must be a kept column; otherwise this dictionary
            ' lookup throws KeyNotFoundException.
            Dim cellInfo = ReturnValue(lookupColumn.Key)
            cellInfo.ColourLookupColumn = lookupColumn.Value.ColumnName
            cellInfo.ColourLookupColumnIndex = lookupColumn.Value.Ordinal
        Next
        Return ReturnValue
    End Function

    Private Sub FillExportDataFromDB(exportName As String)
        Dim dt = _lookup.GetExportFilterOptions(exportName)
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            'Get ExportTypeID from DR
            Dim dr = dt.Rows(0)
            ' The type ID is written to the field directly, so the ExportTypeID setter does not
            ' trigger a second load. A null type ID becomes 0 through NullToZero.
            _exportTypeID = CInt(NullToZero(dr("ExportTypeID")))
            FillExportDataFromDR(dr)
        End If
    End Sub

    Private Sub FillExportDataFromDB(exportTypeID As Integer)
        Dim dt As DataTable = _lookup.GetExportFilterOptions(exportTypeID)
        ' Needs at least one row; an unknown type ID throws here, and nothing in this method
        ' catches it.
        Dim dr = dt.Rows(0) 'note zero-based
        FillExportDataFromDR(dr)
    End Sub

    Private Sub FillExportDataFromDR(dr As DataRow)
        ' The export procedure's parameters are derived only to see what it accepts. This needs
        ' the shared connection to be open.
        Dim cmd As New SqlCommand
        With cmd
            .Connection = SystemGlobals.myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = CStr(dr("ExportCommand"))
            SqlCommandBuilder.DeriveParameters(cmd)
        End With

        'derive AllowMultipleAssessmentTypes from Parameter list.
        AllowMultipleAssessmentTypes = False
        For Each param As SqlParameter In cmd.Parameters
            ' A procedure that declares @AssessmentTypeID_List, in any case, is treated as
            ' accepting several assessment types.
            If param.ParameterName.Equals("@AssessmentTypeID_List", StringComparison.CurrentCultureIgnoreCase) Then
                AllowMultipleAssessmentTypes = True
            End If
        Next
        ' These five flags are required columns of the definition row and are converted with
        ' CBool.
        EnableDateFilter = CBool(dr("EnableDateFilter"))
        EnableAssessmentTypeFilter = CBool(dr("EnableAssessmentTypeFilter"))
        EnableReportFilter = CBool(dr("EnableReportFilter"))
        EnableReportSorting = CBool(dr("EnableReportSorting"))
        EnableReportGrouping = CBool(dr("EnableReportGrouping"))
        ' An offset is added to the current date and time. For example, -30 gives exactly 30 days
        ' before now, time included. Only the fallbacks go through StartOfDate and EndOfDate.
        If dr("StartDateOffsetDays") IsNot DBNull.Value Then
            DefaultStartDate = Now.AddDays(CDbl(dr("StartDateOffsetDays")))
        Else
            DefaultStartDate = StartOfDate(Now.AddDays(-7))
        End If
        If dr("EndDateOffsetDays") IsNot DBNull.Value Then
            DefaultEndDate = Now.AddDays(CDbl(dr("EndDateOffsetDays")))
        Else
            DefaultEndDate = EndOfDate(Now)
        End If
        ' A null file name falls back to the same literal that DefaultFileName starts with.
        Dim objDefaultFileName As Object = dr("DefaultFileName")
        If IsNull(objDefaultFileName) Then
            DefaultFileName = "Lanvalor_Export.xlsx"
        Else
            DefaultFileName = CStr(objDefaultFileName)
        End If

        ' Assigning the command runs it straight away, and must happen before ReportFilterSpec is
        ' built below, because the spec copies AllowedAssessmentTypeIDs.
        AllowedAssessmentTypesCommand = GetAllowedAssessmentsCommandFromDR(dr)
        PrerequisiteCommands = GetPrerequisiteCommandsFromDR(dr)

        ' ConvString reads both names from the row; both must be non-empty for the class-driven
        ' branch below.
        AssemblyName = ConvString(dr("AssemblyName"))
        ReportClassName = ConvString(dr("ReportClass"))

        If Not String.IsNullOrEmpty(AssemblyName) And Not String.IsNullOrEmpty(ReportClassName) Then 'use Excel creation logic from Assembly
            ' A temporary report instance supplies the filter and group-by specs. This relies on
            ' Instantiate returning a QCReport. ReportFilterType is left unchanged in this branch.
            Dim reportCls As QCReport = DirectCast(Instantiate(AssemblyName, ReportClassName), QCReport)
            ReportFilterSpec = reportCls.ReportFilterSpec
            GroupBySpec = reportCls.GroupBySpec
        Else 'data from DB table
            ' The integer column is cast to the ReportFilterType enum and used for the property
            ' and both specs.
            ReportFilterType = CType(CInt(dr("ReportFilterType")), ReportFilterType)
            GroupBySpec = New clsReportFilterSpec With {.MaxNumberOfTiers = CInt(NullToZero(dr("NumberOfGroupByTiers"))),
                                                        .ReturnFilterType = CType(CInt(dr("ReportFilterType")), ReportFilterType)}
            ' Tier counts default to 0 when the database value is null.
            ReportFilterSpec = New clsReportFilterSpec With {.MaxNumberOfTiers = CInt(NullToZero(dr("NumberOfReportFilterTiers"))),
                                                             .ReturnFilterType = CType(CInt(dr("ReportFilterType")), ReportFilterType),
                                                             .AllowedAssessmentTypeIDs = AllowedAssessmentTypeIDs}
            ' The allowed tiers are built from the raw ReportFilterTierOptions value.
            ReportFilterSpec.AllowedTiers = clsReportFilterTier.ListFromOptions(dr("ReportFilterTierOptions"))
        End If
    End Sub

    Public Function GetColumnsByNameFromDR(dr As DataRow, columnName As String, Optional defaultItems As List(Of String) = Nothing) As List(Of String)
        ' A missing column or a DBNull value gives defaultItems when supplied, and a new empty
        ' list otherwise. Other values are split on "," and ";" by ToList.
        If dr.Table.Columns.Contains(columnName) Then
            Dim obj As Object = dr(columnName)
            If Not obj Is DBNull.Value Then
                If IsNull(obj) Then
                    Return New List(Of String)
                Else
                    Return ToList(CStr(obj), {",", ";"}, True)
                End If
            ElseIf defaultItems IsNot Nothing Then
                Return defaultItems
            End If
        ElseIf defaultItems IsNot Nothing Then
            Return defaultItems
        End If
        Return New List(Of String) 'The empty semantic default is an empty collection.
    End Function

    ''' <summary>
    ''' Reads only the first row of the table. A Nothing table or one with no rows returns the
    ''' defaults, or an empty list when none are given.
    ''' </summary>
    Public Function GetColumnsByNameFromDR(dt As DataTable, columnName As String, Optional defaultItems As List(Of String) = Nothing) As List(Of String)
        If defaultItems Is Nothing Then defaultItems = New List(Of String)
        If dt Is Nothing Then Return defaultItems
        If dt.Rows.Count = 0 Then Return defaultItems

        Return GetColumnsByNameFromDR(dt.Rows(0), columnName, defaultItems)
    End Function

    Private Function GetExcludedColumnsFromDR(dr As DataRow) As List(Of String)
        Return GetColumnsByNameFromDR(dr, "ExcludedColumns", Nothing)
    End Function

    Private Function GetHiddenColumnsFromDR(dr As DataRow) As List(Of String)
        ' These four names are hidden whenever the row's HiddenColumns value is DBNull or the
        ' column is missing.
        Return GetColumnsByNameFromDR(dr, "HiddenColumns", {"NumAttachments",
                                                             "Actual_QAFlagID",
                                                             "Override_QAFlagID",
                                                             "Question_QAFlagID"}.ToList)
    End Function


    Private Function GetPrerequisiteCommandsFromDR(dr As DataRow) As List(Of String)
        Dim ReturnValue As List(Of String)

        If dr.Table.Columns.Contains("PrerequisiteCommands") Then
            Dim Obj As Object = dr("PrerequisiteCommands")
            If IsNull(Obj) Then
                ReturnValue = New List(Of String)
            Else
                ' Splits on ";" and "," and drops empty entries, so "prepA;prepB,,prepC" gives
                ' three procedure names.
                ReturnValue = CStr(Obj).Split({";"c, ","c}, StringSplitOptions.RemoveEmptyEntries).ToList
            End If
        Else
            ReturnValue = New List(Of String) 'initialized to empty list of strings
        End If

        Return ReturnValue

    End Function

    Private Function GetAllowedAssessmentsCommandFromDR(dr As DataRow) As SqlCommand
        Dim cmd As SqlCommand = Nothing
        Try
            ' The command gets only a connection and a procedure name. Its parameters are neither
            ' derived nor set before AllowedAssessmentTypesCommand runs it.
            If dr.Table.Columns.Contains("AllowedAssessmentTypesCommand") Then
                If Not IsNull(dr("AllowedAssessmentTypesCommand")) Then
                    cmd = New SqlCommand
                    With cmd
                        .Connection = SystemGlobals.myDb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = CStr(dr("AllowedAssessmentTypesCommand"))
                    End With
                End If
            End If
        Catch ex As Exception
            ' Errors are logged at Medium level without being rethrown, and the method still
            ' returns cmd.
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetExportDataOptionsCommand", eErrorLevel.Medium, "", False, 0)
        End Try
        Return cmd
    End Function

#End Region

End Class

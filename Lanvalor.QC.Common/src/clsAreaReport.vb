' Produces the area report on top of the shared QCReport base, reporting by stock code area, group
' or sub-group. Callers set ReportOn, the dates, the grouping and the filters. They can also set
' the selected items, either directly or through SetReportOnTextsByID. InitialiseReport then
' stages those items in a per-user temp table, runs a fill procedure and opens the report query,
' whose table feeds the inherited Rpt object. Members such as DateFrom, IsFilterApplied and
' AssessmentTypeIdList are inherited from QCReport.
Imports System.Data.SqlClient
Imports LanvalorStorage.Core


Public Class clsAreaReport
    Inherits QCReport
#Region "Enumeration"
    Public Enum eReportOn
        StockCodeArea = 3
        StockCodeGroup = 4
        StockCodeSubGroup = 5
    End Enum
#End Region
#Region "Members"
    Private _ReportOn As eReportOn
    Public Property ReportOn() As eReportOn
        Get
            Return _ReportOn
        End Get
        Set(ByVal value As eReportOn)
            _ReportOn = value
        End Set
    End Property
    Private _OverallSummary As Boolean
    Public Property OverallSummary() As Boolean
        Get
            Return _OverallSummary
        End Get
        Set(ByVal value As Boolean)
            _OverallSummary = value
        End Set
    End Property
    ''' <summary>
    ''' A value above zero makes InitialiseReport send this ID and the comma-joined
    ''' ReportFiltersText; zero or less sends neither.
    ''' </summary>
    Public ReportFilterID_FilterBy As Integer
    Public ReportFilterID2_FilterBy As Integer

    ''' <summary>
    ''' Must be set whenever the matching filter ID is above zero, because it is joined without a
    ''' null check.
    ''' </summary>
    Public ReportFiltersText As List(Of String)
    Public ReportFilters2Text As List(Of String)
    ''' <summary>
    ''' Shadows the base property with a single-value view of GroupByIDs: setting 7 replaces the
    ''' list with {7}, and reading returns the first entry, or 0 when the list is empty.
    ''' </summary>
    Public Overloads Property GroupBy As Integer
        Get
            Return GroupByIDs.FirstOrDefault
        End Get
        Set(ByVal value As Integer)
            GroupByIDs = {value}.ToList
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        ' Grouping is required for this report by default; the overriding property keeps its own
        ' backing field.
        IsGroupingRequired = True
    End Sub

    Private _IsGroupingRequired As Boolean
    Public Overrides Property IsGroupingRequired() As Boolean
        Get
            Return _IsGroupingRequired
        End Get
        Set(ByVal value As Boolean)
            _IsGroupingRequired = value
        End Set
    End Property

    Private _ReportOnItems As List(Of String)
    ''' <summary>
    ''' Holds the selected items from the ReportOn Selection Checklist.
    ''' </summary>
    Public Property ReportOnItems() As List(Of String)
        Get
            Return _ReportOnItems
        End Get
        Set(ByVal value As List(Of String))
            _ReportOnItems = value
        End Set
    End Property

    ''' <summary>
    ''' Format a command for the ReportOn Selection Checklist itemsource.
    ''' </summary>
    Public Function ReportOnCommand() As SqlCommand
        'Since this is a common report, we will use the same source for the available items for StockCode, Area Group and Sub-group
        'This is actually the StockCode lookup table, so, use the filter by stockcode object to provide the command.
        Dim c As New clsReportFilter(Me.UserID)
        Return c.GetFilterByCommand(ReportFilterType.StockCode, False)
    End Function

    ''' <summary>
    ''' Maps lookup IDs to display texts for the current ReportOn, and leaves ReportOnItems
    ''' unchanged if the lookup has no ID for it. Column 0 holds the ID and column 1 the text, and
    ''' the result follows table order: ids {5, 2} against rows (2, B) and (5, C) gives {B, C}.
    ''' </summary>
    Public Sub SetReportOnTextsByID(ByVal ids As List(Of Integer))
        Dim c As New clsReportFilter(Me.UserID)
        If c.LookupHasId(ReportOn) Then
            Dim dt As DataTable = OpenDataTable(c.GetFilterLookupCommand(ReportOn))
            Dim d As EnumerableRowCollection(Of DataRow) = From dr In dt Where ids.Contains(CInt(dr.Item(0)))
            ReportOnItems = d.Select(Function(dr) ConvString(dr.Item(1))).ToList
        End If
    End Sub

#End Region
#Region "Report"
    Protected Overrides Sub InitialiseReport()
        Try
            ''Here we will do a bit of processing to extract the 
            ''selected items from the ReportOn list
            ''and put it in a temp file.
            ''Not really needed at the moment- since we are only accepting single selection 
            ''But it keeps the path open for multi selection.
            If OverallSummary = False And ReportOnItems IsNot Nothing Then
                Dim temp As New clsTempData(UserID, Nothing)
                temp.TempTable = "TEMP_SelectedItem"
                temp.ClearTempSelected()
                Dim NrSelected As Integer = 0
                ' Items get sequence numbers from 1 upwards in list order.
                For Each i In ReportOnItems
                    NrSelected = NrSelected + 1
                    temp.AddTempSelected(NrSelected, i)
                Next
            End If
            ' The fill procedure runs before the report query and has a 90 second timeout; the
            ' report query keeps the default timeout.
            Dim cmdToExec As New SqlCommand
            With cmdToExec
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_Area_FillSelected"
                .Parameters.AddWithValue("@UserID", UserID)
                .Parameters.AddWithValue("@DateFrom", DateFrom)
                ' DateTo goes through EndOfDate in both commands, so the two procedures see the
                ' same upper bound.
                .Parameters.AddWithValue("@DateTo", EndOfDate(DateTo))
                .Parameters.AddWithValue("@ReportOn", CInt(ReportOn))
                .Parameters.AddWithValue("@OverallSummary", OverallSummary)
                .Parameters.AddWithValue("@FilterApplied", IsFilterApplied)
                .Parameters.AddWithValue("@AssessmentTypeID_LIST", AssessmentTypeIdList)
                .CommandTimeout = 90
                .ExecuteNonQuery()
            End With

            Dim cmdToExecute As New SqlCommand
            With cmdToExecute
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_Area"
                .Parameters.AddWithValue("@UserID", UserID)
                .Parameters.AddWithValue("@DateFrom", DateFrom)
                .Parameters.AddWithValue("@DateTo", EndOfDate(DateTo))
                .Parameters.AddWithValue("@ReportOn", CInt(ReportOn))
                .Parameters.AddWithValue("@GroupBy", GroupBy)

                .Parameters.AddWithValue("@OverallSummary", OverallSummary)
                ' Filter parameters are added only for a selected filter; for example, texts {A,
                ' B} are sent as A,B.
                If ReportFilterID_FilterBy > 0 Then
                    .Parameters.AddWithValue("@ReportFilterID", ReportFilterID_FilterBy)
                    .Parameters.AddWithValue("@FilterText", String.Join(",", ReportFiltersText.ToArray))
                End If
                If ReportFilterID2_FilterBy > 0 Then
                    .Parameters.AddWithValue("@ReportFilter2ID", ReportFilterID2_FilterBy)
                    .Parameters.AddWithValue("@FilterText2", String.Join(",", ReportFilters2Text.ToArray))
                End If
                .Parameters.AddWithValue("@AssessmentTypeID_LIST", AssessmentTypeIdList)
            End With
            ' The report definition is loaded after both commands are built and before the data is
            ' attached.
            Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")
            Rpt.ReportDataTable = OpenDataTable(cmdToExecute)
            Rpt.ReportName = "AreaReport"
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAreaReport InitialiseReport", eErrorLevel.High, "", False, 0)
            ' Rethrown after logging, so the failure reaches the caller.
            Throw
        End Try
    End Sub

#End Region
End Class

''' <summary>
''' Holds the extra filter a user picks for a report: a date range, a time-filter flag, assessment
''' type IDs and an ordered list of tiers. Each tier groups the IDs and display texts chosen for one
''' report filter ID. Callers fill tiers with Add and read them back by position with Detail, or by
''' filter ID with IDs and Texts. FilterText and ShortFilterText build captions from the tiers, and
''' MeetsSpec checks them against the limits held in FilterSpec.
''' </summary>
<Serializable()> Public Class clsReportFilterContent
    'The additional report filter chosen by the user
    'Usage: Create a new instance (eg form load) then add to the filter

    Public HideEmptyChecks As Boolean = False

    ''' <summary>
    ''' Suitable for a report builder to evaluate what is allowed or not
    ''' </summary>
    Public FilterSpec As New clsReportFilterSpec


    ''' <summary>
    ''' The single start date.
    ''' </summary>
    Public DateFrom As DateTime = DateTime.MinValue

    ''' <summary>
    ''' Current implementations generally expect to use date from only.
    ''' To detect this situation, Maximum value is used to start with
    ''' </summary>
    Private _dateTo As DateTime = DateTime.MaxValue

    ''' <summary>
    ''' Provides a default date to if DateTo not specified
    ''' </summary>
    ''' <returns></returns>
    Public Property DateTo As DateTime
        Get
            ' MaxValue marks an end date that was never set, and it is returned unchanged. When
            ' the end was set equal to DateFrom, EndOfDate of that value is returned instead, e.g.
            ' DateFrom and DateTo both set to the same midnight read back as EndOfDate of that
            ' midnight.
            If _dateTo <> DateTime.MaxValue And _dateTo = DateFrom Then
                Return EndOfDate(_dateTo)
            End If
            Return _dateTo
        End Get
        Set(value As DateTime)
            _dateTo = value
        End Set
    End Property

    Private Enum TimeFilterType
        SpecificPortion
        FullRange
    End Enum
    Private TimeFilter As TimeFilterType = TimeFilterType.FullRange

    Public Sub EnableSpecificTimeFilter()
        TimeFilter = TimeFilterType.SpecificPortion
    End Sub

    Public Function HasTimeFilter() As Boolean
        Return TimeFilter = TimeFilterType.SpecificPortion
    End Function

    Public Sub New()
    End Sub

    Public AssessmentTypeIDs As New List(Of Integer)


    Public ReadOnly Property NumberOfTiers As Integer
        Get
            ' Counts only tiers holding at least one ID or text. Add always stores a text entry,
            ' even when text is Nothing, so every tier built by Add counts.
            Return Items.Where(Function(x) x.IDs.Count + x.Texts.Count > 0).Count
        End Get
    End Property

    Private _filterText As String = Nothing

    Public Property FilterText As String
        Get
            ' With no non-empty tier the caption is empty, even if a text was assigned. Otherwise
            ' an assigned text replaces the built caption.
            If NumberOfTiers() = 0 Then
                Return String.Empty
            End If

            If _filterText IsNot Nothing Then
                Return _filterText
            End If

            ' Builds one segment per tier, joined by " / ". A tier with zero or one ID shows its
            ' first text; a tier with more IDs shows the count and the filter name plus "s", read
            ' from the database through ReportFilter. For example, tier 1 with ID 7 and text
            ' North, and tier 2 with IDs 1, 2 and 3 whose filter name is Site, give "North / 3
            ' Sites".
            Dim sb As New System.Text.StringBuilder
            For Each tier In Items
                If sb.Length > 0 Then
                    sb.Append(" / ")
                End If
                If tier.IDs.Count <= 1 Then
                    sb.Append(tier.Texts.FirstOrDefault)
                Else
                    sb.Append(tier.IDs.Count)
                    sb.Append(" ")
                    sb.Append(tier.ReportFilter)
                    sb.Append("s")
                End If
            Next
            Return sb.ToString
        End Get
        Set(value As String)
            _filterText = value
        End Set
    End Property

    Public ReadOnly Property ShortFilterText As String
        Get
            ' Exactly one non-empty tier gives the full caption. Any other count, zero included,
            ' gives text such as "2 filters applied".
            Select Case NumberOfTiers()
                Case 1
                    Return FilterText
                Case Else
                    Return $"{NumberOfTiers()} filters applied"
            End Select
        End Get
    End Property

    Public ReadOnly Property IsFilterApplied() As Boolean
        Get
            Return NumberOfTiers() > 0
        End Get
    End Property

    ''' <summary>
    ''' A tier's position in this list is its tier number, counted from 1 in Detail.
    ''' </summary>
    Public Items As New List(Of clsReportFilterDetail)

    ''' <summary>
    ''' Tier numbers start at 1, so Detail(1) is Items(0). A number above Items.Count returns a new
    ''' empty detail whose filter ID is Unspecified, e.g. Detail(3) when there are two tiers.
    ''' </summary>
    Public Function Detail(tier As Integer) As clsReportFilterDetail
        If tier > Items.Count Then
            Return New clsReportFilterDetail With {
                .ReportFilterId = eReportFilterID.Unspecified,
                .IDs = New List(Of Integer),
                .Texts = New List(Of String)}
        End If
        Return Items(tier - 1)
    End Function

    ''' <summary>
    ''' Returns Nothing when no tier has this filter ID.
    ''' </summary>
    Public Function IDs(reportFilterId As eReportFilterID) As List(Of Integer)
        ' Get the first IDs where reportFilterId found. This is commonly used to find first tier filter IDs
        Return Items.FirstOrDefault(Function(i) i.ReportFilterId = reportFilterId)?.IDs
    End Function

    Public Function Texts(reportFilterId As eReportFilterID) As List(Of String)
        ' Get the first Text where reportFilterId found. This is commonly used to find first tier filter Text
        Return Items.FirstOrDefault(Function(i) i.ReportFilterId = reportFilterId)?.Texts
    End Function

    ''' <summary>
    ''' An existing filter ID gets the new ID and text appended to its tier, while a new filter ID
    ''' becomes the next tier at the end of Items. Each call adds one entry to both IDs and Texts,
    ''' and an ID added twice is stored twice.
    ''' </summary>
    Public Sub Add(reportFilterId As eReportFilterID, id As Integer, Optional text As String = Nothing)
        Dim existingDetail = Items.FirstOrDefault(Function(i) i.ReportFilterId = reportFilterId)
        If existingDetail Is Nothing Then
            Items.Add(New clsReportFilterDetail With {.ReportFilterId = reportFilterId, .IDs = {id}.ToList(), .Texts = {text}.ToList()})
        Else
            If existingDetail.IDs Is Nothing Then
                existingDetail.IDs = New List(Of Integer)
            End If
            If existingDetail.Texts Is Nothing Then
                existingDetail.Texts = New List(Of String)
            End If
            existingDetail.IDs.Add(id)
            existingDetail.Texts.Add(text)
        End If
    End Sub

    Public ReadOnly Property MeetsSpec As Boolean
        Get
            ' Checks run in order, and the first one that fails returns False. With no spec, any
            ' content passes, and an empty or missing list imposes no limit.
            If FilterSpec Is Nothing Then
                Return True
            End If

            ' Every tier counts toward the limit, empty ones included, so with the default of 2 a
            ' third tier fails.
            If Items.Count > FilterSpec.MaxNumberOfTiers Then
                Return False
            End If

            If FilterSpec.AllowedReportFilterIDs IsNot Nothing AndAlso FilterSpec.AllowedReportFilterIDs.Count > 0 Then
                Dim notAllowedFilterIds As Integer = Items.Select(Function(x) CInt(x.ReportFilterId)) _
                 .Except(FilterSpec.AllowedReportFilterIDs) _
                 .Count()
                If notAllowedFilterIds > 0 Then
                    Return False
                End If
            End If

            If FilterSpec.HiddenReportFilterIDs IsNot Nothing AndAlso FilterSpec.HiddenReportFilterIDs.Count > 0 Then
                Dim hiddenFilterIds As Integer = Items.Select(Function(x) CInt(x.ReportFilterId)) _
                 .Intersect(FilterSpec.HiddenReportFilterIDs) _
                 .Count()
                If hiddenFilterIds > 0 Then
                    Return False
                End If
            End If

            If (FilterSpec.AllowedAssessmentTypeIDs IsNot Nothing AndAlso FilterSpec.AllowedAssessmentTypeIDs.Count > 0) Then
                ' Fails when any chosen assessment type is outside the allowed list. For example,
                ' allowed 1 and 2 with AssessmentTypeIDs 2 and 5 leaves 5 after Except, a count of
                ' 1, so the result is False.
                Dim requiredFilterIds As Integer = AssessmentTypeIDs.Except(FilterSpec.AllowedAssessmentTypeIDs).Count()
                If requiredFilterIds > 0 Then
                    Return False
                End If
            End If

            Return True
        End Get
    End Property
    ''' <summary>
    ''' Returns the same instance so calls can be chained. endDate goes through the DateTo setter,
    ''' so passing the same value as startDate makes DateTo read back through EndOfDate.
    ''' </summary>
    Public Function SetProperties(startDate As DateTime, endDate As DateTime, requiredAssessmentTypeIds As IEnumerable(Of Integer)) As clsReportFilterContent
        DateFrom = startDate
        DateTo = endDate
        AssessmentTypeIDs = requiredAssessmentTypeIds.ToList
        Return Me
    End Function
End Class

<Serializable()> Public Class clsReportFilterDetail
    Public Property ReportFilterId As eReportFilterID
    Public Property Texts As New List(Of String)
    Public Property IDs As New List(Of Integer)

    Public ReadOnly Property ReportFilter() As String
        Get
            ' Runs RPT_GetReportFilterName on every read. DeriveParameters first asks the server
            ' for the procedure's parameters, so each read makes two round trips on the shared
            ' connection. A non-null ResourceName is resolved through GetCaption; otherwise the
            ' ReportFilter column is returned, or "" when no row comes back.
            Dim cmd As New SqlClient.SqlCommand
            Dim dt As DataTable

            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "RPT_GetReportFilterName"
            SqlClient.SqlCommandBuilder.DeriveParameters(cmd)
            cmd.Parameters("@ReportFilterID").Value = ReportFilterId
            dt = OpenDataTable(cmd)
            If dt.Rows.Count > 0 Then
                'Display A portion of text instead of hard coded text
                If dt.Rows(0)("ResourceName") Is DBNull.Value Then
                    Return dt.Rows(0)("ReportFilter").ToString()
                End If
                Return GetCaption(CStr(dt.Rows(0)("ResourceName")))
            Else
                Return ""
            End If
        End Get
    End Property
End Class

<Serializable()> Public Class clsReportFilterSpec
    ''' <summary>
    ''' The default of 2 matches the two entries in AllowedTiers.
    ''' </summary>
    Public MaxNumberOfTiers As Integer = 2
    Public ReturnFilterType As ReportFilterType

    Public AllowedAssessmentTypeIDs As New List(Of Integer)

    ''' <summary>
    ''' Slicers that can be selected
    ''' </summary>
    Public AllowedReportFilterIDs As New List(Of Integer)

    ''' <summary>
    ''' Slicers that should be hidden
    ''' </summary>
    Public HiddenReportFilterIDs As New List(Of Integer)

    ''' <summary>
    ''' Tiers, in order of allowed usage
    ''' </summary>
    Public AllowedTiers As New List(Of clsReportFilterTier) From {
                New clsReportFilterTier With {.IsMultipleSelect = True},
                New clsReportFilterTier With {.IsMultipleSelect = False}
                }
End Class

<Serializable()> Public Class clsReportFilterTier
    Public IsMultipleSelect As Boolean

    Public Overrides Function ToString() As String
        Return If(IsMultipleSelect, "Multi-select tier", "Single-select tier")
    End Function


    ''' <summary>
    ''' A null options value gives the default pair: multi-select, then single-select. Otherwise the
    ''' text is split on commas, spaces and semicolons, and each piece becomes one tier through
    ''' CBool, e.g. "True, False" gives a multi-select tier then a single-select one. An empty
    ''' string yields an empty list, and a piece CBool cannot convert throws.
    ''' </summary>
    Public Shared Function ListFromOptions(options As Object) As List(Of clsReportFilterTier)
        If IsNull(options) Then
            Return New List(Of clsReportFilterTier) From {
                New clsReportFilterTier With {.IsMultipleSelect = True},
                New clsReportFilterTier With {.IsMultipleSelect = False}
            }
        End If
        Dim s As String() = CStr(options).Split({","c, " "c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
        Return s.Select(Function(y) New clsReportFilterTier With {.IsMultipleSelect = CBool(y)}) _
              .ToList()
    End Function

End Class

' Builds a user's home-screen activity feed and home chart from database stored procedures. Both
' public methods first run QRY_Activity_Admin to get activity definitions. They then run each
' chosen definition's own stored procedure, filling its parameters from the definition row, and
' turn the result rows into HomeActivity items or chart series. Each query is timed, added to
' PerformanceEntries and, when a global logger exists, logged. ReplaceFields fills ${column} and
' ${column:-default} placeholders from a result row. Errors are logged and not thrown, so callers
' get whatever was built before the failure.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports RentaRio.Lanvalor.QC.Infrastructure

Public Class clsHomeActivity
  Public Property UserID As Integer
  ''' <summary>
  ''' Read only by ReplaceFields, for the culture code that formats date placeholders.
  ''' </summary>
  Private Config As clsConfig
  Public Sub New(userID As Integer)
    Me.UserID = userID
    Config = New clsConfig
  End Sub

  Private _performanceEntries As List(Of PerformanceEvent)
  ''' <summary>
  ''' Created on first access and only ever appended to in this class, so timings pile up across
  ''' repeated calls on the same instance.
  ''' </summary>
  Public ReadOnly Property PerformanceEntries As List(Of PerformanceEvent)
    Get
      If _performanceEntries Is Nothing Then
        _performanceEntries = New List(Of PerformanceEvent)
      End If
      Return _performanceEntries
    End Get
  End Property

  ''' <summary>
  ''' Returns one item per result row of each visible activity's stored procedure, sorted by
  ''' ListIndex ascending and then by EventDate descending.
  ''' </summary>
  Public Function HomeActivities() As IEnumerable(Of HomeActivity)
    Dim rtn As New List(Of HomeActivity)
    Try
      Dim cnn = SystemGlobals.myDb.cnn
      Dim perf As PerformanceEvent
      perf = PerformanceEvent.StartedTimer("QRY_Activity_Admin")
      Dim dt1 As DataTable = Nothing
      Using cmd = New SqlClient.SqlCommand("QRY_Activity_Admin", cnn) With {
                        .CommandType = CommandType.StoredProcedure}
        DeriveParameters(cmd)
        ' The user ID is set only if the procedure declares it; HomeChart assumes the parameter
        ' exists.
        If cmd.Parameters.Contains("@UserID") Then
          cmd.Parameters("@UserID").Value = UserID
        End If
        dt1 = OpenDataTable(cmd)
      End Using
      PerformanceEntries.Add(perf.EndTimer)
      If SystemGlobals.myPerformance IsNot Nothing Then
        SystemGlobals.myPerformance.LogEvent(perf)
      End If
      ' Keeps definitions that are not hidden and whose Name lacks the case-insensitive "sys_"
      ' prefix, so sys_chart rows are left to HomeChart. Because And does not short-circuit, a
      ' null Hide throws, and the outer Catch then ends the whole feed.
      For Each dr In dt1.AsEnumerable.Where(Function(r) Not CBool(r("Hide")) And Not ConvString(r("Name")).StartsWith("sys_", StringComparison.CurrentCultureIgnoreCase))
        ' Template copied for each result row; a null ListIndex becomes Integer.MaxValue so such
        ' items sort last.
        Dim ha As New HomeActivity With {
          .ActivityID = NullToZero(dr("ActivityID")),
          .ActivityGroup = ConvString(dr("Name")),
          .ViewUrl = ConvString(dr("ActionURL")),
          .ViewUrlType = ConvString(dr("ActionURLType")),
          .ColourCode = ColourCoding.FromString(ConvString(dr("Colour"))),
          .ListIndex = If(NullToNothing(dr("ListIndex")), Integer.MaxValue),
          .DisplayText = String.Empty,
          .Hide = CBool(dr("Hide"))
        }
        ' A failing activity is logged and skipped, and the others still run; items already added
        ' for it before the failure stay in the result.
        Try
          perf = PerformanceEvent.StartedTimer(dr("StoredProcedure"))
          Using cmd2 As New SqlCommand(dr("StoredProcedure"), cnn) With {
           .CommandType = CommandType.StoredProcedure
          }
            DeriveParameters(cmd2)
            ' @TranslateStrings is set True, @UserID and @CurrentDate get fixed values, and any
            ' other input parameter takes the definition column of the same name, e.g. @ActivityID
            ' from dr("ActivityID"). A TranslateStrings column in the definitions would overwrite
            ' the True.
            For Each p As SqlParameter In cmd2.Parameters
              If p.ParameterName = "@TranslateStrings" Then
                p.Value = True
              End If
              If p.ParameterName = "@UserID" Then
                ' special case
                p.Value = UserID
              ElseIf p.ParameterName = "@CurrentDate" Then
                ' special case
                p.Value = CurrentDateTime()
              ElseIf p.Direction = ParameterDirection.Input OrElse p.Direction = ParameterDirection.InputOutput Then
                Dim strColumnName = p.ParameterName.TrimStart({"@"c})
                If dt1.Columns.Contains(strColumnName) Then
                  p.Value = dr(strColumnName)
                End If
              End If
            Next
            Dim dt = OpenDataTable(cmd2)
            ' Optional columns are checked once per result table; a missing column or a null value
            ' keeps the template's value.
            Dim blnActionURL As Boolean = dt.Columns.Contains("ActionURL")
            Dim blnEventDate As Boolean = dt.Columns.Contains("EventDate")
            Dim blnFlagText As Boolean = dt.Columns.Contains("FlagText")
            Dim blnColour As Boolean = dt.Columns.Contains("Colour")
            Dim blnListIndex As Boolean = dt.Columns.Contains("ListIndex")
            For Each row In dt.Rows
              ' Cloning gives each row its own item instead of repeatedly changing the shared
              ' template.
              Dim rtnHa = ha.Clone
              If blnActionURL AndAlso Not IsNull(row("ActionURL")) Then rtnHa.ViewUrl = ConvString(row("ActionURL"))
              If blnEventDate AndAlso Not IsNull(row("EventDate")) Then rtnHa.EventDate = CDate(row("EventDate"))
              If blnFlagText AndAlso Not IsNull(row("FlagText")) Then rtnHa.ActivityName = ConvString(row("FlagText"))
              If blnColour AndAlso Not IsNull(row("Colour")) Then rtnHa.ColourCode = ColourCoding.FromString(ConvString(row("Colour")))
              If blnListIndex AndAlso Not IsNull(row("ListIndex")) Then rtnHa.ListIndex = NullToZero(row("ListIndex"))
              ' DisplayText is required; a missing column throws, and the Catch above skips the
              ' rest of this activity.
              rtnHa.DisplayText = ConvString(row("DisplayText"))
              ' Only DisplayText gets the [[[...]]] translation wrapping; the URL is filled with
              ' raw values.
              rtnHa.DisplayText = ReplaceFields(rtnHa.DisplayText, row, True)
              rtnHa.ViewUrl = ReplaceFields(rtnHa.ViewUrl, row)
              rtn.Add(rtnHa)
            Next
          End Using
          PerformanceEntries.Add(perf.EndTimer)
          If SystemGlobals.myPerformance IsNot Nothing Then
            SystemGlobals.myPerformance.LogEvent(perf)
          End If
        Catch ex As Exception
          SystemGlobals.ErrLog.WriteToErrLog(ex, Reflection.MethodBase.GetCurrentMethod().Name, eErrorLevel.Medium, "Individual SP problem", False, 0)
        End Try
      Next
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, Reflection.MethodBase.GetCurrentMethod().Name, eErrorLevel.Medium, "Outer Calling SP problem", False, 0)
    End Try

    Return rtn.OrderBy(Function(a) a.ListIndex).ThenByDescending(Function(a) a.EventDate).Select(Function(a) a)
  End Function

  ''' <summary>
  ''' Uses only the first visible definition whose Name starts with "sys_chart". It returns an empty
  ''' chart when there is none or when the result lacks DataName, DataValue or Colour.
  ''' </summary>
  Public Function HomeChart() As HomeActivityChart
    Dim rtn As New HomeActivityChart
    Try
      Dim cnn = SystemGlobals.myDb.cnn
      Dim perf As PerformanceEvent
      perf = PerformanceEvent.StartedTimer("QRY_Activity_Admin")
      Dim dt1 As DataTable = Nothing
      Using cmd As New SqlClient.SqlCommand("QRY_Activity_Admin", cnn) With {
                          .CommandType = CommandType.StoredProcedure}
        DeriveParameters(cmd)
        ' Throws if the procedure has no @UserID parameter; the outer Catch then leaves the chart
        ' empty.
        cmd.Parameters("@UserID").Value = UserID
        dt1 = OpenDataTable(cmd)
      End Using
      PerformanceEntries.Add(perf.EndTimer)
      If SystemGlobals.myPerformance IsNot Nothing Then
        SystemGlobals.myPerformance.LogEvent(perf)
      End If
      Dim dr = dt1.AsEnumerable.Where(Function(r) Not CBool(r("Hide")) And ConvString(r("Name")).StartsWith("sys_chart", StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault
      If dr Is Nothing Then Return rtn
      Try
        perf = PerformanceEvent.StartedTimer(dr("StoredProcedure"))
        Using cmd2 As New SqlCommand(dr("StoredProcedure"), cnn) With {
          .CommandType = CommandType.StoredProcedure
        }
          DeriveParameters(cmd2)
          For Each p As SqlParameter In cmd2.Parameters
            If p.ParameterName = "@TranslateStrings" Then
              p.Value = True
            End If
            If p.ParameterName = "@UserID" Then
              ' special case
              p.Value = UserID
            ElseIf p.ParameterName = "@CurrentDate" Then
              ' special case
              p.Value = CurrentDateTime()
            ElseIf p.Direction = ParameterDirection.Input OrElse p.Direction = ParameterDirection.InputOutput Then
              Dim strColumnName = p.ParameterName.TrimStart({"@"c})
              If dt1.Columns.Contains(strColumnName) Then
                p.Value = dr(strColumnName)
              End If
            End If
          Next
          Dim dt = OpenDataTable(cmd2)
          Dim blnTitle = dt.Columns.Contains("ChartTitle")
          Dim blnName = dt.Columns.Contains("DataName")
          Dim blnValue = dt.Columns.Contains("DataValue")
          Dim blnColour = dt.Columns.Contains("Colour")
          ' This early return skips the timing entry for the chart procedure.
          If Not (blnValue And blnName And blnColour) Then Return rtn
          For Each row In dt.Rows
            ' The title comes from the first row with a non-empty ChartTitle, since later rows are
            ' checked while Title is still empty.
            If blnTitle And String.IsNullOrEmpty(rtn.Title) Then
              rtn.Title = ConvString(row("ChartTitle"))
            End If
            ' Each point is a two-item list of name and number, e.g. {"Open", 12}; Colours is
            ' filled in step, so index i of both lists describes the same point.
            Dim value As List(Of Object) = New Object() {ConvString(row("DataName")), NullToZero(row("DataValue"))}.ToList
            Dim colour As String = ConvString(row("Colour"))
            rtn.Values.Add(value)
            rtn.Colours.Add(colour)
          Next
        End Using
        PerformanceEntries.Add(perf.EndTimer)
        If SystemGlobals.myPerformance IsNot Nothing Then
          SystemGlobals.myPerformance.LogEvent(perf)
        End If
      Catch ex As Exception
        SystemGlobals.ErrLog.WriteToErrLog(ex, Reflection.MethodBase.GetCurrentMethod().Name, eErrorLevel.Medium, "Individual SP problem", False, 0)
      End Try
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, Reflection.MethodBase.GetCurrentMethod().Name, eErrorLevel.Medium, "Outer Calling SP problem", False, 0)
    End Try
    Return rtn
  End Function

  ''' <summary>
  ''' Replaces each ${name} or ${name:-default} token. A row column named name gives its value: a
  ''' date in the configured culture's short pattern, other non-null values wrapped in [[[ ]]] when
  ''' usei18n, null as empty. A name that is not a column gives GetCaption(name). An empty result
  ''' falls back to the default; e.g. "${Count:-0} due" with Count null becomes "0 due".
  ''' </summary>
  Private Function ReplaceFields(s As String, dr As DataRow, Optional usei18n As Boolean = False)
    Dim n As Integer = 0
    Try
      ' Repeats while tokens remain, so values that contain tokens are expanded too; the cap of 50
      ' passes stops tokens that keep producing tokens.
      Do While Regex.IsMatch(s, "\${([^}:]*)(:-([^}]*)|)}") And n < 50
        n += 1
        For Each m As Match In Regex.Matches(s, "\${([^}:]*)(:-([^}]*)|)}")
          Dim r As String = String.Empty
          Try
            Dim colName As String = m.Groups(1).Value
            If dr.Table.Columns.Contains(colName) Then
              Dim colValue = dr.Item(colName)
              If TypeOf colValue Is Date Then
                Dim dtValue = CDate(colValue)
                Dim di = System.Globalization.CultureInfo.GetCultureInfo(Config.GetStringSetting(clsConfig.eOptionID.CultureCode, "")).DateTimeFormat
                ' A value at exactly midnight is shown as a date only; any other time adds the
                ' short time pattern.
                If dtValue.Date = dtValue Then
                  ' format as short date only, no time part.
                  r = dtValue.ToString(di.ShortDatePattern)
                Else
                  ' format as short date + short time.
                  r = dtValue.ToString(di.ShortDatePattern & " " & di.ShortTimePattern)
                End If
              ElseIf Not IsNull(colValue) Then
                ' Sheesh .. it should NEVER be necessary to have to wrap a string this way because it 
                ' is up to the UI to invoke whatever mechansim it needs to apply the language translations.
                ' ... for now though - sigh...
                If usei18n Then
                  ' apply the translations in the UI
                  r = "[[[" & colValue & "]]]"
                Else
                  r = colValue
                End If
              End If
            Else
              ' Return the translated form
              r = GetCaption(m.Groups(1).Value)
            End If
          Catch ex As Exception
            ' A failure here leaves r empty, so the token's default, or nothing, is substituted.
            SystemGlobals.ErrLog.WriteToErrLog(ex, Reflection.MethodBase.GetCurrentMethod().Name, eErrorLevel.Low, "Unable to get field name", False, 0)
          End Try
          If String.IsNullOrEmpty(r) AndAlso Not String.IsNullOrEmpty(m.Groups(3).Value) Then
            r = m.Groups(3).Value
          End If
          ' String.Replace swaps every occurrence of this exact token text, not just this match.
          s = s.Replace(m.Groups(0).Value, r)
        Next
      Loop
    Catch ex As Exception
      ' On an outer failure the string is returned with whatever replacements were already made.
      SystemGlobals.ErrLog.WriteToErrLog(ex, Reflection.MethodBase.GetCurrentMethod().Name, eErrorLevel.Low, "", False, 0)
    End Try
    Return s
  End Function
End Class

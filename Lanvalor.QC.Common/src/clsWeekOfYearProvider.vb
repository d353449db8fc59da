''' <summary>
''' Maps a date to its week number and year using configurable week rules loaded once from the
''' database when the object is constructed. Only configs with RecordStatus below 201 are kept,
''' ordered by WeekOfYearConfigID. For a given date, the last config whose DateFrom and DateTo
''' contain the date wins, with both ends inclusive and a null end left open; so if configs 2 and 5
''' both cover a date, config 5 applies. When no config matches, weeks start on Sunday and the first
''' full week counts as week one.
''' </summary>
Public Class clsWeekOfYearProvider

    Private _weekOfYearConfigs As List(Of Object)

    Public Sub New()
        _weekOfYearConfigs = GetWeekOfYearConfigs().Cast(Of Object)().ToList()
    End Sub

    Public Function GetWeekAndYear(sourceDateTime As DateTime) As WeekAndYear
        Dim config As WeekOfYearConfig = GetRelevantWeekOfYearConfig(sourceDateTime)
        Return sourceDateTime.GetWeekAndYearByParameters(config.FirstDayOfWeek, config.FirstWeekOfYear)
    End Function

    Private Function GetRelevantWeekOfYearConfig(sourceDateTime As DateTime) As WeekOfYearConfig
        Dim config = _weekOfYearConfigs _
            .LastOrDefault(Function(c) (c.DateFrom Is Nothing Or c.DateFrom <= sourceDateTime) And (c.DateTo Is Nothing Or c.DateTo >= sourceDateTime))
        If config Is Nothing Then
            config = New WeekOfYearConfig With {.FirstDayOfWeek = FirstDayOfWeek.Sunday, .FirstWeekOfYear = FirstWeekOfYear.FirstFullWeek}
        End If
        Return config
    End Function

    Private Function GetWeekOfYearConfigs() As IList(Of WeekOfYearConfig)
        Return DataFunctions.GetResults(Of WeekOfYearConfig)(CreateWeekOfYearConfigsCommand()) _
            .Where(Function(c) c.RecordStatus < 201) _
            .OrderBy(Function(c) c.WeekOfYearConfigID) _
            .ToList()
    End Function

    Private Function CreateWeekOfYearConfigsCommand(Optional weekOfYearConfigId As Integer? = Nothing) As SqlClient.SqlCommand
        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = "QRY_WeekOfYearConfig_List"

        If weekOfYearConfigId.HasValue Then
            cmd.Parameters.AddWithValue("WeekOfYearConfigID", weekOfYearConfigId)
        End If

        Return cmd
    End Function

End Class

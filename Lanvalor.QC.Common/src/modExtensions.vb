''' <summary>
''' Date and DataTable helpers. GetWeekAndYearByParameters numbers weeks for a chosen first weekday
''' and a cut-off that decides whether the days around New Year fall in week 1 or in the other
''' year's last week. It uses ConvertToDayOfWeekOffset and, for early January, a call on the
''' previous 31 December. The bracket helpers wrap string cells of named columns in [[[ ]]] or strip
''' one such layer, changing the table in place and returning it.
''' </summary>
Public Module modExtensions

    <System.Runtime.CompilerServices.Extension>
    Public Function GetWeekAndYearByParameters(ByVal sourceDateTime As Date, ByVal firstDayOfWeek As Integer, ByVal dayRequiredInFirstWeek As Integer) As WeekAndYear

        Dim doy As Integer = sourceDateTime.DayOfYear
        ' firstDayOfWeek uses DayOfWeek numbering, with Sunday as 0. An offset of 1 January above
        ' dayRequiredInFirstWeek puts those first days in the previous year's last week, hence the
        ' minus one. With Monday (1) and a cut-off of 3, a year starting on Friday has offset 4: 1
        ' January gives week 0 and 4 January gives week 1.
        Dim weekOffset As Integer = ConvertToDayOfWeekOffset(firstDayOfWeek, New Date(sourceDateTime.Year, 1, 1).DayOfWeek)
        Dim calculatedWeek As Integer = ((doy + weekOffset - 1) \ 7 + 1) - (IIf(weekOffset > dayRequiredInFirstWeek, 1, 0))
        Dim firstYear As Integer = sourceDateTime.Year
        ' Week 53 becomes week 1 of the next year when 31 December's offset is below the cut-off,
        ' for example Monday to Wednesday with the values above.
        If calculatedWeek = 53 Then

            If ConvertToDayOfWeekOffset(firstDayOfWeek, New Date(sourceDateTime.Year, 12, 31).DayOfWeek) < dayRequiredInFirstWeek Then
                calculatedWeek = 1
                firstYear += 1
            End If

        ElseIf calculatedWeek < 1 Then

            ' Week 0 takes the week of the previous 31 December, with the year moved back by one.
            calculatedWeek = GetWeekAndYearByParameters(New Date(sourceDateTime.Year - 1, 12, 31), firstDayOfWeek, dayRequiredInFirstWeek).Week
            firstYear -= 1

        End If

        Return New WeekAndYear With {.Week = calculatedWeek, .Year = firstYear}

    End Function

    ''' <summary>
    ''' This gives the days from the week's first day to the given day, wrapped into 0 to 6: a first
    ''' day of Monday (1) and a day of Sunday (0) give -1 + 7 = 6.
    ''' </summary>
    Private Function ConvertToDayOfWeekOffset(ByVal firstDayOfWeekOffset As Integer, ByVal sourceDayOfWeek As Integer) As Integer

        Dim result As Integer = sourceDayOfWeek - firstDayOfWeekOffset
        Return result + IIf(result < 0, 7, 0)

    End Function

    ''' <summary>
    ''' Cells that are DBNull, empty or not strings are left alone, and names absent from the table
    ''' are ignored. Already wrapped values are wrapped again, so repeated calls nest the brackets.
    ''' </summary>
    Public Function AddSquareBracketsToColumns(ByVal sourceDataTable As DataTable, ParamArray columnsToInclude As String()) As DataTable

        Dim columnNameList As New List(Of String)
        For Each column As String In columnsToInclude
            If sourceDataTable.Columns.Contains(column) Then
                columnNameList.Add(column)
            End If
        Next

        For Each row As DataRow In sourceDataTable.Rows
            For Each columnToInclude As String In columnNameList
                Dim value As Object = row.Item(columnToInclude)
                If Not value.Equals(System.DBNull.Value) AndAlso
                    Not String.IsNullOrEmpty(value) AndAlso
                    value.GetType Is GetType(String) Then
                    row(columnToInclude) = "[[[" & value.ToString & "]]]"
                End If
            Next
        Next

        Return sourceDataTable

    End Function

    Public Function AddSquareBracketsToColumns(ByVal sourceDataTable As DataTable, ByVal columnsToInclude As String) As DataTable

        AddSquareBracketsToColumns(sourceDataTable, New String() {columnsToInclude})

        Return sourceDataTable

    End Function

    Public Function RemoveSquareBracketsFromColumns(ByVal sourceDataTable As DataTable, ByVal columnsToInclude As String) As DataTable

        RemoveSquareBracketsFromColumns(sourceDataTable, New String() {columnsToInclude})

        Return sourceDataTable

    End Function

    Public Function RemoveSquareBracketsFromColumns(ByVal sourceDataTable As DataTable, ParamArray columnsToInclude As String()) As DataTable

        ' Names not in the table are ignored.
        Dim columnNameList As New List(Of String)
        For Each column As String In columnsToInclude
            If sourceDataTable.Columns.Contains(column) Then
                columnNameList.Add(column)
            End If
        Next

        For Each row As DataRow In sourceDataTable.Rows
            For Each columnToInclude As String In columnNameList
                Dim value As Object = row.Item(columnToInclude)
                If Not value.Equals(System.DBNull.Value) AndAlso
                    Not String.IsNullOrEmpty(value) AndAlso
                    value.GetType Is GetType(String) Then
                    Dim text As String = value.ToString
                    ' A value loses one layer only if it both starts with [[[ and ends with ]]],
                    ' so [[[abc]]] gives abc.
                    If text.StartsWith("[[[") AndAlso text.EndsWith("]]]") Then
                        row(columnToInclude) = text.Substring(3, text.Length - 6)
                    End If
                End If
            Next

        Next

        Return sourceDataTable

    End Function

    Public Class WeekAndYear
        Public Week As Integer
        Public Year As Integer
    End Class

End Module

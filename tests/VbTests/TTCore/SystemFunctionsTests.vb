Imports Lanvalor.TT.Common
Imports Xunit

Namespace TTCore

    ''' <summary>
    ''' The SystemFunctions rules the T&amp;T jobs rest on: nulls to numbers, SQL date literals, ISO weeks.
    ''' </summary>
    Public Class SystemFunctionsTests

        <Fact>
        Public Sub NullToZeroGivesTheDefaultForNullsAndText()
            TTDatabase.Open()
            ' With no default, Nothing gives 0. Empty or non-numeric text falls back to the
            ' default 7, while numeric text and negative numbers pass through.
            Assert.Equal(0.0F, NullToZero(Nothing))
            Assert.Equal(7.0F, NullToZero(DBNull.Value, 7))
            Assert.Equal(7.0F, NullToZero("", 7))
            Assert.Equal(7.0F, NullToZero("abc", 7))
            Assert.Equal(12.5F, NullToZero("12.5", 7))
            Assert.Equal(-3.0F, NullToZero(-3, 7))
            ' COUNT(*) over the seeded Admin row comes back as a database integer and converts to
            ' 1.
            Assert.Equal(1.0F, NullToZero(TTDatabase.Scalar("SELECT COUNT(*) FROM PM_User WHERE UserID = 1"), 7))
        End Sub

        <Fact>
        Public Sub SQLDateLiteralsReadBackAsTheSameDate()
            TTDatabase.Open()
            Dim d As New Date(2024, 1, 31, 14, 5, 9)
            ' The date-only form is quoted yyyyMMdd with the time dropped, and True gives ISO 8601
            ' with a T separator. SQL Server reads both forms the same under any language setting.
            Assert.Equal("'20240131'", SQLDate(d))
            Assert.Equal("'2024-01-31T14:05:09'", SQLDate(d, True))

            ' Round trip through CONVERT: the date form reads back as midnight, and the full form
            ' keeps the time to the second.
            Assert.Equal(d.Date, CDate(TTDatabase.Scalar("SELECT CONVERT(datetime, " & SQLDate(d) & ")")))
            Assert.Equal(d, CDate(TTDatabase.Scalar("SELECT CONVERT(datetime, " & SQLDate(d, True) & ")")))
        End Sub

        <Fact>
        Public Sub WeeksAreISOWeeksStartingOnMonday()
            TTDatabase.Open()
            ' 30 Dec 2024 (Monday) is in week 1 of 2025; 1 Jan 2021 (Friday) in week 53 of 2020.
            Assert.Equal(1, GetWeekNo(New Date(2024, 12, 30)))
            ' The ISO year can differ from the calendar year at the year's edges.
            Assert.Equal(2025, GetISOYear(New Date(2024, 12, 30)))
            Assert.Equal(53, GetWeekNo(New Date(2021, 1, 1)))
            Assert.Equal(2020, GetISOYear(New Date(2021, 1, 1)))
            ' GetWeekStart takes week, then year, and returns that week's Monday: week 1 of 2025
            ' starts on 30 Dec 2024, and week 53 of 2020 starts on 28 Dec 2020.
            Assert.Equal(New Date(2024, 12, 30), GetWeekStart(1, 2025))
            Assert.Equal(New Date(2020, 12, 28), GetWeekStart(53, 2020))
            ' The time is dropped and the date goes back to Monday: Sunday 10 Mar 2024 at 18:00
            ' gives Monday 4 Mar, and a Monday maps to itself.
            Assert.Equal(New Date(2024, 3, 4), GetWeekStartDate(New Date(2024, 3, 10, 18, 0, 0)))
            Assert.Equal(New Date(2024, 3, 4), GetWeekStartDate(New Date(2024, 3, 4)))
            ' The database's FNC_ISOWeek counts the same weeks.
            For Each d As Date In {New Date(2024, 12, 30), New Date(2021, 1, 1), New Date(2024, 3, 10)}
                ' VB and SQL must count the same week on both year-edge dates and on a mid-year
                ' Sunday.
                Assert.Equal(GetWeekNo(d), CInt(TTDatabase.Scalar("SELECT dbo.FNC_ISOWeek(" & SQLDate(d) & ")")))
            Next
        End Sub

    End Class

End Namespace

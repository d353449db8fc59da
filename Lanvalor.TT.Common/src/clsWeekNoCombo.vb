Imports RentaRio

''' <summary>
''' Fills a combo with the weeks of this year and next ("week/year", ID the week number) and gives
''' the dates of the week chosen. Weeks are the ones SystemFunctions.GetWeekNo counts.
''' </summary>
Public Class clsWeekNoCombo
    Private cbo As FlatComboBox
    ' The Monday of each item, in the order of cbo.Items.
    Private WeekStarts As New List(Of Date)

    Public Sub New(ByVal pCombo As FlatComboBox)
        cbo = pCombo
    End Sub

    Public Sub Fill()
        Try
            cbo.BeginUpdate()
            cbo.Items.Clear()
            WeekStarts.Clear()
            For intYear As Integer = Today.Year To Today.Year + 1
                ' 28 December always falls in the last week of its year.
                Dim intWeeks As Integer = GetWeekNo(New Date(intYear, 12, 28))
                For intWeek As Integer = 1 To intWeeks
                    cbo.Items.Add(New FlatComboBoxItem(intWeek & "/" & intYear, "", "", "", intWeek))
                    WeekStarts.Add(GetWeekStart(intWeek, intYear))
                Next
            Next
            cbo.EndUpdate()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsWeekNoCombo Fill", eErrorLevel.Low)
        End Try
    End Sub

    Public Sub SelectCurrentWeek()
        cbo.SelectedIndex = WeekStarts.IndexOf(GetWeekStartDate(Today))
    End Sub

    ''' <summary>
    ''' The Monday of the chosen week, or today's week when none is chosen.
    ''' </summary>
    Public ReadOnly Property StartDate() As Date
        Get
            If cbo.SelectedIndex < 0 OrElse cbo.SelectedIndex >= WeekStarts.Count Then Return GetWeekStartDate(Today)
            Return WeekStarts(cbo.SelectedIndex)
        End Get
    End Property

    ''' <summary>
    ''' The last moment of the Sunday that ends the chosen week.
    ''' </summary>
    Public ReadOnly Property EndDate() As Date
        Get
            Return EndOfDate(StartDate.AddDays(6))
        End Get
    End Property

    Public Function WeekNo() As Integer
        Return GetWeekNo(StartDate)
    End Function
End Class

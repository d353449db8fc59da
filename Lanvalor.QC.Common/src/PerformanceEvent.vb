''' <summary>
''' Measures the elapsed wall-clock time of a named task. The start instant is captured on
''' construction and reset by StartTimer, and EndTimer stores the gap since then in Duration and
''' marks the event complete. ToString turns the result into a readable line, and StartedTimer
''' creates and starts an event in one call.
''' </summary>
Public Class PerformanceEvent
    Public Property Name As String
    Public Property Duration As TimeSpan
    Public Property IsComplete As Boolean
    Private _start As DateTime
    Public Sub New(name As String)
        Me.Name = name
        _start = DateTime.Now
    End Sub
    Public ReadOnly Property StartTime As DateTime
        Get
            Return _start
        End Get
    End Property
    Public Sub StartTimer()
        _start = DateTime.Now
        IsComplete = False
    End Sub
    Public Function EndTimer() As PerformanceEvent
        ' Measured from the last StartTimer call or from construction, so calling EndTimer twice
        ' without restarting gives a longer Duration from the same start.
        Duration = DateTime.Now - _start
        IsComplete = True
        Return Me
    End Function
    Public Overrides Function ToString() As String
        Dim retVal As String = String.Empty
        If String.IsNullOrEmpty(Name) Then
            retVal = "Task took "
        Else
            retVal = Name & " took "
        End If
        ' A zero duration reads "no time at all."; a 1500 ms duration reads "1500ms (1.5s)".
        If Duration.TotalMilliseconds = 0 Then
            retVal &= "no time at all."
        Else
            retVal &= Duration.TotalMilliseconds & "ms"
            If Duration.TotalSeconds > 0 Then
                retVal &= " (" & Duration.TotalSeconds & "s)"
            End If
        End If
        Return retVal
    End Function
    Public Shared Function StartedTimer(name As String) As PerformanceEvent
        Dim evt As New PerformanceEvent(name)
        evt.StartTimer()
        Return evt
    End Function
End Class

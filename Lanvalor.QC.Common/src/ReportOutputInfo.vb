''' <summary>
''' Carries the outcome of a report run: a failure type, a message and an output extension that
''' starts as ".pdf". FillFrom marks any exception as an error, but as a timeout when it is a
''' SqlException numbered -2, and keeps its message.
''' </summary>
Public Class ReportOutputInfo
    Public Property FailureType As ReportFailureType
    Public Property Message As String

    Public Property ReportExtension As String = ".pdf"

    Public Sub New(Optional message As String = Nothing, Optional failureType As ReportFailureType = ReportFailureType.NoFailure)
        Me.Message = message
        Me.FailureType = failureType
    End Sub

    Public Sub FillFrom(ex As Exception)
        FailureType = ReportFailureType.ErrorOccured
        If TypeOf ex Is SqlClient.SqlException AndAlso CType(ex, SqlClient.SqlException).Number = -2 Then FailureType = ReportFailureType.TimeoutOccured
        Message = ex.Message
    End Sub

End Class

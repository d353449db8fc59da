''' <summary>
''' Pairs a warning message with the optional name of the field it concerns. ToString returns only
''' the message.
''' </summary>
Public Class ValidationIssue
    Public WarningText As String
    Public ProblemField As String

    Sub New(Optional warningText As String = "This is not valid", Optional problemField As String = Nothing)
        Me.WarningText = warningText
        Me.ProblemField = problemField
    End Sub

    Public Overrides Function ToString() As String
        Return WarningText
    End Function
End Class

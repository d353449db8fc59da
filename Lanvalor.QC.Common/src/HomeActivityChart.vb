''' <summary>
''' Chart data: title, nested value lists and colour strings, starting empty.
''' </summary>
Public Class HomeActivityChart
    Public Sub New()
    End Sub

    Public Property Title As String
    Public Property Values As New List(Of List(Of Object))
    Public Property Colours As New List(Of String)

End Class

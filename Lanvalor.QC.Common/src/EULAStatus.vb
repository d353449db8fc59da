''' <summary>
''' Records whether the licence was accepted and, optionally, when.
''' </summary>
Public Class EULAStatus
    Public Property Accepted() As Boolean
    Public Property DateAccepted() As Nullable(Of Date)
End Class

''' <summary>
''' An in-memory stream that carries a Name; the second constructor wraps the given byte array.
''' </summary>
<Serializable()> Public Class NamedMemoryStream
    Inherits IO.MemoryStream

    Public Property Name As String

    Public Sub New()
        'Empty Constructor
    End Sub

    Public Sub New(ByVal name As String, ByVal bytes() As Byte)
        MyBase.New(bytes)
        Me.Name = name
    End Sub

End Class

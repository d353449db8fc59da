Imports System.Drawing.Imaging
Imports System.IO

''' <summary>
''' The bytes of one attachment with its file name, and the image they hold when they are a
''' picture.
''' </summary>
Public Class clsAttachmentData

    Private _bytes As Byte()
    Private _image As Image

    Public Property FileName As String

    Public Sub New(ByVal bytes As Byte())
        Me.Bytes = bytes
    End Sub

    ''' <summary>
    ''' Reads the whole file when loadFile is True; otherwise only the name is kept.
    ''' </summary>
    Public Sub New(ByVal fileName As String, ByVal loadFile As Boolean)
        Me.FileName = fileName
        If loadFile Then Me.Bytes = File.ReadAllBytes(fileName)
    End Sub

    Public Property Bytes As Byte()
        Get
            Return _bytes
        End Get
        Set(value As Byte())
            _bytes = value
            ' The image is read again from the new bytes when next asked for.
            _image = Nothing
        End Set
    End Property

    ''' <summary>
    ''' The file the attachment came from, or "Attachment" when it has no file name.
    ''' </summary>
    Public ReadOnly Property Info As FileInfo
        Get
            Return New FileInfo(If(String.IsNullOrEmpty(FileName), "Attachment", FileName))
        End Get
    End Property

    ''' <summary>
    ''' True when the bytes hold a picture that System.Drawing can read.
    ''' </summary>
    Public ReadOnly Property IsImage As Boolean
        Get
            Return ImageContent IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' The picture the bytes hold, or Nothing when they are empty or not a picture.
    ''' </summary>
    Public ReadOnly Property ImageContent As Image
        Get
            If _image Is Nothing AndAlso _bytes IsNot Nothing AndAlso _bytes.Length > 0 Then
                Try
                    ' The stream stays open, as Image.FromStream needs it for the image's life.
                    _image = Image.FromStream(New MemoryStream(_bytes))
                Catch ex As ArgumentException
                    _image = Nothing
                End Try
            End If
            Return _image
        End Get
    End Property

    ''' <summary>
    ''' The picture cut by the given number of pixels at each edge and scaled to width x height,
    ''' saved in its own format. A width or height of 0 follows the other one, keeping the
    ''' proportions; both 0 keeps the size. For example (0, 150, 0, 0, 0, 0) on a 600x300 logo
    ''' gives 300x150.
    ''' </summary>
    Public Function ImageThumbnail(ByVal width As Integer, ByVal height As Integer,
                                   ByVal cropLeft As Integer, ByVal cropTop As Integer,
                                   ByVal cropRight As Integer, ByVal cropBottom As Integer) As Byte()
        Dim source As Image = ImageContent
        If source Is Nothing Then Return _bytes

        Dim sourceArea As New Rectangle(cropLeft, cropTop,
                                        Math.Max(1, source.Width - cropLeft - cropRight),
                                        Math.Max(1, source.Height - cropTop - cropBottom))
        If width <= 0 AndAlso height <= 0 Then
            width = sourceArea.Width
            height = sourceArea.Height
        ElseIf width <= 0 Then
            width = Math.Max(1, CInt(Math.Round(sourceArea.Width * height / sourceArea.Height)))
        ElseIf height <= 0 Then
            height = Math.Max(1, CInt(Math.Round(sourceArea.Height * width / sourceArea.Width)))
        End If

        Dim format As ImageFormat = source.RawFormat
        If format.Equals(ImageFormat.MemoryBmp) Then format = ImageFormat.Png

        Using thumbnail As New Bitmap(width, height)
            Using g As Graphics = Graphics.FromImage(thumbnail)
                g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(source, New Rectangle(0, 0, width, height), sourceArea, GraphicsUnit.Pixel)
            End Using
            Using ms As New MemoryStream
                thumbnail.Save(ms, format)
                Return ms.ToArray()
            End Using
        End Using
    End Function

End Class

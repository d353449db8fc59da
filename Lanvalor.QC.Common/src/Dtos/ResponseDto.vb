' Holds one QC response record as plain data for IDto: identifiers, dates, comments, recommended
' and actual score and flag, quantity counts, status, user and GUID links, with no behaviour of
' its own.
Namespace Dtos
Public Class ResponseDto
    Implements IDto

    Public Property ResponseId() As Integer
    Public Property AssessmentId() As Integer
    Public Property StartDate() As Nullable(Of DateTime)
    Public Property EndDate() As Nullable(Of DateTime)
    Public Property Comments() As String
    ''' <summary>
    ''' Recommended and actual score/flag values are separate nullable fields, and nothing here
    ''' checks that they agree or that either is set.
    ''' </summary>
    Public Property RecommendedScore() As Nullable(Of Integer)
    Public Property RecommendedQaFlagId() As Nullable(Of Integer)
    Public Property ActualScore() As Nullable(Of Integer)
    Public Property ActualQaFlagId() As Nullable(Of Integer)
    Public Property QuantityReceived() As Nullable(Of Integer)
    Public Property QuantityChecked() As Nullable(Of Integer)
    Public Property QuantityAccepted() As Nullable(Of Integer)
    Public Property QuantityRejected() As Nullable(Of Integer)
    Public Property QuantityReplaced() As Nullable(Of Integer)
    Public Property ResponseStatus() As Nullable(Of Integer)
    Public Property UserId() As Nullable(Of Integer)
    Public Property AssessmentTypeId() As Nullable(Of Integer)
    Public Property AqcResponseGuid() As Nullable(Of Guid)
    ''' <summary>
    ''' Both GUIDs are nullable, so a record without a parent leaves ParentResponseGuid as Nothing.
    ''' </summary>
    Public Property ParentResponseGuid() As Nullable(Of Guid)
    Public Property Uploaded() As Nullable(Of Date)
    Public Property RecordStatus() As Nullable(Of Byte)

End Class
End Namespace

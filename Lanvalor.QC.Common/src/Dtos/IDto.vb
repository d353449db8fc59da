Namespace Dtos
''' <summary>
''' Marks a class that carries one record's values between the service layer and its callers.
''' </summary>
Public Interface IDto
End Interface
End Namespace

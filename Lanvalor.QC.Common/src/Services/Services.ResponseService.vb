' Exposes response data through IResponseService as ResponseDto objects. Each method reads rows
' through one shared clsResponse instance. It then maps a single row with MapRowToType, or a whole
' table with MapTableToType, into DTOs.
Imports Lanvalor.QC.Common.Dtos
Namespace Services
  Public Class ResponseService
    Implements IResponseService

    Private ReadOnly _response As New clsResponse

    Public Function Find(responseId As Integer) As ResponseDto Implements IResponseService.Find

      Dim result = _response.GetResponseDataRow(responseId)
      ' A missing response gives Nothing instead of a mapped DTO.
      If result Is Nothing Then
        Return Nothing
      Else
        Return MapRowToType(Of ResponseDto)(result)
      End If

    End Function

    Public Function GetPreviousResponses(assessmentId As Integer) As IList(Of ResponseDto) Implements IResponseService.GetPreviousResponses
      Return MapTableToType(Of ResponseDto)(_response.GetPreviousResponses(assessmentId))
    End Function


    Public Function GetRepeatCheckResponses(assessmentId As Integer) As IList(Of ResponseDto) Implements IResponseService.GetRepeatCheckResponses
      Return MapTableToType(Of ResponseDto)(_response.GetRepeatCheckResponses(assessmentId))
    End Function

    Public Function GetPreviousAqcResponses(assessmentId As Integer) As IList(Of ResponseDto) Implements IResponseService.GetPreviousAqcResponses
      Return MapTableToType(Of ResponseDto)(_response.GetPreviousAQCResponses(assessmentId))
    End Function


  End Class
End Namespace

' Read-only service contract returning ResponseDto objects: one response by its ID, or lists keyed
' by an assessment ID for previous, repeat-check and previous AQC responses.
Imports Lanvalor.QC.Common.Dtos

Namespace Services
	Public Interface IResponseService
		Function Find(ByVal responseId As Integer) As ResponseDto
		Function GetPreviousResponses(ByVal assessmentId As Integer) As IList(Of ResponseDto)
		Function GetRepeatCheckResponses(ByVal assessmentId As Integer) As IList(Of ResponseDto)
		Function GetPreviousAqcResponses(ByVal assessmentId As Integer) As IList(Of ResponseDto)
	End Interface
End Namespace

''' <summary>
''' The columns of a guidance list row (QRY_Guidance_*) that are worked out for display and are
''' not saved with the guidance.
''' </summary>
Public Class clsGuidanceListItem
    ''' <summary>Number of active questions that use the guidance.</summary>
    Public Property ActiveQuestionCount As Integer
    ''' <summary>True when the guidance has an attachment.</summary>
    Public Property HasAttachment As Boolean
    ''' <summary>Name of the assessment the guidance belongs to.</summary>
    Public Property Assessment As String
End Class

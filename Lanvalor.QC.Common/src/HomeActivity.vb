' Holds one home-display activity: IDs, position, view link, names, text, event date, hide flag
' and a colour coding whose colours ColourCoding.ToColourString renders as strings.
Imports System.ComponentModel
Imports System.Drawing

Public Class HomeActivity

    Public Property ActivityID As Integer
    Public Property ListIndex As Integer
    Public Property ViewUrl As String
    Public Property ViewUrlType As String
    Public Property ActivityName As String
    Public Property ActivityGroup As String
    Public Property DisplayText As String

    Public Property ColourCode As ColourCoding
    ''' <summary>
    ''' Declared without a type, so it is Object; it reads ColourCode on every access rather than
    ''' storing a value.
    ''' </summary>
    Public ReadOnly Property Color
        Get
            Return ColourCoding.ToColourString(ColourCode.ForegroundColour)
        End Get
    End Property
    Public ReadOnly Property BackgroundColor
        Get
            Return ColourCoding.ToColourString(ColourCode.BackgroundColour)
        End Get
    End Property

    Public Property EventDate As Date

    Public Property Hide As Boolean

    ''' <summary>
    ''' The colour coding is rebuilt through ColourCoding.FromString from its Key instead of reusing
    ''' the reference; a Nothing coding stays Nothing.
    ''' </summary>
    Public Function Clone() As HomeActivity
        Return New HomeActivity() With {.ActivityID = ActivityID,
                .ListIndex = ListIndex,
                .ViewUrl = ViewUrl,
                .ViewUrlType = ViewUrlType,
                .ActivityName = ActivityName,
                .ActivityGroup = ActivityGroup,
                .DisplayText = DisplayText,
                .ColourCode = If(ColourCode Is Nothing, Nothing, ColourCoding.FromString(ColourCode.Key)),
                .EventDate = EventDate,
                .Hide = Hide
                }
    End Function
End Class

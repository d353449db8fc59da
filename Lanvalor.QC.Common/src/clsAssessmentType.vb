' Describes one assessment type for a user and reads its per-type settings lazily from the
' QRY_AssessmentType_GetDetail stored procedure. The first read of CanLinkAQC, AssessmentFormat or
' IsMultiCheck runs LoadSettings with UserID and ID, so ID must be set before then. The first
' result row, as a key-value dictionary, is kept in _settings. If loading fails or returns no row,
' each setting falls back to its default.
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

<Serializable()>
Public Class clsAssessmentType

    Public Sub New(UserID As Integer)
        Me.UserID = UserID
    End Sub

    Public Property UserID As Integer
    Public Property ID As Integer
    Public Property Name As String
    ''' <summary>
    ''' Returns the name, not the ID.
    ''' </summary>
    Public ReadOnly Property Lookup_AssessmentTypeID As String
        Get
            Return Name
        End Get
    End Property
    Public Property SignOff As Nullable(Of Boolean)
    Public Overrides Function ToString() As String
        ' E.g. ID 7 with Name "Audit" gives "Audit{7}".
        Return Me.Name + "{" + Me.ID.ToString + "}"
    End Function

    ReadOnly Property IsMultiCheck As Boolean
        Get
            ' Reads AssessmentFormat, so the first call can run the settings query.
            Return AssessmentFormat = SystemGlobals.eAssessmentFormat.MultipleReportPerChild Or AssessmentFormat = SystemGlobals.eAssessmentFormat.MultipleReportPerTopLevel
        End Get
    End Property

    Private _settings As Dictionary(Of String, Object)
    Private ReadOnly Property Settings As Dictionary(Of String, Object)

        Get
            ' When a load gives Nothing, _settings stays Nothing and the next read queries the
            ' database again.
            If _settings Is Nothing Then
                _settings = LoadSettings()
            End If
            Return _settings
        End Get
    End Property
    Private Function Setting(key As String, defaultValue As Object) As Object
        Dim CurrentSettings = Settings
        If CurrentSettings Is Nothing Then
            Return defaultValue
        Else
            If CurrentSettings.ContainsKey(key) = False Then
                Return defaultValue
            Else
                Return CurrentSettings(key)
            End If
        End If
    End Function
    Private Function LoadSettings() As Dictionary(Of String, Object)
        Try
            Using cmdInfo As New SqlClient.SqlCommand("QRY_AssessmentType_GetDetail", myDb.cnn)
                cmdInfo.CommandType = CommandType.StoredProcedure
                DeriveParameters(cmdInfo)
                cmdInfo.Parameters("@UserID").Value = UserID
                cmdInfo.Parameters("@AssessmentTypeID").Value = Me.ID
                ' Only the first element is used; an empty result gives Nothing.
                Return SerializeToDictionary(cmdInfo).FirstOrDefault
            End Using
        Catch ex As Exception
            ' The error is logged and swallowed, and returning Nothing sends every setting to its
            ' default.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAssessmentType.CanLinkAQC", eErrorLevel.Medium, "", False, 0)
            Return Nothing
        End Try
    End Function

    ReadOnly Property CanLinkAQC As Boolean
        Get
            Return Setting("CanLinkAQC", False)
        End Get
    End Property

    Public ReadOnly Property AssessmentFormat As SystemGlobals.eAssessmentFormat
        Get
            Return Setting("AssessmentFormat", SystemGlobals.eAssessmentFormat.Standard)
        End Get
    End Property
End Class

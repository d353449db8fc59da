' Runs batch quality checks for assessment types whose format is MultipleReportPerChild: it builds
' the pending-list command, loads a header table from a data row, and saves one completed response
' per check with its score and QA flag. SetHeadersByDataRow should be called before
' CreateResponse, because it fills the header table that CreateResponse saves with the response.
' Both stored procedure commands bind parameters by name. @UserID gets the current user,
' @AssessmentTypeID gets the type, and any @ENV_ parameter gets a value read from the process
' environment.
Imports System.Data

Public Class BatchCheckResponse

    ''' <summary>
    ''' Outcome of CreateResponse; the one-argument constructor leaves ErrorMessage as an empty
    ''' string rather than Nothing.
    ''' </summary>
    Class Result

        Public Sub New(success As Boolean, errorMessage As String)
            _ErrorMessage = errorMessage
            _Success = success
        End Sub

        Public Sub New(success As Boolean)
            Me.New(success, String.Empty)
        End Sub

        Public ReadOnly Property Success As Boolean

        Public ReadOnly Property ErrorMessage As String

    End Class

    Private ReadOnly _assessmentTypeId As Integer

    ''' <summary>
    ''' Header table produced by SetHeadersByDataRow and passed to SaveResponseHeader_Multi; it
    ''' stays Nothing until SetHeadersByDataRow has run.
    ''' </summary>
    Private _dtResponseHeader As DataTable
    Private ReadOnly _config As clsConfig

    Public Sub New(assessmentTypeId As Integer)
        _assessmentTypeId = assessmentTypeId
        ' Construction fails with an exception for any other assessment format, so an instance
        ' only exists for the multi-report format.
        If (New clsAssessmentAdmin().GetAssessmentFormat(_assessmentTypeId) <> SystemGlobals.eAssessmentFormat.MultipleReportPerChild) Then
            Throw New NotImplementedException("Only MultipleReportPerChild assessment format is valid for batch checks")
        End If

        _config = New clsConfig()
    End Sub

    ''' <summary>
    ''' Runs the header stored procedure with each parameter taken from the like-named column of the
    ''' row, and keeps the resulting table for later saves; returns True when at least one parameter
    ''' matched a column.
    ''' </summary>
    Public Function SetHeadersByDataRow(row As DataRow) As Boolean
        Dim rowWasValid = False
        ' The procedure name comes from configuration, falling back to QRY_BatchCheck_TempHeader.
        Dim cmdText = _config.GetStringSetting(clsConfig.eOptionID.BatchCheckResponseHeaderCommand, "QRY_BatchCheck_TempHeader")
        Dim cmd = New SqlClient.SqlCommand(cmdText, myDb.cnn)
        cmd.CommandType = CommandType.StoredProcedure
        DataFunctions.DeriveParameters(cmd)
        Dim rowColumnNames = LocalizationFunctions.ToList(row.Table.Columns).Select(Function(c) c.ColumnName).ToList()
        For Each param As SqlClient.SqlParameter In cmd.Parameters
            ' Parameter names carry a leading "@", which is stripped before comparing with column
            ' names.
            Dim rowColumnName As String = FindColumnMatching(param.ParameterName.Replace("@", ""), rowColumnNames)
            If Not String.IsNullOrWhiteSpace(rowColumnName) Then
                param.Value = row(rowColumnName)
                rowWasValid = True
            End If
        Next
        ' These assignments run after the row mapping, so they replace any value a same-named row
        ' column supplied.
        If cmd.Parameters.Contains("@UserID") Then
            cmd.Parameters("@UserID").Value = myUser.UserID
        End If
        If cmd.Parameters.Contains("@AssessmentTypeID") Then
            cmd.Parameters("@AssessmentTypeID").Value = _assessmentTypeId
        End If
        FillEnvironmentParameters(cmd)

        _dtResponseHeader = DataFunctions.OpenDataTable(cmd)
        Return rowWasValid
    End Function

    ''' <summary>
    ''' Tries candidate names in priority order against the columns, case-insensitively; for
    ''' "SiteID" the order is Lookup_SiteID_Key, SiteID_Key, Lookup_SiteID, SiteID. The first
    ''' candidate found wins, and Nothing is returned when none exists.
    ''' </summary>
    Private Function FindColumnMatching(name As String, columns As List(Of String)) As String
        Dim possibleNames As New List(Of String) From {"Lookup_" & name & "_Key", name & "_Key", "Lookup_" & name, name}
        For Each possibleName In possibleNames
            For Each col In columns
                If String.Equals(possibleName, col, StringComparison.InvariantCultureIgnoreCase) Then
                    ' Returns the candidate's own spelling, not the column's casing.
                    Return possibleName
                End If
            Next
        Next
        Return Nothing
    End Function

    Public Function CreateResponse(flag As SystemGlobals.eQAFlag, score As Integer) As Result
        Dim Response As New clsResponse
        Response.AssessmentTypeID = _assessmentTypeId
        Response.StartTime = DateTime.Now
        Response.ResponseStatus = clsResponse.eResponseStatus.Complete

        ' Without an AssessmentID nothing is saved and the failure is reported in the Result.
        If Not SetAssessmentIdFromHeader(Response) Then
            Return New Result(False, "Unable to set AssessmentID")
        End If

        Dim multiDT As DataTable = Response.GetAssessment_Multi(Response.AssessmentTypeID, Response.AssessmentID, Response.ResponseID, Nothing)
        ' The score and flag are written into the Response_1 cell of the rows whose sys_Question
        ' is Actual_Score or Actual_QAFlagID; rows with a null sys_Question are skipped.
        For Each row As DataRow In multiDT.Rows
            If Not IsNull(row("sys_Question")) Then
                If row("sys_Question") = "Actual_Score" Then
                    row("Response_1") = score
                End If
                If row("sys_Question") = "Actual_QAFlagID" Then
                    row("Response_1") = ConvInteger(flag, 0)
                End If
            End If
        Next
        ' Saves the answers, then the header built by SetHeadersByDataRow, then runs the post-save
        ' action.
        Response.SaveResponse_Multi(multiDT, Nothing, "", 1, flag, score, 0, 0, 0, Nothing, Nothing)
        Response.SaveResponseHeader_Multi(multiDT, 1, _dtResponseHeader)
        Response.PostSaveCompleteAction(1)

        ' The alert is raised only when sync is off and the MobileResponseAlert setting equals 1.
        If Not SyncEnabled() AndAlso (_config.GetIntegerSetting(clsConfig.eOptionID.MobileResponseAlert, 0) = 1) Then
            Response.ResponseAlert(False, False, 0, False)
        End If
        Return New Result(True)
    End Function

    Private Function SetAssessmentIdFromHeader(response As clsResponse) As Boolean
        ' Takes the first column of the first row from the active-assessment query. A missing
        ' command, a missing table, no rows, or any exception all yield False.
        Try
            Using cmd = response.GetActiveAssessmentCommand()
                If cmd Is Nothing Then
                    Return False
                End If
                Using resultDT = DataFunctions.OpenDataTable(cmd)
                    If resultDT Is Nothing Then
                        Return False
                    End If
                    If resultDT.Rows.Count > 0 Then
                        response.AssessmentID = CInt(resultDT.Rows(0)(0))
                        Return True
                    End If
                End Using
            End Using
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Builds the pending-list command with parameters bound; returns Nothing when the configured
    ''' procedure name is blank.
    ''' </summary>
    Public Shared Function GetBatchCheckSqlCommand(assessmentTypeId As Integer) As SqlClient.SqlCommand
        Dim clsConfig As New clsConfig()
        Dim spBatchCheck = clsConfig.GetStringSetting(clsConfig.eOptionID.BatchCheckCommand, "QRY_BatchCheck_PendingList")
        If String.IsNullOrWhiteSpace(spBatchCheck) Then
            Return Nothing
        End If
        Dim cmd = New SqlClient.SqlCommand(spBatchCheck, myDb.cnn)
        cmd.CommandType = CommandType.StoredProcedure
        ' The timeout is raised to at least 60 seconds: a default of 30 becomes 60, while 120 is
        ' left unchanged.
        If cmd.CommandTimeout < 60 Then
            cmd.CommandTimeout = 60
        End If
        SqlClient.SqlCommandBuilder.DeriveParameters(cmd)
        If cmd.Parameters.Contains("@AssessmentTypeID") Then
            cmd.Parameters("@AssessmentTypeID").Value = assessmentTypeId
        End If
        If cmd.Parameters.Contains("@UserID") Then
            cmd.Parameters("@UserID").Value = myUser.UserID
        End If
        FillEnvironmentParameters(cmd)
        Return cmd
    End Function

    Private Shared Function FillEnvironmentParameters(cmd As SqlClient.SqlCommand) As SqlClient.SqlCommand
        For Each sqlParam As SqlClient.SqlParameter In cmd.Parameters
            If sqlParam.ParameterName.StartsWith("@ENV_", StringComparison.CurrentCultureIgnoreCase) Then
                Dim envName = sqlParam.ParameterName.Substring(5)
                sqlParam.Value = System.Environment.GetEnvironmentVariable(envName)
            End If
        Next
        Return cmd
    End Function

    Public Shared Function MissingEnvironmentVariables(cmd As SqlClient.SqlCommand) As List(Of String)
        Dim results As New List(Of String)
        For Each sqlParam As SqlClient.SqlParameter In cmd.Parameters
            If sqlParam.ParameterName.StartsWith("@ENV_", StringComparison.CurrentCultureIgnoreCase) Then
                Dim envName = sqlParam.ParameterName.Substring(5)
                If String.IsNullOrWhiteSpace(System.Environment.GetEnvironmentVariable(envName)) Then
                    results.Add(envName)
                End If
            End If
        Next
        Return results
    End Function

End Class

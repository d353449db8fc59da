' Builds SqlCommand objects for the shared myDb.cnn connection, nearly all of them calling stored
' procedures, for combo boxes, lookup lists and report grids. A few helpers also run those
' commands and return a DataTable, a scalar or ByRef values. Each instance holds one UserID, fixed
' when it is constructed, and writes it into any @UserID parameter it fills. Parameters are either
' added by name with AddWithValue, or fetched from the server with DeriveParameters and then
' filled by name. Several report builders read their procedure name from clsConfig and fall back
' to a built-in name when the setting is "0". Most methods log failures through ErrLog and return
' what they have instead of throwing.
Imports System.Data.SqlClient

''' <summary>
''' The builder methods return commands without executing them, and the caller runs them. The
''' exceptions are helpers that call OpenDataTable or ExecuteScalar themselves, and the two-step
''' lookups, which run a name query before building the real command.
''' </summary>
Public Class clsDataLookup
    ''' <summary>
    ''' Only the report builders whose procedure name can be overridden by a setting read this
    ''' instance. GetUserPermissionsCommand makes its own clsConfig instead.
    ''' </summary>
    Dim myConfig As New clsConfig
    ''' <summary>
    ''' Members carry explicit, gapped numbers: 10 is followed by 14, and 38 by 53. Each name is
    ''' therefore tied to a fixed value, and changing a number changes every comparison or cast that
    ''' uses it.
    ''' </summary>
    Public Enum eDataLookupID
        Supplier = 1
        Stockcode = 2
        Customer = 3
        Location = 4
        Consignment = 5
        Consignmentitem = 6
        IntakeDelivery = 7
        IntakeDeliveryItem = 8
        ProductionJob = 9
        ProductionItem = 10
        CountryofOrigin = 14
        QuantityReceived = 17
        QuantityChecked = 18
        Stockcodegroup = 22
        Assessmentsubtype = 24
        HarvestCrew = 29
        Region = 34
        Quantityordered = 36
        Stockcodesubgroup = 37
        StockCodeOrganic = 38
        SupplierSite = 53
        Store = 54
        SourceSupplier = 55
        SupplierApproval = 56
    End Enum
    Enum ePreviousAssessmentSource
        Unspecified = 0
        PreviousChecksScreen = 1
        ViewQCChecksScreen = 2
        QCActionsScreen = 3
        QCCheckReport = 4
    End Enum

    Public Enum eGuidanceSource
        Assessment = 1
        AssessmentQuestion = 2
        AssessmentQuestionConstraint = 3
        Instrument = 4
    End Enum

    Private UserID As Integer

    ''' <summary>
    ''' Lets a caller build lookups for a given user id rather than the one held by myUser.
    ''' </summary>
    Sub New(pUserID As Integer)
        UserID = pUserID
    End Sub
    ''' <summary>
    ''' Copies myUser.UserID when the object is constructed. Because the Integer is stored by value,
    ''' a later change to myUser does not reach this instance.
    ''' </summary>
    Sub New()
        UserID = myUser.UserID
    End Sub

    Public Function GetCommand(commandText As String) As SqlCommand

        Dim cmd As New SqlCommand
        Try

            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = commandText
            SqlCommandBuilder.DeriveParameters(cmd)
            ' The Contains check lets procedures without a user parameter use the same path,
            ' because indexing a name that is missing would throw.
            If cmd.Parameters.Contains("@UserID") Then
                cmd.Parameters("@UserID").Value = Me.UserID
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookup GetCommand " & commandText, eErrorLevel.Medium)
        End Try
        Return cmd

    End Function

    Public Function SyncServiceCommand() As SqlCommand
        Return GetCommand("QRY_SyncService_Combo")
    End Function
    'Assessment Target Type
    Public Function GetAssessmentTargetTypeCommand() As SqlCommand
        ' Adds @UserID directly rather than deriving it, so no round trip to the server is made
        ' before execution. In return, the procedure must accept a parameter with exactly that
        ' name.
        Dim cmd As New SqlCommand
        Try
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_AssessmentTargetType_Combo"
            cmd.Parameters.AddWithValue("@UserID", Me.UserID)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetQAFlagCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetAssessmentTypeCommand() As SqlCommand
        ' Same derive-then-fill pattern as GetCommand, but through the DeriveParameters helper.
        ' The Contains test only finds @UserID if that helper has populated cmd.Parameters.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentType_Combo"
                Call DeriveParameters(cmd)
                If .Parameters.Contains("@UserID") Then
                    .Parameters("@UserID").Value = Me.UserID
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetAssessmentTypeCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function
    Public Function GetAssessmentTypesThatHaveAssessmentsCommand() As SqlCommand
        ' Differs from GetAssessmentTypeCommand only in the procedure name. The user parameter is
        ' again filled only when the procedure declares it.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentType_HasAssessments_Combo"
                DeriveParameters(cmd)
                If .Parameters.Contains("@UserID") Then
                    .Parameters("@UserID").Value = Me.UserID
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetAssessmentTypeThatHaveAssessmentsCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function
    Public Function GetQASAssessmentTypeCommand() As SqlCommand
        ' Same derive-then-fill steps as GetAssessmentTypeCommand, against the QAS-prefixed
        ' procedure.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QAS_QRY_AssessmentType_Combo"
                Call DeriveParameters(cmd)
                If .Parameters.Contains("@UserID") Then
                    .Parameters("@UserID").Value = Me.UserID
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetAssessmentTypeCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function
    Public Function GetAssessmentTypeReportingCommand() As SqlCommand
        ' Sends @UserID unconditionally through AddWithValue. The plain and sign-off
        ' assessment-type builders check for the parameter first instead.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentType_ReportCombo"
                .Parameters.AddWithValue("@UserID", Me.UserID)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetAssessmentTypeReportingCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetExportDataOptionsCommand() As SqlCommand
        ' No parameters are added; the procedure is called as it is.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_ExportData_Combo"
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetExportDataOptionsCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetExportFilterOptions(ExportType As Integer) As DataTable
        ' Runs the filter query at once and returns the table. Because dt starts as Nothing, a
        ' failure yields Nothing rather than an empty table, and callers must test for it before
        ' reading rows.
        Dim dt As DataTable = Nothing
        Try
            Dim cmd As New SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_ExportData_Filter"
            cmd.Parameters.AddWithValue("@ExportType", ExportType)

            dt = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsExportData GetExportFilterOptions", eErrorLevel.Medium)
        End Try
        Return dt
    End Function
    Public Function GetExportFilterOptions(ExportName As String) As DataTable
        ' Overload keyed by export name instead of export type. It also sends @UserID, which the
        ' integer overload does not.
        Dim dt As DataTable = Nothing
        Try
            Dim cmd As New SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_ExportData_Filter"
            cmd.Parameters.AddWithValue("@ExportName", ExportName)
            cmd.Parameters.AddWithValue("@UserID", Me.UserID)
            dt = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsExportData GetExportFilterOptions", eErrorLevel.Medium)
        End Try
        Return dt
    End Function
    Public Function GetAssessmentTypeSignOffCommand() As SqlCommand
        ' Sign-off variant of the assessment-type list, built with the same derive-then-fill steps
        ' and the conditional @UserID.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentType_ComboSignOff"
                Call DeriveParameters(cmd)
                If .Parameters.Contains("@UserID") Then
                    .Parameters("@UserID").Value = Me.UserID
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetAssessmentTypeSignOffCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    ''' <summary>
    ''' ShowHeader is 0 and ShowFindScreen is 1. LaunchHeaderSearch is an alias with the same value
    ''' 1, so it compares equal to ShowFindScreen.
    ''' </summary>
    Public Enum AssessmentTypeStartAction
        ShowHeader
        ShowFindScreen
        LaunchHeaderSearch = ShowFindScreen
    End Enum

    Public Function GetAssessmentTypeStartAction(assessmentTypeID As Integer) As AssessmentTypeStartAction
        ' Returns the start action stored for an assessment type. The scalar goes through CInt and
        ' then converts into the enum, so 0 gives ShowHeader and 1 gives ShowFindScreen. With no
        ' rows, ExecuteScalar returns Nothing and CInt makes that 0, which is also ShowHeader. A
        ' DBNull result makes CInt throw. Any error is logged at Low level and answered with
        ' ShowHeader.
        Try
            Dim cmd As SqlCommand = GetCommand("QRY_AssessmentType_StartAction")
            ' GetCommand derived the list, so @AssessmentTypeID exists only if the procedure
            ' declares it. Otherwise the indexer throws and the method falls back to ShowHeader.
            cmd.Parameters("@AssessmentTypeID").Value = assessmentTypeID
            Return CInt(cmd.ExecuteScalar)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAssessmentTypeStartAction", eErrorLevel.Low)
            Return AssessmentTypeStartAction.ShowHeader
        End Try
    End Function

    'Assessment
    Public Function GetAssessmentCommand() As SqlCommand
        ' Neither a user id nor any other parameter is sent.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Assessment_AdminComboNoType"
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetAssessmentCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetAssessmentConstraintTypeCommand() As SqlCommand
        ' Parameterless combo command for constraint types.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentConstraintType_Combo"
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetAssessmentConstraintTypeCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetGuidanceComboCommand(Optional searchText As String = Nothing, Optional guidanceID As Integer = 0) As SqlCommand
        ' Both filters are optional. @SearchText is sent whenever searchText is not Nothing.
        ' @GuidanceID is sent only for values above 0, so the default 0 leaves it out entirely.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Guidance_Combo"
                If searchText IsNot Nothing Then
                    .Parameters.AddWithValue("@SearchText", searchText)
                End If
                If guidanceID > 0 Then
                    .Parameters.AddWithValue("@GuidanceID", guidanceID)
                End If

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetGuidanceComboCommand", eErrorLevel.Medium)
        End Try
        Return cmd

    End Function

    Public Function GetGuidanceDataTable(GuidanceSource As eGuidanceSource, Optional AssessmentID As Integer = 0) As DataTable
        ' Returns the guidance list for one source. dt starts as a new empty table, so a failure
        ' yields an empty table rather than Nothing. AssessmentID is sent even at its default of
        ' 0.
        Dim dt As New DataTable
        Try
            Dim cmd As New SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Guidance_List"
            cmd.Parameters.AddWithValue("@GuidanceSource", GuidanceSource)
            cmd.Parameters.AddWithValue("@AssessmentID", AssessmentID)
            dt = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetGuidanceDataTable", eErrorLevel.Medium)
        End Try
        Return dt
    End Function

    Public Function GetGuidanceDataTable_Individual(intGuidanceID As Integer) As DataTable
        ' GetSysGuidanceId uses this to read one guidance row. An empty table, whether from an
        ' error or from no match, makes that caller return Nothing.
        Dim dt As New DataTable
        Try
            Dim cmd As New SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Guidance_IndividualList"
            cmd.Parameters.AddWithValue("@GuidanceID", intGuidanceID)
            dt = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetGuidanceDataTable_Individual", eErrorLevel.Medium)
        End Try
        Return dt
    End Function

    Private Function GetGuidanceAttachment(guidanceId As Integer?) As Byte()
        ' Private overload. It looks up attachments filed under the Guidance source for this id
        ' and returns the Attachment column of the first row. It returns Nothing for a null id or
        ' when no rows come back. clsAttachment is given this instance's UserID.
        If guidanceId Is Nothing Then
            Return Nothing
        End If
        Dim atts As New clsAttachment(Me.UserID)
        Dim result As DataTable = atts.GetAttachments(SystemGlobals.eAttachmentSource.Guidance, CInt(guidanceId))

        If result.Rows.Count > 0 Then
            Return result.Rows(0)("Attachment")
        Else
            Return Nothing
        End If
    End Function

    Public Function GetGuidanceAttachment(assessmentId As Integer, stockcodeId As Integer?, isTempSpec As Boolean) As Byte()
        'First things first, get the guidanceId, and if the assessment has stockcode guidance attached it's different and should be used instead of the stockcode guidance
        Dim guidanceId As Integer? = GetGuidanceID(assessmentId, stockcodeId)

        Dim result As Byte() = GetGuidanceAttachment(guidanceId)

        'Then if the guidance is for a tempspec and it has no file attached, get the file from the system guidance
        If result Is Nothing And isTempSpec Then
            Dim sysGuidance As Integer? = GetSysGuidanceId(guidanceId)
            Return GetGuidanceAttachment(sysGuidance)
        Else
            Return result
        End If
    End Function

    Private Function GetGuidanceID(assessmentId As Integer, stockCodeId As Integer?) As Integer?
        ' Passes both ids to myDb.ExecuteScalar in an anonymous object with AssessmentID and
        ' StockCodeID properties. The scalar is converted to Integer? on return, and a null stock
        ' code id is handed over as it is.
        Return myDb.ExecuteScalar("QRY_Assessment_GetGuidanceID", New With {.AssessmentID = assessmentId, .StockCodeID = stockCodeId})
    End Function

    Private Function GetSysGuidanceId(guidanceId As Integer?) As Integer?
        ' Reads Sys_GuidanceID from the single guidance row. It returns Nothing at each missing
        ' step: no id, no row, no such column in the result set, or a DBNull value. Only when all
        ' four checks pass is the value cast to Integer?.
        If guidanceId Is Nothing Then
            Return Nothing
        End If
        Dim guidanceRow As DataRow = GetGuidanceDataTable_Individual(guidanceId).AsEnumerable.FirstOrDefault
        If guidanceRow Is Nothing Then
            Return Nothing
        End If
        ' Checking the column first stops the indexer from throwing when the result set does not
        ' include it.
        If Not guidanceRow.Table.Columns.Contains("Sys_GuidanceID") Then
            Return Nothing
        End If
        Dim val As Object = guidanceRow("Sys_GuidanceID")
        If val Is DBNull.Value Then
            Return Nothing
        End If

        Return CType(val, Integer?)

    End Function

    'Question
    Public Function GetQuestionsCommand(intAssessmentTypeID As Integer, Optional hideExternalQuestions As Boolean = False) As SqlCommand
        ' Both parameters are sent on every call. hideExternalQuestions defaults to False, so
        ' callers that omit it send @hideExternal as False.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_QuestionPool_Combo"
                With cmd
                    .Parameters.AddWithValue("@AssessmentTypeID", intAssessmentTypeID)
                    .Parameters.AddWithValue("@hideExternal", hideExternalQuestions)
                End With
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetQuestionsCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function
    Public Function GetQuestionsWithSamplesCommand(intAssessmentTypeID As Integer, intAssessmentID As Integer) As SqlCommand
        ' Sends both the assessment type and the specific assessment. Neither is optional.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_QuestionPool_AllowSampleCombo"
                With cmd
                    .Parameters.AddWithValue("@AssessmentTypeID", intAssessmentTypeID)
                    .Parameters.AddWithValue("@AssessmentID", intAssessmentID)
                End With
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetQuestionsWithSamplesCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function


    Public Function GetQuestionData(intQuestionID As Integer) As DataTable
        ' Executes at once and returns the table, or Nothing on failure. The failure is logged at
        ' High level rather than Medium.
        Dim dt As DataTable = Nothing
        Try
            Dim cmd As New SqlCommand
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_QuestionPool_GetDataType"

                .Parameters.AddWithValue("@QuestionID", intQuestionID)

            End With
            dt = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookup GetQuestionData", eErrorLevel.High)
        End Try
        Return dt
    End Function

    Public Function GetQuestionLevelCommand() As SqlCommand
        ' Parameterless combo command. GetQuestionLevels runs this same command.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_QuestionLevel_Combo"

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetQuestionLevelCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetQuestionLevels() As DataTable
        ' Has no Try block of its own, so any exception thrown by OpenDataTable goes to the
        ' caller. If the builder logged an error, the partly built command is still run.
        Dim cmd As SqlCommand = GetQuestionLevelCommand()
        Return OpenDataTable(cmd)
    End Function

    Public Function GetQuestionDataTypes() As DataTable
        ' These four wrappers rely on GetCommand for parameter derivation and @UserID, and on
        ' OpenDataTable to run the query. None of them catches exceptions itself.
        Return OpenDataTable(GetCommand("QRY_DataType_Combo"))
    End Function

    Public Function GetQuestionSystemLookups() As DataTable
        Return OpenDataTable(GetCommand("QRY_DataLookup_Combo"))
    End Function

    Public Function GetQuestionCustomLookups() As DataTable
        Return OpenDataTable(GetCommand("QRY_CustomLookup_Combo"))
    End Function

    Public Function GetQuestionScoreCalculations() As DataTable
        Return OpenDataTable(GetCommand("QRY_QuestionScoreCalculation_Combo"))
    End Function

    'NotificationGroup
    Public Function GetNotificationGroupsCommand() As SqlCommand
        ' Parameterless combo command for notification groups.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_NotificationGroup_Combo"
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetNotificationGroupsCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    'QA
    Public Function GetQAFlagCommand() As SqlCommand
        ' Sends @UserID directly. GetQAFlags runs this same command.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_QAFlag_Combo"
                .Parameters.AddWithValue("@UserID", Me.UserID)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetQAFlagCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetQAFlags() As DataTable
        Dim cmd As SqlCommand = GetQAFlagCommand()
        Return OpenDataTable(cmd)
    End Function

    'Report 
    Public Function GetReportChartOptionsCommand() As SqlCommand
        ' Chart options are filtered by this instance's UserID, which is added by name.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_ReportChart_Combo"
                .Parameters.AddWithValue("@UserID", Me.UserID)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookup GetReportChartOptionsCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    'Corrective Action Type
    Public Function GetCATypeCommand() As SqlCommand
        ' Parameterless combo command for corrective action types.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_CorrectiveActionType_Combo"

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetCATypeCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    'DataLookup
    Public Function GetLookupCommand(intDataTypeID As Integer, intDataLookupID As Integer) As SqlCommand

        ' Returns the command that lists the allowed values for a question, chosen by data type. A
        ' system lookup takes two steps: QRY_DataLookup_SourceCommand returns another procedure's
        ' name, and a new command for that name is built with derived parameters and @UserID
        ' filled. A custom lookup uses one fixed procedure keyed by @CustomLookupID. Results are
        ' cached under "type|lookup"; for example, data type 7 with lookup 12 gives "7|12". Every
        ' later cache hit receives that same command object.
        Dim cmd As New SqlCommand
        Try

            ' A new clsCache is created on each call with a fixed name. A hit can therefore only
            ' come from entries that clsCache keeps under that name outside this object.
            Dim lookupCache = New clsCache(Of SqlCommand)("clsDataLookup.GetLookupCommand")
            Dim cacheKey As String = intDataTypeID.ToString & "|" & intDataLookupID.ToString
            Dim result As SqlCommand = lookupCache(cacheKey)
            ' A cached Nothing counts as a miss, so a system lookup with no source procedure is
            ' resolved again on every call.
            If result IsNot Nothing Then
                Return result
            End If

            Dim response As String

            Select Case intDataTypeID

                Case eLanvalorDataType.LookupSystem
                    With cmd
                        .Connection = myDb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "QRY_DataLookup_SourceCommand"
                        .Parameters.AddWithValue("@DataLookupID", intDataLookupID)

                        ' The scalar is the name of the procedure to run. This ExecuteScalar needs
                        ' myDb.cnn to be open, and ConvString turns the result into a String
                        ' before the empty test.
                        response = ConvString(.ExecuteScalar)

                        ' No source procedure means the lookup has no list, so Nothing is stored
                        ' in the cache and returned.
                        If response = "" Then
                            cmd = Nothing
                        Else
                            ' A fresh command replaces the one used for the name query, so the
                            ' returned object carries none of its parameters.
                            cmd = New SqlCommand
                            cmd.Connection = myDb.cnn
                            cmd.CommandType = CommandType.StoredProcedure
                            cmd.CommandText = response
                            SqlCommandBuilder.DeriveParameters(cmd)

                            Dim intCounter As Integer
                            ' Only input parameters are examined, so the derived return value and
                            ' any output parameters are skipped. Of the inputs, only @UserID is
                            ' filled, and the rest stay unset for the caller.
                            For intCounter = 0 To cmd.Parameters.Count - 1
                                Dim strParameterName As String
                                If cmd.Parameters(intCounter).Direction = ParameterDirection.Input Then
                                    Dim strParameter As String
                                    strParameter = cmd.Parameters(intCounter).ParameterName
                                    strParameterName = strParameter
                                    Select Case strParameterName
                                        Case "@UserID"
                                            cmd.Parameters(intCounter).Value = Me.UserID
                                    End Select
                                End If

                            Next

                        End If
                    End With

                ' Custom lookups share one procedure. If it does not declare @CustomLookupID, the
                ' indexer throws and the error is logged. The command is then returned without
                ' being cached, because the store below is skipped.
                Case eLanvalorDataType.LookupCustom
                    With cmd
                        .Connection = myDb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "QRY_CustomLookupItem_Combo"
                        SqlCommandBuilder.DeriveParameters(cmd)
                        .Parameters("@CustomLookupID").Value = intDataLookupID

                    End With

            End Select
            ' Reached for every data type that did not throw. A type matching neither case
            ' therefore caches and returns the new command with no text.
            lookupCache(cacheKey) = cmd
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookup GetLookupCommand", eErrorLevel.Medium)
        End Try
        Return cmd

    End Function
    Public Function GetAQCSystemLookup(intDataLookupID As Integer) As SqlCommand

        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_SystemLookup_Combo"
                .Parameters.AddWithValue("@DataLookupID", intDataLookupID)
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookup GetAQCSystemLookup", eErrorLevel.Medium)
        End Try
        Return cmd

    End Function

    'HeaderLookup
    Public Function GetHeaderLookupComboCommand(intAssessmentTypeID As Integer) As SqlCommand
        ' Lists the header lookups defined for one assessment type.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_HeaderLookup_Combo"
                .Parameters.AddWithValue("@AssessmentTypeID", intAssessmentTypeID)

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetHeaderLookupComboCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetHeaderLookupDataCommand(intHeaderLookupID As Integer) As SqlCommand
        ' Two-step build like the system branch of GetLookupCommand. The first query returns the
        ' procedure name for this header lookup. A new command for that name is then returned
        ' without parameters, or Nothing when the name comes back empty. Parameters are not
        ' derived here, so the caller must add whatever that procedure needs. Nothing is cached.
        Dim response As String

        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_HeaderLookup_SourceCommand"

                .Parameters.AddWithValue("@HeaderLookupID", intHeaderLookupID)

                ' This runs immediately, so myDb.cnn must already be open when the method is
                ' called.
                response = ConvString(.ExecuteScalar)
            End With

            If response = "" Then
                cmd = Nothing
            Else
                cmd = New SqlCommand
                cmd.Connection = myDb.cnn
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = response
            End If

        Catch ex As Exception

            ErrLog.WriteToErrLog(ex, "clsDataLookups GetHeaderLookupDataCommand", eErrorLevel.Medium)
        End Try
        Return cmd

    End Function

    'Response - ListPrevious
    Public Function GetPreviousAssessmentCommand(intAssessmentTypeID As Integer, dteFrom As Date, dteTo As Date, Optional assessmentID As Integer? = Nothing, Optional showOutstandingOnly As Boolean? = Nothing, _
                                                 Optional displayMode As Integer? = Nothing) As SqlCommand
        ' Builds the previous-checks list. The procedure name comes from the
        ' PreviousAssessmentCommand setting, and "0" selects QRY_Response_PreviousList. Parameters
        ' are derived from the server, and the four core ones are set by indexer. A replacement
        ' procedure must declare @AssessmentTypeID, @DateFrom, @DateTo and @UserID, or the build
        ' fails and is logged. @AssessmentID, @ShowOutstanding and @DisplayMode are filled only
        ' when declared.
        Dim cmd As New SqlCommand
        Try

            Dim cmdName As String
            cmdName = myConfig.GetSetting(clsConfig.eOptionID.PreviousAssessmentCommand)

            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure

                ' Raises the timeout to at least 90 seconds and never lowers a larger value. The
                ' SqlCommand default is 30, so a new command ends up at 90.
                If .CommandTimeout < 90 Then .CommandTimeout = 90

                ' Any setting other than "0" is used as the procedure name exactly as stored.
                If cmdName <> "0" Then
                    .CommandText = cmdName
                Else
                    .CommandText = "QRY_Response_PreviousList"
                End If


                SqlCommandBuilder.DeriveParameters(cmd)
                .Parameters("@AssessmentTypeID").Value = intAssessmentTypeID
                .Parameters("@DateFrom").Value = dteFrom
                .Parameters("@DateTo").Value = dteTo
                .Parameters("@UserID").Value = Me.UserID

                If .Parameters.Contains("@AssessmentID") Then
                    .Parameters("@AssessmentID").Value = assessmentID
                End If

                If .Parameters.Contains("@ShowOutstanding") Then
                    ' Nothing becomes DBNull.Value so the procedure receives SQL NULL; True or
                    ' False is sent unchanged.
                    .Parameters("@ShowOutstanding").Value = If(showOutstandingOnly Is Nothing, DBNull.Value, showOutstandingOnly)
                End If

                If .Parameters.Contains("@DisplayMode") Then
                    .Parameters("@DisplayMode").Value = displayMode
                End If

            End With
        Catch ex As Exception

            ErrLog.WriteToErrLog(ex, "clsDataLookups GetPreviousAssessmentCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetResponseDetailCommand(intAssessmentTypeID As Integer, dteFrom As Date, dteTo As Date) As SqlCommand
        ' Question-level counterpart of GetPreviousAssessmentCommand. It uses the same
        ' override-or-default choice through ResponseDetailCommand and the same four required
        ' derived parameters, but has none of the optional ones.
        Dim cmd As New SqlCommand
        Try
            Dim cmdName As String
            cmdName = myConfig.GetSetting(clsConfig.eOptionID.ResponseDetailCommand)

            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure

                If cmdName <> "0" Then
                    .CommandText = cmdName
                Else
                    .CommandText = "QRY_ResponseQuestion_PreviousList"
                End If
                ' The floor here is 100 seconds, again without lowering a larger existing timeout.
                If .CommandTimeout < 100 Then .CommandTimeout = 100
                SqlCommandBuilder.DeriveParameters(cmd)
                .Parameters("@AssessmentTypeID").Value = intAssessmentTypeID
                .Parameters("@DateFrom").Value = dteFrom
                .Parameters("@DateTo").Value = dteTo
                .Parameters("@UserID").Value = Me.UserID

            End With
        Catch ex As Exception

            ErrLog.WriteToErrLog(ex, "clsDataLookups GetResponseDetailCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    'Priority Level
    Public Function GetPriorityLevelCommand(Optional doNotTranslate As Boolean = False) As SqlCommand
        ' @DoNotTranslate is sent on every call, as False unless the caller passes True. @UserID
        ' is added alongside it.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_PriorityLevel_Combo"
                .Parameters.AddWithValue("@UserID", Me.UserID)
                .Parameters.AddWithValue("@DoNotTranslate", doNotTranslate)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetPriorityLevelCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    'CorrectiveActionStatus
    Public Function GetCAStatusCommand(intCAStatusID As Integer?) As SqlCommand
        ' The nullable status id is handed to AddWithValue as it is, together with this instance's
        ' UserID.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_CorrectiveActionStatus_Combo"
                .Parameters.AddWithValue("@CAStatusID", intCAStatusID)
                .Parameters.AddWithValue("@UserID", Me.UserID)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetCAStatusCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    'AssessmentScheduleType
    Public Function GetScheduleTypeCommand() As SqlCommand
        ' Parameterless combo command for schedule types.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentScheduleType_Combo"
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetScheduleTypeCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    'SystemLookup Country
    Public Function GetCountryCommand(Optional doNotTranslate As Boolean = False) As SqlCommand
        ' @DoNotTranslate is sent on every call, as False unless the caller passes True; no user
        ' id is sent.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Country_Combo"
                .Parameters.AddWithValue("@DoNotTranslate", doNotTranslate)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookup GetCountryCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetCountryAliasCommand(intCountryID As Integer) As SqlCommand
        ' Lists the aliases of one country for a combo. GetCountryAliasDataTable runs a different
        ' list procedure for the same id.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_CountryAlias_Combo"
                .Parameters.AddWithValue("@CountryID", intCountryID)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetCountryAliasCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetCountryAliasDataTable(intCountryID As Integer) As DataTable
        ' Executes at once and returns the table, or Nothing on failure, logged at High level.
        Dim dt As DataTable = Nothing
        Try
            Dim cmd As New SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_CountryAlias_CountryList"
            cmd.Parameters.AddWithValue("@CountryID", intCountryID)
            dt = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetCountryAliasDataTable", eErrorLevel.High)
        End Try
        Return dt
    End Function

    'QAAction
    Public Function GetQAActionCommand(Optional pQAFlagID As Integer = 0) As SqlCommand
        ' pQAFlagID is sent even at its default of 0, unlike the optional id filters elsewhere in
        ' this class that leave the parameter out at 0.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_QAAction_Combo"

                .Parameters.AddWithValue("@QAFlagID", pQAFlagID)
                .Parameters.AddWithValue("@UserID", Me.UserID)
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetQAActionCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetQAAction_DefaultQAFlag(pQAActionID As Integer) As Integer
        ' Builds and runs its command in one step and returns the QA flag id linked to the given
        ' QA action.
        Try
            Dim cmd As New SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_QAAction_GetQAFlagID"
            cmd.Parameters.AddWithValue("@QAActionID", pQAActionID)

            Return CInt(NullToZero(cmd.ExecuteScalar())) 'scalar returns variant and may be DBNull (= 0 value)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetQAAction_DefaultQAFlag", eErrorLevel.Medium)
        End Try
    End Function

    Public Function GetQAAction_QtyRejectedValidation(pQAActionID As Integer) As Integer
        ' Returns -1 when IsNull reports the scalar as null and also when any error occurs, so
        ' callers get -1 in both cases. Otherwise the scalar goes through NullToZero and CInt.
        Try
            Dim cmd As New SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_QAAction_GetQuantityRejectedValidation"
            cmd.Parameters.AddWithValue("@QAActionID", pQAActionID)

            Dim result As Object = cmd.ExecuteScalar()

            If IsNull(result) Then
                Return -1
            End If

            Return CInt(NullToZero(result))         'scalar returns variant and must be checked for DBNull (= 0 value)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetQAAction_QtyRejectedValidation", eErrorLevel.Medium)
            Return -1
        End Try
    End Function


    Public Sub GetQAAction_DefaultNotify(pQAActionID As Integer, ByRef NotifySupplier As Boolean, ByRef NotifyAssessor As Boolean, ByRef NotifyGroup As Boolean)
        ' Fills three ByRef flags from the first row of the notify selection. With no rows, the
        ' caller's values stay as they were. The flags are assigned in order, supplier then
        ' assessor then group, so an error on a later column can leave the earlier flags already
        ' set. Each column must convert to Boolean.
        Try
            Dim cmd As New SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_QAAction_GetNotifySelection"
            cmd.Parameters.AddWithValue("@QAActionID", pQAActionID)
            Dim dt As DataTable
            dt = OpenDataTable(cmd)
            If dt.Rows.Count > 0 Then
                NotifySupplier = dt.Rows(0)("NotifySupplier")
                NotifyAssessor = dt.Rows(0)("NotifyAssessor")
                NotifyGroup = dt.Rows(0)("NotifyGroup")
            End If

            ' Dispose is reached only on the success path; an exception jumps past it to the
            ' handler.
            dt.Dispose()

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetQAAction_DefaultNotify", eErrorLevel.Medium)
        End Try

    End Sub
    'CorrectiveActionReason
    Public Function GetQAActionReasonCommand() As SqlCommand
        ' Parameterless combo command for QA action reasons.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_QAActionReason_Combo"
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetQAActionReasonCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    'Response - QCActions
    Public Function GetResponseActionCommand(intAssessmentTypeID As Integer, dteFrom As Date, dteTo As Date, intQAFlagID As Integer) As SqlCommand
        ' Actions-required list, built like GetPreviousAssessmentCommand but keeping the default
        ' timeout. The name comes from ResponseActionCommand, or the built-in procedure when the
        ' setting is "0". The four core derived parameters must all be declared.
        Dim cmd As New SqlCommand
        Try
            Dim cmdName As String
            cmdName = myConfig.GetSetting(clsConfig.eOptionID.ResponseActionCommand)

            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure

                If cmdName <> "0" Then
                    .CommandText = cmdName
                Else
                    .CommandText = "QRY_Response_ActionRequiredList"
                End If

                SqlCommandBuilder.DeriveParameters(cmd)
                .Parameters("@UserID").Value = Me.UserID
                .Parameters("@AssessmentTypeID").Value = intAssessmentTypeID
                .Parameters("@DateFrom").Value = dteFrom
                .Parameters("@DateTo").Value = dteTo
                ' A flag id of 0 or less leaves @QAFlagID unset. A positive id requires the
                ' procedure to declare the parameter, or the indexer throws.
                If intQAFlagID > 0 Then .Parameters("@QAFlagID").Value = intQAFlagID

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetResponseActionCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    'Response - AQC Report
    Public Function GetResponseAQCReportCommand(intAssessmentTypeID As Integer, dteFrom As Date, dteTo As Date) As SqlCommand
        ' Adds parameters by name instead of deriving them, so a replacement procedure named by
        ' ResponseAQCReportCommand must accept exactly these four. The dates pass through
        ' StartOfDate and EndOfDate before sending, whereas GetResponseReportCommand sends its
        ' dates unchanged.
        Dim cmd As New SqlCommand
        Try
            Dim cmdName As String
            cmdName = myConfig.GetSetting(clsConfig.eOptionID.ResponseAQCReportCommand)
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure

                If cmdName <> "0" Then
                    .CommandText = cmdName
                Else
                    .CommandText = "QRY_Response_AQCReportList"
                End If
                .Parameters.AddWithValue("@AssessmentTypeID", intAssessmentTypeID)
                .Parameters.AddWithValue("@DateFrom", StartOfDate(dteFrom))
                .Parameters.AddWithValue("@DateTo", EndOfDate(dteTo))
                .Parameters.AddWithValue("@UserID", Me.UserID)
            End With
        Catch ex As Exception

            ErrLog.WriteToErrLog(ex, "clsDataLookups GetResponseActionCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function
    Public Function GetResponseAQCMatchingReportCommand(intResponseID As Integer) As SqlCommand
        ' Lists the responses that match one response id. The procedure name can be overridden
        ' through ResponseAQCMatchingReportCommand, with the same "0" fallback, and parameters are
        ' added by name.
        Dim cmd As New SqlCommand
        Try
            Dim cmdName As String
            cmdName = myConfig.GetSetting(clsConfig.eOptionID.ResponseAQCMatchingReportCommand)
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure

                If cmdName <> "0" Then
                    .CommandText = cmdName
                Else
                    .CommandText = "QRY_Response_AQCMatchingResponses"
                End If
                .Parameters.AddWithValue("@ResponseID", intResponseID)
                .Parameters.AddWithValue("@UserID", Me.UserID)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetResponseAQCMatchingReportCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    'Response - QCReport
    Public Function GetResponseReportCommand(intAssessmentTypeID As Integer, dteFrom As Date, dteTo As Date) As SqlCommand
        ' Built like GetPreviousAssessmentCommand, but without the raised timeout and without
        ' caller-supplied optional values. The name comes from ResponseReportCommand, with the
        ' built-in QRY_Response_ReportList when the setting is "0".
        Dim cmd As New SqlCommand
        Try
            Dim cmdName As String
            cmdName = myConfig.GetSetting(clsConfig.eOptionID.ResponseReportCommand)

            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure

                If cmdName <> "0" Then
                    .CommandText = cmdName
                Else
                    .CommandText = "QRY_Response_ReportList"
                End If

                SqlCommandBuilder.DeriveParameters(cmd)
                .Parameters("@AssessmentTypeID").Value = intAssessmentTypeID
                .Parameters("@DateFrom").Value = dteFrom
                .Parameters("@DateTo").Value = dteTo
                .Parameters("@UserID").Value = Me.UserID

                ' When declared, @DisplayMode receives ePreviousAssessmentSource.QCCheckReport,
                ' value 4. GetPreviousAssessmentCommand instead passes the caller's displayMode.
                If .Parameters.Contains("@DisplayMode") Then
                    .Parameters("@DisplayMode").Value = ePreviousAssessmentSource.QCCheckReport
                End If

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetResponseActionCommand", eErrorLevel.Medium)
        End Try

        Return cmd

    End Function

    'Users
    Public Function GetUsersCommand(blnShowGroups As Boolean, Optional strCompany As String = "") As SqlCommand
        ' @ShowUserGroups is sent on every call. @Company is added only when IsNull judges
        ' strCompany not null, so whether the default argument sends it depends on what IsNull
        ' returns for that value.
        Dim cmd As New SqlCommand
        Try
            With cmd

                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_User_Combo"
                .Parameters.AddWithValue("@ShowUserGroups", blnShowGroups)
                If Not IsNull(strCompany) Then
                    .Parameters.AddWithValue("@Company", strCompany)
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetUsersCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetUsersInCheckCommand() As SqlCommand
        ' Parameterless combo command listing users for the check screens.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_User_InCheckCombo"
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetUsersInCheckCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    'Automated Reports
    Public Function GetAutomatedReportsCommand() As SqlCommand
        ' Parameterless combo command for automated reports.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AutomatedReport_Combo"
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetAutomatedReportsCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    'Supplier
    Public Function GetSupplierCommand() As SqlCommand
        ' @Offline is True only when myForms.AppID is 2 and SyncEnabled returns True. For any
        ' other AppID, SyncEnabled is not called and False is sent.
        Dim cmd As New SqlCommand
        Try
            Dim IsOffline As Boolean = False
            If myForms.AppID = 2 Then
                IsOffline = SyncEnabled()
            End If
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_QRY_Supplier_InCheckCombo"
                .Parameters.AddWithValue("@UserID", Me.UserID)
                .Parameters.AddWithValue("@Offline", IsOffline)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetSupplierCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    'CustomAlertSource
    Public Function GetCustomAlertSourceCommand() As SqlCommand
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_CustomAlertSource_Combo"
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetCustomAlertSourceCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    'Stockcode
    Public Function GetStockCodeBusinessGroupCommand() As SqlCommand
        ' Uses the same procedure and the same @UserID parameter as the Stockcodegroup branch of
        ' GetUserPermissionsCommand.
        Dim cmd As New SqlCommand
        Try
            With cmd

                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_QRY_StockCodeBusinessGroup_Combo"
                .Parameters.AddWithValue("@UserID", Me.UserID)
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetBusinessGroupCommand", eErrorLevel.Medium)
        End Try

        Return cmd
    End Function
    Public Function GetStockCodeSubGroupCommand(Optional businessGroup As String = Nothing) As SqlCommand
        ' String.IsNullOrEmpty is True for both Nothing and an empty string, so either one leaves
        ' @BusinessGroup out.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_QRY_StockCodeSubGroup_Combo"
                .Parameters.AddWithValue("@UserID", Me.UserID)
                If Not String.IsNullOrEmpty(businessGroup) Then
                    .Parameters.AddWithValue("@BusinessGroup", businessGroup)
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetStockCodeSubGroupCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function
    Public Function GetStockCodeInCheckCommand(Optional pSupplierID As Integer = 0, Optional pStockCodeSubGroup As String = Nothing) As SqlCommand
        ' Combines the offline rule of GetSupplierCommand with two optional filters. @SupplierID
        ' is sent only for ids above 0, and @StockCodeSubGroup only when IsNull does not flag the
        ' value. Example: GetStockCodeInCheckCommand(15) sends @SupplierID 15, @UserID and
        ' @Offline, with no subgroup.
        Dim cmd As New SqlCommand
        Try
            Dim IsOffline As Boolean = False
            If myForms.AppID = 2 Then
                IsOffline = SyncEnabled()
            End If
            With cmd

                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_QRY_StockCode_InCheckCombo"
                If pSupplierID > 0 Then
                    .Parameters.AddWithValue("@SupplierID", pSupplierID)
                End If
                If Not IsNull(pStockCodeSubGroup) Then
                    .Parameters.AddWithValue("@StockCodeSubGroup", pStockCodeSubGroup)
                End If

                .Parameters.AddWithValue("@UserID", Me.UserID)
                .Parameters.AddWithValue("@Offline", IsOffline)

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetStockCodeInCheckCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    'Sample
    Public Function GetSampleSummaryCommand() As DataTable
        ' Despite its name, this runs the query and returns a DataTable. It goes through
        ' GetCommand's derivation and @UserID handling, and has no Try block of its own.
        Return OpenDataTable(GetCommand("QRY_SampleSummary_Combo"))
    End Function
    Public Function GetSampleDataTypesCommand() As SqlCommand
        ' Parameterless combo command for the data types offered for samples.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_DataType_SampleCombo"
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetSampleDataTypesCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetSampleDataTypes() As DataTable
        ' Runs GetSampleDataTypesCommand. If that builder logged an error, OpenDataTable is still
        ' called with the partly built command.
        Dim cmd As SqlCommand = GetSampleDataTypesCommand()
        Return OpenDataTable(cmd)
    End Function

    'Instrument
    Public Function GetInstrumentCommand(Optional dataTypeId As Integer? = Nothing) As SqlCommand
        ' dataTypeId defaults to Nothing and is added on every call, including when it is Nothing.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Instrument_Combo"
                .Parameters.AddWithValue("DataTypeID", dataTypeId)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetInstrumentCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetInstruments(Optional dataTypeId As Integer? = Nothing) As DataTable
        ' Passes the optional data type through to GetInstrumentCommand and runs the result, with
        ' no Try block of its own.
        Dim cmd As SqlCommand = GetInstrumentCommand(dataTypeId)
        Return OpenDataTable(cmd)
    End Function

    'Compare Assessment
    Public Function GetCompareAssessmentsCommand(intResponseID As Integer) As SqlCommand
        ' Lists the assessments that one response can be compared against.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Assessment_CompareCombo"

                .Parameters.AddWithValue("@ResponseID", intResponseID)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetCompareAssessmentsCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    'Question Grouping
    Public Function GetQuestionsByAssessmentTypeCommand(intAssessmentTypeID As Integer) As SqlCommand
        ' Lists the question pool for one assessment type, with the id added by name.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_QuestionPool_ListByAssessmentType"
                .Parameters.AddWithValue("@AssessmentTypeID", intAssessmentTypeID)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetQuestionsByAssessmentType", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetAQCSupplierLocationCommand(intAssessmentID As Integer, dteDateFrom As Date, dteDateTo As Date) As SqlCommand
        ' Sends the dates unchanged, without the StartOfDate and EndOfDate steps used by the AQC
        ' report builder.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_SupplierResponse_AQCSupplierLocation"
                .Parameters.AddWithValue("@UserID", Me.UserID)
                .Parameters.AddWithValue("@DateFrom", dteDateFrom)
                .Parameters.AddWithValue("@DateTo", dteDateTo)
                .Parameters.AddWithValue("@AssessmentID", intAssessmentID)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookups GetAQCSupplierLocationCommand", eErrorLevel.Medium)
        End Try
        Return cmd

    End Function

    'User Permissions
    Public Function GetUserPermissionsCommand(intPermissionTypeID As Integer, Optional SelectedUserID As Integer? = 0, Optional parameters As Object = Nothing) As SqlCommand
        ' Picks the list for one permission type. Supplier returns a command from clsTTAdmin at
        ' once, so cmd and cfg go unused on that path. SiteLocation sends SelectedUserID, while
        ' Stockcodehierarchy and Stockcodegroup send Me.UserID. Any other type leaves the Select
        ' with a command that has a connection and a type but no text.
        Dim cmd As New SqlCommand
        Dim cfg As New clsConfig
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure

                Select Case intPermissionTypeID
                    Case ePermissionType.Supplier
                        Return New clsTTAdmin(Me.UserID).GetSupplierCommand(0)

                    Case ePermissionType.SiteLocation
                        .CommandText = "PM_QRY_Location_AdminList"
                        .Parameters.AddWithValue("@UserID", SelectedUserID)

                    Case ePermissionType.Stockcodehierarchy
                        ' The procedure name comes from a string setting, with
                        ' PM_QRY_StockCode_Hierarchy as the fallback. DeriveAndFillParameters runs
                        ' first; then @UserID is set to this instance's UserID, replacing any
                        ' value the caller's parameters gave it.
                        .CommandText = cfg.GetStringSetting(clsConfig.eOptionID.UserPermissionStockcodeHierarchyCommand, "PM_QRY_StockCode_Hierarchy")

                        Call DeriveAndFillParameters(cmd, parameters)
                        .Parameters("@UserID").Value = Me.UserID

                    Case ePermissionType.Stockcodegroup
                        .CommandText = "PM_QRY_StockCodeBusinessGroup_Combo"
                        .Parameters.AddWithValue("@UserID", Me.UserID)

                End Select

            End With

        Catch ex As Exception

            ErrLog.WriteToErrLog(ex, "clsDataLookups GetUserPermissionsCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    'GridLookup
    Public Function GetLookupValuesCommand(strTableName As String, strColumnName As String) As SqlCommand
        ' Table and column names travel as ordinary parameter values; how they are used is up to
        ' the procedure.
        Dim cmd As New SqlCommand
        Try
            With cmd

                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_GridLookup_Combo"

                .Parameters.AddWithValue("@TableName", strTableName)
                .Parameters.AddWithValue("@ColumnName", strColumnName)

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookup GetCustomerCommand", eErrorLevel.Medium)

        End Try
        Return cmd
    End Function

    Public Function GetQAFlag_IsRejection(QAFlagID As Integer) As Boolean
        ' The scalar is assigned straight to a Boolean, so no row, which returns Nothing, gives
        ' False. A DBNull or unconvertible value throws, is logged, and also gives False.
        Dim blnResult As Boolean = False
        Try
            Dim cmd As New SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_QAFLag_IsRejection"
            cmd.Parameters.AddWithValue("@QAFlagID", QAFlagID)
            blnResult = cmd.ExecuteScalar

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookup GetQAFlag_IsRejection", eErrorLevel.Medium)
        End Try
        Return blnResult
    End Function

    Public Function GetReportOnQuestionsCommand(AssessmentTypeIDs As String, ReportOn As Integer) As SqlCommand
        ' AssessmentTypeIDs is a single string holding the whole list, sent as one value in
        ' @AssessmentTypeID_LIST; splitting it is up to the procedure.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_QuestionPool_ReportOnOptionsByAssessmentType"

                .Parameters.AddWithValue("@AssessmentTypeID_LIST", AssessmentTypeIDs)
                .Parameters.AddWithValue("@ReportOn", ReportOn)

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookup GetQuestionReportOnOptionsCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function


    Public Function GetTop10QuestionsFilteredCommand(dateFrom As Date, dateTo As Date, AssessmentTypeID_LIST As String, _
                                                      QAFlagID_LIST As String, IsFilterApplied As Boolean) As SqlCommand
        ' Only dateTo goes through EndOfDate; dateFrom is sent as given, along with @UserID, the
        ' type list and the filter switch.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure

                .CommandText = "QRY_ResponseQuestion_Top10Issues_Filtered"

                .Parameters.AddWithValue("@UserID", Me.UserID)
                .Parameters.AddWithValue("@DateFrom", dateFrom)
                .Parameters.AddWithValue("@DateTo", EndOfDate(dateTo))
                .Parameters.AddWithValue("@AssessmentTypeID_LIST", AssessmentTypeID_LIST)
                .Parameters.AddWithValue("@IsFilterApplied", IsFilterApplied)

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookup GetTop10QuestionsFilteredCommand", eErrorLevel.Medium)
        End Try

        Return cmd
    End Function

    'Date Lookups 
    Public Function GetDateLookupsCommand() As SqlCommand
        ' Parameterless command listing the date-type data lookups.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_DataLookup_DateType"

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookup GetDateLookupsCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetQuestionSectionCommand(SelectedAssessmentID As Integer) As SqlCommand
        ' Lists the question groups for the selected assessment.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_QuestionPool_QuestionGroups"
                .Parameters.AddWithValue("@AssessmentID", SelectedAssessmentID)

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookup GetQuestionSectionCommand", eErrorLevel.Medium)
        End Try

        Return cmd
    End Function

    Public Function GetUsersByLocationCommand(SelectedLocationID As Integer) As SqlCommand
        ' Lists the users linked to one location id.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_User_ByLocation"
                .Parameters.AddWithValue("@LocationID", SelectedLocationID)

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookup GetUsersByLocationCommand", eErrorLevel.Medium)
        End Try

        Return cmd
    End Function

    Public Function GetNotificationGroupsByLocationCommand(SelectedLocationID As Integer) As SqlCommand
        ' Lists the notification groups linked to one location id.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_NotificationGroup_ByLocation"
                .Parameters.AddWithValue("@LocationID", SelectedLocationID)

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookup GetNotificationGroupsByLocationCommand", eErrorLevel.Medium)
        End Try

        Return cmd
    End Function

    Public Function GetAlertTypeCommand() As SqlCommand
        ' Parameterless combo command for notification types.
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_NotificationType_Combo"

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDataLookup GetAlertTypeCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

End Class

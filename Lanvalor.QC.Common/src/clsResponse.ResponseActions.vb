' Saves, reads and checks one QC response against the database, using the instance's ResponseID,
' AssessmentTypeID and _userId at the moment each method is called. Each database method builds
' its own SqlCommand on the shared SystemGlobals.myDb.cnn connection and runs a stored procedure,
' a configured SQL statement or a configured module call. Nothing here opens that connection, so
' it must already be open. The write methods store the returned id in ResponseActionID, and
' PostSaveCompleteAction sets CompleteSuppressMsg. GetSampleSummary works only on an in-memory
' DataTable. Apart from GetSampleSummary, each method catches its own exceptions, logs them
' through SystemGlobals.ErrLog and returns a default value instead of throwing, so callers must
' check the result.
Partial Public Class clsResponse

#Region " Public Properties "

#End Region

#Region " Private Variables "

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Records the Action the user has taken under ActionFrame for the current Assessment Type.
    ''' </summary>
    ''' <param name="qaFlag">QC RAG status: Red, Amber, Green.</param>
    Public Function SaveAssessmentAction(qaFlag As SystemGlobals.eQAFlag) As Boolean
        ' Stays False unless the procedure hands back a positive id, so any exception, including
        ' one from a closed connection, reports failure.
        Dim blnResult As Boolean = False

        Try
            Dim cmdWrite As New SqlClient.SqlCommand

            With cmdWrite
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SAVE_ResponseAction_Mobile"
                .Parameters.AddWithValue("@ResponseID", ResponseID)
                .Parameters.AddWithValue("@QAActionID", QAActionID)
                ' The flag is sent as its underlying integer, because the procedure takes an ID
                ' rather than the enum.
                .Parameters.AddWithValue("@Action_QAFlagID", CInt(qaFlag))

                .Parameters.AddWithValue("@UserID", _userId)

                ' ResponseActionID is overwritten on every call, even when it fails. Success is
                ' judged only by the converted scalar being above zero.
                ResponseActionID = SystemGlobals.NullToZero(.ExecuteScalar)
                If ResponseActionID > 0 Then blnResult = True
            End With

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse SaveAssessmentAction", eErrorLevel.High)
        End Try

        Return blnResult

    End Function

    ''' <summary>
    ''' Unlike SaveAssessmentAction, the action id comes from the caller, and comments, an optional
    ''' flag and reason, and the instance's notification settings are saved with it. A zero in
    ''' either optional argument means "not given".
    ''' </summary>
    Public Function SaveResponseAction(relatedQaActionId As Integer, comments As String, Optional qaFlagId As Integer = 0, Optional reasonId As Integer = 0) As Boolean
        Dim blnResult As Boolean = False

        Try
            Dim cmdWrite As New SqlClient.SqlCommand

            With cmdWrite
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SAVE_ResponseAction"
                .Parameters.AddWithValue("@ResponseID", ResponseID)
                .Parameters.AddWithValue("@QAActionID", relatedQaActionId)
                .Parameters.AddWithValue("@Comments", comments)
                ' IIf returns Object, which lets the same parameter carry either DBNull or an
                ' Integer. For example, qaFlagId 0 is stored as null, and 3 is stored as 3.
                .Parameters.AddWithValue("@Action_QAFlagID", IIf(qaFlagId = 0, DBNull.Value, qaFlagId))
                .Parameters.AddWithValue("@QAActionReasonID", IIf(reasonId = 0, DBNull.Value, reasonId))

                .Parameters.AddWithValue("@UserID", _userId)

                ' When NotificationGroupID is zero or negative the parameter is left out entirely,
                ' so the procedure receives no value for it at all.
                If NotificationGroupID > 0 Then
                    .Parameters.AddWithValue("@NotificationGroupID", NotificationGroupID)
                End If

                .Parameters.AddWithValue("@NotifySupplier", NotifySupplier)
                .Parameters.AddWithValue("@NotifyAssessor", NotifyAssessor)

                ' Uses the same rule as SaveAssessmentAction: only a positive returned id counts
                ' as saved, and that id replaces ResponseActionID.
                ResponseActionID = SystemGlobals.NullToZero(.ExecuteScalar)
                If ResponseActionID > 0 Then blnResult = True
            End With

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse SaveResponseAction", eErrorLevel.High)
        End Try

        Return blnResult

    End Function

    Public Function DeleteResponse() As Boolean
        Dim blnResult As Boolean = False

        Try
            Dim cmdDelete As New SqlClient.SqlCommand
            cmdDelete.Connection = SystemGlobals.myDb.cnn
            cmdDelete.CommandType = CommandType.StoredProcedure
            cmdDelete.CommandText = "UP_Response_Delete"
            cmdDelete.Parameters.AddWithValue("@ResponseID", ResponseID)
            cmdDelete.Parameters.AddWithValue("@UserID", _userId)
            ' The affected row count is ignored, so this returns True whenever the procedure runs
            ' without an exception, even if no row matched the ResponseID.
            cmdDelete.ExecuteNonQuery()
            blnResult = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse DeleteResponse")
        End Try

        Return blnResult
    End Function

    ''' <summary>
    ''' Looks the type up from ResponseID in the database and returns it. The AssessmentTypeID
    ''' property is read elsewhere in this class, but it is not assigned here.
    ''' </summary>
    Public Function GetAssessmentTypeID() As Integer
        ' Left at 0 when the query or the conversion throws.
        Dim intResult As Integer

        Try
            Dim cmdRead As New SqlClient.SqlCommand
            cmdRead.Connection = SystemGlobals.myDb.cnn
            cmdRead.CommandType = CommandType.StoredProcedure
            cmdRead.CommandText = "QRY_Response_GetAssessmentTypeID"
            cmdRead.Parameters.AddWithValue("@ResponseID", ResponseID)
            intResult = SystemGlobals.NullToZero(cmdRead.ExecuteScalar)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetAssessmentTypeID")
        End Try

        Return intResult
    End Function

    Public Function GetAssessmentTypeName() As String
        Dim strResult As String

        Try
            Dim cmdRead As New SqlClient.SqlCommand
            cmdRead.Connection = SystemGlobals.myDb.cnn
            cmdRead.CommandType = CommandType.StoredProcedure
            cmdRead.CommandText = "QRY_AssessmentType_GetAssessmentType"
            cmdRead.Parameters.AddWithValue("@AssessmentTypeID", AssessmentTypeID)
            ' Uses the AssessmentTypeID property, not the ResponseID, so that property must be set
            ' first. On an exception the catch sets the result to Nothing.
            strResult = SystemGlobals.ConvString(cmdRead.ExecuteScalar)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetAssessmentTypeName")
            strResult = Nothing
        End Try

        Return strResult
    End Function

    Public Function PostSaveCompleteAction(actionId As Integer) As Boolean
        Dim blnSuccess As Boolean

        Try

            Dim strAction As String = ""
            ' actionId picks a name prefix used for both the procedure and the column names. For
            ' example, 1 gives procedure QRY_AssessmentType_CompleteAction and columns
            ' CompleteActionType, CompleteAction and CompleteSuppressMsg. Any other value leaves
            ' the prefix empty.
            Select Case actionId
                Case 0 : strAction = "Save"
                Case 1 : strAction = "Complete"
                Case 2 : strAction = "QCAction"
            End Select

            Dim cmdCommand As New SqlClient.SqlCommand
            With cmdCommand
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentType_" & strAction & "Action"
                .Parameters.AddWithValue("@AssessmentTypeID", AssessmentTypeID)
                ' Only the first row of the result configures the action. If there is no row, no
                ' action is configured, and the method still reports success further down.
                Dim dt As DataTable = DataFunctions.OpenDataTable(cmdCommand)
                If dt.Rows.Count > 0 Then
                    Dim dr As DataRow = dt.Rows(0)
                    ' An action type that converts to 0 means nothing needs to run. Exit Try jumps
                    ' straight to the return, so CompleteSuppressMsg keeps its earlier value.
                    If SystemGlobals.NullToZero(dr(strAction & "ActionType")) = 0 Then
                        blnSuccess = True
                        Exit Try
                    Else
                        ' The branches switch on the raw column value: 1 and 3 build a command, 2
                        ' calls module code. Any other value skips the Select but still reaches
                        ' the lines that set CompleteSuppressMsg and report success.
                        Select Case dr(strAction & "ActionType")
                            Case 1, 3  'Stored procedure or SQL statement
                                cmdCommand = New SqlClient.SqlCommand
                                With cmdCommand
                                    .Connection = SystemGlobals.myDb.cnn
                                    ' Type 1 runs the stored text as a SQL statement, and type 3
                                    ' treats it as a procedure name. Both read the text from the
                                    ' prefix's Action column.
                                    If dr(strAction & "ActionType") = 1 Then
                                        .CommandType = CommandType.Text
                                    Else
                                        .CommandType = CommandType.StoredProcedure
                                    End If
                                    .CommandText = CType(dr(strAction & "Action"), String)
                                    ' Raises the timeout to at least 60 seconds. SqlCommand's
                                    ' default is 30, so configured actions get twice the usual
                                    ' time.
                                    If .CommandTimeout < 60 Then .CommandTimeout = 60

                                    'For Stored Procedures, update the ResponseID and UserID in case they have changed since the page was loaded
                                    If dr(strAction & "ActionType") = 3 Then
                                        ' DeriveParameters asks the server for the procedure's
                                        ' parameter list. Only @ResponseID and @UserID are given
                                        ' values in the loop below; every other derived parameter
                                        ' is left as the server described it. Type 1 text commands
                                        ' get no parameters at all.
                                        SqlClient.SqlCommandBuilder.DeriveParameters(cmdCommand)
                                        For i As Integer = 0 To cmdCommand.Parameters.Count - 1
                                            Select Case cmdCommand.Parameters.Item(i).ParameterName
                                                Case "@ResponseID" : cmdCommand.Parameters.Item(i).Value = ResponseID
                                                Case "@UserID" : cmdCommand.Parameters.Item(i).Value = _userId
                                            End Select
                                        Next
                                    End If

                                    ' No result is read back. If this throws, the catch logs it at
                                    ' High and the method returns False.
                                    .ExecuteNonQuery()
                                End With
                            Case 2  'Module and Method
                                ' A type 2 action is a semicolon-separated string. Its first three
                                ' parts go to RunModuleCode in order, and an optional fourth part
                                ' lists parameter names separated by commas. For example,
                                ' "A;B;C;UserID,ResponseID" passes the values {_userId,
                                ' ResponseID}.
                                Dim strMethod() As String = dr(strAction & "Action").ToString.Split(";"c)
                                If strMethod.Length >= 3 Then
                                    'One or more Parameters need to be passed in to the module method
                                    If strMethod.Length > 3 Then
                                        Dim objParameter() As String = strMethod(3).Split(","c)
                                        ' The array has one slot per listed name, in the listed
                                        ' order. A name other than ResponseID or UserID leaves its
                                        ' slot Nothing but keeps the positions of the later
                                        ' values.
                                        Dim values(objParameter.Length - 1) As Object
                                        Dim i As Integer = -1
                                        For Each strParameter As String In objParameter
                                            i += 1
                                            Select Case strParameter.ToString
                                                Case "ResponseID" : values.SetValue(ResponseID, i)
                                                Case "UserID" : values.SetValue(_userId, i)
                                            End Select
                                        Next
                                        SystemGlobals.RunModuleCode(strMethod(0), strMethod(1), strMethod(2), values)
                                    Else
                                        SystemGlobals.RunModuleCode(strMethod(0), strMethod(1), strMethod(2))
                                    End If
                                Else
                                    ' A string with fewer than three parts is only logged at Low
                                    ' level. Control then falls through, so the method still sets
                                    ' CompleteSuppressMsg and returns True.
                                    SystemGlobals.ErrLog.WriteToErrLog(Nothing, "clsResponse PostSaveCompleteAction", eErrorLevel.Low, "Invalid action for AssessmentTypeID " & AssessmentTypeID, True)
                                End If
                        End Select
                        ' Reached for every non-zero action type. The suppress-message column for
                        ' the chosen prefix is copied into CompleteSuppressMsg, whichever of Save,
                        ' Complete or QCAction was requested.
                        CompleteSuppressMsg = dr(strAction & "SuppressMsg")
                        blnSuccess = True
                        Exit Try
                    End If
                Else
                    ' With no configuration row for the type, nothing runs and the call counts as
                    ' success.
                    blnSuccess = True
                End If

            End With

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse PostSaveCompleteAction", eErrorLevel.High)
            blnSuccess = False
        End Try

        Return blnSuccess
    End Function

    ''' <summary>
    ''' Received and checked quantities come from the instance's properties, and the other three
    ''' come from the arguments. True requires the procedure to report at least one affected row. A
    ''' count of -1, which ExecuteNonQuery gives when no row count is reported, counts as failure.
    ''' </summary>
    Public Function UpdateResponseQuantities(pQtyAccepted As Integer, pQtyRejected As Integer, pQtyReplaced As Integer) As Boolean
        Dim blnResult As Boolean = False

        Try
            Dim cmdUpdate As New SqlClient.SqlCommand
            cmdUpdate.Connection = SystemGlobals.myDb.cnn
            cmdUpdate.CommandType = CommandType.StoredProcedure
            cmdUpdate.CommandText = "UP_Response_Quantity"
            cmdUpdate.Parameters.AddWithValue("@ResponseID", ResponseID)
            cmdUpdate.Parameters.AddWithValue("@QuantityReceived", QuantityReceived)
            cmdUpdate.Parameters.AddWithValue("@QuantityChecked", QuantityChecked)
            cmdUpdate.Parameters.AddWithValue("@QuantityAccepted", pQtyAccepted)
            cmdUpdate.Parameters.AddWithValue("@QuantityRejected", pQtyRejected)
            cmdUpdate.Parameters.AddWithValue("@QuantityReplaced", pQtyReplaced)
            If cmdUpdate.ExecuteNonQuery > 0 Then blnResult = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse UpdateResponseQuantities", eErrorLevel.High)
        End Try

        Return blnResult
    End Function

    Public Function UpdateResponseOpen() As Boolean
        Dim blnResult As Boolean = False

        Try
            Dim cmdUpdate As New SqlClient.SqlCommand
            cmdUpdate.Connection = SystemGlobals.myDb.cnn
            cmdUpdate.CommandType = CommandType.StoredProcedure
            cmdUpdate.CommandText = "UP_Response_Open"
            cmdUpdate.Parameters.AddWithValue("@ResponseID", ResponseID)
            ' Success depends on the reported row count, the same way as in
            ' UpdateResponseQuantities.
            If cmdUpdate.ExecuteNonQuery > 0 Then blnResult = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse UpdateResponseOpen", eErrorLevel.High)
        End Try

        Return blnResult
    End Function

    Public Function UpdateResponseHide() As Boolean
        Dim blnResult As Boolean = False

        Try
            Dim cmdUpdate As New SqlClient.SqlCommand
            cmdUpdate.Connection = SystemGlobals.myDb.cnn
            cmdUpdate.CommandType = CommandType.StoredProcedure
            cmdUpdate.CommandText = "UP_Response_Hide"
            cmdUpdate.Parameters.AddWithValue("@ResponseID", ResponseID)
            ' Unlike UpdateResponseOpen, the row count is ignored, so any run without an exception
            ' returns True.
            cmdUpdate.ExecuteNonQuery()
            blnResult = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse UpdateResponseHide", eErrorLevel.High)
        End Try

        Return blnResult
    End Function

    Public Function GetAssessmentTypeValidateAttachment() As Integer
        Dim intResult As Integer = 0

        Try
            Dim cmdRead As New SqlClient.SqlCommand
            cmdRead.Connection = SystemGlobals.myDb.cnn
            cmdRead.CommandType = CommandType.StoredProcedure
            cmdRead.CommandText = "QRY_AssessmentType_GetValidateAttachment"
            cmdRead.Parameters.AddWithValue("@AssessmentTypeID", AssessmentTypeID)
            ' Returns the converted scalar for the instance's AssessmentTypeID. The result is 0
            ' after an exception, which is logged only at Low level.
            intResult = SystemGlobals.NullToZero(cmdRead.ExecuteScalar)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetAssessmentTypeValidateAttachment", eErrorLevel.Low)
        End Try

        Return intResult
    End Function

    Public Function GetLastResponseID(relatedAssessmentTypeId As Integer) As Integer
        Dim intResponseID As Integer
        Try

            Dim cmdRead As New SqlClient.SqlCommand
            cmdRead.Connection = SystemGlobals.myDb.cnn
            cmdRead.CommandType = CommandType.StoredProcedure
            cmdRead.CommandText = "QRY_Response_GetLastResponseID"
            ' The type id comes from the argument, so this lookup does not depend on the
            ' instance's AssessmentTypeID. The result stays 0 on an exception.
            cmdRead.Parameters.AddWithValue("@AssessmentTypeID", relatedAssessmentTypeId)
            intResponseID = SystemGlobals.NullToZero(cmdRead.ExecuteScalar)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetLastResponseID")
        End Try

        Return intResponseID
    End Function

    Public Function GetResponseHeaderCopyAllowed(relatedAssessmentTypeId As Integer) As Integer
        Dim intResponseID As Integer

        Try
            Dim cmdRead As New SqlClient.SqlCommand
            cmdRead.Connection = SystemGlobals.myDb.cnn
            cmdRead.CommandType = CommandType.StoredProcedure
            cmdRead.CommandText = "QRY_AssessmentHeader_CopyAllowed"
            cmdRead.Parameters.AddWithValue("@AssessmentTypeID", relatedAssessmentTypeId)
            ' The scalar is converted to Integer implicitly, without NullToZero. Nothing converts
            ' to 0, while DBNull throws InvalidCastException, which the catch logs, and the method
            ' still returns 0.
            intResponseID = cmdRead.ExecuteScalar
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetResponseHeaderCopyAllowed")
        End Try

        Return intResponseID
    End Function

    Public Function NumericWithinMinMax(relatedAssessmentQuestionId As Integer, sngResponse As Single) As Boolean
        Dim blnWithinMinMax As Boolean = False

        Try
            Dim cmdCommand As New SqlClient.SqlCommand

            With cmdCommand
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentQuestion_MinMax"
                .Parameters.AddWithValue("@AssessmentQuestionID", relatedAssessmentQuestionId)
            End With

            Dim dt As DataTable = DataFunctions.OpenDataTable(cmdCommand)

            ' Both limits converting to 0 means no range is set, so any value passes. Otherwise
            ' the check is inclusive at both ends. For example, with min 5 and max 10, the value
            ' 10 passes and 10.5 fails. If no row comes back, Rows(0) throws, and the catch leaves
            ' the result False.
            If SystemGlobals.NullToZero(dt.Rows(0)("Acceptable_Numeric_Max")) = 0 And
               SystemGlobals.NullToZero(dt.Rows(0)("Acceptable_Numeric_Min")) = 0 Then
                blnWithinMinMax = True
            ElseIf sngResponse <= SystemGlobals.NullToZero(dt.Rows(0)("Acceptable_Numeric_Max")) And
               sngResponse >= SystemGlobals.NullToZero(dt.Rows(0)("Acceptable_Numeric_Min")) Then
                blnWithinMinMax = True
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse NumericWithinMinMax", eErrorLevel.Medium)
        End Try

        Return blnWithinMinMax
    End Function

    ''' <summary>
    ''' Returns the numeric value from the sample data table of a particular summary for the sample.
    ''' </summary>
    Public Function GetSampleSummary(dataTypeId As Integer, assessmentQuestionId As Integer, summaryId As Integer, samplesDataTable As DataTable, sampleNo As Integer) As Single?
        ' The configured number of decimal places is used to round the averages and percentages
        ' below. It does not affect counts, Min, Max or Total.
        Dim intDecimalPlaces As Integer = SystemGlobals.NullToZero(_myConfig.GetSetting(clsConfig.eOptionID.DecimalPlaces))
        Dim intCount As Integer, sngLine As Single, sngTotal As Single, sngMin As Single,
            sngMax As Single, intFail As Integer, intAdvisory As Integer

        Dim dr() As DataRow
        ' sampleNo 0 takes every row for the question. 1 also takes rows with a null SampleNo, so
        ' rows saved without a number count as the first sample. Any other value must match
        ' exactly.
        If sampleNo = 0 Then
            dr = samplesDataTable.Select("AssessmentQuestionID=" & assessmentQuestionId)
        ElseIf sampleNo = 1 Then
            dr = samplesDataTable.Select("AssessmentQuestionID=" & assessmentQuestionId & " AND (SampleNo = " & sampleNo & " OR SampleNo IS NULL)")
        Else
            dr = samplesDataTable.Select("AssessmentQuestionID=" & assessmentQuestionId & " AND SampleNo = " & sampleNo)
        End If

        For Each r As DataRow In dr
            intCount += 1
            Select Case dataTypeId
                Case 2  'Yes/no
                    ' For yes/no questions any non-zero stored value counts as 1, so Total becomes
                    ' the number of "yes" answers.
                    If SystemGlobals.NullToZero(r("Sample_Boolean")) = 0 Then
                        sngLine = 0
                    Else
                        sngLine = 1
                    End If
                Case 7, 8  'Numeric, Measurement
                    sngLine = SystemGlobals.NullToZero(r("Sample_Numeric"))
            End Select
            sngTotal += sngLine
            ' The first row seeds both Min and Max, so the initial 0 does not distort them. For
            ' example, 4, 2, 7 give Min 2 and Max 7.
            If intCount = 1 Or sngLine < sngMin Then sngMin = sngLine
            If sngLine > sngMax Or intCount = 1 Then sngMax = sngLine
            ' Only rows with a recommended flag are counted. Red adds to the fail count and Amber
            ' to the advisory count, while other flags add to neither.
            If Not SystemGlobals.IsNull(r("Recommended_QAFlagID")) Then
                If r("Recommended_QAFlagID") = eQAFlag.Red Then intFail += 1
                If r("Recommended_QAFlagID") = eQAFlag.Amber Then intAdvisory += 1
            End If
        Next

        ' As an example, take the values 2, 4, 7 and 11. Count is 4, Total 24, Average 6, and the
        ' trimmed average is (24-2-11)/2 = 5.5. With no rows, Count, Min, Max and Total return 0,
        ' and both averages return Nothing.
        Select Case summaryId
            Case Enumerators.SampleSummaryType.Count
                Return CType(intCount, Single)
            Case Enumerators.SampleSummaryType.Minimum
                Return sngMin
            Case Enumerators.SampleSummaryType.Maximum
                Return sngMax
            Case Enumerators.SampleSummaryType.Average
                If intCount < 1 Then
                    Return Nothing
                Else
                    Return CType(Math.Round(sngTotal / intCount, intDecimalPlaces), Single)
                End If
            Case Enumerators.SampleSummaryType.Total
                Return sngTotal
            Case Enumerators.SampleSummaryType.CountOfRed 'Fail count
                Return CType(intFail, Single)
            Case Enumerators.SampleSummaryType.PercentRed 'Fail %
                If intCount > 0 Then
                    ' VB's / operator gives a Double, so the division is not truncated. For
                    ' example, 1 red out of 3 gives 33.33 with two decimal places.
                    Return CType(Math.Round(intFail / intCount * 100, intDecimalPlaces), Single)
                Else
                    Return 0
                End If
            Case Enumerators.SampleSummaryType.AverageIgnoreMinMax 'Trimmed average
                If intCount < 1 Then
                    Return Nothing
                ElseIf intCount > 2 Then
                    Return CType(Math.Round((sngTotal - sngMin - sngMax) / (intCount - 2), intDecimalPlaces), Single)
                Else
                    Return CType(Math.Round(sngTotal / intCount, intDecimalPlaces), Single)
                End If
            Case Enumerators.SampleSummaryType.CountOfAmber 'Advisory count
                Return CType(intAdvisory, Single)
            Case Enumerators.SampleSummaryType.PercentAmber 'Advisory %
                If intCount > 0 Then
                    Return CType(Math.Round(intAdvisory / intCount * 100, intDecimalPlaces), Single)
                Else
                    Return 0
                End If
        End Select

        ' A summaryId that matches none of the cases returns Nothing rather than 0.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a SqlCommand of the stored procedure that will be used to validate the Response Header.
    ''' </summary>
    Public Function GetHeaderValidationSP() As SqlClient.SqlCommand
        Dim cmdCommand As New SqlClient.SqlCommand

        Try
            With cmdCommand
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentType_GetValidateHeaderSP"
                ' Parameter derivation queries the server over the shared connection. Only
                ' @AssessmentTypeID gets a value here. The command is returned without being run,
                ' and after an exception it is returned in whatever state it had reached.
                SqlClient.SqlCommandBuilder.DeriveParameters(cmdCommand)
                For i As Integer = 0 To .Parameters.Count - 1
                    Select Case .Parameters.Item(i).ParameterName
                        Case "@AssessmentTypeID" : .Parameters.Item(i).Value = AssessmentTypeID
                    End Select
                Next
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetHeaderValidationSP")
        End Try

        Return cmdCommand
    End Function

    Public Function GetValidationResults(validationSp As String, complete As Boolean) As Validation
        Dim valResult As Validation
        Dim cmdCommand As New SqlClient.SqlCommand

        valResult = New Validation()
        ' An empty procedure name means no validation is configured. The result is accepted with
        ' an empty message, and the database is never touched.
        If validationSp = "" Then
            valResult.blnAccepted = True
            valResult.strMessage = ""
            Return valResult
        End If

        Try

            With cmdCommand
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = validationSp
                ' Derivation supplies the procedure's full parameter list. Only @AssessmentTypeID,
                ' @UserID and @Complete are filled, and any other input keeps its derived state.
                SqlClient.SqlCommandBuilder.DeriveParameters(cmdCommand)
                For i As Integer = 0 To .Parameters.Count - 1
                    Select Case .Parameters.Item(i).ParameterName
                        Case "@AssessmentTypeID" : .Parameters.Item(i).Value = AssessmentTypeID
                        Case "@UserID" : .Parameters.Item(i).Value = _userId
                        Case "@Complete" : .Parameters.Item(i).Value = complete
                    End Select
                Next

                With .Parameters
                    ' The directions are set before execution so the values can be read back
                    ' afterwards. If the procedure lacks either parameter, Item throws, and the
                    ' Validation is returned as created, without the fields set here.
                    .Item("@ValidationAccepted").Direction = ParameterDirection.Output
                    .Item("@ValidationMessage").Direction = ParameterDirection.Output
                End With
                .ExecuteNonQuery()

                ' The output value is converted to a number and then to Boolean, so any non-zero
                ' value means accepted, and a null converts to rejected.
                valResult.blnAccepted = SystemGlobals.NullToZero(.Parameters.Item("@ValidationAccepted").Value)
                valResult.strMessage = .Parameters.Item("@ValidationMessage").Value

            End With

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetValidationResults")
        End Try

        Return valResult
    End Function

#End Region

End Class

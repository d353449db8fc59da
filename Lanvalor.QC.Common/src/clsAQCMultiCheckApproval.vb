''' <summary>
''' Handles the logic to accept the several post fix responses of the Child checks to the stamp check
''' </summary>
''' 
Public Class clsAQCMultiCheckApproval


    Public UserID As Integer
    ''' <summary>
    ''' The table holds one row per header variable, one per question, and two summary rows.
    ''' Each check gets its own set of Response, Response_Text, Score, QAFlagID and Comments
    ''' columns. GetApprovedAQCChecks_Multi adds columns to this table, and adding an existing
    ''' column name throws, so an instance runs one approval.
    ''' </summary>
    Private dtApprovedChildChecks As New DataTable
    Private dtQuestionConstraints As DataTable
    Private AssessmentResponse As clsResponse
    Private ResponseIDs As List(Of Integer)
    ''' <summary>
    ''' This list is filled after the new check is saved and is read when approval actions are
    ''' logged.
    ''' </summary>
    Private NewResponseIDs As New List(Of Integer)
    Private NumberOfChildChecks As Integer
    Private myConfig As New clsConfig

    Private _assessmentID As Integer

    Public Sub New(UserID As Integer, ResponseIDs As List(Of Integer))

        Me.UserID = UserID
        AssessmentResponse = New clsResponse(UserID)

        Me.ResponseIDs = ResponseIDs

    End Sub

    ''' <summary>
    ''' This constructor leaves ResponseIDs as Nothing, which CopyAllResponseAttachments treats
    ''' as nothing to copy.
    ''' </summary>
    Public Sub New()
        AssessmentResponse = New clsResponse(SystemGlobals.myUser.UserID)
    End Sub

    ''' <summary>
    ''' Approve selected AQC checks for stamp
    ''' </summary>
    ''' <returns></returns>
    Public Function ApproveAQCChecks_Multi() As Boolean

        Try
            ' Steps run in this order because each feeds the next. Validation sets
            ' _assessmentID for the question list and constraints. The save inside
            ' GetApprovedAQCChecks_Multi leaves the new check's ID in
            ' AssessmentResponse.ResponseID for attachment copying. SaveAQCApprovalActions
            ' then repoints that ID, so it must stay last.
            If Not Me.ValidateAQCChildChecks() Then Return False

            If Not Me.GetApprovedAQCChecks_Multi() Then Return False

            If Not Me.CopyAllResponseAttachments() Then Return False

            If Not Me.SaveAQCApprovalActions() Then Return False

            Return True

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAQCMultiCheckApproval ApproveAQCChecks_Multi", eErrorLevel.Medium, , , 0)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Add parent and child responses attachments to new check
    ''' </summary>
    ''' <returns></returns>
    Private Function CopyAllResponseAttachments() As Boolean

        ' With no selection there is nothing to copy, and that counts as success.
        If Me.ResponseIDs Is Nothing Then Return True

        If Me.AssessmentResponse Is Nothing Then Return False

        ' The destination is the check created by GetApprovedAQCChecks_Multi.
        Dim NewResponseID As Integer = Me.AssessmentResponse.ResponseID

        For Each ResponseID In Me.ResponseIDs

            ' Copying stops at the first failure; copies already made are not undone here.
            If Not Me.CopyResponseAttachments(ResponseID, NewResponseID) Then Return False

        Next

        Return True

    End Function
    ''' <summary>
    ''' Add response attachments.
    ''' </summary>
    ''' <param name="sourceResponseId">The response that already has attachments.</param>
    ''' <param name="destinationResponseId">The response that should get a copy of attachments.</param>
    ''' <returns></returns>
    Private Function CopyResponseAttachments(sourceResponseId As Integer, destinationResponseId As Integer) As Boolean

        Try
            SystemGlobals.myDb.ExecuteNonQuery("UP_Response_AddAttachmentsFromResponse", New With {.UserID = UserID,
                                                                                               .ResponseID = destinationResponseId,
                                                                                               .SourceResponseID = sourceResponseId}, 0)
            Return True

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAQCMultiCheckApproval CopyResponseAttachments", eErrorLevel.Medium, , , 0)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Get approvals and save response derived from approved response
    ''' </summary>
    ''' <returns></returns>
    Public Function GetApprovedAQCChecks_Multi() As Boolean

        Dim cmd As New SqlClient.SqlCommand
        Dim dt As DataTable
        Dim dr As DataRow
        Dim dtResponse As DataTable
        Dim dtResponseHeader As DataTable
        Dim dtResponseQuestion As DataTable

        Dim SummaryQAFlag As SystemGlobals.eQAFlag
        Dim OverallScore As Integer

        Try
            ' All selected IDs go to each AQCMulti query as one comma-separated string, so 12,
            ' 15 and 20 become "12,15,20".
            Dim ParentResponseID As String = LocalizationFunctions.ToCSV(Me.ResponseIDs, ",")

            ' Initialize 'printable' data table.
            dtApprovedChildChecks.Columns.Add("DataSource", GetType(String))
            dtApprovedChildChecks.Columns.Add("AssessmentSourceID", GetType(Integer))
            dtApprovedChildChecks.Columns.Add("SortNumber", GetType(String))
            dtApprovedChildChecks.Columns.Add("AttributeText", GetType(String))
            dtApprovedChildChecks.Columns.Add("DataTypeID", GetType(Integer))
            dtApprovedChildChecks.Columns.Add("DataLookupID", GetType(Integer))
            dtApprovedChildChecks.Columns.Add("CustomLookupID", GetType(Integer))
            dtApprovedChildChecks.Columns.Add("Lookup_DataTypeID", GetType(Integer))
            dtApprovedChildChecks.Columns.Add("Sys_Question", GetType(String))
            dtApprovedChildChecks.Columns.Add("SampleSummaryID", GetType(Integer))
            dtApprovedChildChecks.Columns.Add("ScoreCalculationID", GetType(Integer))
            dtApprovedChildChecks.Columns.Add("QuestionLevelID", GetType(Integer))

            ' Get variables from the Assessment Definition
            Dim _cmd As New SqlClient.SqlCommand
            _cmd.Connection = SystemGlobals.myDb.cnn
            _cmd.CommandType = CommandType.StoredProcedure
            _cmd.CommandText = "QRY_AssessmentHeader_VariableList"
            _cmd.Parameters.AddWithValue("@AssessmentTypeID", Enumerators.Assessment.AQCMulti)

            Dim _dt As DataTable = DataFunctions.OpenDataTable(_cmd)
            ' Header variables come from the AQCMulti assessment type; the question rows below
            ' come from the validated assessment.
            For Each _row In _dt.Rows
                dr = dtApprovedChildChecks.NewRow
                dr.Item("DataSource") = _row.item("DataSource")
                dr.Item("AssessmentSourceID") = _row.item("AssessmentSourceID")
                dr.Item("SortNumber") = _row.item("SortNumber")
                dr.Item("AttributeText") = _row.item("AttributeText")
                dr.Item("DataTypeID") = _row.item("DataTypeID")
                dr.Item("DataLookupID") = _row.item("DataLookupID")
                dr.Item("CustomLookupID") = _row.item("CustomLookupID")
                dr.Item("Lookup_DataTypeID") = _row.item("Lookup_DataTypeID")

                dtApprovedChildChecks.Rows.Add(dr)
            Next

            ' The first check's column set is added here, and the loop below adds the sets for
            ' checks 2 and up.
            dtApprovedChildChecks.Columns.Add("Response_1", GetType(Object))
            dtApprovedChildChecks.Columns.Add("Response_Text_1", GetType(String))
            dtApprovedChildChecks.Columns.Add("Score_1", GetType(Double))
            dtApprovedChildChecks.Columns.Add("QAFlagID_1", GetType(Integer))
            dtApprovedChildChecks.Columns.Add("Comments_1", GetType(String))

            Dim AssessmentCmd As New SqlClient.SqlCommand
            AssessmentCmd.Connection = SystemGlobals.myDb.cnn
            AssessmentCmd.CommandType = CommandType.StoredProcedure
            AssessmentCmd.CommandText = "QRY_AssessmentQuestion_List"
            AssessmentCmd.Parameters.AddWithValue("@AssessmentID", _assessmentID)

            Dim dtQuestions As DataTable = DataFunctions.OpenDataTable(AssessmentCmd)
            For Each Questionrow In dtQuestions.Rows
                dr = dtApprovedChildChecks.NewRow
                dr.Item("DataSource") = Questionrow.item("DataSource")
                dr.Item("AssessmentSourceID") = Questionrow.item("AssessmentQuestionID")
                dr.Item("SortNumber") = Questionrow.item("SortNumber")
                dr.Item("AttributeText") = Questionrow.item("Question")
                dr.Item("DataTypeID") = Questionrow.item("DataTypeID")
                dr.Item("DataLookupID") = Questionrow.item("DataLookupID")
                dr.Item("CustomLookupID") = Questionrow.item("CustomLookupID")
                dr.Item("Lookup_DataTypeID") = Questionrow.item("DataLookupDataTypeID")
                dr.Item("Sys_Question") = Questionrow.item("Sys_Question")
                dr.Item("SampleSummaryID") = Questionrow.item("SampleSummaryID")
                dr.Item("ScoreCalculationID") = Questionrow.item("ScoreCalculationID")
                dr.Item("QuestionLevelID") = Questionrow.item("QuestionLevelID")

                dtApprovedChildChecks.Rows.Add(dr)
            Next

            ' summary variable in header
            dr = dtApprovedChildChecks.NewRow
            ' These two rows hold each check's overall score and QA flag. Their
            ' AssessmentSourceID stays null, which NullToZero turns into 0, so the header and
            ' question matching below never selects them.
            dr.Item("DataSource") = "QMS_Response"
            dr.Item("AttributeText") = SystemGlobals.myResources.LookupResource("CAP_OverallScore")
            dr.Item("DataTypeID") = Enumerators.DataType.DateOnly
            dr.Item("Sys_Question") = "Actual_Score"
            dtApprovedChildChecks.Rows.Add(dr)

            dr = dtApprovedChildChecks.NewRow
            dr.Item("DataSource") = "QMS_Response"
            dr.Item("AttributeText") = SystemGlobals.myResources.LookupResource("CAP_QAFlag")
            dr.Item("DataTypeID") = Enumerators.DataType.SystemLookup
            dr.Item("Sys_Question") = "Actual_QAFlagID"
            dtApprovedChildChecks.Rows.Add(dr)

            ' Get Responses
            Dim ResponseCmd As New SqlClient.SqlCommand
            ResponseCmd.Connection = SystemGlobals.myDb.cnn
            ResponseCmd.CommandType = CommandType.StoredProcedure
            ResponseCmd.CommandText = "QRY_Response_AQCMultiList"
            ResponseCmd.Parameters.AddWithValue("@ResponseIDs", ParentResponseID)

            dtResponse = DataFunctions.OpenDataTable(ResponseCmd)
            ' This counts distinct ResponseIDs, not rows. The count sets how many Response_n
            ' column groups exist and bounds every later loop over checks.
            Me.NumberOfChildChecks = dtResponse.AsEnumerable.Select(Function(responseId) responseId.Field(Of Integer)("ResponseID")).Distinct.Count

            ' Create a column for every response for each AQC Child Check
            For n = 1 To NumberOfChildChecks

                If n > 1 Then
                    dtApprovedChildChecks.Columns.Add("Response_" & n, GetType(Object))
                    dtApprovedChildChecks.Columns.Add("Response_Text_" & n, GetType(String))
                    dtApprovedChildChecks.Columns.Add("Score_" & n, GetType(Double))
                    dtApprovedChildChecks.Columns.Add("QAFlagID_" & n, GetType(Integer))
                    dtApprovedChildChecks.Columns.Add("Comments_" & n, GetType(String))
                End If

                ' Add response details to approval summary
                For Each dr In dtApprovedChildChecks.Rows
                    For Each tr As DataRow In dtResponse.Rows

                        ' Populate overall Assessment Score into the dtApprovedChildChecks
                        If SystemGlobals.ConvString(dr("Sys_Question")) = "Actual_Score" And dr("DataSource") = "QMS_Response" And dtResponse.Rows.IndexOf(tr) = n - 1 Then
                            dr("Response_" & n) = tr("Actual_Score")
                        End If

                        ' Populate overall QA Flag into the dtApprovedChildChecks
                        If SystemGlobals.ConvString(dr("Sys_Question")) = "Actual_QAFlagID" And dr("DataSource") = "QMS_Response" And dtResponse.Rows.IndexOf(tr) = n - 1 Then
                            dr("Response_" & n) = tr("Actual_QAFlagID")
                            ' QAFlagID_n is filled too, because the flag calculation below
                            ' reads that column rather than Response_n.
                            dr("QAFlagID_" & n) = tr("Actual_QAFlagID")
                        End If

                    Next
                Next

            Next 'NumberOfChildChecks

            ' Get Response Header Items
            Dim ResponseHeaderCmd As New SqlClient.SqlCommand
            ResponseHeaderCmd.Connection = SystemGlobals.myDb.cnn
            ResponseHeaderCmd.CommandType = CommandType.StoredProcedure
            ResponseHeaderCmd.CommandText = "QRY_ResponseHeader_AQCMultiList"
            ResponseHeaderCmd.Parameters.AddWithValue("@ResponseIDs", ParentResponseID)

            dtResponseHeader = DataFunctions.OpenDataTable(ResponseHeaderCmd)

            ' The previous response header query will bring back one record for every post fix response.
            ' Postfix is a sequential number that will be used to specify the post fix number of the check.
            If dtResponseHeader.Rows.Count > 0 Then
                Me.AssessmentResponse.AddPostfixColumn(dtResponseHeader)
            End If

            ' Populate all responses for each check.
            For n = 1 To Me.NumberOfChildChecks
                For Each displayrow As DataRow In dtApprovedChildChecks.Rows

                    For Each tr As DataRow In dtResponseHeader.Rows
                        ' The match only decides whether to call. Each call gets the full
                        ' response and display tables along with the check number n.
                        If SystemGlobals.NullToZero(displayrow("AssessmentSourceID")) = tr("AssessmentHeaderID") And displayrow("DataSource") = "QMS_AssessmentHeader" And n = tr("Postfix") Then
                            AssessmentResponse.PopulateMultiResponses(dtResponseHeader, dtApprovedChildChecks, True, n)
                        End If
                    Next

                Next
            Next

            ' Get Response Question Items
            Dim ResponseQuestionCmd As New SqlClient.SqlCommand
            ResponseQuestionCmd.Connection = SystemGlobals.myDb.cnn
            ResponseQuestionCmd.CommandType = CommandType.StoredProcedure
            ResponseQuestionCmd.CommandText = "QRY_ResponseQuestion_AQCMultiList"
            ResponseQuestionCmd.Parameters.AddWithValue("@ResponseIDs", ParentResponseID)

            dtResponseQuestion = DataFunctions.OpenDataTable(ResponseQuestionCmd)
            Me.AssessmentResponse.AddPostfixColumn(dtResponseQuestion)

            For x = 1 To NumberOfChildChecks
                For Each displayrow As DataRow In dtApprovedChildChecks.Rows

                    For Each tr As DataRow In dtResponseQuestion.Rows

                        If SystemGlobals.NullToZero(displayrow("AssessmentSourceID")) = tr("AssessmentQuestionID") And displayrow("DataSource") = "QMS_AssessmentQuestion" And x = tr("Postfix") Then
                            AssessmentResponse.PopulateMultiResponses(dtResponseQuestion, dtApprovedChildChecks, False, x)
                        End If

                    Next

                Next
            Next

            ' The returned table replaces dtApprovedChildChecks. CalculateSummary reads
            ' Multi_SampleSummaryID and writes Summary, Summary_Score, Summary_QAFlagID and
            ' Summary_SourceID, and none of these are added in this method, so this call must
            ' come first.
            dtApprovedChildChecks = AssessmentResponse.AddMultiSummaryColumns(dtApprovedChildChecks, _assessmentID)

            ' Calculate variables in summary column using responses from the child checks
            CalculateSummary(NumberOfChildChecks)

            ' Calculate approved checks overall score
            Dim row() As DataRow = dtApprovedChildChecks.Select("Sys_Question = 'Actual_Score'")
            ' With no score row, OverallScore stays 0.
            If row.Length > 0 Then
                For n = 1 To NumberOfChildChecks
                    OverallScore += row(0).Item("Response_" & n)
                Next
            End If

            ' Calculate average for new Approval Check score.
            OverallScore = OverallScore / NumberOfChildChecks

            ' Determine summary column qaflag for new parent check.

            '1) If all child checks have the same qa flag, use that qa flag.
            '2) If all child checks have different qa flags, use most lenient of the qa flags.

            Dim ListOfQAFlags As New List(Of Integer)
            Dim rowQAFlag() As DataRow = dtApprovedChildChecks.Select("Sys_Question = 'Actual_QAFlagID'")

            If rowQAFlag.Length > 0 Then
                For n = 1 To NumberOfChildChecks
                    If Not SystemGlobals.IsNull(rowQAFlag(0).Item("QAFlagID_" & n)) Then
                        ListOfQAFlags.Add(rowQAFlag(0).Item("QAFlagID_" & n))
                    End If
                Next
            End If

            If (ListOfQAFlags.Count > 0) Then
                ' Only positive flag IDs take part, and the highest ID is taken as the most
                ' lenient, so flags 2, 3, 3 give 3. If no flag was found, SummaryQAFlag stays
                ' at its default of 0.
                SummaryQAFlag = ListOfQAFlags.Where(Function(i) i > 0).OrderByDescending(Function(i) i).Select(Function(i) i).FirstOrDefault
            End If


            ' Save approved responses as a new check
            If Not SaveApprovedAQCResponses(SummaryQAFlag, OverallScore) Then Return False

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAQCMultiCheckApproval GetApprovedAQCChecks_Multi", eErrorLevel.Medium, , , 0)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Checks that all selected checks are for the same assessment
    ''' </summary>
    ''' <returns></returns>
    Private Function ValidateAQCChildChecks() As Boolean

        Try
            ' Ensure that all parent checks are for the same assessment type
            Dim AssessmentCmd As New SqlClient.SqlCommand
            AssessmentCmd.Connection = SystemGlobals.myDb.cnn
            AssessmentCmd.CommandType = CommandType.StoredProcedure
            AssessmentCmd.CommandText = "QRY_Response_AQCMulti_Validate"
            AssessmentCmd.Parameters.AddWithValue("@ResponseIDs", LocalizationFunctions.ToCSV(Me.ResponseIDs, ","))

            ' The query must return exactly one row. Zero rows, from no selected checks or no
            ' matches, fail validation just as several assessments do.
            Dim dtValidate As DataTable = DataFunctions.OpenDataTable(AssessmentCmd)

            ' If all checks are the same assessment, there should be one distinct Assessmentid
            If dtValidate.Rows.Count = 1 Then
                ' _assessmentID feeds the question list and the constraint lookups in later
                ' steps.
                _assessmentID = dtValidate.Rows(0).Item("AssessmentID")
                Return True
            End If
            Return False
        Catch ex As Exception
            ' After a logged error the function returns False, the default for Boolean.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAQCMultiCheckApproval ValidateAQCChildChecks", eErrorLevel.Medium, , , 0)
        End Try

    End Function

    Private Sub CalculateSummary(ByVal NumberOfChildChecks As Integer)

        Dim intSummaryQAFlagID As Integer
        Dim intActualQAFlagID As Integer

        Dim sngSummaryResponse As Single
        Dim sngScoreCalculation As Single

        Dim intSampleCountTotal As Integer
        Dim RowSampleCount() As DataRow
        Dim intPostfix As Integer
        Dim intMultiSampleSummaryID As Integer

        Dim dtSampleSummary As DataTable
        Dim dr As DataRow

        Try
            ' A missing setting gives 0 decimal places.
            Dim intDecimalPlaces As Integer = SystemGlobals.NullToZero(myConfig.GetSetting(clsConfig.eOptionID.DecimalPlaces))

            AssessmentResponse.AssessmentID = _assessmentID
            ' GetSummaryQAFlagID reads dtQuestionConstraints, so the constraints are loaded
            ' once here, before the row loop.
            dtQuestionConstraints = Me.AssessmentResponse.GetAssessmentQuestionConstraints

            For Each drApprovedChildChecks In dtApprovedChildChecks.Rows

                ' Get Lookup data type
                Dim intDataTypeID As Integer = SystemGlobals.NullToZero(drApprovedChildChecks("Lookup_DataTypeID"))
                If intDataTypeID = 0 Then
                    intDataTypeID = SystemGlobals.NullToZero(drApprovedChildChecks("DataTypeID"))
                End If


                ' Summarize QMS_AssessmentHeader Response variables
                If drApprovedChildChecks("DataSource") = "QMS_AssessmentHeader" Then

                    ' This holds only when Lookup_DataTypeID itself is Numeric or DateOnly. A
                    ' header row typed through DataTypeID alone is not summed here.
                    If (intDataTypeID = Enumerators.DataType.Numeric OrElse
                        intDataTypeID = Enumerators.DataType.DateOnly) AndAlso
                       intDataTypeID = SystemGlobals.NullToZero(drApprovedChildChecks("Lookup_DataTypeID")) Then

                        Dim totalative As Integer = 0
                        Dim negativeresult As Boolean = False
                        Dim cannotcalculate As Boolean = False

                        For intQuestion = 1 To NumberOfChildChecks
                            ' Nulls count as 0, so 3, null and 4 give 7. A total of 0 or less
                            ' leaves Summary empty, and SaveVariableHeaderItemsSummary then
                            ' skips the row.
                            totalative += SystemGlobals.NullToZero(drApprovedChildChecks("Response_" & intQuestion))
                        Next

                        If totalative > 0 Then
                            drApprovedChildChecks("Summary") = totalative
                        End If

                    End If


                    ' Summarize QMS Response Question variables
                ElseIf drApprovedChildChecks("DataSource") = "QMS_AssessmentQuestion" Then

                    ' If either the AssessmentQuestion Sample Summary or Multi-visit Sample Summary is populated,
                    ' derive the summary value using the sample summary
                    intMultiSampleSummaryID = 0
                    ' Multi_SampleSummaryID takes precedence over SampleSummaryID. A value of
                    ' 0 means neither is set, and the row goes to the merge branch instead.
                    If (IsDBNull(drApprovedChildChecks("Multi_SampleSummaryID")) = True And IsDBNull(drApprovedChildChecks("SampleSummaryID")) = False) Then
                        intMultiSampleSummaryID = drApprovedChildChecks("SampleSummaryID")
                    ElseIf (IsDBNull(drApprovedChildChecks("Multi_SampleSummaryID")) = False) Then
                        intMultiSampleSummaryID = drApprovedChildChecks("Multi_SampleSummaryID")
                    End If

                    ' If summaryResponse is SampleCount, set intSampleSummaryID to 5
                    If Not SystemGlobals.IsNull(drApprovedChildChecks("Sys_Question")) Then
                        If drApprovedChildChecks("Sys_Question") = "SampleCount" Then
                            intMultiSampleSummaryID = Enumerators.eSampleSummary.SampleCount
                        End If
                    End If

                    ' Only numeric and date questions with a sample summary use the
                    ' sample-summary path. All other questions use the merge in the Else
                    ' branch.
                    If intMultiSampleSummaryID > 0 And _
                    (SystemGlobals.NullToZero(drApprovedChildChecks("DataTypeID")) = Enumerators.DataType.Numeric Or _
                    SystemGlobals.NullToZero(drApprovedChildChecks("DataTypeID")) = Enumerators.DataType.DateOnly) Then
                        ' Get Sample Count for this assessment
                        RowSampleCount = dtApprovedChildChecks.Select("AttributeText = 'Sample Count'")
                        If RowSampleCount.Count > 0 Then
                            intSampleCountTotal = SystemGlobals.NullToZero((RowSampleCount(0)("Summary")))
                        End If

                        ' create sample summary column placeholder in response table
                        dtSampleSummary = New DataTable
                        dtSampleSummary.Columns.Add("AssessmentQuestionID", GetType(Integer))
                        dtSampleSummary.Columns.Add("Response_Numeric", GetType(Single))
                        dtSampleSummary.Columns.Add("Score", GetType(Single))
                        dtSampleSummary.Columns.Add("QAFlagID", GetType(Integer))
                        dtSampleSummary.Columns.Add("ScoreCalculationID", GetType(Integer))
                        dtSampleSummary.Columns.Add("QuestionLevelID", GetType(Integer))
                        dtSampleSummary.Columns.Add("SampleCountTotal", GetType(Integer))

                        ' put in one result per check for summarization
                        For intQuestion = 1 To NumberOfChildChecks

                            ' For these two summary types every check contributes a row, and a
                            ' missing answer counts as 0. The other types skip checks with no
                            ' answer. For example, answers 5, null and 7 give rows 5, 0 and 7
                            ' here, but only 5 and 7 in the branch below.
                            If intMultiSampleSummaryID = 4 OrElse intMultiSampleSummaryID = 11 Then
                                ' always put a result in since all checks have a sample count
                                Dim NewRowSampleSummary As DataRow = dtSampleSummary.NewRow
                                NewRowSampleSummary("AssessmentQuestionID") = drApprovedChildChecks("AssessmentSourceID")
                                NewRowSampleSummary("Response_Numeric") = SystemGlobals.NullToZero(drApprovedChildChecks("Response_" & intQuestion))
                                NewRowSampleSummary("Score") = SystemGlobals.NullToZero(drApprovedChildChecks("Score_" & intQuestion))
                                NewRowSampleSummary("QAFlagID") = SystemGlobals.NullToZero(drApprovedChildChecks("QAFLagID_" & intQuestion))
                                NewRowSampleSummary("ScoreCalculationID") = drApprovedChildChecks("ScoreCalculationID")
                                NewRowSampleSummary("QuestionLevelID") = drApprovedChildChecks("QuestionLevelID")
                                NewRowSampleSummary("SampleCountTotal") = intSampleCountTotal
                                dtSampleSummary.Rows.Add(NewRowSampleSummary)
                            Else
                                If Not SystemGlobals.IsNull(drApprovedChildChecks("Response_" & intQuestion)) Then
                                    Dim NewRowSampleSummary As DataRow = dtSampleSummary.NewRow
                                    NewRowSampleSummary("AssessmentQuestionID") = drApprovedChildChecks("AssessmentSourceID")
                                    ' Non-null answers are converted to Single here. An answer
                                    ' that is not numeric throws, and the catch at the end
                                    ' stops the whole summary pass.
                                    NewRowSampleSummary("Response_Numeric") = CSng(drApprovedChildChecks("Response_" & intQuestion))
                                    NewRowSampleSummary("Score") = SystemGlobals.NullToZero(drApprovedChildChecks("Score_" & intQuestion))
                                    NewRowSampleSummary("QAFlagID") = SystemGlobals.NullToZero(drApprovedChildChecks("QAFLagID_" & intQuestion))
                                    NewRowSampleSummary("ScoreCalculationID") = drApprovedChildChecks("ScoreCalculationID")
                                    NewRowSampleSummary("QuestionLevelID") = drApprovedChildChecks("QuestionLevelID")
                                    NewRowSampleSummary("SampleCountTotal") = intSampleCountTotal
                                    dtSampleSummary.Rows.Add(NewRowSampleSummary)
                                End If
                            End If

                        Next

                        sngSummaryResponse = AssessmentResponse.GetMultiSummaryFromSampleSummary(intMultiSampleSummaryID, dtSampleSummary)
                        ' A zero result is stored as formatted text, and no score or flag is
                        ' derived for it.
                        If sngSummaryResponse = 0 Then
                            drApprovedChildChecks("Summary") = FormatNumber(sngSummaryResponse, intDecimalPlaces)
                        Else
                            drApprovedChildChecks("Summary") = sngSummaryResponse

                            ' A summary score is only derived when at least one check has a
                            ' Score above 0.
                            If QuestionResponseHasScore(dtSampleSummary) Then
                                drApprovedChildChecks("Summary_Score") = AssessmentResponse.GetMultiSummaryFromSampleSummary(11, dtSampleSummary, True)
                            End If

                            ' For SampleCount(ave) do not derive the QAFlagID for the sample summary
                            If SystemGlobals.NullToZero(drApprovedChildChecks("Multi_SampleSummaryID")) <> 11 And _
                                SystemGlobals.NullToZero(drApprovedChildChecks("SampleSummaryID")) <> 11 Then
                                ' The flag is derived from the unformatted Summary before it
                                ' is turned into text below. The Integer parameter converts
                                ' the value with rounding, so 7.6 is checked as 8.
                                drApprovedChildChecks("Summary_QAFlagID") = GetSummaryQAFlagID(drApprovedChildChecks("AssessmentSourceID"), _
                                                                                               intDataTypeID, _
                                                                                               drApprovedChildChecks("Summary"))
                            End If

                            If Not SystemGlobals.IsNull(drApprovedChildChecks("Summary")) Then
                                ' FormatNumber returns a string, so from here Summary holds
                                ' text such as "7.60" for two decimal places. Anything that
                                ' needs the number must run before this line.
                                drApprovedChildChecks("Summary") = FormatNumber(drApprovedChildChecks("Summary"), intDecimalPlaces)
                            End If
                        End If

                    Else
                        ' SummaryResponse will be determined by the merging of the individual responses
                        Dim dtSummaryList As New List(Of KeyValuePair(Of Integer, String))
                        Dim QAFlagID As Integer

                        ' Only checks that have both a QA flag and response text take part in
                        ' the merge.
                        For intQuestion = 1 To NumberOfChildChecks
                            If Not SystemGlobals.IsNull(drApprovedChildChecks("QAFlagID_" & intQuestion)) And _
                                Not SystemGlobals.IsNull(drApprovedChildChecks("Response_Text_" & intQuestion)) Then
                                dtSummaryList.Add(New KeyValuePair(Of Integer, String)(drApprovedChildChecks("QAFlagID_" & intQuestion), drApprovedChildChecks("Response_Text_" & intQuestion)))
                            End If
                        Next

                        If dtSummaryList.Count > 0 Then
                            ' The answer with the highest positive flag ID wins, and its flag
                            ' becomes the summary flag. For example, (2, "No") and (3, "Yes")
                            ' give "Yes" with flag 3. Flags of 0 or less are left out.
                            Dim SummaryData = dtSummaryList.Where(Function(i) i.Key > 0).OrderByDescending(Function(i) i.Key).Select(Function(i) i)
                            drApprovedChildChecks("Summary") = SummaryData.First.Value
                            drApprovedChildChecks("Summary_QAFlagID") = SummaryData.First.Key
                        Else
                            drApprovedChildChecks("Summary") = System.DBNull.Value
                            drApprovedChildChecks("Summary_QAFlagID") = System.DBNull.Value
                        End If

                    End If


                End If

                ' Apply consolidation for single select and multi select lists
                If (intDataTypeID = Enumerators.DataType.CustomLookup Or intDataTypeID = Enumerators.DataType.SimpleLookup) Then
                    ' This runs after the branches above and can replace their Summary for
                    ' lookup rows. Only question answers without a QA flag are collected, so
                    ' flagged answers keep the merge result from above.
                    Dim dtSummaryList As New List(Of KeyValuePair(Of Object, String))

                    ' add qualified summary data into list for sorting.
                    For intQuestion = 0 To NumberOfChildChecks - 1
                        If Not SystemGlobals.IsNull(drApprovedChildChecks("Response_" & intQuestion + 1)) _
                                And SystemGlobals.IsNull(drApprovedChildChecks("QAFlagID_" & intQuestion + 1)) _
                                And drApprovedChildChecks("DataSource") = "QMS_AssessmentQuestion" Then

                            dtSummaryList.Add(New KeyValuePair(Of Object, String)(drApprovedChildChecks("Response_" & intQuestion + 1),
                                                                              drApprovedChildChecks("Response_Text_" & intQuestion + 1)))

                        End If
                    Next

                    ' do not perform a merge (unique) if there is only one checked item
                    Dim SummaryData = dtSummaryList.Distinct

                    ' Distinct compares both the ID and the text of each pair. One distinct
                    ' answer is kept as is. Several are joined with ", " and Summary_SourceID
                    ' is set to -1, so Red, Blue and Red give "Red, Blue". With no entries,
                    ' Summary is left as it was.
                    If SummaryData.Count = 1 Then
                        If drApprovedChildChecks("DataTypeID") = Enumerators.DataType.CustomLookup Then
                            ' Only custom lookups carry the source ID onward; simple lookups
                            ' keep just the text.
                            drApprovedChildChecks("Summary_SourceID") = SummaryData(0).Key
                        End If
                        drApprovedChildChecks("Summary") = SummaryData(0).Value
                    ElseIf SummaryData.Count > 1 Then
                        drApprovedChildChecks("Summary_SourceID") = -1

                        Dim strResultString As String = ""

                        For Each value In SummaryData
                            If strResultString.Length = 0 Then
                                strResultString = value.Value
                            Else
                                strResultString &= ", " & value.Value
                            End If
                        Next
                        drApprovedChildChecks("Summary") = strResultString
                    End If
                End If

            Next

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAQCMultiCheckApproval CalculateSummary", eErrorLevel.Medium, , , 0)
        End Try


    End Sub

    ''' <summary>
    ''' Derive the appropriate Summary_QAFlag based on the summary calculations
    ''' </summary>
    ''' <param name="AssessmentQuestionID"></param>
    ''' <param name="DataTypeID"></param>
    ''' <param name="SummaryResponse"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSummaryQAFlagID(ByVal AssessmentQuestionID As Integer, _
                                    ByVal DataTypeID As Integer, _
                                    ByVal SummaryResponse As Integer) As Integer

        Dim intConstraintResult As Integer
        Dim intQAFlagID As Integer

        Dim rowBool As DataRow()
        Dim rowNumeric As DataRow()
        Dim rowSelect As DataRow()
        Dim rowQuestionConstraint As DataRow()

        Try
            ' Every constraint for the question is checked, and a later match overwrites an
            ' earlier one, so the last matching constraint in table order sets the flag. With
            ' no constraint or no match, the result is 0.
            rowQuestionConstraint = dtQuestionConstraints.Select("AssessmentQuestionID = " & AssessmentQuestionID)
            If rowQuestionConstraint.Count > 0 Then
                For Each dr As DataRow In rowQuestionConstraint

                    ' 0 = No match; 1 = Matched; -1 = Cannot evaluate
                    intConstraintResult = -1
                    ' Only a result of 1 assigns a flag below, so 0 and -1 have the same
                    ' effect.
                    Select Case DataTypeID
                        Case Enumerators.DataType.Boolean
                            ' convert yes to 1 and no to 0
                            If SummaryResponse = "Yes" Then
                                SummaryResponse = 1
                            Else
                                SummaryResponse = 0
                            End If
                            If Not SystemGlobals.IsNull(dr("Constraint_Boolean")) Then
                                ' does response match qa constraints
                                If (SystemGlobals.NullToZero(SummaryResponse) <> 0) = dr("Constraint_Boolean") Then
                                    intConstraintResult = 1
                                End If
                            End If
                        Case Enumerators.DataType.Numeric, Enumerators.DataType.DateOnly
                            ' check min constraint
                            If Not SystemGlobals.IsNull(dr("Constraint_Numeric_Min")) Then
                                ' Example with min 5 and max 10: a summary of 3 fails the
                                ' minimum, and the maximum is not checked. A summary of 12
                                ' passes the minimum and fails the maximum. A summary of 7
                                ' matches.
                                If SystemGlobals.NullToZero(SummaryResponse) < CSng(dr("Constraint_Numeric_Min")) Then
                                    intConstraintResult = 0
                                Else
                                    intConstraintResult = 1
                                End If
                            End If
                            ' check max constraint
                            If intConstraintResult <> 0 Then
                                If Not SystemGlobals.IsNull(dr("Constraint_Numeric_Max")) Then
                                    If SystemGlobals.NullToZero(SummaryResponse) > CSng(dr("Constraint_Numeric_Max")) Then
                                        intConstraintResult = 0
                                    Else
                                        intConstraintResult = 1
                                    End If
                                End If
                            End If
                        Case Enumerators.DataType.SystemLookup, Enumerators.DataType.CustomLookup
                            If Not SystemGlobals.IsNull(SummaryResponse) Then
                                ' Response was given
                                If Not SystemGlobals.IsNull(dr("Constraint_SourceID")) Then
                                    If SystemGlobals.NullToZero(SummaryResponse) = dr("Constraint_SourceID") Then
                                        intConstraintResult = 1
                                    ElseIf SystemGlobals.NullToZero(dr("QAFlagID")) = SystemGlobals.eQAFlag.Skilled_CriticalFinding And SystemGlobals.NullToZero(SummaryResponse) > 0 Then
                                        intConstraintResult = 0
                                    End If
                                End If
                            Else
                                Exit Function
                            End If

                    End Select

                    If intConstraintResult = 1 Then
                        intQAFlagID = dr("QAFlagID")
                    End If
                Next
            End If

            Return intQAFlagID

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAQCMultiCheckApproval GetSummaryQAFlagID", eErrorLevel.Medium, , , 0)
        End Try

    End Function

    Private Function QuestionResponseHasScore(ByVal questionResponses As DataTable) As Boolean
        ' An empty table, or one without a Score column, gives False. Otherwise a single Score
        ' above 0 is enough to give True.
        If questionResponses.Rows.Count > 0 And questionResponses.Columns.Contains("Score") Then
            For Each dr As DataRow In questionResponses.Rows
                If SystemGlobals.NullToZero(dr.Item("Score")) > 0 Then
                    Return True
                End If
            Next dr
        End If
        Return False

    End Function

    ''' <summary>
    ''' Add the responses from the AQC child checks to a new parent check
    ''' </summary>
    ''' <param name="ActualQAFlag"></param>
    ''' <param name="OverallScore"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SaveApprovedAQCResponses(ActualQAFlag As SystemGlobals.eQAFlag, OverallScore As Integer) As Boolean

        Dim blnResult As Boolean = False

        Dim intParentResponse As Integer
        Dim dtParentResponseHeader As DataTable
        Dim dtChildChecks As List(Of KeyValuePair(Of Integer, Integer))

        Try
            AssessmentResponse.StartTime = Now()
            AssessmentResponse.AssessmentTypeID = Enumerators.Assessment.AQCMulti
            AssessmentResponse.ResponseStatus = clsResponse.eResponseStatus.Complete

            ' Save new parent check
            AssessmentResponse.SaveResponse_Multi(dtApprovedChildChecks, Nothing, String.Empty, NumberOfChildChecks, ActualQAFlag, OverallScore, 0, 0, 0)

            ' Get Parent Check ResponseID 
            Dim CheckParentCmd As New SqlClient.SqlCommand
            ' This runs after SaveResponse_Multi. The steps below use
            ' AssessmentResponse.ResponseID as the new check's ID, so they must follow that
            ' save.
            CheckParentCmd.Connection = SystemGlobals.myDb.cnn
            CheckParentCmd.CommandType = CommandType.StoredProcedure
            CheckParentCmd.CommandText = "QRY_Response_Parent_Lookup"
            ' The parent is looked up from the first selected response only. If ResponseIDs is
            ' empty, indexing throws; the catch logs it and the function returns False, the
            ' default for Boolean.
            CheckParentCmd.Parameters.AddWithValue("@ResponseID", ResponseIDs(0))

            intParentResponse = CheckParentCmd.ExecuteScalar

            ' Get the ParentCheck response summary data
            Dim ResponseHeaderCmd As New SqlClient.SqlCommand
            ResponseHeaderCmd.Connection = SystemGlobals.myDb.cnn
            ResponseHeaderCmd.CommandType = CommandType.StoredProcedure
            ResponseHeaderCmd.CommandText = "QRY_ResponseHeader_AQCNewParentCheck"
            ResponseHeaderCmd.Parameters.AddWithValue("@ParentResponseID", intParentResponse)

            ' The existing parent's header data is saved first, then the merged summaries,
            ' then the numeric and date summary items for the new check.
            dtParentResponseHeader = DataFunctions.OpenDataTable(ResponseHeaderCmd)

            ' Save new parent check.
            AssessmentResponse.SaveResponseHeader(dtParentResponseHeader)

            ' Save new parent check summary data
            AssessmentResponse.SaveResponseHeader_Multi(dtApprovedChildChecks, NumberOfChildChecks)

            ' QMS_ResponseHeader Items Summary
            SaveVariableHeaderItemsSummary(AssessmentResponse.ResponseID)

            ' Question Response Summary
            AssessmentResponse.SaveResponseQuestions_Multi(dtApprovedChildChecks, Nothing, Nothing, NumberOfChildChecks)

            ' Get list of child checks, if any
            NewResponseIDs.Add(AssessmentResponse.ResponseID)
            ' NewResponseIDs gathers the new check and its child checks, so
            ' SaveAQCApprovalActions can log an action for each.
            For Each check In AssessmentResponse.ChildChecks
                NewResponseIDs.Add(check.Value)
            Next

            Return True

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAQCMultiCheckApproval SaveApprovedAQCResponses", eErrorLevel.Medium, , , 0)
        End Try

    End Function

    ''' <summary>
    ''' This writes one header item for each summarized numeric or date header variable of the
    ''' new check. Rows with an empty Summary are skipped.
    ''' </summary>
    Private Function SaveVariableHeaderItemsSummary(ParentResponseID As Integer) As Boolean

        Dim cmd As SqlClient.SqlCommand

        Try
            ' Save QMS_ResponseHeader Items

            For Each dr In dtApprovedChildChecks.Rows
                ' Save Header Items
                If dr("DataSource") = "QMS_AssessmentHeader" And Not SystemGlobals.IsNull(dr("Summary")) Then
                    Dim intDataTypeID As Integer = SystemGlobals.NullToZero(dr.Item("DataTypeID"))
                    ' Unlike CalculateSummary, any non-null Lookup_DataTypeID wins here, even
                    ' 0.
                    If Not SystemGlobals.IsNull(dr.Item("Lookup_DataTypeID")) Then
                        intDataTypeID = dr.Item("Lookup_DataTypeID")
                    End If

                    ' Save Header Items
                    If intDataTypeID = Enumerators.DataType.Numeric OrElse _
                       intDataTypeID = Enumerators.DataType.DateOnly Then
                        cmd = New SqlClient.SqlCommand
                        cmd.Connection = SystemGlobals.myDb.cnn
                        cmd.CommandType = CommandType.StoredProcedure
                        cmd.CommandText = "SAVE_ResponseHeader"
                        cmd.Parameters.AddWithValue("@ResponseID", ParentResponseID)
                        cmd.Parameters.AddWithValue("@UserID", Me.UserID)
                        cmd.Parameters.AddWithValue("@AssessmentHeaderID", dr("AssessmentSourceID"))
                        ' The same summary value is sent both as text and as a number.
                        cmd.Parameters.AddWithValue("@Header_Text", dr("Summary"))
                        cmd.Parameters.AddWithValue("@Header_Numeric", dr("Summary"))
                        cmd.ExecuteNonQuery()
                        cmd = Nothing
                    End If
                End If
            Next

            Return True

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAQCMultiCheckApproval SaveVariableHeaderItemsSummary", eErrorLevel.Medium, , , 0)
        End Try

    End Function


    ''' <summary>
    ''' Add actions for approval of AQC child Checks
    ''' </summary>
    ''' <returns></returns>
    Public Function SaveAQCApprovalActions() As Boolean

        Dim ResponseID As Integer

        Try
            For Each ResponseID In Me.ResponseIDs
                ' AssessmentResponse.ResponseID is repointed to each check in turn. After both
                ' loops it holds the last ID logged, not the new check's ID.
                AssessmentResponse.ResponseID = ResponseID
                AssessmentResponse.SaveResponseAction(Enumerators.Action.AQCMultiStampApproved, "AQC child check approved")
            Next

            For Each NewResponseID In Me.NewResponseIDs
                AssessmentResponse.ResponseID = NewResponseID
                AssessmentResponse.SaveResponseAction(Enumerators.Action.AddedToStampApproval, "Check newly created from approved AQC child checks")
            Next

            Return True

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAQCMultiCheckApproval SaveAQCApprovalActions", eErrorLevel.Medium, , , 0)
        End Try

    End Function

End Class

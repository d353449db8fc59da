' Loads an assessment's questions and footers from stored procedures into DataTables and overlays
' the answers already saved for the current response, so a form can show and edit them. The
' question and footer tables get extra response columns. Rows from the response lists are then
' matched to them by question or footer ID and copied into a Response column, with the source
' field chosen by the row's data type. The shelf-life loader also fills in the previous sample's
' answers and stamps each row with its sample number, and a repeat-check routine back-fills
' answers from the user's earlier checks. The methods share the class's AssessmentID,
' AssessmentTypeID, ResponseID, _userId, _myConfig and connection myDB.cnn, and all but
' GetPreviousSampleNo log and swallow errors, returning Nothing or a default instead of throwing.
Partial Public Class clsResponse

    ''' <summary>
    ''' Builds the question grid for one shelf-life day. intDayNo is the sample number for the
    ''' current answers, the base for finding the previous sample, and the SampleNo stamped on every
    ''' row. Returns Nothing if the first query fails, or a partly built table if a later step
    ''' fails, since the catch only logs.
    ''' </summary>
    Public Function GetAssessmentQuestions_ShelfLife(ByVal intDayNo As Integer) As DataTable
        Dim myAQs As DataTable = Nothing

        Try

            Dim mycommand As New SqlClient.SqlCommand
            mycommand.Connection = myDB.cnn
            mycommand.CommandType = CommandType.StoredProcedure
            mycommand.CommandText = "QRY_AssessmentQuestion_ShelfLife"

            ' Questions are listed by the class-level AssessmentID, so it must be set before
            ' calling.
            mycommand.Parameters.AddWithValue("@AssessmentID", AssessmentID)

            ' The returned table is widened in place with empty response columns that the later
            ' steps fill.
            myAQs = DataFunctions.OpenDataTable(mycommand)

            ' Expand to include Response fields
            Dim myResponseQuestionID As New DataColumn("ResponseQuestionID", System.Type.GetType("System.Int32"))
            myAQs.Columns.Add(myResponseQuestionID)

            ' Response is given no type, so it takes the DataColumn default of String, and the
            ' integer, date or ID values written into it later are held as text.
            Dim myResponse As New DataColumn("Response")
            myAQs.Columns.Add(myResponse)

            Dim myResponseText As New DataColumn("ResponseText", System.Type.GetType("System.String"))
            myAQs.Columns.Add(myResponseText)

            Dim myQuestionComment As New DataColumn("QuestionComment", System.Type.GetType("System.String"))
            myAQs.Columns.Add(myQuestionComment)

            Dim myScore As New DataColumn("Score", System.Type.GetType("System.Single"))
            myAQs.Columns.Add(myScore)

            Dim myRecommendedQAFlagID As New DataColumn("Recommended_QAFlagID", System.Type.GetType("System.Int32"))
            myAQs.Columns.Add(myRecommendedQAFlagID)

            ' SampleNo and the two Previous_ columns belong only to this shelf-life shape;
            ' PopulateResponses never touches them.
            Dim mySampleNo As New DataColumn("SampleNo", System.Type.GetType("System.Int32"))
            myAQs.Columns.Add(mySampleNo)

            Dim myPreviousResponse As New DataColumn("Previous_Response")
            myAQs.Columns.Add(myPreviousResponse)

            Dim myPreviousQAFlagID As New DataColumn("Previous_QAFlagID", System.Type.GetType("System.Int32"))
            myAQs.Columns.Add(myPreviousQAFlagID)

            ' When ResponseID is 0 or less, the table keeps only assessment data with empty
            ' response columns, apart from SampleNo.
            If ResponseID > 0 Then

                ' Populate Cur
                PopulateResponses(myAQs, intDayNo)

                ' Populate Prev
                If Not IsNull(GetPreviousSampleNo(intDayNo)) Then
                    ' Get responses from a different Sample No
                    Dim mySampleCommand As New System.Data.SqlClient.SqlCommand
                    ' The sample number passed here comes from a second call to
                    ' GetPreviousSampleNo, a separate query from the one checked just above.
                    mySampleCommand.Connection = myDB.cnn
                    mySampleCommand.CommandType = CommandType.StoredProcedure
                    mySampleCommand.CommandText = "QRY_ResponseQuestion_List"
                    mySampleCommand.Parameters.AddWithValue("@ResponseID", ResponseID)
                    mySampleCommand.Parameters.AddWithValue("@SampleNo", GetPreviousSampleNo(intDayNo))

                    Dim mySampleTable As DataTable
                    mySampleTable = OpenDataTable(mySampleCommand)

                    ' Previous answers are taken from Response_Text whatever the question's data
                    ' type, unlike the typed Response column, and only the first question row with
                    ' a matching AssessmentQuestionID is filled.
                    For Each sampleRow As DataRow In mySampleTable.Rows
                        Dim newRows() As DataRow
                        newRows = myAQs.Select("AssessmentQuestionID = " & sampleRow("AssessmentQuestionID"))
                        If newRows.Length > 0 Then
                            newRows(0)("Previous_Response") = sampleRow("Response_Text")
                            newRows(0)("Previous_QAFlagID") = sampleRow("Recommended_QAFlagID")
                        End If
                    Next

                End If
            End If

            ' Add Sample No
            For Each myRow As DataRow In myAQs.Rows
                ' Every row gets intDayNo as SampleNo, including rows with no saved answer and
                ' tables built without a ResponseID.
                myRow("SampleNo") = intDayNo
            Next

            ' AcceptChanges marks all the loaded values as unchanged, so only edits made after
            ' loading show up as modified rows.
            myAQs.AcceptChanges()

        Catch ex As Exception
            ' The log entry is tagged "clsResponse GetAssessmentQuestions", so search for that
            ' text when tracing errors from this method.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetAssessmentQuestions", eErrorLevel.High)
        End Try

        Return myAQs

    End Function

    ''' <summary>
    ''' Returns the comment-list command unexecuted, with its connection and parameter set, leaving
    ''' execution and disposal to the caller. Returns Nothing if building it throws.
    ''' </summary>
    Public Function GetQuestionCommentsCommand(ByVal assessmentQuestionId As Integer) As SqlClient.SqlCommand
        Dim quesComCommand As SqlClient.SqlCommand = Nothing

        Try
            Dim mycommand As New SqlClient.SqlCommand
            mycommand.Connection = myDB.cnn
            mycommand.CommandType = CommandType.StoredProcedure
            mycommand.CommandText = "QRY_AssessmentQuestion_CommentCombo"

            mycommand.Parameters.AddWithValue("@AssessmentQuestionID", assessmentQuestionId)
            quesComCommand = mycommand

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetQuestionCommentsCommand", eErrorLevel.High)
        End Try

        Return quesComCommand

    End Function

    ''' <summary>
    ''' Looks up the worst QA flag from the supplier's and stock code's earlier checks within a
    ''' configured number of days before CurrentDate. A duration setting of 0, or a supplier or
    ''' stock code ID of 0, gives Unknown without running the query.
    ''' </summary>
    Public Function GetPreviousWorstQAFlag(ByVal supplierId As Integer, ByVal stockCodeId As Integer) As eQAFlag
        Dim qaFlag As eQAFlag

        Try
            Dim myConfig As New clsConfig
            Dim previousBadCheckDuration As Integer = myConfig.GetIntegerSetting(clsConfig.eOptionID.PreviousBadCheckDuration)

            If previousBadCheckDuration = 0 Then
                qaFlag = eQAFlag.Unknown
            Else
                If supplierId = 0 Or stockCodeId = 0 Then
                    qaFlag = eQAFlag.Unknown
                Else

                    ' The window is counted back from CurrentDate; for example, a duration of 30
                    ' sets @DateFrom to CurrentDate minus 30 days.
                    Dim dateFrom As Date = CurrentDate.AddDays(-previousBadCheckDuration)
                    Using cmd As New SqlClient.SqlCommand("QRY_HeaderLookup_PreviousBadCheckQAFlag", myDb.cnn)
                        cmd.CommandType = CommandType.StoredProcedure
                        cmd.Parameters.AddWithValue("@SupplierID", supplierId)
                        cmd.Parameters.AddWithValue("@StockCodeID", stockCodeId)
                        cmd.Parameters.AddWithValue("@DateFrom", dateFrom)
                        ' Whatever NullToZero yields for an empty result is cast straight to
                        ' eQAFlag. The value is returned from inside the Using block, so the
                        ' command is disposed on the way out.
                        qaFlag = CType(NullToZero(cmd.ExecuteScalar), eQAFlag)
                        Return qaFlag
                    End Using
                End If
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetPreviousWorstQAFlag", eErrorLevel.Medium)
        End Try

        ' Reached only when no query ran or the query threw; either way the result is Unknown.
        qaFlag = eQAFlag.Unknown
        Return qaFlag

    End Function

    ''' <summary>
    ''' Asks for the sample number that comes before intCurrentSampleNo on this response. Returns
    ''' the raw scalar: Nothing when no row comes back, DBNull when the value is null. There is no
    ''' Try, so errors reach the caller.
    ''' </summary>
    Public Function GetPreviousSampleNo(ByVal intCurrentSampleNo As Integer) As Object

        ' ExecuteScalar needs myDB.cnn to be open already; this method does not open it.
        Dim mycommand As New SqlClient.SqlCommand
        mycommand.Connection = myDB.cnn
        mycommand.CommandType = CommandType.StoredProcedure
        mycommand.CommandText = "QRY_ResponseQuestion_PreviousSampleNo"

        mycommand.Parameters.AddWithValue("@ResponseID", ResponseID)
        mycommand.Parameters.AddWithValue("@SampleNo", intCurrentSampleNo)

        Return mycommand.ExecuteScalar()

    End Function

    Private Sub PopulateResponses(ByVal assessments As DataTable, Optional ByVal sampleNo As Integer = -999)

        Try

            ' Get a list of responses
            Dim myResponses As DataTable
            Dim mycommand As New SqlClient.SqlCommand

            With mycommand
                .Connection = myDB.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_ResponseQuestion_List"

                .Parameters.AddWithValue("@ResponseID", ResponseID)

                If sampleNo > -999 Then
                    ' Get specific response for a particular Sample No 
                    .Parameters.AddWithValue("@SampleNo", sampleNo)
                End If

            End With

            myResponses = OpenDataTable(mycommand)

            ' Loop thru responses
            Dim myResp As DataRow
            Dim myRows() As DataRow

            For Each myResp In myResponses.Rows
                ' Find matching row in Assessment table
                myRows = assessments.Select("AssessmentQuestionID = " & myResp("AssessmentQuestionID"))
                If myRows.Length > 0 Then

                    myRows(0)("ResponseQuestionID") = myResp("ResponseQuestionID")

                    ' A type of 0 or less matches no case below, leaving Response unset while
                    ' ResponseText, Score and the rest are still copied.
                    Dim intDataTypeID As Integer = CInt(NullToZero(myRows(0)("DataTypeID")))

                    ' If there is a data lookup, use its datatype
                    If (intDataTypeID = 9 Or intDataTypeID = 10) AndAlso assessments.Columns.Contains("DataLookupDataTypeID") AndAlso NullToZero(myRows(0)("DataLookupDataTypeID")) > 0 Then
                        intDataTypeID = CInt(NullToZero(myRows(0)("DataLookupDataTypeID")))
                    End If

                    ' Cases are tested in order, so Case Is > 0 catches only the positive types
                    ' not listed above, such as 1 or 6, and stores the text answer.
                    Select Case intDataTypeID
                        Case 2
                            ' Yes/No - Store DB Response as Integer
                            If Not IsNull(myResp("Response_Boolean")) Then
                                ' Reached only for a non-null Response_Boolean; a null one leaves
                                ' Response empty rather than 0.
                                If myResp("Response_Boolean") = True Then
                                    myRows(0)("Response") = 1
                                Else
                                    myRows(0)("Response") = 0
                                End If
                            End If
                        Case 3, 4, 5
                            ' Date
                            myRows(0)("Response") = myResp("Response_Date")
                        Case 7, 8
                            ' Numeric
                            myRows(0)("Response") = myResp("Response_Numeric")
                        Case 9, 10
                            ' Query SourceID
                            myRows(0)("Response") = myResp("Response_SourceID")
                        Case Is > 0
                            myRows(0)("Response") = myResp("Response_Text")
                    End Select

                    ' These columns are copied for every matched row whatever its type, so
                    ' ResponseText keeps the raw text answer even when Response holds a date,
                    ' number or ID.
                    myRows(0)("ResponseText") = myResp("Response_Text")
                    myRows(0)("Score") = myResp("Score")
                    myRows(0)("Recommended_QAFlagID") = myResp("Recommended_QAFlagID")
                    myRows(0)("QuestionComment") = myResp("QuestionComments")

                End If
            Next

            ' Marks the caller's table as unchanged after the overlay, so loaded answers are not
            ' seen as edits.
            assessments.AcceptChanges()

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse PopulateResponses", eErrorLevel.Medium)
        End Try

    End Sub

    ''' <summary>
    ''' Fills assessment rows from the current user's earlier checks, found by _userId. The
    ''' procedure returns several tables. Table 0 overwrites the matched rows outright, and each
    ''' later table fills only rows whose Response is still null, so earlier tables take precedence
    ''' over later ones. OverallComment is written, so the table must have that column; without it
    ''' the exception is logged and rows stay as filled so far.
    ''' </summary>
    Private Sub PopulateRepeatCheck(ByVal assessments As DataTable)

        ' Retrieve repeat check responses into the assessment
        Try

            Dim myCommand As New SqlClient.SqlCommand
            myCommand.Connection = myDB.cnn
            myCommand.CommandType = CommandType.StoredProcedure
            myCommand.CommandText = "QRY_ResponseQuestion_RepeatList"
            myCommand.Parameters.AddWithValue("@UserID", _userId)

            Dim myResults As DataSet
            myResults = OpenDataSet(myCommand)

            Dim dp As Integer = CInt(NullToZero(_myConfig.GetSetting(clsConfig.eOptionID.DecimalPlaces)))

            Dim myRepeatResponses As DataTable
            Dim myResp As DataRow
            Dim myRows() As DataRow
            Dim t As Integer

            For t = 0 To myResults.Tables.Count - 1

                myRepeatResponses = myResults.Tables(t)

                For Each myResp In myRepeatResponses.Rows

                    myRows = assessments.Select("AssessmentQuestionID = " & myResp("AssessmentQuestionID"))

                    If myRows.Length > 0 Then
                        If t = 0 Then
                            If Not IsNull(myResp("Response_Numeric")) Then
                                ' Table 0 ignores any value already in the row. A numeric answer
                                ' is rounded to a whole number and written to both columns: 12.7
                                ' becomes 13, and under Math.Round's default round-to-even rule
                                ' 2.5 becomes 2.
                                myRows(0)("Response") = Math.Round(myResp("Response_Numeric"), 0)
                                myRows(0)("ResponseText") = Math.Round(myResp("Response_Numeric"), 0)
                            Else
                                ' No numeric answer, so store the value typed by the question's data type
                                Select Case NullToZero(myRows(0)("DataTypeID"))
                                    ' There is no Case 7, 8 here, so numeric types fall to Case Is
                                    ' > 0 and take Response_Text. The type is the question's own,
                                    ' with no lookup override as in PopulateResponses.
                                    Case 2
                                        ' Yes/No - Store DB Response as Integer
                                        If Not IsNull(myResp("Response_Boolean")) Then
                                            If myResp("Response_Boolean") = True Then
                                                myRows(0)("Response") = 1
                                            Else
                                                myRows(0)("Response") = 0
                                            End If
                                        End If
                                    Case 3, 4, 5
                                        ' Date
                                        myRows(0)("Response") = myResp("Response_Date")
                                    Case 9, 10
                                        ' Query SourceID
                                        myRows(0)("Response") = myResp("Response_SourceID")
                                    Case Is > 0
                                        myRows(0)("Response") = myResp("Response_Text")
                                End Select
                                myRows(0)("ResponseText") = myResp("Response_Text")
                            End If
                            ' Score, flag and OverallComment are copied whether or not an answer
                            ' was found, while QuestionComment is not set from table 0.
                            myRows(0)("Score") = myResp("Score")
                            myRows(0)("Recommended_QAFlagID") = myResp("Recommended_QAFlagID")
                            myRows(0)("OverallComment") = myResp("Comments")
                        Else
                            ' Older checks - just retrieve responses where haven't had a more recent response for this particular question
                            If IsNull(myRows(0)("Response")) Then
                                ' Only rows still null after table 0 and any earlier older table
                                ' are filled, so the first table with an answer wins. A row left
                                ' null, such as a Yes/No with a null Response_Boolean, can still
                                ' be filled by a later table.
                                Select Case NullToZero(myRows(0)("DataTypeID"))
                                    Case 2
                                        ' Yes/No - Store DB Response as Integer
                                        If Not IsNull(myResp("Response_Boolean")) Then
                                            If myResp("Response_Boolean") = True Then
                                                myRows(0)("Response") = 1
                                            Else
                                                myRows(0)("Response") = 0
                                            End If
                                        End If
                                    Case 3, 4, 5
                                        ' Date
                                        myRows(0)("Response") = myResp("Response_Date")
                                    Case 7, 8
                                        ' Numeric
                                        myRows(0)("Response") = myResp("Response_Numeric")
                                    Case 9, 10
                                        ' Query SourceID
                                        myRows(0)("Response") = myResp("Response_SourceID")
                                    Case Is > 0
                                        myRows(0)("Response") = myResp("Response_Text")
                                End Select
                                ' Unlike table 0, older tables also supply QuestionComment.
                                myRows(0)("ResponseText") = myResp("Response_Text")
                                myRows(0)("Score") = myResp("Score")
                                myRows(0)("Recommended_QAFlagID") = myResp("Recommended_QAFlagID")
                                myRows(0)("QuestionComment") = myResp("QuestionComments")
                                myRows(0)("OverallComment") = myResp("Comments")
                            End If
                        End If
                    End If

                Next

            Next

            ' Marks the repeat-check values as unchanged, as PopulateResponses does.
            assessments.AcceptChanges()

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse PopulateRepeatCheck", eErrorLevel.Medium)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the assessment's display mode as a scalar. The starting value of 1 survives only when
    ''' the query throws, since a null result goes through NullToZero instead.
    ''' </summary>
    Public Function GetAssessment_DisplayMode() As Integer
        Dim myDisplayMode As Integer = 1

        Try
            Dim myCommand As New SqlClient.SqlCommand

            myCommand.Connection = myDB.cnn
            myCommand.CommandType = CommandType.StoredProcedure
            myCommand.CommandText = "QRY_Assessment_GetAssessmentDisplay"

            myCommand.Parameters.AddWithValue("@AssessmentID", AssessmentID)
            myDisplayMode = CType(NullToZero(myCommand.ExecuteScalar()), Integer)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetAssessment_DisplayMode", eErrorLevel.Low)
        End Try

        Return myDisplayMode

    End Function

    ''' <summary>
    ''' Returns Nothing when the query throws, so callers must check before use.
    ''' </summary>
    Public Function GetAssessmentConstraints() As DataTable

        ' Return list of constraints for this AssessmentID

        Dim myConstraints As DataTable = Nothing

        Try

            Dim myCommand As New SqlClient.SqlCommand
            myCommand.Connection = myDB.cnn
            myCommand.CommandType = CommandType.StoredProcedure
            myCommand.CommandText = "QRY_AssessmentConstraint_List"

            myCommand.Parameters.AddWithValue("@AssessmentID", AssessmentID)
            myConstraints = OpenDataTable(myCommand)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetAssessmentConstraints", eErrorLevel.High)
        End Try

        Return myConstraints

    End Function

    ''' <summary>
    ''' Keyed on AssessmentID like GetAssessmentConstraints, and likewise returns Nothing when the
    ''' query throws.
    ''' </summary>
    Public Function GetAssessmentQuestionConstraints() As DataTable

        ' Return list of question constraints for this AssessmentID

        Dim myConstraints As DataTable = Nothing

        Try

            Dim myCommand As New SqlClient.SqlCommand
            myCommand.Connection = myDB.cnn
            myCommand.CommandType = CommandType.StoredProcedure
            myCommand.CommandText = "QRY_AssessmentQuestionConstraint_List"

            myCommand.Parameters.AddWithValue("@AssessmentID", AssessmentID)
            myConstraints = OpenDataTable(myCommand)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetAssessmentQuestionConstraints", eErrorLevel.High)
        End Try

        Return myConstraints

    End Function

    ''' <summary>
    ''' Uses the current ResponseID without checking that it is positive, unlike the question and
    ''' footer loaders. Returns Nothing when the query throws.
    ''' </summary>
    Public Function GetResponseQuestionSamples() As DataTable

        ' Return list of question samples for this ResponseID

        Dim myResponses As DataTable = Nothing

        Try

            Dim myCommand As New SqlClient.SqlCommand
            myCommand.Connection = myDB.cnn
            myCommand.CommandType = CommandType.StoredProcedure
            myCommand.CommandText = "QRY_ResponseQuestionSample_ResponseList"

            myCommand.Parameters.AddWithValue("@ResponseID", ResponseID)
            myResponses = OpenDataTable(myCommand)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetResponseQuestionSamples", eErrorLevel.High)
        End Try

        Return myResponses

    End Function

    ''' <summary>
    ''' Builds one guidance table from the guidance procedure's two result tables, ordered by the
    ''' DisplayQuestionGuidanceFirst setting, then folds ShortGuidance into GuidanceString. Returns
    ''' Nothing on failure, or a partly built table if an error comes after the merge.
    ''' </summary>
    Public Function GetAssessmentQuestion_Guidance(ByVal assessmentQuestionId As Integer) As DataTable

        ' Return guidance for this AssessmentQuestionID

        Dim myGuidance As DataTable = Nothing

        Try

            Dim myCommand As New SqlClient.SqlCommand
            myCommand.Connection = myDB.cnn
            myCommand.CommandType = CommandType.StoredProcedure
            myCommand.CommandText = "QRY_AssessmentQuestion_GetGuidance"

            myCommand.Parameters.AddWithValue("@AssessmentQuestionID", assessmentQuestionId)

            Dim myResults As DataSet
            myResults = OpenDataSet(myCommand)

            ' Combine both returned tables into myGuidance, in the configured order
            If _myConfig.GetSetting(clsConfig.eOptionID.DisplayQuestionGuidanceFirst) = 1 Then

                ' Second table goes first
                If myResults.Tables(1).Rows.Count > 0 Then
                    myGuidance = myResults.Tables(1)
                End If

                ' First table goes second
                If myGuidance Is Nothing Then
                    myGuidance = myResults.Tables(0)
                ElseIf myResults.Tables.Count > 0 AndAlso myResults.Tables(0).Rows.Count > 0 Then
                    myGuidance.Merge(myResults.Tables(0))
                End If

            Else
                ' First table goes first
                myGuidance = myResults.Tables(0)
                ' Otherwise table 0 is the base and table 1 is appended when it has rows. Both
                ' branches expect the procedure to return at least two tables.
                If myResults.Tables.Count > 0 AndAlso myResults.Tables(1).Rows.Count > 0 Then
                    myGuidance.Merge(myResults.Tables(1))
                End If

            End If

            ' ShortGuidance goes on its own line above GuidanceString. For example, "Check seal"
            ' and "Inspect edges" become "Check seal", a line break, then "Inspect edges". Rows
            ' with a null ShortGuidance are left as they are.
            For Each row As DataRow In myGuidance.Rows

                If Not IsNull(row("ShortGuidance")) Then

                    ' Put the short guidance on its own line above the guidance, if guidance exists
                    If Not IsNull(row("GuidanceString")) Then
                        row("GuidanceString") = row("ShortGuidance") + vbNewLine + row("GuidanceString")

                    Else
                        ' No GuidanceString, just use ShortGuidance
                        row("GuidanceString") = row("ShortGuidance")

                    End If
                End If

                ' Accepting each row keeps the rewritten GuidanceString from showing as a pending
                ' change.
                row.AcceptChanges()

            Next

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetAssessmentQuestion_Guidance", eErrorLevel.High)
        End Try

        Return myGuidance

    End Function

    ''' <summary>
    ''' Loads the footer fields for the assessment type, keyed on AssessmentTypeID rather than
    ''' AssessmentID, and adds ResponseFooterID, Response and ResponseText. When ResponseID is
    ''' positive, saved footer answers are copied in by AssessmentFooterID. As with the questions,
    ''' Response takes the default String type.
    ''' </summary>
    Public Function GetAssessmentFooter() As DataTable

        Dim myFooters As DataTable = Nothing

        Try

            ' Get a list of AssessmentFooters for this AssessmentTypeID
            Dim myResults As DataTable
            Dim mycommand As New SqlClient.SqlCommand

            mycommand.Connection = myDB.cnn
            mycommand.CommandType = CommandType.StoredProcedure
            mycommand.CommandText = "QRY_AssessmentFooter_List"
            mycommand.Parameters.AddWithValue("@AssessmentTypeID", AssessmentTypeID)
            myFooters = OpenDataTable(mycommand)

            ' Expand to include ResponseFooter fields
            Dim myResponseFooterID As New DataColumn("ResponseFooterID", System.Type.GetType("System.Int32"))
            myFooters.Columns.Add(myResponseFooterID)

            Dim myResponse As New DataColumn("Response")
            myFooters.Columns.Add(myResponse)

            Dim myResponseText As New DataColumn("ResponseText", System.Type.GetType("System.String"))
            myFooters.Columns.Add(myResponseText)

            ' If there is a ResponseID, populate from database
            If ResponseID > 0 Then

                ' Get a list of responses
                mycommand = New SqlClient.SqlCommand
                mycommand.Connection = myDB.cnn
                mycommand.CommandType = CommandType.StoredProcedure
                mycommand.CommandText = "QRY_ResponseFooter_List"
                mycommand.Parameters.AddWithValue("@ResponseID", ResponseID)
                myResults = OpenDataTable(mycommand)

                ' Loop thru responses
                Dim myResp As DataRow
                Dim myRows() As DataRow

                For Each myResp In myResults.Rows
                    ' Find matching row in Footer table
                    myRows = myFooters.Select("AssessmentFooterID = " & myResp("AssessmentFooterID"))
                    If myRows.Length > 0 Then

                        myRows(0)("ResponseFooterID") = myResp("ResponseFooterID")

                        ' Set typed Response column
                        Dim intDataTypeID As Integer = myRows(0)("DataTypeID")

                        ' If there is a data lookup, override the datatype
                        If Not IsNull(myRows(0)("Lookup_DataTypeID")) Then
                            ' Any non-null Lookup_DataTypeID overrides the type, not just types 9
                            ' and 10 as in PopulateResponses.
                            intDataTypeID = CType(myRows(0)("Lookup_DataTypeID"), Integer)
                        End If

                        Select Case intDataTypeID

                            Case 2
                                ' Yes/No - Store DB Response as Integer
                                If Not IsNull(myResp("Footer_Boolean")) Then
                                    If myResp("Footer_Boolean") = True Then
                                        myRows(0)("Response") = 1
                                    Else
                                        myRows(0)("Response") = 0
                                    End If
                                End If
                            Case 3, 4, 5
                                ' Date
                                myRows(0)("Response") = myResp("Footer_Date")
                            Case 7, 8
                                ' Numeric
                                myRows(0)("Response") = myResp("Footer_Numeric")
                            Case 9, 10
                                ' Query SourceID
                                myRows(0)("Response") = myResp("Footer_SourceID")
                            ' Case Else also takes types 0 and below, so every matched footer gets
                            ' a Response, unlike the question loader.
                            Case Else
                                myRows(0)("Response") = myResp("Footer_Text")
                        End Select

                        myRows(0)("ResponseText") = myResp("Footer_Text")

                    End If
                Next

                ' AcceptChanges runs only when responses were loaded; without a ResponseID, the
                ' table comes back as loaded plus the empty columns.
                myFooters.AcceptChanges()

            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetAssessmentFooter", eErrorLevel.High)

        End Try

        Return myFooters

    End Function

    ''' <summary>
    ''' Returns the multi-entry footer rows for ResponseID as the procedure lists them, without
    ''' merging them into the footer table. Returns Nothing on failure.
    ''' </summary>
    Public Function GetResponseFooterMultiple() As DataTable
        Dim myFooters As DataTable = Nothing

        Try
            Dim myCommand As New SqlClient.SqlCommand
            myCommand.Connection = myDB.cnn
            myCommand.CommandType = CommandType.StoredProcedure
            myCommand.CommandText = "QRY_ResponseFooterMulti_ResponseList"
            myCommand.Parameters.AddWithValue("@ResponseID", ResponseID)
            myFooters = OpenDataTable(myCommand)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetResponseFooterMultiple", eErrorLevel.High)
        End Try

        Return myFooters
    End Function

End Class

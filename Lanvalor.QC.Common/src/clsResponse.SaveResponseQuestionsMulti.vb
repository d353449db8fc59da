' Saves the answers of a multi-check assessment through the SAVE_ResponseQuestion stored
' procedure. multiChecks holds one row per question, with a set of columns for each child check
' suffixed _1, _2 and so on; these are first flattened into one row per child check and question,
' and each row is saved under its child's ResponseID. Each save returns a ResponseQuestionID. That
' id is kept in _responseQuestionsIds under the key "postfix,questionID", so a later save of the
' same pair passes the existing id, and it is also written into the matching sample and corrective
' action rows. Summary values are then saved against the parent ResponseID under postfix 0. The
' samples are saved last, once they carry their ids.
Imports System.Linq
Imports Lanvalor.QC.Common.Enumerators

Imports DocumentFormat.OpenXml.Math

Partial Public Class clsResponse

#Region "Class Level Properties"
#End Region


    ''' <summary>
    ''' Returns True only when every question save, summary save and the sample save complete.
    ''' multiChecks must hold Response_j, Response_Text_j, Comments_j, Score_j and QAFlagID_j
    ''' columns for every j up to noOfChildChecks; a missing column throws, the error is logged and
    ''' False is returned. With noOfChildChecks of 0 or less, only the summaries and samples are
    ''' saved.
    ''' </summary>
    Public Function SaveResponseQuestions_Multi(multiChecks As DataTable, samples As DataTable, correctiveActions As DataTable, noOfChildChecks As Integer) As Boolean
        Dim bolReturn = False

        '9277
        Dim intDecimalPlaces As Integer = NullToZero(_myConfig.GetSetting(clsConfig.eOptionID.DecimalPlaces))

        ' intDecimalPlaces above is 0 when the setting is empty, so every FormatNumber call below
        ' would then round to whole numbers, e.g. "3.4" becomes "3".
        Try
            ' Column order matters here. The parameter loop walks these columns in the order they
            ' are added, so DataTypeID is handled before Response and can set @Response_Text
            ' first.
            Dim dtQuestions As New DataTable
            With dtQuestions
                .Columns.Add("Postfix", GetType(Integer))
                .Columns.Add("AssessmentQuestionID", GetType(Integer))
                .Columns.Add("DataTypeID", GetType(Integer))
                .Columns.Add("Lookup_DataTypeID", GetType(Integer))
                .Columns.Add("Response")
                .Columns.Add("ResponseText", GetType(String))
                .Columns.Add("QuestionComment", GetType(String))
                .Columns.Add("Score", GetType(Single))
                .Columns.Add("RecommendedQAFlagID", GetType(Integer))
            End With
            Dim drQuestion As DataRow
            Dim ResponseQuestionID As Integer

            ' Rows come out grouped by child check: every question for postfix 1, then every
            ' question for postfix 2, and so on. For example, 3 child checks and 2 question rows
            ' give 6 rows, while rows from any other DataSource are skipped.
            For j As Integer = 1 To noOfChildChecks
                For Each row In multiChecks.Rows
                    If row("DataSource") = "QMS_AssessmentQuestion" Then

                        drQuestion = dtQuestions.NewRow()

                        drQuestion("Postfix") = j
                        drQuestion("AssessmentQuestionID") = row("AssessmentSourceID")


                        drQuestion("DataTypeID") = row("DataTypeID")
                        drQuestion("Lookup_DataTypeID") = row("Lookup_DataTypeID")
                        drQuestion("Response") = row("Response_" & CStr(j))
                        drQuestion("ResponseText") = row("Response_Text_" & CStr(j))
                        drQuestion("QuestionComment") = row("Comments_" & CStr(j))
                        drQuestion("Score") = row("Score_" & CStr(j))
                        drQuestion("RecommendedQAFlagID") = row("QAFlagID_" & CStr(j))

                        dtQuestions.Rows.Add(drQuestion)
                    End If
                Next
            Next

            'Create a command object used to save the data
            Dim cmdSaveResponseQuestion = New SqlClient.SqlCommand
            cmdSaveResponseQuestion.Connection = myDb.cnn
            cmdSaveResponseQuestion.CommandType = CommandType.StoredProcedure
            cmdSaveResponseQuestion.CommandText = "SAVE_ResponseQuestion"

            'Get the list of parameters for the command

            'NOTE: This should only be done once for the command
            '   and before parameter values are assigned to the command
            '   this is so the parameters collection will be empty
            '   and can be refreshed
            'DO NOT re-call DeriveParameters for this command
            '   unless the parameters procedure has been changed.
            DataFunctions.DeriveParameters(cmdSaveResponseQuestion)
            '---------------------------------------------------------

            For Each drNew As DataRow In dtQuestions.Rows

                ' One command and one parameter collection serve every row, so they are reset
                ' before each save. The Is Nothing checks below rely on values set for an earlier
                ' row not carrying over.
                DataFunctions.Reset(cmdSaveResponseQuestion.Parameters)

                If _responseQuestionsIds IsNot Nothing Then
                    ' A key with no stored id yields 0 through ElementAtOrDefault. For example,
                    ' postfix 2 with question 57 looks up "2,57".
                    ResponseQuestionID = (From x In _responseQuestionsIds
                                          Where x.Key = drNew("Postfix") & "," & drNew("AssessmentQuestionID")
                                          Select x.Value).ElementAtOrDefault(0)
                    cmdSaveResponseQuestion.Parameters("@ResponseQuestionID").Value = ResponseQuestionID
                End If
                ' When _responseQuestionsIds is Nothing the id is never set above, so 0 is passed
                ' instead.
                If cmdSaveResponseQuestion.Parameters("@ResponseQuestionID").Value Is Nothing Then
                    cmdSaveResponseQuestion.Parameters("@ResponseQuestionID").Value = 0
                End If

                ' ChildChecks pairs a postfix with that child's ResponseID, and the first match
                ' wins. With no match, @ResponseID keeps its reset value.
                For Each ch In ChildChecks
                    If ch.Key = drNew("Postfix") Then
                        cmdSaveResponseQuestion.Parameters("@ResponseID").Value = ch.Value
                        Exit For
                    End If
                Next
                cmdSaveResponseQuestion.Parameters("@UserID").Value = _userId

                For Each c As DataColumn In dtQuestions.Columns
                    Select Case c.ColumnName

                        Case "DataTypeID"        'Only set Response_Numeric
                            ' Lookup_DataTypeID, when present, overrides DataTypeID. For example,
                            ' DataTypeID 9 with a Lookup_DataTypeID of 7 is saved as a whole
                            ' number.
                            Dim intDataTypeID As Integer = NullToZero(drNew.Item("DataTypeID"))
                            If IsNull(drNew.Item("Lookup_DataTypeID")) = False Then
                                intDataTypeID = drNew.Item("Lookup_DataTypeID")
                            End If

                            Select Case intDataTypeID
                                Case 2 'Yes/No
                                    ' Any numeric response goes through CBool, so "0" saves False
                                    ' and "1" or "-1" saves True. A non-numeric response saves
                                    ' null.
                                    If IsNumeric(drNew.Item("Response")) Then
                                        cmdSaveResponseQuestion.Parameters("@Response_Boolean").Value = CBool(drNew.Item("Response"))
                                    Else
                                        cmdSaveResponseQuestion.Parameters("@Response_Boolean").Value = DBNull.Value
                                    End If

                                Case 3, 4, 5 'Date, Months or Years
                                    If IsDate(drNew.Item("ResponseText")) Then
                                        cmdSaveResponseQuestion.Parameters("@Response_Date").Value = CDate(drNew.Item("ResponseText"))
                                    Else
                                        cmdSaveResponseQuestion.Parameters("@Response_Date").Value = DBNull.Value
                                    End If

                                Case 7, 8 'Numeric/Numeric (2 DP)
                                    If IsNull(drNew.Item("ResponseText")) = False Then
                                        If IsNumeric(drNew.Item("ResponseText")) Then
                                            Dim NumericValue = drNew.Item("ResponseText")
                                            ' For type 8, the text is formatted to the configured
                                            ' places, e.g. "12.5" with 2 places becomes "12.50",
                                            ' while @Response_Numeric gets the unformatted value.
                                            ' For type 7, CInt rounds halves to even, so "3.7"
                                            ' becomes 4 and "2.5" becomes 2, and that integer goes
                                            ' to both parameters.
                                            If intDataTypeID <> 7 Then
                                                cmdSaveResponseQuestion.Parameters("@Response_Text").Value = FormatNumber(drNew.Item("ResponseText"), intDecimalPlaces, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                                            Else
                                                NumericValue = CInt(NumericValue)
                                                cmdSaveResponseQuestion.Parameters("@Response_Text").Value = NumericValue
                                            End If
                                            cmdSaveResponseQuestion.Parameters("@Response_Numeric").Value = NumericValue
                                        Else
                                            cmdSaveResponseQuestion.Parameters("@Response_Numeric").Value = DBNull.Value
                                        End If
                                    Else
                                        ' A null text is passed on as the numeric value, and
                                        ' @Response_Text is left for the Response case below.
                                        cmdSaveResponseQuestion.Parameters("@Response_Numeric").Value = drNew.Item("ResponseText")
                                    End If

                                Case 9, 10 'Source/Multi-Select Source
                                    Dim intResponse As Integer
                                    ' The source id is read from Response only when the type did
                                    ' not come from Lookup_DataTypeID and Response parses as an
                                    ' integer; otherwise it is saved as null. The text is always
                                    ' passed as well.
                                    If Integer.TryParse(ConvString(NullToZero(drNew.Item("Response"))), intResponse) And IsNull(drNew.Item("Lookup_DataTypeID")) Then
                                        cmdSaveResponseQuestion.Parameters("@Response_SourceID").Value = intResponse
                                    Else
                                        cmdSaveResponseQuestion.Parameters("@Response_SourceID").Value = DBNull.Value
                                    End If
                                    cmdSaveResponseQuestion.Parameters("@Response_Text").Value = drNew.Item("ResponseText")

                                ' Every other positive type saves the text unchanged. A type of 0
                                ' or below sets nothing here, which leaves the text to the
                                ' Response case.
                                Case Is > 0   'Text, String
                                    cmdSaveResponseQuestion.Parameters("@Response_Text").Value = drNew.Item("ResponseText")
                            End Select

                        Case "Response"             'All other DataTypeIDs all save value into Response_Text
                            ' This fills @Response_Text only when the DataTypeID case left it
                            ' unset: types 2 to 5, types 7 and 8 with null or non-numeric text,
                            ' and types of 0 or below. Numeric text is formatted, e.g. "4" with 2
                            ' places becomes "4.00".
                            If cmdSaveResponseQuestion.Parameters("@Response_Text").Value Is Nothing Then
                                If IsNumeric(drNew.Item("ResponseText")) Then
                                    cmdSaveResponseQuestion.Parameters("@Response_Text").Value = FormatNumber(drNew.Item("ResponseText"), intDecimalPlaces, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                                Else
                                    cmdSaveResponseQuestion.Parameters("@Response_Text").Value = drNew.Item("ResponseText")
                                End If
                            End If
                        Case "AssessmentQuestionID"
                            cmdSaveResponseQuestion.Parameters("@AssessmentQuestionID").Value = drNew.Item("AssessmentQuestionID")
                        Case "Score"
                            ' A numeric score is formatted to the configured places. Anything
                            ' else, DBNull included, is passed as it is.
                            If IsDBNull(drNew.Item("Score")) = False AndAlso IsNumeric(drNew.Item("Score")) Then
                                cmdSaveResponseQuestion.Parameters("@Score").Value = FormatNumber(drNew.Item("Score"), intDecimalPlaces, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                            Else
                                cmdSaveResponseQuestion.Parameters("@Score").Value = drNew.Item("Score")
                            End If
                        Case "RecommendedQAFlagID"
                            cmdSaveResponseQuestion.Parameters("@Recommended_QAFlagID").Value = drNew.item("RecommendedQAFlagID")
                        Case "QuestionComment"
                            cmdSaveResponseQuestion.Parameters("@QuestionComment").Value = drNew.item("QuestionComment")
                    End Select
                Next

                ' The scalar result is taken as the saved ResponseQuestionID. A DBNull result
                ' makes CInt throw, which ends in the Catch block and a False return.
                Dim resetResponseQuestionID = CInt(cmdSaveResponseQuestion.ExecuteScalar())
                '172 & 172&
                'Generate unique key and Save response id for later use (this way, response question id will not be updated (response id remain constant)
                If _responseQuestionsIds IsNot Nothing Then
                    ' Contains compares key and value together, so a pair already held is not
                    ' added twice. The lookup above always takes the first value stored for a key.
                    Dim response As New KeyValuePair(Of String, Integer)(drNew("Postfix") & "," & drNew("AssessmentQuestionID"), resetResponseQuestionID)
                    If Not _responseQuestionsIds.Contains(response) Then
                        _responseQuestionsIds.Add(response)
                    End If
                End If


                ' Sample rows for this child postfix and question that still have no
                ' ResponseQuestionID receive the new id, while rows that already have one keep it.
                ' This has to happen before SaveResponseSamples runs at the end.
                If samples IsNot Nothing Then
                    If samples.Rows.Count > 0 Then
                        Dim question = drNew

                        Dim lookup = question.Item("Postfix")
                        Dim id = question.item("AssessmentQuestionID")
                        Dim questionSample = From QS In samples
                            Where QS("RecordIDPostfix") = lookup And QS("AssessmentQuestionID") = id
                        If questionSample IsNot Nothing Then
                            For Each rec In questionSample
                                If IsNull(rec("ResponseQuestionID")) Then
                                    rec("ResponseQuestionID") = resetResponseQuestionID
                                End If
                            Next
                        End If
                    End If
                End If
                '       If Corrective Actions are used then update the SourceObjectID with the saved ResposeQuestionID.
                '       The SourceObjectID for these Check level CA's will alwasy be the ResponseQuestionID.
                If correctiveActions IsNot Nothing Then
                    If correctiveActions.Rows.Count > 0 Then
                        ' Only rows that still lack a SourceObjectID are changed, so an action
                        ' linked by an earlier save keeps its object. The filter text is built
                        ' from the row's numeric ids.
                        Dim correctiveActionsCols = correctiveActions.Select("CASourceID = 2 AND SourceObjectID IS NULL AND AssessmentQuestionID = " & drNew.Item("AssessmentQuestionID") & " AND Postfix = " & drNew.item("Postfix"))
                        If correctiveActionsCols.Length > 0 Then
                            For Each corAction In correctiveActionsCols
                                corAction("SourceObjectID") = resetResponseQuestionID
                            Next
                        End If
                    End If
                End If
            Next

            'Now save responses
            For Each dr As DataRow In multiChecks.Rows
                ' This second pass saves one summary per question row that has a Summary. The keys
                ' use postfix 0, which the child loop never produces because it starts at 1, so
                ' summary ids cannot collide with child ids.
                If IsNull(dr("Summary")) = False And (dr("DataSource") = "QMS_AssessmentQuestion") Then
                    DataFunctions.Reset(cmdSaveResponseQuestion.Parameters)

                    '13418
                    If _responseQuestionsIds IsNot Nothing Then
                        ResponseQuestionID = (From x In _responseQuestionsIds
                                              Where x.Key = "0," & dr.Item("AssessmentSourceID")
                                              Select x.Value).ElementAtOrDefault(0)
                        cmdSaveResponseQuestion.Parameters("@ResponseQuestionID").Value = ResponseQuestionID
                    End If
                    If cmdSaveResponseQuestion.Parameters("@ResponseQuestionID").Value Is Nothing Then
                        cmdSaveResponseQuestion.Parameters("@ResponseQuestionID").Value = 0
                    End If

                    ' Summaries are saved under this response's own ResponseID, not under a
                    ' child's.
                    cmdSaveResponseQuestion.Parameters("@ResponseID").Value = ResponseID
                    cmdSaveResponseQuestion.Parameters("@AssessmentQuestionID").Value = dr("AssessmentSourceID")

                    cmdSaveResponseQuestion.Parameters("@UserID").Value = _userId
                    ' Summary_SourceID is passed for every data type, not only for source types.
                    cmdSaveResponseQuestion.Parameters("@Response_SourceID").Value = dr.Item("Summary_SourceID")

                    'SaveResponse
                    Dim DataTypeID As Object = dr("DataTypeID")

                    'summary field may be an integer or string
                    Select Case DataTypeID
                        ' The summary goes through Double and then Int32, so "7.5" saves 8 and
                        ' "6.5" saves 6, since Convert.ToInt32 rounds halves to even. A
                        ' non-numeric summary throws and fails the whole save.
                        Case Enumerators.DataType.NumericInteger
                            Dim IntegerValue As Integer
                            IntegerValue = Convert.ToInt32(Convert.ToDouble(dr.Item("Summary")))

                            cmdSaveResponseQuestion.Parameters("@Response_Numeric").Value = IntegerValue
                            cmdSaveResponseQuestion.Parameters("@Response_Text").Value = IntegerValue.ToString()
                        ' For decimal summaries, @Response_Numeric gets the full Double while
                        ' @Response_Text gets the value rounded to the configured places.
                        Case Enumerators.DataType.NumericDecimal
                            Dim DoubleValue As Double
                            DoubleValue = Convert.ToDouble(dr.Item("Summary"))

                            cmdSaveResponseQuestion.Parameters("@Response_Numeric").Value = DoubleValue
                            cmdSaveResponseQuestion.Parameters("@Response_Text").Value = FormatNumber(DoubleValue, intDecimalPlaces, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                        ' Any other type saves only the summary's string form, with no numeric
                        ' value.
                        Case Else
                            cmdSaveResponseQuestion.Parameters("@Response_Text").Value = dr.Item("Summary").ToString()
                    End Select
                    cmdSaveResponseQuestion.Parameters("@Score").Value = dr.item("Summary_Score")
                    cmdSaveResponseQuestion.Parameters("@Recommended_QAFlagID").Value = dr.item("Summary_QAFlagID")

                    ' The returned id is recorded under "0,questionID", so a later call updates
                    ' the same summary row instead of passing 0.
                    Dim ResponseQuestionIdCur = CInt(cmdSaveResponseQuestion.ExecuteScalar)
                    If _responseQuestionsIds IsNot Nothing Then
                        Dim response As New KeyValuePair(Of String, Integer)("0," & dr("AssessmentSourceID"), ResponseQuestionIdCur)
                        If Not _responseQuestionsIds.Contains(response) Then
                            _responseQuestionsIds.Add(response)
                        End If
                    End If
                End If
            Next

            '******************************************************************
            'Now save any sample data

            If samples IsNot Nothing Then
                ' Samples are saved only after both loops, because the first loop is what fills
                ' their ResponseQuestionID. A failed sample save returns False without logging
                ' anything here.
                If Not SaveResponseSamples(samples) Then Return False
            End If

            ' This is reached only after every question, summary and sample save has finished.
            bolReturn = True
        Catch ex As Exception
            'Call the general error handler
            ErrLog.WriteToErrLog(ex, "clsResponse SaveResponseQuestions_Multi", eErrorLevel.High, "", False, 0)
        End Try

        ' The result is False whenever an exception was caught and logged above.
        Return bolReturn
    End Function

End Class

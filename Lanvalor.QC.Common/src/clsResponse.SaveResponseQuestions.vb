' Saves a response's question answers, their samples and its footer values through stored
' procedures, one DataTable row at a time. For each row, a SqlCommand's parameters are reset and
' refilled from the row's columns. The row's Response value goes into a parameter picked by its
' data type, and the procedure's scalar result becomes the row's new key. That key is copied into
' child rows (samples, corrective actions, footer multiples) that don't have one yet, and samples
' and multiples are saved only after all their parents. ResponseID and _userId come from the
' instance; a non-positive key or any caught exception makes the function return False.
Imports System.Data.SqlClient

Partial Public Class clsResponse


#Region " Public Properties "

#End Region 'Public Properties 

#Region " Private Declares "

#End Region 'Private Declares

#Region " Save "

#Region " Responses "

    ''' <summary>
    ''' Sends every non-deleted question row to SAVE_ResponseQuestion, whether or not it changed,
    ''' and stamps the returned ID on the row. It then links matching samples and corrective actions
    ''' to that ID and finally saves the samples. True only if every question save returned a
    ''' positive ID and SaveResponseSamples succeeded.
    ''' </summary>
    Public Function SaveResponseQuestions(ByVal responseQuestions As DataTable, ByVal samples As DataTable, _
     ByVal correctiveActionsDataTable As DataTable) As Boolean

        Dim cmdSave As SqlCommand
        Dim result As Boolean = False
        ' Holds the procedure's scalar, implicitly converted to Integer; a null scalar becomes 0,
        ' and 0 or less is treated as failure.
        Dim responseQuestionID As Integer
        
        'A response will only be added if an assessment has not been added for the specific facility
        'If no assessment has been added and completion of an assessment is allowed when no  
        'assessment is recorded, then the detail procedure should not be invoked
        If responseQuestions Is Nothing And GetAllowCompletionWithNoAssessment(AssessmentTypeID) Then
            Return True
        End If

        ' When responseQuestions is Nothing but completion without an assessment isn't allowed,
        ' execution reaches the loop, which throws; the Catch logs it and False is returned.
        Try
            cmdSave = New SqlCommand
            cmdSave.Connection = myDb.cnn

            cmdSave.CommandType = CommandType.StoredProcedure
            cmdSave.CommandText = "SAVE_ResponseQuestion"

            ' Called once, before the loop, so the same parameter collection is reused for every
            ' row.
            DeriveParameters(cmdSave)

            For Each row As DataRow In responseQuestions.Rows
                If row.RowState = DataRowState.Deleted Then
                    Continue For
                End If

                ' Runs before each row's values are filled; the ResponseText branch later tests
                ' whether @Response_Text is still Nothing after this call.
                Reset(cmdSave.Parameters)

                cmdSave.Parameters("@ResponseID").Value = ResponseID
                cmdSave.Parameters("@UserID").Value = _userId
                For Each col As DataColumn In responseQuestions.Columns
                    Dim colName As String = col.ColumnName
                    Select Case colName
                        ' These columns are skipped so they never reach the Case Else copy; the
                        ' Response value itself reaches the procedure only through the DataTypeID
                        ' branch.
                        Case "DisplayWarning", "SortNumber", "Question", "ParentQuestionID", "DataLookupID"
                            'Do nothing, don't save
                        Case "CustomLookupID", "QuestionLevelID", "GuidanceID", "HasSamples", "ResponseRequired", "Response", "ShortGuidance"
                            'Do nothing, don't save
                        Case "ScoreCalculationID", "Sys_Question", "Hide", "Previous_Response", "Previous_QAFlagID", "ResponseFormula"
                            'Do nothing, don't save
                        Case "ScoreFormula", "QuestionLevel", "Sample_DataTypeID", "InstrumentID", "SampleSummaryID", "LookupAssessmentQuestionID", "LookupSampleSet"
                            'Do nothing, don't save
                        Case "OverallComment", "UpdateOverallQAFlag", "DataLookupDataTypeID"
                                'Do nothing, don't save
                        Case "DataSource", "Acceptable_Numeric_Min", "Acceptable_Numeric_Max", "CopyRepeatCheck"
                            'Do nothing, don't save
                        Case "DataTypeID"
                            ' Example: DataTypeID 9 with DataLookupDataTypeID 7 is handled as an
                            ' integer. If that column is missing or 0, the type stays 9 and the
                            ' raw response goes to @Response_SourceID.
                            Dim intdataTypeID As Integer = NullToZero(row("DataTypeID"))
                            If (intdataTypeID = 9 Or intdataTypeID = 10) AndAlso responseQuestions.Columns.Contains("DataLookupDataTypeID") AndAlso NullToZero(row("DataLookupDataTypeID")) > 0 Then
                                intdataTypeID = CInt(row("DataLookupDataTypeID"))
                            End If

                            Select Case intdataTypeID
                                Case 2
                                    ' Only numeric text counts, so "1" gives True and "0" gives
                                    ' False; anything non-numeric, including blank, stores DBNull.
                                    If IsNumeric(row("Response")) Then
                                        cmdSave.Parameters("@Response_Boolean").Value = CBool(row("Response"))
                                    Else
                                        cmdSave.Parameters("@Response_Boolean").Value = DBNull.Value
                                    End If
                                Case 3, 4, 5
                                    ' Types 3, 4 and 5 share @Response_Date; an unparseable value
                                    ' stores DBNull.
                                    If IsDate(row("Response")) Then
                                        cmdSave.Parameters("@Response_Date").Value = CDate(row("Response"))
                                    Else
                                        cmdSave.Parameters("@Response_Date").Value = DBNull.Value
                                    End If
                                Case 7, 8, 12 'Integer + Integer (combo) + Numeric
                                    If IsNumeric(row("Response")) Then
                                        Dim value As Object = row("Response")
                                        ' Example: "12.7" stores 12 as numeric and "12.7" as text;
                                        ' Math.Floor rounds down, so "-2.5" stores -3. Types 8 and
                                        ' 12 pass the value unchanged and leave @Response_Text
                                        ' unset.
                                        If intdataTypeID = 7 Then  'Integer - Don't write decimal values to numeric field
                                            value = Math.Floor(Decimal.Parse(value))
                                            cmdSave.Parameters("@Response_Text").Value = row("Response")
                                        End If
                                        cmdSave.Parameters("@Response_Numeric").Value = value
                                    Else
                                        cmdSave.Parameters("@Response_Numeric").Value = DBNull.Value
                                    End If
                                Case 9, 10  '9 - Single Select Combo Box - Obtain from text or sourceID dependent upon type of lookup
                                    ' The raw response is passed with no numeric check.
                                    cmdSave.Parameters("@Response_SourceID").Value = row("Response")
                                Case 1, 6  '1 - String (No Entry) or 6 - Large String (No Entry)
                                    cmdSave.Parameters("@Response_Text").Value = row("Response")
                                ' Any other type, such as 0 or 11, sets no response parameter,
                                ' which leaves ResponseText as the only source of @Response_Text.
                                Case Else

                            End Select
                        Case "ResponseText"
                            'Only supported for text fields.
                            Dim varDataTypeID As Single = NullToZero(row("DataTypeID"))
                            ' Uses the raw DataTypeID, not the lookup-remapped one, and reads the
                            ' parameter's current value, so column order matters. With type 7 and
                            ' DataTypeID before ResponseText, the response already fills
                            ' @Response_Text and ResponseText is ignored. If ResponseText comes
                            ' first, the DataTypeID branch overwrites it.
                            If varDataTypeID = 1 OrElse varDataTypeID = 6 OrElse Not cmdSave.Parameters("@Response_Text").Value Is Nothing Then
                                'Do nothing 
                            Else
                                cmdSave.Parameters("@Response_Text").Value = row("ResponseText")
                            End If
                        Case Else
                            'IMPORTANT - Ensure that any column with a name identical to a parameter
                            'name has been removed from the case above as it will otherwise not be saved
                            If cmdSave.Parameters.Contains("@" & col.ColumnName) Then
                                cmdSave.Parameters("@" & col.ColumnName).Value = row(col.ColumnName)
                            End If
                    End Select
                Next

                responseQuestionID = cmdSave.ExecuteScalar()

                If responseQuestionID <= 0 Then
                    ' Exit Function returns the function's implicit value, False, not result. Rows
                    ' saved earlier stay saved and accepted, and no samples are saved.
                    Exit Function
                Else
                    row("ResponseQuestionID") = responseQuestionID
                    ' Marks the row Unchanged once its key is set; this loop skips only Deleted
                    ' rows, so the row is still sent on a later call.
                    row.AcceptChanges()

                    'Now update sample rows
                    If Not samples Is Nothing Then
                        ' The filter is built by concatenation, e.g. "AssessmentQuestionID = 42".
                        ' Only unlinked samples get the new key, and setting it on an Unchanged
                        ' sample makes it Modified, which lets SaveResponseSamples send it.
                        Dim foundSamples() As DataRow =
                            samples.Select("AssessmentQuestionID = " & row("AssessmentQuestionID"))
                        If foundSamples.Length > 0 Then
                            For Each sampleRow As DataRow In foundSamples
                                If IsNull(sampleRow("ResponseQuestionID")) Then
                                    sampleRow("ResponseQuestionID") = responseQuestionID
                                End If
                            Next
                        End If
                    End If

                    'Now update any corrective actions
                    Dim foundCorrectiveActions() As DataRow =
                        correctiveActionsDataTable.Select("CASourceID = 2 AND SourceObjectID IS NULL AND AssessmentQuestionID = " & row("AssessmentQuestionID"))

                    ' Only corrective actions with CASourceID 2 and no SourceObjectID get the key,
                    ' and they are not saved here. The table isn't checked for Nothing, so a
                    ' missing table ends in the Catch and False.
                    For Each FindRow As DataRow In foundCorrectiveActions
                        FindRow("SourceObjectID") = responseQuestionID
                    Next
                End If
            Next

            ' Samples are saved only after every question row succeeded, so linked samples already
            ' carry their keys.
            result = SaveResponseSamples(samples)
        Catch ex As Exception
            ' Any exception in the loop is logged here and result stays False.
            ErrLog.WriteToErrLog(ex, "clsResponse SaveResponseQuestions", eErrorLevel.High, "", False, 0)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Sends only Added or Modified sample rows to SAVE_ResponseQuestionSample and writes the
    ''' returned ResponseSampleID back; a Nothing table returns True.
    ''' </summary>
    Private Function SaveResponseSamples(ByVal responseSamples As DataTable) As Boolean

        Dim cmdSave As SqlCommand
        Dim result As Boolean = False
        Dim responseQuestionSampleId As Integer

        Try

            If responseSamples Is Nothing Then
                Return True
            End If

            cmdSave = New SqlCommand
            cmdSave.Connection = myDb.cnn
            cmdSave.CommandType = CommandType.StoredProcedure
            cmdSave.CommandText = "SAVE_ResponseQuestionSample"

            DeriveParameters(cmdSave)

            For Each row As DataRow In responseSamples.Rows
                If row.RowState = DataRowState.Deleted Then
                    Continue For
                End If

                Reset(cmdSave.Parameters)

                cmdSave.Parameters("@UserID").Value = _userId
                For Each col As DataColumn In responseSamples.Columns
                    Select Case col.ColumnName
                        Case "AssessmentQuestionID", "LookupAssessmentQuestionID", "ID", "Postfix"
                            'do nothing, don't write
                        Case Else
                            ' There is no Contains check: every column except the four skipped
                            ' ones must match a parameter, or the lookup throws and the method
                            ' returns False.
                            cmdSave.Parameters("@" & col.ColumnName).Value = row(col.ColumnName)
                    End Select
                Next

                ' Parameters are filled for every non-deleted row, but only Added or Modified rows
                ' execute, so an accepted sample isn't resent.
                Select Case row.RowState
                    Case DataRowState.Added, DataRowState.Modified
                        responseQuestionSampleId = cmdSave.ExecuteScalar()
                        If responseQuestionSampleId <= 0 Then
                            ' Returns False and leaves the remaining samples unsaved.
                            Exit Function
                        Else
                            row("ResponseSampleID") = responseQuestionSampleId
                            row.AcceptChanges()
                        End If
                End Select
            Next

            ' Reached only after every row saved or was skipped.
            result = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse SaveResponseSamples", eErrorLevel.High, "", False, 0)
        End Try

        Return result
    End Function

#End Region 'Responses

#Region " Footer "

    ''' <summary>
    ''' Saves footer rows through SAVE_ResponseFooter and links footer-multiple rows to the returned
    ''' IDs before saving those multiples. Deleted rows are not skipped here, unlike the question
    ''' and sample saves.
    ''' </summary>
    Public Function SaveResponseFooter(ByVal responseFooters As DataTable, ByVal responseFooterMultiples As DataTable) As Boolean
        Dim cmdSave As SqlCommand
        Dim blnToSave As Boolean
        Dim fFoundText As Boolean
        Dim result As Boolean = False
        Dim responseFooterId As Integer

        ' Returns before any command is built; responseFooterMultiples may be Nothing and is
        ' checked before use.
        If responseFooters Is Nothing Then Return True

        Try
            cmdSave = New SqlCommand
            cmdSave.Connection = myDb.cnn
            cmdSave.CommandType = CommandType.StoredProcedure
            cmdSave.CommandText = "SAVE_ResponseFooter"

            DeriveParameters(cmdSave)

            fFoundText = False

            For Each row As DataRow In responseFooters.Rows

                Reset(cmdSave.Parameters)

                cmdSave.Parameters("@ResponseID").Value = ResponseID
                cmdSave.Parameters("@UserID").Value = _userId
                ' Reset per row, so a text value found in one row doesn't suppress ResponseText in
                ' the next.
                fFoundText = False
                For Each col As DataColumn In responseFooters.Columns
                    Select Case col.ColumnName
                        Case "ResponseRequired", "DataLookupID", "Response", "SourceObjectColumn", "CustomLookupID", "Lookup_DataTypeID", "ClearForNewCheck", "IsCombo"
                            'Do nothing, don't save 
                        Case "AllowMultiSelect", "FooterText"
                            'Do nothing, don't save 
                        Case "DataTypeID"
                            Dim varDataTypeID As Integer = NullToZero(row("DataTypeID"))
                            ' Lookup_DataTypeID overrides any type when not null, and the column
                            ' must exist because it is read for every row. Example: DataTypeID 1
                            ' with Lookup_DataTypeID 3 saves as a date.
                            If Not IsNull(row("Lookup_DataTypeID")) Then
                                varDataTypeID = CInt(row("Lookup_DataTypeID"))
                            End If

                            Select Case varDataTypeID
                                Case 2  'Boolean
                                    If IsNumeric(row("Response")) Then
                                        cmdSave.Parameters("@Footer_Boolean").Value = CBool(row("Response"))
                                    Else
                                        cmdSave.Parameters("@Footer_Boolean").Value = DBNull.Value
                                    End If
                                Case 3, 4, 5  'Date
                                    If IsDate(row("Response")) Then
                                        cmdSave.Parameters("@Footer_Date").Value = CDate(row("Response"))
                                    Else
                                        cmdSave.Parameters("@Footer_Date").Value = DBNull.Value
                                    End If
                                Case 7, 8  'Integer or Decimal
                                    ' No numeric check: the raw response is passed for types 7 and
                                    ' 8.
                                    cmdSave.Parameters("@Footer_Numeric").Value = row("Response")
                                Case 9, 10  '9 - Single Select Combo Box - Obtain from text or sourceID dependent upon type of lookup
                                    ' A multi-select row with non-numeric text such as "A;B"
                                    ' stores -1, while "5" stores 5; the AllowMultiSelect column
                                    ' must exist.
                                    If row("AllowMultiSelect") = True And Not IsNull(row("Response")) And Not IsNumeric(row("Response")) Then
                                        cmdSave.Parameters("@Footer_SourceID").Value = -1
                                    Else
                                        cmdSave.Parameters("@Footer_SourceID").Value = row("Response")
                                    End If
                                ' Catches every other positive type, e.g. 1, 6, 11 or 12, as text;
                                ' 0 or a negative type sets nothing.
                                Case Is > 0  'Text
                                    cmdSave.Parameters("@Footer_Text").Value = row("Response")
                                    fFoundText = True
                                Case Else

                            End Select
                        Case "ResponseText"
                            ' fFoundText blocks ResponseText only when the DataTypeID column came
                            ' earlier; if ResponseText comes first, the text branch overwrites it.
                            If Not fFoundText Then
                                cmdSave.Parameters("@Footer_Text").Value = row("ResponseText")
                            End If
                        ' With no Contains check, every remaining column must match a parameter or
                        ' the method logs an exception and returns False.
                        Case Else
                            'IMPORTANT - Ensure that any column with a name identical to a parameter
                            'name has been removed from the case above as it will otherwise not be saved
                            cmdSave.Parameters("@" & col.ColumnName).Value = row(col.ColumnName)
                    End Select
                Next

                blnToSave = False
                ' Example: an Unchanged row loaded with ResponseFooterID 15 is skipped, while an
                ' Unchanged row with a null ID is saved. Skipped rows still had their parameters
                ' filled.
                Select Case row.RowState
                    Case DataRowState.Added, DataRowState.Modified
                        'if the row has been added or updated (at client site), save regardless
                        blnToSave = True
                    Case Else
                        'if the row has come from the server and a responseFooterID exists, don't save
                        If NullToZero(row("ResponseFooterID")) = 0 Then
                            blnToSave = True
                        Else
                            blnToSave = False
                            Continue For
                        End If
                End Select

                If blnToSave Then
                    ' A result of 0 or less exits with False, leaving later footers and all
                    ' multiples unsaved.
                    responseFooterId = cmdSave.ExecuteScalar
                    If responseFooterId <= 0 Then
                        Exit Function
                    Else
                        row("ResponseFooterID") = responseFooterId
                        row.AcceptChanges()
                        If Not responseFooterMultiples Is Nothing Then
                            ' Multiples are matched by AssessmentFooterID, and only those without
                            ' a ResponseFooterID get the new key.
                            Dim foundFooterMultiples() As DataRow = responseFooterMultiples.Select("AssessmentFooterID = " & row("AssessmentFooterID"))
                            If foundFooterMultiples.Length > 0 Then
                                For Each footerMultiplesRow As DataRow In foundFooterMultiples
                                    If IsNull(footerMultiplesRow("ResponseFooterID")) Then
                                        footerMultiplesRow("ResponseFooterID") = responseFooterId
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Next

            ' Multiples are saved after all footers, so they already carry ResponseFooterID. A failed
            ' save of them makes the result False.
            result = SaveFooterMultiple(responseFooterMultiples)
        Catch ex As Exception
            ' Logs the exception; result stays False.
            ErrLog.WriteToErrLog(ex, "clsResponse SaveResponseFooter", eErrorLevel.High, "", False, 0)
        End Try

        Return result
    End Function

#End Region 'FooterSave

#End Region 'Save

End Class

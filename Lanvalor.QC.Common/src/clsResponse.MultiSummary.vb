' Builds multi-sample summary data for assessment responses. It tags multi-check rows with summary
' IDs from a stored procedure, reduces a set of readings to one statistic chosen by ID, averages
' child-check scores spread across Response_N columns, and reads a completion setting for an
' assessment type. Each public method logs and swallows its own exceptions, so a failure yields
' the input table or the return type's default (0 or False) rather than an error.
Imports System.Data.SqlClient
Partial Public Class clsResponse

#Region "   Properties  "

#End Region


#Region "       Create Multi Summary        "

    ''' <summary>
    ''' Fetches this assessment's summary IDs and copies Multi_SampleSummaryID onto every row whose
    ''' AssessmentSourceID equals a fetched AssessmentQuestionID; the inner loop never exits early,
    ''' so when several summary rows match, the last one wins.
    ''' </summary>
    Public Function AddMultiSummaryColumns(ByVal multiChecks As DataTable, ByVal relatedAssessmentId As Integer) As DataTable
        Try
            Dim multiSummary = New SqlCommand() With {.Connection = myDb.Cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "QRY_AssessmentQuestion_GetMultiSampleSummaryID"}
            multiSummary.Parameters.AddWithValue("@AssessmentID", relatedAssessmentId)
            Dim dt As DataTable = DataFunctions.OpenDataTable(multiSummary)

            'Add column to hold summary ID
            multiChecks.Columns.Add("Multi_SampleSummaryID")
            ' These four columns are added only when absent, so the table may arrive with them
            ' already present; this method creates them empty and never fills them.
            If (Not multiChecks.Columns.Contains("Summary_SourceID")) Then multiChecks.Columns.Add("Summary_SourceID")
            If (Not multiChecks.Columns.Contains("Summary")) Then multiChecks.Columns.Add("Summary")
            If (Not multiChecks.Columns.Contains("Summary_QAFlagID")) Then multiChecks.Columns.Add("Summary_QAFlagID")
            If (Not multiChecks.Columns.Contains("Summary_Score")) Then multiChecks.Columns.Add("Summary_Score")
            For Each dr In multiChecks.Rows
                For Each dr2 In dt.Rows
                    ' A DBNull source ID becomes 0 here, so such rows match only a question ID of
                    ' 0.
                    If NullToZero(dr("AssessmentSourceID")) = dr2("AssessmentQuestionID") Then
                        dr("Multi_SampleSummaryID") = dr2("Multi_SampleSummaryID")
                    End If
                Next
            Next
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse AddMultiSampleSummaryColumn", eErrorLevel.Medium, "", False, 0)
        End Try
        ' Reached after a logged error too, so callers get the table with whatever changes were
        ' made before the failure.
        Return multiChecks
    End Function


    ''' <summary>
    ''' Makes one pass over the included rows, accumulating count, sum, min, max, fail and flag
    ''' counts and score total, then summaryId picks which statistic to return; an unknown summaryId
    ''' returns 0.
    ''' </summary>
    Public Function GetMultiSummaryFromSampleSummary(ByVal summaryId As Integer, ByVal questionResponses As DataTable, Optional ByVal scoreSummary As Boolean = False) As Single

        Try
            Dim myValue As Single
            Dim myScoreValue As Single
            Dim checkCount As Integer = 0
            Dim mySum As Single = 0
            Dim myMultiReadingValue As Single = 0
            Dim myMinValue As Single = 0
            Dim myMaxValue As Single = 0
            Dim myScoreTotal As Single = 0
            Dim myFailCount As Integer = 0
            Dim myFlagCount As Integer = 0
            Dim decimalPlaces As Integer
            ' Falls back to two decimal places when the configuration holds no setting.
            Dim decimalPlacesOption = _myConfig.GetSetting(clsConfig.eOptionID.DecimalPlaces)
            If decimalPlacesOption Is Nothing Then
                decimalPlaces = 2
            Else
                decimalPlaces = CInt(decimalPlacesOption)
            End If

            ' An empty table gives 0 for every summaryId, including the count.
            If questionResponses.Rows.Count = 0 Then Return 0

            For Each dr As DataRow In questionResponses.Rows
                ' A row counts unless its IncludeInSummary value is explicitly False; a missing
                ' column or DBNull includes it.
                If Not questionResponses.Columns.Contains("IncludeInSummary") OrElse IsNull(dr("IncludeInSummary")) OrElse Not dr("IncludeInSummary") = False Then
                    checkCount += 1
                    ' On the first included row of level 6 or 2 with ScoreCalculationID 2, a score
                    ' summary stops accumulating and returns the percent-of-score result, rounded
                    ' to one place whatever summaryId or the decimal setting is.
                    If (NullToZero(dr("QuestionLevelID")) = 6 Or NullToZero(dr("QuestionLevelID")) = 2) And NullToZero(dr("ScoreCalculationID")) = 2 And scoreSummary = True Then
                        Return Math.Round(GetMultiSummary_MajorMinorPercentOfScore(questionResponses, dr), 1)
                    End If

                    myMultiReadingValue = NullToZero(dr("Response_Numeric"))

                    mySum += myMultiReadingValue
                    ' checkCount = 1 makes the first included reading the minimum, so a reading of
                    ' 0 is kept as a true minimum.
                    If myMultiReadingValue < myMinValue Or checkCount = 1 Then myMinValue = myMultiReadingValue
                    ' Example: readings -3, -1, -5 give min -5 and max -1; without the checkCount
                    ' = 1 seeding, the max would stay at its starting 0.
                    If myMultiReadingValue > myMaxValue Or checkCount = 1 Then myMaxValue = myMultiReadingValue
                    If Not IsNull(dr("QAFlagID")) Then
                        ' Red flags count as failures and Amber as flags; any other flag value
                        ' only adds to the reading count.
                        If dr("QAFlagID") = eQAFlag.Red Then myFailCount += 1
                        If dr("QAFlagID") = eQAFlag.Amber Then myFlagCount += 1
                    End If
                    myScoreValue = NullToZero(dr("Score"))
                    myScoreTotal += myScoreValue

                End If
            Next

            Select Case summaryId
                Case 1 'Count of multi samples 
                    myValue = checkCount
                Case 2 'Minimum of multi samples 
                    myValue = Math.Round(myMinValue, decimalPlaces)
                Case 3 'Maximum of multi samples
                    myValue = Math.Round(myMaxValue, decimalPlaces)
                Case 4 ' Average of multi samples 
                    If checkCount = 0 Then
                        myValue = 0
                    Else
                        myValue = Math.Round(mySum / checkCount, decimalPlaces)
                    End If
                Case 5 ' Sum of multi samples
                    myValue = Math.Round(mySum, decimalPlaces)
                Case 6 'Number failing
                    myValue = myFailCount
                Case 7 'Percent failing
                    If checkCount > 0 Then
                        ' Example: 2 Red rows out of 8 included gives 2 / 8 * 100 = 25.
                        myValue = Math.Round(myFailCount / checkCount * 100, decimalPlaces)
                    Else
                        myValue = 0
                    End If
                Case 8 'Average of trimmed results
                    'Find average, excluding the highest and lowest values 
                    If checkCount > 2 Then
                        ' Removes one min and one max even when values tie. Example: 2, 4, 6, 10
                        ' gives (22 - 2 - 10) / 2 = 5.
                        myValue = Math.Round((mySum - myMinValue - myMaxValue) / (checkCount - 2), decimalPlaces)
                    Else
                        ' With two or fewer readings nothing is trimmed and the plain average is
                        ' used.
                        myValue = Math.Round(mySum / checkCount, decimalPlaces)
                    End If
                Case 10 'Number Flagged
                    myValue = myFlagCount
                Case 9 'Percent Flagged
                    If checkCount > 0 Then
                        myValue = Math.Round(myFlagCount / checkCount * 100, decimalPlaces)
                    Else
                        myValue = 0
                    End If
                Case 11 ' Score average of multi samples
                    If checkCount = 0 Then
                        myValue = 0
                    Else
                        ' Averages the Score column, not the numeric readings used by the other
                        ' cases.
                        myValue = Math.Round(myScoreTotal / checkCount, decimalPlaces)
                    End If
            End Select

            Return myValue

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetMultiSummary", eErrorLevel.Medium, "", False, 0)
        End Try

    End Function

    ''' <summary>
    ''' Sums Response_Numeric over every row (both branches add the same value, so IncludeInSummary
    ''' has no effect) and expresses the total as a percent of the triggering row's
    ''' SampleCountTotal. Example: readings 1, 2, 1 with SampleCountTotal 20 give 4 / 20 * 100 = 20.
    ''' </summary>
    Private Function GetMultiSummary_MajorMinorPercentOfScore(ByVal questionResponses As DataTable, ByVal dr As DataRow) As Single

        Dim myResponse As Single
        Dim total As Single

        For Each dr1 In questionResponses.Rows
            If questionResponses.Columns.Contains("IncludeInSummary") AndAlso NullToZero(dr1("IncludeInSummary")) = -1 Then
                total += SystemGlobals.NullToZero(dr1("Response_Numeric"))
            Else
                total += SystemGlobals.NullToZero(dr1("Response_Numeric"))
            End If
        Next

        If NullToZero(dr("SampleCountTotal")) = 0 Then
            ' Nothing assigned to a Single is 0, so a missing or zero sample total yields 0.
            myResponse = Nothing
        Else
            myResponse = total / dr("SampleCountTotal") * 100
        End If

        Return myResponse

    End Function

#End Region
    ''' <summary>
    ''' Pairs an accepted flag with a message to explain the outcome.
    ''' </summary>
    Public Structure Validation
        Dim blnAccepted As Boolean
        Dim strMessage As String
    End Structure
    ''' <summary>
    ''' Only three distinct values exist, 0, 1 and 2, so aliased names compare equal to the status
    ''' they share a value with.
    ''' </summary>
    Public Enum eResponseStatus
        NewResponse
        Complete
        ' Names the callers use for the statuses above.
        Active = NewResponse
        Incomplete = NewResponse
        Approved = Complete
        Published = 2
    End Enum

    ''' <summary>
    ''' Counts columns whose names begin with the prefix; MultiCheckAverage uses this count as the
    ''' number of child checks.
    ''' </summary>
    Public Function GetChildCheckCount(ByVal columns As DataColumnCollection, _
                                       Optional ByVal searchString As String = "Comments_") As Integer


        Return (From c As DataColumn In columns _
                Where c.ColumnName.StartsWith(searchString)).Count()

    End Function


    ''' <summary>
    ''' Averages the Actual_Score row's values across the Response_1, Response_2, ... columns; with
    ''' aqcMulti, only child checks ticked in the IncludeInSummary row count.
    ''' </summary>
    Public Function MultiCheckAverage(ByVal multiCheck As DataTable, ByVal aqcMulti As Boolean) As Single
        Try
            Dim avg As Single
            Dim sum As Single
            Dim columnindex As Integer = 1

            Dim toCheck As Integer = Me.GetChildCheckCount(multiCheck.Columns)

            If aqcMulti Then
                Dim validatedChildChecks As New List(Of Integer)

                ' Response_Boolean_i must equal -1 (True) for child check i to count. Example:
                ' three checks with 1 and 3 ticked and scores 4 and 8 average to 6.
                Dim drIncludeMC = multiCheck.Select("Sys_Question = 'IncludeInSummary'")
                If drIncludeMC.Length > 0 Then
                    For i = 1 To toCheck
                        If SystemGlobals.NullToZero(drIncludeMC(0)("Response_Boolean_" & i)) = -1 Then
                            validatedChildChecks.Add(i)
                        End If

                    Next
                End If

                For Each c As DataColumn In multiCheck.Columns

                    ' columnindex moves on only when the next expected name is met, so the
                    ' Response_N columns must appear in ascending order; a column that appears
                    ' before its predecessor is skipped.
                    If c.ColumnName = "Response_" & columnindex Then
                        If validatedChildChecks.Contains(columnindex) Then
                            Dim dr = multiCheck.Select("Sys_Question = 'Actual_Score'")
                            If dr.Length > 0 Then
                                sum += SystemGlobals.NullToZero(dr(0)(c))
                            End If
                        End If
                        columnindex += 1
                    End If

                Next

                ' With no ticked child checks the average stays 0.
                If validatedChildChecks.Count > 0 Then avg = sum / validatedChildChecks.Count

            Else

                For Each c As DataColumn In multiCheck.Columns
                    If c.ColumnName = "Response_" & columnindex Then
                        columnindex += 1
                        Dim dr = multiCheck.Select("Sys_Question = 'Actual_Score'")
                        If dr.Length > 0 Then
                            sum += SystemGlobals.NullToZero(dr(0)(c))
                        End If
                    End If
                Next

                ' Divides by the Comments_ column count, not by the number of Response_N columns
                ' actually found.
                avg = sum / toCheck

            End If

            Return avg

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse MultiCheckAverage", eErrorLevel.Medium, "", False, 0)
        End Try
    End Function

    ''' <summary>
    ''' Runs the stored procedure for the assessment type and converts its scalar result to Boolean;
    ''' any exception is logged and False is returned.
    ''' </summary>
    Public Function GetAllowCompletionWithNoAssessment(relatedAssessmentTypeId As Integer) As Boolean


        Dim myValue As Boolean = False

        Try
            Dim x = New SqlCommand() With {.Connection = myDb.Cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "QRY_AllowCompletionWithNoAssessment"}
            x.Parameters.AddWithValue("@AssessmentTypeID", relatedAssessmentTypeId)
            ' ExecuteScalar returns the first column of the first row, which is implicitly
            ' converted to Boolean here.
            myValue = x.ExecuteScalar
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetAllowCompletionWithNoAssessment", eErrorLevel.Medium, "", False, 0)
        End Try


        Return myValue
    End Function

End Class

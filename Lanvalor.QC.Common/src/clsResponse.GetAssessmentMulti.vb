' Builds the grid used to enter a multi-check assessment: one row per header variable and
' question, plus system rows for score, QA flag, comments and, in some cases, quantities and
' summary inclusion, with a set of response columns per check suffixed _1, _2 and so on. When a
' parent response exists, it loads the child responses and their header and question answers, and
' spreads them into the numbered columns. It also records lookup keys in ChildChecks,
' _responseHeaderIds and _responseQuestionsIds for the rest of the class to use. Matching relies
' on the Postfix column added by AddPostfixColumn and on the row order of the child-response
' query, and errors are logged with the partly built table returned.
Imports System.Drawing
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Lanvalor.QC.Common.Enumerators
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports RentaRio.Lanvalor.QC.Reporting
Imports C1.C1Report
Imports C1.C1Zip
Imports C1.C1Excel
Imports LanvalorStorage.Core
Imports SpreadsheetLight

Partial Public Class clsResponse

#Region "Public Methods"

	''' <summary>
	''' Generate the empty table used to enter in Multi Assessment data
	''' </summary>
	Public Function GetAssessment_Multi(ByVal relatedAssessmentTypeId As Integer, ByVal relatedAssessmentId As Integer, ByVal parentResponseId As Integer, Optional ByVal parentHeaders As DataTable = Nothing) As DataTable
		Dim dt As DataTable = Nothing
		Dim cmd As New SqlCommand
		Dim dr As DataRow

		Try
			' Shared lists are reset on every call, so when parentResponseId is not positive they
			' stay empty rather than keeping the keys of a previously loaded response.
			ChildChecks = New List(Of KeyValuePair(Of Integer, Integer))
			_responseHeaderIds = New List(Of KeyValuePair(Of String, Integer))
			_responseQuestionsIds = New List(Of KeyValuePair(Of String, Integer))

			'get list of columns
			cmd.Connection = SystemGlobals.myDb.cnn
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandText = "QRY_AssessmentHeader_VariableList"
			cmd.Parameters.AddWithValue("@AssessmentTypeID", relatedAssessmentTypeId)
			' The variable-list query supplies the header rows and the base columns that the
			' question loop writes into (DataSource, AssessmentSourceID, SortNumber,
			' AttributeText, DataTypeID, the lookup IDs, ResponseRequired, ClearForNewCheck,
			' AllowEdit, IsCombo); the columns added next extend that shape.
			dt = DataFunctions.OpenDataTable(cmd)

			' Question metadata columns come first, then the first check's response set. The _1
			' set always exists, so a new entry has one check even without a parent response,
			' while columns for later checks are only created once the number of saved checks is
			' known.
			dt.Columns.Add("ParentQuestionID", GetType(Integer))
			dt.Columns.Add("QuestionLevel", GetType(Integer))
			dt.Columns.Add("QuestionLevelID", GetType(Integer))
			dt.Columns.Add("GuidanceID", GetType(Integer))
			dt.Columns.Add("ShortGuidance", GetType(String))
			dt.Columns.Add("HasSamples", GetType(Boolean))
			dt.Columns.Add("Sample_DataTypeID", GetType(Integer))
			dt.Columns.Add("Acceptable_Numeric_Min", GetType(Integer))
			dt.Columns.Add("Acceptable_Numeric_Max", GetType(Integer))
			dt.Columns.Add("ScoreCalculationID", GetType(Integer))
			dt.Columns.Add("Hide", GetType(Boolean))
			dt.Columns.Add("Sys_Question", GetType(String))
			dt.Columns.Add("ResponseFormula", GetType(String))
			dt.Columns.Add("ScoreFormula", GetType(String))
			dt.Columns.Add("InstrumentID", GetType(Integer))
			dt.Columns.Add("SampleSummaryID", GetType(Integer))
			dt.Columns.Add("LookupSourceID", GetType(Integer))
			dt.Columns.Add("LookupSampleSet", GetType(Integer))
			dt.Columns.Add("DisplayWarning", GetType(Boolean))
			dt.Columns.Add("QuantityAccepted_1", GetType(Integer))
			dt.Columns.Add("QuantityRejected_1", GetType(Integer))
			dt.Columns.Add("CopyRepeatCheck", GetType(Boolean))
			dt.Columns.Add("ResponseSourceID_1", GetType(Integer))
			' Response_1 is added without a type, which DataColumn treats as String; it takes a
			' text form of each answer alongside the typed Response_*_1 columns.
			dt.Columns.Add("Response_1")
			dt.Columns.Add("Response_Text_1", GetType(String))
			dt.Columns.Add("Response_Boolean_1", GetType(Boolean))
			dt.Columns.Add("Response_Date_1", GetType(Date))
			dt.Columns.Add("Response_Numeric_1", GetType(Double))
			dt.Columns.Add("Response_SourceID_1", GetType(Integer))
			dt.Columns.Add("Score_1", GetType(Single))
			dt.Columns.Add("QAFlagID_1", GetType(Integer))
			dt.Columns.Add("Comments_1", GetType(String))

			'get list of questions/headers
			cmd = New SqlCommand
			cmd.Connection = SystemGlobals.myDb.cnn
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandText = "QRY_AssessmentQuestion_List"
			cmd.Parameters.AddWithValue("@AssessmentID", relatedAssessmentId)
			Dim dtQuestions = DataFunctions.OpenDataTable(cmd)

			' Each question becomes a row; LookupSourceID takes LookupAssessmentQuestionID, and
			' ClearForNewCheck and AllowEdit are forced to 1 on every question row.
			For Each r As DataRow In dtQuestions.Rows
				dr = dt.NewRow

				dr.Item("DataSource") = r.Item("DataSource")
				dr.Item("AssessmentSourceID") = r.Item("AssessmentQuestionID")
				dr.Item("SortNumber") = r.Item("SortNumber")
				dr.Item("AttributeText") = r.Item("Question")
				dr.Item("DataTypeID") = r.Item("DataTypeID")
				dr.Item("DataLookupID") = r.Item("DataLookupID")
				dr.Item("CustomLookupID") = r.Item("CustomLookupID")
				dr.Item("ResponseRequired") = r.Item("ResponseRequired")
				dr.Item("Lookup_DataTypeID") = r.Item("DataLookupDataTypeID")
				dr.Item("ClearForNewCheck") = 1
				dr.Item("AllowEdit") = 1
				dr.Item("ParentQuestionID") = r.Item("ParentQuestionID")
				dr.Item("QuestionLevel") = r.Item("QuestionLevel")
				dr.Item("QuestionLevelID") = r.Item("QuestionLevelID")
				dr.Item("GuidanceID") = r.Item("GuidanceID")
				dr.Item("ShortGuidance") = r.Item("ShortGuidance")
				dr.Item("HasSamples") = r.Item("HasSamples")
				dr.Item("Sample_DataTypeID") = r.Item("Sample_DataTypeID")
				dr.Item("Acceptable_Numeric_Min") = r.Item("Acceptable_Numeric_Min")
				dr.Item("Acceptable_Numeric_Max") = r.Item("Acceptable_Numeric_Max")
				dr.Item("ScoreCalculationID") = r.Item("ScoreCalculationID")
				dr.Item("Hide") = r.Item("Hide")
				dr.Item("Sys_Question") = r.Item("Sys_Question")
				dr.Item("ResponseFormula") = r.Item("ResponseFormula")
				dr.Item("ScoreFormula") = r.Item("ScoreFormula")
				dr.Item("InstrumentID") = r.Item("InstrumentID")
				dr.Item("SampleSummaryID") = r.Item("SampleSummaryID")
				dr.Item("LookupSourceID") = r.Item("LookupAssessmentQuestionID")
				dr.Item("LookupSampleSet") = r.Item("LookupSampleSet")
				dr.Item("DisplayWarning") = r.Item("DisplayWarning")
				dr.Item("CopyRepeatCheck") = r.Item("CopyRepeatCheck")
				dr.Item("IsCombo") = r.Item("IsCombo")

				dt.Rows.Add(dr)
			Next

			' Quantity rows are added only when a parent header row uses data lookup 17; the
			' concatenated filter reads DataLookupID='17'. With no parentHeaders these rows are
			' never added.
			If parentHeaders IsNot Nothing AndAlso parentHeaders.Select("DataLookupID='" & 17 & "'").Count > 0 Then
				dr = dt.NewRow
				dr.Item("DataSource") = "QMS_Response"
				dr.Item("AttributeText") = SystemGlobals.myResources.LookupResource("CAP_QuantityAccepted")
				dr.Item("DataTypeID") = DataType.SystemLookup
				dr.Item("ResponseRequired") = 0
				dr.Item("Sys_Question") = "QuantityAccepted"
				dt.Rows.Add(dr)

				dr = dt.NewRow
				dr.Item("DataSource") = "QMS_Response"
				dr.Item("AttributeText") = SystemGlobals.myResources.LookupResource("CAP_QuantityRejected")
				dr.Item("DataTypeID") = DataType.SystemLookup
				dr.Item("ResponseRequired") = 0
				dr.Item("Sys_Question") = "QuantityRejected"
				dt.Rows.Add(dr)
			End If

			' These system rows carry no AssessmentSourceID, so the header and question matching
			' below, which compares NullToZero of that ID, never fills them; they are filled by
			' position in the overall loop instead.
			dr = dt.NewRow
			dr.Item("DataSource") = "QMS_Response"
			dr.Item("AttributeText") = SystemGlobals.myResources.LookupResource("CAP_OverallScore")
			dr.Item("DataTypeID") = DataType.NumericDecimal
			dr.Item("ResponseRequired") = 1
			dr.Item("Sys_Question") = "Actual_Score"
			dt.Rows.Add(dr)

			dr = dt.NewRow
			dr.Item("DataSource") = "QMS_Response"
			dr.Item("AttributeText") = SystemGlobals.myResources.LookupResource("CAP_QAFlag")
			dr.Item("DataTypeID") = DataType.SystemLookup
			dr.Item("ResponseRequired") = 1
			dr.Item("Sys_Question") = "Actual_QAFlagID"
			dt.Rows.Add(dr)

			dr = dt.NewRow
			dr.Item("DataSource") = "QMS_Response"
			dr.Item("AttributeText") = SystemGlobals.myResources.LookupResource("CAP_OverallComments")
			dr.Item("DataTypeID") = DataType.LongText
			dr.Item("ResponseRequired") = 0
			dr.Item("Sys_Question") = "Comments"
			dt.Rows.Add(dr)

			' The IncludeInSummary row exists only in the AQCMultiSummary format and uses
			' DataSource AQCMulti, which is what the overall loop tests for.
			If GetAssessmentFormat() = SystemGlobals.eAssessmentFormat.AQCMultiSummary Then
				dr = dt.NewRow
				dr.Item("DataSource") = "AQCMulti"
				dr.Item("AttributeText") = SystemGlobals.myResources.LookupResource("CAP_IncludeInSummary")
				dr.Item("DataTypeID") = DataType.YesNo
				dr.Item("ResponseRequired") = 0
				dr.Item("Sys_Question") = "IncludeInSummary"
				dt.Rows.Add(dr)
			End If

			' Saved checks are loaded only for a positive parent ID; zero or a negative value
			' skips straight to the summary columns.
			If parentResponseId > 0 Then
				cmd = New SqlCommand
				cmd.Connection = SystemGlobals.myDb.cnn
				cmd.CommandType = CommandType.StoredProcedure
				cmd.CommandText = "QRY_Response_MultiList"
				cmd.Parameters.AddWithValue("@ResponseID", parentResponseId)
				Dim dtResponse = DataFunctions.OpenDataTable(cmd)

				'Get previously saved responses
				cmd = New SqlCommand
				cmd.Connection = SystemGlobals.myDb.cnn
				cmd.CommandType = CommandType.StoredProcedure
				cmd.CommandText = "QRY_ResponseHeader_MultiList"
				cmd.Parameters.AddWithValue("@ResponseID", parentResponseId)
				Dim dtResponseHeaders = DataFunctions.OpenDataTable(cmd)

				cmd = New SqlCommand
				cmd.Connection = SystemGlobals.myDb.cnn
				cmd.CommandType = CommandType.StoredProcedure
				cmd.CommandText = "QRY_ResponseQuestion_MultiList"
				cmd.Parameters.AddWithValue("@ResponseID", parentResponseId)
				Dim dtResponseQuestions = DataFunctions.OpenDataTable(cmd)

				' AddPostfixColumn is skipped for an empty header table, which is harmless because
				' the header loop then iterates no rows; the question table always gets Postfix
				' because the question loop reads it.
				If dtResponseHeaders.Rows.Count > 0 Then
					AddPostfixColumn(dtResponseHeaders)
				End If
				AddPostfixColumn(dtResponseQuestions)

				' The check count is the number of distinct ResponseID values in the
				' child-response list; for example, three child responses give checks 1 to 3 with
				' columns suffixed _1, _2 and _3.
				Dim maxNumChecks = (From ResponseID In dtResponse Select ResponseID.Field(Of Integer)("ResponseID")).Distinct.Count
				For numCheck = 1 To maxNumChecks
					' Check 1 columns already exist, so only checks 2 onward add a column set;
					' adding the _1 names again would throw a duplicate-column error.
					If numCheck > 1 Then
						dt.Columns.Add("ResponseSourceID_" & numCheck, GetType(Integer))
						dt.Columns.Add("Response_" & numCheck)
						dt.Columns.Add("Response_Text_" & numCheck, GetType(String))
						dt.Columns.Add("Response_Boolean_" & numCheck, GetType(Boolean))
						dt.Columns.Add("Response_Date_" & numCheck, GetType(Date))
						dt.Columns.Add("Response_Numeric_" & numCheck, GetType(Double))
						dt.Columns.Add("Response_SourceID_" & numCheck, GetType(Integer))
						dt.Columns.Add("Score_" & numCheck, GetType(Double))
						dt.Columns.Add("QAFlagID_" & numCheck, GetType(Integer))
						dt.Columns.Add("Comments_" & numCheck, GetType(String))
						dt.Columns.Add("QuantityAccepted_" & numCheck, GetType(Integer))
						dt.Columns.Add("QuantityRejected_" & numCheck, GetType(Integer))
					End If

					' A header answer applies to row r only when the row's AssessmentSourceID
					' equals the AssessmentHeaderID, the row is a header row, and the answer's
					' Postfix equals the current check. PopulateMultiResponses receives both whole
					' tables and the check number, and the typed values are copied only if
					' Response_n is non-null after that call.
					For Each r As DataRow In dt.Rows
						For Each subRow As DataRow In dtResponseHeaders.Rows
							If SystemGlobals.NullToZero(r.Item("AssessmentSourceID")) = subRow.Item("AssessmentHeaderID") And r.Item("DataSource") = "QMS_AssessmentHeader" And numCheck = subRow.Item("Postfix") Then
								PopulateMultiResponses(dtResponseHeaders, dt, True, numCheck)

								If SystemGlobals.IsNull(r.Item("Response_" & numCheck)) = False Then
									r.Item("ResponseSourceID_" & numCheck) = subRow.Item("ResponseHeaderID")
									r.Item("Response_Boolean_" & numCheck) = subRow.Item("Header_Boolean")
									r.Item("Response_Date_" & numCheck) = subRow.Item("Header_Date")
									r.Item("Response_Numeric_" & numCheck) = subRow.Item("Header_Numeric")
									r.Item("Response_SourceID_" & numCheck) = subRow.Item("Header_SourceID")
								End If
							End If

							' Every header answer whose Postfix is the current check is registered
							' as "check,AssessmentHeaderID" mapped to ResponseHeaderID, whether or
							' not row r matched; for example, check 2 of header 57 saved as
							' ResponseHeaderID 900 gives ("2,57", 900). The Contains test stops
							' the outer row loop from adding the same pair once per grid row.
							Dim kvp As KeyValuePair(Of String, Integer) = New KeyValuePair(Of String, Integer)(numCheck & "," & subRow.Item("AssessmentHeaderID"), subRow.Item("ResponseHeaderID"))
							If Not _responseHeaderIds.Contains(kvp) And numCheck = subRow.Item("Postfix") Then _responseHeaderIds.Add(kvp)
						Next
					Next
				Next

				cmd = New SqlCommand
				cmd.Connection = SystemGlobals.myDb.cnn
				cmd.CommandType = CommandType.StoredProcedure
				cmd.CommandText = "QRY_ResponseQuestion_List"
				cmd.Parameters.AddWithValue("@ResponseID", parentResponseId)
				Dim dtResponseQuestions2 = DataFunctions.OpenDataTable(cmd)

				' Answers from the single-response question list are keyed with check 0, as
				' "0,AssessmentQuestionID", alongside the per-check keys added in the question
				' loop.
				For Each r As DataRow In dtResponseQuestions2.Rows
					Dim kvp As KeyValuePair(Of String, Integer) = New KeyValuePair(Of String, Integer)("0," & r.Item("AssessmentQuestionID"), r.Item("ResponseQuestionID"))
					If Not _responseQuestionsIds.Contains(kvp) Then _responseQuestionsIds.Add(kvp)
				Next

				' AddMultiSummaryColumns runs before the question loop, which writes Summary and
				' Summary_QAFlagID, columns not added anywhere else in this method; it returns a
				' table, so dt is reassigned.
				dt = AddMultiSummaryColumns(dt, relatedAssessmentId)

				For numCheck = 1 To maxNumChecks
					For Each r As DataRow In dt.Rows
						For Each subRow As DataRow In dtResponseQuestions.Rows
							' The match is the same as in the header loop but against question
							' rows, and the values, score, QA flag and comments are copied without
							' a null test. Summary fields carry no suffix, so the last matching
							' check overwrites them, and each match appends its key with no
							' Contains test.
							If SystemGlobals.NullToZero(r.Item("AssessmentSourceID")) = subRow.Item("AssessmentQuestionID") And r.Item("DataSource") = "QMS_AssessmentQuestion" And numCheck = subRow.Item("Postfix") Then
								PopulateMultiResponses(dtResponseQuestions, dt, False, numCheck)

								r.Item("ResponseSourceID_" & numCheck) = subRow.Item("ResponseQuestionID")
								r.Item("Response_Boolean_" & numCheck) = subRow.Item("Response_Boolean")
								r.Item("Response_Date_" & numCheck) = subRow.Item("Response_Date")
								r.Item("Response_Numeric_" & numCheck) = subRow.Item("Response_Numeric")
								r.Item("Response_SourceID_" & numCheck) = subRow.Item("Response_SourceID")
								r.Item("Score_" & numCheck) = subRow.Item("Score")
								r.Item("QAFlagID_" & numCheck) = subRow.Item("Recommended_QAFlagID")
								r.Item("Comments_" & numCheck) = subRow.Item("QuestionComments")
								r.Item("Summary") = subRow.Item("Summary")
								r.Item("Summary_QAFlagID") = subRow.Item("Summary_QAFlagID")
								_responseQuestionsIds.Add(New KeyValuePair(Of String, Integer)(numCheck & "," & subRow.Item("AssessmentQuestionID"), subRow.Item("ResponseQuestionID")))
							End If
						Next
					Next
				Next

				'Populate the Overall Score, QAFlag and Overall Comments
				For numCheck = 1 To maxNumChecks
					For Each r As DataRow In dt.Rows
						For Each subRow As DataRow In dtResponse.Rows
							' Checks are tied to child responses by position, so check n reads row
							' n-1 of dtResponse; for example, check 2 takes Actual_Score from the
							' second row. Each system row fills both Response_n and its typed or
							' dedicated column.
							If SystemGlobals.ConvString(r.Item("Sys_Question")) = "Actual_Score" And r.Item("DataSource") = "QMS_Response" And dtResponse.Rows.IndexOf(subRow) = numCheck - 1 Then
								r.Item("Response_" & numCheck) = subRow.Item("Actual_Score")
								r.Item("Response_Numeric_" & numCheck) = subRow.Item("Actual_Score")
							End If
							If SystemGlobals.ConvString(r.Item("Sys_Question")) = "Actual_QAFlagID" And r.Item("DataSource") = "QMS_Response" And dtResponse.Rows.IndexOf(subRow) = numCheck - 1 Then
								r.Item("Response_" & numCheck) = subRow.Item("Actual_QAFlagID")
								r.Item("QAFlagID_" & numCheck) = subRow.Item("Actual_QAFlagID")
							End If
							If SystemGlobals.ConvString(r.Item("Sys_Question")) = "QuantityAccepted" And r.Item("DataSource") = "QMS_Response" And dtResponse.Rows.IndexOf(subRow) = numCheck - 1 Then
								r.Item("Response_" & numCheck) = subRow.Item("QuantityAccepted")
								r.Item("QuantityAccepted_" & numCheck) = subRow.Item("QuantityAccepted")
							End If
							If SystemGlobals.ConvString(r.Item("Sys_Question")) = "QuantityRejected" And r.Item("DataSource") = "QMS_Response" And dtResponse.Rows.IndexOf(subRow) = numCheck - 1 Then
								r.Item("Response_" & numCheck) = subRow.Item("QuantityRejected")
								r.Item("QuantityRejected_" & numCheck) = subRow.Item("QuantityRejected")
							End If
							If SystemGlobals.ConvString(r.Item("Sys_Question")) = "IncludeInSummary" And r.Item("DataSource") = "AQCMulti" And dtResponse.Rows.IndexOf(subRow) = numCheck - 1 Then
								' A RecordStatus of 150 sets IncludeInSummary to No; any other
								' value, including null, which NullToZero reads as 0, sets Yes.
								If SystemGlobals.NullToZero(subRow.Item("RecordStatus")) = 150 Then
									r.Item("Response_" & numCheck) = 0
									r.Item("Response_Boolean_" & numCheck) = False
								Else
									r.Item("Response_" & numCheck) = 1
									r.Item("Response_Boolean_" & numCheck) = True
								End If
							End If
							If SystemGlobals.ConvString(r.Item("Sys_Question")) = "Comments" And r.Item("DataSource") = "QMS_Response" And dtResponse.Rows.IndexOf(subRow) = numCheck - 1 Then
								r.Item("Response_" & numCheck) = subRow.Item("Comments")
								r.Item("Comments_" & numCheck) = subRow.Item("Comments")
								' Exit For leaves the dtResponse loop once the Comments row has
								' been filled for this check, moving on to the next grid row.
								Exit For
							End If
						Next
					Next
				Next

				' ChildChecks pairs each 1-based position with its ResponseID in the same order
				' used for the column suffixes, so check 2's columns belong to the second listed
				' response.
				Dim i As Integer = 1
				For Each row In dtResponse.Rows
					ChildChecks.Add(New KeyValuePair(Of Integer, Integer)(i, row("ResponseID")))
					i += 1
				Next
			Else
				' Without a parent response only the _1 columns exist, and the summary columns are
				' still added so the table keeps the same shape.
				dt = AddMultiSummaryColumns(dt, relatedAssessmentId)
			End If


		Catch ex As Exception
			' Exceptions are logged at medium level and not rethrown.
			SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse GetAssessment_Multi", eErrorLevel.Medium)
		End Try


		' After an error the caller gets whatever was built so far: Nothing if the first query
		' failed, otherwise a table that may lack later rows, columns or values.
		Return dt
	End Function

#End Region

End Class

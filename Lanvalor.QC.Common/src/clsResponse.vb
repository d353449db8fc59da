' Holds the state of one check response and turns it into stored-procedure commands and DataTables
' for the check screen. Header and question tables are loaded by assessment type or assessment.
' Extra answer columns are then appended, and when ResponseID is above zero they are filled from
' the saved response. SaveTempResponseHeader clears the user's temporary header rows and writes
' them again from an edited header table, resolving target lookups through procedures named in the
' database. The public fields, mainly AssessmentTypeID, AssessmentID and ResponseID, must be set
' before calling the methods that read them, and the user ID fixed at construction scopes
' user-specific queries and temp rows. Each method catches and logs exceptions and returns what it
' holds at that point instead of throwing.
Imports System.Data.SqlClient

Partial Public Class clsResponse
    ''' <summary>
    ''' Read by GetAssessmentFormat, the header query and both active-assessment commands; the
    ''' format is only looked up when it is above zero.
    ''' </summary>
    Public AssessmentTypeID As Integer
    ''' <summary>
    ''' When above zero, the header and question loaders merge saved answers into their tables, and
    ''' GetResponseHeaderDataLookup uses it when no related response is given.
    ''' </summary>
    Public ResponseID As Integer
    ''' <summary>
    ''' Selects the questions and targets loaded by GetAssessmentQuestions,
    ''' GetAssessmentQuestions_LabelCheck and GetAssessmentTarget.
    ''' </summary>
    Public AssessmentID As Integer
    Public RecommendedScore As Integer
    Public RecommendedFlag As SystemGlobals.eQAFlag
    Public StartTime As Date
    Public ResponseStatus As eResponseStatus
    Public CompleteSuppressMsg As Boolean

    Public QuantityReceived As Integer
    Public QuantityChecked As Integer
    Public QuantityOrdered As Integer

    Public QAActionID As Integer

    Public HeaderQuestionsCopy As Boolean

    ''' <summary>
    ''' Supplies the setting that can replace the default procedure in GetActiveAssessmentCommand.
    ''' </summary>
    Private _myConfig As New clsConfig
    Private _myAlert As New clsActiveAlert
    ''' <summary>
    ''' Built once per instance with the same user ID; SaveTempResponseHeader asks it whether a
    ''' target type carries an ID.
    ''' </summary>
    Private ReadOnly _myAssessmentAdmin As clsAssessmentAdmin

    Public ResponseActionID As Integer

    ''' <summary>
    ''' Fixed by the constructors; it scopes DEL_TEMP and APP_TEMP rows and the user parameter of
    ''' several commands.
    ''' </summary>
    Private ReadOnly _userId As Integer

    Public ChildChecks As List(Of KeyValuePair(Of Integer, Integer))

    Private _responseHeaderIDs As List(Of KeyValuePair(Of String, Integer))
    Private _responseQuestionsIDs As List(Of KeyValuePair(Of String, Integer))

    Private _AQCResponseGUID As Guid

    Private _ParentResponseGUID As Guid

    Public NotificationGroupID As Integer
    Public NotifySupplier As Boolean
    Public NotifyAssessor As Boolean

    Public Property AQCResponseGUID() As Guid
        Get
            Return _AQCResponseGUID
        End Get
        Set(ByVal value As Guid)
            _AQCResponseGUID = value
        End Set
    End Property

    Public Property ParentResponseGUID() As Guid
        Get
            Return _ParentResponseGUID
        End Get
        Set(ByVal value As Guid)
            _ParentResponseGUID = value
        End Set
    End Property

    Public ReadOnly Property CanFilterPreviousChecks As Boolean
        Get
            ' The command is built with fixed arguments only to inspect which parameters it
            ' declares; it is never executed here. Each read creates a new clsDataLookup and
            ' command, and nothing here catches a failure.
            Dim command As SqlCommand = New clsDataLookup(_userId).GetPreviousAssessmentCommand(0, New Date(2000, 1, 1), New Date(2000, 1, 1), Nothing, Nothing, Nothing)

            If command Is Nothing Then
                Return False
            Else
                ' True only when a command exists and it declares @AssessmentID.
                Return command.Parameters.Contains("@AssessmentID")
            End If
        End Get
    End Property

    Public ReadOnly Property CanFilterOutstandingChecks As Boolean
        Get
            Dim command As SqlCommand = New clsDataLookup(_userId).GetPreviousAssessmentCommand(0, New Date(2000, 1, 1), New Date(2000, 1, 1), Nothing, Nothing, Nothing)

            If command Is Nothing Then
                Return False
            Else
                ' Same probe as CanFilterPreviousChecks, but tests for @ShowOutstanding.
                Return command.Parameters.Contains("@ShowOutstanding")
            End If
        End Get
    End Property

    Public Sub New(userId As Integer)
        ' Lets a caller act for a given user instead of the current one.
        _userId = userId
        _myAssessmentAdmin = New clsAssessmentAdmin(_userId)
    End Sub

    Public Sub New()
        ' Takes the user from Myuser at construction, so later changes to Myuser don't affect this
        ' instance.
        _userId = Myuser.UserID
        _myAssessmentAdmin = New clsAssessmentAdmin(_userId)
    End Sub

    Public Function GetAssessmentFormat() As SystemGlobals.eAssessmentFormat
        Try
            ' A type ID of zero or less skips the lookup and yields Standard, which is also the
            ' result after a logged failure.
            If AssessmentTypeID > 0 Then
                Dim assessmentAdmin As New clsAssessmentAdmin(_userId)
                Return assessmentAdmin.GetAssessmentFormat(AssessmentTypeID)
            End If
            Return eAssessmentFormat.Standard
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetAssessmentFormat", eErrorLevel.High)
            Return eAssessmentFormat.Standard
        End Try
    End Function

    ''' <summary>
    ''' Returns a datatable about the assessment level questions that make up the header of the "Check" tab
    ''' </summary>
    ''' <returns>A DataTable</returns>
    Public Function GetAssessmentHeader(relatedAssessmentId As Integer, copy As Boolean) As DataTable
        ' Stays Nothing if the header query fails. If the failure comes after the columns are
        ' added, the partly built table is returned.
        Dim myTable As DataTable = Nothing

        Dim colResponseHeaderID As DataColumn
        Dim colResponse As DataColumn
        Dim colResponseText As DataColumn

        Dim myCmdQuestions As SqlCommand
        Dim myTableQuestions As DataTable

        Try
            Dim myCmd As New SqlCommand

            myCmdQuestions = myCmd
            With myCmdQuestions
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentHeader_List"
                .Parameters.AddWithValue("@AssessmentTypeID", AssessmentTypeID)

                ' The related assessment is passed only when positive, so otherwise the procedure
                ' runs with its own default for @AssessmentID.
                If relatedAssessmentId > 0 Then
                    .Parameters.AddWithValue("@AssessmentID", relatedAssessmentId)
                End If
            End With

            myTable = OpenDataTable(myCmd)

            ' Three answer columns are appended after loading; for a new response (ResponseID of
            ' zero or less) they stay DBNull.
            colResponseHeaderID = New DataColumn("ResponseHeaderID", GetType(Integer))
            myTable.Columns.Add(colResponseHeaderID)

            colResponse = New DataColumn("Response")
            myTable.Columns.Add(colResponse)

            colResponseText = New DataColumn("ResponseText", GetType(String))
            myTable.Columns.Add(colResponseText)

            If ResponseID > 0 Then
                Dim myCmdResponse As SqlCommand

                myCmdResponse = New SqlCommand
                With myCmdResponse
                    .Connection = myDb.cnn
                    .CommandType = CommandType.StoredProcedure

                    ' The copy flag only switches which procedure supplies the saved header
                    ' answers; their shape is read the same way below.
                    If copy Then
                        .CommandText = "QRY_ResponseHeader_List_Copy"
                    Else
                        .CommandText = "QRY_ResponseHeader_List"
                    End If
                    .Parameters.AddWithValue("@ResponseID", ResponseID)
                End With

                myTableQuestions = OpenDataTable(myCmdResponse)

                For Each row As DataRow In myTableQuestions.Rows
                    Dim drFilteredQuestion() As DataRow

                    ' Each saved answer is matched to its question by AssessmentHeaderID through a
                    ' DataTable filter expression. Only the first match is filled, and saved rows
                    ' with no matching question are ignored.
                    drFilteredQuestion = myTable.Select("AssessmentHeaderID = " & row("AssessmentHeaderID"))
                    If drFilteredQuestion.Length > 0 Then
                        drFilteredQuestion(0)("ResponseHeaderID") = row("ResponseHeaderID")

                        ' A non-null Lookup_DataTypeID overrides DataTypeID, so a lookup question
                        ' whose lookup type is Date is read from Header_Date rather than
                        ' Header_Text.
                        Dim textDataType As Integer = CInt(drFilteredQuestion(0)("DataTypeID"))
                        If Not IsNull(drFilteredQuestion(0)("Lookup_DataTypeID")) Then
                            textDataType = CInt(drFilteredQuestion(0)("Lookup_DataTypeID"))
                        End If

                        Select Case textDataType
                            Case Enumerators.DataType.YesNoList
                                ' True becomes 1 and False becomes 0; a null Header_Boolean leaves
                                ' Response as DBNull.
                                If Not IsNull(row("Header_Boolean")) Then
                                    If row("Header_Boolean") = True Then
                                        drFilteredQuestion(0)("Response") = 1
                                    Else
                                        drFilteredQuestion(0)("Response") = 0
                                    End If
                                End If
                            Case Enumerators.DataType.Date, Enumerators.DataType.DateTime, Enumerators.DataType.Time
                                drFilteredQuestion(0)("Response") = row("Header_Date")
                            Case Enumerators.DataType.DecimalNumeric, Enumerators.DataType.IntegerNumeric
                                drFilteredQuestion(0)("Response") = row("Header_Numeric")
                            Case Enumerators.DataType.QuickList, Enumerators.DataType.MultiList
                                drFilteredQuestion(0)("Response") = row("Header_SourceID")
                            Case Else
                                drFilteredQuestion(0)("Response") = row("Header_Text")
                        End Select

                        ' ResponseText always comes from Header_Text whatever the type. For a
                        ' QuickList answer with Header_SourceID 42, Response holds 42 and
                        ' ResponseText holds the matching text.
                        drFilteredQuestion(0)("ResponseText") = row("Header_Text")
                    End If
                Next

                ' Marks the merged answers as unchanged, so later change tracking on the table
                ' sees only the user's edits.
                myTable.AcceptChanges()
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetAssessmentHeader", eErrorLevel.High)
        End Try

        Return myTable
    End Function

    Public Function GetAssessmentHeaderTriggers(dataLookupId As Integer, relatedAssessmentTypeID As Integer) As DataTable
        ' Returns the triggers for one data lookup within the related assessment type, or Nothing
        ' after a logged failure.
        Dim response As DataTable = Nothing

        Try
            Dim myCmd As New SqlCommand
            With myCmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_DataLookupTrigger_GetTriggers"
                .Parameters.AddWithValue("@DataLookupID", dataLookupId)
                .Parameters.AddWithValue("@AssessmentTypeID", relatedAssessmentTypeID)
            End With

            response = OpenDataTable(myCmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetAssessmentHeaderTriggers", eErrorLevel.High)
        End Try

        Return response
    End Function

    Public Function GetAssessmentHeaderSourceTriggers() As DataTable
        ' Takes no filter, so the procedure decides which trigger sources are returned; Nothing
        ' after a logged failure.
        Dim response As DataTable = Nothing

        Try
            Dim myCmd As New SqlCommand
            With myCmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_DataLookupTrigger_GetTriggerSources"
            End With

            response = OpenDataTable(myCmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetAssessmentHeaderSourceTriggers", eErrorLevel.High)
        End Try

        Return response
    End Function

    Public Function GetResponseHeaderDataLookup(dataLookupID As Integer, Optional relatedResponseID As Integer? = Nothing) As DataTable
        Try
            Using myCmd = New SqlCommand("QRY_ResponseHeader_DataLookupResponse", myDb.cnn) With {.CommandType = CommandType.StoredProcedure}
                ' A Nothing argument falls back to this instance's ResponseID. The Using block
                ' disposes the command once OpenDataTable has returned.
                myCmd.Parameters.AddWithValue("@ResponseID", If(relatedResponseID, ResponseID))
                myCmd.Parameters.AddWithValue("@DataLookupID", dataLookupID)

                Return OpenDataTable(myCmd)
            End Using
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetResponseHeaderMultiple", eErrorLevel.High)
        End Try

        Return Nothing
    End Function

    Public Function GetResponseHeaderMultiple() As DataTable
        ' Loads the multi-value header answers for the current ResponseID, or Nothing after a
        ' logged failure.
        Dim response As DataTable = Nothing

        Try
            Dim myCmd As New SqlCommand
            With myCmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_ResponseHeaderMulti_ResponseList"
                .Parameters.AddWithValue("@ResponseID", ResponseID)
            End With

            response = OpenDataTable(myCmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetResponseHeaderMultiple", eErrorLevel.High)
        End Try

        Return response
    End Function

    Public Function SaveTempResponseHeader(responseHeaders As DataTable, Optional includeTargetLookupsOnly As Boolean = False) As Boolean
        ' Becomes True only when every row has been written. Because the old temp rows are deleted
        ' first, a failure part-way leaves only the rows written before it.
        Dim response As Boolean = False

        Try
            'delete any
            Call myDb.ExecuteNonQuery("DEL_TEMP_ResponseHeader", New With {.UserID = _userId}, 0)

            For Each row As DataRow In responseHeaders.Rows
                ' Headers with no answer write no temp row at all.
                If Not IsNull(row("Response")) Then
                    'only store LOOKUP Responses
                    Dim assessmentTargetLookup As Boolean = False

                    ' In target-lookup mode each header is checked for lookup target types, and
                    ' one temp row is written per target type found.
                    If includeTargetLookupsOnly Then
                        Dim dtTarget As DataTable = myDb.ExecuteQuery("QRY_AssessmentHeader_GetLookupTargetType", New With {.AssessmentHeaderID = row("AssessmentHeaderID")}, 0)
                        If dtTarget.Rows.Count > 0 Then
                            assessmentTargetLookup = True

                            For Each rowTarget As DataRow In dtTarget.Rows
                                Dim LookupRecord As Integer = 0
                                Dim LookupString As Object = Nothing

                                ' With no lookup procedure, or with a DataTypeID on the target,
                                ' the answer itself is used as the record ID, with null becoming
                                ' zero.
                                If IsNull(rowTarget("LookupSP")) Or Not IsNull(rowTarget("DataTypeID")) Then
                                    LookupRecord = CInt(NullToZero(row("Response")))
                                Else
                                    Dim myCommand As New SqlCommand
                                    With myCommand
                                        .Connection = myDb.cnn
                                        .CommandType = CommandType.StoredProcedure
                                        ' Otherwise the target's LookupSP is called.
                                        ' DeriveParameters asks the server for that procedure's
                                        ' parameter list, which needs an open connection.
                                        .CommandText = CType(rowTarget("LookupSP"), String)

                                        SqlCommandBuilder.DeriveParameters(myCommand)

                                        For myCounter As Integer = 0 To myCommand.Parameters.Count - 1 Step 1
                                            ' Only the parameter named "@" plus SourceObjectColumn
                                            ' receives the answer; a column of Code matches @Code.
                                            ' Numeric types get the answer with null as zero,
                                            ' other types get it unchanged, and the remaining
                                            ' parameters are left unset.
                                            If myCommand.Parameters(myCounter).ParameterName = "@" + rowTarget("SourceObjectColumn") Then
                                                Select Case myCommand.Parameters(myCounter).SqlDbType
                                                    Case SqlDbType.Int, SqlDbType.Float, SqlDbType.Real, SqlDbType.BigInt
                                                        myCommand.Parameters(myCounter).Value = NullToZero(row("Response"))
                                                    Case Else
                                                        myCommand.Parameters(myCounter).Value = row("Response")
                                                End Select
                                            End If
                                        Next
                                    End With

                                    ' A target type with an ID stores the scalar result as an
                                    ' integer in SourceObjectID; otherwise the raw result goes to
                                    ' SourceObjectText.
                                    If _myAssessmentAdmin.GetAssessmentTargetTypeHasID(0, CInt(rowTarget("AssessmentTargetTypeID"))) Then
                                        LookupRecord = CType(NullToZero(myCommand.ExecuteScalar), Integer)
                                    Else
                                        LookupString = myCommand.ExecuteScalar
                                    End If
                                End If

                                myDb.ExecuteNonQuery("APP_TEMP_ResponseHeader", New With {.UserID = _userId, .AssessmentHeaderID = row("AssessmentHeaderID"), .Header_SourceID = NullToZero(row("Response")), .Header_Text = row("ResponseText"), .AssessmentTargetTypeID = rowTarget("AssessmentTargetTypeID"), .SourceObjectID = LookupRecord, .SourceObjectText = LookupString}, 0)
                            Next
                        End If
                    End If

                    ' A plain row is written only when no target types were found and either
                    ' lookup mode is off or the header is a system or custom lookup. With the flag
                    ' False, every answered row lands here, because assessmentTargetLookup is only
                    ' set inside the flag branch.
                    If (row("DataTypeID") = Enumerators.DataType.SystemLookup Or row("DataTypeID") = Enumerators.DataType.CustomLookup Or Not includeTargetLookupsOnly) And Not assessmentTargetLookup Then
                        Dim intResult As Integer
                        Dim LookupRecord As Object = Nothing

                        ' Header_SourceID gets an integer only when the answer parses as one and
                        ' the row has no Lookup_DataTypeID. For example, "17" becomes 17, while
                        ' "abc" or any lookup-typed row becomes DBNull.
                        If Integer.TryParse(ConvString(row("Response")), intResult) And IsNull(row("Lookup_DataTypeID")) Then
                            LookupRecord = intResult
                        Else
                            LookupRecord = DBNull.Value
                        End If

                        Dim ResponseText As Object = Nothing
                        ' Date answers are rewritten in the fixed yyyy-MM-dd HH:mm:ss form.
                        ' Date.Parse uses the current culture and throws on unparsable text, which
                        ' ends the save with False.
                        If NullToZero(row("DataTypeID")) = Enumerators.DataType.Date Or NullToZero(row("Lookup_DataTypeID")) = Enumerators.DataType.Date Then
                            If Not IsNull(row("ResponseText")) Then
                                ResponseText = Date.Parse(CType(row("ResponseText"), String)).ToString("yyyy-MM-dd HH:mm:ss")
                            Else
                                ResponseText = DBNull.Value
                            End If
                        Else
                            ResponseText = row("ResponseText")
                        End If

                        ' Plain rows carry no target data, so the three target columns are sent as
                        ' DBNull.
                        myDb.ExecuteNonQuery("APP_TEMP_ResponseHeader", New With {.UserID = _userId, .AssessmentHeaderID = row("AssessmentHeaderID"), .Header_SourceID = LookupRecord, .Header_Text = ResponseText, .AssessmentTargetTypeID = DBNull.Value, .SourceObjectID = DBNull.Value, .SourceObjectText = DBNull.Value}, 0)
                    End If
                End If
            Next

            response = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse SaveTempResponseHeader", eErrorLevel.High)
        End Try

        Return response
    End Function

    Public Function GetActiveAssessmentCommand() As SqlCommand
        ' Only builds the command; the caller executes it. If reading the setting throws, the
        ' command is returned without a connection or text.
        Dim myCmd As New SqlCommand
        Try
            Dim myCustomCommand As String = CStr(_myConfig.GetSetting(clsConfig.eOptionID.MobileAssessmentCommand))

            With myCmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                ' A setting of exactly "0" keeps the default procedure; any other text is used as
                ' the procedure name.
                If myCustomCommand <> "0" Then
                    .CommandText = myCustomCommand
                Else
                    .CommandText = "QRY_Assessment_ActiveComboUser"
                End If
                .Parameters.AddWithValue("@UserID", _userId)
                .Parameters.AddWithValue("@AssessmentTypeID", AssessmentTypeID)
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetActiveAssessmentCommand", eErrorLevel.Medium)
        End Try

        Return myCmd
    End Function

    Public Function GetActiveAssessmentCommand_NoTarget() As SqlCommand
        ' Same parameters as GetActiveAssessmentCommand, but always uses the fixed procedure and
        ' never reads configuration.
        Dim myCmd As New SqlCommand
        Try
            With myCmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Assessment_ActiveCombo"
                .Parameters.AddWithValue("@UserID", _userId)
                .Parameters.AddWithValue("@AssessmentTypeID", AssessmentTypeID)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetActiveAssessmentCommand_NoTarget", eErrorLevel.Medium)
        End Try

        Return myCmd
    End Function

    Public Function GetAssessmentTarget() As DataTable
        ' Lists the targets of AssessmentID as seen by the current user, or Nothing after a logged
        ' failure.
        Dim myTable As DataTable = Nothing

        Try
            Dim myCmd As New SqlCommand
            With myCmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentTarget_List"
                .Parameters.AddWithValue("@UserID", _userId)
                .Parameters.AddWithValue("@AssessmentID", AssessmentID)
            End With

            myTable = OpenDataTable(myCmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetAssessmentTarget", eErrorLevel.Medium)
        End Try

        Return myTable
    End Function

    Public Function GetAssessmentQuestions(blnRepeatCheck As Boolean) As DataTable
        ' Appends seven answer columns to the question list. Saved answers are merged when
        ' ResponseID is above zero; otherwise a repeat check can prefill from PopulateRepeatCheck,
        ' and if not the columns stay DBNull.
        Dim myTable As DataTable = Nothing

        Try
            Dim myCmd As New SqlCommand
            With myCmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentQuestion_List"
                .Parameters.AddWithValue("@AssessmentID", AssessmentID)
            End With

            myTable = OpenDataTable(myCmd)

            Dim column1 As DataColumn = New DataColumn("ResponseQuestionID", GetType(Integer))
            myTable.Columns.Add(column1)

            Dim column2 As DataColumn = New DataColumn("Response")
            myTable.Columns.Add(column2)

            Dim column3 As DataColumn = New DataColumn("ResponseText", GetType(String))
            myTable.Columns.Add(column3)

            Dim column4 As DataColumn = New DataColumn("QuestionComment", GetType(String))
            myTable.Columns.Add(column4)

            ' Score is Single here but Integer in GetAssessmentQuestions_LabelCheck, so only this
            ' table keeps fractional scores.
            Dim column5 As DataColumn = New DataColumn("Score", GetType(Single))
            myTable.Columns.Add(column5)

            Dim column6 As DataColumn = New DataColumn("Recommended_QAFlagID", GetType(Integer))
            myTable.Columns.Add(column6)

            Dim column7 As DataColumn = New DataColumn("OverallComment", GetType(String))
            myTable.Columns.Add(column7)

            If ResponseID > 0 Then
                PopulateResponses(myTable, -999)
            Else
                If blnRepeatCheck Then
                    PopulateRepeatCheck(myTable)
                End If
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetAssessmentQuestions", eErrorLevel.High)
        End Try

        Return myTable
    End Function

    Public Function GetAssessmentQuestions_LabelCheck() As DataTable
        ' Label-check variant: it adds six answer columns without OverallComment and has no
        ' repeat-check prefill.
        Dim myTable As DataTable = Nothing

        Try
            Dim myCmd As New SqlCommand
            With myCmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentQuestion_LabelCheck"
                .Parameters.AddWithValue("@AssessmentID", AssessmentID)
            End With

            myTable = OpenDataTable(myCmd)

            With myTable
                Dim column1 As DataColumn = New DataColumn("ResponseQuestionID", GetType(Integer))
                .Columns.Add(column1)

                Dim column2 As DataColumn = New DataColumn("Response")
                .Columns.Add(column2)

                Dim column3 As DataColumn = New DataColumn("ResponseText", GetType(String))
                .Columns.Add(column3)

                Dim column4 As DataColumn = New DataColumn("QuestionComment", GetType(String))
                .Columns.Add(column4)

                Dim column5 As DataColumn = New DataColumn("Score", GetType(Integer))
                .Columns.Add(column5)

                Dim column6 As DataColumn = New DataColumn("Recommended_QAFlagID", GetType(Integer))
                .Columns.Add(column6)
            End With

            If myTable.Rows.Count > 0 Then
                For Each myRow As DataRow In myTable.Rows
                    ' Country-of-origin system questions are forced to ShortText whatever type the
                    ' query returned. AcceptChanges on each row keeps that override from appearing
                    ' as a pending edit.
                    If Not IsNull(myRow("Sys_Question")) Then
                        Select Case myRow("Sys_Question")
                            Case "CountryOrigin", "CountryOrigin_CaseEnd"
                                myRow("DataTypeID") = Enumerators.DataType.ShortText
                                myRow.AcceptChanges()
                        End Select
                    End If
                Next
            End If

            If ResponseID > 0 Then
                ' Saved answers are merged only for an existing response; a new label check
                ' returns the questions with empty answer columns.
                PopulateResponses(myTable, -999)
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetAssessmentQuestions_LabelCheck", eErrorLevel.High)
        End Try

        Return myTable
    End Function

End Class

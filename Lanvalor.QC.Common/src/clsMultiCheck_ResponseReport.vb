' Builds the data tables behind a multi-check response report and sets up the C1Report subreports
' that show them. In the report, each parent response is shown with its child checks side by side
' as numbered columns. SetupDataTables runs a fixed pipeline: it writes the selected responses,
' reads header and question rows from stored procedures, numbers the child responses into
' ChildChecks, pivots the rows into Check and ResponseCheck columns, and tags comments and
' attachments with check numbers. MaxChildChecks sizes the pivot tables, and ReportCopies and
' _checkNumbersList describe extra five-column subreport copies. InitialiseReport later reads all
' three to add those copies and rebind their fields.
Imports C1.C1Report
Imports RentaRio.Lanvalor.QC.Reporting

Public Class clsMultiCheck_ResponseReport
    Inherits QCReport

    ''' <summary>
    ''' Decides in GetAssessmentAndQuestionData whether synthetic "Include In Summary" rows are
    ''' added. It is also passed to the fill procedure when it is above zero.
    ''' </summary>
    Public AssessmentTypeId As Integer
    ''' <summary>
    ''' Number of check column slots in the pivot tables. After setup it is a multiple of five and
    ''' at least five, e.g. 7 checks give 10 slots.
    ''' </summary>
    Public MaxChildChecks As Integer
    ''' <summary>
    ''' Number of five-check blocks, set only when MaxChildChecks exceeds five. Block 1 uses the
    ''' base subreports, and blocks 2 onward get numbered subreport copies.
    ''' </summary>
    Public ReportCopies As Integer
    ''' <summary>
    ''' Entry x holds the five check numbers of block x+1, so entry 0 is 1-5 and entry 1 is 6-10. It
    ''' is filled by the header split and read by the question split and by InitialiseReport.
    ''' </summary>
    Private ReadOnly _checkNumbersList As New List(Of List(Of Integer))
    ''' <summary>
    ''' Pairs of (check number, child response ID). Numbering restarts at 1 for each parent, so a
    ''' key can repeat across parents; code that maps a response to its check matches on the value.
    ''' </summary>
    Public ChildChecks As List(Of KeyValuePair(Of Integer, Integer))
    Public AppId As Integer
    Public HideActions As Boolean
    ''' <summary>
    ''' On set, each ID is replaced by its parent when GetParentID returns a positive value, and
    ''' repeats are dropped in first-seen order, e.g. [12, 13, 20] with 12 and 13 under parent 10
    ''' becomes [10, 20]. UserID is read at set time, so it should already be set.
    ''' </summary>
    Public Property ResponseIDs As IList(Of Integer)
        Get
            Return _responseIds
        End Get
        Set(value As IList(Of Integer))
            If value Is Nothing Then
                _responseIds = Nothing
            Else
                Dim objResponse As New clsResponse(UserID)
                _responseIds = New List(Of Integer)
                For Each responseId In value
                    Dim parentId As Integer = objResponse.GetParentID(responseId)
                    If parentId > 0 Then
                        responseId = parentId
                    End If
                    If Not _responseIds.Contains(responseId) Then
                        _responseIds.Add(responseId)
                    End If
                Next
            End If
        End Set
    End Property

    Private _responseIds As List(Of Integer)

    ''' <summary>
    ''' Both constructors take the attachment report list from the MultiCheckResponseReport
    ''' definition; they differ only in whether a user ID is passed to the base.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ReportsContainingAttachments = RentaRio.Lanvalor.QC.Reporting.Reports.MultiCheckResponseReport.ReportsContainingAttachments
    End Sub

    Public Sub New(userId As Integer)
        MyBase.New(userId)
        ReportsContainingAttachments = RentaRio.Lanvalor.QC.Reporting.Reports.MultiCheckResponseReport.ReportsContainingAttachments
    End Sub

    ''' <summary>
    ''' The order matters. The temp selection is written before any report procedure runs.
    ''' GetMaxNoChildChecks fills ChildChecks and MaxChildChecks before any pivot table is shaped.
    ''' Comments and attachments come last because they map response IDs through ChildChecks.
    ''' </summary>
    Protected Overrides Sub SetupDataTables()
        MyBase.SetupDataTables()
        SetTempSelected()

        SetParentDataTopLevelData()
        Dim headerData As DataTable = GetHeaderData()
        Dim childHeaderData As DataTable = SetParentHeaderDataAndGetChildHeaderData(headerData)
        Dim questionData As DataTable = GetMaxNoChildChecks(childHeaderData)
        Dim variableHeaderData As DataTable = GetVariableHeaderData(headerData, childHeaderData)
        ' Sets ReportCopies and _checkNumbersList, which the question split below reuses, so it
        ' must run first.
        SplitHeaderResponsesIntoAdditionalBy5SubReports(variableHeaderData)

        ' Appends synthetic rows to questionData, so it must run before the pivot on the next line
        ' reads that table.
        GetAssessmentAndQuestionData(questionData)
        Dim multiCheckQuestionData As DataTable = CreateMultiCheckQuestionDataTable(questionData)
        SplitQuestionResponsesIntoAdditionalBy5SubReports(multiCheckQuestionData)

        SetCommentsData()
        SetQcActionsData()
        SetAttachmentsData()
    End Sub

    ''' <summary>
    ''' Sorts header rows by two flags. Rows with no SelectedValue and VariableItem False are parent
    ''' headers, and rows with a SelectedValue and VariableItem True are child headers. Rows in
    ''' neither case are left out here, though PopulateSummaryValues later reads the
    ''' null-SelectedValue variable rows from the full headerData.
    ''' </summary>
    Private Function SetParentHeaderDataAndGetChildHeaderData(headerData As DataTable) As DataTable

        Dim parentHeaderData As DataTable = headerData.Clone
        Dim childHeaderData As DataTable = headerData.Clone

        For Each drv In headerData.Rows
            If SystemGlobals.IsNull(drv.Item("SelectedValue")) And (drv.Item("VariableItem") = False) Then
                parentHeaderData.ImportRow(drv)
            ElseIf Not SystemGlobals.IsNull(drv.Item("SelectedValue")) And drv.Item("VariableItem") = True Then
                childHeaderData.ImportRow(drv)
            End If
        Next

        ' Parent-level headers go straight to the fixed header subreport; only the child rows need
        ' pivoting.
        SetReportData(parentHeaderData, "MultiCheck_ResponseReport_SubHeader")

        Return childHeaderData
    End Function

    ''' <summary>
    ''' Does nothing when ResponseIDs is Nothing, leaving the existing temp selection in place.
    ''' Otherwise it clears the selection and adds each ID with its list position as text ("0", "1",
    ''' ...).
    ''' </summary>
    Private Sub SetTempSelected()
        If ResponseIDs Is Nothing Then
            Return
        End If
        Dim objTempData As New clsTempData(UserID, Nothing)
        objTempData.ClearTempSelected()
        For i As Integer = 0 To ResponseIDs.Count - 1
            objTempData.AddTempSelected(ResponseIDs(i), i.ToString())
        Next
    End Sub

    ''' <summary>
    ''' Takes the largest NoOfChildChecks among child header rows to size MaxChildChecks, then loads
    ''' the questions and builds ChildChecks. The headers are tried first, and the questions are
    ''' used only if the headers yield none.
    ''' </summary>
    Private Function GetMaxNoChildChecks(childHeaderData As DataTable) As DataTable
        Dim dataView As New DataView(childHeaderData)
        dataView.Sort = "NoOfChildChecks DESC"
        ' Zero when there are no child header rows, which still gives MaxChildChecks 5 through
        ' GetNumberOfCheckFields.
        Dim maxNoOfChildChecks = If(dataView.Count > 0, CType(dataView(0)("NoOfChildChecks"), Integer), 0)
        MaxChildChecks = GetNumberOfCheckFields(maxNoOfChildChecks)

        Dim questionData As DataTable = GetQuestionData()

        SetChildChecksDictionaryFromHeaders(childHeaderData)
        ' The DataView stays sorted descending, so the callee reads the maximum count from its
        ' first row.
        SetChildChecksDictionaryFromQuestions(dataView, questionData)

        Return questionData
    End Function

    ''' <summary>
    ''' Loads attachments and labels each one with the check number of its response so the subreport
    ''' can place it in the right column.
    ''' </summary>
    Private Sub SetAttachmentsData()
        Dim sqlCommand As New SqlClient.SqlCommand()
        With sqlCommand
            .Connection = SystemGlobals.myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "RPT_Response_MultiCheck_Attachments"
            .Parameters.AddWithValue("@UserID", UserID)
        End With

        Dim attachmentData As DataTable = DataFunctions.OpenDataTable(sqlCommand)

        ' flip key values to map response ID to check no.
        Dim checksDictionary As New Dictionary(Of Integer, Integer)
        For Each child In ChildChecks
            ' When a response ID appears in more than one pair, the first check number wins.
            If Not checksDictionary.ContainsKey(child.Value) Then
                checksDictionary.Add(child.Value, child.Key)
            End If
        Next

        ' A String column so it can hold either a check number or "summary". Responses that are
        ' not child checks, such as the parent itself, get "summary".
        attachmentData.Columns.Add("CheckNo", GetType(String))
        For Each drv In attachmentData.Rows
            Dim responseId As Integer = drv.Item("ResponseID")
            If checksDictionary.ContainsKey(responseId) Then
                drv.Item("CheckNo") = checksDictionary(responseId)
            Else
                drv.Item("CheckNo") = "summary"
            End If

            ' A null ParentID is filled with the row's own response ID, so parent-level
            ' attachments carry a parent key like child ones.
            If SystemGlobals.IsNull(drv.Item("ParentID")) Then
                drv.Item("ParentID") = responseId
            End If
        Next

        SetReportData(attachmentData, "MultiCheck_ResponseReport_SubAttachments")
    End Sub

    Private Sub SetQcActionsData()
        Dim sqlCommand As New SqlClient.SqlCommand()
        With sqlCommand
            .Connection = SystemGlobals.myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "RPT_Response_Action"
            .Parameters.AddWithValue("@UserID", UserID)
        End With

        SetReportData(sqlCommand, New String() {"MultiCheck_ResponseReport_SubActions"})
    End Sub

    ''' <summary>
    ''' Loads comments and tags each with its check number. The inner loop scans every pair, so the
    ''' last matching pair wins, and comments from responses outside ChildChecks keep a null
    ''' CheckNo.
    ''' </summary>
    Private Sub SetCommentsData()
        Dim sqlCommand As New SqlClient.SqlCommand()
        With sqlCommand
            .Connection = SystemGlobals.myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "RPT_Response_MultiCheck_Comments"
            .Parameters.AddWithValue("@UserID", UserID)
        End With

        Dim CommentData As DataTable = DataFunctions.OpenDataTable(sqlCommand)

        CommentData.Columns.Add("CheckNo", GetType(Integer))

        For Each row In CommentData.Rows
            For Each child In ChildChecks
                If row.Item("ResponseID") = child.Value Then
                    row.Item("CheckNo") = child.Key
                End If
            Next child
        Next row

        SetReportData(CommentData, "MultiCheck_ResponseReport_SubComments")
    End Sub

    ''' <summary>
    ''' Builds the numbered SubQuestions copies for check blocks 2 onward, mirroring the header
    ''' split. It relies on ReportCopies and _checkNumbersList already being set by that split.
    ''' </summary>
    Private Sub SplitQuestionResponsesIntoAdditionalBy5SubReports(multiCheckQuestionData As DataTable)
        ' test if basic report has enough fields and sub reports to cope with max children
        ' If Not, create extra sub reports
        If MaxChildChecks <= 5 Then
            Return
        End If

        ' The first block's columns are removed up front because the base SubQuestions table
        ' already covers checks 1-5.
        Dim questionSubReport As DataTable = multiCheckQuestionData.Copy()

        'remove check fields
        For i = 1 To 5
            questionSubReport.Columns.Remove("ResponseCheck" & i)
            questionSubReport.Columns.Remove("ResponseCheck" & i & "_QAFlagID")
            questionSubReport.Columns.Remove("OverallScore_ResponseCheck" & i)
            questionSubReport.Columns.Remove("QAFlag_ResponseCheck" & i)
            questionSubReport.Columns.Remove("QAFlag_BackColour" & i)
            questionSubReport.Columns.Remove("Overall_BackColour" & i)
        Next

        ' Each pass registers a copy of what remains, then removes block x's columns so the next
        ' copy starts at the following block. For example, with MaxChildChecks 15, SubQuestions1
        ' holds checks 6-15 and SubQuestions2 holds 11-15.
        For x = 1 To ReportCopies - 1

            Dim subReportCopy = questionSubReport.Copy()
            SetReportData(subReportCopy, "MultiCheck_ResponseReport_SubQuestions" & x)

            ' remove unwanted check fields
            Dim startingCheckNumber As Integer = _checkNumbersList(x)(0)
            Dim endingCheckNumber = _checkNumbersList(x)(4)

            For i As Integer = startingCheckNumber To endingCheckNumber
                questionSubReport.Columns.Remove("ResponseCheck" & i)
                questionSubReport.Columns.Remove("ResponseCheck" & i & "_QAFlagID")
                questionSubReport.Columns.Remove("OverallScore_ResponseCheck" & i)
                questionSubReport.Columns.Remove("QAFlag_ResponseCheck" & i)
                questionSubReport.Columns.Remove("QAFlag_BackColour" & i)
                questionSubReport.Columns.Remove("Overall_BackColour" & i)
            Next

        Next
    End Sub

    ''' <summary>
    ''' Pivots the question rows into one row per question and parent, fills gaps in each check's
    ''' overall colour, and copies each parent's own answer into the summary columns before
    ''' registering the table.
    ''' </summary>
    Private Function CreateMultiCheckQuestionDataTable(questionData As DataTable) As DataTable

        Dim multiCheckQuestionData As DataTable = GetMultiCheckQuestionData(questionData)

        ' single set of Overall Colour values in the separate table, so make sure all the rows alike
        For Each child In ChildChecks
            ' Rows for a check may lack the overall colour. The first non-null value found for
            ' that check number is copied into every row where it is missing.
            Dim dataRowArray = multiCheckQuestionData.Select(String.Format("Overall_BackColour{0} IS NOT NULL", child.Key))
            If dataRowArray.Any Then
                Dim overallBackColour As String = dataRowArray(0)("Overall_BackColour" & child.Key)
                For Each drv In multiCheckQuestionData.Rows
                    If SystemGlobals.IsNull(drv.Item("Overall_BackColour" & child.Key)) Then
                        drv.Item("Overall_BackColour" & child.Key) = overallBackColour
                    End If
                Next drv
            End If
        Next child


        'populate header and summary rows with values from questions.
        For Each drv In questionData.Rows
            ' Rows with no SelectedValue are the parent's own answers. Their ResponseID is the
            ' parent ID, which equals the SelectedValue on its child rows, so the filter pairs the
            ' two.
            If SystemGlobals.IsNull(drv.Item("SelectedValue")) Then
                Dim assessmentQuestionID As Integer? = drv.Item("AssessmentQuestionID")
                Dim responseID As Integer? = drv.Item("ResponseID")

                If Not SystemGlobals.IsNull(assessmentQuestionID) And Not SystemGlobals.IsNull(responseID) Then
                    Dim dataRow As DataRow = multiCheckQuestionData.Select(String.Format("AssessmentQuestionID={0} AND SelectedValue={1}", assessmentQuestionID, responseID)).FirstOrDefault()
                    If dataRow IsNot Nothing Then
                        dataRow("SummaryResponse") = drv.Item("Response_Text")
                        dataRow("OverallSummaryScore") = (drv.Item("Actual_Score"))
                        dataRow("Summary_BackColour") = drv.Item("QAFlagBackColour") ' not always qa flag, AQCMultiSummary assessment takes the response of the tickbox
                    End If
                End If
            End If
        Next

        SetReportData(multiCheckQuestionData, "MultiCheck_ResponseReport_SubQuestions")

        Return multiCheckQuestionData
    End Function

    ''' <summary>
    ''' Creates one output row per (SelectedValue, AssessmentQuestionID). For each child answer, it
    ''' writes the text, flag, score and colours into the column set named by that child's check
    ''' number.
    ''' </summary>
    Private Function GetMultiCheckQuestionData(questionData As DataTable) As DataTable

        Dim multiCheckQuestionData As DataTable = CreateMultiCheckQuestionDataTable()

        For Each drv In questionData.Rows
            If SystemGlobals.IsNull(drv.Item("SelectedValue")) = False Then
                ' A null question ID is grouped as 0 through NullToZero. ImportRow copies only the
                ' source columns whose names match the target schema, leaving the check columns
                ' empty.
                If multiCheckQuestionData.Select("SelectedValue=" & drv.Item("SelectedValue") & " AND AssessmentQuestionID='" & SystemGlobals.NullToZero(drv.Item("AssessmentQuestionID")).ToString & "'").Length = 0 Then
                    multiCheckQuestionData.ImportRow(drv)
                End If
                For Each child In ChildChecks
                    ' A response can sit under one check number per pair, so the matching pair's
                    ' key selects which ResponseCheckN column set receives the answer.
                    If child.Value = drv.Item("ResponseID") Then
                        Dim dataRows() As DataRow = multiCheckQuestionData.Select("SelectedValue=" & drv.Item("SelectedValue") & " AND AssessmentQuestionID='" & SystemGlobals.NullToZero(drv.Item("AssessmentQuestionID")).ToString & "'")
                        If dataRows.Length > 0 Then 'there are multiple rows per question in the resultset
                            dataRows(0).Item("ResponseCheck" & child.Key) = drv.Item("Response_Text")
                            dataRows(0).Item("ResponseCheck" & child.Key & "_QAFlagID") = drv.Item("Recommended_QAFlagID")
                            dataRows(0).Item("OverallScore_ResponseCheck" & child.Key) = drv.Item("Actual_Score")
                            dataRows(0).Item("QAFlag_ResponseCheck" & child.Key) = drv.Item("OverallFlag")
                            dataRows(0).Item("QAFlag_BackColour" & child.Key) = drv.Item("QAFlagBackColour")
                            dataRows(0).Item("Overall_BackColour" & child.Key) = drv.Item("OverallBackColour")
                        End If
                    End If
                Next child
            End If

        Next

        Return multiCheckQuestionData
    End Function

    ''' <summary>
    ''' Schema for the pivoted questions. It must be built after MaxChildChecks is final, because
    ''' the per-check columns are sized from it.
    ''' </summary>
    Private Function CreateMultiCheckQuestionDataTable() As DataTable
        Dim multiCheckQuestionData As New DataTable

        With multiCheckQuestionData
            .Columns.Add("SelectedValue", GetType(Integer))
            .Columns.Add("AssessmentQuestionID", GetType(Integer))
            .Columns.Add("QuestionNumber", GetType(String))
            .Columns.Add("Question", GetType(String))
            .Columns.Add("QuestionLevelSort", GetType(String))
            .Columns.Add("IsSectionHeaderRow", GetType(Boolean))
            .Columns.Add("SummaryResponse", GetType(String))
            .Columns.Add("OverallSummaryScore", GetType(Integer))
            .Columns.Add("Summary_BackColour", GetType(String))
            .Columns.Add("OverallSummary_BackColour", GetType(String))
            .Columns.Add("NoOfQuestionsToHide", GetType(Integer))
            ' Six columns per check slot: text, recommended flag ID, score, flag, flag colour and
            ' overall colour, e.g. ResponseCheck3 to Overall_BackColour3.
            For i As Integer = 1 To MaxChildChecks
                .Columns.Add("ResponseCheck" & i, GetType(String))
                .Columns.Add("ResponseCheck" & i & "_QAFlagID", GetType(Integer))
                .Columns.Add("OverallScore_ResponseCheck" & i, GetType(Integer))
                .Columns.Add("QAFlag_ResponseCheck" & i, GetType(String))
                .Columns.Add("QAFlag_BackColour" & i, GetType(String))
                .Columns.Add("Overall_BackColour" & i, GetType(String))
            Next
        End With
        Return multiCheckQuestionData
    End Function

    ''' <summary>
    ''' For the AQCMultiSummary format only, appends one synthetic question per child check showing
    ''' whether that check is included in the summary. The row uses AssessmentQuestionID 0 so it
    ''' pivots into its own row.
    ''' </summary>
    Private Sub GetAssessmentAndQuestionData(questionData As DataTable)
        Dim objResponse As New clsAssessmentAdmin(UserID)
        If objResponse.GetAssessmentFormat(AssessmentTypeId) = SystemGlobals.eAssessmentFormat.AQCMultiSummary Then 'add questions for last child
            For Each child In ChildChecks
                Dim dr As DataRow
                dr = questionData.NewRow
                dr.Item("ResponseID") = child.Value
                dr.Item("AssessmentQuestionID") = 0
                dr.Item("Question") = "Include In Summary"

                Dim apprRowList() As DataRow = questionData.Select("ResponseID = " & child.Value)
                ' Children with no question rows get no synthetic row; the new row built above is
                ' simply not added.
                If apprRowList.Count = 0 Then Continue For
                Dim apprStatus As Integer
                If apprRowList.Count > 0 Then apprStatus = apprRowList(0).Item("RecordStatus")

                ' The answer comes from the RecordStatus of the child's first question row:
                ' Disallowed gives "No", and any other status gives "Yes".
                If apprStatus = SystemGlobals.eRecordStatus.Disallowed Then
                    dr.Item("Response_Text") = "No"
                Else
                    dr.Item("Response_Text") = "Yes"
                End If


                ' SelectedValue, flag, colour and score are copied from the child's first question
                ' row, so the synthetic row pivots under the same parent as the child's real
                ' answers.
                dr.Item("SelectedValue") = apprRowList(0).Item("SelectedValue")
                dr.Item("OverallFlag") = apprRowList(0).Item("OverallFlag")
                dr.Item("OverallBackColour") = apprRowList(0).Item("OverallBackColour")
                dr.Item("Actual_Score") = apprRowList(0).Item("Actual_Score")

                questionData.Rows.Add(dr)
            Next child
        End If
    End Sub

    ''' <summary>
    ''' When more than five checks exist, splits the header pivot into extra numbered copies, one
    ''' per additional block of five. It records the block numbering that the question split and
    ''' InitialiseReport reuse.
    ''' </summary>
    Private Sub SplitHeaderResponsesIntoAdditionalBy5SubReports(variableHeaderHeader As DataTable)
        ' test if basic report has enough fields and sub reports to cope with max children
        ' If Not, create extra sub reports
        If MaxChildChecks <= 5 Then
            Return 'nothing to do
        End If

        ' Exact division, because MaxChildChecks is always a multiple of five, e.g. 15 gives 3.
        ReportCopies = CInt(MaxChildChecks / 5)

        Dim startNumber As Integer = 1
        ' Builds consecutive blocks of five, e.g. for 3 copies: [1..5], [6..10], [11..15].
        For i As Integer = 1 To ReportCopies
            Dim checkNumbers As New List(Of Integer)
            checkNumbers = Enumerable.Range(startNumber, 5).ToList()

            _checkNumbersList.Add(checkNumbers)

            startNumber += 5
        Next

        Dim headerSubReport As DataTable = variableHeaderHeader.Copy()

        'remove check fields
        For i = 1 To 5
            headerSubReport.Columns.Remove("Check" & i)
        Next

        ' Each pass registers a copy of the remaining columns and then removes block x, so copy 1
        ' of 15 checks holds Check6-Check15 and copy 2 holds Check11-Check15.
        For x = 1 To ReportCopies - 1

            Dim subReportCopy = headerSubReport.Copy()
            SetReportData(subReportCopy, "MultiCheck_ResponseReport_SubVariableHeader" & x)

            ' remove unwanted check fields
            Dim startingCheckNumber As Integer = _checkNumbersList(x)(0)
            Dim endingCheckNumber = _checkNumbersList(x)(4)
            For i As Integer = startingCheckNumber To endingCheckNumber
                headerSubReport.Columns.Remove("Check" & i)
            Next

        Next
    End Sub

    ''' <summary>
    ''' Fills the Summary column from parent-level variable header rows. A pivot row matches when it
    ''' has the same HeaderText and its SelectedValue equals the parent's ResponseID. Only parents
    ''' with a non-null Header_Numeric are copied; Summary is an Integer column, so Header_Text is
    ''' converted on assignment.
    ''' </summary>
    Private Sub PopulateSummaryValues(headerData As DataTable, variableHeaderData As DataTable)
        For Each drv In headerData.Rows
            If SystemGlobals.IsNull(drv.Item("SelectedValue")) And (drv.Item("VariableItem") = True) Then
                For Each childDrv In variableHeaderData.Rows
                    If childDrv.Item("HeaderText") = drv.Item("HeaderText") And
                            Not SystemGlobals.IsNull(drv.Item("Header_Numeric")) And
                            childDrv.Item("SelectedValue") = drv.Item("ResponseID") Then
                        childDrv.Item("Summary") = drv.Item("Header_Text")
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Pivots the child header rows into one row per (SelectedValue, HeaderText) with a CheckN
    ''' column per check slot. Each child's Header_Text goes into the column matching its check
    ''' number, and then parent summaries are added.
    ''' </summary>
    Private Function GetVariableHeaderData(headerData As DataTable, childHeaderData As DataTable) As DataTable

        Dim variableHeaderData As New DataTable
        variableHeaderData.Columns.Add("SelectedValue", GetType(Integer))
        variableHeaderData.Columns.Add("HeaderText", GetType(String))
        variableHeaderData.Columns.Add("NoOfChildChecks", GetType(Integer))
        variableHeaderData.Columns.Add("NoOfHeadersToHide", GetType(Integer))

        ' Sized from MaxChildChecks, which must already be final; the header split later removes
        ' these columns by number.
        For i As Integer = 1 To MaxChildChecks
            variableHeaderData.Columns.Add("Check" & i, GetType(String))
        Next
        variableHeaderData.Columns.Add("Summary", GetType(Integer))

        For Each drv In childHeaderData.Rows

            ' Single quotes in HeaderText are doubled so the Select filter stays a valid string
            ' literal.
            If variableHeaderData.Select("SelectedValue=" & drv.Item("SelectedValue") & " AND HeaderText='" & drv.Item("HeaderText").ToString().Replace("'", "''") & "'").Length = 0 Then
                variableHeaderData.ImportRow(drv)
            End If
            For Each child In ChildChecks
                If child.Value = drv.Item("ResponseID") Then
                    Dim dataRows() As DataRow = variableHeaderData.Select("SelectedValue=" & drv.Item("SelectedValue") & " AND HeaderText='" & drv.Item("HeaderText").ToString().Replace("'", "''") & "'")
                    If dataRows.Length > 0 Then
                        dataRows(0).Item("Check" & child.Key) = drv.Item("Header_Text")
                    End If
                End If
            Next child

        Next

        PopulateSummaryValues(headerData, variableHeaderData)

        SetReportData(variableHeaderData, "MultiCheck_ResponseReport_SubVariableHeader")

        Return variableHeaderData

    End Function

    ''' <summary>
    ''' Fallback numbering from the question rows when the header pass found no children. It then
    ''' sets the final MaxChildChecks.
    ''' </summary>
    Private Sub SetChildChecksDictionaryFromQuestions(dataView As DataView, questionData As DataTable)
        'If no headers, will build child checks dictionary from Questions values, maintaining code for backwards compatibility
        If ChildChecks.Count = 0 Then
            Dim dr As DataRow
            Dim selectedValue As String = Nothing
            Dim responseID As String = Nothing
            Dim j As Integer = 1

            ' loop answers and assign check numbers based on each change of response / responseID (some might change selected value but same response ID, thanks to smashcard)
            ' problems are when selected value remains the same but the Response ID changes
            ' problems are when a question has only one answer missing.  the next checklist ( still with parent id ) is treated as the next checkNo
            For i = 0 To questionData.Rows.Count - 1 'maintain performance by avoiding multiple xml reader calls on the report

                dr = questionData.Rows(i)
                ' Rows with a SelectedValue are child answers. Rows with a null ResponseID also
                ' pass here, while parent rows, which have a ResponseID but no SelectedValue, fall
                ' through to the reset branch.
                If Not SystemGlobals.IsNull(dr.Item("SelectedValue")) Or SystemGlobals.IsNull(dr.Item("ResponseID")) Then
                    ' No run is open, so this row starts one and takes the current number j.
                    If SystemGlobals.IsNull(selectedValue) Then
                        selectedValue = dr.Item("SelectedValue").ToString
                        responseID = dr.Item("ResponseID").ToString
                        ChildChecks.Add(New KeyValuePair(Of Integer, Integer)(j, CType(dr.Item("ResponseID"), Integer)))
                        j = j + 1
                    ElseIf selectedValue = dr.Item("SelectedValue").ToString And responseID <> dr.Item("ResponseID").ToString Then
                        ChildChecks.Add(New KeyValuePair(Of Integer, Integer)(j, CType(dr.Item("ResponseID"), Integer)))
                        responseID = dr.Item("ResponseID").ToString
                        j = j + 1
                    End If
                Else
                    ' A parent row ends the run, so numbering restarts at 1 for the next parent's
                    ' children.
                    selectedValue = Nothing
                    responseID = Nothing
                    j = 1
                End If
            Next
        End If

        Dim noOfTotalChecks As Integer = ChildChecks.Count

        ' handle the above cases by incorporating total checks
        If dataView.Count > 0 Then
            ' When header rows exist, their largest NoOfChildChecks overrides the count found
            ' above, e.g. 7 checks found but a header max of 12 gives MaxChildChecks 15.
            noOfTotalChecks = CInt(dataView(0)("NoOfChildChecks")) 'highest nochildchecks at parent level
        End If


        MaxChildChecks = GetNumberOfCheckFields(noOfTotalChecks)
    End Sub

    ''' <summary>
    ''' Numbers the child header rows, which must arrive grouped by parent (SelectedValue) and then
    ''' by response. For example, rows (100,5),(100,5),(100,6),(200,7),(200,8) as (SelectedValue,
    ''' ResponseID) give pairs (1,5),(2,6),(1,7),(2,8).
    ''' </summary>
    Private Sub SetChildChecksDictionaryFromHeaders(childHeaderData As DataTable)
        ChildChecks = New List(Of KeyValuePair(Of Integer, Integer))
        Dim j = 1
        For i = 0 To childHeaderData.Rows.Count - 1 'maintain performance by avoiding multiple xml reader calls on the report
            Dim dr As DataRow
            dr = childHeaderData.Rows(i)

            ' The first row always starts numbering at 1, whatever its values.
            If i = 0 Then
                ChildChecks.Add(New KeyValuePair(Of Integer, Integer)(j, CType(dr.Item("ResponseID"), Integer)))
                j = j + 1
            ElseIf Not (SystemGlobals.IsNull(dr.Item("SelectedValue")) Or SystemGlobals.IsNull(childHeaderData.Rows(i - 1).Item("SelectedValue"))) Then
                ' A new parent restarts numbering at 1.
                If dr.Item("SelectedValue") <> childHeaderData.Rows(i - 1).Item("SelectedValue") Then
                    j = 1
                End If
                ' A new check number is added only when the ResponseID differs from the previous
                ' row, so repeated rows of one response share a number.
                If dr.Item("ResponseID") <> childHeaderData.Rows(i - 1).Item("ResponseID") Then
                    ChildChecks.Add(New KeyValuePair(Of Integer, Integer)(j, CType(dr.Item("ResponseID"), Integer)))
                    j = j + 1
                End If
            End If
        Next
    End Sub

    Private Function GetQuestionData() As DataTable
        Dim sqlCommand As New SqlClient.SqlCommand()
        With sqlCommand
            .Connection = SystemGlobals.myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "RPT_Response_MultiCheckQuestion"
            .Parameters.AddWithValue("@UserID", UserID)
        End With

        Return DataFunctions.OpenDataTable(sqlCommand)
    End Function

    Private Function GetHeaderData() As DataTable
        Dim sqlCommand As New SqlClient.SqlCommand()
        With sqlCommand
            .Connection = SystemGlobals.myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "RPT_Response_MultiCheckHeader"
            .Parameters.AddWithValue("@UserID", UserID)
        End With

        Return DataFunctions.OpenDataTable(sqlCommand)
    End Function

    ''' <summary>
    ''' Loads the top-level rows as the "Main" table, which InitialiseReport later hands to the
    ''' report.
    ''' </summary>
    Private Sub SetParentDataTopLevelData()
        Dim sqlCommand As New SqlClient.SqlCommand()
        Dim dataTable As DataTable
        With sqlCommand
            .Connection = SystemGlobals.myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "RPT_Response_MultiCheck"
            .Parameters.AddWithValue("@UserID", UserID)
            ' @FilterApplied is sent only when a filter is on; otherwise the parameter is left out
            ' entirely.
            If IsFilterApplied = True Then
                .Parameters.AddWithValue("@FilterApplied", 1)
            End If

            .Parameters.AddWithValue("@AppID", AppId)
        End With

        dataTable = DataFunctions.OpenDataTable(sqlCommand)
        SetReportData(dataTable, "Main")
    End Sub

    ''' <summary>
    ''' Runs two fill procedures for a period and optional flag: first the QA-flag selection, then
    ''' the response summary selection. Zero or negative IDs omit their parameters.
    ''' </summary>
    Public Function FillSelected_PeriodAlerts(qaFlagId As Integer, assessmentId As Integer, startDate As Date, endDate As Date) As Boolean
        Try
            'need to do this through a stored procedure as well so use the same code as the staff report
            With New SqlClient.SqlCommand
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "APP_TEMP_SelectedItem_QAFlag"
                .Parameters.AddWithValue("@UserID", UserID)

                If qaFlagId <> 0 Then
                    .Parameters.AddWithValue("@QAFlagID", qaFlagId)
                End If

                .ExecuteNonQuery()
            End With

            ' Fill Temp_StaffSelected
            With New SqlClient.SqlCommand
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_ResponseSummary_FillSelected"

                If AssessmentTypeId > 0 Then
                    .Parameters.AddWithValue("@AssessmentTypeID_LIST", AssessmentTypeId)
                End If
                If assessmentId > 0 Then
                    .Parameters.AddWithValue("@AssessmentID", assessmentId)
                End If
                .Parameters.AddWithValue("@DateFrom", startDate)
                .Parameters.AddWithValue("@DateTo", endDate)
                .Parameters.AddWithValue("@UserID", UserID)

                .ExecuteNonQuery()
            End With
            ' The Catch only logs, so a failure leaves the function returning its default value,
            ' False.
            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponseReport FillSelected_PeriodAlerts", eErrorLevel.High, "", False, 0)
        End Try
    End Function

    ''' <summary>
    ''' Rounds up to a whole number of five-column blocks, with a minimum of one block: 0 or 5 give
    ''' 5, 6 gives 10, 12 gives 15.
    ''' </summary>
    Private Function GetNumberOfCheckFields(numChecks As Integer) As Integer ' we need to ensure we have an extra 5 fields blank at the end for tickboxes etc.
        Return CInt(Math.Max(5, Math.Ceiling(numChecks / 5) * 5))
    End Function

    ''' <summary>
    ''' Loads the report layout and adds subreports in display order. For each extra check block, it
    ''' shows the copy and rebinds its captions and data fields to that block's check numbers. It
    ''' needs the data tables, ReportCopies and _checkNumbersList to be set already.
    ''' </summary>
    Protected Overrides Sub InitialiseReport()

        Try
            Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")
            Rpt.ReportDataTable = GetReportData("Main") 'will allow local charts to access data in this table
            Rpt.ReportName = "MultiCheck_ResponseReport"

            Rpt.SubReports.Add(NewSubReport("MultiCheck_ResponseReport_SubHeader", ""))
            Rpt.SubReports.Add(NewSubReport("MultiCheck_ResponseReport_SubVariableHeader", ""))
            Rpt.SubReports.Add(NewSubReport("MultiCheck_ResponseReport_SubQuestions", ""))

            If MaxChildChecks > 5 Then
                ' Copies are numbered 1 to ReportCopies-1, matching the table names registered by
                ' the two split methods.
                For i As Integer = 1 To ReportCopies - 1
                    ' create copies dynamically to envelope the existing fields
                    Rpt.SubReports.Add(NewSubReport("MultiCheck_ResponseReport_SubVariableHeader" & i, ""))
                    Rpt.SubReports.Add(NewSubReport("MultiCheck_ResponseReport_SubQuestions" & i, ""))
                Next
            End If

            Rpt.SubReports.Add(NewSubReport("MultiCheck_ResponseReport_SubComments", ""))
            Rpt.SubReports.Add(NewSubReport("MultiCheck_ResponseReport_SubActions", ""))
            Rpt.SubReports.Add(NewSubReport("MultiCheck_ResponseReport_SubAttachments", ""))

            ' Fields only exist after this call, so the rebinding below must follow it.
            Rpt.InitialiseReport()

            ' we make all the check headers and tickbox check dynamic to cope with any number which we support dynamically
            If MaxChildChecks > 5 Then
                For j As Integer = 1 To ReportCopies - 1
                    Dim varHeaderFld As Field = Rpt.ExistingField("MultiCheck_ResponseReport_SubVariableHeader" & j)
                    Dim questionFld As Field = Rpt.ExistingField("MultiCheck_ResponseReport_SubQuestions" & j)
                    ' If a copy's host field is missing, the error is logged and no later copies
                    ' are configured.
                    If varHeaderFld Is Nothing Then
                        SystemGlobals.ErrLog.WriteToErrLog(Nothing, "clsMultiCheck_ResponseReport.InitialiseReport", eErrorLevel.Low, "Unable to find field MultiCheck_ResponseReport_SubVariableHeader" & j.ToString & " in report.", False, 0)
                        Exit For
                    End If
                    varHeaderFld.Visible = True
                    Dim qAnswerFld As Field = Rpt.ExistingField("MultiCheck_ResponseReport_SubQuestions" & j)
                    qAnswerFld.Visible = True

                    ' Captions show real check numbers, e.g. copy 1 shows "Check 6" to "Check 10".
                    With varHeaderFld.Subreport
                        .Fields("fldCheck1Header").Text = "Check " & _checkNumbersList(j)(0)
                        .Fields("fldCheck2Header").Text = "Check " & _checkNumbersList(j)(1)
                        .Fields("fldCheck3Header").Text = "Check " & _checkNumbersList(j)(2)
                        .Fields("fldCheck4Header").Text = "Check " & _checkNumbersList(j)(3)
                        .Fields("fldCheck5Header").Text = "Check " & _checkNumbersList(j)(4)
                    End With

                    With questionFld.Subreport
                        .Fields("fldQuestion1Header").Text = "Check " & _checkNumbersList(j)(0)
                        .Fields("fldQuestion2Header").Text = "Check " & _checkNumbersList(j)(1)
                        .Fields("fldQuestion3Header").Text = "Check " & _checkNumbersList(j)(2)
                        .Fields("fldQuestion4Header").Text = "Check " & _checkNumbersList(j)(3)
                        .Fields("fldQuestion5Header").Text = "Check " & _checkNumbersList(j)(4)
                    End With

                    With varHeaderFld.Subreport
                        .Fields("fldVariableHeader1").Text = "Check" & _checkNumbersList(j)(0)
                        .Fields("fldVariableHeader2").Text = "Check" & _checkNumbersList(j)(1)
                        .Fields("fldVariableHeader3").Text = "Check" & _checkNumbersList(j)(2)
                        .Fields("fldVariableHeader4").Text = "Check" & _checkNumbersList(j)(3)
                        .Fields("fldVariableHeader5").Text = "Check" & _checkNumbersList(j)(4)
                    End With

                    ' Each field's Text is set to the column name for its position in the block,
                    ' e.g. copy 1's fldResponseCheck1 becomes ResponseCheck6.
                    With qAnswerFld.Subreport
                        .Fields("fldResponseCheck1").Text = "ResponseCheck" & _checkNumbersList(j)(0)
                        .Fields("fldResponseCheck2").Text = "ResponseCheck" & _checkNumbersList(j)(1)
                        .Fields("fldResponseCheck3").Text = "ResponseCheck" & _checkNumbersList(j)(2)
                        .Fields("fldResponseCheck4").Text = "ResponseCheck" & _checkNumbersList(j)(3)
                        .Fields("fldResponseCheck5").Text = "ResponseCheck" & _checkNumbersList(j)(4)

                        .Fields("fldResponseColour1").Text = "QAFlag_BackColour" & _checkNumbersList(j)(0)
                        .Fields("fldResponseColour2").Text = "QAFlag_BackColour" & _checkNumbersList(j)(1)
                        .Fields("fldResponseColour3").Text = "QAFlag_BackColour" & _checkNumbersList(j)(2)
                        .Fields("fldResponseColour4").Text = "QAFlag_BackColour" & _checkNumbersList(j)(3)
                        .Fields("fldResponseColour5").Text = "QAFlag_BackColour" & _checkNumbersList(j)(4)

                        .Fields("fldOverallScore1").Text = "OverallScore_ResponseCheck" & _checkNumbersList(j)(0)
                        .Fields("fldQAFlag1").Text = "QAFlag_ResponseCheck" & _checkNumbersList(j)(0)
                        .Fields("fldOverallScore2").Text = "OverallScore_ResponseCheck" & _checkNumbersList(j)(1)
                        .Fields("fldQAFlag2").Text = "QAFlag_ResponseCheck" & _checkNumbersList(j)(1)
                        .Fields("fldOverallScore3").Text = "OverallScore_ResponseCheck" & _checkNumbersList(j)(2)
                        .Fields("fldQAFlag3").Text = "QAFlag_ResponseCheck" & _checkNumbersList(j)(2)
                        .Fields("fldOverallScore4").Text = "OverallScore_ResponseCheck" & _checkNumbersList(j)(3)
                        .Fields("fldQAFlag4").Text = "QAFlag_ResponseCheck" & _checkNumbersList(j)(3)
                        .Fields("fldOverallScore5").Text = "OverallScore_ResponseCheck" & _checkNumbersList(j)(4)
                        .Fields("fldQAFlag5").Text = "QAFlag_ResponseCheck" & _checkNumbersList(j)(4)

                        .Fields("fldOverallColour1").Text = "Overall_BackColour" & _checkNumbersList(j)(0)
                        .Fields("fldOverallColour2").Text = "Overall_BackColour" & _checkNumbersList(j)(1)
                        .Fields("fldOverallColour3").Text = "Overall_BackColour" & _checkNumbersList(j)(2)
                        .Fields("fldOverallColour4").Text = "Overall_BackColour" & _checkNumbersList(j)(3)
                        .Fields("fldOverallColour5").Text = "Overall_BackColour" & _checkNumbersList(j)(4)
                    End With
                Next
            End If


            ' Both summary colour fields in the base question subreport use the Summary_BackColour
            ' column.
            Dim questionSummaryFld As Field = Rpt.ExistingField("MultiCheck_ResponseReport_SubQuestions")
            With questionSummaryFld.Subreport
                .Fields("fldSummaryColour").Text = "Summary_BackColour"
                .Fields("fldOverallSummaryColour").Text = "Summary_BackColour"
            End With

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsMultiCheck_ResponseReport InitialiseReport", eErrorLevel.High, "", False, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Never suitable in approval mode. Otherwise only the MultipleReportPerTopLevel and
    ''' AQCMultiSummary formats qualify.
    ''' </summary>
    Public Shared Function IsSuitableForAssessmentType(assessmentTypeId As Integer, Optional isInApprovalMode As Boolean = False) As Boolean
        If isInApprovalMode Then
            Return False
        End If

        Dim objResponse As New clsAssessmentAdmin(1)
        Dim assessmentFormat As SystemGlobals.eAssessmentFormat = objResponse.GetAssessmentFormat(assessmentTypeId)
        Return assessmentFormat = SystemGlobals.eAssessmentFormat.MultipleReportPerTopLevel Or assessmentFormat = SystemGlobals.eAssessmentFormat.AQCMultiSummary
    End Function

    ''' <summary>
    ''' Pairs a response ID with an optional selected value.
    ''' </summary>
    Public Class ResponseProfile
        Public Property ResponseId As Integer
        Public Property SelectedValue As Double?
    End Class
End Class

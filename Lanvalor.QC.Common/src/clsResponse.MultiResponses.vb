' Flattens grouped assessment response rows into numbered columns of a multi-response table, and
' looks up a response's parent through a stored procedure. AddPostfixColumn numbers consecutive
' runs of rows that share a ResponseID. PopulateMultiResponses copies only the rows whose Postfix
' equals its postfix argument into the Response_n and Response_Text_n columns, and for questions
' also into Score_n, QAFlagID_n and Comments_n. Both GetParentID overloads call GetParent and take
' the integer or the GUID half of its pair. Errors are written to ErrLog and a default result is
' returned instead of throwing.
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports System.Data.SqlClient
Imports RentaRio.Lanvalor.QC.Infrastructure

Partial Public Class clsResponse

    Public Function GetMustMatchParent(ByVal drRow As DataRow) As Boolean

        ' A missing or DBNull value reads as False; any other value is converted to Boolean.
        If Not drRow("MustMatchParent") Is Nothing And Not IsDBNull(drRow("MustMatchParent")) Then
            GetMustMatchParent = drRow("MustMatchParent")
        Else
            GetMustMatchParent = False
        End If

    End Function

    Public Function AddPostfixColumn(ByVal tableToPostfix As DataTable) As DataTable

        Try

            ' An empty table is returned without a Postfix column. The column is added without a
            ' type, so it holds strings.
            If tableToPostfix.Rows.Count > 0 Then
                tableToPostfix.Columns.Add("Postfix")
                tableToPostfix.Rows(0)("Postfix") = 1
                ' Rows must be grouped by ResponseID. Each pass numbers rows up to the first row
                ' of a new run, gives that row the next number, and stops. For example,
                ' ResponseIDs A,A,B,B,C with ChildCheckCount 3 come out as 1,1,2,2,3. Only
                ' ChildCheckCount passes are made, so later rows can stay empty.
                For postfix = 1 To tableToPostfix.Rows(0)("ChildCheckCount") Step 1
                    For i As Integer = 1 To tableToPostfix.Rows.Count - 1 Step 1
                        ' Rows numbered in an earlier pass are skipped.
                        If IsNull(tableToPostfix.Rows(i)("Postfix")) Then
                            If tableToPostfix.Rows(i)("ResponseID") = tableToPostfix.Rows(i - 1)("ResponseID") Then
                                tableToPostfix.Rows(i)("Postfix") = postfix
                            Else
                                tableToPostfix.Rows(i)("Postfix") = postfix + 1
                                Exit For
                            End If
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            ' The table is still returned, possibly only partly numbered.
            ErrLog.WriteToErrLog(ex, "clsResponse AddPostfixColumn", eErrorLevel.Medium, "", False, 0)
        End Try

        Return tableToPostfix

    End Function

    Public Function GetParentID(ByVal guid As Guid) As Guid

        ' Yields an empty Guid when no parent is found.
        Return GetParent(guid:=guid).Value

    End Function

    Public Function GetParentID(ByVal relatedResponseId As Integer) As Integer

        ' Yields 0 when no parent is found.
        Return GetParent(relatedResponseId).Key

    End Function

    ''' <summary>
    ''' Each public overload supplies one argument, and the other is sent to the procedure as
    ''' Nothing. Only the first result row is read. No table, no rows or an error all give (0, empty
    ''' Guid).
    ''' </summary>
    Private Function GetParent(Optional relatedResponseId? As Integer = Nothing, Optional guid As Guid? = Nothing) As KeyValuePair(Of Integer, Guid)

        Dim ret As New KeyValuePair(Of Integer, Guid)(0, Nothing)
        Try

            Using cmd As New SqlCommand("QRY_Response_Parent_Lookup", myDb.cnn) With {.CommandType = CommandType.StoredProcedure}
                cmd.Parameters.AddWithValue("@UserID", _userId)
                cmd.Parameters.AddWithValue("@ResponseID", relatedResponseId)
                cmd.Parameters.AddWithValue("@GUID", guid)

                Dim dt As DataTable = DataFunctions.OpenDataTable(cmd)

                If dt Is Nothing Then
                    Return ret
                End If

                If dt.Rows.Count = 0 Then
                    Return ret
                End If

                Return New KeyValuePair(Of Integer, Guid)(dt.Rows(0)("ResponseID"), dt.Rows(0)("GUID"))

            End Using

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetParent", eErrorLevel.Medium, "", False, 0)
        End Try

        Return ret

    End Function

    Public Sub PopulateMultiResponses(ByVal responses As DataTable, ByVal assessmentMultis As DataTable, ByVal blnHeader As Boolean, ByVal postfix As Integer)

        Try

            Dim datasource As String
            Dim idField As String
            Dim db As String

            ' The flag picks the column prefix, the key field, and the DataSource value used for
            ' matching.
            If blnHeader Then
                datasource = "Header"
                idField = "AssessmentHeaderID"
                db = "QMS_AssessmentHeader"
            Else
                datasource = "Response"
                idField = "AssessmentQuestionID"
                db = "QMS_AssessmentQuestion"
            End If

            For Each resp As DataRow In responses.Rows
                ' Only the first matching multi row is written.
                Dim multiRows() As DataRow = assessmentMultis.Select("AssessmentSourceID = " & resp(idField) & " AND DataSource = '" & db & "'")
                ' Rows with any other postfix are skipped, so each call fills one numbered set of
                ' columns.
                If multiRows.Length > 0 And resp("Postfix") = postfix Then
                    ' A nonzero Lookup_DataTypeID takes precedence. DataTypeID is used only when
                    ' it is zero or null.
                    Dim datatype As Integer = NullToZero(multiRows(0)("Lookup_DataTypeID"))
                    If datatype = 0 Then
                        datatype = NullToZero(multiRows(0)("DataTypeID"))
                    End If
                    Select Case datatype
                        Case 2
                            ' A null boolean leaves Response_n untouched. True stores 1 and false
                            ' stores 0.
                            If Not IsNull(resp(datasource + "_Boolean")) Then
                                If resp(datasource + "_Boolean") = True Then
                                    multiRows(0)("Response_" & postfix) = 1
                                Else
                                    multiRows(0)("Response_" & postfix) = 0
                                End If
                            End If
                        Case 3, 4, 5
                            multiRows(0)("Response_" & postfix) = resp(datasource + "_Date")
                        Case 7, 8
                            multiRows(0)("Response_" & postfix) = resp(datasource + "_Numeric")
                        Case 9, 10
                            ' A zero or null SourceID falls back to the text value.
                            If NullToZero(resp(datasource + "_SourceID")) = 0 Then
                                multiRows(0)("Response_" & postfix) = resp(datasource + "_Text")
                            Else
                                multiRows(0)("Response_" & postfix) = resp(datasource + "_SourceID")
                            End If
                        ' Other positive types, such as 1 or 6, store text. Zero or negative types
                        ' set no Response_n, though Response_Text_n below is still written.
                        Case Is > 0
                            multiRows(0)("Response_" & postfix) = resp(datasource + "_Text")
                    End Select
                    multiRows(0)("Response_Text_" & postfix) = resp(datasource + "_Text")
                    ' Header rows carry no score, flag or comments.
                    If blnHeader = False Then
                        multiRows(0)("Score_" & postfix) = resp.Item("Score")
                        multiRows(0)("QAFlagID_" & postfix) = resp.Item("Recommended_QAFlagID")
                        multiRows(0)("Comments_" & postfix) = resp.Item("QuestionComments")
                    End If
                End If
            Next
            ' Marks the copied values as unchanged, so an adapter update will not send them as
            ' edits. An earlier exception skips this step and leaves partial writes pending.
            assessmentMultis.AcceptChanges()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse PopulateMultiResponses", eErrorLevel.Medium, "", False, 0)
        End Try

    End Sub

End Class

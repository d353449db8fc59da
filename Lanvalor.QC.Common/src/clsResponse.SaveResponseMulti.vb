' Saves a multi-check quality response as one parent record and one child record per check, all
' through the SAVE_Response stored procedure on the shared connection. The parent call returns a
' response number and a parent GUID, and each child is then saved under that GUID. Child values
' are pivoted out of a question grid whose Response_1 to Response_n columns hold one value per
' check. Child IDs are kept in ChildChecks by postfix so a repeat call sends the existing IDs, and
' matching attachment rows receive the new child ID.
#Region "Imports"

Imports System.Data.SqlClient

#End Region

Partial Public Class clsResponse

#Region "Field Declarations"

#End Region

#Region "AQC Methods"

    ''' <summary>
    ''' Returns True only when the parent save yields a positive response number and every child
    ''' save finishes without an exception. dtMultiCheck must hold DataSource, Sys_Question and
    ''' DatalookupID columns plus Response_i or Response_Boolean_i columns for each i from 1 to
    ''' noOfChildChecks.
    ''' </summary>
    Public Function SaveResponse_Multi(ByVal dtMultiCheck As DataTable, ByVal dtAttachments As DataTable, ByVal comments As String, ByVal noOfChildChecks As Integer,
           ByVal actualQaFlag As eQAFlag, ByVal actualScore As Integer, Optional ByVal qtyAccepted As Integer = 0, Optional ByVal qtyRejected As Integer = 0,
           Optional ByVal qtyReplaced As Integer = 0, Optional ByVal relatedAqcResponseGuid As Guid = Nothing, Optional ByVal recommendedQAFlag As Integer? = Nothing) As Boolean
        'This can be called to add a new single response, or update an existing single response
        Dim nextResponseNo As Integer
        Dim cmd As SqlCommand
        Dim dr As SqlDataReader = Nothing
        Dim outputOk As Boolean
        Dim tmpResponseId As Integer
        Try
            ' Created here so that the lookup and the add in the child loop never work on Nothing.
            If Me.ChildChecks Is Nothing Then
                Me.ChildChecks = New List(Of KeyValuePair(Of Integer, Integer))
            End If
            cmd = New SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_Response"
            cmd.Parameters.AddWithValue("@ResponseID", Me.ResponseID)
            cmd.Parameters.AddWithValue("@AssessmentID", Me.AssessmentID)
            cmd.Parameters.AddWithValue("@StartDate", Me.StartTime)
            cmd.Parameters.AddWithValue("@EndDate", Now)
            cmd.Parameters.AddWithValue("@Comments", ZeroLenToNull(comments))
            cmd.Parameters.AddWithValue("@ResponseStatus", CInt(Me.ResponseStatus))
            ' When both quantities are zero or less, the five quantity parameters are left out of
            ' the parent call altogether rather than sent as zeros.
            If Me.QuantityReceived > 0 Or Me.QuantityOrdered > 0 Then
                cmd.Parameters.AddWithValue("@QuantityReceived", Me.QuantityReceived)
                cmd.Parameters.AddWithValue("@QuantityChecked", Me.QuantityChecked)
                cmd.Parameters.AddWithValue("@QuantityAccepted", qtyAccepted)
                cmd.Parameters.AddWithValue("@QuantityRejected", qtyRejected)
                cmd.Parameters.AddWithValue("@QuantityReplaced", qtyReplaced)
            End If
            cmd.Parameters.AddWithValue("@UserID", _userId)
            cmd.Parameters.AddWithValue("@AssessmentTypeID", Me.AssessmentTypeID)
            cmd.Parameters.AddWithValue("@Actual_Score", actualScore)
            cmd.Parameters.AddWithValue("@Actual_QAFlagID", CInt(actualQaFlag))
            cmd.Parameters.AddWithValue("@AQCResponseGUID", relatedAqcResponseGuid)
            ' The recommended flag is sent only when the caller supplies one.
            If recommendedQAFlag.HasValue Then cmd.Parameters.AddWithValue("@Recommended_QAFlagID", recommendedQAFlag)
            dr = cmd.ExecuteReader
            cmd = Nothing

            ' The loop keeps the values of the last row read: column 0 is the new response number
            ' and column 1 is the parent GUID that every child is saved under.
            If dr.HasRows Then
                While dr.Read
                    nextResponseNo = dr(0)
                    Me.ParentResponseGUID = dr(1)
                End While
            End If

            dr.Close()

            ' No rows or a number of zero skips all child saves, and the method returns False.
            If nextResponseNo > 0 Then
                'save was successful
                'so now add in the child checks
                Me.ResponseID = nextResponseNo
                ' In-memory staging table with one row per child check, whose columns match the
                ' child procedure parameters; any column never set stays DBNull and is sent as SQL
                ' NULL.
                Dim dt As New DataTable
                dt.Columns.Add("Postfix", GetType(Integer))
                dt.Columns.Add("Score", GetType(Single))
                dt.Columns.Add("QAFlagID", GetType(Integer))
                dt.Columns.Add("Comments", GetType(String))
                dt.Columns.Add("RecordStatus", GetType(String))
                dt.Columns.Add("QuantityAccepted", GetType(Decimal))
                dt.Columns.Add("QuantityRejected", GetType(Decimal))
                dt.Columns.Add("QuantityReceived", GetType(Decimal))
                dt.Columns.Add("QuantityChecked", GetType(Decimal))


                ' Postfix i ties a staged row to the Response_i grid column, the ChildChecks key
                ' and the attachment Postfix column.
                For i As Integer = 1 To noOfChildChecks
                    Dim newRow As DataRow = dt.NewRow
                    newRow.Item("Postfix") = i


                    ' Every grid row is scanned for each check, so for noOfChildChecks = 3 and i =
                    ' 2, a QMS_Response row whose Sys_Question is Actual_Score supplies Response_2
                    ' as that child's score; a later matching row overwrites an earlier one.
                    For Each dr2 In dtMultiCheck.Rows 'set up the score, and the qaflag
                        If Not IsNull(dr2.Item("Sys_Question")) Then

                            If dr2.Item("DataSource") = "QMS_Response" And dr2.Item("Sys_Question") = "Actual_Score" Then
                                'will be a score in the response_1, response_2 etc columns
                                newRow.Item("Score") = dr2.Item("Response_" & i)

                            End If

                            If dr2.Item("DataSource") = "QMS_Response" And dr2.Item("Sys_Question") = "Actual_QAFlagID" Then
                                'will be a flag in the response_1 etc columns
                                newRow.Item("QAFlagID") = dr2.Item("Response_" & i)
                            End If

                            If dr2.Item("DataSource") = "QMS_Response" And dr2.Item("Sys_Question") = "Comments" Then
                                'can be comments in the response_1 etc columns
                                newRow.Item("Comments") = dr2.Item("Response_" & i)
                            End If

                            If dr2.Item("DataSource") = "QMS_Response" And dr2.Item("Sys_Question") = "QuantityRejected" Then
                                newRow.Item("QuantityRejected") = dr2.Item("Response_" & i)
                            End If

                            If dr2.Item("DataSource") = "QMS_Response" And dr2.Item("Sys_Question") = "QuantityAccepted" Then
                                newRow.Item("QuantityAccepted") = dr2.Item("Response_" & i)
                            End If

                            ' Only an explicit False in Response_Boolean_i gives RecordStatus 150;
                            ' a null or True gives 2; with no such grid row RecordStatus stays
                            ' DBNull and the parameter is omitted.
                            If dr2.Item("DataSource") = "AQCMulti" And dr2.Item("Sys_Question") = "IncludeInSummary" Then
                                If Not IsNull(dr2.Item("Response_Boolean_" & i)) AndAlso dr2.Item("Response_Boolean_" & i) = False Then
                                    newRow.Item("RecordStatus") = 150
                                Else
                                    newRow.Item("RecordStatus") = 2
                                End If
                            End If


                        Else


                            ' Rows without a Sys_Question are header questions told apart by
                            ' DatalookupID, 17 for quantity received and 18 for quantity checked;
                            ' NullToZero makes a null ID match neither.
                            If dr2.Item("DataSource") = "QMS_AssessmentHeader" And NullToZero(dr2.Item("DatalookupID")) = 17 Then
                                newRow.Item("QuantityReceived") = dr2.Item("Response_" & i)
                            End If

                            If dr2.Item("DataSource") = "QMS_AssessmentHeader" And NullToZero(dr2.Item("DatalookupID")) = 18 Then
                                newRow.Item("QuantityChecked") = dr2.Item("Response_" & i)
                            End If
                        End If
                    Next
                    dt.Rows.Add(newRow)

                Next

                For Each row In dt.Rows
                    cmd = New SqlCommand
                    cmd.Connection = myDb.cnn
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.CommandText = "SAVE_Response"

                    ' A postfix saved by an earlier call gets its stored child ID, so the
                    ' procedure receives that ID instead of 0.
                    For Each kvp As KeyValuePair(Of Integer, Integer) In Me.ChildChecks
                        If kvp.Key = row("Postfix") Then
                            cmd.Parameters.AddWithValue("@ResponseID", kvp.Value)
                        End If
                    Next


                    ' This test works because @ResponseID is the first parameter added; with no
                    ' stored ID for the postfix, 0 is sent.
                    If cmd.Parameters.Count = 0 Then
                        cmd.Parameters.AddWithValue("@ResponseID", 0)
                    End If


                    cmd.Parameters.AddWithValue("@AssessmentID", Me.AssessmentID)
                    cmd.Parameters.AddWithValue("@StartDate", Me.StartTime)
                    cmd.Parameters.AddWithValue("@EndDate", Now)
                    cmd.Parameters.AddWithValue("@Actual_Score", row("Score"))
                    cmd.Parameters.AddWithValue("@Actual_QAFlagID", row("QAFlagID"))
                    ' Links this child to the parent GUID read back from the parent save.
                    cmd.Parameters.AddWithValue("@ParentResponseGUID", Me.ParentResponseGUID)
                    cmd.Parameters.AddWithValue("@ResponseStatus", CInt(Me.ResponseStatus))
                    cmd.Parameters.AddWithValue("@UserID", _userId)
                    cmd.Parameters.AddWithValue("@AssessmentTypeID", Me.AssessmentTypeID)
                    cmd.Parameters.AddWithValue("@Comments", row("Comments"))
                    cmd.Parameters.AddWithValue("@QuantityAccepted", row("QuantityAccepted"))
                    cmd.Parameters.AddWithValue("@QuantityRejected", row("QuantityRejected"))
                    cmd.Parameters.AddWithValue("@QuantityReceived", row("QuantityReceived"))
                    cmd.Parameters.AddWithValue("@QuantityChecked", row("QuantityChecked"))
                    ' RecordStatus is passed only when the IncludeInSummary row set it.
                    If IsNull(row("RecordStatus")) = False Then cmd.Parameters.AddWithValue("@RecordStatus", row("RecordStatus"))
                    cmd.Parameters.AddWithValue("@AQCResponseGUID", relatedAqcResponseGuid)
                    dr = cmd.ExecuteReader
                    cmd = Nothing

                    If dr.HasRows Then
                        While dr.Read
                            ' The returned ID is recorded against the postfix, and an identical
                            ' pair is not added twice, so the next call for this response passes
                            ' it back.
                            Dim kvp As New KeyValuePair(Of Integer, Integer)(row("Postfix"), dr(0))
                            If Me.ChildChecks.Contains(kvp) = False Then
                                Me.ChildChecks.Add(New KeyValuePair(Of Integer, Integer)(row("Postfix"), dr(0)))
                            End If
                            ' Kept after the loop so the attachment step below can point rows for
                            ' this postfix at the child response.
                            tmpResponseId = dr(0)
                        End While
                    End If

                    ' The caller's attachment table is changed in place: rows with
                    ' AttachmentSourceID 1 and the same postfix get SourceObjectID set to this
                    ' child ID, and a table without a Postfix column is left untouched.
                    If Not dtAttachments Is Nothing Then
                        For Each prevAttachmentDr In dtAttachments.Rows
                            If dtAttachments.Columns.Contains("Postfix") Then
                                If prevAttachmentDr("AttachmentSourceID") = 1 And prevAttachmentDr("Postfix") = row("Postfix") Then
                                    prevAttachmentDr("SourceObjectID") = tmpResponseId
                                End If
                            End If
                        Next
                    End If

                    ' The reader must be closed before the next child command runs on the same
                    ' connection, since a SqlConnection allows one open reader at a time by
                    ' default.
                    dr.Close()


                Next

                ' Reached only after every staged child row has been saved.
                outputOk = True
            End If
        Catch ex As Exception
            ' Closing the reader frees the shared connection. Parent or child rows saved before
            ' the failure remain, and ResponseID may already hold the new number.
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
            ErrLog.WriteToErrLog(ex, "clsResponse SaveResponse_Multi", eErrorLevel.High, "", False, 0)
        End Try
        ' False unless the full parent and child sequence finished.
        Return outputOk
    End Function


#End Region

End Class

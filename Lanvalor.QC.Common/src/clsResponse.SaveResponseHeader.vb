' Saves a quality-check response and its header answers through three stored procedures on the
' shared connection in SystemGlobals.myDb. SaveResponse writes the response record and stores the
' returned ID in ResponseID. SaveResponseHeader must run after that, because each header row is
' saved under Me.ResponseID; it then passes the multi-select rows to SaveHeaderMultiple. Each
' saved header's new ResponseHeaderID is written back to its row and copied to matching
' multi-select rows that lack one, before those rows are saved. Exceptions are caught and logged
' through ErrLog, so callers see only a False result.
Imports System.Data.SqlClient

Partial Public Class clsResponse

#Region " Declarations "

#End Region

#Region " Save Methods "

    ''' <summary>
    ''' The result is an Object holding the Boolean True only when the procedure returns a positive
    ''' response ID; in every other case it stays False.
    ''' </summary>
    Public Function SaveResponse(ByVal comments As String, ByVal actualScore As Integer, ByVal actualQaFlag As SystemGlobals.eQAFlag, Optional ByVal qtyAccepted As Integer = 0, Optional ByVal qtyRejected As Integer = 0, Optional ByVal qtyReplaced As Integer = 0) As Object
        Dim savedResponseId As Integer
        Dim returnVal As Object = False
        Dim rsReader As SqlDataReader = Nothing
        Try
            Dim cmd As New SqlCommand

            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_Response"
            ' Parameters are set by name below, so each name must exist in the collection after
            ' this call; an unknown name throws and ends in the Catch block.
            DeriveParameters(cmd)

            With cmd.Parameters
                .Item("@ResponseID").Value = Me.ResponseID
                .Item("@AssessmentID").Value = Me.AssessmentID
                .Item("@StartDate").Value = Me.StartTime
                ' EndDate is stamped from the local clock at save time, while StartDate comes from
                ' the stored StartTime.
                .Item("@EndDate").Value = Now()
                .Item("@Comments").Value = ZeroLenToNull(comments)
                .Item("@Recommended_Score").Value = Me.RecommendedScore
                .Item("@Recommended_QAFlagID").Value = CInt(Me.RecommendedFlag)
                .Item("@Actual_Score").Value = actualScore
                .Item("@Actual_QAFlagID").Value = CInt(actualQaFlag)

                .Item("@ResponseStatus").Value = CInt(Me.ResponseStatus)

                ' The five quantity parameters are set only when something was received or
                ' ordered; with both at 0 they keep whatever the collection already holds.
                If Me.QuantityReceived > 0 Or Me.QuantityOrdered > 0 Then
                    .Item("@QuantityReceived").Value = Me.QuantityReceived
                    .Item("@QuantityChecked").Value = Me.QuantityChecked
                    .Item("@QuantityAccepted").Value = qtyAccepted
                    .Item("@QuantityRejected").Value = qtyRejected
                    .Item("@QuantityReplaced").Value = qtyReplaced
                End If

                .Item("@UserID").Value = _userId
                .Item("@AssessmentTypeID").Value = Me.AssessmentTypeID

                ' The GUID is sent only when AQCResponseGUID differs from its type's default
                ' value.
                If Me.AQCResponseGUID <> Nothing Then
                    .Item("@AQCResponseGUID").Value = Me.AQCResponseGUID
                End If

            End With

            rsReader = cmd.ExecuteReader()

            ' Each row overwrites savedResponseId, so the first column of the last row wins. With
            ' no rows it stays 0, ResponseID is left unchanged and the result stays False.
            If rsReader.HasRows = True Then
                Do While rsReader.Read
                    savedResponseId = rsReader(0)
                Loop
            End If

            rsReader.Close()

            If savedResponseId > 0 Then
                Me.ResponseID = savedResponseId
                returnVal = True
            End If

        Catch ex As Exception
            ' The reader is closed on failure because an open reader on the shared connection
            ' would block later commands on it.
            If rsReader IsNot Nothing AndAlso Not rsReader.IsClosed Then rsReader.Close()
            ErrLog.WriteToErrLog(ex, "clsResponse SaveResponse", eErrorLevel.High, "", False, 0)
        End Try

        Return returnVal
    End Function

    ''' <summary>
    ''' Returns True only if every header save that runs returns a positive ID and the multi-select
    ''' save succeeds.
    ''' </summary>
    Public Function SaveResponseHeader(ByVal headers As DataTable, Optional ByVal multiples As DataTable = Nothing) As Boolean
        Dim returnVal As Boolean = False

        Try
            Dim cmd As New SqlCommand

            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_ResponseHeader"

            DeriveParameters(cmd)

            Dim headerComment As Boolean = False

            For Each headerRow As DataRow In headers.Rows
                headerComment = False

                ' The same command object is reused for every row, so its parameters are reset
                ' before this row's values are assigned.
                Reset(cmd.Parameters)

                With cmd.Parameters
                    .Item("@ResponseID").Value = Me.ResponseID
                    .Item("@UserID").Value = _userId
                End With

                ' Listed columns are skipped. DataTypeID decides which typed parameter receives
                ' Response, and ResponseText goes to @Header_Text. Any other column is sent as the
                ' parameter of the same name.
                For Each headerCol As DataColumn In headers.Columns
                    Select Case headerCol.ColumnName
                        Case "HeaderText",
                             "DataLookupID",
                             "SourceObjectColumn",
                             "CustomLookupID",
                             "ResponseRequired",
                             "Response",
                             "Lookup_DataTypeID",
                             "ClearForNewCheck",
                             "IsCombo",
                             "AllowMultiSelect",
                             "AllowEdit",
                             "AllowCopy",
                             "VariableItem",
                             "IsMultiCheckUnique"

                            'do nothing
                        Case "DataTypeID"
                            ' A non-null Lookup_DataTypeID overrides DataTypeID. For example, a
                            ' Text header whose lookup type is a date sends its Response to
                            ' @Header_Date.
                            Dim mydataTypeID As Integer = NullToZero(headerRow("DataTypeID"))
                            If IsNull(headerRow("Lookup_DataTypeID")) = False Then
                                mydataTypeID = headerRow("Lookup_DataTypeID")
                            End If
                            Select Case mydataTypeID
                                Case Enumerators.DataType.YesNo
                                    If IsNumeric(headerRow("Response")) Then
                                        cmd.Parameters("@Header_Boolean").Value = CBool(headerRow("Response"))
                                    Else
                                        cmd.Parameters("@Header_Boolean").Value = DBNull.Value
                                    End If

                                Case Enumerators.DataType.DateOnly,
                                     Enumerators.DataType.DateTime,
                                     Enumerators.DataType.TimeOnly
                                    If IsDate(headerRow("Response")) Then
                                        cmd.Parameters("@Header_Date").Value = CDate(headerRow("Response"))
                                    Else
                                        cmd.Parameters("@Header_Date").Value = DBNull.Value
                                    End If

                                Case Enumerators.DataType.Currency,
                                     Enumerators.DataType.Number
                                    If IsNumeric(headerRow("Response")) Then
                                        cmd.Parameters("@Header_Numeric").Value = headerRow("Response")
                                    Else
                                        cmd.Parameters("@Header_Numeric").Value = DBNull.Value
                                    End If

                                Case Enumerators.DataType.List,
                                     Enumerators.DataType.Text
                                    ' Multi-select answers whose Response is non-null and
                                    ' non-numeric are sent as source ID -1; the selected items are
                                    ' saved later as multi rows.
                                    If headerRow("AllowMultiSelect") = True And Not IsNull(headerRow("Response")) And Not IsNumeric(headerRow("Response")) Then
                                        cmd.Parameters("@Header_SourceID").Value = -1
                                    Else
                                        Dim sourceID As Integer
                                        ' A numeric Response counts as a source ID only when there
                                        ' is no lookup type. For example, "42" sends 42, while
                                        ' "abc" or any lookup type sends DBNull. A null Response
                                        ' becomes 0, which parses but leaves the parameter
                                        ' untouched.
                                        If Integer.TryParse(ConvString(NullToZero(headerRow("Response"))), sourceID) And IsNull(headerRow("Lookup_DataTypeID")) Then
                                            If sourceID <> 0 Then cmd.Parameters("@Header_SourceID").Value = sourceID
                                        Else
                                            cmd.Parameters("@Header_SourceID").Value = DBNull.Value
                                        End If
                                    End If

                                Case Else
                                    ' Other positive types store Response as text. headerComment
                                    ' then stops the ResponseText column from overwriting
                                    ' @Header_Text for this row.
                                    If mydataTypeID > 0 Then
                                        cmd.Parameters("@Header_Text").Value = headerRow("Response")
                                        headerComment = True
                                    End If
                            End Select

                        Case "ResponseText"
                            If headerComment = False Then
                                ' Change display style for time only data types.
                                If headerRow("DataTypeID") = Enumerators.DataType.TimeOnly Then
                                    If Not IsNull(headerRow("ResponseText")) Then
                                        Dim myTime As DateTime
                                        Dim myResponseText As String
                                        ' Time-only answers are stored as the current culture's
                                        ' short time string, not the full date-time value.
                                        myTime = headerRow("ResponseText")
                                        myResponseText = myTime.ToShortTimeString
                                        cmd.Parameters("@Header_Text").Value = myResponseText
                                    Else
                                        cmd.Parameters("@Header_Text").Value = headerRow("ResponseText")
                                    End If
                                Else
                                    cmd.Parameters("@Header_Text").Value = headerRow("ResponseText")
                                End If
                            End If

                        Case Else
                            ' A column without a matching procedure parameter throws here, so the
                            ' whole save is logged and returns False.
                            cmd.Parameters("@" & headerCol.ColumnName).Value = headerRow(headerCol.ColumnName)

                    End Select

                Next

                Dim doSave As Boolean = False
                ' Added or Modified rows are saved. An unchanged row is saved only when it has no
                ' ResponseHeaderID yet; otherwise it is skipped.
                Select Case headerRow.RowState
                    Case DataRowState.Modified,
                         DataRowState.Added
                        doSave = True

                    Case Else
                        If NullToZero(headerRow("ResponseHeaderID")) = 0 Then
                            doSave = True
                        Else
                            doSave = False
                            Continue For
                        End If
                End Select

                If doSave Then
                    ' A non-positive ID ends the method with False at once. Rows already saved
                    ' stay saved, and SaveHeaderMultiple is not called.
                    Dim returnID As Integer = cmd.ExecuteScalar()
                    If returnID > 0 Then
                        headerRow("ResponseHeaderID") = returnID
                        ' Marking the row Unchanged with its new ID means a later call skips it.
                        headerRow.AcceptChanges()

                        If multiples IsNot Nothing Then
                            ' Multi rows are matched to this header by AssessmentHeaderID through
                            ' a filter expression built from its value. Only rows without a
                            ' ResponseHeaderID take the new ID, so existing links are kept.
                            Dim multRows() As DataRow = multiples.Select("AssessmentHeaderID = " & headerRow("AssessmentHeaderID"))

                            If multRows.Length > 0 Then
                                For Each multRow As DataRow In multRows
                                    If IsNull(multRow("ResponseHeaderID")) Then
                                        multRow("ResponseHeaderID") = returnID
                                    End If
                                Next
                            End If
                        End If

                    Else
                        Return returnVal
                    End If

                End If

            Next

            ' A failed save of the multi-select rows makes the result False. It logs its own errors.
            returnVal = SaveHeaderMultiple(multiples)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse SaveResponseHeader", eErrorLevel.High, "", False, 0)
        End Try

        Return returnVal
    End Function

    ''' <summary>
    ''' A missing table counts as success. Otherwise it returns True only after every Added or
    ''' Modified row gets a positive ID.
    ''' </summary>
    Private Function SaveHeaderMultiple(ByVal headerMultiples As DataTable) As Boolean
        Dim returnVal As Boolean = False

        Try
            If headerMultiples Is Nothing Then
                returnVal = True
                Return returnVal 'Nothing to save
            End If

            Dim cmd As New SqlCommand

            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_ResponseHeaderMulti"
            DeriveParameters(cmd)

            For Each headerRow As DataRow In headerMultiples.Rows
                ' Deleted rows are skipped before any column is read, because reading a deleted
                ' row's current values throws.
                If headerRow.RowState = DataRowState.Deleted Then Continue For

                Reset(cmd.Parameters)

                For Each headerCol As DataColumn In headerMultiples.Columns
                    Select Case headerCol.ColumnName
                        ' AssessmentHeaderID is not sent; it serves only to link multi rows to
                        ' their header in SaveResponseHeader.
                        Case "AssessmentHeaderID"

                        Case Else
                            cmd.Parameters("@" & headerCol.ColumnName).Value = headerRow(headerCol.ColumnName)
                    End Select

                Next

                ' Unlike header rows, unchanged multi rows are never saved here, even without an
                ' ID.
                Select Case headerRow.RowState
                    Case DataRowState.Added,
                         DataRowState.Modified
                        Dim returnID As Integer = cmd.ExecuteScalar()
                        If returnID > 0 Then
                            headerRow("ResponseHeaderMultiID") = returnID
                            headerRow.AcceptChanges()
                        Else
                            ' A non-positive ID stops the loop with False, leaving earlier rows
                            ' saved and accepted.
                            Return returnVal
                        End If

                End Select

            Next

            returnVal = True

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse SaveHeaderMultiple", eErrorLevel.High, "", False, 0)
        End Try

        Return returnVal

    End Function

#End Region

End Class

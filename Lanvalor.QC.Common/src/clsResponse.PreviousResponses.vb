' Loads one response row and copies its fields into this instance's properties, fetches tables of
' earlier or repeat-check responses for an assessment, saves footer-multi rows and fills missing
' attachment bytes from remote storage. The query methods fall back to the instance's ResponseID
' or AssessmentID when given zero or a negative argument. The list queries also pass _userId.
' Because GetResponseDataRow sets AssessmentID, calling it first supplies the default used by the
' list queries. The public methods and SaveFooterMultiple catch exceptions, log them through
' ErrLog and return Nothing or False instead of throwing.
Imports System.Data.SqlClient
Imports RentaRio.Lanvalor.Qc.Infrastructure.Services.LanvalorStorage
Imports RentaRio.Lanvalor.Qc.Infrastructure.Services.LanvalorStorage.Extensions
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

Partial Public Class clsResponse

#Region "Public Fields"

#End Region

#Region "Private Fields"

#End Region

#Region "Public Members"

    ''' <summary>
    ''' Returns the first row from the procedure, or Nothing when there are no rows or the query
    ''' fails. As a side effect it copies that row's values into the instance's properties.
    ''' </summary>
    Public Function GetResponseDataRow(Optional targetResponseId As Integer = 0) As DataRow
        Dim result As DataRow = Nothing
        Try
            Dim cmd As New SqlCommand With {.Connection = myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "QRY_Response_GetResponse"}
            ' Both IIf branches are evaluated, and the result is an Object whose type AddWithValue
            ' infers. For example, 0 selects ResponseID, while 57 is sent as 57.
            cmd.Parameters.AddWithValue("@ResponseID", IIf(targetResponseId > 0, targetResponseId, ResponseID))
            Dim dt As DataTable = OpenDataTable(cmd)
            If dt.Rows.Count > 0 Then
                result = dt.Rows(0)
                ' AssessmentID, StartDate and ResponseStatus are converted without NullToZero, so
                ' a DBNull there throws into the Catch. In that case the row is still returned,
                ' but only the properties assigned before the failure are updated.
                AssessmentID = CInt(result("AssessmentID"))
                RecommendedScore = CInt(NullToZero(result("Recommended_Score")))
                RecommendedFlag = CType(CInt(NullToZero(result("Recommended_QAFlagID"))), SystemGlobals.eQAFlag)
                StartTime = CDate(result("StartDate"))
                ResponseStatus = CType(result("ResponseStatus"), eResponseStatus)
                QuantityReceived = CInt(NullToZero(result("QuantityReceived")))
                QuantityChecked = CInt(NullToZero(result("QuantityChecked")))
                QAActionID = CInt(NullToZero(result("QAActionID")))
                AssessmentTypeID = CInt(NullToZero(result("AssessmentTypeID")))
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetResponseDataRow", eErrorLevel.High, "", False, 0)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns Nothing on failure, so callers must check for Nothing before reading Rows.
    ''' </summary>
    Public Function GetPreviousResponses(Optional targetAssessmentId As Integer = 0) As DataTable
        Dim result As DataTable = Nothing
        Try
            Dim cmd As New SqlCommand With {.Connection = myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "QRY_TEMP_ResponseHeader_PreviousReponse"}
            cmd.Parameters.AddWithValue("@UserID", _userId)
            cmd.Parameters.AddWithValue("@AssessmentID", IIf(targetAssessmentId > 0, targetAssessmentId, AssessmentID))
            result = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetPreviousResponses", eErrorLevel.High, "", False, 0)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Follows the same pattern as GetPreviousResponses and differs only in the stored procedure it
    ''' calls.
    ''' </summary>
    Public Function GetRepeatCheckResponses(Optional targetAssessmentId As Integer = 0) As DataTable
        Dim result As DataTable = Nothing
        Try
            Dim cmd As New SqlCommand With {.Connection = myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "QRY_TEMP_ResponseHeader_RepeatCheckReponse"}
            cmd.Parameters.AddWithValue("@UserID", _userId)
            cmd.Parameters.AddWithValue("@AssessmentID", IIf(targetAssessmentId > 0, targetAssessmentId, AssessmentID))
            result = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetRepeatCheckResponses", eErrorLevel.High, "", False, 0)
        End Try
        Return result
    End Function

    Public Function GetPreviousAQCResponses(Optional targetAssessmentId As Integer = 0) As DataTable
        Dim result As DataTable = Nothing
        Try
            Dim cmd As New SqlCommand With {.Connection = myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "QRY_TEMP_ResponseHeader_PreviousAQCResponse"}
            cmd.Parameters.AddWithValue("@UserID", _userId)
            cmd.Parameters.AddWithValue("@AssessmentID", IIf(targetAssessmentId > 0, targetAssessmentId, AssessmentID))
            result = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse GetPreviousAQCResponses", eErrorLevel.High, "", False, 0)
        End Try
        Return result
    End Function

#End Region

#Region "Private Members"

#Region "SaveFooterMultiple"
    ''' <summary>
    ''' Treats a Nothing table as success. Rows saved before a failure keep their new IDs and
    ''' accepted state, so a False result can leave the table partly saved.
    ''' </summary>
    Private Function SaveFooterMultiple(responseFooterMultiples As DataTable) As Boolean
        Dim result As Boolean = False
        Try
            If responseFooterMultiples Is Nothing Then
                Return True
            End If

            Dim cmdFooterMultiple As New SqlCommand
            cmdFooterMultiple.Connection = myDb.cnn
            cmdFooterMultiple.CommandType = CommandType.StoredProcedure
            cmdFooterMultiple.CommandText = "SAVE_ResponseFooterMulti"
            ' DeriveParameters fills the parameter list from the procedure's definition. Each
            ' column is then matched to the parameter named "@" plus the column name. A column
            ' with no matching parameter throws, and the method returns False.
            DeriveParameters(cmdFooterMultiple)

            For Each row As DataRow In responseFooterMultiples.Rows

                ' Deleted rows are skipped because their current values cannot be read, and they
                ' are never sent to the procedure.
                If row.RowState = DataRowState.Deleted Then
                    Continue For
                End If

                Reset(cmdFooterMultiple.Parameters)

                For Each column As DataColumn In responseFooterMultiples.Columns
                    Select Case column.ColumnName
                        ' The AssessmentFooterID column is not sent as a parameter.
                        Case "AssessmentFooterID"
                            Continue For
                        Case Else
                            cmdFooterMultiple.Parameters("@" & column.ColumnName).Value = row(column.ColumnName)
                    End Select
                Next

                ' Unchanged rows have their parameters filled but are not executed. Added or
                ' Modified rows run the procedure, and its scalar result is taken as the row's ID.
                Select Case row.RowState
                    Case DataRowState.Added, DataRowState.Modified
                        Dim rowResponseFooterMultiID As Integer = CInt(cmdFooterMultiple.ExecuteScalar())
                        If Not rowResponseFooterMultiID > 0 Then
                            Return False
                        End If
                        row("ResponseFooterMultiID") = rowResponseFooterMultiID
                        ' AcceptChanges marks the row Unchanged, so a second save of the same
                        ' table does not send it again.
                        row.AcceptChanges()
                End Select
            Next

            result = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse SaveFooterMultiple", eErrorLevel.High, "", False, 0)
        End Try
        Return result
    End Function
#End Region

#Region "Attachments"

    ''' <summary>
    ''' Updates dt in place and returns the same instance. If either column is missing or no storage
    ''' settings exist, dt comes back untouched. The downloader is built once per call, not once per
    ''' row.
    ''' </summary>
    Private Function FillAttachmentFromStorageId(dt As DataTable, attachmentColumn As String, storageColumn As String) As DataTable
        If dt.Columns.Contains(attachmentColumn) And dt.Columns.Contains(storageColumn) Then
            Dim downloader As LanvalorStorageFileDownloader = GetFileDownloader()
            If downloader Is Nothing Then
                'Assume the data is not available and just continue
                Return dt
            End If

            For Each row As DataRow In dt.Rows
                Dim bytes As Byte() = CType(NullToNothing(row(attachmentColumn)), Byte())
                Dim storageGuid As Nullable(Of Guid) = CType(NullToNothing(row(storageColumn)), Nullable(Of Guid))

                Dim noDataInFields As Boolean = (bytes Is Nothing OrElse bytes.Length = 0)
                Dim storageIdEmpty As Boolean = (Not storageGuid.HasValue OrElse storageGuid.Value = [Guid].Empty)

                ' A row is downloaded only when its bytes are empty and it has a non-empty storage
                ' Guid. For example, a row holding ten bytes is skipped. A download that yields
                ' Nothing leaves the column as it was.
                If noDataInFields And Not storageIdEmpty Then
                    Dim data As Byte() = GetBytesFromAzure(downloader, storageGuid.Value)
                    If data IsNot Nothing Then
                        row(attachmentColumn) = data
                    End If
                End If
            Next
        End If

        Return dt
    End Function

    ''' <summary>
    ''' Settings come from the first row returned by the procedure, and no rows yields Nothing. Each
    ''' value goes through ToString, so a DBNull becomes an empty string rather than an error.
    ''' </summary>
    Private Function GetFileDownloader() As LanvalorStorageFileDownloader
        Dim glsSettings As LanvalorStorageSettings = Nothing
        Using cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Get_LanvalorStorageSettings"
            Dim dt As DataTable = OpenDataTable(cmd)
            If dt.Rows.Count > 0 Then
                glsSettings = New LanvalorStorageSettings(dt.Rows(0)("StorageApiUrl").ToString(), dt.Rows(0)("ApiKey").ToString(), dt.Rows(0)("GLSSecret").ToString())
            End If
        End Using
        If glsSettings IsNot Nothing Then
            Return New LanvalorStorageFileDownloader(glsSettings.StorageApiUrl, glsSettings.ApiKey, glsSettings.GlsSecret)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Decodes Base64Data only when SizeBytes is positive and returns Nothing otherwise. There is
    ''' no Try here or in FillAttachmentFromStorageId, so exceptions from GetFile propagate to the
    ''' caller.
    ''' </summary>
    Private Function GetBytesFromAzure(downloader As LanvalorStorageFileDownloader, value As Guid) As Byte()
        Dim file As LanvalorStorage.Core.Dto.FileDto = downloader.GetFile(value, SystemGlobals.ApplicationName)
        If file.SizeBytes > 0 Then
            Return Convert.FromBase64String(file.Base64Data)
        End If
        Return Nothing
    End Function

#End Region

#End Region

End Class

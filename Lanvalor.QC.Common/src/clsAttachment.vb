' Reads, lists, saves and deletes file attachments through SQL Server stored procedures, and each
' call carries the user ID fixed when the object is built. The two list methods return DataTables
' ready for editing: source columns get default values and an integer TempID column is added. Rows
' a caller adds therefore already carry their source before SaveAttachments turns each column into
' a parameter of the same name. Every method catches its own exceptions, logs them, and reports
' failure as Nothing or False instead of throwing.
Imports System.Data.SqlClient

Public Class clsAttachment
    Private UserID As Integer

    Public Sub New(pUserID As Integer)
        UserID = pUserID
    End Sub
    ''' <summary>
    ''' Takes the ID from SystemGlobals.myUser, so that global user must be set before this
    ''' constructor runs.
    ''' </summary>
    Public Sub New()
        UserID = SystemGlobals.myUser.UserID
    End Sub

    Public Function GetAttachmentData(ByVal attachmentID As Integer) As clsAttachmentData
        Try
            Dim cmd As SqlClient.SqlCommand = New clsDataLookup(UserID).GetCommand("QRY_Attachment_GetAttachment")
            ' The value is set only if the command built for the procedure already declares this
            ' parameter; otherwise the procedure runs without an attachment ID.
            If cmd.Parameters.Contains("@AttachmentID") Then cmd.Parameters("@AttachmentID").Value = attachmentID

            Dim dt As DataTable = DataFunctions.OpenDataTable(cmd)
            If dt Is Nothing Then Return Nothing

            ' Only the first row is used, and an empty result, like a null table, yields Nothing.
            Dim row As DataRow = dt.AsEnumerable().FirstOrDefault()

            If row Is Nothing Then Return Nothing

            ' A null Attachment or AttachmentFileName value makes the cast fail, which lands in
            ' the Catch and also returns Nothing.
            Dim data As clsAttachmentData = New clsAttachmentData(DirectCast(row("Attachment"), Byte())) With {
                .FileName = CStr(row("AttachmentFileName"))
                }

            Return data
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAttachment GetAttachmentData", eErrorLevel.High)
            Return Nothing
        End Try
    End Function
    Public Function GetAttachments(ByVal pSource As SystemGlobals.eAttachmentSource, ByVal intSourceID As Integer) As DataTable
        Dim AttchmentDaata As DataTable = Nothing
        Try
            Dim mycmd As New SqlClient.SqlCommand()
            mycmd.Connection = SystemGlobals.myDb.cnn
            mycmd.CommandType = CommandType.StoredProcedure
            mycmd.CommandText = "QRY_Attachment_List"
            mycmd.Parameters.AddWithValue("@SourceID", CInt(pSource))
            mycmd.Parameters.AddWithValue("@SourceObjectID", intSourceID)
            mycmd.Parameters.AddWithValue("@UserID", UserID)
            mycmd.CommandTimeout = 60
            ' If nothing loads the result is Nothing. If loading succeeds but a later step throws,
            ' the table is still returned, without the remaining defaults or the TempID column.
            AttchmentDaata = DataFunctions.OpenDataTable(mycmd)
            ' New rows the caller adds inherit this source and object ID, which SaveAttachments
            ' then sends as @AttachmentSourceID and @SourceObjectID.
            AttchmentDaata.Columns("AttachmentSourceID").DefaultValue = CInt(pSource)
            AttchmentDaata.Columns("SourceObjectID").DefaultValue = intSourceID
            AttchmentDaata.Columns.Add("TempID", GetType(Integer))
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAttachment GetAttachments", eErrorLevel.High)
        End Try
        Return AttchmentDaata
    End Function
    Public Function GetAttachments_ByResponse(ByVal intResponseID As Integer) As DataTable
        Dim data As DataTable = Nothing
        Try
            Dim mycmd As New SqlClient.SqlCommand()
            mycmd.Connection = SystemGlobals.myDb.cnn
            mycmd.CommandType = CommandType.StoredProcedure
            mycmd.CommandText = "QRY_Attachment_ResponseList"
            mycmd.Parameters.AddWithValue("@ResponseID", intResponseID)
            data = DataFunctions.OpenDataTable(mycmd)
            ' Rows added to this table default to source 2 and object 0 unless the caller sets
            ' them.
            data.Columns("AttachmentSourceID").DefaultValue = 2
            data.Columns("SourceObjectID").DefaultValue = 0
            data.Columns.Add("TempID", GetType(Integer))
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAttachment GetAttachments_ByResponse", eErrorLevel.High)
        End Try
        Return data
    End Function
    Public Function SaveAttachments(ByVal dt As DataTable) As Boolean
        Dim ReturnValve As Boolean = False
        Try
            Dim mycmd As New SqlClient.SqlCommand()
            mycmd.Connection = SystemGlobals.myDb.cnn
            mycmd.CommandType = CommandType.StoredProcedure
            ' One command object is reused for every row, and its parameters are cleared and
            ' rebuilt per row, so one row's values never carry into the next call.
            mycmd.CommandText = "SAVE_Attachment"
            'Read All Rows on the Table
            For Each dtRow As DataRow In dt.Rows
                'The Row is not Deleted
                If dtRow.RowState <> DataRowState.Deleted Then
                    'Clear the Parameters on the Command Object
                    mycmd.Parameters.Clear()
                    'Add the UserID
                    mycmd.Parameters.AddWithValue("@UserID", UserID)
                    'Loop Through the Columns on the Table
                    For Each dtColumn As DataColumn In dt.Columns
                        Select Case dtColumn.ColumnName
                            ' These columns get no parameter. Every other column is sent as
                            ' @ColumnName, so AttachmentFileName goes as @AttachmentFileName.
                            Case "TempID", "Postfix", "FullSizeFilePath"
                                'Do Nothing
                            Case "Attachment"
                                ' Binary content is added with an explicit Image type rather than
                                ' through AddWithValue.
                                mycmd.Parameters.Add("@Attachment", SqlDbType.Image)
                                mycmd.Parameters("@Attachment").Value = dtRow("Attachment")
                            Case Else 'Add a Parameter with the Column Name
                                mycmd.Parameters.AddWithValue("@" + dtColumn.ColumnName, dtRow(dtColumn.ColumnName))
                        End Select
                    Next
                    ' Unchanged rows get their parameters built but run no command. Added and
                    ' Modified rows run the same procedure, whose scalar must be a positive
                    ' attachment ID. Writing that ID back and calling AcceptChanges marks the row
                    ' Unchanged, so a repeat save skips it.
                    Select Case dtRow.RowState
                        'Insert
                        Case DataRowState.Added
                            'Execute the Insert Command
                            Dim newID As Integer = CInt(mycmd.ExecuteScalar)
                            'Make Sure the Execute Succeeded
                            If newID > 0 Then
                                'Save the Id back to the Data Table
                                dtRow("AttachmentID") = newID
                                'Accept the Changes
                                dtRow.AcceptChanges()
                            Else
                                'Exit the Function
                                Exit Function
                            End If
                        Case DataRowState.Modified
                            'Execute the Update Command
                            Dim newID As Integer = CInt(mycmd.ExecuteScalar)
                            'Make Sure the Execute Succeeded
                            If newID > 0 Then
                                'Save the Id back to the Data Table
                                dtRow("AttachmentID") = newID
                                'Accept the Changes
                                dtRow.AcceptChanges()
                            Else
                                'Exit the Function
                                Exit Function
                            End If
                    End Select
                End If
            Next
            ' Reached only when every pending row returned a positive ID. A zero or null scalar
            ' exits early with False, leaving rows already saved accepted and later rows still
            ' pending.
            ReturnValve = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAttachment SaveAttachments", eErrorLevel.High)
        End Try
        Return ReturnValve
    End Function
    Public Function DeleteAttachment(ByVal intAttachmentID As Integer) As Boolean
        Dim ReturnValue As Boolean = False
        Try
            Dim mycmd As New SqlClient.SqlCommand()
            mycmd.Connection = SystemGlobals.myDb.cnn
            mycmd.CommandType = CommandType.StoredProcedure
            mycmd.CommandText = "UP_Attachment_Delete"
            mycmd.Parameters.AddWithValue("@AttachmentID", intAttachmentID)
            mycmd.Parameters.AddWithValue("@UserID", UserID)
            ' Success means only that the procedure raised no error; the number of affected rows
            ' is not checked.
            mycmd.ExecuteNonQuery()
            ReturnValue = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAttachment DeleteAttachment")
        End Try
        Return ReturnValue
    End Function

End Class

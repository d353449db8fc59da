''' <summary>
''' This class has the functionality for managing questions and question comments
''' </summary>
Public Class clsQuestionAdmin

#Region "Variables"
    Private UserID As Integer
#End Region

#Region "Public Properties"

#End Region

#Region "Constructor Functions"
    Public Sub New(ByVal pUserID As Integer)
        UserID = pUserID
    End Sub
    Public Sub New()
        UserID = myUser.UserID
    End Sub
#End Region

#Region "Instance Functions"
    ''' <summary>
    ''' Searches for questions in the database
    ''' </summary>
    Public Function GetQuestions(ByVal blnShowSystem As Boolean, Optional ByVal hideExternalQuestions As Boolean = True) As DataTable
        ' Stays Nothing if the fill throws, which is what the caller then receives.
        Dim dt As DataTable = Nothing
        Try
            Dim objCommand As New SqlClient.SqlCommand
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_QuestionPool_AdminList"
                .Parameters.AddWithValue("@ShowSystem", blnShowSystem)
                .Parameters.AddWithValue("@hideExternal", hideExternalQuestions)
            End With

            dt = OpenDataTable(objCommand)
            ' These defaults apply to rows added to the table later, for example new questions
            ' entered in a grid. They do not change rows already loaded.
            dt.Columns("IsQuestionGroup").DefaultValue = False
            dt.Columns("DefaultQuestion").DefaultValue = False
            dt.Columns("Hide").DefaultValue = False
            dt.Columns("SystemQuestion").DefaultValue = False
            dt.Columns("CopyRepeatCheck").DefaultValue = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsQuestionAdmin GetQuestions", eErrorLevel.High)
        End Try

        Return dt

    End Function
    Public Function SaveQuestions(ByVal dtQuestions As DataTable) As Boolean
        Dim blnSucess As Boolean = False
        Try
            Dim objCommand As New SqlClient.SqlCommand
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SAVE_QuestionPool"

                For Each dr As DataRow In dtQuestions.Rows
                    If dr.RowState = DataRowState.Deleted Then
                        Continue For
                    End If
                    ' Parameters are rebuilt for each row because the values come straight from
                    ' that row's columns.
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@UserID", UserID)
                    ' Column names must match the procedure's parameter names. For columns
                    ' QuestionID, Question, Lookup_Type and SystemQuestion, the call gets @UserID,
                    ' @QuestionID and @Question.
                    For Each dc As DataColumn In dtQuestions.Columns
                        If dc.ColumnName.StartsWith("Lookup_") = True Then Continue For
                        Select Case dc.ColumnName
                            Case "ActiveQuestionCount", "SystemQuestion"
                                Continue For
                            Case Else
                                .Parameters.AddWithValue("@" & dc.ColumnName, dr.Item(dc.ColumnName))
                        End Select
                    Next

                    ' Unchanged rows have their parameters built but are never executed. Only
                    ' added or modified rows are saved.
                    Select Case dr.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            ' The scalar result is treated as the saved row's key. Exit Function
                            ' returns the still-False flag and leaves the remaining rows unsaved.
                            If CInt(.ExecuteScalar()) <= 0 Then Exit Function
                    End Select

                Next


            End With
            blnSucess = True

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsQuestionAdmin SaveQuestions", eErrorLevel.High)
        End Try

        Return blnSucess

    End Function
    ''' <summary>
    ''' Passes the current UserID along with the question ID. Returns True whenever the procedure
    ''' runs without throwing.
    ''' </summary>
    Public Function DeleteQuestion(ByVal intQuestionID As Integer) As Boolean
        Dim blnSucess As Boolean = False
        Try
            Dim objCommand As New SqlClient.SqlCommand
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "UP_QuestionPool_Delete"
                .Parameters.AddWithValue("@QuestionID", intQuestionID)
                .Parameters.AddWithValue("@UserID", UserID)
                .ExecuteNonQuery()

                blnSucess = True
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsQuestionAdmin DeleteQuestion", eErrorLevel.Medium)
        End Try

        Return blnSucess

    End Function
    Public Function GetQuestionComments() As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim objCommand As New SqlClient.SqlCommand
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_QuestionComments_AdminList"

            End With

            dt = OpenDataTable(objCommand)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsQuestionAdmin GetQuestionComments", eErrorLevel.High)
        End Try

        Return dt

    End Function

    Public Function SaveQuestionComments(ByVal dt As DataTable) As Boolean
        Dim blnSucess As Boolean = False
        Try
            Dim objCommand As New SqlClient.SqlCommand
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SAVE_QuestionComment"

                For Each dr As DataRow In dt.Rows
                    If dr.RowState = DataRowState.Deleted Then
                        Continue For
                    End If
                    .Parameters.Clear()

                    For Each dc As DataColumn In dt.Columns
                        If dc.ColumnName.StartsWith("Lookup_") = True Then Continue For
                        .Parameters.AddWithValue("@" & dc.ColumnName, dr.Item(dc.ColumnName))
                    Next

                    Select Case dr.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            ' A result of 0 or less ends the loop with False, and earlier comments
                            ' stay saved.
                            If CInt(.ExecuteScalar()) <= 0 Then Exit Function
                    End Select

                Next


            End With
            blnSucess = True

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsQuestionAdmin SaveQuestionComments", eErrorLevel.High)
        End Try

        Return blnSucess

    End Function
    ''' <summary>
    ''' Unlike DeleteQuestion, no user ID is passed to the delete procedure.
    ''' </summary>
    Public Function DeleteQuestionComment(ByVal intQuestionCommentID As Integer) As Boolean
        Dim blnSucess As Boolean = False
        Try
            Dim objCommand As New SqlClient.SqlCommand
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "UP_QuestionComment_Delete"
                .Parameters.AddWithValue("@QuestionCommentID", intQuestionCommentID)
                .ExecuteNonQuery()

                blnSucess = True
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsQuestionAdmin DeleteQuestionComment", eErrorLevel.Medium)
        End Try

        Return blnSucess

    End Function

#End Region
End Class

''' <summary>
''' Reads and deletes data about samples taken for one assessment question, through stored
''' procedures on the shared myDb.cnn connection. The public AssessmentQuestionID field must be set
''' before calling the query methods that use it. Those methods read it at call time rather than
''' taking the ID as an argument. Failures are logged through ErrLog and turned into default return
''' values.
''' </summary>
Public Class clsResponseSample

#Region "Variables"
    ''' <summary>
    ''' Read by GetSampleSummaryID, GetMinSampleCount and GetQuestionSampleConstraints. If it is
    ''' never set, it is 0 and is passed to the procedures as is.
    ''' </summary>
    Public AssessmentQuestionID As Integer
    Private UserID As Integer
#End Region

#Region "Properties"

#End Region

#Region "Constructor Functions"
    Public Sub New(ByVal pUserID As Integer)
        UserID = pUserID
    End Sub
    ''' <summary>
    ''' Uses the global myUser at construction, and that UserID is later passed to
    ''' DeleteResponseSample's procedure.
    ''' </summary>
    Public Sub New()
        UserID = myUser.UserID
    End Sub
#End Region

#Region "Instance Functions"
    ''' <summary>
    ''' The scalar goes through NullToZero. On an exception, returning Nothing from an Integer
    ''' function gives 0, so a failure looks the same as a zero result.
    ''' </summary>
    Public Function GetSampleSummaryID() As Integer
        Try
            Dim objCommand As New SqlClient.SqlCommand
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentQuestion_GetSampleSummaryID"
                .Parameters.AddWithValue("@AssessmentQuestionID", AssessmentQuestionID)
                Return NullToZero(.ExecuteScalar())
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponseSample GetSampleSummaryID", eErrorLevel.Medium)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same pattern as GetSampleSummaryID, and it also returns 0 on failure.
    ''' </summary>
    Public Function GetMinSampleCount() As Integer
        Try
            Dim objCommand As New SqlClient.SqlCommand
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentQuestion_GetMinSampleCount"
                .Parameters.AddWithValue("@AssessmentQuestionID", AssessmentQuestionID)
                Return NullToZero(.ExecuteScalar())
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponseSample GetMinSampleCount", eErrorLevel.Medium)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns an unexecuted command with no parameters. It does not use AssessmentQuestionID, so
    ''' the caller runs it and gets the same list for any question.
    ''' </summary>
    Public Function GetSampleSummaryCommand() As SqlClient.SqlCommand
        Dim objCommand As New SqlClient.SqlCommand
        Try
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_SampleSummary_Combo"
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponseSample GetSampleSummaryCommand", eErrorLevel.Medium)
        End Try

        Return objCommand

    End Function
    ''' <summary>
    ''' Returns Nothing if the query throws.
    ''' </summary>
    Public Function GetQuestionSampleConstraints() As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim objCommand As New SqlClient.SqlCommand
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentSampleConstraint_List"
                .Parameters.AddWithValue("@AssessmentQuestionID", AssessmentQuestionID)
            End With

            dt = OpenDataTable(objCommand)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponseSample GetQuestionSampleConstraints", eErrorLevel.High)
        End Try

        Return dt

    End Function
    ''' <summary>
    ''' Returns True when the procedure runs without throwing, whether or not a row with that ID
    ''' existed.
    ''' </summary>
    Public Function DeleteResponseSample(ByVal intSampleID As Integer) As Boolean
        Dim blnSucess As Boolean = False
        Try
            Dim objCommand As New SqlClient.SqlCommand
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "UP_ResponseQuestionSample_Delete"
                .Parameters.AddWithValue("@ResponseSampleID", intSampleID)
                .Parameters.AddWithValue("@UserID", UserID)
                .ExecuteNonQuery()

                blnSucess = True
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponseSample DeleteResponseSample", eErrorLevel.Medium)
        End Try

        Return blnSucess

    End Function
#End Region

End Class

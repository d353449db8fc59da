Public Class clsCorrectiveActionAdmin
    Private UserID As Integer

    ''' <summary>
    ''' Takes the user ID from the caller instead of from SystemGlobals.
    ''' </summary>
    Public Sub New(pUserID As Integer)
        UserID = pUserID
    End Sub

    Public Sub New()
        ' SystemGlobals.myUser must already be set, or reading UserID from it throws when this
        ' class is built.
        UserID = SystemGlobals.myUser.UserID
    End Sub

#Region "CA Types"
    ''' <summary>
    ''' Returns Nothing if OpenDataTable throws.
    ''' </summary>
    Public Function GetCATypes() As DataTable
        Dim dt As DataTable = Nothing

        Try
            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "QRY_CorrectiveActionType_AdminList"

            dt = DataFunctions.OpenDataTable(myCMD)

            ' New rows created from this table start with Hide and Mandatory set to False instead
            ' of DBNull, so SaveCATypes sends a boolean for them.
            dt.Columns("Hide").DefaultValue = False
            dt.Columns("Mandatory").DefaultValue = False
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveActionAdmin GetCATypes", eErrorLevel.High)
        End Try
        Return dt
    End Function
    ''' <summary>
    ''' Sends each added or modified row of the edited type table to SAVE_CorrectiveActionType and
    ''' returns True once every row has been processed. Deleted rows are skipped here and are
    ''' removed through DeleteCAType.
    ''' </summary>
    Public Function SaveCATypes(dtTypes As DataTable) As Boolean
        Dim blnReturn As Boolean = False
        Try
            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "SAVE_CorrectiveActionType"

            ' Rows are sent one at a time and no transaction wraps the loop, so if a later row
            ' fails, the rows sent before it stay saved.
            For Each a As DataRow In dtTypes.Rows
                If a.RowState <> DataRowState.Deleted Then
                    ' The one command object is reused for every row, so the previous row's
                    ' parameters must be cleared first.
                    myCMD.Parameters.Clear()

                    myCMD.Parameters.AddWithValue("@UserID", UserID)
                    ' Every column becomes a parameter named after it, with no filtering, so each
                    ' column name must be a parameter of the procedure. For example, a row with
                    ' columns Hide and Mandatory sends @UserID, @Hide and @Mandatory.
                    For Each myCol As DataColumn In dtTypes.Columns
                        myCMD.Parameters.AddWithValue("@" & myCol.ColumnName, a.Item(myCol.ColumnName))
                    Next

                    ' Unchanged rows have their parameters built above but are not executed here.
                    Select Case a.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            ' The procedure's scalar result is read as an Integer. Zero or a
                            ' negative value counts as a failed save and leaves through Exit Try
                            ' with blnReturn still False, so no further rows are sent.
                            Dim ret As Integer = myCMD.ExecuteScalar
                            If ret <= 0 Then Exit Try
                    End Select
                End If
            Next
            ' Reached only when the loop finished. AcceptChanges is not called, so the rows keep
            ' their Added or Modified state afterwards.
            blnReturn = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveActionAdmin SaveCATypes", eErrorLevel.High)
        End Try
        Return blnReturn
    End Function
    ''' <summary>
    ''' Deletes one type by ID. True means the procedure ran without an exception, not that a
    ''' matching row was found.
    ''' </summary>
    Public Function DeleteCAType(ByVal intTypeID As Integer) As Boolean
        Dim blnReturn As Boolean = False
        Try
            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "UP_CorrectiveActionType_Delete"

            myCMD.Parameters.AddWithValue("@UserID", UserID)
            myCMD.Parameters.AddWithValue("@CorrectiveActionTypeID", intTypeID)
            myCMD.ExecuteNonQuery()

            blnReturn = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveActionAdmin DeleteCAType", eErrorLevel.Medium)
        End Try
        Return blnReturn
    End Function

    ''' <summary>
    ''' Returns Nothing if OpenDataTable throws.
    ''' </summary>
    Public Function GetCAEscalation(ByVal intTypeID As Integer) As DataTable
        Dim dt As DataTable = Nothing

        Try
            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "QRY_CorrectiveActionEscalation_AdminList"

            myCMD.Parameters.AddWithValue("@CorrectiveActionTypeID", intTypeID)

            dt = DataFunctions.OpenDataTable(myCMD)

            ' Rows added in the editor get this type ID by default, so they are tied to the type
            ' being edited without the caller setting it.
            dt.Columns("CorrectiveActionTypeID").DefaultValue = intTypeID
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveActionAdmin GetCAEscalation", eErrorLevel.High)
        End Try
        Return dt
    End Function
    Public Function SaveCAEscalation(ByVal dt As DataTable) As Boolean
        Dim blnReturn As Boolean = False
        Try
            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "SAVE_CorrectiveActionEscalation"

            For Each a As DataRow In dt.Rows
                If a.RowState <> DataRowState.Deleted Then
                    myCMD.Parameters.Clear()

                    myCMD.Parameters.AddWithValue("@UserID", UserID)
                    For Each myCol As DataColumn In dt.Columns
                        If myCol.ColumnName.StartsWith("Lookup_") = False Then
                            myCMD.Parameters.AddWithValue("@" & myCol.ColumnName, a.Item(myCol.ColumnName))
                        End If
                    Next

                    Select Case a.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            Dim ret As Integer = myCMD.ExecuteScalar
                            ' Stops at the first row whose result is zero or less. The False
                            ' return does not say which row failed, and earlier rows stay saved.
                            If ret <= 0 Then Exit Try
                    End Select
                End If
            Next
            blnReturn = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveActionAdmin SaveCAEscalation", eErrorLevel.High)
        End Try
        Return blnReturn
    End Function
    ''' <summary>
    ''' Same contract as DeleteCAType: True only means no exception was raised.
    ''' </summary>
    Public Function DeleteCAEscalation(ByVal intEscalationID As Integer) As Boolean
        Dim blnReturn As Boolean = False
        Try
            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "UP_CorrectiveActionEscalation_Delete"

            myCMD.Parameters.AddWithValue("@UserID", UserID)
            myCMD.Parameters.AddWithValue("@CorrectiveActionEscalationID", intEscalationID)
            myCMD.ExecuteNonQuery()

            blnReturn = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveActionAdmin DeleteCAEscalation", eErrorLevel.Medium)
        End Try
        Return blnReturn
    End Function

    ''' <summary>
    ''' The catch sets the result to Nothing explicitly, so a failure after the table has loaded,
    ''' such as a missing Hide column, still returns Nothing.
    ''' </summary>
    Function GetAssessmentTypeCATypes() As DataTable
        Dim result As DataTable

        Try
            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "QRY_AssessmentTypeCAType_List"
            myCMD.Parameters.AddWithValue("@UserID", UserID)

            Dim dt As DataTable = DataFunctions.OpenDataTable(myCMD)
            ' New link rows start with Hide set to False.
            dt.Columns("Hide").DefaultValue = False

            result = dt

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveActionAdmin GetCATypes", eErrorLevel.High)
            result = Nothing
        End Try
        Return result
    End Function

    Function GetAssessmentTypeCATypesAdminList() As DataTable
        Dim result As DataTable

        Try
            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "QRY_AssessmentTypeCAType_AdminList"
            myCMD.Parameters.AddWithValue("@UserID", UserID)

            Dim dt As DataTable = DataFunctions.OpenDataTable(myCMD)
            dt.Columns("Hide").DefaultValue = False

            result = dt

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveActionAdmin GetCATypes", eErrorLevel.High)
            result = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Filters out Deleted and Unchanged rows before any parameters are built, and returns its
    ''' result directly instead of through a flag.
    ''' </summary>
    Function SaveAssessmentTypeCATypes(dtTypes As DataTable) As Boolean
        Try

            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_AssessmentTypeCAType"

            For Each a As DataRow In dtTypes.Rows
                If a.RowState <> DataRowState.Deleted And a.RowState <> DataRowState.Unchanged Then
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@UserID", UserID)
                    For Each myCol As DataColumn In dtTypes.Columns
                        If myCol.ColumnName.StartsWith("Lookup_") = False Then
                            cmd.Parameters.AddWithValue("@" & myCol.ColumnName, a.Item(myCol.ColumnName))
                        End If
                    Next

                    If a.RowState = DataRowState.Added Or a.RowState = DataRowState.Modified Then
                        Dim ret As Integer = cmd.ExecuteScalar
                        ' A result of zero or less returns False at once. Rows already sent in
                        ' this loop stay saved.
                        If ret <= 0 Then Return False
                    End If
                End If
            Next

            'Our Done!
            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveActionAdmin SaveCATypes", eErrorLevel.High)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes one link by the link's own ID, not by a type ID. True means no exception was raised.
    ''' </summary>
    Function DeleteAssessmentTypeCAType(assessmentCATypeID As Integer) As Boolean
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_AssessmentTypeCAType_Delete"

            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.Parameters.AddWithValue("@AssessmentCATypeID", assessmentCATypeID)
            cmd.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveActionAdmin DeleteAssessmentTypeCAType", eErrorLevel.Medium)
            Return False
        End Try
    End Function
#End Region

End Class

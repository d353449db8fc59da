''' <summary>
''' Reads period boundaries through stored procedures on the shared myDb.cnn connection. Each date
''' lookup runs its procedure with ExecuteScalar and returns the value only when IsDate accepts it.
''' A null result, a non-date result or any exception returns Nothing, which for Date is
''' DateTime.MinValue, and exceptions are logged rather than raised. GetReportPeriodCommand instead
''' hands back an unexecuted command for the caller to run.
''' </summary>
Public Class clsReportPeriod
    ''' <summary>
    ''' Only configures the command, and the caller executes it. If setup throws, the error is
    ''' logged and the partly configured command is still returned.
    ''' </summary>
    Public Function GetReportPeriodCommand() As SqlClient.SqlCommand
        Dim cmd As New SqlClient.SqlCommand

        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_DimTime_PeriodCombo"
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsReportFilter GetReportPeriodCommand", eErrorLevel.Medium, "", False, 0)
        End Try

        Return cmd

    End Function

    Public Function GetCurrentPeriodStartDate() As Date

        Return GetPeriodStartDate()

    End Function

    Public Function GetPeriodStartDate(Optional ByVal pDate As Date? = Nothing) As Date
        Dim cmd As SqlClient.SqlCommand
        Dim result As Object

        Try

            cmd = New SqlClient.SqlCommand

            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_DimTime_GetPeriodStartDate"
                ' @Date is added only when a value is given.
                If Not pDate Is Nothing Then
                    .Parameters.AddWithValue("@Date", pDate)
                End If
                result = .ExecuteScalar()
            End With
            cmd = Nothing

            ' A DBNull or non-date result returns DateTime.MinValue, the same value a failed query
            ' returns, so callers cannot tell the two apart from the result alone.
            If IsDate(result) Then
                Return CDate(result)
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsReportFilter GetPeriodStartDate", eErrorLevel.Medium, "", False, 0)
            Return Nothing
        End Try

    End Function

    Public Function GetPeriodEndDate(ByVal pDate As Date) As Date
        Dim cmd As SqlClient.SqlCommand
        Dim result As Object

        Try

            cmd = New SqlClient.SqlCommand

            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_DimTime_GetPeriodEndDate"
                .Parameters.AddWithValue("@Date", pDate)
                result = .ExecuteScalar()
            End With

            If IsDate(result) Then
                Return CDate(result)
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsReportFilter GetPeriodEndDate", eErrorLevel.Medium, "", False, 0)
            Return Nothing
        End Try

    End Function

    Public Function GetPeriodYearStartDate(ByVal pDate As Date) As Date
        Dim cmd As SqlClient.SqlCommand
        Dim result As Object

        Try

            cmd = New SqlClient.SqlCommand

            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_DimTime_GetPeriodYearStartDate"
                .Parameters.AddWithValue("@Date", pDate)
                result = .ExecuteScalar()
            End With

            If IsDate(result) Then
                Return CDate(result)
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsReportFilter GetPeriodYearStartDate", eErrorLevel.Medium, "", False, 0)
            Return Nothing
        End Try

    End Function

    Public Function GetPeriodYearEndDate(ByVal pDate As Date) As Date
        Dim cmd As SqlClient.SqlCommand
        Dim result As Object

        Try

            cmd = New SqlClient.SqlCommand

            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_DimTime_GetPeriodYearEndDate"
                .Parameters.AddWithValue("@Date", pDate)
                result = .ExecuteScalar()
            End With

            If IsDate(result) Then
                Return CDate(result)
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsReportFilter GetPeriodYearEndDate", eErrorLevel.Medium, "", False, 0)
            Return Nothing
        End Try
    End Function

End Class

Public Class clsCountryAdmin

#Region "Country Alias"
    ''' <summary>
    ''' Returns Nothing when loading fails, since result is set only after OpenDataTable succeeds.
    ''' </summary>
    Public Function GetCountryAlias() As DataTable
        Dim result As DataTable = Nothing

        Try
            Dim dt As DataTable

            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "QRY_CountryAlias_AdminList"

            dt = DataFunctions.OpenDataTable(myCMD)

            result = dt
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCountryAdmin GetCountryAlias", eErrorLevel.High)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Sends each added or modified alias row to SAVE_CountryAlias. Deleted rows are skipped and
    ''' left to DeleteCountryAlias.
    ''' </summary>
    Public Function SaveCountryAlias(dt As DataTable) As Boolean
        Dim result As Boolean = False

        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_CountryAlias"

            For Each a As DataRow In dt.Rows
                If a.RowState <> DataRowState.Deleted Then
                    cmd.Parameters.Clear()

                    ' Column names become parameter names, and columns starting with Lookup_ are
                    ' left out. For example, a row with CountryAliasID and one Lookup_ column
                    ' sends only @CountryAliasID.
                    For Each myCol As DataColumn In dt.Columns
                        If myCol.ColumnName.StartsWith("Lookup_") = False Then
                            cmd.Parameters.AddWithValue("@" & myCol.ColumnName, a.Item(myCol.ColumnName))
                        End If
                    Next

                    Select Case a.RowState
                        Case DataRowState.Modified, DataRowState.Added
                            Dim ret As Integer = cmd.ExecuteScalar

                            ' A scalar result of zero or less is a failed save. Exit Try skips
                            ' setting result, so False is returned and later rows are not sent,
                            ' while earlier rows stay saved.
                            If ret <= 0 Then Exit Try
                    End Select
                End If
            Next

            ' Rows are not accepted here, so their states still read Added or Modified after the
            ' call.
            result = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCountryAdmin SaveCountryAlias", eErrorLevel.High)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' True only means the procedure ran without an exception.
    ''' </summary>
    Public Function DeleteCountryAlias(ByVal intAliasID As Integer) As Boolean
        Dim result As Boolean = False

        Try
            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "UP_CountryAlias_Delete"

            myCMD.Parameters.AddWithValue("@CountryAliasID", intAliasID)
            myCMD.ExecuteNonQuery()

            result = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCountryAdmin DeleteCountryAlias", eErrorLevel.Medium)
        End Try
        Return result
    End Function
#End Region

#Region "Regions"
    ''' <summary>
    ''' Same pattern as GetCountryAlias, for regions, and also returns Nothing on failure.
    ''' </summary>
    Public Function GetRegions() As DataTable
        Dim result As DataTable = Nothing

        Try
            Dim dt As DataTable

            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "QRY_CountryRegion_AdminList"

            dt = DataFunctions.OpenDataTable(myCMD)

            result = dt
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCountryAdmin GetRegions", eErrorLevel.High)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Follows SaveCountryAlias step for step using SAVE_CountryRegion. The same Lookup_ filter and
    ''' the same zero-or-less failure rule apply.
    ''' </summary>
    Public Function SaveRegions(dt As DataTable) As Boolean
        Dim result As Boolean = False

        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_CountryRegion"

            For Each a As DataRow In dt.Rows
                If a.RowState <> DataRowState.Deleted Then
                    cmd.Parameters.Clear()

                    For Each myCol As DataColumn In dt.Columns
                        If myCol.ColumnName.StartsWith("Lookup_") = False Then
                            cmd.Parameters.AddWithValue("@" & myCol.ColumnName, a.Item(myCol.ColumnName))
                        End If
                    Next

                    Select Case a.RowState
                        Case DataRowState.Modified, DataRowState.Added
                            Dim ret As Integer = cmd.ExecuteScalar

                            ' Stops on the first failed row. No transaction wraps the loop, so
                            ' earlier regions remain saved.
                            If ret <= 0 Then Exit Try
                    End Select
                End If
            Next

            result = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCountryAdmin SaveRegions", eErrorLevel.High)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' True means no exception was raised, not that a region with that ID existed.
    ''' </summary>
    Public Function DeleteRegion(ByVal intRegionID As Integer) As Boolean
        Dim result As Boolean = False

        Try
            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "UP_CountryRegion_Delete"

            myCMD.Parameters.AddWithValue("@CountryRegionID", intRegionID)
            myCMD.ExecuteNonQuery()

            result = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCountryAdmin DeleteRegion", eErrorLevel.Medium)
        End Try
        Return result
    End Function
#End Region

End Class

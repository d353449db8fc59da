''' <summary>
''' Edits custom resource entries for a country locale. GetCustomResources loads the entries for a
''' locale, or for no locale when given 0, and sets the locale column's default so rows added in the
''' editor carry that same locale. SaveCustomResources then sends the edited rows back, and
''' DeleteCustomResource removes one entry by ID. GetResourcesCommand returns an unexecuted command
''' for a resource combo list and leaves running it to the caller.
''' </summary>
Public Class clsCustomResourceAdmin

    Public Function GetCustomResources(ByVal intLocaleID As Integer) As DataTable
        Dim result As DataTable = Nothing

        Try
            Dim dt As DataTable

            Dim myCMD As New SqlClient.SqlCommand
            With myCMD
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_CustomResource_AdminList"
                ' Locale 0 is sent as DBNull rather than 0. For example, intLocaleID 0 gives
                ' @CountryLocaleID NULL, and intLocaleID 5 gives 5.
                If intLocaleID = 0 Then
                    .Parameters.AddWithValue("@CountryLocaleID", DBNull.Value)
                Else
                    .Parameters.AddWithValue("@CountryLocaleID", intLocaleID)
                End If
            End With
            dt = DataFunctions.OpenDataTable(myCMD)
            ' The new-row default follows the same rule, so rows added under locale 0 are saved
            ' with a null CountryLocaleID.
            If intLocaleID = 0 Then
                dt.Columns("CountryLocaleID").DefaultValue = DBNull.Value
            Else
                dt.Columns("CountryLocaleID").DefaultValue = intLocaleID
            End If

            result = dt
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCustomResourceAdmin GetCustomResources", eErrorLevel.High)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Builds the command without executing it. Unlike GetCustomResources, a locale of 0 is sent as
    ''' 0, not DBNull. If setup throws, the partly set command is still returned.
    ''' </summary>
    Public Function GetResourcesCommand(ByVal intLocaleID As Integer) As SqlClient.SqlCommand
        Dim result As New SqlClient.SqlCommand

        Try
            With result
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Resource_Combo"
                .Parameters.AddWithValue("@CountryLocaleID", intLocaleID)
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCustomResourceAdmin GetResourcesCommand", eErrorLevel.Medium)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Uses the same row loop as the other admin saves: added and modified rows are sent with one
    ''' parameter per column not starting with Lookup_, and a scalar result of zero or less stops
    ''' the loop and returns False.
    ''' </summary>
    Public Function SaveCustomResources(dt As DataTable) As Boolean
        Dim result As Boolean = False

        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_CustomResource"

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

                            If ret <= 0 Then Exit Try
                    End Select
                End If
            Next

            result = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCustomResourceAdmin SaveCustomResources", eErrorLevel.High)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' True means the procedure ran without an exception.
    ''' </summary>
    Public Function DeleteCustomResource(ByVal intResourceID As Integer) As Boolean
        Dim result As Boolean = False

        Try
            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "UP_CustomResource_Delete"

            myCMD.Parameters.AddWithValue("@CustomResourceID", intResourceID)
            myCMD.ExecuteNonQuery()

            result = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCustomResourceAdmin DeleteCustomResource", eErrorLevel.Medium)
        End Try
        Return result
    End Function

End Class

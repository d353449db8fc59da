' Loads, saves and deletes notification setups and custom alerts through stored procedures on the
' shared connection. The list methods return DataTables with column defaults preset, and the save
' methods walk those edited tables and send changed rows back. Every method catches all exceptions
' and logs them, so callers see Nothing or False instead of an exception.
Imports System.Data
Imports System.Data.SqlClient

Public Class clsAlertAdmin

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Returns the setup list for one notification type, or whatever dt holds when an exception is
    ''' logged.
    ''' </summary>
    Public Function GetNotificationSetup(intTypeID As Integer) As DataTable
        Dim dt As DataTable = Nothing

        Try

            'Run the query
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_NotificationSetup_AdminList"
            cmd.Parameters.AddWithValue("@NotificationTypeID", intTypeID)
            dt = DataFunctions.OpenDataTable(cmd)

            'Set default value of column
            dt.Columns("NotificationTypeID").DefaultValue = intTypeID
            dt.Columns("DoNotFilter").DefaultValue = False

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAlertAdmin GetNotificationSetup", eErrorLevel.High, "", False, 0)
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Saves every added or modified row through one reused command. Returns True only if the loop
    ''' finishes; it returns False when a save yields an id of zero or less, and rows saved before
    ''' that point stay saved.
    ''' </summary>
    Public Function SaveNotificationSetup(dt As DataTable) As Boolean
        Dim blnDone As Boolean = False

        Try

            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_NotificationSetup"

            For Each dr As DataRow In dt.Rows
                ' Deleted rows are skipped here; removal is handled by DeleteNotificationSetup.
                If dr.RowState <> DataRowState.Deleted Then
                    cmd.Parameters.Clear()
                    For Each col As DataColumn In dt.Columns
                        ' Lookup_ columns are not sent; every other column becomes a parameter
                        ' named "@" plus the column name.
                        If Not col.ColumnName.StartsWith("Lookup_") Then
                            cmd.Parameters.AddWithValue("@" & col.ColumnName, dr(col.ColumnName))
                        End If
                    Next col

                    ' Unchanged rows build parameters but never execute.
                    Select Case dr.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            Dim id As Integer = CInt(cmd.ExecuteScalar())
                            If id <= 0 Then Exit Function
                    End Select

                End If
            Next

            blnDone = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAlertAdmin SaveNotificationSetup", eErrorLevel.High, "", False, 0)
        End Try

        Return blnDone
    End Function

    ''' <summary>
    ''' Deletes one setup by id; returns False when the call raised an exception, which is logged at
    ''' Medium level.
    ''' </summary>
    Public Function DeleteNotificationSetup(intSetupID As Integer) As Boolean
        Dim blnDone As Boolean = False
        Try
            Dim cmd As New SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_NotificationSetup_Delete"
            cmd.Parameters.AddWithValue("@NotificationSetupID", intSetupID)
            cmd.ExecuteNonQuery()
            blnDone = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAlertAdmin DeleteNotificationSetup", eErrorLevel.Medium, "", False, 0)
        End Try
        Return blnDone
    End Function

    ''' <summary>
    ''' Returns custom alerts for one source, with new rows defaulting to that source id.
    ''' </summary>
    Public Function GetCustomAlerts(intSourceID As Integer) As DataTable

        Dim dt As DataTable = Nothing

        Try

            'Run the query
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_CustomAlert_AdminList"
            cmd.Parameters.AddWithValue("@CustomAlertSourceID", intSourceID)
            dt = DataFunctions.OpenDataTable(cmd)

            'Set default value of column
            dt.Columns("CustomAlertSourceID").DefaultValue = intSourceID

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAlertAdmin GetCustomAlerts", eErrorLevel.High, "", False, 0)
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' Follows the same row rules as SaveNotificationSetup, except that every column, including any
    ''' Lookup_ column, is sent as a parameter.
    ''' </summary>
    Public Function SaveCustomAlerts(dt As DataTable) As Boolean

        Dim blnDone As Boolean = False

        Try

            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_CustomAlert"

            For Each dr As DataRow In dt.Rows
                If dr.RowState <> DataRowState.Deleted Then
                    cmd.Parameters.Clear()
                    For Each col As DataColumn In dt.Columns
                        cmd.Parameters.AddWithValue("@" & col.ColumnName, dr(col.ColumnName))
                    Next col

                    Select Case dr.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            Dim id As Integer = CInt(cmd.ExecuteScalar())
                            If id <= 0 Then Exit Function
                    End Select

                End If
            Next

            blnDone = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAlertAdmin SaveCustomAlerts", eErrorLevel.High, "", False, 0)
        End Try

        Return blnDone

    End Function

    ''' <summary>
    ''' Deletes one custom alert by id; exceptions are logged at Medium level and give False.
    ''' </summary>
    Public Function DeleteCustomAlert(intAlertID As Integer) As Boolean
        Dim blnDone As Boolean = False
        Try

            Dim cmd As New SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_CustomAlert_Delete"
            cmd.Parameters.AddWithValue("@CustomAlertID", intAlertID)
            cmd.ExecuteNonQuery()
            blnDone = True

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsAlertAdmin DeleteCustomAlert", eErrorLevel.Medium, "", False, 0)
        End Try
        Return blnDone
    End Function
End Class

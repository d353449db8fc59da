' Manages custom lookups and their items through SQL Server stored procedures. Lists are read into
' DataTables, and edited tables are written back one row at a time. Each instance holds a user ID,
' taken from the caller or from the current global user, and sends it as @UserID to every save and
' delete procedure. All commands run on the shared SystemGlobals.MyDb.cnn connection. Every method
' catches its own exceptions, logs them, and reports failure by returning Nothing or False instead
' of throwing.
Imports System.Data.SqlClient
Imports RentaRio.Lanvalor.QC.Infrastructure

Public Class clsLookupAdmin

    ''' <summary>
    ''' Fixed at construction and sent with every save and delete, so one instance always acts as
    ''' one user.
    ''' </summary>
    Private UserID As Integer

    Public Sub New(pUserID As Integer)
        Me.UserID = pUserID
    End Sub

    ''' <summary>
    ''' Reads SystemGlobals.MyUser, so the global user must be set before this constructor runs.
    ''' </summary>
    Public Sub New()
        Me.UserID = SystemGlobals.MyUser.UserID
    End Sub

    Public Function GetLookups(Optional hideExternalLookups As Boolean = True) As DataTable
        Try
            Dim dt = SystemGlobals.MyDb.ExecuteQuery("QRY_CustomLookup_AdminList", New With {.hideExternal = hideExternalLookups}, 0)
            ' Rows added to the returned table start with Hide = False instead of DBNull, and
            ' SaveLookups sends that value as @Hide.
            dt.Columns("Hide").DefaultValue = False
            Return dt
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsLookupAdmin GetLookups", eErrorLevel.High, "", False, 0)
            Return Nothing
        End Try
    End Function

    Public Function SaveLookups(dtLookups As DataTable) As Boolean
        Try
            Dim cmdSave As New SqlCommand
            cmdSave.Connection = SystemGlobals.MyDb.cnn
            cmdSave.CommandType = CommandType.StoredProcedure
            cmdSave.CommandText = "SAVE_CustomLookup"

            Dim intVal As Integer

            For Each dr As DataRow In dtLookups.Rows

                ' A deleted row's values cannot be read, so it is skipped; removal goes through
                ' DeleteLookup instead.
                If dr.RowState = DataRowState.Deleted Then Continue For

                cmdSave.Parameters.Clear()
                cmdSave.Parameters.AddWithValue("@UserID", UserID)

                For Each dc As DataColumn In dtLookups.Columns
                    ' Each column becomes a parameter with the same name, so the table's columns
                    ' must match the parameters of SAVE_CustomLookup.
                    cmdSave.Parameters.AddWithValue("@" & dc.ColumnName, dr.Item(dc.ColumnName))
                Next

                ' Parameters are built for Unchanged rows too, but only Added or Modified rows are
                ' sent.
                Select Case dr.RowState
                    Case DataRowState.Added, DataRowState.Modified
                        ' The procedure must return a positive value. Zero or less stops the loop
                        ' with False, and rows saved before it stay saved because there is no
                        ' transaction. A NULL result makes CInt throw, and the catch also turns
                        ' that into False.
                        intVal = CInt(cmdSave.ExecuteScalar())
                        If intVal <= 0 Then
                            Return False
                        End If
                End Select

            Next

            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsLookupAdmin SaveLookups", eErrorLevel.High, "", False, 0)
            Return False
        End Try
    End Function

    Public Function DeleteLookup(intLookupID As Integer, Optional ByRef errorText As String = "") As Boolean
        Try
            Dim bln_Ret As Boolean = False

            errorText = ""

            Dim cmdDelete As New SqlCommand
            cmdDelete.Connection = SystemGlobals.MyDb.cnn
            cmdDelete.CommandType = CommandType.StoredProcedure
            cmdDelete.CommandText = "UP_CustomLookup_Delete"
            cmdDelete.Parameters.AddWithValue("@CustomLookupID", intLookupID)
            cmdDelete.Parameters.AddWithValue("@UserID", UserID)
            cmdDelete.ExecuteNonQuery()

            bln_Ret = True

            Return bln_Ret
        Catch ex As SqlException
            ' Error 50000 is the number SQL Server gives to RAISERROR calls that pass message
            ' text, so only those messages reach errorText. Any other failure leaves errorText
            ' empty.
            If ex.Number = 50000 Then
                errorText = ex.Message
            End If
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsLookupAdmin DeleteLookup", eErrorLevel.Medium, "", False, 0)
            Return False
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsLookupAdmin DeleteLookup", eErrorLevel.Medium, "", False, 0)
            Return False
        End Try
    End Function

    Public Function GetLookupItems(intLookupID As Integer, Optional hideExternalLookups As Boolean = True) As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim cmdLookups As New SqlCommand
            cmdLookups.Connection = SystemGlobals.MyDb.cnn
            cmdLookups.CommandType = CommandType.StoredProcedure
            cmdLookups.CommandText = "QRY_CustomLookupItem_AdminList"
            cmdLookups.Parameters.AddWithValue("@CustomLookupID", intLookupID)
            cmdLookups.Parameters.AddWithValue("@hideExternal", hideExternalLookups)
            dt = DataFunctions.OpenDataTable(cmdLookups)

            ' New item rows default to visible and to the lookup being edited. If the query
            ' throws, dt stays Nothing and Nothing is returned.
            dt.Columns("Hide").DefaultValue = False
            dt.Columns("CustomLookupID").DefaultValue = intLookupID

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsLookupAdmin GetLookupItems", eErrorLevel.High, "", False, 0)
        End Try
        Return dt
    End Function

    Public Function GetNamedLookupItems(sysLookupName As String) As DataTable
        Try
            Return SystemGlobals.MyDb.ExecuteQuery("QRY_CustomLookupItem_NamedList", New With {.SysLookupName = sysLookupName}, 0)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsLookupAdmin GetNamedLookupItems", eErrorLevel.High, "", False, 0)
            Return Nothing
        End Try
    End Function

    Public Function SaveLookupItems(dtItems As DataTable) As Boolean
        Try
            Dim cmdSave As New SqlCommand
            cmdSave.Connection = SystemGlobals.MyDb.cnn
            cmdSave.CommandType = CommandType.StoredProcedure
            cmdSave.CommandText = "SAVE_CustomLookupItem"

            Dim intVal As Integer

            For Each dr As DataRow In dtItems.Rows

                If dr.RowState = DataRowState.Deleted Then Continue For

                cmdSave.Parameters.Clear()
                cmdSave.Parameters.AddWithValue("@UserID", UserID)

                For Each dc As DataColumn In dtItems.Columns

                    ' Columns whose names start with Lookup_ send no parameter. For example,
                    ' Lookup_Name is skipped while CustomLookupID is sent as @CustomLookupID.
                    If dc.ColumnName.StartsWith("Lookup_") Then
                        Continue For
                    End If

                    cmdSave.Parameters.AddWithValue("@" & dc.ColumnName, dr.Item(dc.ColumnName))
                Next

                Select Case dr.RowState
                    Case DataRowState.Added, DataRowState.Modified
                        ' Same rule as SaveLookups: a result of zero or less, or NULL, returns
                        ' False and leaves earlier rows saved.
                        intVal = CInt(cmdSave.ExecuteScalar())
                        If intVal <= 0 Then
                            Return False
                        End If
                End Select

            Next

            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsLookupAdmin SaveLookupItems", eErrorLevel.High, "", False, 0)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Unlike DeleteLookup, this returns no error text: any failure is only logged and reported as
    ''' False.
    ''' </summary>
    Public Function DeleteLookupItem(intItemID As Integer) As Boolean
        Try
            Dim bln_Ret As Boolean = False

            Dim cmdDelete As New SqlCommand
            cmdDelete.Connection = SystemGlobals.MyDb.cnn
            cmdDelete.CommandType = CommandType.StoredProcedure
            cmdDelete.CommandText = "UP_CustomLookupItem_Delete"
            cmdDelete.Parameters.AddWithValue("@CustomLookupItemID", intItemID)
            cmdDelete.Parameters.AddWithValue("@UserID", UserID)
            cmdDelete.ExecuteNonQuery()

            bln_Ret = True

            Return bln_Ret
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsLookupAdmin DeleteLookupItem", eErrorLevel.Medium, "", False, 0)
            Return False
        End Try
    End Function

End Class

' Records and reads lock states for corrective action records through stored procedures on the
' shared connection myDb.cnn. Set UserID before saving, because each save sends it with the new
' status. Saving runs at once and returns a Boolean, logging errors rather than throwing; reading
' only builds a command for the caller to execute.
Imports System.Data.SqlClient

Public Class clsRecordLock

#Region "--- Properties ---"

    'Properties
    Public UserID As Integer
#End Region

    'Enums
    Public Enum eLockStatus As Integer
        CheckedOut = 1
        Created = 2
        Updated = 20
        ChangesSaved = 51
        Reviewed = 100
        CheckedIn = 101
        SignedOff = 121
        UndoneCheckOut = 151
        CheckOutTerminated = 201
    End Enum


#Region "--- Corrective Action ---"

    Public Function SaveRecordLock_CorrectiveAction(CorrectiveActionID As Integer, LockStatus As eLockStatus, Optional computerName As String = Nothing) As Boolean
        Dim RtnVal As Boolean = False
        Try

            ' A missing or empty name falls back to this machine's name.
            If String.IsNullOrEmpty(computerName) Then computerName = My.Computer.Name

            'Create a new command
            Dim cmd As New SqlCommand

            With cmd
                'cnn is a sqlconnection defined global to the application which is initialized when the application starts up.
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SAVE_RecordLock_CorrectiveAction"        'Define the command using only the stored procedure name, no ()'s

                .Parameters.AddWithValue("@CorrectiveActionID", CorrectiveActionID)
                .Parameters.AddWithValue("@UserID", UserID)
                .Parameters.AddWithValue("@LockStatus", LockStatus)
                .Parameters.AddWithValue("@MachineName", computerName)
                .ExecuteScalar()
                ' Reached only if ExecuteScalar did not throw; the value it returns is ignored.
                RtnVal = True

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsRecordLock SaveRecordLock_CorrectiveAction", eErrorLevel.High, "", False, 0)
        End Try
        Return RtnVal
    End Function

    Public Function GetRecordLock_CorrectiveAction(CorrectiveActionID As Integer) As SqlCommand
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_RecordLock_CorrectiveActionList"

                .Parameters.AddWithValue("@CorrectiveActionID", CorrectiveActionID)

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsRecordLock GetRecordLock_CorrectiveAction", eErrorLevel.Medium, "", False, 0)
        End Try
        ' The command is returned unexecuted, even if building it threw, so the caller must run
        ' it.
        Return cmd

    End Function

#End Region

End Class

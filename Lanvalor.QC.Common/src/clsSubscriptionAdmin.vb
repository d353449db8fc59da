' Manages one user's sync subscriptions through stored procedures: it lists them, saves edited
' rows, unsubscribes one subscription and lists sync services. Every command comes from a
' clsDataLookup tied to the current UserID. That lookup is built on first use and rebuilt after
' the user changes. Saving walks a DataTable's pending rows and copies column values into matching
' command parameters. It puts an encrypted password in place of the typed one before each execute,
' and writes the returned key back into the row.
Imports System.Data.SqlClient

Public Class clsSubscriptionAdmin

    Private _userID As Integer = 0
    Private _lookup As clsDataLookup = Nothing

    Public Sub New()
        If SystemGlobals.myUser IsNot Nothing Then
            UserID = SystemGlobals.myUser.UserID
        End If
    End Sub

    Public Sub New(ByVal UserID As Integer)
        Me.UserID = UserID
    End Sub

    ' property to retrieve our current UserID
    Public Property UserID As Integer
        Get
            Return (_userID)
        End Get
        Set(ByVal Value As Integer)
            _userID = Value
            ' Clearing the cached lookup makes the next access build one for the new UserID, so
            ' commands are never prepared for the previous user.
            _lookup = Nothing
        End Set
    End Property

    ' property to retrieve our current clsDataLookup (and create it if necessary)
    Private ReadOnly Property lookup As clsDataLookup
        Get
            If _lookup Is Nothing Then _lookup = New clsDataLookup(UserID)
            Return (_lookup)
        End Get
    End Property

    Public Function GetSubscriptions() As DataTable
        Return DataFunctions.OpenDataTable(lookup.GetCommand("SYNC_Subscription_AdminList"))
    End Function

    Public Function SaveSubscriptions(ByVal dt As DataTable) As Boolean
        Try
            Const PrimaryKey = "SyncSubscriptionID"
            Dim clsUser As New clsUser
            Dim cmd As SqlCommand = lookup.GetCommand("SYNC_Subscription_Save")
            ' Only pending inserts and edits are sent; unchanged and deleted rows are skipped, so
            ' an untouched table saves nothing and returns True.
            For Each dr In From x As DataRow In dt.Select() Where x.RowState = DataRowState.Added Or x.RowState = DataRowState.Modified
                Dim encPw As Object = Nothing
                If dr("Password") IsNot DBNull.Value Then
                    'for new records always encrypt the pw
                    'for other records encrypt the pw if it is being changed (ie the new value in the DS is different than what database contains)
                    If dr.RowState = DataRowState.Added OrElse dr.RowState = DataRowState.Modified AndAlso dr("Password", DataRowVersion.Current) IsNot dr("Password", DataRowVersion.Original) Then

                        ' The encrypted value is sent to the command only; the row keeps the
                        ' typed password.
                        encPw = SystemGlobals.enc.EncryptW(SystemGlobals.encPassword, dr("Password"))
                    End If
                End If
                ' Parameters are filled from the row first, which puts the plain password into
                ' @Password. The encrypted value must overwrite it afterwards; swapping these two
                ' lines would send the plain text.
                UpdateCmdWithRows(cmd, dr)
                If encPw IsNot Nothing AndAlso cmd.Parameters.Contains("@Password") Then cmd.Parameters("@Password").Value = encPw
                Dim retVal = cmd.ExecuteScalar
                ' A zero result stops the loop at once, so rows before it stay saved and those
                ' after it are not sent.
                If retVal = 0 Then
                    Return False
                Else
                    ' Writing the returned key back gives newly added rows their database ID, so a
                    ' later save of the same row goes through as an existing record.
                    dr(PrimaryKey) = retVal
                End If
            Next
            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, System.Reflection.MethodBase.GetCurrentMethod().Name, eErrorLevel.Medium)
            Return False
        End Try
    End Function

    Public Function Unsubscribe(ByVal SyncSubscriptionID As Integer) As Boolean
        Try
            Dim cmd As SqlCommand = lookup.GetCommand("SYNC_Subscription_Unsubscribe")
            cmd.Parameters("@SyncSubscriptionID").Value = SyncSubscriptionID
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, System.Reflection.MethodBase.GetCurrentMethod().Name, eErrorLevel.Medium)
            Return False
        End Try
    End Function

    Private Function UpdateCmdWithRows(ByVal cmd As SqlCommand, ByVal dr As DataRow) As SqlCommand
        For Each col As DataColumn In dr.Table.Columns
            ' Columns map to parameters by name, so column "Password" fills "@Password". Columns
            ' with no matching parameter are ignored.
            If cmd.Parameters.Contains("@" & col.ColumnName) Then cmd.Parameters("@" & col.ColumnName).Value = dr(col.ColumnName)
        Next
        Return cmd
    End Function

    Public Function SyncServicesDT() As DataTable
        Return DataFunctions.OpenDataTable(lookup.SyncServiceCommand)
    End Function

End Class

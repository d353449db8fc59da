Imports System.Data.SqlClient
Imports System.Data

Public Class clsTablePermission
    Public TableName As String
    Public AllowEdit As Boolean = False
    Public AllowRead As Boolean = False
    Public AllowAdd As Boolean = False

    ''' <summary>
    ''' Permissions are read only when the connection is already open; otherwise all three flags
    ''' stay False.
    ''' </summary>
    Public Sub New(ByVal cnn As SqlConnection, ByVal pTableName As String)
        'get the permissions
        TableName = pTableName
        Dim myDataTable As New DataTable(TableName)
        If cnn.State = ConnectionState.Open Then
            Dim strSQL As String = "SELECT * FROM APP_DataSyncControl WHERE (TableName = @TableName)"
            Dim myDataAdapter As New SqlDataAdapter
            With myDataAdapter
                .SelectCommand = New SqlCommand(strSQL, cnn)
                ' The table name is sent as a parameter rather than joined into the SQL text.
                .SelectCommand.Parameters.AddWithValue("@TableName", TableName)
            End With
            myDataAdapter.Fill(myDataTable)
            If myDataTable.Rows.Count > 0 Then
                Dim myDataRow As DataRow = myDataTable.Rows(0)
                ' Only the setting Upload False with Download True makes the table read-only;
                ' every other Upload/Download combination allows adding and editing.
                If myDataRow("Upload") = False And myDataRow("Download") = True Then
                    AllowAdd = False
                    AllowEdit = False
                Else
                    AllowAdd = True
                    AllowEdit = True
                End If
                AllowRead = True
            Else
                AllowAdd = True
                AllowEdit = True
                AllowRead = True
            End If
            myDataAdapter.Dispose()
            myDataTable.Dispose()
        End If
    End Sub

End Class

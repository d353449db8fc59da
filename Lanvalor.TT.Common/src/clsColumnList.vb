Imports System.Data.SqlClient
''' <summary>
''' Holds the columns of one row as SQL literal text in two index-aligned collections, then joins
''' them into an INSERT or UPDATE statement for TableName.
''' </summary>
Public Class clsColumnList
    Public colFields As New Collection
    Public colValues As New Collection
    Public TableName As String
    Private WhereClause As String

    ''' <summary>
    ''' Checks run in order: null becomes NULL, numeric text goes to DBNumber, dates go to SQLDate,
    ''' "True"/"False" become 1/0, and anything else is quoted with apostrophes doubled, so O'Neil
    ''' becomes 'O''Neil'. bForceAsText skips only the numeric and date checks, so "True" still
    ''' becomes 1.
    ''' </summary>
    Public Sub AddFieldValue(ByVal pFieldName As String, ByVal pValue As Object, Optional ByVal bForceAsText As Boolean = False)
        ' Every branch below adds exactly one value, which keeps colFields(i) paired with
        ' colValues(i).
        colFields.Add(pFieldName)
        If IsNull(pValue) Then
            colValues.Add("NULL")
        Else
            If IsNumeric(pValue.ToString) = True And bForceAsText = False Then
                colValues.Add(DBNumber(pValue))
            ElseIf IsDate(pValue) = True And bForceAsText = False Then
                colValues.Add(SQLDate(pValue, True))
            ElseIf pValue.ToString = "True" Then
                colValues.Add(1)
            ElseIf pValue.ToString = "False" Then
                colValues.Add(0)
            Else
                colValues.Add("'" & pValue.ToString.Replace("'", "''") & "'")
            End If
        End If
    End Sub

    Public Sub New(ByVal pTableName As String)
        TableName = pTableName
    End Sub

    Public Function BuildInsertCommand() As String
        Dim myFieldClause As String = ""
        Dim myValueClause As String = ""
        If colFields.Count > 0 Then
            Dim i As Integer
            ' Collection indexes start at 1.
            For i = 1 To colFields.Count
                If i = 1 Then
                    myFieldClause = colFields(i)
                    myValueClause = colValues(i)
                Else
                    myFieldClause = myFieldClause & ", " & colFields(i)
                    myValueClause = myValueClause & ", " & colValues(i)
                End If
            Next
        End If
        ' With no fields this still yields "INSERT INTO T () VALUES ()".
        BuildInsertCommand = "INSERT INTO " & TableName & " (" & myFieldClause & ") VALUES (" & myValueClause & ")"
    End Function

    Public Function BuildUpdateCommand(ByVal sWhere As String, Optional ByVal bAddUpdated As Boolean = True) As String
        Dim myUpdateClause As String = ""
        Dim mySetClause As String = ""
        ' With no fields the result is an empty string, and no Updated column is added.
        If colFields.Count > 0 Then
            Dim i As Integer
            For i = 1 To colFields.Count
                If i = 1 Then
                    mySetClause = colFields(i) & " = " & colValues(i)
                Else
                    mySetClause = mySetClause & ", " & colFields(i) & " = " & colValues(i)
                End If
            Next
            If bAddUpdated Then mySetClause = mySetClause & ", Updated = " & SQLDate(Now, True)
            myUpdateClause = "UPDATE " & TableName & " SET " & mySetClause & " WHERE (" & sWhere & ")"
        End If
        BuildUpdateCommand = myUpdateClause
    End Function

    Public Function ExecuteAppend(ByVal myConn As SqlConnection, ByVal IDField As String) As Integer
        Dim myCmd As SqlCommand
        Try
            Dim mySQL As String = BuildInsertCommand()
            ' The OUTPUT clause goes just after the field list's closing parenthesis, so "INSERT
            ' INTO T (A) VALUES (1)" becomes "INSERT INTO T (A) OUTPUT INSERTED.ID VALUES (1)",
            ' and ExecuteScalar returns that column of the new row.
            mySQL = mySQL.Insert(mySQL.IndexOf(") VALUES (") + 1, " OUTPUT INSERTED." & IDField)
            myCmd = New SqlCommand(mySQL, myConn)
            ExecuteAppend = myCmd.ExecuteScalar()
        Catch ex As Exception
            ' After the error is logged, the function returns 0.
            errorLog.WriteToErrLog(ex, "clsColumnList ExecuteAppend", eErrorLevel.High)
        End Try
        Return ExecuteAppend
    End Function

    Public Function ExecuteUpdate(ByVal myConn As SqlConnection, ByVal sWhere As String, Optional ByVal bAddUpdated As Boolean = True) As Integer
        Try
            Dim mySQL As String = BuildUpdateCommand(sWhere, bAddUpdated)
            Dim myCmd As SqlCommand = New SqlCommand(mySQL, myConn)
            ' This returns the rows affected, or 0 if an error was logged.
            ExecuteUpdate = myCmd.ExecuteNonQuery()
        Catch ex As Exception
            errorLog.WriteToErrLog(ex, "clsColumnList ExecuteUpdate", eErrorLevel.High)
        End Try
    End Function

End Class

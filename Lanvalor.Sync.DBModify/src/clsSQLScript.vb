' Splits a SQL script into batches at lines holding only GO, and runs single command texts over a
' connection given through sqlConn. The two methods share no state, so a caller splits a script
' first and then passes each chunk to ExecuteScript. ExecuteNonQuery needs that connection to be
' open already. Failures are not thrown: both methods write to the event log and to SyncLog, with
' the SQL cut to its first 100 characters.
Imports System.IO
Imports System.Data.SqlClient, System.Text
Imports Lanvalor.QC
Imports Lanvalor.QC.Common

Public Class clsSQLScript
    Private cnn As SqlClient.SqlConnection

    Public Property sqlConn() As SqlClient.SqlConnection
        Get
            Return cnn
        End Get
        Set(ByVal value As SqlClient.SqlConnection)
            cnn = value
        End Set
    End Property 'sqlConn

    Public Function BreakIntoChunks(ByVal sql As String) As List(Of String)
        Dim sqlCmdList As New List(Of String)
        Try
            ' Trimming these characters from both ends lets a line like " go; " count as a
            ' separator, and lets chunks of only whitespace or semicolons be dropped.
            Dim terminators() As Char = {";"c, " "c, ControlChars.Tab, ControlChars.Lf, ControlChars.Cr}
            Dim script As New StringBuilder()
            Using streader As New StringReader(sql)
                Dim line As String = streader.ReadLine()
                Do While Not line Is Nothing
                    ' Example: the lines "CREATE TABLE t(a int)", "Go;" and "SELECT 1" give two
                    ' chunks, and the separator line goes into neither.
                    If line.Trim(terminators).Equals("GO", StringComparison.CurrentCultureIgnoreCase) Then
                        Dim sqlCmd As String = script.ToString()
                        ' A leading GO or two GO lines in a row add no empty chunk.
                        If sqlCmd.Trim(terminators).Length > 0 Then sqlCmdList.Add(sqlCmd)
                        script = New StringBuilder()
                    Else
                        script.AppendLine(line)
                    End If

                    line = streader.ReadLine()
                Loop

                Dim remaining As String = script.ToString()
                ' Text after the last GO, or the whole script when it has no GO, becomes the final
                ' chunk.
                If remaining.Trim(terminators).Length > 0 Then sqlCmdList.Add(remaining)
            End Using
        Catch ex As Exception
            If sql.Length > 100 Then
                SystemGlobals.ErrLog.WriteToEventLog("ERROR in clsSQLScript BreakIntoChunks:" & vbCrLf & ex.Message & vbCrLf & "SQL: " & sql.Substring(0, 100), EventLogEntryType.Error)
                SyncLog.SaveErrorLogEntry(ex, "clsSQLScript BreakIntoChunks", eErrorLevel.Error, "SQL: " & sql.Substring(0, 100), False, 0)
            Else
                SystemGlobals.ErrLog.WriteToEventLog("ERROR in clsSQLScript BreakIntoChunks:" & vbCrLf & ex.Message & vbCrLf & "SQL: " & sql, EventLogEntryType.Error)
                SyncLog.SaveErrorLogEntry(ex, "clsSQLScript BreakIntoChunks", eErrorLevel.Error, "SQL: " & sql, False, 0)
            End If
        End Try

        Return sqlCmdList
    End Function 'BreakIntoChunks

    Public Function ExecuteScript(ByVal cmdString As String) As Boolean
        Dim cmd As New SqlCommand
        cmd.Connection = cnn
        cmd.CommandType = CommandType.Text
        ' The timeout is in seconds, so 65534 is about 18.2 hours.
        cmd.CommandTimeout = 65534

        Try
            cmd.CommandText = cmdString
            ' Any exception leads to a False result after logging.
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            If cmdString.Length > 100 Then
                SystemGlobals.ErrLog.WriteToEventLog("ERROR in clsSQLScript ExecuteScript:" & vbCrLf & ex.Message & vbCrLf & "Command: " & cmdString.Substring(0, 100), EventLogEntryType.Error)
                SyncLog.SaveErrorLogEntry(ex, "clsSQLScript ExecuteScript", eErrorLevel.Error, "Command: " & cmdString.Substring(0, 100), True, 0)
            Else
                SystemGlobals.ErrLog.WriteToEventLog("ERROR in clsSQLScript ExecuteScript:" & vbCrLf & ex.Message & vbCrLf & "Command: " & cmdString, EventLogEntryType.Error)
                SyncLog.SaveErrorLogEntry(ex, "clsSQLScript ExecuteScript", eErrorLevel.Error, "Command: " & cmdString, True, 0)
            End If
            Return False
        End Try
    End Function 'ExecuteScript
End Class

' Writes sync log entries to the database through stored procedures and reads them back by date.
' SaveErrorLogEntry turns exceptions, their inner exceptions and stack traces into error entries.
' The connection comes lazily from SystemGlobals.myDb, and if writing an entry fails the exception
' goes to SystemGlobals.ErrLog instead. Constructing an instance points its clsErrorLog at
' ErrorLog.log in the application folder and clears that file.
Imports System.Data.SqlClient

Public Class clsSyncLog
    ''' <summary>
    ''' Same lazy connection as clsSyncConfig.cnn: taken from SystemGlobals.myDb when unset and
    ''' opened if closed.
    ''' </summary>
    Public Property cnn As SqlConnection
        Get
            If cnnValue Is Nothing Then
                If Not SystemGlobals.myDb Is Nothing Then
                    cnnValue = SystemGlobals.myDb.cnn
                End If
            End If
            If Not cnnValue Is Nothing AndAlso cnnValue.State = ConnectionState.Closed Then cnnValue.Open()
            Return cnnValue
        End Get
        Set(value As SqlConnection)
            cnnValue = value
        End Set
    End Property
    Private cnnValue As SqlConnection
    Public strErrorLog As String
    Public ErrorLog As clsErrorLog

    Public Sub New()
        ErrorLog = New clsErrorLog
        ' Clear the error log
        ErrorLog.strErrorLog = My.Application.Info.DirectoryPath & "\ErrorLog.log"
        ErrorLog.Clear()
    End Sub
    Public Sub SaveLogEntry(LogType As String, LogDescription As String)
        Try
            Dim cmd As SqlCommand = New SqlCommand
            cmd.Connection = cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SYNC_Log_Save"
            cmd.Parameters.AddWithValue("@LogType", LogType)
            cmd.Parameters.AddWithValue("@LogDescription", LogDescription)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            ' Falls back to the separate ErrLog rather than SaveErrorLogEntry, because that method
            ' calls back into this one and a failing database would recurse without end.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsSyncLog SaveLogEntry", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Returns Nothing when the query fails.
    ''' </summary>
    Public Function GetLog(DateFrom As DateTime) As DataTable
        Dim Result As DataTable = Nothing
        Try
            Dim cmd As SqlCommand = New SqlCommand
            cmd.Connection = cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SYNC_Log_View"
            cmd.Parameters.AddWithValue("@DateFrom", DateFrom)
            Result = OpenDataTable(cmd)
        Catch ex As Exception
            SaveErrorLogEntry(ex, "clsSynclog GetLog", eErrorLevel.Medium)
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Builds one line per row as "&lt;Logged&gt;,  &lt;Description&gt;"; when GetLog returned
    ''' Nothing the loop throws and Nothing is returned as well.
    ''' </summary>
    Public Function GetLogString(DateFrom As DateTime) As System.Text.StringBuilder
        Dim Result As System.Text.StringBuilder = Nothing
        Try
            Dim dt As DataTable = GetLog(DateFrom)
            Dim dr As DataRow
            Dim sb As New System.Text.StringBuilder
            For Each dr In dt.Rows
                sb.AppendLine(dr("Logged") & ",  " & dr("Description"))
            Next
            Result = sb
        Catch ex As Exception
            SaveErrorLogEntry(ex, "clsSynclog GetLogString", eErrorLevel.Medium)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Any failure reads as False.
    ''' </summary>
    Private Function SyncLogExists() As Boolean
        Try
            Dim cmd As SqlCommand = New SqlCommand
            cmd.Connection = cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SYNC_SyncLogExists"
            Dim obj = cmd.ExecuteScalar
            If IsNull(obj) Then Return False
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Logs inner exceptions first, recursing while innerDepth is below 5, so one call writes up to
    ''' six entries, deepest first; any failure here is swallowed so logging never throws to the
    ''' caller.
    ''' </summary>
    Public Sub SaveErrorLogEntry(err As Exception, sSource As String, Optional iSeverity As eErrorLevel = eErrorLevel.Medium, Optional sMessage As String = "", Optional blnSuppressMsg As Boolean = False, Optional innerDepth As Integer = 0)
        Try
            If err IsNot Nothing AndAlso err.InnerException IsNot Nothing AndAlso innerDepth < 5 Then
                SaveErrorLogEntry(err.InnerException, sSource, iSeverity, sMessage, blnSuppressMsg, innerDepth + 1)
            End If


            Dim stackTrace As String = If(err IsNot Nothing, err.StackTrace, "") & Chr(13) & Chr(10)
            stackTrace &= "*** ERROR LOGGED ***" & Chr(13) & Chr(10)
            ' Skipping one frame leaves out this method, so the trace starts at the caller and is
            ' appended after the exception's own trace.
            stackTrace &= (New System.Diagnostics.StackTrace(1, True)).ToString()
            Dim Description As String

            ' With no exception, only sMessage is logged, without any stack trace.
            If err Is Nothing Then
                Description = sMessage
            Else
                Description = err.Message & IIf(sMessage <> "", " " & sMessage, "")
                Description &= vbCrLf & ZeroLenToNull(stackTrace)
            End If

            SaveLogEntry("E", Description)
        Catch ex As Exception
        End Try
    End Sub

End Class

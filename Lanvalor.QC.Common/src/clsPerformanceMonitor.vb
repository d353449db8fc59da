' Times application actions and writes each one to a single sink chosen at construction: a CSV
' file in the application directory, the event log through clsErrorLog, or the UP_PerformanceLog
' stored procedure. ResetStartTime marks a start point. The name-based LogEvent overloads measure
' from that point to now, write the record, and reset, so successive calls time back-to-back
' intervals. Event-log lines are buffered until a call marked complete writes them as one entry.
' Errors are logged and not rethrown.
Imports System
Imports System.Text
Imports System.IO


Public Class clsPerformanceMonitor

    Public Enum eLogTo
        CSV = 1
        EventLog = 2
        Database = 3
        ''' <summary>
        ''' txtFile has the same value as CSV, so it takes the CSV branches everywhere.
        ''' </summary>
        txtFile = CSV
    End Enum

    Private LogTo As eLogTo
    Private CSVFile As String 'filename, with file path, if logging to CSV
    Private EventLog As clsErrorLog
    Private EventLogBuilder As StringBuilder
    ''' <summary>
    ''' Holds Date.MinValue until ResetStartTime runs. A LogEvent before that measures from
    ''' MinValue, and the database then receives a null start time.
    ''' </summary>
    Private StartTime As Date 'start time to accumulate actions together into a single StartStimeEvent date start time 

    Public Sub New(ByVal pLogTo As eLogTo)
        Try
            LogTo = pLogTo
            Select Case LogTo
                Case eLogTo.CSV
                    CSVFile = My.Application.Info.DirectoryPath & "\PerformanceMonitor.csv"
                    ' The CSV file is deleted each time a CSV monitor is created, so each instance
                    ' starts a fresh file.
                    ClearLog()
                Case eLogTo.EventLog
                    EventLog = New clsErrorLog
                    EventLog.SetupEventLog("GLPerformance") 'This will be the category logged against - see EventID and Category in Event Viewer Logs, under lanvalor
                    EventLogBuilder = New StringBuilder
            End Select
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsPerformanceMonitor New", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub

    Public Sub ClearLog()
        Try
            ' Delete errors, such as a locked file, are ignored. For non-CSV monitors CSVFile is
            ' Nothing, and the resulting exception is ignored too.
            File.Delete(CSVFile)
        Catch ex As Exception

        End Try
    End Sub

    Public Sub ResetStartTime()
        StartTime = Date.Now()
    End Sub

    ''' <summary>
    ''' Uses the event's own start time, with the end computed as start plus duration, and logs 0
    ''' records and size. It still resets StartTime for the name-based overloads.
    ''' </summary>
    Public Sub LogEvent(ByVal e As PerformanceEvent)
        'Time passed in
        Try
            Select Case LogTo
                Case eLogTo.CSV
                    WriteToCSV(e.Name, e.StartTime, e.StartTime + e.Duration, 0, 0)
                Case eLogTo.EventLog
                    WriteToEventLog(e.Name, e.StartTime, e.StartTime + e.Duration, 0, 0, e.IsComplete)
                Case eLogTo.Database
                    WriteToDatabase(e.Name, e.StartTime, e.StartTime + e.Duration, 0, 0)
            End Select
            'Reset the starting point ready for the next event
            ResetStartTime()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsPerformanceMonitor LogEvent", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' blnComplete defaults to True, so each call writes to the event log at once unless False is
    ''' passed to keep buffering. The CSV and database sinks ignore it.
    ''' </summary>
    Public Sub LogEvent(ByVal pAction As String, Optional ByVal blnComplete As Boolean = True)
        'This assumes that the start time was previously stored when ResetStartTime() was run, and the current time is the end point
        Try
            Select Case LogTo
                Case eLogTo.CSV
                    WriteToCSV(pAction, StartTime, Date.Now, 0, 0)
                Case eLogTo.EventLog
                    WriteToEventLog(pAction, StartTime, Date.Now, 0, 0, blnComplete)
                Case eLogTo.Database
                    WriteToDatabase(pAction, StartTime, Date.Now, 0, 0)
            End Select
            'Reset the starting point ready for the next event
            ResetStartTime()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsPerformanceMonitor LogEvent", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub


    Public Sub LogEvent(ByVal pAction As String, ByVal pRecordsAffected As Integer, ByVal pDataSize As Integer, Optional ByVal blnComplete As Boolean = True)
        'This assumes that the start time was previously stored when ResetStartTime() was run, and the current time is the end point
        Try
            Select Case LogTo
                Case eLogTo.CSV
                    WriteToCSV(pAction, StartTime, Date.Now, pRecordsAffected, pDataSize)
                Case eLogTo.EventLog
                    WriteToEventLog(pAction, StartTime, Date.Now, pRecordsAffected, pDataSize, blnComplete)
                Case eLogTo.Database
                    WriteToDatabase(pAction, StartTime, Date.Now, pRecordsAffected, pDataSize)
            End Select
            'Reset the starting point ready for the next event
            ResetStartTime()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsPerformanceMonitor LogEvent", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub

    Private Sub WriteToDatabase(ByVal pAction As String, ByVal pStartTime As DateTime, ByVal pEndTime As DateTime, ByVal pRecordsAffected As Integer, ByVal pDataSize As Integer)
        Try
            Dim cmd As SqlClient.SqlCommand = _
                        New SqlClient.SqlCommand With {.Connection = myDb.cnn, _
                                                       .CommandType = CommandType.StoredProcedure, _
                                                       .CommandText = "UP_PerformanceLog"}

            cmd.Parameters.AddWithValue("@Action", pAction)
            ' Both IIf branches are evaluated. The test is true only for the default Date, so an
            ' unreset start is sent as DBNull.
            cmd.Parameters.AddWithValue("@StartTime", IIf(pStartTime = Nothing, DBNull.Value, pStartTime))
            cmd.Parameters.AddWithValue("@EndTime", pEndTime)
            cmd.Parameters.AddWithValue("@RecordsAffected", pRecordsAffected)
            cmd.Parameters.AddWithValue("@DataSize", pDataSize)

            ' Runs on the shared myDb.cnn connection, which must already be open.
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsPerformanceMonitor WriteToDatabase", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub

    Private Sub WriteToCSV(ByVal pAction As String, ByVal pStartTime As DateTime, ByVal pEndTime As DateTime, ByVal pRecordsAffected As Integer, ByVal pDataSize As Integer)
        Try
            ' Opens the file in append mode for each line. Columns are action, start, end, whole
            ' seconds, records and size. Dates use the current culture's format. DateDiff counts
            ' second boundaries crossed, so 10:00:00.9 to 10:00:05.1 gives 5.
            Dim sw As New StreamWriter(CSVFile, True)
            sw.WriteLine(pAction & "," & pStartTime & "," & pEndTime & "," & DateDiff(DateInterval.Second, pStartTime, pEndTime) & "," & pRecordsAffected & "," & pDataSize)
            sw.Close()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsPerformanceMonitor WriteToCSV", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub

    Private Sub WriteToEventLog(ByVal pAction As String, ByVal pStartTime As DateTime, ByVal pEndTime As DateTime, ByVal pRecordsAffected As Integer, ByVal pDataSize As Integer, ByVal pCommit As Boolean)
        Try
            ' Produces lines such as "end: Load, 3secs, 120 records, 45KB". The records and size
            ' parts are left out when they are 0.
            Dim s As String = pEndTime & ": " & pAction & ", " & DateDiff(DateInterval.Second, pStartTime, pEndTime) & "secs"
            If pRecordsAffected > 0 Then s &= ", " & pRecordsAffected & " records"
            If pDataSize > 0 Then s &= ", " & pDataSize & "KB"

            EventLogBuilder.AppendLine(s)

            ' When pCommit is True, the whole buffer is written as one Information entry and
            ' replaced with an empty one. Otherwise the line waits for a later committing call.
            If pCommit Then
                EventLog.WriteToEventLog(EventLogBuilder.ToString, EventLogEntryType.Information)
                EventLogBuilder = New StringBuilder
            End If


        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsPerformanceMonitor WriteToEventLog", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub



End Class

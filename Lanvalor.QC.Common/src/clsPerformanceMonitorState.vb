''' <summary>
''' Turns performance monitoring on or off. SetState creates a CSV-logging monitor in myPerformance
''' or clears it, then saves the flag under the PerformanceMonitor setting, which IsEnabled reads
''' back.
''' </summary>
Public Class clsPerformanceMonitorState

    Public Sub SetState(ByVal state As Boolean)

        Try
            If state Then
                myPerformance = New clsPerformanceMonitor(clsPerformanceMonitor.eLogTo.CSV)
            Else
                myPerformance = Nothing
            End If

            ' This runs only if the monitor was built, so a failed switch-on is not recorded.
            SaveState(state)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsPerformanceMonitorState SetState", eErrorLevel.Low, "", False, 0)
        End Try

    End Sub

    Private Sub SaveState(ByVal state As String)

        Try
            Dim sw As New clsSyncConfig
            sw.SaveConfigSetting("PerformanceMonitor", state)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsPerformanceMonitorState SaveState", eErrorLevel.Low, "", False, 0)
        End Try

    End Sub

    Public Function IsEnabled()

        Try
            Dim cLoad = New clsSyncConfig()
            Dim result = cLoad.GetConfigSetting("PerformanceMonitor")
            ' A setting that CBool cannot convert lands in the catch and gives False.
            Return CBool(result)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsPerformanceMonitorState IsEnabled", eErrorLevel.Low, "", False, 0)
            Return False
        End Try

    End Function

End Class

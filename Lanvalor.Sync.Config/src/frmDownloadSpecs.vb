' Downloads offline specification PDFs from the sync service, or packs the ones already downloaded
' into zip archives, while the form stays responsive. The buttons record which job to run in
' WorkerProcess and start the shared BackgroundWorker; DoWork opens the database and dispatches to
' DownloadSpecs or PackageSpecs. Both append to ProcessLog and send its full text with each
' progress report, so the log box is replaced, not appended to. The storage mode and spec folder
' read on Load must be set before either job runs, and the package folder must be chosen before
' packaging starts.
Imports C1.C1Zip
Imports System.ComponentModel
Imports System.IO
Imports System.ServiceModel
Imports System.Text
Imports Lanvalor.QC.Common
Imports Lanvalor.Sync.Common

Public Class frmDownloadSpecs
    ''' <summary>
    ''' Set on the UI thread before RunWorkerAsync and read in DoWork, so it must be assigned first.
    ''' </summary>
    Private WorkerProcess As eProcess
    Private ProcessLog As StringBuilder
    ''' <summary>
    ''' Compared with eSpecStorageMode.None to skip downloading, and passed to the download-list
    ''' procedure to filter specs.
    ''' </summary>
    Private intSpecStorageMode As Integer
    Private strSpecLocation As String
    ''' <summary>
    ''' Filled only from the folder dialog in btnPackage_Click and read by PackageSpecs when it
    ''' builds archive paths.
    ''' </summary>
    Private strPackageLocation As String

    Private Enum eProcess
        Download = 1
        Package = 2
    End Enum

    Private Sub frmDownloadSpecs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        intSpecStorageMode = NullToZero(SyncConfig.GetConfigSetting("Sync_SpecStorage", myReg))
        strSpecLocation = SyncConfig.GetConfigSetting("Sync_SpecLocation", myReg)
        ' The trailing separator is required because file names are appended directly to this path
        ' and the relative path is cut at its length.
        If Not strSpecLocation.EndsWith(IO.Path.DirectorySeparatorChar) Then strSpecLocation &= IO.Path.DirectorySeparatorChar
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnDownload_Click(sender As Object, e As EventArgs) Handles btnDownload.Click
        ' RunWorkerAsync throws if the worker is already running, so a second click is ignored.
        If bwProcess.IsBusy Then Exit Sub
        Hourglass(True)
        WorkerProcess = eProcess.Download
        bwProcess.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' The hourglass is cleared here on cancel; after a successful start it is cleared in
    ''' RunWorkerCompleted.
    ''' </summary>
    Private Sub btnPackage_Click(sender As Object, e As EventArgs) Handles btnPackage.Click
        Try
            Hourglass(True)
            Dim fbdLogs As New FolderBrowserDialog
            fbdLogs.Description = "Select location to package specs..."
            fbdLogs.SelectedPath = strSpecLocation
            If fbdLogs.ShowDialog = DialogResult.OK Then
                strPackageLocation = fbdLogs.SelectedPath
            Else
                Hourglass(False)
                Exit Sub
            End If
            fbdLogs = Nothing

            WorkerProcess = eProcess.Package
            bwProcess.RunWorkerAsync()
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "frmDownloadSpecs btnPackage_Click", eErrorLevel.ErrorMessage)
        End Try
    End Sub

    Private Sub bwProcess_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwProcess.DoWork
        ' This runs on the worker thread. ProcessLog is rebuilt for each run and a copy of its
        ' text is passed to ProgressChanged on the UI thread.
        myDb.OpenConnection(True)
        ProcessLog = New StringBuilder
        Select Case WorkerProcess
            Case eProcess.Download
                DownloadSpecs()
            Case eProcess.Package
                PackageSpecs()
        End Select
    End Sub

    ''' <summary>
    ''' Runs on the UI thread; UserState carries the whole log so far, so the text box is
    ''' overwritten each time.
    ''' </summary>
    Private Sub bwProcess_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bwProcess.ProgressChanged
        pbar.Value = e.ProgressPercentage
        pbar.Refresh()
        txtLog.Text = CStr(e.UserState)
        txtLog.Refresh()
    End Sub

    ''' <summary>
    ''' Gets the download list for the storage mode and visits each row. Rows with status Download
    ''' are always fetched; Modified rows are fetched when they have no LastUpdate or the server's
    ''' date is later. Each fetched spec is decompressed and written as Assessment_&lt;ID&gt;.pdf,
    ''' and the path is recorded. Rows that are not fetched still have their existing SpecReportFile
    ''' recorded. Errors are logged, not rethrown, so RunWorkerCompleted reports success.
    ''' </summary>
    Private Sub DownloadSpecs()
        Dim clsClient As New clsSyncClient
        Try
            Dim strServiceURL As String = SyncConfig.GetConfigSetting("Sync_ServiceURL", myReg) & ""
            ProcessLog.AppendLine("Connecting to service: " & strServiceURL)
            If clsClient.PingServer(strServiceURL) Then
                ' When storage is off, the method leaves after the ping, and Finally still reports
                ' 100 percent.
                If intSpecStorageMode = eSpecStorageMode.None Then Exit Sub

                ProcessLog.AppendLine("Connected to service. Spec download started...")
                Dim myCmd As New SqlClient.SqlCommand
                myCmd.Connection = myDb.cnn
                myCmd.CommandType = CommandType.StoredProcedure
                myCmd.CommandText = "SYNC_OfflineSpec_DownloadList"
                myCmd.Parameters.AddWithValue("@SpecStorageMode", intSpecStorageMode)
                Dim dtSpecs As DataTable = OpenDataTable(myCmd)
                If dtSpecs Is Nothing Then Exit Sub

                ProcessLog.AppendLine(dtSpecs.Rows.Count & " specs to download")
                Dim intRowsDone As Integer = 0
                bwProcess.ReportProgress(0, ProcessLog.ToString)

                ' The command and its two parameters are built once and reused for every row; only
                ' the values change.
                Dim cmdUpdate As New SqlClient.SqlCommand
                With cmdUpdate
                    .Connection = myDb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "SYNC_OfflineSpec_FileDownloaded"
                    With .Parameters
                        .Add("@AssessmentGUID", SqlDbType.UniqueIdentifier)
                        .Add("@SpecReportFile", SqlDbType.NVarChar)
                    End With
                End With

                ' Mtom_Encoding names the endpoint configuration the client uses, with the URL
                ' from settings.
                Dim client As New LanvalorWcfService.SyncServiceClient("Mtom_Encoding", strServiceURL)
                Try
                With client
                    For Each rowSpec As DataRow In dtSpecs.Rows
                        Dim bDownload As Boolean = False
                        Select Case rowSpec("Status")
                            Case eRecordStatus.Download
                                bDownload = True
                            Case eRecordStatus.Modified
                                If IsNull(rowSpec("LastUpdate")) Then
                                    bDownload = True
                                ElseIf client.GetAssessmentLastUpdate(rowSpec("AssessmentGUID")) > rowSpec("LastUpdate") Then
                                    bDownload = True
                                End If
                        End Select

                        If bDownload Then
                            Dim bytSpec() As Byte = Nothing
                            Dim intLength As Integer
                            ' intLength is filled by the service call and passed to
                            ' DecompressImage together with the compressed bytes.
                            bytSpec = .DownloadSpecification(rowSpec("AssessmentGUID"), intLength)
                            If Not bytSpec Is Nothing Then
                                Dim decompImage() As Byte = clsClient.DecompressImage(bytSpec, intLength)
                                Dim strSpecFile As String = strSpecLocation & "Assessment_" & rowSpec("AssessmentID") & ".pdf"
                                ' FileMode.Create replaces any older copy of the same assessment's
                                ' file.
                                Dim oWriter As New System.IO.FileStream(strSpecFile, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                                oWriter.Write(decompImage, 0, decompImage.Length)
                                oWriter.Close()

                                ' The path is recorded in the database only once the file is on
                                ' disk.
                                If File.Exists(strSpecFile) Then
                                    With cmdUpdate
                                        .Parameters("@AssessmentGUID").Value = rowSpec("AssessmentGUID")
                                        .Parameters("@SpecReportFile").Value = strSpecFile
                                        .ExecuteNonQuery()
                                    End With
                                End If

                                If decompImage.Length > 0 Then
                                    ' Sizes are in kilobytes rounded by CInt; 1536 bytes gives
                                    ' 1.5, which rounds to 2.
                                    ProcessLog.AppendLine("Assessment ID " & rowSpec("AssessmentID") & ": Spec downloaded (Size: " & CInt(decompImage.Length / 1024) & "KB, Compressed: " & CInt(bytSpec.Length / 1024) & "KB)")
                                End If
                            Else
                                ProcessLog.AppendLine("Assessment ID " & rowSpec("AssessmentID") & ": Spec unable to download")
                            End If
                        Else
                            With cmdUpdate
                                .Parameters("@AssessmentGUID").Value = rowSpec("AssessmentGUID")
                                .Parameters("@SpecReportFile").Value = rowSpec("SpecReportFile")
                                .ExecuteNonQuery()
                            End With
                            ProcessLog.AppendLine("Assessment ID " & rowSpec("AssessmentID") & ": No change")
                        End If
                        intRowsDone = intRowsDone + 1
                        ' Percentage of rows done; 3 of 8 gives 37.5, which converts to 38.
                        bwProcess.ReportProgress((intRowsDone / dtSpecs.Rows.Count) * 100, ProcessLog.ToString)
                    Next
                End With
                Finally
                    ' Closing a faulted WCF channel throws, so a faulted client is aborted
                    ' instead.
                    If client.State = CommunicationState.Faulted Then
                        client.Abort()
                    Else
                        client.Close()
                    End If
                End Try
                ProcessLog.AppendLine("Spec download complete!")
            Else
                ProcessLog.AppendLine("ERROR: Unable to ping sync service")
            End If
        Catch ex As Exception
            ProcessLog.AppendLine("ERROR: " & ex.Message & " in " & ex.StackTrace)
            SyncLog.SaveErrorLogEntry(ex, "frmDownloadSpecs DownloadSpecs", eErrorLevel.ErrorMessage, True)
        Finally
            ' Runs on success, early exit and error alike, so the bar always ends at 100 and the
            ' final log is shown.
            bwProcess.ReportProgress(100, ProcessLog.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Packs spec files into one zip per business group, named Specs_&lt;date&gt;_&lt;group&gt;.zip
    ''' in the chosen folder. Each archive also gets an XML DataSet of its rows, holding the GUID,
    ''' the path relative to the spec folder, the status and the update time. The archive is
    ''' reopened and closed for every row. Errors are logged, not rethrown.
    ''' </summary>
    Private Sub PackageSpecs()
        Try
            bwProcess.ReportProgress(0, ProcessLog.ToString)

            ProcessLog.AppendLine("Get specs to package...")
            Dim cmdDownload As SqlClient.SqlCommand = New clsOfflineSpec(1).GetSpecStockCodeStatusCommand
            Dim dtSpecs As DataTable = OpenDataTable(cmdDownload)
            ' With no table, the method leaves before any archive is touched; Finally still
            ' reports 100 percent.
            If dtSpecs Is Nothing Then Exit Sub

            Dim dtUpdate As New DataTable("SYNC_OfflineSpec")
            dtUpdate.Columns.Add(New DataColumn("AssessmentGUID", GetType(Guid)))
            dtUpdate.Columns.Add(New DataColumn("SpecReportFile", GetType(String)))
            dtUpdate.Columns.Add(New DataColumn("Status", GetType(Integer)))
            dtUpdate.Columns.Add(New DataColumn("LastUpdate", GetType(DateTime)))
            ' Year followed by two-digit month and day, because Format pads month 3 to 03.
            Dim strStockCodeDate As String = Date.Today.Year & Format(Date.Today.Month, "00") & Format(Date.Today.Day, "00")

            Dim dsUpdate As New DataSet
            dsUpdate.Tables.Add(dtUpdate)

            Dim strBusinessGroup As String = ""
            Dim intRowsPackaged As Integer = 0
            Dim zip As New C1ZipFile

            ProcessLog.AppendLine(dtSpecs.Rows.Count & " specs to package...")
            For Each rowSpec As DataRow In dtSpecs.Rows
                ' Rows without a stored file are skipped and not counted in intRowsPackaged, so
                ' the bar may stop short of 100 until Finally.
                If IsNull(rowSpec("SpecReportFile")) Then Continue For
                Dim bNewZip As Boolean = False

                ' A new archive starts when the group name differs from the previous row's. A
                ' blank group starts the Unknown archive only when no group has been seen yet;
                ' later blank rows join the current group's archive.
                If ConvString(rowSpec("BusinessGroup")).Length > 0 Then
                    If rowSpec("BusinessGroup") <> strBusinessGroup Then
                        bNewZip = True
                        strBusinessGroup = rowSpec("BusinessGroup")
                    End If
                Else
                    If "" = strBusinessGroup Then
                        bNewZip = True
                        strBusinessGroup = "Unknown"
                    End If
                End If

                Dim strZipFile As String = strPackageLocation & "\Specs_" & strStockCodeDate & "_" & strBusinessGroup & ".zip"
                If bNewZip Then
                    ' The XML table is cleared so each archive lists only its own group's rows.
                    If dtUpdate.Rows.Count > 0 Then dtUpdate.Clear()
                    dsUpdate.DataSetName = "OfflineSpec_" & strBusinessGroup & "_" & strStockCodeDate
                    ' An archive left from an earlier run for the same date and group is deleted,
                    ' then created fresh.
                    If File.Exists(strZipFile) Then File.Delete(strZipFile)
                    GC.Collect()
                    ProcessLog.AppendLine("Creating file: " & strZipFile)
                    zip = New C1ZipFile(strZipFile, True)
                Else
                    ' The archive was closed after the previous row, so it must be reopened before
                    ' adding to it.
                    zip.Open(strZipFile)
                End If
                zip.Entries.Add(rowSpec("SpecReportFile"))

                Dim rowUpdate As DataRow = dtUpdate.NewRow
                rowUpdate("AssessmentGUID") = rowSpec("AssessmentGUID")
                ' Cuts the spec folder prefix, so C:\Specs\Assessment_42.pdf with folder C:\Specs\
                ' is stored as Assessment_42.pdf. This needs the trailing separator added on Load.
                rowUpdate("SpecReportFile") = rowSpec("SpecReportFile").ToString.Substring(strSpecLocation.Length)
                rowUpdate("Status") = rowSpec("Status")
                rowUpdate("LastUpdate") = rowSpec("Updated")
                dtUpdate.Rows.Add(rowUpdate)
                dtUpdate.AcceptChanges()

                ' The XML is rewritten and added again after every row, so the copy in the archive
                ' holds all of the current group's rows so far.
                Dim strUpdateXML As String = strSpecLocation & "\Specs_" & strStockCodeDate & "_" & strBusinessGroup & ".xml"
                dsUpdate.WriteXml(strUpdateXML)
                zip.Entries.Add(strUpdateXML)
                zip.Close()

                intRowsPackaged = intRowsPackaged + 1
                ' True only when the count is a multiple of 100: 200/100 equals its ceiling, but
                ' 250/100 does not.
                If intRowsPackaged / 100 = Math.Ceiling(intRowsPackaged / 100) Then
                    ProcessLog.AppendLine(intRowsPackaged & " specs packaged...")
                End If
                bwProcess.ReportProgress((intRowsPackaged / dtSpecs.Rows.Count) * 100, ProcessLog.ToString)
            Next

            ProcessLog.AppendLine("Spec packging complete! " & intRowsPackaged & " specs packaged")
        Catch ex As Exception
            ProcessLog.AppendLine("ERROR: " & ex.Message & " in " & ex.StackTrace)
            SyncLog.SaveErrorLogEntry(ex, "frmDownloadSpecs PackageSpecs", eErrorLevel.ErrorMessage, True)
        Finally
            bwProcess.ReportProgress(100, ProcessLog.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' e.Error is set only for exceptions that escape DoWork, such as a failed connection. Failures
    ''' inside DownloadSpecs or PackageSpecs are caught there and appear only in the log.
    ''' </summary>
    Private Sub bwProcess_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwProcess.RunWorkerCompleted
        Hourglass(False)
        If e.Error IsNot Nothing Then
            SyncLog.SaveErrorLogEntry(e.Error, "frmDownloadSpecs bwProcess_DoWork", eErrorLevel.ErrorMessage)
            MessageBox.Show("ERROR: " & e.Error.Message, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Process completed", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

End Class

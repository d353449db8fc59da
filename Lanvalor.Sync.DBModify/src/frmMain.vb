' Runs one of three unattended jobs against the database on myDb's connection, shows progress in a
' bar, then closes itself. On load it opens the connection and, when blnAttachmentImport is set,
' asks the user for an .xml or .zip file. The chosen path goes into one of two fields, and which
' field is filled decides the job the background worker runs. With no import flag, the worker
' applies each .sql script found in the application folder instead. Each import job reads a
' DataSet from XML, checks its dataset name and first table name, then pushes rows through stored
' procedures. Errors are logged through SyncLog.
Option Explicit On

Imports Lanvalor.QC.Common
Imports System.IO
Imports System.Data.SqlClient
Imports C1.C1Zip

Public Class frmMain
    ''' <summary>
    ''' Path of the XML dataset to import. It is either picked directly in the dialog or set by
    ''' ImportSpecs to the first .xml entry extracted from the zip.
    ''' </summary>
    Private strAttachmentXML As String

    ''' <summary>
    ''' Path of the picked zip file; when it is filled, the worker runs ImportSpecs instead of
    ''' ImportAttachments.
    ''' </summary>
    Private strOfflineSpecFile As String

    Private Sub frmMain_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        txtServerName.Text = myDb.cnn.DataSource
        txtDatabaseName.Text = myDb.cnn.Database

        ' SyncLog must exist before the dialog branch and the worker, because both log through it.
        SyncLog = New clsSyncLog

        ' If the connection cannot be opened, the worker never starts and the form stays open with
        ' the progress label hidden.
        If myDb.OpenConnection(True) Then
            If blnAttachmentImport Then
                Dim openFileDial As New System.Windows.Forms.OpenFileDialog

                openFileDial.Filter = "Attachment datasets (*.xml;*.zip)|*.xml;*.zip"
                'set initial index of Filter 
                openFileDial.FilterIndex = 1
                If openFileDial.ShowDialog() = DialogResult.OK Then
                    ' The extension test ignores case, so "Specs.ZIP" is routed to the zip import;
                    ' any other name is treated as XML.
                    If openFileDial.FileName.ToLower.EndsWith(".zip") Then
                        Me.strOfflineSpecFile = openFileDial.FileName
                        SyncLog.SaveLogEntry("I", "Zip file selected to import: " & openFileDial.FileName)
                    Else
                        Me.strAttachmentXML = openFileDial.FileName
                        SyncLog.SaveLogEntry("I", "XML file selected to import: " & openFileDial.FileName)
                    End If

                Else
                    ' End stops the whole application here, so a cancelled dialog never reaches
                    ' the worker.
                    MessageBox.Show("Import cancelled!", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End
                End If
                openFileDial = Nothing
            End If
            bwUpdate.RunWorkerAsync()
        Else
            lblUpdate.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. An exception escaping any job is logged at Stop level; the
    ''' completed handler then still closes the form.
    ''' </summary>
    Private Sub bwUpdate_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwUpdate.DoWork
        Try
            SyncLog.SaveLogEntry("I", "Background worker started...")
            If blnAttachmentImport Then
                ' When no zip was picked the field is still Nothing, which VB compares equal to an
                ' empty string, so the XML import runs.
                If strOfflineSpecFile <> "" Then
                    SyncLog.SaveLogEntry("I", "Starting zip import process...")
                    ImportSpecs()
                Else
                    SyncLog.SaveLogEntry("I", "Starting XML import process...")
                    ImportAttachments()
                End If
            Else
                SyncLog.SaveLogEntry("I", "Starting DB update process...")
                RunUpdates()
            End If
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "frmMain bwUpdate_DoWork", eErrorLevel.Stop)
        End Try
    End Sub

    Private Sub bwUpdate_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bwUpdate.ProgressChanged
        pbar.Value = e.ProgressPercentage
        pbar.Refresh()
    End Sub

    ''' <summary>
    ''' Closing on completion makes the form a one-shot runner: whatever job ran, the window goes
    ''' away when it ends.
    ''' </summary>
    Private Sub bwUpdate_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwUpdate.RunWorkerCompleted
        Close()
    End Sub

    ''' <summary>
    ''' Runs each script file in the application folder in the order GetFiles returns them, then
    ''' renames each file to .bak so a later run no longer picks it up. A failing chunk is noted in
    ''' the log text, but execution goes on with the next chunk and the next file.
    ''' </summary>
    Public Function RunUpdates() As Boolean
        Try
            Dim classSQLScript As New clsSQLScript
            classSQLScript.sqlConn = myDb.cnn
            Dim msg As New System.Text.StringBuilder
            msg.AppendLine("Connected to: " & myDb.cnn.DataSource & "." & myDb.cnn.Database)
            msg.AppendLine("Running updates...")
            Dim DirectoryInfo As New DirectoryInfo(My.Application.Info.DirectoryPath)
            For Each f As FileInfo In DirectoryInfo.GetFiles()
                ' UCase makes the match ignore case, so both "a.sql" and "a.SQL" run; every other
                ' file is skipped.
                Select Case UCase(f.Extension)
                    Case ".SQL"
                        msg.AppendLine("Loading file " & f.Name)
                        Dim sr As StreamReader = f.OpenText
                        Dim arrFullScript As List(Of String)
                        ' The whole script is split into chunks by clsSQLScript, and each chunk
                        ' runs as its own command in list order.
                        arrFullScript = classSQLScript.BreakIntoChunks(sr.ReadToEnd)
                        sr.Close()
                        Dim step_no As Integer = 0
                        bwUpdate.ReportProgress(0)
                        For Each sqlStr As String In arrFullScript
                            step_no += 1
                            msg.AppendLine("Executing step " & step_no & " of " & arrFullScript.Count)
                            If Not classSQLScript.ExecuteScript(sqlStr) Then
                                msg.Append("ERROR executing step!")
                            End If
                            ' Progress is per file and restarts at 0 for each one. For step 3 of
                            ' 8, 3 / 8 * 100 = 37.5, which VB's implicit conversion rounds to 38.
                            bwUpdate.ReportProgress(step_no / arrFullScript.Count * 100)
                        Next
                        ' Drops the last four characters (".sql") and adds ".bak", so "Update.sql"
                        ' becomes "Update.bak".
                        Dim strBakFileName As String = f.Name.Remove(f.Name.Length - 4) & ".bak"
                        Try
                            ' An older .bak of the same name is deleted first, because
                            ' FileInfo.MoveTo fails when the target already exists.
                            If File.Exists(DirectoryInfo.FullName & "\" & strBakFileName) Then
                                File.Delete(DirectoryInfo.FullName & "\" & strBakFileName)
                            End If
                            f.MoveTo(DirectoryInfo.FullName & "\" & strBakFileName)
                        Catch ex As Exception
                            ErrLog.WriteToEventLog("ERROR in frmMain RunUpdates Rename file:" & vbCrLf & ex.Message, EventLogEntryType.Error)
                            ' A failed rename is only a warning. The script stays as .sql and
                            ' would run again on the next start.
                            SyncLog.SaveErrorLogEntry(ex, "frmMain RunUpdates Rename file", eErrorLevel.Warning, "", True)
                        End Try
                End Select
            Next
            msg.AppendLine("Updates completed!")
            ' The collected message is written as a single log entry. If the outer Catch fires
            ' first, this text is never logged.
            SyncLog.SaveLogEntry("I", msg.ToString)
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "frmMain RunUpdates", eErrorLevel.Stop)
        End Try
    End Function

    ''' <summary>
    ''' Imports attachment rows from the XML file into the database, one stored-procedure call per
    ''' row. It also uploads each row's binary attachment and advances the stored received anchor
    ''' for QMS_Attachment. A missing file does nothing at all.
    ''' </summary>
    Private Function ImportAttachments() As Boolean
        If File.Exists(Me.strAttachmentXML) Then
            Hourglass(True)
            Try
                Dim dsImport As DataSet = New DataSet
                dsImport.ReadXml(Me.strAttachmentXML)

                GC.Collect()

                ' Only a dataset named GLQCAttachments whose first table is QMS_Attachment is
                ' accepted. Any other shape shows an error and nothing is written.
                If dsImport.DataSetName = "GLQCAttachments" And dsImport.Tables(0).TableName = "QMS_Attachment" Then
                    Dim dtAttachments As DataTable = dsImport.Tables(0)

                    Dim myCommand As New SqlCommand
                    myCommand.Connection = myDb.cnn
                    myCommand.CommandType = CommandType.StoredProcedure
                    myCommand.CommandText = "SYNC_Import_Attachment"

                    ' Starting anchor; it is 0 when none is stored or the lookup fails, so any
                    ' positive anchor from the first row gets saved.
                    Dim lngBaseAnchor As Long = GetLastReceivedAnchor("QMS_Attachment")
                    Dim lngNewAnchor As Long
                    Dim intTotalAdded As Integer
                    Dim intTotalUpdated As Integer
                    Dim intRowsProcessed As Integer
                    For Each dr As DataRow In dtAttachments.Rows
                        myCommand.Parameters.Clear()
                        ' Parameters are cleared and re-derived from the server for every row, so
                        ' the command always matches the procedure's current signature.
                        SqlCommandBuilder.DeriveParameters(myCommand)

                        For iCol As Integer = 0 To myCommand.Parameters.Count - 1
                            If myCommand.Parameters(iCol).Direction = ParameterDirection.Input Then
                                ' Each input parameter takes the row column with the same name
                                ' minus "@": @GUID reads column GUID. A parameter with no matching
                                ' column makes dr.Item throw, and the outer Catch then ends the
                                ' whole import.
                                Dim strColName As String = myCommand.Parameters(iCol).ParameterName.Replace("@", "")
                                myCommand.Parameters(iCol).Value = dr.Item(strColName)
                            End If
                        Next

                        With myCommand
                            ' These three are set after the copy loop. Output parameters are not
                            ' Input, so the loop gave them no values and they only receive
                            ' results.
                            .Parameters("@InsertCount").Direction = ParameterDirection.Output
                            .Parameters("@UpdateCount").Direction = ParameterDirection.Output
                            .Parameters("@ReceivedAnchor").Direction = ParameterDirection.Output

                            Try
                                .ExecuteNonQuery()
                            Catch ex As Exception
                                ' A row whose import call fails is logged and skipped. It adds
                                ' nothing to the totals, the anchor or the processed count, and
                                ' the progress bar does not move for it.
                                SyncLog.SaveErrorLogEntry(ex, "frmMain ImportAttachments data AttachmentID: " & dr.Item("AttachmentID"), eErrorLevel.Error)
                                Continue For
                            End Try
                            intTotalAdded = intTotalAdded + NullToZero(.Parameters("@InsertCount").Value)
                            intTotalUpdated = intTotalUpdated + NullToZero(.Parameters("@UpdateCount").Value)
                            ' The anchor keeps the value from the last successful row, so a later
                            ' row's comparison below can reuse it.
                            lngNewAnchor = NullToZero(.Parameters("@ReceivedAnchor").Value)
                        End With

                        ' The binary is sent in a second call keyed by the row's GUID, and only
                        ' when it is non-null and non-empty.
                        If Not IsNull(dr.Item("Attachment")) Then
                            Try
                                Dim myImageStream As Byte() = dr.Item("Attachment")
                                If myImageStream.Length > 0 Then
                                    Dim myImageCommand As New SqlCommand
                                    myImageCommand.Connection = myDb.cnn
                                    myImageCommand.CommandType = CommandType.StoredProcedure
                                    myImageCommand.CommandText = "SYNC_Import_Image"
                                    myImageCommand.Parameters.AddWithValue("@ImageStream", myImageStream)
                                    myImageCommand.Parameters.AddWithValue("@TableName", "QMS_Attachment")
                                    myImageCommand.Parameters.AddWithValue("@GUID", dr.Item("GUID"))

                                    myImageCommand.Parameters.Add("@UpdateCount", SqlDbType.Int)
                                    myImageCommand.Parameters("@UpdateCount").Direction = ParameterDirection.Output

                                    myImageCommand.ExecuteNonQuery()

                                    If myImageCommand.Parameters("@UpdateCount").Value = 0 Then

                                    End If
                                End If
                            Catch ex As Exception
                                ' A failed image upload is logged but does not stop the row; the
                                ' anchor and progress updates below still run.
                                SyncLog.SaveErrorLogEntry(ex, "frmMain ImportAttachments image", eErrorLevel.Stop)
                            End Try
                        End If

                        ' The anchor is stored only when it grows, so out-of-order rows never move
                        ' it backwards. With base 100, rows returning 105, 103, 110 save 105 and
                        ' then 110.
                        If lngNewAnchor > lngBaseAnchor Then
                            SetLastReceivedAnchor("QMS_Attachment", lngNewAnchor)
                            lngBaseAnchor = lngNewAnchor
                        End If

                        intRowsProcessed += 1
                        ' Progress is measured against all rows, skipped ones included, so with
                        ' failures the bar can end below 100.
                        bwUpdate.ReportProgress(intRowsProcessed / dtAttachments.Rows.Count * 100)
                    Next
                    MessageBox.Show("Attachment import complete!" & Chr(13) & Chr(10) &
                                    "Attachments processed: " & intRowsProcessed & Chr(13) & Chr(10) &
                                    "Attachments added: " & intTotalAdded & Chr(13) & Chr(10) &
                                    "Attachments updated: " & intTotalUpdated, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Invalid XML File!", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As Exception
                SyncLog.SaveErrorLogEntry(ex, "frmMain ImportAttachments", eErrorLevel.Stop)
            End Try

            Hourglass(False)
        End If
    End Function

    ''' <summary>
    ''' Reads the stored anchor for a table through SYNC_Anchor_GetLastReceived. A null result or
    ''' any error yields 0.
    ''' </summary>
    Private Function GetLastReceivedAnchor(ByVal pTableName As String) As Long
        Try
            Dim myCommand As New SqlCommand
            myCommand.Connection = myDb.cnn
            myCommand.CommandType = CommandType.StoredProcedure
            myCommand.CommandText = "SYNC_Anchor_GetLastReceived"
            myCommand.Parameters.AddWithValue("@TableName", pTableName)

            GetLastReceivedAnchor = NullToZero(myCommand.ExecuteScalar)
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "frmMain GetLastReceivedAnchor", eErrorLevel.Error)
            GetLastReceivedAnchor = 0
        End Try
    End Function

    ''' <summary>
    ''' Saves a table's anchor through SYNC_Anchor_SetLastReceived. Errors are logged and not
    ''' raised, so the import goes on.
    ''' </summary>
    Private Sub SetLastReceivedAnchor(pTableName As String, pLastReceived As Long)
        Try
            Dim myCommand As New SqlCommand
            myCommand.Connection = myDb.cnn
            myCommand.CommandType = CommandType.StoredProcedure
            myCommand.CommandText = "SYNC_Anchor_SetLastReceived"
            myCommand.Parameters.AddWithValue("@TableName", pTableName)
            myCommand.Parameters.AddWithValue("@LastReceived", pLastReceived)

            myCommand.ExecuteNonQuery()
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "frmMain SetLastReceivedAnchor", eErrorLevel.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Unpacks a zip of offline specifications into the configured spec folder and locates its XML.
    ''' It records the stock-code group encoded in the dataset name, then registers each listed spec
    ''' file with SYNC_OfflineSpec_FileDownloaded.
    ''' </summary>
    Private Function ImportSpecs() As Boolean
        Try
            SyncLog.SaveLogEntry("I", "Importing file: " & Me.strOfflineSpecFile)

            If Not File.Exists(Me.strOfflineSpecFile) Then
                SyncLog.SaveLogEntry("I", "Importing file: " & Me.strOfflineSpecFile)
                Exit Function
            ElseIf Not C1ZipFile.IsZipFile(Me.strOfflineSpecFile) Then
                SyncLog.SaveLogEntry("I", "Invalid ZIP File: " & Me.strOfflineSpecFile)
                MessageBox.Show("Invalid ZIP File!", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Function
            End If

            Dim clsConfig As New clsSyncConfig
            ' The destination folder comes from the Sync_SpecLocation config setting and must
            ' already exist; nothing is created here.
            Dim strSpecLocation As String = ConvString(clsConfig.GetConfigSetting("Sync_SpecLocation"))
            If Not Directory.Exists(strSpecLocation) Then
                SyncLog.SaveLogEntry("I", "Offline specification location is not valid: " & strSpecLocation)
                MessageBox.Show("Offline specification location has not been set! Please set this in Sync Config application", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Function
            Else
                ' A trailing backslash is added so that plain string joins below, such as folder &
                ' file name, form valid paths.
                If Not strSpecLocation.EndsWith("\") Then strSpecLocation = strSpecLocation & "\"
            End If

            SyncLog.SaveLogEntry("I", "Extracting zip file to: " & strSpecLocation)
            Dim myZip As New C1ZipFile
            myZip.Open(Me.strOfflineSpecFile)
            Dim strSpecRoot As String = Path.GetFullPath(strSpecLocation)
            For Each zipEntry As C1ZipEntry In myZip.Entries
                ' Every entry is resolved to a full path before extraction. An entry such as
                ' "..\x.xml" resolves outside the spec root, fails the prefix test, and ends the
                ' import before any file is written.
                Dim strEntryPath As String = Path.GetFullPath(Path.Combine(strSpecRoot, zipEntry.FileName))
                If Not strEntryPath.StartsWith(strSpecRoot, StringComparison.OrdinalIgnoreCase) Then
                    SyncLog.SaveLogEntry("I", "Invalid ZIP entry: " & zipEntry.FileName)
                    MessageBox.Show("Invalid ZIP File!", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    myZip.Close()
                    Exit Function
                End If
            Next
            Try
                ' The Finally closes the zip whether extraction and the XML search succeed or
                ' throw.
                myZip.Entries.ExtractFolder(strSpecLocation)
                For Each zipEntry As C1ZipEntry In myZip.Entries
                    If zipEntry.FileName.ToLower.EndsWith(".xml") Then
                        ' Only the first entry ending in .xml is used; any further XML files in
                        ' the zip are ignored.
                        Me.strAttachmentXML = strSpecLocation & zipEntry.FileName
                        SyncLog.SaveLogEntry("I", "Spec XML file located: " & Me.strAttachmentXML)
                        Exit For
                    End If
                Next
            Finally
                myZip.Close()
            End Try

            Dim dsImport As DataSet = New DataSet
            dsImport.ReadXml(Me.strAttachmentXML)

            GC.Collect()

            ' The dataset name must start with "OfflineSpec_" and the first table must be
            ' SYNC_OfflineSpec; anything else shows an invalid-file error after extraction has
            ' already happened.
            If dsImport.DataSetName.StartsWith("OfflineSpec_") And dsImport.Tables(0).TableName = "SYNC_OfflineSpec" Then
                Dim myStockCodeCommandd As New SqlCommand
                With myStockCodeCommandd
                    .Connection = myDb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "SYNC_OfflineSpecStockCode_Save"

                    .Parameters.AddWithValue("@StockCodeLevel", 0)
                    ' The group is the text after the first underscore: "OfflineSpec_ABC" gives
                    ' "ABC", and "OfflineSpec_A_B" gives only "A".
                    .Parameters.AddWithValue("@StockCodeGroup", dsImport.DataSetName.Split("_"c)(1))
                    .Parameters.AddWithValue("@StockCodeID", System.DBNull.Value)
                    .Parameters.AddWithValue("@Selected", True)


                    .ExecuteNonQuery()
                End With

                Dim dtOfflineSpec As DataTable = dsImport.Tables(0)

                ' One command is built and its three parameters are declared once; each row only
                ' replaces their values.
                Dim myFileCommand As New SqlCommand
                myFileCommand.Connection = myDb.cnn
                myFileCommand.CommandType = CommandType.StoredProcedure
                myFileCommand.CommandText = "SYNC_OfflineSpec_FileDownloaded"

                With myFileCommand
                    .Parameters.Add("@AssessmentGUID", SqlDbType.UniqueIdentifier)
                    .Parameters.Add("@SpecReportFile", SqlDbType.NVarChar)
                    .Parameters.Add("@LastUpdate", SqlDbType.DateTime)
                End With

                Dim intSpecCount As Integer
                For Each dr As DataRow In dtOfflineSpec.Rows
                    SyncLog.SaveLogEntry("I", "Importing spec file: " & dr.Item("SpecReportFile"))

                    ' A value that is not a valid GUID throws outside the inner Try, so the outer
                    ' Catch ends the whole import.
                    Dim AssessmentGUID As New Guid(dr.Item("AssessmentGUID").ToString)
                    With myFileCommand
                        .Parameters("@AssessmentGUID").Value = AssessmentGUID
                        ' The stored path is the spec folder plus the row's file name, for example
                        ' "C:\Specs\" & "A.pdf" gives "C:\Specs\A.pdf".
                        .Parameters("@SpecReportFile").Value = strSpecLocation & dr.Item("SpecReportFile")
                        .Parameters("@LastUpdate").Value = dr.Item("LastUpdate")

                        Try
                            .ExecuteNonQuery()
                        Catch ex As Exception
                            ' A failing row is logged and skipped, so it is not counted in the
                            ' spec total shown at the end.
                            SyncLog.SaveErrorLogEntry(ex, "frmMain ImportSpecs AssessmentGUID: " & dr.Item("AssessmentGUID").ToString, eErrorLevel.Error, True)
                            Continue For
                        End Try
                    End With

                    intSpecCount += 1
                    bwUpdate.ReportProgress(intSpecCount / dtOfflineSpec.Rows.Count * 100)
                Next
                SyncLog.SaveLogEntry("I", "Offline spec import complete!")
                MessageBox.Show("Offline spec import complete!" & Chr(13) & Chr(10) &
                                "Specs imported: " & intSpecCount, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                SyncLog.SaveLogEntry("I", "Invalid XML File: " & Me.strAttachmentXML)
                MessageBox.Show("Invalid XML File!", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "frmMain ImportSpecs", eErrorLevel.Stop)
        End Try

    End Function
End Class

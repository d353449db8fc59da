Imports System.IO
Imports Lanvalor.QC.Common
Imports Lanvalor.Sync.Common
Imports Lanvalor.Sync.Common.LanvalorWcfService
Imports VbTests.QCCommon
Imports Xunit

Namespace Sync

    ''' <summary>
    ''' The sync engines (007) as the programs join them: clsSyncClient picks the secure client (the stand-in answers
    ''' GetVersion), the caller pings, hands over the connection and syncs; then the rules the sync rests on.
    ''' </summary>
    <Collection("QC")>
    Public Class SyncEngineTests

        ''' <summary>
        ''' Carries the sync's result, its text log with warnings and its remaining-downloads text
        ''' out of the QcSession.Run lambda as a single value.
        ''' </summary>
        Public Class Outcome
            Public Ok As Boolean
            Public Log As String
            Public Remaining As String
        End Class

        ''' <summary>
        ''' Passing Nothing as the client lets clsSyncClient choose the engine. Passing a client
        ''' tests that engine directly with the same calling sequence.
        ''' </summary>
        Friend Shared Function RunSync(mode As eSyncMode?, Optional client As ISyncClient = Nothing) As Outcome
            Return QcSession.Run(Function()
                                     Dim c As ISyncClient = If(client, New clsSyncClient)
                                     c.SyncMode = mode
                                     Dim r As New Outcome
                                     ' If the ping fails, Sync is never called and Ok stays False.
                                     ' The log is still gathered, so the failure text reaches the
                                     ' assertion message.
                                     If c.PingServer(SyncSession.ServiceUrl) Then
                                         ' The program's own global connection is handed over. The
                                         ' sync's changes are then the ones the tests read back
                                         ' through SyncSession.Mobile.
                                         c.DatabaseConnection = SystemGlobals.myDb.cnn
                                         r.Ok = c.Sync()
                                     End If
                                     ' Warnings are appended to the text log so that a single
                                     ' string can be searched, and Assert.True(r.Ok, r.Log) prints
                                     ' all of it on failure.
                                     r.Log = c.SyncTextLog.ToString & c.SyncWarnings.ToString
                                     r.Remaining = c.SyncDownloadsRemainingText.ToString
                                     Return r
                                 End Function)
        End Function

        ''' <summary>
        ''' Each call gives a fresh GUID, so a test's rows can be told apart from others in the
        ''' shared tables.
        ''' </summary>
        Private Shared Function NewRow() As String
            Return Guid.NewGuid.ToString
        End Function

        <Fact>
        Public Sub LightSync_SendsLocalChangesAndReceivesServerChanges()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                Assert.True(SyncSession.SignIn())
                Dim serverRow = NewRow(), localRow = NewRow()
                ' Each side gets one row with different bytes. Finding each byte pattern on the
                ' other side shows the copy went in both directions.
                SyncSession.Central("INSERT INTO QMS_Attachment (GUID, FileName, Attachment, Updated) VALUES (@p0, 'server.jpg', @p1, NOW(3))", serverRow, New Byte() {1, 2, 3})
                SyncSession.Mobile("INSERT INTO QMS_Attachment (GUID, FileName, Attachment, Updated) VALUES (@p0, 'device.jpg', @p1, NOW(3))", localRow, New Byte() {4, 5})

                Dim r = RunSync(eSyncMode.LightSync)

                Assert.True(r.Ok, r.Log)
                Assert.Equal(New Byte() {4, 5}, SyncSession.Central("SELECT Attachment FROM QMS_Attachment WHERE GUID = @p0", localRow).Rows(0)(0))
                Assert.Equal(New Byte() {1, 2, 3}, SyncSession.Mobile("SELECT Attachment FROM QMS_Attachment WHERE GUID = @p0", serverRow).Rows(0)(0))
                ' The server stamps the client's LastSync once a sync succeeds.
                Assert.NotEqual(DBNull.Value, SyncSession.Central("SELECT LastSync FROM SYNC_Client").Rows(0)(0))
            End Using
        End Sub

        <Fact>
        Public Sub LegacyClient_SyncsWithTheClientIdTheServerHandsOut()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                Dim serverRow = NewRow()
                SyncSession.Central("INSERT INTO QMS_Attachment (GUID, FileName, Attachment) VALUES (@p0, 'legacy.jpg', @p1)", serverRow, New Byte() {7})

                Dim r = RunSync(eSyncMode.LightSync, QcSession.Run(Function() New clsLegacySyncClient))

                Assert.True(r.Ok, r.Log)
                Assert.Equal(New Byte() {7}, SyncSession.Mobile("SELECT Attachment FROM QMS_Attachment WHERE GUID = @p0", serverRow).Rows(0)(0))
                ' The ID the server assigned is kept on the device as Sync_ClientId. It is
                ' compared as a string because ConfigValue holds text.
                Assert.Equal(SyncSession.Central("SELECT ClientID FROM SYNC_Client").Rows(0)(0).ToString, SyncSession.Mobile("SELECT ConfigValue FROM SYNC_Config WHERE ConfigName = 'Sync_ClientId'").Rows(0)(0))
                ' where 011 reads it: QC Mobile's Sync button is enabled
                Assert.True(QcSession.Run(Function() SystemGlobals.SyncEnabled()))
            End Using
        End Sub

        <Fact>
        Public Sub SecureClient_RefusesToSyncBeforeSignIn()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                ' With no client key, the secure client has nothing to authenticate with.
                SyncSession.Mobile("DELETE FROM SYNC_ClientKey")

                Dim r = RunSync(eSyncMode.LightSync, QcSession.Run(Function() New clsSecureSyncClient))

                Assert.False(r.Ok)
                Assert.Contains("not authenticated", r.Log)
                ' The server has no client row afterwards, so the refusal happens before the
                ' device is registered.
                Assert.Equal(0, SyncSession.Central("SELECT COUNT(*) FROM SYNC_Client").Rows(0)(0))
            End Using
        End Sub

        <Fact>
        Public Sub DownloadOfflineSpec_WritesTheSpecAndRecordsIt()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                Assert.True(SyncSession.SignIn())
                Dim spec = Guid.NewGuid, pdf = Text.Encoding.ASCII.GetBytes("%PDF-1.4 spec")
                SyncSession.Central("INSERT INTO SYNC_OfflineSpec (AssessmentGUID, AssessmentID, SpecReport) VALUES (@p0, 41, @p1)", spec.ToString, pdf)
                ' The spec is written to a known file in the temporary folder, and that path is
                ' expected back in the device's record.
                Dim file = Path.Combine(Path.GetTempPath(), "Assessment_41.pdf")

                ' DownloadOfflineSpec writes the central SpecReport bytes to the file and stores
                ' the file's path against the assessment on the device.
                Assert.True(QcSession.Run(Function() SyncGlobals.DownloadOfflineSpec(spec, file)))

                Assert.Equal(pdf, IO.File.ReadAllBytes(file))
                Assert.Equal(file, SyncSession.Mobile("SELECT SpecReportFile FROM SYNC_OfflineSpec WHERE AssessmentGUID = @p0", spec.ToString).Rows(0)(0))
            End Using
        End Sub

        <Fact>
        Public Sub MobileCommand_SignedOneRunsBatchByBatch_TamperedOneIsRefused()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                Assert.True(SyncSession.SignIn())
                ' A first sync registers the device, which gives it the central ClientID that the
                ' queued command is addressed to.
                Assert.True(RunSync(eSyncMode.LightSync).Ok)
                Dim clientId = CInt(SyncSession.Central("SELECT ClientID FROM SYNC_Client").Rows(0)(0))
                ' The command is a --SqlBatch header followed by two batches separated by a GO
                ' line. Its result should therefore hold two output sections.
                Dim command = "--SqlBatch" & vbLf & "SELECT 1 AS One" & vbLf & "GO" & vbLf & "SELECT ConfigValue FROM SYNC_Config WHERE ConfigName = 'Sync_ClientType'" & vbLf
                Assert.Contains("QUEUED: OK", SyncSession.QueueCommand(clientId, command))
                ' The tag signed for the first command's text is copied onto a second command
                ' whose text has one setting name swapped, so that tag no longer matches the text.
                Dim tag = SyncSession.Central("SELECT SecurityTag FROM SYNC_MobileCommand").Rows(0)(0)
                SyncSession.Central("INSERT INTO SYNC_MobileCommand (ClientID, Command, SecurityTag) VALUES (@p0, @p1, @p2)", clientId, command.Replace("Sync_ClientType", "Sync_ClientGuid"), tag)

                ' A single sync runs both queued commands and reports their results back to the
                ' server.
                Dim r = RunSync(eSyncMode.LightSync)

                Assert.True(r.Ok, r.Log)
                Dim results = SyncSession.Central("SELECT Result FROM SYNC_MobileCommand ORDER BY MobileCommandId")
                Dim signed = CStr(results.Rows(0)(0))
                ' Line endings are made uniform before the search. For example, "One" LF "1"
                ' becomes "One" CR CR LF "1" after the first Replace, and the second Replace turns
                ' it back into "One" CRLF "1". Text that already used CRLF is left unchanged.
                Assert.Contains("One" & vbCrLf & "1" & vbCrLf, signed.Replace(vbLf, vbCrLf).Replace(vbCr & vbCrLf, vbCrLf))
                ' This counts the occurrences of "--Output": the removed length divided by its 8
                ' characters. Two markers remove 16 characters, which gives 2, one per batch.
                Assert.Equal(2, (signed.Length - signed.Replace("--Output", "").Length) \ "--Output".Length)
                ' Ordering by MobileCommandId puts the altered command second, and its result is
                ' the signature refusal.
                Assert.Contains("Command signature invalid", CStr(results.Rows(1)(0)))
                ' The altered query is refused, so the setting it names appears nowhere in the
                ' client's log.
                Assert.DoesNotContain("Sync_ClientGuid", r.Log)
            End Using
        End Sub

        ''' <summary>Light sync: only the light tables, and each only after its anchor; full sync: every table.</summary>
        <Fact>
        Public Sub Anchors_LightTakesTheDeltaOfLightTables_FullAlsoTakesTheRest()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                Assert.True(SyncSession.SignIn())
                ' QMS_Attachment is a light table, while SYNC_Subscription comes down only in a
                ' full sync.
                SyncSession.Central("INSERT INTO QMS_Attachment (GUID, FileName) VALUES (@p0, 'first.jpg')", NewRow())
                SyncSession.Central("INSERT INTO SYNC_Subscription (GUID, AssessmentTypeID) VALUES (@p0, 3)", NewRow())
                Assert.True(RunSync(eSyncMode.LightSync).Ok)
                Assert.Equal(0, SyncSession.Mobile("SELECT COUNT(*) FROM SYNC_Subscription").Rows(0)(0))
                ' MAX returns one row holding NULL when no setting exists, so IsDBNull works
                ' whether or not the row is there.
                Assert.True(IsDBNull(SyncSession.Mobile("SELECT MAX(ConfigValue) FROM SYNC_Config WHERE ConfigName = 'Sync_Full_LastSync'").Rows(0)(0)))

                Dim second = NewRow()
                SyncSession.Central("INSERT INTO QMS_Attachment (GUID, FileName) VALUES (@p0, 'second.jpg')", second)
                Dim light = RunSync(eSyncMode.LightSync)
                ' The anchor set by the first sync leaves out first.jpg, so exactly the one new
                ' row is received and inserted.
                Assert.Contains("QMS_Attachment: 1 received, 1 inserted", light.Log)
                ' Nothing changed on the device, and no "0 sent" line is written for the table.
                Assert.DoesNotContain("QMS_Attachment: 0 sent", light.Log)

                Dim full = RunSync(eSyncMode.FullSync)
                Assert.True(full.Ok, full.Log)
                Assert.Equal(1, SyncSession.Mobile("SELECT COUNT(*) FROM SYNC_Subscription").Rows(0)(0))
                ' By now QMS_Attachment has nothing to move in either direction, and the full sync
                ' writes no line for it.
                Assert.DoesNotContain("QMS_Attachment:", full.Log)
                Assert.False(IsDBNull(SyncSession.Mobile("SELECT MAX(ConfigValue) FROM SYNC_Config WHERE ConfigName = 'Sync_Full_LastSync'").Rows(0)(0)))
            End Using
        End Sub

        ''' <summary>Runs a procedure on the device's database as QC Mobile's save code does (by name, parameters by name).</summary>
        Private Shared Function MobileProc(name As String, ParamArray nameValues As Object()) As Object
            ' The device database is reached by swapping the catalog name in the session's
            ' connection string. This works only if that string contains "Initial
            ' Catalog=<database>;" exactly; otherwise Replace changes nothing.
            Using cn As New SqlClient.SqlConnection(QcSession.ConnectionString.Replace("Initial Catalog=" & QcSession.Database & ";", "Initial Catalog=" & SyncSession.MobileDatabase & ";"))
                cn.Open()
                Using cmd As New SqlClient.SqlCommand(name, cn) With {.CommandType = CommandType.StoredProcedure}
                    ' The arguments are name and value pairs, read two at a time. An odd count
                    ' makes the last name index past the end of the array.
                    For i = 0 To nameValues.Length - 1 Step 2
                        ' Nothing is sent as DBNull.Value. A parameter whose value is null would
                        ' otherwise count as not supplied.
                        cmd.Parameters.AddWithValue("@" & CStr(nameValues(i)), If(nameValues(i + 1), DBNull.Value))
                    Next
                    ' ExecuteScalar returns the first column of the first row, which the SAVE
                    ' procedures' callers here take as the ID of the saved row.
                    Return cmd.ExecuteScalar()
                End Using
            End Using
        End Function

        ''' <summary>
        ''' A check completed on the device goes up with its header, answers, samples and footer (listed as unsent until then,
        ''' an incomplete one stays); a stock code added centrally comes down in a full sync, where QC Mobile's lookup lists it.
        ''' </summary>
        <Fact>
        Public Sub CompletedCheckGoesUp_MasterDataComesDownInAFullSync()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                Assert.True(SyncSession.SignIn())
                ' Next(99999) returns 0 to 99998, so the ID falls between 700000 and 799998, and
                ' the code reads, for example, "KIWI-712345".
                Dim stockCodeId = 700000 + New Random().Next(99999), stockCode = "KIWI-" & stockCodeId
                Dim responseGuid As String = Nothing
                Try
                    ' saved as clsResponse saves a check: the check, then its rows; completed with status 1
                    Dim check = CInt(MobileProc("SAVE_Response", "ResponseID", 0, "AssessmentID", 1, "AssessmentTypeID", 1, "UserID", 1, "StartDate", Now,
                                                "ResponseStatus", 0, "QuantityReceived", 40))
                    ' The GUID identifies the check on both databases. The central ResponseID is
                    ' looked up by it later rather than assumed to match.
                    responseGuid = SyncSession.Mobile("SELECT ResponseGUID FROM tblResponse WHERE ResponseID = @p0", check).Rows(0)(0).ToString
                    MobileProc("SAVE_ResponseHeader", "ResponseHeaderID", 0, "ResponseID", check, "UserID", 1, "AssessmentHeaderID", 3, "Header_Text", "176-" & stockCodeId)
                    Dim answer = CInt(MobileProc("SAVE_ResponseQuestion", "ResponseQuestionID", 0, "ResponseID", check, "UserID", 1, "AssessmentQuestionID", 8,
                                                 "Response_Numeric", 6.4D, "Recommended_QAFlagID", 1))
                    For Each reading In {6.2, 5.8, 7.1} ' one sample set (SampleNo 1), as frmSamplesDialog stores it
                        MobileProc("SAVE_ResponseQuestionSample", "UserID", 1, "ResponseSampleID", 0, "ResponseQuestionID", answer, "SampleNo", 1, "Sample_Numeric", reading)
                    Next
                    MobileProc("SAVE_ResponseFooter", "ResponseFooterID", 0, "ResponseID", check, "UserID", 1, "AssessmentFooterID", 1, "Footer_Text", "signed")
                    ' The lambda queries the unsynchronised list afresh on each call and counts
                    ' only this check.
                    Dim unsent = Function() QcSession.Run(Function() New clsTaskView().GetUnsynchronisedChecks.Select("ResponseID = " & check).Length)
                    Assert.Equal(0, unsent())
                    Assert.True(RunSync(eSyncMode.LightSync).Ok)
                    ' A check that is still incomplete is not sent up, even by a successful sync.
                    Assert.Equal(0, SyncSession.Central("SELECT COUNT(*) FROM tblResponse WHERE ResponseGUID = @p0", responseGuid).Rows(0)(0))

                    ' Passing the existing ID updates the check. Status 1 with an end date
                    ' completes it, and only then does it appear as unsent.
                    MobileProc("SAVE_Response", "ResponseID", check, "AssessmentID", 1, "AssessmentTypeID", 1, "UserID", 1, "EndDate", Now, "ResponseStatus", 1,
                               "QuantityReceived", 40, "Actual_QAFlagID", 1)
                    Assert.Equal(1, unsent())
                    ' This stock code exists only centrally until the full sync below brings it
                    ' down.
                    SyncSession.Central("INSERT INTO tblStockCode (StockCodeID, StockCode, StockCodeDescription) VALUES (@p0, @p1, 'Kiwi gold 33')", stockCodeId, stockCode)

                    Dim r = RunSync(eSyncMode.FullSync)

                    Assert.True(r.Ok, r.Log)
                    Assert.Equal(0, unsent())
                    Dim central = SyncSession.Central("SELECT ResponseID, ResponseStatus, QuantityReceived, Actual_QAFlagID FROM tblResponse WHERE ResponseGUID = @p0", responseGuid)
                    ' The values are compared as strings so that the column types do not affect
                    ' the comparison.
                    Assert.Equal({"1", "40", "1"}, {central.Rows(0)(1).ToString, central.Rows(0)(2).ToString, central.Rows(0)(3).ToString})
                    Dim id = central.Rows(0)(0)
                    ' The header text, saved on the device as Header_Text, is found in the central
                    ' Response column.
                    Assert.Equal("176-" & stockCodeId, SyncSession.Central("SELECT Response FROM tblResponseHeader WHERE ResponseID = @p0 AND AssessmentHeaderID = 3", id).Rows(0)(0))
                    Assert.Equal(6.4D, CDec(SyncSession.Central("SELECT Response_Numeric FROM tblResponseQuestion WHERE ResponseID = @p0 AND AssessmentQuestionID = 8", id).Rows(0)(0)))
                    ' Ordering by ResponseSampleID keeps the readings in the order they were
                    ' saved, so 6.2, 5.8, 7.1 can be compared as an array.
                    Dim samples = Function() SyncSession.Central("SELECT s.Sample_Numeric FROM tblResponseQuestionSample s JOIN tblResponseQuestion q ON q.ResponseQuestionID = s.ResponseQuestionID WHERE q.ResponseID = @p0 ORDER BY s.ResponseSampleID", id).Rows.Cast(Of DataRow).Select(Function(x) CDbl(x(0))).ToArray()
                    Assert.Equal({6.2, 5.8, 7.1}, samples())
                    Assert.Equal("signed", SyncSession.Central("SELECT Response FROM tblResponseFooter WHERE ResponseID = @p0", id).Rows(0)(0))
                    Dim lookup = QcSession.Run(Function() DataFunctions.OpenDataTable(New SqlClient.SqlCommand("QRY_DataLookup_StockCode", SystemGlobals.myDb.cnn) With {.CommandType = CommandType.StoredProcedure}))
                    ' Column 1 of the lookup joins the code and the description with a space, such
                    ' as "KIWI-712345 Kiwi gold 33".
                    Assert.Contains(lookup.Rows.Cast(Of DataRow), Function(row) row(1).ToString = stockCode & " Kiwi gold 33")
                    ' the check's samples sent again replace their rows
                    SyncSession.Mobile("UPDATE SYNC_Anchor SET LastSent = 0 WHERE TableName = 'tblResponseQuestionSample'")
                    ' With the anchor reset to 0, all three samples count as changed. The server
                    ' matches them to its rows, so they are updated, not inserted.
                    Assert.Contains("tblResponseQuestionSample: 3 sent, 3 received, 0 inserted, 3 updated", RunSync(eSyncMode.LightSync).Log)
                    ' The readings are unchanged and no extra rows appear after the resend.
                    Assert.Equal({6.2, 5.8, 7.1}, samples())
                Finally
                    SyncSession.Central("DELETE FROM tblStockCode WHERE StockCodeID = @p0", stockCodeId)
                    SyncSession.Mobile("DELETE FROM tblStockCode WHERE StockCodeID = @p0", stockCodeId)
                    ' The child rows are found through a subquery on tblResponse. They must
                    ' therefore be deleted, on both databases, before the responses themselves.
                    For Each t In {"tblResponseHeader", "tblResponseQuestion", "tblResponseQuestionSample", "tblResponseFooter"}
                        For Each db In {"Central", "Mobile"}
                            Dim sql = "DELETE FROM " & t & " WHERE ResponseID IN (SELECT ResponseID FROM tblResponse WHERE ResponseGUID = @p0)"
                            If db = "Central" Then SyncSession.Central(sql, responseGuid) Else SyncSession.Mobile(sql, responseGuid)
                        Next
                    Next
                    SyncSession.Central("DELETE FROM tblResponse WHERE ResponseGUID = @p0", responseGuid)
                    SyncSession.Mobile("DELETE FROM tblResponse WHERE ResponseGUID = @p0", responseGuid)
                End Try
            End Using
        End Sub

        ''' <summary>A row changed on both sides keeps the newer change on both sides.</summary>
        <Fact>
        Public Sub Conflict_BothSidesChanged_NewerChangeWinsOnBothSides()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                Assert.True(SyncSession.SignIn())
                Dim serverNewer = NewRow(), deviceNewer = NewRow()
                For Each g In {serverNewer, deviceNewer}
                    ' Both rows start two hours old on the server and reach the device in the sync
                    ' that follows.
                    SyncSession.Central("INSERT INTO QMS_Attachment (GUID, Description, Updated) VALUES (@p0, 'original', NOW(3) - INTERVAL 2 HOUR)", g)
                Next
                Assert.True(RunSync(eSyncMode.LightSync).Ok)
                ' For serverNewer, the server's change is stamped now and the device's an hour
                ' ago. deviceNewer gets the reverse, so each side wins once.
                SyncSession.Central("UPDATE QMS_Attachment SET Description = 'server', Updated = NOW(3) WHERE GUID = @p0", serverNewer)
                SyncSession.Mobile("UPDATE QMS_Attachment SET Description = 'device', Updated = NOW(3) - INTERVAL 1 HOUR WHERE GUID = @p0", serverNewer)
                SyncSession.Central("UPDATE QMS_Attachment SET Description = 'server', Updated = NOW(3) - INTERVAL 1 HOUR WHERE GUID = @p0", deviceNewer)
                SyncSession.Mobile("UPDATE QMS_Attachment SET Description = 'device', Updated = NOW(3) WHERE GUID = @p0", deviceNewer)

                Dim r = RunSync(eSyncMode.LightSync)

                Assert.True(r.Ok, r.Log)
                Dim sql = "SELECT Description FROM QMS_Attachment WHERE GUID = @p0"
                Assert.Equal("server", SyncSession.Central(sql, serverNewer).Rows(0)(0))
                Assert.Equal("server", SyncSession.Mobile(sql, serverNewer).Rows(0)(0))
                Assert.Equal("device", SyncSession.Central(sql, deviceNewer).Rows(0)(0))
                Assert.Equal("device", SyncSession.Mobile(sql, deviceNewer).Rows(0)(0))
            End Using
        End Sub

        ''' <summary>One batch per table per sync; what is left is reported so the caller offers to continue.</summary>
        <Fact>
        Public Sub Batches_RowsBeyondTheBatchAreReportedAndComeNextTime()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                Assert.True(SyncSession.SignIn())
                ' Only the download direction of QMS_Attachment is limited to 2 rows, so three new
                ' rows cannot all arrive in one sync.
                SyncSession.Central("UPDATE SYNC_Table SET BatchSize = 2 WHERE TableName = 'QMS_Attachment' AND Direction = 'D'")
                Try
                    For i = 1 To 3
                        SyncSession.Central("INSERT INTO QMS_Attachment (GUID) VALUES (@p0)", NewRow())
                    Next
                    Dim first = RunSync(eSyncMode.LightSync)
                    ' The first sync takes 2 of the 3 rows and reports the 1 left over.
                    Assert.Contains("QMS_Attachment: 1 records remaining", first.Remaining)
                    Assert.Equal(2, SyncSession.Mobile("SELECT COUNT(*) FROM QMS_Attachment").Rows(0)(0))

                    Dim second = RunSync(eSyncMode.LightSync)
                    ' Once nothing is left, the remaining text is empty, not a zero count.
                    Assert.Equal("", second.Remaining)
                    Assert.Equal(3, SyncSession.Mobile("SELECT COUNT(*) FROM QMS_Attachment").Rows(0)(0))
                Finally
                    ' This update has no WHERE clause, so it sets every table's batch size to 500.
                    SyncSession.Central("UPDATE SYNC_Table SET BatchSize = 500")
                End Try
            End Using
        End Sub

        ''' <summary>Next sync: the last sync plus the configured period (units 0 minute, 1 hour, 2 day); now when never synced.</summary>
        <Fact>
        Public Sub NextSyncDate_IsLastSyncPlusTheConfiguredPeriod()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                Dim client = QcSession.Run(Function() New clsSecureSyncClient)
                Dim before = Now
                ' With no last sync recorded, the next sync is now, checked within a second either
                ' side.
                Assert.InRange(QcSession.Run(Function() client.GetNextSyncDate(False)), before.AddSeconds(-1), Now.AddSeconds(1))
                QcSession.Run(Sub()
                                  ' The light settings are every 2 units of interval 1, which
                                  ' means hours. A last sync at 10:00 therefore gives 12:00 the
                                  ' same day.
                                  SyncSession.SyncConfig.SaveConfigSetting("Sync_LastSync", "2026-03-01 10:00:00")
                                  SyncSession.SyncConfig.SaveConfigSetting("Sync_CheckEvery", "2")
                                  SyncSession.SyncConfig.SaveConfigSetting("Sync_CheckInterval", "1")
                                  SyncSession.SyncConfig.SaveConfigSetting("Sync_Full_LastSync", "2026-03-01 10:00:00")
                                  ' The full settings are every 3 units of interval 2, which means
                                  ' days. The same 10:00 last sync gives 10:00 three days later.
                                  SyncSession.SyncConfig.SaveConfigSetting("Sync_Full_CheckEvery", "3")
                                  SyncSession.SyncConfig.SaveConfigSetting("Sync_Full_CheckInterval", "2")
                              End Sub)
                Assert.Equal(New Date(2026, 3, 1, 12, 0, 0), QcSession.Run(Function() client.GetNextSyncDate(False)))
                ' True asks for the full-sync date, so the Sync_Full_ settings are used instead of
                ' the light ones.
                Assert.Equal(New Date(2026, 3, 4, 10, 0, 0), QcSession.Run(Function() client.GetNextSyncDate(True)))
            End Using
        End Sub
    End Class
End Namespace

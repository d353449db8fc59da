Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Lanvalor.QC.Common
Imports Lanvalor.Sync.Common
Imports VbTests.QCCommon
Imports Xunit

Namespace Sync

    ''' <summary>
    ''' DB Modify (009) on the device's database: its update scripts, an attachment import and a spec package import (made
    ''' by Sync Config's packaging, 006 frmDownloadSpecs). Each job runs through the program's own form, as its worker does.
    ''' </summary>
    <Collection("QC")>
    Public Class DBModifyTests
        ''' <summary>
        ''' These flags reach the forms' private fields, methods and handlers by name through
        ''' reflection.
        ''' </summary>
        Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

        ''' <summary>009's frmMain with its log set, as MyApplication_Startup leaves it.</summary>
        Private Shared Function NewDBModify() As Form
            ' The shared SyncLog in modGlobals is set before frmMain is built, so the jobs the
            ' form runs have a log to write to.
            Return QcSession.Run(Function()
                                     Dim asm = GetType(Lanvalor.Sync.DBModify.frmMain).Assembly
                                     asm.GetType("Lanvalor.Sync.DBModify.modGlobals").GetField("SyncLog").SetValue(Nothing, New clsSyncLog)
                                     Return DirectCast(New Lanvalor.Sync.DBModify.frmMain, Form)
                                 End Function)
        End Function

        ''' <summary>
        ''' The optional field is set before the job runs, because each job reads its input, such as
        ''' a file path, from a field of the form. Reflection wraps any error the job throws in a
        ''' TargetInvocationException.
        ''' </summary>
        Private Shared Sub RunJob(f As Object, job As String, Optional field As String = Nothing, Optional value As Object = Nothing)
            QcSession.Run(Sub()
                              If field IsNot Nothing Then f.GetType().GetField(field, Flags).SetValue(f, value)
                              f.GetType().GetMethod(job, Flags).Invoke(f, Nothing)
                          End Sub)
        End Sub

        ''' <summary>Each *.sql beside the program runs batch by batch (split on GO lines) and is then renamed .bak.</summary>
        <Fact>
        Public Sub UpdateScripts_RunBatchByBatch_AndAreSetAside()
            Using SyncSession.UseMobile()
                ' Rows left by an earlier run are removed, so the asserts on Test_Update1 and
                ' Test_Update3 see only this run's inserts.
                SyncSession.Mobile("DELETE FROM SYNC_Config WHERE ConfigName LIKE 'Test_Update%'")
                ' The job looks for scripts in the program's own folder, so the script is written
                ' next to the DBModify assembly.
                Dim folder = Path.GetDirectoryName(GetType(Lanvalor.Sync.DBModify.frmMain).Assembly.Location)
                Dim script = Path.Combine(folder, "zz_sync_test_update.sql")
                ' The first insert is closed by a plain GO line. It is followed by an empty line,
                ' a " go ;" line, the second insert, a "GO 5" line and the third insert.
                File.WriteAllText(script, "INSERT INTO SYNC_Config (ConfigName, ConfigValue) VALUES ('Test_Update1', 'a')" & vbLf & "GO" & vbLf & vbLf &
                                          " go ;" & vbLf & "INSERT INTO SYNC_Config (ConfigName, ConfigValue) VALUES ('Test_Update2', 'b')" & vbLf & "GO 5" & vbLf & "INSERT INTO SYNC_Config (ConfigName, ConfigValue) VALUES ('Test_Update3', 'c')" & vbLf)
                Try
                    RunJob(NewDBModify(), "RunUpdates")
                    ' The script is renamed to .bak even though one of its batches failed.
                    Assert.False(File.Exists(script))
                    Assert.True(File.Exists(Path.ChangeExtension(script, ".bak")))
                    Dim done = SyncSession.Mobile("SELECT ConfigName FROM SYNC_Config WHERE ConfigName LIKE 'Test_Update%'").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList()
                    ' The first batch runs on its own and commits, so it survives the failure of a
                    ' later batch.
                    Assert.Contains("Test_Update1", done)
                    ' "GO 5" is no separator: what follows it stays in the failing batch
                    Assert.DoesNotContain("Test_Update3", done)
                Finally
                    ' File.Delete does nothing for a file that isn't there, so both names are safe
                    ' to delete whichever one the job left.
                    File.Delete(script) : File.Delete(Path.ChangeExtension(script, ".bak"))
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub AttachmentImport_AddsEachRowWithItsImage_AndMovesTheAnchor()
            Using SyncSession.UseMobile()
                ' Reset puts the device database back to a known state before the import.
                SyncSession.Reset()
                ' The DataSet and its QMS_Attachment table mirror the device table, with the image
                ' as a byte array and the anchor as a Long.
                Dim ds As New DataSet("GLQCAttachments")
                Dim dt = ds.Tables.Add("QMS_Attachment")
                dt.Columns.Add("AttachmentID", GetType(Integer))
                dt.Columns.Add("GUID", GetType(Guid))
                dt.Columns.Add("ParentGUID", GetType(Guid))
                dt.Columns.Add("FileName")
                dt.Columns.Add("Description")
                dt.Columns.Add("Archived", GetType(Boolean))
                dt.Columns.Add("Updated", GetType(Date))
                dt.Columns.Add("SyncAnchor", GetType(Long))
                dt.Columns.Add("Attachment", GetType(Byte()))
                Dim row = Guid.NewGuid
                ' One row is added, with a known image of three bytes and SyncAnchor 4242, so both
                ' can be checked after the import.
                dt.Rows.Add(7, row, Guid.NewGuid, "photo.jpg", "imported", False, New Date(2026, 3, 1, 10, 0, 0), 4242, New Byte() {9, 8, 7})
                Dim xml = Path.Combine(Path.GetTempPath(), "attachments.xml")
                ' Writing the schema keeps the column types, so the Guid, byte array and Long
                ' columns read back typed rather than as text.
                ds.WriteXml(xml, XmlWriteMode.WriteSchema)
                ' Only the completion box is answered, with OK. A box this rule doesn't cover ends
                ' up in Unexpected, which is checked below.
                QcSession.Dialogs.Answer(Function(f) DialogDriver.TextOf(f).Contains("Attachment import complete!") AndAlso DialogDriver.Reply(f, DialogResult.OK))
                Try
                    ' strAttachmentXML names the file that ImportAttachments reads.
                    RunJob(NewDBModify(), "ImportAttachments", "strAttachmentXML", xml)
                    Assert.Empty(QcSession.Dialogs.Unexpected)
                    ' The stored image must be byte-for-byte the one in the file.
                    Assert.Equal(New Byte() {9, 8, 7}, SyncSession.Mobile("SELECT Attachment FROM QMS_Attachment WHERE GUID = @p0", row.ToString).Rows(0)(0))
                    ' The QMS_Attachment anchor moves to the imported row's SyncAnchor, 4242.
                    Assert.Equal(4242L, CLng(SyncSession.Mobile("SELECT LastReceived FROM SYNC_Anchor WHERE TableName = 'QMS_Attachment'").Rows(0)(0)))
                    ' The completion text reports the count of rows added, here 1.
                    Assert.Contains(QcSession.Dialogs.Seen, Function(s) s.Contains("Attachments added: 1"))
                Finally
                    ' The answer rule is cleared, so later tests in the collection don't inherit
                    ' it.
                    QcSession.Dialogs.Answer(Nothing)
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' A spec package holds the group's PDFs and an index (DataSet OfflineSpec_group_date, table SYNC_OfflineSpec with
        ''' each PDF's name relative to the spec folder); importing it on a device registers each spec there.
        ''' </summary>
        <Fact>
        Public Sub SpecPackage_HoldsThePdfsAndTheirIndex_AndImportsOnTheDevice()
            Using SyncSession.UseMobile()
                SyncSession.Reset()
                ' A work folder with a GUID name keeps each run's files apart.
                Dim work = Path.Combine(Path.GetTempPath(), "lanvalor-specs-" & Guid.NewGuid.ToString("N"))
                Directory.CreateDirectory(work)
                ' the code builds Windows paths (folder & "\" & name); on this machine they are plain file names
                Dim specFolder = Path.Combine(work, "specs") & "\"
                Directory.CreateDirectory(specFolder)
                Directory.CreateDirectory(Path.Combine(work, "out"))
                Dim spec = Guid.NewGuid.ToString
                File.WriteAllText(specFolder & "Assessment_12.pdf", "%PDF-1.4 twelve")
                ' The spec is registered with its full path in the spec folder. The package is
                ' expected to keep only the file name.
                SyncSession.Mobile("INSERT INTO SYNC_OfflineSpec (AssessmentGUID, AssessmentID, BusinessGroup, SpecReportFile, Status, LastUpdate) VALUES (@p0, 12, 'Fruit', @p1, 1, '2026-02-01')", spec, specFolder & "Assessment_12.pdf")
                ' The spec location is saved without the trailing backslash that specFolder
                ' carries.
                QcSession.Run(Sub() SyncSession.SyncConfig.SaveConfigSetting("Sync_SpecLocation", Path.Combine(work, "specs")))
                Try
                    QcSession.Run(Sub()
                                      ' A new config and log are made only after the setting is
                                      ' saved.
                                      SyncGlobals.SyncConfig = New clsSyncConfig
                                      SyncGlobals.SyncLog = New clsSyncLog
                                  End Sub)
                    Dim packager = QcSession.Run(Function()
                                                     ' frmDownloadSpecs is never shown, so its Load
                                                     ' handler is called directly, and ProcessLog gets a
                                                     ' StringBuilder for the job to write into.
                                                     Dim f = DirectCast(Activator.CreateInstance(GetType(Lanvalor.Sync.Config.frmMain).Assembly.GetType("Lanvalor.Sync.Config.frmDownloadSpecs")), Form)
                                                     f.GetType().GetMethod("frmDownloadSpecs_Load", Flags).Invoke(f, {f, EventArgs.Empty})
                                                     f.GetType().GetField("ProcessLog", Flags).SetValue(f, New Text.StringBuilder)
                                                     Return f
                                                 End Function)
                    ' strPackageLocation sends the package into the out folder.
                    RunJob(packager, "PackageSpecs", "strPackageLocation", Path.Combine(work, "out"))

                    ' The Fruit group's package name ends in "_Fruit.zip", and exactly one such
                    ' file must be made.
                    Dim packageFile = Directory.GetFiles(Path.Combine(work, "out"), "Specs_*_Fruit.zip").Single()
                    Dim entries As New Dictionary(Of String, Byte())
                    Dim unpacked = Path.Combine(work, "unpacked")
                    Dim package As New C1.C1Zip.C1ZipFile
                    package.Open(packageFile)
                    ' The entries are extracted, then each one's bytes are read back under its
                    ' entry name.
                    package.Entries.ExtractFolder(unpacked)
                    For Each e As C1.C1Zip.C1ZipEntry In package.Entries
                        entries(e.FileName) = File.ReadAllBytes(Path.Combine(unpacked, e.FileName))
                    Next
                    package.Close()
                    ' The PDF must be packed unchanged.
                    Assert.Equal("%PDF-1.4 twelve", Text.Encoding.ASCII.GetString(entries.Single(Function(e) e.Key.EndsWith("Assessment_12.pdf")).Value))
                    Dim index As New DataSet
                    ' The index must be the package's only .xml entry.
                    index.ReadXml(New MemoryStream(entries.Single(Function(e) e.Key.EndsWith(".xml")).Value))
                    Assert.StartsWith("OfflineSpec_Fruit_", index.DataSetName)
                    Assert.Equal("SYNC_OfflineSpec", index.Tables(0).TableName)
                    ' The index stores the PDF's name without the spec folder, so a device can add
                    ' its own folder.
                    Assert.Equal("Assessment_12.pdf", index.Tables(0).Rows.Cast(Of DataRow).Single()("SpecReportFile"))

                    ' a new device: no specs yet
                    SyncSession.Mobile("DELETE FROM SYNC_OfflineSpec")
                    QcSession.Dialogs.Answer(Function(f) DialogDriver.TextOf(f).Contains("Offline spec import complete!") AndAlso DialogDriver.Reply(f, DialogResult.OK))
                    ' strOfflineSpecFile points ImportSpecs at the package made above.
                    RunJob(NewDBModify(), "ImportSpecs", "strOfflineSpecFile", packageFile)
                    ' The import joins the device's spec folder and the file name back into a full
                    ' path.
                    Assert.Equal(specFolder & "Assessment_12.pdf", SyncSession.Mobile("SELECT SpecReportFile FROM SYNC_OfflineSpec WHERE AssessmentGUID = @p0", spec).Rows(0)(0))
                    ' The package's business group is recorded as the spec's stock code group.
                    Assert.Equal("Fruit", SyncSession.Mobile("SELECT StockCodeGroup FROM SYNC_OfflineSpecStockCode").Rows(0)(0))
                Finally
                    QcSession.Dialogs.Answer(Nothing)
                    ' The saved spec location is removed, so other tests read the setting as it
                    ' was before.
                    SyncSession.Mobile("DELETE FROM SYNC_Config WHERE ConfigName = 'Sync_SpecLocation'")
                    ' Temp files whose names start with the work folder's name are deleted, and
                    ' then the work folder with everything in it.
                    For Each f In Directory.GetFiles(Path.GetTempPath(), Path.GetFileName(work) & "*")
                        File.Delete(f)
                    Next
                    Directory.Delete(work, True)
                End Try
            End Using
        End Sub
    End Class
End Namespace

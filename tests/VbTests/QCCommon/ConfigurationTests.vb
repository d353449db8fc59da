Imports System.IO
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>Configuration (clsConfig, clsRegistry, clsResources) and the Excel export (clsExportData).</summary>
    <Collection("QC")>
    Public Class ConfigurationTests
        ''' <summary>
        ''' xUnit makes a new instance per test, so each test starts the session and signs in first.
        ''' </summary>
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        <Fact>
        Public Sub ConfigOption_SavedAndReadBack()
            ' The random suffix makes each run store a value that differs from any earlier one, so
            ' reading it back proves this write took effect.
            Dim address = "manager." & Guid.NewGuid().ToString("N").Substring(0, 6) & "@lanvalor.example"
            ' UpdateSetting must return True. The value must then sit in tblConfig under OptionID
            ' 97, the row this test ties to AccountManagerEmail.
            QcSession.Run(Sub() Assert.True(New clsConfig().UpdateSetting(clsConfig.eOptionID.AccountManagerEmail, address)))
            Assert.Equal(address, CStr(QcSession.Scalar("SELECT OptionValue FROM tblConfig WHERE OptionID = 97")))
            ' A fresh clsConfig reads the value back, not the instance that wrote it.
            Assert.Equal(address, QcSession.Run(Function() New clsConfig().GetStringSetting(clsConfig.eOptionID.AccountManagerEmail)))
            Assert.Equal(GetType(String), New clsConfig().GetSettingType(clsConfig.eOptionID.AccountManagerEmail))
            ' With no value stored for LogiXmlUrl, GetSetting is expected to return 0.
            Assert.Equal(0, QcSession.Run(Function() New clsConfig().GetSetting(clsConfig.eOptionID.LogiXmlUrl)))   ' no value set
        End Sub

        ''' <summary>An option read, then changed, reads back as changed on the same instance.</summary>
        <Fact>
        Public Sub ConfigOption_ChangedAfterBeingRead()
            Dim address = "manager." & Guid.NewGuid().ToString("N").Substring(0, 6) & "@lanvalor.example"
            ' The read before the update is what this test checks: the second read on the same
            ' instance must return the new address, not the value seen first.
            Assert.Equal(address, QcSession.Run(Function()
                                                    Dim cfg As New clsConfig()
                                                    cfg.GetStringSetting(clsConfig.eOptionID.AccountManagerEmail)
                                                    cfg.UpdateSetting(clsConfig.eOptionID.AccountManagerEmail, address)
                                                    Return cfg.GetStringSetting(clsConfig.eOptionID.AccountManagerEmail)
                                                End Function))
        End Sub

        <Fact>
        Public Sub RegistryAndResources_StoredOverridesAndFallback()
            QcSession.Run(Sub()
                              Dim reg As New clsRegistry
                              ' SetValue must report success, and a separate clsRegistry must then
                              ' read the same URL. This shows the value was stored and not only
                              ' kept in the writing instance. ServerInitialised is expected to be
                              ' true afterwards.
                              Assert.True(reg.SetValue("Guidance_ServerURL", "http://127.0.0.1:5080/guidance/"))
                              Assert.Equal("http://127.0.0.1:5080/guidance/", CStr(New clsRegistry().GetValue("Guidance_ServerURL")))
                              Assert.True(reg.ServerInitialised())
                          End Sub)
            ' Deleting first leaves the insert as the only custom row for CAP_Attachments, so
            ' reruns add no duplicate. The NULL CountryLocaleID row must apply to the signed-in
            ' user.
            QcSession.Execute("DELETE FROM tblCustomResource WHERE ResourceName = 'CAP_Attachments'")
            QcSession.Execute("INSERT INTO tblCustomResource (CountryLocaleID, ResourceName, ResourceString) VALUES (NULL, 'CAP_Attachments', 'Supporting files')")
            ' One clsResources looks up both names. CAP_Attachments must come from the custom
            ' table, and MSG_SaveComplete, which has no custom row, from the built-in texts.
            Dim texts = QcSession.Run(Function()
                                          Dim res As New clsResources(SystemGlobals.myUser.UserID)
                                          Return {res.LookupResource("CAP_Attachments"), res.LookupResource("MSG_SaveComplete")}
                                      End Function)
            Assert.Equal("Supporting files", texts(0))
            Assert.False(String.IsNullOrEmpty(texts(1)))                                         ' from the embedded resources
        End Sub

        <Fact>
        Public Sub ExcelExport_WritesTheExportsSheets()
            Dim title = "Export me " & Guid.NewGuid().ToString("N").Substring(0, 6)
            ' Only the unique title matters here; the export must contain it, so the returned ID
            ' is ignored.
            CorrectiveActionTests.NewCorrectiveAction(title)
            Dim file = Path.Combine(Path.GetTempPath(), "qc-export-" & Guid.NewGuid().ToString("N") & ".xlsx")
            QcSession.Dialogs.Answer(Nothing)
            QcSession.Run(Sub()
                              Dim export As New clsExportData(SystemGlobals.myUser.UserID, "Corrective Actions")
                              Assert.True(export.EnableDateFilter)
                              Assert.Equal("CorrectiveActions.xlsx", export.SuggestedFileName(Nothing))
                              ' The call uses export type 10, no selected IDs, and dates from
                              ' yesterday to today. The new action, logged now, falls inside that
                              ' range.
                              Assert.True(export.ExportToExcel(file, 10, New Integer() {}, Date.Today.AddDays(-1), Date.Today))
                          End Sub)
            Assert.Empty(QcSession.Dialogs.Unexpected)
            ' An .xlsx is a zip, so worksheets are counted by entry name: exactly two must lie
            ' under xl/worksheets/. The title is searched across the text of every part, because
            ' cell text may sit in the shared strings part rather than in a sheet.
            Dim parts = ReadZip(file)
            Assert.Equal(2, parts.Keys.Where(Function(k) k.StartsWith("xl/worksheets/")).Count())
            Assert.Contains(title, String.Concat(parts.Values))
            IO.File.Delete(file)
        End Sub

        ''' <summary>The parts of an .xlsx (a zip) as text, read through System.IO.Compression (loaded by name).</summary>
        Private Shared Function ReadZip(file As String) As Dictionary(Of String, String)
            ' The assembly is loaded by full name at run time and driven late bound through
            ' Object, so no compile-time reference is needed. The member calls on Object compile
            ' only with Option Strict Off.
            Dim asm = Reflection.Assembly.Load("System.IO.Compression, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089")
            Dim parts As New Dictionary(Of String, String)
            Using stream = IO.File.OpenRead(file)
                Dim zip As Object = Activator.CreateInstance(asm.GetType("System.IO.Compression.ZipArchive"), stream)
                ' Each entry is read whole as text and keyed by FullName, so a repeated name would
                ' keep the last one read. Binary parts come out unreadable, but only the text is
                ' searched.
                For Each entry As Object In zip.Entries
                    Using r As New StreamReader(CType(entry.Open(), Stream))
                        parts(CStr(entry.FullName)) = r.ReadToEnd()
                    End Using
                Next
                ' The archive is disposed before the Using block closes the file stream under it.
                zip.Dispose()
            End Using
            Return parts
        End Function

        <Fact>
        Public Sub ExcelExport_OfAnotherExportType_RunsThatTypesPrerequisites()
            ' The prerequisite writes this nine-digit number and the export reads it back, so
            ' finding it in the workbook shows the prerequisite ran before the export command.
            Dim marker = New Random().Next(100000000, 999999999)
            ' Each procedure is dropped before it is created, so the test can rerun. The
            ' prerequisite inserts the marker into TEMP_Selected for the user it is given.
            QcSession.Execute("IF OBJECT_ID('TEST_ExportPrerequisite') IS NOT NULL DROP PROCEDURE TEST_ExportPrerequisite")
            QcSession.Execute("CREATE PROCEDURE TEST_ExportPrerequisite(UserID INT) INSERT INTO TEMP_Selected (UserID, SelectedID, SelectedText) VALUES (UserID, " & marker & ", 'export prerequisite')")
            QcSession.Execute("IF OBJECT_ID('TEST_ExportPrepared') IS NOT NULL DROP PROCEDURE TEST_ExportPrepared")
            ' The export command returns only the rows the prerequisite left, so its output holds
            ' the marker only if the prerequisite ran first.
            QcSession.Execute("CREATE PROCEDURE TEST_ExportPrepared(UserID INT) SELECT t.SelectedID AS Prepared FROM TEMP_Selected t WHERE t.UserID = UserID AND t.SelectedText = 'export prerequisite'")
            ' Export type 9410 is registered with the two test procedures as its command and
            ' prerequisite. Deleting first keeps a single row across reruns.
            QcSession.Execute("DELETE FROM tblExportData WHERE ExportTypeID = 9410")
            QcSession.Execute("INSERT INTO tblExportData (ExportTypeID, ExportName, ExportCommand, PrerequisiteCommands) VALUES (9410, 'Prepared export', 'TEST_ExportPrepared', 'TEST_ExportPrerequisite')")
            Dim file = Path.Combine(Path.GetTempPath(), "qc-export-" & Guid.NewGuid().ToString("N") & ".xlsx")
            QcSession.Dialogs.Answer(Nothing)
            ' The instance is built for the corrective actions export (no prerequisites) and asked for the other one.
            QcSession.Run(Sub() Assert.True(New clsExportData(SystemGlobals.myUser.UserID, "Corrective Actions").ExportToExcel(file, 9410, New Integer() {}, Date.Today.AddDays(-1), Date.Today)))
            ' The marker rows are removed from TEMP_Selected so they do not linger for the user.
            QcSession.Execute("DELETE FROM TEMP_Selected WHERE SelectedText = 'export prerequisite'")
            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Contains(marker.ToString(), String.Concat(ReadZip(file).Values))
            IO.File.Delete(file)
        End Sub
    End Class
End Namespace

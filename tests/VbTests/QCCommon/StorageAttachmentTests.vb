Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Lanvalor.QC.Common
Imports LanvalorStorage.ClientLibrary
Imports StorageApplication = LanvalorStorage.Core.Enum.Application
Imports RentaRio.Lanvalor.QC.Infrastructure.Services.LanvalorStorage
Imports Xunit

Namespace QCCommon

    ''' <summary>
    ''' Pictures of a check kept in Lanvalor Storage (its attachment row holds only the LanvalorStorageId), fetched through
    ''' 027 from the storage API stand-in by the check's alert (clsResponse.ResponseAlert, as QC Mobile calls it when a
    ''' check is completed) and by the response report's PDF export (clsResponseReport, as the alert creates it). The
    ''' stand-in (StorageApiServer of bin/StorageApi.exe) is started as the C# storage tests start it, on the URL and with
    ''' the key and secret that QRY_Get_LanvalorStorageSettings gives (this machine's settings), keeping its files in a
    ''' folder of its own.
    ''' </summary>
    <Collection("QC")>
    Public Class StorageAttachmentTests
        Private Shared _settings As DataRow
        Private Shared _storage As Object

        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
            If _settings IsNot Nothing Then Return
            _settings = QcSession.Query("EXEC QRY_Get_LanvalorStorageSettings").Rows(0)
            Dim server = Reflection.Assembly.LoadFrom(Path.Combine(QcSession.RepoRoot, "bin", "StorageApi.exe")).GetType("StorageApi.StorageApiServer")
            _storage = Activator.CreateInstance(server, New Uri(CStr(_settings("StorageApiUrl"))).Port, CStr(_settings("ApiKey")), CStr(_settings("GLSSecret")),
                                                Path.Combine(Path.GetTempPath(), "lanvalor-storage-vbtests"), Nothing)
            Try
                _storage.Start()
            Catch ex As Exception
                ' the port is taken: a stand-in started with this machine's settings (README) already serves them
            End Try
        End Sub

        Private Shared Function Picture() As Byte()
            Using bmp As New Bitmap(6, 4), ms As New MemoryStream
                bmp.SetPixel(2, 1, Color.Red)
                bmp.Save(ms, Imaging.ImageFormat.Jpeg)
                Return ms.ToArray()
            End Using
        End Function

        ''' <summary>Uploads the picture through 027 as QC does and attaches it to the check by its storage id only.</summary>
        Private Shared Function AttachStoredPicture(checkId As Integer, picture As Byte()) As KeyValuePair(Of String, Guid)
            Dim fileName = "pallet-" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".jpg"
            Dim storageId = New LanvalorStorageFileUploader(CStr(_settings("StorageApiUrl")), CStr(_settings("ApiKey")), CStr(_settings("GLSSecret"))).UploadFileToGls(fileName, picture, "qcuser")
            QcSession.Execute("INSERT INTO tblAttachment (AttachmentSourceID, SourceObjectID, AttachmentTitle, AttachmentFileName, LanvalorStorageId) VALUES (1, @p0, 'Pallet label', @p1, @p2)",
                              checkId, fileName, storageId.ToString())
            Return New KeyValuePair(Of String, Guid)(fileName, storageId)
        End Function

        ''' <summary>The check's alert as QC Mobile raises it on completing the check, with an immediate alert set-up of intake
        ''' checks to the QC Team (taken off again afterwards); returns what ResponseAlert returned.</summary>
        Private Shared Function RaiseAlert(checkId As Integer) As Boolean
            Dim setup = "Intake alert " & Guid.NewGuid().ToString("N").Substring(0, 6)
            QcSession.Execute("INSERT INTO tblNotificationSetup (NotificationName, Frequency, NotificationTypeID, AssessmentTypeID, NotificationGroupID) VALUES (@p0, 1, 1, 1, 1)", setup)
            Try
                Return QcSession.Run(Function() New clsResponse With {.ResponseID = checkId}.ResponseAlert(False))
            Finally
                QcSession.Execute("UPDATE tblNotificationSetup SET Active = 0 WHERE NotificationName = @p0", setup)
            End Try
        End Function

        ''' <summary>The base64 body of the mail's attachment whose name contains <paramref name="name"/>.</summary>
        Private Shared Function AttachmentOf(mail As String, name As String) As Byte()
            Dim lines = mail.Split({vbCrLf, vbLf}, StringSplitOptions.None)
            Dim i = Array.FindIndex(lines, Function(l) l.Contains(name))
            Assert.True(i >= 0, "no attachment " & name & " in the mail")
            While lines(i) <> "" : i += 1 : End While
            Dim body As New System.Text.StringBuilder
            i += 1
            While i < lines.Length AndAlso lines(i) <> "" AndAlso Not lines(i).StartsWith("--")
                body.Append(lines(i)) : i += 1
            End While
            Return Convert.FromBase64String(body.ToString())
        End Function

        ''' <summary>Completing a check whose picture is kept only in storage: the alert fetches it and mails it, zipped with the
        ''' check's report, to the immediate alert's group; the check is marked notified.</summary>
        <Fact>
        Public Sub ResponseAlert_MailsThePictureFetchedFromStorage()
            Dim id = OverrideTests.NewCheck()
            Dim picture = StorageAttachmentTests.Picture()
            Dim stored = AttachStoredPicture(id, picture)
            QcSession.Execute("UPDATE tblNotification SET DateSent = NOW(3) WHERE DateSent IS NULL")
            SystemGlobals.myReg.SetValue("Alert_SmtpServer", "127.0.0.1")
            SystemGlobals.myReg.SetValue("Alert_SendFrom", "qc.alerts@lanvalor.example")
            QcSession.Dialogs.Answer(Function(d) d.GetType().Name = "MessageBoxForm" AndAlso DialogDriver.TextOf(d).Contains("1 alert(s) sent!") AndAlso DialogDriver.Reply(d, DialogResult.OK))

            Assert.True(RaiseAlert(id))
            Dim mail As String
            Using smtp As New SmtpSink(25)
                Assert.True(QcSession.Run(Function() New clsActiveAlert().SendPendingAlerts()))
                mail = smtp.Messages.Single()
            End Using

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Contains("To: qc.admin@lanvalor.example, qc.inspector@lanvalor.example", mail)
            Assert.Contains("Subject: Green / ", mail)
            ' the attachment unzipped as its receiver would (with the zip library the program writes it with)
            Dim folder = Path.Combine(Path.GetTempPath(), "storage-alert-" & id)
            File.WriteAllBytes(folder & ".zip", AttachmentOf(mail, "Attachments_" & id & ".zip"))
            Dim zip As New C1.C1Zip.C1ZipFile(folder & ".zip", False)
            zip.Entries.ExtractFolder(folder)
            zip.Close()
            Assert.True(File.Exists(Path.Combine(folder, "QCCheck_" & id & ".pdf")))
            Assert.Equal(picture, File.ReadAllBytes(Path.Combine(folder, stored.Key)))
            Assert.True(CBool(QcSession.Scalar("SELECT NotificationSent FROM tblResponse WHERE ResponseID = @p0", id)))
        End Sub

        ''' <summary>The response report's PDF export, set up as the check's alert sets it up, fills its picture table from
        ''' storage before writing the PDF.</summary>
        <Fact>
        Public Sub ResponseReportExportToPDF_FillsItsPicturesFromStorage()
            Dim id = OverrideTests.NewCheck()
            Dim picture = StorageAttachmentTests.Picture()
            Dim stored = AttachStoredPicture(id, picture)
            Dim pdf = Path.Combine(Path.GetTempPath(), "storage-report-" & id & ".pdf")
            QcSession.Dialogs.Answer(Nothing)
            Dim pictures = QcSession.Run(Function()
                                             Dim report As New clsResponseReport(0) With {.AssessmentTypeId = 1, .UserID = SystemGlobals.myUser.UserID, .ResponseIds = {id}, .AppId = 4}
                                             Assert.True(report.ExportToPDF(pdf))
                                             Return report.Rpt.SubReports.First(Function(s) s.SubReportName = "ResponseReport_SubImages").SubReportDataTable
                                         End Function)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Equal("%PDF", System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(pdf), 0, 4))
            Dim row = pictures.Rows.Cast(Of DataRow).Single(Function(r) CStr(r("AttachmentFileName")) = stored.Key)
            Assert.Equal(picture, DirectCast(row("Attachment"), Byte()))
        End Sub

        ' The error path: the stored file is gone from storage. FillAttachmentFromStorageId lets the download error through;
        ' ResponseAlert's own handler logs it (High: the user is told) and returns False, so nothing is queued and the check
        ' stays un-notified for a later try.

        <Fact>
        Public Sub ResponseAlert_PictureGoneFromStorage_FailsAndLeavesTheCheckUnnotified()
            Dim id = OverrideTests.NewCheck()
            Dim stored = AttachStoredPicture(id, Picture())
            Call New FileDeleter(CStr(_settings("StorageApiUrl"))).DeleteFile(stored.Value, StorageApplication.QualityControl, CStr(_settings("ApiKey")), CStr(_settings("GLSSecret")))
            Dim last = CInt(QcSession.Scalar("SELECT COALESCE(MAX(NotificationID), 0) FROM tblNotification"))
            Dim messages As New List(Of String)
            QcSession.Dialogs.Answer(Function(d)
                                         If Not TypeOf d Is frmMessageBox Then Return False
                                         messages.Add(DialogDriver.TextOf(d))
                                         Return DialogDriver.Reply(d, DialogResult.OK)
                                     End Function)

            Assert.False(RaiseAlert(id))

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Contains(messages, Function(m) m.Contains("404"))
            Assert.Equal(0, CInt(QcSession.Scalar("SELECT COUNT(*) FROM tblNotification WHERE NotificationID > @p0", last)))
            Assert.False(CBool(QcSession.Scalar("SELECT NotificationSent FROM tblResponse WHERE ResponseID = @p0", id)))
        End Sub
    End Class
End Namespace

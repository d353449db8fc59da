Imports System.IO
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>Attachments of a corrective action: added through frmAttachments from frmLogCorrectiveAction and saved with it,
    ''' then deleted (clsAttachment).</summary>
    <Collection("QC")>
    Public Class AttachmentTests
        ''' <summary>
        ''' xUnit builds a new instance for each test, so every test starts the session and signs in
        ''' before its own steps run.
        ''' </summary>
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        <Fact>
        Public Sub AddAttachmentToCorrectiveActionThenDeleteIt()
            ' The attachment hangs on this corrective action; its ID is the SourceObjectID queried
            ' below, with AttachmentSourceID 2.
            Dim id = CorrectiveActionTests.NewCorrectiveAction("Damaged crate photo")
            ' in a folder of its own, where the file dialog starts (no pictures there for Mono's thumbnail thread to race on)
            Dim folder = Path.Combine(Path.GetTempPath(), "qc-attachments-test")
            Directory.CreateDirectory(folder)
            ' The settings class is found by its full name through reflection, and its shared
            ' Default instance is fetched with both public and non-public flags, so the lookup
            ' works whatever the property's access is. The attachment folder setting is then
            ' pointed at the test folder.
            Dim settings = GetType(clsUser).Assembly.GetType("Lanvalor.QC.Common.My.MySettings")
            Dim mySettings = settings.GetProperty("Default", Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
            settings.GetProperty("DefaultAttachmentLocation").SetValue(mySettings, folder)
            ' A six-character random suffix gives each run its own file name in the shared folder.
            ' The name without its extension is the title the saved row must carry.
            Dim file = Path.Combine(folder, "crate-" & Guid.NewGuid().ToString("N").Substring(0, 6) & ".txt")
            ' Known bytes, compared byte for byte with the stored Attachment column and again with
            ' the grid cell.
            Dim content = Text.Encoding.ASCII.GetBytes("crate 14 split along the base")
            IO.File.WriteAllBytes(file, content)
            ' The expected text comes from the same resource lookup the forms use. Only that exact
            ' message box is answered; any other message is left unanswered.
            Dim saved = SystemGlobals.myResources.LookupResource("MSG_SaveComplete")
            Dim fileShown As String = Nothing
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d Is frmAttachments Then          ' shown while its Load still asks for the file
                                             ' A 200 ms timer polls the grid instead of reading it
                                             ' at once. Each tick returns until row 0 has a
                                             ' non-null AttachmentFileName. It then stops the
                                             ' timer, records the name and clicks Close.
                                             Dim wait As New Timer With {.Interval = 200}
                                             AddHandler wait.Tick, Sub()
                                                                       Dim grid = DialogDriver.Ctl(Of UltraGrid)(d, "gridAttachment")
                                                                       If grid.Rows.Count = 0 OrElse SystemGlobals.IsNull(grid.Rows(0).Cells("AttachmentFileName").Value) Then Return
                                                                       wait.Stop()
                                                                       fileShown = CStr(grid.Rows(0).Cells("AttachmentFileName").Value)
                                                                       DialogDriver.Ctl(Of ToolStripButton)(d, "tbtnClose").PerformClick()
                                                                   End Sub
                                             wait.Start()
                                             Return True
                                         End If
                                         If TypeOf d Is frmMessageBox Then Return DialogDriver.TextOf(d) = saved AndAlso DialogDriver.Reply(d, DialogResult.OK)
                                         ' Any other dialog is taken as the file dialog and
                                         ' answered with the test file's path.
                                         Return ReportTests.AnswerFileDialog(d, file)
                                     End Function)
            ' The attachment button opens frmAttachments, which the handler above closes. Save and
            ' Close then saves the corrective action together with its attachment.
            QcSession.Run(Sub()
                              Dim f As New frmLogCorrectiveAction With {.CorrectiveActionID = id}
                              f.Show()
                              DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnAttachment").PerformClick()
                              DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSaveClose").PerformClick()
                          End Sub)
            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Equal(Path.GetFileName(file), fileShown)
            ' Deleted = 0 limits the query to live attachments. Rows(0) throws if the save stored
            ' none.
            Dim row = QcSession.Query("SELECT AttachmentID, AttachmentTitle, Attachment, CreatedByUserID FROM tblAttachment WHERE AttachmentSourceID = 2 AND SourceObjectID = @p0 AND Deleted = 0", id).Rows(0)
            Assert.Equal(Path.GetFileNameWithoutExtension(file), CStr(row("AttachmentTitle")))
            Assert.Equal(content, DirectCast(row("Attachment"), Byte()))

            Dim confirm = SystemGlobals.myResources.LookupResource("MSG_ConfirmDelete")
            ' This handler replaces the earlier one, so in this phase only the delete
            ' confirmation, answered Yes, is expected.
            QcSession.Dialogs.Answer(Function(d) TypeOf d Is frmMessageBox AndAlso DialogDriver.TextOf(d) = confirm AndAlso DialogDriver.Reply(d, DialogResult.Yes))
            QcSession.Run(Sub()
                              ' The attachments form is fed the action's attachments straight from
                              ' clsAttachment, without going through frmLogCorrectiveAction.
                              Dim a As New frmAttachments With {.AttachmentDataTable = New clsAttachment().GetAttachments(SystemGlobals.eAttachmentSource.CorrectiveAction, id)}
                              a.Show()
                              Dim grid = DialogDriver.Ctl(Of UltraGrid)(a, "gridAttachment")
                              Assert.Equal(content, DirectCast(grid.Rows(0).Cells("Attachment").Value, Byte()))
                              ' Delete acts on the selected row, so row 0 is selected first. After
                              ' the confirmation the grid must be empty.
                              grid.Rows(0).Selected = True
                              DialogDriver.Ctl(Of ToolStripButton)(a, "tbtnDelete").PerformClick()
                              Assert.Equal(0, grid.Rows.Count)
                              a.Close()
                          End Sub)
            Assert.Empty(QcSession.Dialogs.Unexpected)
            ' Deleting sets the row's Deleted flag and keeps the row, so the same AttachmentID is
            ' still found.
            Assert.True(CBool(QcSession.Scalar("SELECT Deleted FROM tblAttachment WHERE AttachmentID = @p0", row("AttachmentID"))))
            ' Only the file is removed; the folder stays for later runs.
            IO.File.Delete(file)
        End Sub
    End Class
End Namespace

Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>The viewers: diagnostics (frmDiagnostics, clsErrorLog, clsSyncLog), hotsheet (frmViewHotsheet) and guidance (frmViewGuidance).</summary>
    <Collection("QC")>
    Public Class ViewerTests
        ''' <summary>
        ''' xUnit builds a new instance of the class for each test, so every Fact starts the QC
        ''' session and signs in again before it runs.
        ''' </summary>
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        ''' <summary>Answers an input box (VB InputBox): types the text and presses OK.</summary>
        Private Shared Function AnswerInputBox(d As Form, text As String) As Boolean
            ' Finds the first text box anywhere in the dialog, at any depth. With no text box the
            ' dialog is not taken for an input box and False is returned, so the caller's handler
            ' declines it.
            Dim boxes = AllControls(d).OfType(Of TextBox).ToList()
            If boxes.Count = 0 Then Return False
            boxes(0).Text = text
            ' The OK button is found by its DialogResult or by its caption with the access-key
            ' ampersand removed, so a caption of "&OK" matches too.
            Dim ok = AllControls(d).OfType(Of Button).FirstOrDefault(Function(b) b.DialogResult = DialogResult.OK OrElse b.Text.Replace("&", "") = "OK")
            ' With no OK button, setting the form's DialogResult closes the modal dialog as if OK
            ' had been pressed.
            If ok IsNot Nothing Then ok.PerformClick() Else d.DialogResult = DialogResult.OK
            Return True
        End Function

        ''' <summary>
        ''' Walks the control tree depth first and lazily, yielding each control before its own
        ''' children, so nested panels' text boxes and buttons are reached.
        ''' </summary>
        Private Shared Iterator Function AllControls(c As Control) As IEnumerable(Of Control)
            For Each child As Control In c.Controls
                Yield child
                For Each grand In AllControls(child)
                    Yield grand
                Next
            Next
        End Function

        <Fact>
        Public Sub Diagnostics_ShowsLogsAndEmailsThem()
            ' Seeds one error-log row and one sync-log row with known texts, so each log view has
            ' a row this test can look for.
            QcSession.Execute("INSERT INTO tblErrorLog (ErrorSource, ErrorDescription, AppName) VALUES ('ViewerTests', 'Scanner not found', 'Lanvalor QC Office')")
            QcSession.Execute("INSERT INTO SYNC_Log (LogType, LogDescription) VALUES (1, 'Sync completed: 12 checks sent')")
            ' The expected confirmation is read from the resources, so the comparison follows the
            ' active language.
            Dim sent = SystemGlobals.myResources.LookupResource("MSG_EmailSent")
            ' A message box is answered only when it is the email-sent confirmation. Any other
            ' dialog is treated as the input box asking for the address, and AnswerInputBox
            ' declines it if it has no text box.
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d Is frmMessageBox Then Return DialogDriver.TextOf(d) = sent AndAlso DialogDriver.Reply(d, DialogResult.OK)
                                         Return AnswerInputBox(d, "it.support@lanvalor.example")
                                     End Function)
            Dim errors As DataTable = Nothing, syncs As DataTable = Nothing
            QcSession.Run(Sub()
                              Dim f As New frmDiagnostics
                              f.Show()
                              ' The first read takes the log the form shows on opening. Setting
                              ' the tool-strip combo to index 1 rebinds the same grid, so the
                              ' second read returns a different table: the sync log.
                              errors = DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridLog").DataSource, DataTable)
                              DialogDriver.Ctl(Of ToolStripComboBox)(f, "tcboLog").SelectedIndex = 1
                              syncs = DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridLog").DataSource, DataTable)
                              ' The email button is expected to ask for an address through the
                              ' input box, send, and then show the confirmation that the handler
                              ' above checks.
                              DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnEmail").PerformClick()
                              f.Close()
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            ' The two log tables name their text columns differently: ErrorDescription for errors
            ' and Description for syncs.
            Assert.Contains(errors.AsEnumerable(), Function(r) CStr(r("ErrorDescription")) = "Scanner not found")
            Assert.Contains(syncs.AsEnumerable(), Function(r) CStr(r("Description")) = "Sync completed: 12 checks sent")
            ' Sorting by NotificationID descending takes the newest notification to that address,
            ' so rows left by earlier runs are not matched. Rows(0) throws if nothing was sent.
            Dim mail = QcSession.Query("SELECT Subject, AttachmentTitle, Attachment FROM tblNotification WHERE SendTo = 'it.support@lanvalor.example' ORDER BY NotificationID DESC").Rows(0)
            Assert.StartsWith(SystemGlobals.ApplicationName & " Application Logs", CStr(mail("Subject")))
            Assert.EndsWith(".zip", CStr(mail("AttachmentTitle")))
            Dim zip = DirectCast(mail("Attachment"), Byte())
            Dim names = Text.Encoding.ASCII.GetString(zip)      ' entry names stand uncompressed in a zip
            ' Every zip archive begins with the "PK" signature of its first local header.
            Assert.Equal("PK", names.Substring(0, 2))
            ' Each log is expected as its own entry in the archive, named with the ErrorLog_ or
            ' SyncLog_ prefix.
            Assert.Contains("ErrorLog_", names)
            Assert.Contains("SyncLog_", names)
        End Sub

        <Fact>
        Public Sub Hotsheet_ShowsCurrentEntriesOrRecentChanges()
            ' No dialog handler is set, because no dialog should appear while the hotsheet is
            ' open.
            QcSession.Dialogs.Answer(Nothing)
            Dim current As DataTable = Nothing, changes As DataTable = Nothing
            QcSession.Run(Sub()
                              Dim f As New frmViewHotsheet
                              f.Show()
                              current = DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridView").DataSource, DataTable)
                              ' Ticking radChanges and setting a 7-day span switches the same grid
                              ' to recent changes, so the DataSource is read again afterwards.
                              DialogDriver.Ctl(Of RadioButton)(f, "radChanges").Checked = True
                              DialogDriver.Ctl(Of NumericUpDown)(f, "numDays").Value = 7
                              changes = DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridView").DataSource, DataTable)
                              f.Close()
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            ' Stock codes are sorted before comparing, so the order of the grid's rows does not
            ' matter.
            Assert.Equal({"LETICE01", "STRAW250"}, current.AsEnumerable().Select(Function(r) CStr(r("StockCode"))).OrderBy(Function(s) s).ToArray())
            Assert.Equal({"LETICE01", "TOMVINE"}, changes.AsEnumerable().Select(Function(r) CStr(r("StockCode"))).OrderBy(Function(s) s).ToArray())
        End Sub

        <Fact>
        Public Sub StartupActionLaunchesTheHotsheetOfRecentChanges()
            QcSession.Dialogs.Answer(Nothing)
            Dim days As Decimal = 0
            QcSession.Run(Sub()
                              ' The startup action is run the way it would be named in
                              ' configuration: assembly file, class and method. The form it opens
                              ' is then found among the open forms, and Single fails unless
                              ' exactly one hotsheet is open.
                              SystemGlobals.RunModuleCode("Lanvalor.QC.Common.dll", "SystemGlobals", "LaunchHotsheetView")
                              Dim f = Application.OpenForms.OfType(Of frmViewHotsheet)().Single()
                              days = DialogDriver.Ctl(Of NumericUpDown)(f, "numDays").Value
                              Assert.True(DialogDriver.Ctl(Of RadioButton)(f, "radChanges").Checked)
                              f.Close()
                          End Sub)
            Assert.Empty(QcSession.Dialogs.Unexpected)
            ' The startup path must open the changes view with a 2-day span, whatever value the
            ' form was given before.
            Assert.Equal(2D, days)
        End Sub

        <Fact>
        Public Sub Guidance_ShowsTheTextAndCloses()
            QcSession.Dialogs.Answer(Nothing)
            QcSession.Run(Sub()
                              ' GuidanceString is set before Show, so the form fills the text box
                              ' as it loads.
                              Dim f As New frmViewGuidance With {.GuidanceString = "Probe the core of three items per pallet."}
                              f.Show()
                              Assert.Equal("Probe the core of three items per pallet.", DialogDriver.Ctl(Of TextBox)(f, "txtGuidance").Text)
                              Assert.True(DialogDriver.Ctl(Of SplitContainer)(f, "splGuidance").Panel2Collapsed)
                              DialogDriver.Ctl(Of Button)(f, "btnClose").PerformClick()
                              ' Closing a modeless form that was opened with Show disposes it, so
                              ' IsDisposed proves the close button closed the form.
                              Assert.True(f.IsDisposed)
                          End Sub)
            Assert.Empty(QcSession.Dialogs.Unexpected)
        End Sub
    End Class
End Namespace

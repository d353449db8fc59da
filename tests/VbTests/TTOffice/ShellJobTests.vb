Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemClasses
Imports VbTests.Procurement
Imports Xunit

Namespace TTOffice

    ''' <summary>
    ''' The T&amp;T Office shell (frmMain) as AppGlobals.Main starts it: sign in through frmLogin, the main window,
    ''' workstation settings on F1, the server reports list, and closing (which signs out).
    ''' </summary>
    Public Class ShellJobTests

        ''' <summary>
        ''' Searches the runtime type first and then each base type in turn, so a method declared on
        ''' a base class can be reached by name, whether public or not. If no type in the chain
        ''' declares the name, m stays Nothing and the call below throws. If one type declares
        ''' overloads of the name, GetMethod throws AmbiguousMatchException.
        ''' </summary>
        Private Shared Function Invoke(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
            Dim m As MethodInfo = Nothing
            Dim t As Type = target.GetType
            While m Is Nothing AndAlso t IsNot Nothing
                m = t.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
                t = t.BaseType
            End While
            Return m.Invoke(target, args)
        End Function

        ''' <summary>
        ''' Gives both tests the frmMain tool strip tsMain: one reads its module buttons and the
        ''' other adds a button to it.
        ''' </summary>
        Private Shared Function Strip(ByVal main As Form) As ToolStrip
            Return Ctl(Of ToolStrip)(main, "tsMain")
        End Function

        ''' <summary>Answers frmLogin as a user: Admin, the seeded password, Login.</summary>
        Private Shared Function SignInAtTheLoginBox(ByVal f As Form) As Boolean
            ' Any other form is left alone; False tells the caller this handler did not answer it.
            If f.GetType.Name <> "frmLogin" Then Return False
            Dim cbo = Ctl(Of RentaRio.FlatComboBox)(f, "cboUser")
            ' First throws if the user list has no item with the text Admin, so a missing seeded
            ' user fails here rather than at PMLogin.
            cbo.SelectedItem = cbo.Items.Cast(Of RentaRio.FlatComboBoxItem)().First(Function(i) i.Text = "Admin")
            Ctl(Of TextBox)(f, "txtPassword").Text = "lanvalor"
            Ctl(Of Button)(f, "btnLogin").PerformClick()
            ' True marks the login box as answered.
            Return True
        End Function

        <Fact>
        Public Sub SignInOpensTheMainWindowAndClosingSignsOut()
            ' The database is opened before the shared form globals are read, as the shell expects
            ' a connection.
            TTCore.TTDatabase.Open()
            ' The three shared form globals are saved here and restored in Finally, even when the
            ' run fails, so later tests in the process see the values they had before this test.
            Dim oldMdi As Form = SystemGlobals.Forms.AppMDIForm, oldStrip As ToolStrip = SystemGlobals.Forms.AppToolStrip, oldBar As StatusBar = SystemGlobals.Forms.AppStatusBar
            Try
                RunTheShell()
            Finally
                SystemGlobals.Forms.AppMDIForm = oldMdi
                SystemGlobals.Forms.AppToolStrip = oldStrip
                SystemGlobals.Forms.AppStatusBar = oldBar
            End Try
        End Sub

        Private Shared Sub RunTheShell()
            Ui.Run(Sub(ui)
                       ' Yes is the preset answer for message boxes raised during this run.
                       ui.MessageBoxResult = DialogResult.Yes
                       ui.Answer = AddressOf SignInAtTheLoginBox
                       ' PMLogin succeeds only because the answer handler fills in and clicks the
                       ' login box it shows.
                       Assert.True(LoginFunctions.PMLogin())
                       Dim intSession As Integer = SystemGlobals.SessionID
                       ' The session ID issued by the sign-in must match an Active row in
                       ' PM_UserLog; the same ID is checked again after closing.
                       Assert.True(CBool(TTCore.TTDatabase.Scalar("SELECT Active FROM PM_UserLog WHERE UserLogID = " & intSession)))

                       ' The start switch /ACTION=Asm;Form;Mdi (here T&T Office's own Regions screen) opens as the main window loads.
                       SystemGlobals.gStartupAction = ";frmRegionAdmin;True"
                       ' gStartupAction is set before frmMain is created and shown, and it is read
                       ' while the window loads. The leading empty part before the first semicolon
                       ' is the assembly slot.
                       Dim main As New Lanvalor.TT.Office.frmMain
                       main.Show()
                       Ui.Pump()
                       ' It is cleared at once so no later screen or test reopens the Regions
                       ' screen.
                       SystemGlobals.gStartupAction = ""
                       ' The main window's caption carries the database server name in brackets.
                       Assert.Contains("[" & SystemGlobals.PMdb.Server & "]", main.Text)
                       ' The startup screen must load as an MDI child of this main window.
                       Assert.Same(main, SystemGlobals.Forms.GetLoadedForm("frmRegionAdmin").MdiParent)
                       ' ... with the rights its menu row gives, as a click on the row loads them.
                       Assert.True(UserGlobals.blnScreenAdd AndAlso UserGlobals.blnScreenEdit AndAlso UserGlobals.blnScreenDelete)
                       ' No licence row: no module is installed, so the menu shows no buttons.
                       Assert.Empty(Strip(main).Items.OfType(Of ToolStripDropDownButtonID))

                       ' The pump lets the close and its sign-out run before the asserts below.
                       main.Close()
                       Ui.Pump()
                       Assert.True(main.IsDisposed)
                       ' The message with caption MSG_0002 must be among those shown while
                       ' closing.
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0002"), ui.Messages)
                       ' After sign-out the shared session ID is back to 0.
                       Assert.Equal(0, SystemGlobals.SessionID)
                       ' The database is reopened before the query, so the check does not depend
                       ' on the connection state that closing the shell left behind.
                       TTCore.TTDatabase.Open()
                       ' The same log row, read by the saved session ID, is now inactive, which
                       ' shows that closing signed the user out.
                       Assert.False(CBool(TTCore.TTDatabase.Scalar("SELECT Active FROM PM_UserLog WHERE UserLogID = " & intSession)))
                   End Sub)
        End Sub

        <Fact>
        Public Sub F1OpensTheWorkstationSettings()
            TTCore.TTDatabase.SignInAdmin()
            ' Both workstation settings are saved here and written back in Finally with SaveNow,
            ' so AppSettings.xml ends as it began.
            Dim strOldType As String = SystemGlobals.mySettings("ScalesType"), strOldKiosk As String = SystemGlobals.mySettings("IsKiosk")
            Try
                Ui.Run(Sub(ui)
                           ' This handler answers only frmSettings: it picks Jadever, clears kiosk
                           ' mode and accepts.
                           ui.Answer = Function(f)
                                           If f.GetType.Name <> "frmSettings" Then Return False
                                           Dim cbo = Ctl(Of RentaRio.FlatComboBox)(f, "cboScaleType")
                                           cbo.SelectedItem = cbo.Items.Cast(Of RentaRio.FlatComboBoxItem)().First(Function(i) i.Text = "Jadever")
                                           Ctl(Of CheckBox)(f, "chkKiosk").Checked = False
                                           Ctl(Of Button)(f, "btnAccept").PerformClick()
                                           Return True
                                       End Function
                           ' The F1 path is driven by calling OnHelpRequested directly with an
                           ' empty point. The frmMain instance is never shown.
                           Invoke(New Lanvalor.TT.Office.frmMain, "OnHelpRequested", New HelpEventArgs(Drawing.Point.Empty))
                       End Sub)
                ' Saved to AppSettings.xml at once: a fresh settings object reads them back.
                Dim saved As New clsSettings
                ' A new clsSettings reads the file again, so this checks what was written, not the
                ' cached object. The Jadever choice is stored as "2".
                Assert.Equal("2", saved("ScalesType"))
                Assert.False(CBool(saved("IsKiosk")))
            Finally
                ' Restoring alone is not enough; SaveNow is also needed to rewrite the file.
                SystemGlobals.mySettings("ScalesType") = strOldType
                SystemGlobals.mySettings("IsKiosk") = strOldKiosk
                SystemGlobals.mySettings.SaveNow()
            End Try
        End Sub

        ''' <summary>
        ''' Application settings (menu 1114's action Lanvalor.TT.Common;frmSettings;False, a dialog): Clear log deletes the
        ''' error log and says so; View log then finds no log file and says that.
        ''' </summary>
        <Fact>
        Public Sub TheErrorLogButtonsSayWhatTheyDid()
            TTCore.TTDatabase.SignInAdmin()
            ' A line is written first so an error log file exists for Clear log to delete.
            SystemGlobals.ErrLog.WriteToErrLog(Nothing, "ShellJobTests", eErrorLevel.Low, "a line for Clear log")
            ' The log's text is kept so it can be appended back in Finally.
            Dim strKeep As String = File.ReadAllText(SystemGlobals.ErrLog.sErrorLog)
            Try
                ' blnClicked makes the buttons fire only on the first appearance of frmSettings.
                ' Later appearances are still answered with True, and any other form gets False.
                Dim blnClicked As Boolean = False
                Ui.Run(Sub(ui)
                           ' The screen opens as a dialog; its buttons are clicked from its own message loop, where their message boxes get answered.
                           ui.Answer = Function(f)
                                           If f.GetType.Name <> "frmSettings" OrElse blnClicked Then Return f.GetType.Name = "frmSettings"
                                           blnClicked = True
                                           ' BeginInvoke queues the clicks onto the dialog's own
                                           ' message loop, so they run after the dialog is up.
                                           ' That loop is also where the clicks' message boxes get
                                           ' answered.
                                           f.BeginInvoke(Sub()
                                                             Ctl(Of Button)(f, "btnErrorLogClear").PerformClick()
                                                             Ctl(Of Button)(f, "btnErrorLogView").PerformClick()
                                                             ' Closing the dialog ends its loop, so the Show call
                                                             ' below can return.
                                                             f.Close()
                                                         End Sub)
                                           Return True
                                       End Function
                           ' The rights of menu row 1114 are loaded first, the same way a click on
                           ' that row loads them.
                           UserGlobals.LoadFormPermissions(eApplication.PMOffice, 1114)
                           ' This call returns only after the queued clicks have run and the
                           ' dialog has closed, so the asserts below see their effects.
                           SystemGlobals.Forms.Show("frmSettings", False, "Lanvalor.TT.Common", "")
                           Assert.False(File.Exists(SystemGlobals.ErrLog.sErrorLog))
                           ' Both messages are expected in this order: clear first, then view.
                           Assert.Equal({"The error log has been cleared.", "There is no error log."}, ui.Messages)
                       End Sub)
            Finally
                ' AppendAllText creates the file again if it is missing, so the saved log text is
                ' restored even after the delete.
                File.AppendAllText(SystemGlobals.ErrLog.sErrorLog, strKeep)
            End Try
        End Sub

        ''' <summary>
        ''' The Reports button (caption M_027) gets a server-reports item; opening it lists the reports of the configured
        ''' folder (APP_Config ReportsDirectory) from the report server stand-in at APP_Config's ReportServiceURL.
        ''' </summary>
        <Fact>
        Public Sub TheReportsButtonListsTheServerReports()
            TTCore.TTDatabase.SignInAdmin()
            Dim strRoot As String = Path.Combine(Path.GetTempPath(), "lanvalor-reportserver-tests")
            ' The folder name comes from the RSFolder configuration setting; the server is given
            ' strRoot, and the reports sit in that subfolder.
            Dim strFolder As String = Path.Combine(strRoot, CStr(New clsConfig().GetSetting(clsConfig.eOptionID.RSFolder)))
            ' An Archive subfolder is created so the listing is shown to skip folders: only the
            ' two .rdl files may appear.
            Directory.CreateDirectory(Path.Combine(strFolder, "Archive"))
            ' The report's Description element is expected to become the menu item's tooltip.
            File.WriteAllText(Path.Combine(strFolder, "Weekly sales.rdl"), "<Report><Description>Sales by week</Description></Report>")
            File.WriteAllText(Path.Combine(strFolder, "Stock report.rdl"), "<Report/>")
            ' The server runs under mono with strRoot as its argument. Standard output is
            ' redirected so its first line can be read as a sign that it is ready.
            Dim server As Process = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}""", Path.Combine(QCCommon.QcSession.RepoRoot, "bin", "ReportServer.exe"), strRoot)) With {
                .UseShellExecute = False, .RedirectStandardOutput = True})
            Try
                ' ReadLine blocks until the server prints its first line, so the listing is not
                ' asked for before the server is up.
                Assert.StartsWith("ReportServer:", server.StandardOutput.ReadLine())
                Dim main As New Lanvalor.TT.Office.frmMain
                ' With no licence, no module buttons are loaded, so the Reports button (ID 27) is
                ' added by hand before LoadReportingServices looks for it.
                Dim btn As New ToolStripDropDownButtonID With {.ID = 27, .Text = SystemGlobals.myCaptions.ReadCaption("M_027")}
                Strip(main).Items.Add(btn)

                Invoke(main, "LoadReportingServices")
                ' Single throws unless exactly one drop-down item carries the C_0154 caption.
                Dim item = btn.DropDownItems.OfType(Of ToolStripMenuItemID).Single(Function(i) i.Text = SystemGlobals.myCaptions.ReadCaption("C_0154"))
                ' The click is what fills this item's submenu with the server's reports.
                item.PerformClick()

                ' The names are sorted so listing order does not matter. The .rdl extension is
                ' dropped from each item's text.
                Assert.Equal({"Stock report", "Weekly sales"}, item.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text).OrderBy(Function(s) s).ToArray())
                Assert.Equal("Sales by week", item.DropDownItems.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Weekly sales").ToolTipText)
                ' The window was never shown, so it is disposed here, not closed.
                main.Dispose()
            Finally
                ' The server is killed in Finally so it never outlives the test, even when an
                ' assert fails.
                server.Kill()
                Directory.Delete(strRoot, True)
            End Try
        End Sub

    End Class

End Namespace

Imports System.Windows.Forms
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>The menu rows (QRY_Menu) built into the tool strip by clsForms, and a menu item opening its screen by name.</summary>
    <Collection("QC")>
    Public Class MenuTests
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        <Fact>
        Public Sub MenuItemOpensItsScreen()
            Dim opened As String = Nothing
            ' frmViewHotsheet may open either as a modal dialog, caught here and recorded as
            ' "modal", or as a form found in Application.OpenForms below, recorded as "mdi". The
            ' test accepts either and only asserts that opened was set.
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d Is frmViewHotsheet Then opened = "modal " & d.Name : d.Close() : Return True
                                         Return False
                                     End Function)
            Dim items As New List(Of String)
            QcSession.Run(Sub()
                              ' A plain shown form, not an MDI container, hosts the strip for this
                              ' test.
                              Dim host As New Form
                              Dim strip As New ToolStrip
                              host.Controls.Add(strip)
                              host.Show()
                              SystemGlobals.myForms.BuildToolStrip(strip)
                              ' Only items inside the drop-downs of top-level strip items are
                              ' gathered, which is where the menu rows end up.
                              Dim all = strip.Items.OfType(Of ToolStripDropDownItem).SelectMany(Function(b) b.DropDownItems.OfType(Of ToolStripMenuItem)()).ToList()
                              items.AddRange(all.Select(Function(i) i.Text))
                              ' Each item's Tag holds its screen's form name between semicolons;
                              ' the hotsheet item is found by that name.
                              Dim item = all.FirstOrDefault(Function(i) CStr(i.Tag).Contains(";frmViewHotsheet;"))
                              ' If the item is missing, the message lists every top-level item's
                              ' type and text to show what was built.
                              Assert.True(item IsNot Nothing, strip.Items.Count & " items: " & String.Join(",", strip.Items.Cast(Of ToolStripItem).Select(Function(i) i.GetType().Name & "=" & i.Text)))
                              item.PerformClick()
                              Dim shown = Application.OpenForms.OfType(Of frmViewHotsheet)().FirstOrDefault()
                              If shown IsNot Nothing Then opened = "mdi " & shown.Name : shown.Close()
                              ' AppToolStrip is cleared before the host closes so myForms keeps no
                              ' reference to this test's strip.
                              SystemGlobals.myForms.AppToolStrip = Nothing
                              host.Close()
                          End Sub)
            Assert.Empty(QcSession.Dialogs.Unexpected)
            ' Item texts come from the menu rows, so these two names must be among them.
            Assert.Contains("Hotsheet", items)
            Assert.Contains("Corrective Action Manager", items)
            Assert.NotNull(opened)
        End Sub

        ''' <summary>The menu items (QRY_Menu's rows) that clsForms builds into a tool strip on an MDI main window.</summary>
        Private Shared Function MenuItemsOn(host As Form) As List(Of ToolStripMenuItem)
            ' SetMDIForm makes the host the main window, so screens opened from the items become
            ' its MDI children, as the diagnostics test checks.
            Dim strip As New ToolStrip
            host.Controls.Add(strip)
            SystemGlobals.myForms.SetMDIForm(host)
            SystemGlobals.myForms.BuildToolStrip(strip)
            Return strip.Items.OfType(Of ToolStripDropDownItem).SelectMany(Function(b) b.DropDownItems.OfType(Of ToolStripMenuItem)()).ToList()
        End Function

        ''' <summary>Quality Control > Diagnostics opens the logs as a screen of the main window, which stays usable.</summary>
        <Fact>
        Public Sub DiagnosticsMenuItem_OpensTheLogsInTheMainWindow()
            ' No dialog is answered here; the assert after the run requires that none turned up
            ' unexpectedly.
            QcSession.Dialogs.Answer(Nothing)
            Dim shown = QcSession.Run(Function()
                                          ' The current main window is kept because MenuItemsOn
                                          ' replaces it; the Finally block restores it so later
                                          ' tests see the original.
                                          Dim host As New Form With {.IsMdiContainer = True}, mdi = SystemGlobals.myForms.AppMDIForm
                                          host.Show()
                                          Try
                                              MenuItemsOn(host).First(Function(i) CStr(i.Tag).Contains(";frmDiagnostics;")).PerformClick()
                                              Dim f = host.MdiChildren.OfType(Of frmDiagnostics)().SingleOrDefault()
                                              ' Strings are returned so the pair can be compared
                                              ' outside the UI thread. "True","True" means the
                                              ' logs screen is a visible, enabled MDI child and
                                              ' the host is still enabled, not blocked behind a
                                              ' modal form.
                                              Return {CStr(f IsNot Nothing AndAlso f.Visible AndAlso f.Enabled), CStr(host.Enabled)}
                                          Finally
                                              ' CloseAll shuts the opened screen before the host
                                              ' is disposed.
                                              SystemGlobals.myForms.CloseAll()
                                              SystemGlobals.myForms.AppToolStrip = Nothing
                                              SystemGlobals.myForms.AppMDIForm = mdi
                                              host.Dispose()
                                          End Try
                                      End Function)
            Assert.True(QcSession.Dialogs.Unexpected.Count = 0, String.Join("; ", QcSession.Dialogs.Unexpected))
            Assert.Equal({"True", "True"}, shown)
        End Sub

        ''' <summary>The guidance pane shows what its caller gives it (a check's guidance): the menu offers no item that opens it
        ''' with nothing.</summary>
        <Fact>
        Public Sub NoMenuItemOpensAnEmptyGuidancePane()
            Dim tags = QcSession.Run(Function()
                                         Dim host As New Form With {.IsMdiContainer = True}, mdi = SystemGlobals.myForms.AppMDIForm
                                         host.Show()
                                         Try
                                             ' Only the tags are read; nothing is clicked, so no
                                             ' screen opens.
                                             Return MenuItemsOn(host).Select(Function(i) CStr(i.Tag)).ToList()
                                         Finally
                                             SystemGlobals.myForms.AppToolStrip = Nothing
                                             SystemGlobals.myForms.AppMDIForm = mdi
                                             host.Dispose()
                                         End Try
                                     End Function)
            Assert.Contains(tags, Function(t) t.Contains(";frmViewHotsheet;"))
            ' No menu row may name frmViewGuidance, since the pane is only opened by callers that
            ' hand it content.
            Assert.DoesNotContain(tags, Function(t) t.Contains(";frmViewGuidance;"))
        End Sub
    End Class
End Namespace

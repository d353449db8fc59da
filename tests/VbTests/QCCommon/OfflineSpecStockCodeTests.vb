Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports VbTests.QCMobile
Imports Xunit

Namespace QCCommon

    ''' <summary>
    ''' Offline specifications (011 frmSyncStockCodeSpecs, clsOfflineSpec) on a syncing QC Mobile device, opened from its
    ''' menu row: the stock codes whose specs are kept offline are chosen at one level, saved, and shown again.
    ''' </summary>
    Public Class OfflineSpecStockCodeTests
        Inherits MobileTest

        Public Sub New()
            MyBase.New()
            ' a device that syncs (client id 7) with spec storage "Store spec reports offline"
            Query("DELETE FROM SYNC_OfflineSpecStockCode")
            Query("DELETE FROM SYNC_OfflineSpec")
            Query("DELETE FROM SYNC_ClientGuid")
            Query("INSERT INTO SYNC_ClientGuid (ClientID, ClientGuid) VALUES (7, @p0)", Guid.NewGuid.ToString)
            SetStorage("1")
        End Sub

        Private Shared Sub SetStorage(mode As String)
            ' Deleting before inserting leaves exactly one Sync_SpecStorage row, whether or not
            ' one existed before.
            Query("DELETE FROM SYNC_Config WHERE ConfigName = 'Sync_SpecStorage'")
            Query("INSERT INTO SYNC_Config (ConfigName, ConfigValue) VALUES ('Sync_SpecStorage', @p0)", mode)
        End Sub

        Private Shared Sub CleanUp()
            ' SYNC_OfflineSpec is not cleared here; the status test deletes it itself, and the
            ' constructor empties it again before the next test.
            Query("DELETE FROM SYNC_OfflineSpecStockCode")
            Query("DELETE FROM SYNC_ClientGuid")
            Query("DELETE FROM SYNC_Config WHERE ConfigName = 'Sync_SpecStorage'")
        End Sub

        ''' <summary>Opens the screen through its menu row (clsForms builds the tool strip from QRY_Menu) into an MDI host.</summary>
        Private Shared Function OpenFromMenu(host As Form) As Form
            ' Each call builds a fresh strip on the host. Single requires exactly one menu row for
            ' the screen.
            Dim strip As New ToolStrip
            host.Controls.Add(strip)
            SystemGlobals.myForms.BuildToolStrip(strip)
            Dim item = strip.Items.OfType(Of ToolStripDropDownItem).SelectMany(Function(b) b.DropDownItems.OfType(Of ToolStripMenuItem)()) _
                            .Single(Function(i) CStr(i.Tag).Contains(";frmSyncStockCodeSpecs;"))
            item.PerformClick()
            ' Not IsDisposed skips an instance closed earlier in the same test, so the newly
            ' opened screen is returned.
            Return host.MdiChildren.Single(Function(c) TypeOf c Is frmSyncStockCodeSpecs AndAlso Not c.IsDisposed)
        End Function

        Private Shared Function NewHost() As Form
            Dim host As New Form With {.IsMdiContainer = True}
            ' The host is shown and made the main window before any menu click, so the screen
            ' opens as its MDI child.
            host.Show()
            SystemGlobals.myForms.SetMDIForm(host)
            Return host
        End Function

        Private Shared Sub CloseHost(host As Form)
            ' Children are closed first so each screen's own closing runs before the host and its
            ' strip are disposed.
            For Each c In host.MdiChildren : c.Close() : Next
            SystemGlobals.myForms.AppToolStrip = Nothing
            host.Dispose()
        End Sub

        Private Shared Function Nodes(f As Form) As IEnumerable(Of TreeNode)
            Dim all As New List(Of TreeNode)
            ' Walks depth first, adding each node before its children, so the list follows the
            ' tree's top-to-bottom order that the array asserts compare against.
            Dim walk As Action(Of TreeNodeCollection) = Sub(c)
                                                            For Each n As TreeNode In c
                                                                all.Add(n) : walk(n.Nodes)
                                                            Next
                                                        End Sub
            walk(DialogDriver.Ctl(Of TreeView)(f, "tvStockCode").Nodes)
            Return all
        End Function

        Private Shared Function Node(f As Form, text As String) As TreeNode
            ' Single throws if no node or more than one node has this text, so each text used must
            ' be unique in the tree.
            Return Nodes(f).Single(Function(n) n.Text = text)
        End Function

        Private Shared Sub Save(f As Form)
            DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSave").PerformClick()
        End Sub

        Private Shared Function SaveComplete() As Func(Of Form, Boolean)
            ' Each save ends with an frmMessageBox, answered OK; any other dialog is left
            ' unanswered.
            Return Function(d) TypeOf d Is frmMessageBox AndAlso DialogDriver.Reply(d, DialogResult.OK)
        End Function

        <Fact>
        Public Sub ChosenStockCodes_AreSaved_AndShownCheckedWhenOpenedAgain()
            QcSession.Dialogs.Answer(SaveComplete())
            Try
                QcSession.Run(Sub()
                                  Dim host = NewHost()
                                  Try
                                      Dim f = OpenFromMenu(host)
                                      Dim level = DialogDriver.Ctl(Of ComboBox)(f, "cboStockCodeLevel")
                                      Assert.True(level.Enabled)
                                      ' Index 2 is the stock-code level, stored as StockCodeLevel
                                      ' 2 in the check below. The tree then shows business group,
                                      ' sub-group and stock code.
                                      level.SelectedIndex = 2
                                      Assert.Equal({"Fruit", "Avocados", "AVO-HASS-22 Avocado Hass size 22", "Vegetables", "Beans", "BEAN-FINE-250 Fine beans 250g"},
                                                   Nodes(f).Select(Function(n) n.Text).ToArray())
                                      ' Nothing is checked at first because the constructor
                                      ' emptied the saved choices.
                                      Assert.True(Nodes(f).All(Function(n) Not n.Checked))
                                      ' Only the stock code is checked. When the screen is
                                      ' reopened, its sub-group and group come back checked as
                                      ' well.
                                      Node(f, "AVO-HASS-22 Avocado Hass size 22").Checked = True
                                      Save(f)
                                      f.Close()

                                      f = OpenFromMenu(host)
                                      level = DialogDriver.Ctl(Of ComboBox)(f, "cboStockCodeLevel")
                                      ' The saved level is restored, and the combo is locked while
                                      ' any choice is kept at that level.
                                      Assert.Equal(2, level.SelectedIndex)
                                      Assert.False(level.Enabled)
                                      Assert.Equal({"Fruit", "Avocados", "AVO-HASS-22 Avocado Hass size 22"}, Nodes(f).Where(Function(n) n.Checked).Select(Function(n) n.Text).ToArray())
                                      ' After reopening, the chosen stock code is drawn red and
                                      ' the unchosen one is not.
                                      Assert.True(Node(f, "BEAN-FINE-250 Fine beans 250g").ForeColor <> Drawing.Color.Red)
                                      Assert.Equal(Drawing.Color.Red, Node(f, "AVO-HASS-22 Avocado Hass size 22").ForeColor)
                                  Finally
                                      CloseHost(host)
                                  End Try
                              End Sub)
                ' Rows(0)(0) reads the first matching row; stock code 1 is the avocado, as the
                ' sub-group reset at the end of this file shows.
                Assert.Equal(1, Query("SELECT StockCodeID FROM SYNC_OfflineSpecStockCode WHERE StockCodeLevel = 2 AND Selected = 1").Rows(0)(0))
                ' The only dialog seen is the one completion message from the single save.
                Assert.Single(QcSession.Dialogs.Seen)
                Assert.Empty(QcSession.Dialogs.Unexpected)
            Finally
                CleanUp()
            End Try
        End Sub

        ''' <summary>Clearing every choice frees the level again; the other group's choice is untouched until then.</summary>
        <Fact>
        Public Sub ClearedChoice_IsNoLongerKept_AndTheLevelMayBeChangedAgain()
            QcSession.Dialogs.Answer(SaveComplete())
            Try
                QcSession.Run(Sub()
                                  Dim host = NewHost()
                                  Try
                                      Dim f = OpenFromMenu(host)
                                      ' Index 0 is the business-group level, whose nodes are Fruit
                                      ' and Vegetables.
                                      DialogDriver.Ctl(Of ComboBox)(f, "cboStockCodeLevel").SelectedIndex = 0
                                      Node(f, "Fruit").Checked = True
                                      Node(f, "Vegetables").Checked = True
                                      ' Saving after each change shows that unchecking one group
                                      ' removes only that group's choice.
                                      Save(f)
                                      Node(f, "Fruit").Checked = False
                                      Save(f)
                                      Assert.Equal({"Vegetables"}, Nodes(f).Where(Function(n) n.Checked).Select(Function(n) n.Text).ToArray())
                                      Node(f, "Vegetables").Checked = False
                                      ' Saving with nothing checked removes the last choice, which
                                      ' unlocks the level.
                                      Save(f)
                                      f.Close()

                                      f = OpenFromMenu(host)
                                      Dim level = DialogDriver.Ctl(Of ComboBox)(f, "cboStockCodeLevel")
                                      ' With no choice kept, no level is preselected (-1) and the
                                      ' combo can be changed again.
                                      Assert.Equal(-1, level.SelectedIndex)
                                      Assert.True(level.Enabled)
                                  Finally
                                      CloseHost(host)
                                  End Try
                              End Sub)
                ' No row is left marked Selected, so nothing is kept for the device.
                Assert.Equal(0, Query("SELECT COUNT(*) FROM SYNC_OfflineSpecStockCode WHERE Selected = 1").Rows(0)(0))
                Assert.Empty(QcSession.Dialogs.Unexpected)
            Finally
                CleanUp()
            End Try
        End Sub

        ''' <summary>
        ''' The status tab lists the specs on the device (green once downloaded: Status 30) and the checks of the chosen
        ''' stock codes that have no spec yet (no status: red).
        ''' </summary>
        <Fact>
        Public Sub StatusTab_ListsDownloadedSpecs_AndChecksOfChosenStockCodesStillWithout()
            Dim spec = Guid.NewGuid.ToString
            ' A spec for assessment 41 in Vegetables is marked as downloaded.
            Query("INSERT INTO SYNC_OfflineSpec (AssessmentGUID, AssessmentID, BusinessGroup, SpecReportFile, Status, LastUpdate) VALUES (@p0, 41, 'Vegetables', '/specs/Assessment_41.pdf', 30, NOW(3))", spec)
            ' A level-1 choice names the Avocados sub-group with no stock code, so checks of its
            ' stock codes without a spec should appear.
            Query("INSERT INTO SYNC_OfflineSpecStockCode (StockCodeLevel, StockCodeGroup, StockCodeID, Selected) VALUES (1, 'Avocados', NULL, 1)")
            ' Every dialog is left unanswered, so any dialog that appears fails the Unexpected
            ' assert below.
            QcSession.Dialogs.Answer(Function(d) False)
            Dim rows As New Dictionary(Of String, Drawing.Color)
            Try
                QcSession.Run(Sub()
                                  Dim host = NewHost()
                                  Try
                                      Dim f = OpenFromMenu(host)
                                      Dim tabs = DialogDriver.Ctl(Of TabControl)(f, "tbcOfflineSpec")
                                      tabs.SelectedTab = DialogDriver.Ctl(Of TabPage)(f, "tabStatus")
                                      ' Saving is disabled while the status tab is shown.
                                      Assert.False(DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSave").Enabled)
                                      For Each r As UltraGridRow In DialogDriver.Ctl(Of UltraGrid)(f, "gridStatus").Rows
                                          ' Rows are keyed by assessment number and keep their
                                          ' back colour for the asserts outside the UI thread.
                                          rows(r.Cells("AssessmentID").Text) = r.Appearance.BackColor
                                      Next
                                  Finally
                                      CloseHost(host)
                                  End Try
                              End Sub)
                ' Assessment 1 can only appear through the chosen Avocados sub-group, and 41 only
                ' through its spec row.
                Assert.Equal({"1", "41"}, rows.Keys.OrderBy(Function(k) k).ToArray())
                ' The expected colours come from QAFlagColour, also read on the UI thread, rather
                ' than from fixed colour values.
                Assert.Equal(QcSession.Run(Function() SystemGlobals.QAFlagColour(eQAFlag.Red)), rows("1"))
                Assert.Equal(QcSession.Run(Function() SystemGlobals.QAFlagColour(eQAFlag.Green)), rows("41"))
                Assert.Empty(QcSession.Dialogs.Unexpected)
            Finally
                ' Spec rows are removed here because CleanUp does not touch SYNC_OfflineSpec.
                Query("DELETE FROM SYNC_OfflineSpec")
                CleanUp()
            End Try
        End Sub

        <Fact>
        Public Sub StorageModeOff_SaysSo_AndOffersNoChoice()
            ' Mode "0" turns storage off for this test only. CleanUp removes the row, and the next
            ' constructor sets "1" again.
            SetStorage("0")
            Dim said As String = Nothing
            QcSession.Dialogs.Answer(Function(d)
                                         ' Keeps the text of the dialog the screen shows and
                                         ' answers it OK.
                                         said = DialogDriver.TextOf(d)
                                         Return DialogDriver.Reply(d, DialogResult.OK)
                                     End Function)
            Try
                Dim tabsShown = QcSession.Run(Function()
                                                  Dim host = NewHost()
                                                  Try
                                                      ' Find searches nested controls too. The tab control
                                                      ' still exists but is hidden, so no choice is
                                                      ' offered.
                                                      Return OpenFromMenu(host).Controls.Find("tbcOfflineSpec", True).Single().Visible
                                                  Finally
                                                      CloseHost(host)
                                                  End Try
                                              End Function)
                Assert.False(tabsShown)
                Assert.Equal("Offline specification storage mode is not enabled!", said)
            Finally
                CleanUp()
            End Try
        End Sub

        ''' <summary>Two business groups with a sub-group of the same name each show that sub-group with their own stock codes.</summary>
        <Fact>
        Public Sub SameSubGroupInTwoGroups_IsShownUnderEach()
            ' Both stock codes move into a sub-group named Organic, so the same sub-group name
            ' sits under Fruit and under Vegetables.
            Query("UPDATE tblStockCode SET StockCodeSubGroup = 'Organic' WHERE StockCodeID IN (1, 2)")
            QcSession.Dialogs.Answer(Function(d) False)
            Try
                Dim shown = QcSession.Run(Function()
                                              Dim host = NewHost()
                                              Try
                                                  Dim f = OpenFromMenu(host)
                                                  DialogDriver.Ctl(Of ComboBox)(f, "cboStockCodeLevel").SelectedIndex = 2
                                                  ' FullPath joins node texts with the tree's path
                                                  ' separator, so the two Organic nodes are told apart
                                                  ' by their parent group.
                                                  Return Nodes(f).Select(Function(n) n.FullPath).ToArray()
                                              Finally
                                                  CloseHost(host)
                                              End Try
                                          End Function)
                Assert.Equal({"Fruit", "Fruit\Organic", "Fruit\Organic\AVO-HASS-22 Avocado Hass size 22", "Vegetables", "Vegetables\Organic", "Vegetables\Organic\BEAN-FINE-250 Fine beans 250g"}, shown)
                Assert.Empty(QcSession.Dialogs.Unexpected)
            Finally
                ' The seeded sub-groups are put back so later tests see the usual tree.
                Query("UPDATE tblStockCode SET StockCodeSubGroup = 'Avocados' WHERE StockCodeID = 1")
                Query("UPDATE tblStockCode SET StockCodeSubGroup = 'Beans' WHERE StockCodeID = 2")
                CleanUp()
            End Try
        End Sub
    End Class
End Namespace

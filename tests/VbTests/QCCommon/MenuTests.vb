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
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d Is frmViewHotsheet Then opened = "modal " & d.Name : d.Close() : Return True
                                         Return False
                                     End Function)
            Dim items As New List(Of String)
            QcSession.Run(Sub()
                              Dim host As New Form
                              Dim strip As New ToolStrip
                              host.Controls.Add(strip)
                              host.Show()
                              SystemGlobals.myForms.BuildToolStrip(strip)
                              Dim all = strip.Items.OfType(Of ToolStripDropDownItem).SelectMany(Function(b) b.DropDownItems.OfType(Of ToolStripMenuItem)()).ToList()
                              items.AddRange(all.Select(Function(i) i.Text))
                              Dim item = all.FirstOrDefault(Function(i) CStr(i.Tag).Contains(";frmViewHotsheet;"))
                              Assert.True(item IsNot Nothing, strip.Items.Count & " items: " & String.Join(",", strip.Items.Cast(Of ToolStripItem).Select(Function(i) i.GetType().Name & "=" & i.Text)))
                              item.PerformClick()
                              Dim shown = Application.OpenForms.OfType(Of frmViewHotsheet)().FirstOrDefault()
                              If shown IsNot Nothing Then opened = "mdi " & shown.Name : shown.Close()
                              SystemGlobals.myForms.AppToolStrip = Nothing
                              host.Close()
                          End Sub)
            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Contains("Hotsheet", items)
            Assert.Contains("Corrective Action Manager", items)
            Assert.NotNull(opened)
        End Sub
    End Class
End Namespace

Imports Lanvalor.TT.Common

''' <summary>
''' Start page: the screens the signed-in user opened last (RecentItems.xml, newest first).
''' Double-click or Enter opens one again.
''' </summary>
Public Class frmStartup

    Private Sub frmStartup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillRecent()
    End Sub

    ''' <summary>
    ''' Activated fires each time this form becomes the active window again, so the list is reloaded
    ''' from RecentItems and shows screens opened since it was last shown.
    ''' </summary>
    Private Sub frmStartup_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        FillRecent()
    End Sub

    ''' <summary>
    ''' Rebuilds the list from scratch on every call, so calling it from both Load and Activated
    ''' never duplicates entries; a Nothing result leaves the list empty.
    ''' </summary>
    Private Sub FillRecent()
        Dim rows() As DataRow
        Dim itm As ListViewItemID

        Try
            rows = Common.SystemGlobals.Forms.RecentItems.DataRowRecentItems()
            lvwRecent.BeginUpdate()
            lvwRecent.Items.Clear()
            If rows IsNot Nothing Then
                For Each dr As DataRow In rows
                    itm = New ListViewItemID
                    ' The ID carries RecentID so OpenSelected can hand it back to OpenItem; the
                    ' displayed text is never used to find the item.
                    itm.ID = CInt(dr("RecentID"))
                    ' A null FormTitle falls back to FormName, so every row gets a caption.
                    itm.Text = If(SystemFunctions.IsNull(dr("FormTitle")), CStr(dr("FormName")), CStr(dr("FormTitle")))
                    ' "g" gives the short date plus short time in the current culture.
                    itm.SubItems.Add(CDate(dr("LastAccessed")).ToString("g"))
                    lvwRecent.Items.Add(itm)
                Next
            End If
            lvwRecent.EndUpdate()
        Catch ex As Exception
            ' Errors are logged at Low level and not shown to the user.
            Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmStartup FillRecent", eErrorLevel.Low)
        End Try
    End Sub

    Private Sub OpenSelected()
        ' With nothing selected, Enter or double-click does nothing; with several selected, only
        ' the first opens.
        If lvwRecent.SelectedItems.Count = 0 Then Exit Sub
        Common.SystemGlobals.Forms.RecentItems.OpenItem(CType(lvwRecent.SelectedItems(0), ListViewItemID).ID)
    End Sub

    Private Sub lvwRecent_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwRecent.DoubleClick
        OpenSelected()
    End Sub

    Private Sub lvwRecent_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwRecent.KeyUp
        If e.KeyCode = Keys.Enter Then OpenSelected()
    End Sub

End Class

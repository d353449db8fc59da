' Shows guidance as plain text, a web page, or both, in a split container whose first panel holds
' the text and second the browser. Load sets the font, collapses whichever panel has no content,
' and sizes the form relative to its owner. A cancelled navigation hides the browser panel, or
' closes the form when there is no text.
Imports System

Public Class frmViewGuidance
    Public GuidanceURL As String
    Public GuidanceString As String

    Private Sub frmViewGuidance_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If Not splGuidance.Panel1Collapsed Then
            txtGuidance.Focus()
            txtGuidance.Select(0, 0)
        End If
    End Sub

    Private Sub frmViewGuidance_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Any error from here on, such as a missing or non-numeric FontSize setting, is logged
            ' and the rest of Load is skipped.
            Dim newFont As New Font("Verdana", CType(QMSSettings("FontSize"), Single))
            Me.Font = newFont
            If GuidanceURL <> "" Then
                browser.Navigate(GuidanceURL)
            Else
                browser.Navigate("about:blank")
                splGuidance.Panel2Collapsed = True
            End If
            txtGuidance.Text = GuidanceString
            If txtGuidance.TextLength = 0 Then
                splGuidance.Panel1Collapsed = True
            End If

            If Not Me.Owner Is Nothing Then
                ' Example: an owner 1000 wide at left 0 gives a form 900 wide at left 50, centred,
                ' with the splitter at 225.
                Me.Width = Me.Owner.Width * 0.9
                Me.Left = Me.Owner.Left + Me.Owner.Width * 0.05
                splGuidance.SplitterDistance = Me.Width / 4
                If Not splGuidance.Panel2Collapsed Then
                    Me.Height = Me.Owner.Height * 0.9
                    Me.Top = Me.Owner.Top + Me.Owner.Height * 0.05
                Else
                    Me.Height = Me.Owner.Height * 0.5
                    Me.Top = Me.Owner.Top + Me.Owner.Height * 0.25
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewGuidance_Load", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    Private Sub browser_StatusTextChanged(sender As Object, e As EventArgs) Handles browser.StatusTextChanged
        ' Status text containing navcancl marks a navigation the browser cancelled.
        If browser.StatusText.ToString.Contains("navcancl") Then
            'If the Text Panel is visible, I will give it an opportunity to view the text
            If splGuidance.Panel1Collapsed Then
                Me.Close()
                Exit Sub
            End If

            splGuidance.Panel2Collapsed = True
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        browser.Dispose()
        Me.Close()
    End Sub

End Class

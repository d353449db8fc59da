''' <summary>
''' Shows the licence text and gates agreement. A user who has not accepted sees a bold header above
''' the body. The agree check box enables only after a vertical scroll reaches the bottom, and from
''' then on Agree follows the check box. The bottom-reached flag never resets. A user who already
''' accepted sees the body alone, with both agree controls hidden. SetFormState recomputes the
''' controls on load, on each scroll and on each check change. Agree and Cancel both just close the
''' form, so nothing here records which was pressed. Clicked links open through explorer.exe.
''' </summary>
Public Class frmEULA
    Private _reachedBottom As Boolean = False
    Private _userHasAcceptedEULA As Boolean = False
    Private _eulaText As String
    Private _headerText As String

    Sub New(Optional ByVal userHasAcceptedEULA As Boolean = False)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetEulaText()
        _userHasAcceptedEULA = userHasAcceptedEULA


    End Sub
    Private Sub SetEulaText()

        _eulaText = My.Resources.EULABody
        _headerText = My.Resources.EULAHeader

    End Sub
    Private Sub frmEULA_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If _userHasAcceptedEULA Then
            EULARichTextBox.Text = _eulaText
        Else
            Dim eulaTextWithHeading As String = _headerText & vbCrLf & vbCrLf & _eulaText
            EULARichTextBox.Text = eulaTextWithHeading
            EULARichTextBox.Select(0, _headerText.Length())
            EULARichTextBox.SelectionFont = New Drawing.Font(EULARichTextBox.Font, FontStyle.Bold)
        End If
        SetFormState()
    End Sub

    Private Sub AgreeButton_Click(sender As Object, e As EventArgs) Handles AgreeButton.Click
        Me.Close()
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub EULARichTextBox_VScroll(sender As Object, e As EventArgs) Handles EULARichTextBox.VScroll
        If ScrollBarInfo.ReachedBottom(Me.EULARichTextBox) Then
            _reachedBottom = True
        End If
        SetFormState()
    End Sub

    Private Sub AgreeCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles AgreeCheckBox.CheckedChanged
        SetFormState()
    End Sub
    Private Sub SetFormState()
        If _userHasAcceptedEULA Then
            AgreeCheckBox.Visible = False
            AgreeButton.Visible = False
        ElseIf _reachedBottom Then
            AgreeCheckBox.Enabled = True
            AgreeButton.Enabled = AgreeCheckBox.Checked
        Else
            AgreeCheckBox.Enabled = False
            AgreeButton.Enabled = False
        End If
    End Sub

    Private Sub EULARichTextBox_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles EULARichTextBox.LinkClicked
        Process.Start("explorer.exe", e.LinkText)
    End Sub
End Class

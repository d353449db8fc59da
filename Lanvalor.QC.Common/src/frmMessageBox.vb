''' <summary>
''' The message box every CustomMessageBox call shows: the caller's font, a title, an icon, the
''' buttons of a MessageBoxButtons value, and optionally a count-down that presses the default
''' button by itself.
''' </summary>
Public Class frmMessageBox

    Public Property Title As String
    Public Property Message As String
    Public Property ButtonDisplay As MessageBoxButtons = MessageBoxButtons.OK
    Public Property IconDisplay As MessageBoxIcon = MessageBoxIcon.None
    Public Property ButtonDefault As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1
    ''' <summary>
    ''' When above 0, the default button is pressed after this many seconds; its caption counts
    ''' down meanwhile.
    ''' </summary>
    Public Property AcceptDefaultAfterSeconds As Integer = 0

    Private _defaultButton As Button
    Private _defaultCaption As String
    Private _secondsLeft As Integer

    Private Sub frmMessageBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = Title
        lblMessage.Text = Message
        picIcon.Image = IconImage(IconDisplay)
        picIcon.Visible = picIcon.Image IsNot Nothing
        If Not picIcon.Visible Then
            lblMessage.Left = picIcon.Left
            lblMessage.Width += 44
        End If

        ' Buttons are listed left to right; the panel lays them out from the right (btn1 is the
        ' rightmost), so the last one given goes in btn1.
        Dim results As DialogResult()
        Select Case ButtonDisplay
            Case MessageBoxButtons.OKCancel
                results = {DialogResult.OK, DialogResult.Cancel}
            Case MessageBoxButtons.AbortRetryIgnore
                results = {DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore}
            Case MessageBoxButtons.YesNoCancel
                results = {DialogResult.Yes, DialogResult.No, DialogResult.Cancel}
            Case MessageBoxButtons.YesNo
                results = {DialogResult.Yes, DialogResult.No}
            Case MessageBoxButtons.RetryCancel
                results = {DialogResult.Retry, DialogResult.Cancel}
            Case Else
                results = {DialogResult.OK}
        End Select

        Dim buttons As Button() = {btn1, btn2, btn3}
        For i As Integer = 0 To buttons.Length - 1
            Dim index As Integer = results.Length - 1 - i
            If index >= 0 Then
                buttons(i).DialogResult = results(index)
                buttons(i).Text = ButtonText(results(index))
                buttons(i).Visible = True
            Else
                buttons(i).Visible = False
            End If
        Next

        ' Escape answers Cancel, or No, or the only button.
        If results.Contains(DialogResult.Cancel) Then
            Me.CancelButton = buttons(Array.IndexOf(results.Reverse().ToArray(), DialogResult.Cancel))
        ElseIf results.Length = 1 Then
            Me.CancelButton = btn1
        End If

        Dim defaultIndex As Integer
        Select Case ButtonDefault
            Case MessageBoxDefaultButton.Button2
                defaultIndex = 1
            Case MessageBoxDefaultButton.Button3
                defaultIndex = 2
            Case Else
                defaultIndex = 0
        End Select
        If defaultIndex >= results.Length Then defaultIndex = 0
        _defaultButton = buttons(results.Length - 1 - defaultIndex)
        Me.AcceptButton = _defaultButton
        Me.ActiveControl = _defaultButton

        ' The form grows to fit a long message, up to most of the screen's height.
        Dim textSize As Size = TextRenderer.MeasureText(Message, Me.Font, New Size(lblMessage.Width, Integer.MaxValue), TextFormatFlags.WordBreak)
        Dim extra As Integer = textSize.Height - lblMessage.Height
        If extra > 0 Then
            Me.Height = Math.Min(Me.Height + extra, CInt(Screen.PrimaryScreen.WorkingArea.Height * 0.8))
        End If

        If AcceptDefaultAfterSeconds > 0 Then
            _defaultCaption = _defaultButton.Text
            _secondsLeft = AcceptDefaultAfterSeconds
            ShowCountDown()
            tmrAccept.Start()
        End If
    End Sub

    Private Sub tmrAccept_Tick(sender As Object, e As EventArgs) Handles tmrAccept.Tick
        _secondsLeft -= 1
        If _secondsLeft <= 0 Then
            tmrAccept.Stop()
            _defaultButton.PerformClick()
        Else
            ShowCountDown()
        End If
    End Sub

    Private Sub ShowCountDown()
        _defaultButton.Text = String.Format("{0} ({1})", _defaultCaption, _secondsLeft)
    End Sub

    Private Sub frmMessageBox_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        tmrAccept.Stop()
    End Sub

    Private Shared Function IconImage(icon As MessageBoxIcon) As Image
        ' Several MessageBoxIcon names share one value (Error = Hand = Stop, and so on).
        Select Case icon
            Case MessageBoxIcon.Error
                Return SystemIcons.Error.ToBitmap()
            Case MessageBoxIcon.Question
                Return SystemIcons.Question.ToBitmap()
            Case MessageBoxIcon.Warning
                Return SystemIcons.Warning.ToBitmap()
            Case MessageBoxIcon.Information
                Return SystemIcons.Information.ToBitmap()
            Case Else
                Return Nothing
        End Select
    End Function

    Private Shared Function ButtonText(result As DialogResult) As String
        Return result.ToString()
    End Function

End Class

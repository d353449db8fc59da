' Displays a failure dialog whose font size comes from the QMSSettings "FontSize" entry and whose
' guidance text and two link buttons are filled from an optional DataRow. Callers set
' GuidanceDataRow before showing the form, because Load reads it only once. Each link button
' carries its URL in its Tag and is enabled only when that Tag is non-empty. Continue closes the
' dialog with OK.
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Common.SystemGlobals

Public Class frmResponseFailure
    'Shows the response failure dialog
    Public GuidanceDataRow As DataRow

    Private Sub frmResponseFailure_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            SystemGlobals.FormatControls(Me)
            Dim fnt = New System.Drawing.Font("Verdana", CType(Lanvalor.QC.Common.SystemGlobals.QMSSettings.Item("FontSize"), Single))
            Me.Font = fnt
            Dim fntB As System.Drawing.Font = New System.Drawing.Font(fnt, System.Drawing.FontStyle.Bold)
            lblWarning.Font = fntB
            ' Matches the warning label's height to the error icon so they line up.
            lblWarning.Height = picError.Height
            If Not GuidanceDataRow Is Nothing Then
                txtGuidance.Text = GuidanceDataRow("GuidanceString").ToString
                btnGuidance.Tag = GuidanceDataRow("GuidanceURL").ToString
                btnProcedure.Tag = GuidanceDataRow("ProcedureURL").ToString
            End If
            If IsNull(txtGuidance.Text) Then txtGuidance.Text = "(No guidance available)"
            btnGuidance.Enabled = Not IsNull(btnGuidance.Tag)
            btnProcedure.Enabled = Not IsNull(btnProcedure.Tag)
        Catch ex As Exception
            ' Load failures are logged as warnings so the dialog still opens.
            ErrLog.WriteToErrLog(ex, "frmResponseFailure Load", eErrorLevel.Warning)
        End Try
    End Sub

    Private Sub btnContinue_Click(sender As System.Object, e As System.EventArgs) Handles btnContinue.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles both link buttons; each sender's Tag holds the URL that Load gave it.
    ''' </summary>
    Private Sub btnGuidance_Click(sender As System.Object, e As System.EventArgs) Handles btnGuidance.Click, btnProcedure.Click
        Try
            Dim URL = ConvString(CType(sender, Button).Tag)
            ' An empty URL launches nothing.
            If URL <> "" Then Diagnostics.Process.Start("IExplore", URL)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmResponseFailure btnGuidance_Click", eErrorLevel.Warning)
        End Try
    End Sub
End Class

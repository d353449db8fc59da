''' <summary>
''' Dialog that gives a set of corrective actions one new status, action-taken text and comments in
''' a single update. Before showing it, the caller sets the public fields: intCurrentStatusID
''' chooses which statuses the combo loads, strCurrentStatus preselects its text, and strSelectedCAs
''' is passed unchanged as the actions to update. Both save buttons go through SaveData, which logs
''' any exception and marks the dialog as saved on success. Close then returns OK if any save
''' succeeded while the dialog was open, otherwise Cancel. A failed update shows no completion
''' message and keeps the dialog open.
''' </summary>
Public Class frmCorrectiveActionUpdate

    Public intCurrentStatusID As Integer
    Public strCurrentStatus As String
    Public strSelectedCAs As String

    Private blnHasSaved As Boolean
    Private Lookup As New clsDataLookup
    Private CorrectiveAction As New clsCorrectiveAction

#Region " Form Actions "

    Private Sub frmCorrectiveActionUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            FillUltraComboCmd(cboStatus, Lookup.GetCAStatusCommand(intCurrentStatusID))
            cboStatus.Text = strCurrentStatus
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCorrectiveActionUpdate frmCorrectiveActionUpdate_Load", eErrorLevel.Medium)
        End Try
    End Sub

    Private Sub tbtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnClose.Click
        If blnHasSaved Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If

        Me.Close()
    End Sub

    Private Sub tbtnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbtnSave.Click
        If SaveData() Then CustomMessageBox(myResources.LookupResource("MSG_SaveComplete"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub tbtnSaveClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnSaveClose.Click
        If SaveData() Then
            CustomMessageBox(myResources.LookupResource("MSG_SaveComplete"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

#End Region

#Region " Functions "

    Private Function SaveData() As Boolean
        Dim blnSuccess As Boolean = False

        Try
            If Not CorrectiveAction.UpdateMultipleCorrectiveAction(cboStatus.SelectedItem.DataValue, txtActionTaken.Text, txtComments.Text, strSelectedCAs) Then
                Exit Function
            End If

            blnSuccess = True

            blnHasSaved = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCorrectiveActionUpdate SaveData", eErrorLevel.High)
        End Try

        Return blnSuccess
    End Function

#End Region


End Class

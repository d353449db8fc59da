''' <summary>
''' Asks for the sync user name and password before the first sync (key exchange).
''' </summary>
Public Class frmLoginDetail

  Public ReadOnly Property UserName As String
    Get
      Return txtUserName.Text
    End Get
  End Property

  Public ReadOnly Property Password As String
    Get
      Return txtPassword.Text
    End Get
  End Property

  Private Sub frmLoginDetail_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    Me.Text = My.Application.Info.Description
  End Sub
End Class

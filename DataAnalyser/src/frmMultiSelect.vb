' Lets the user tick several values drawn from a SQL query and returns them to the caller through
' gMultiSelect. On load it runs gMultiSelect.SelectSQL on cnn and lists the first column of each
' row. A row is pre-checked if its value appears in the semicolon-separated
' gMultiSelect.SelectList. OK writes the checked values back to SelectList in the same format,
' while Cancel leaves SelectList unchanged. Typing in the search box selects the first item that
' starts with the typed text.
Option Strict Off
Option Explicit On
Partial Public Class frmMultiSelect
    Inherits Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmMultiSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Without a query there is nothing to list, so the form closes before FillList runs.
        If gMultiSelect.SelectSQL = vbNullString Then
            Me.Close()
            Exit Sub
        End If
        FillList()

    End Sub

    Private Sub FillList()

        Dim mySelect As SqlClient.SqlCommand
        Dim myReader As SqlClient.SqlDataReader = Nothing
        Dim f As Boolean
        Dim c As Integer

        Try
            Call Hourglass(True)
            mySelect = New SqlClient.SqlCommand(gMultiSelect.SelectSQL, cnn)
            myReader = mySelect.ExecuteReader
            Do While myReader.Read
                f = False
                If gMultiSelect.SelectList <> vbNullString Then
                    Dim str1() As String = gMultiSelect.SelectList.Split(";"c)
                    ' Each semicolon-separated entry is compared with the row's first column; with
                    ' a list of "A;B", a row whose value is "B" is added checked.
                    For c = 0 To str1.Length - 1
                        'checked item exists in the active list
                        If str1(c) = myReader(0) Then
                            f = True
                            Exit For
                        End If
                    Next
                End If
                ' The second argument sets the item's initial checked state.
                Call clstData.Items.Add(myReader(0), f)
            Loop
        Catch ex As Exception
            Call WriteToErrLog(ex, "frmMultiSelect FillList")
        Finally
            ' Closing the reader in Finally frees the shared connection even when reading throws
            ' partway.
            If Not myReader Is Nothing Then
                If Not myReader.IsClosed Then myReader.Close()
            End If
            Call Hourglass(False)
        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim n As String = ""
        Dim j As Long

        With clstData
            ' At least one item must be checked; otherwise a caption message is shown and
            ' SelectList keeps its old value.
            If .CheckedItems.Count = 0 Then
                MsgBox(myCaptions.ReadCaption(30, False), MsgBoxStyle.Exclamation, MyApp)
                Exit Sub
            End If
            ' Builds text such as "A;B;C" in checked order, the format FillList parses on the next
            ' load.
            For j = 0 To .CheckedItems.Count - 1
                If n = "" Then
                    n = .CheckedItems(j)
                Else
                    n = n & ";" & .CheckedItems(j)
                End If
            Next
            gMultiSelect.SelectList = n
            Me.Close()
        End With

    End Sub

    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged

        Dim s As String
        Dim c1 As String
        Dim i As Integer

        With clstData
            If txtSearch.Text <> "" Then
                ' Appending "*" turns the text into a prefix pattern for Like, and uppercasing
                ' both sides makes it case-insensitive, so "ab" selects "Abc"; characters such as
                ' ? or # in the text act as wildcards.
                c1 = UCase(txtSearch.Text) & "*"
                Try
                If .Items.Count > 0 Then
                    For i = 0 To .Items.Count - 1
                        s = UCase(.Items.Item(i))
                        If s Like c1 Then
                            .SelectedIndex = i
                            Exit For
                        End If
                    Next
                End If
                Catch ex As ArgumentException
                    ' A pattern such as an unclosed [ list matches nothing; the selection is left as it was.
                End Try
            Else
                ' Clearing the box clears the list selection.
                .SelectedIndex = -1
            End If
        End With

    End Sub
    Private Sub txtSearch_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.GotFocus
        ' Selecting all text on focus lets new typing replace the previous search.
        txtSearch.SelectAll()
    End Sub
End Class

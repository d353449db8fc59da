' Shows hotsheet rows in a grid, either the current set or the changes over a chosen number of
' days. The caller sets ChangeDays before the form loads: zero opens the current view, and any
' other value opens the changes view with that many days. Load sets the day spinner and a radio
' button, and the change events they raise call FillGrid, so the grid fills without a direct call.
' FillGrid gets a command from the hotsheet view object, loads its table into the grid and formats
' the date columns. Errors in Load and FillGrid are logged, not thrown.
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

Public Class frmViewHotsheet
    ''' <summary>
    ''' Read only in Load. For example, 7 opens the changes view with 7 days, and 0 opens the
    ''' current view.
    ''' </summary>
    Public ChangeDays As Integer
    Private Hotsheet As New clsHotsheetView

    Private Sub frmViewHotsheet_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        myForms.Remove(Me, False)
    End Sub

    Private Sub frmViewHotsheet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            FormatControls(Me)
            Dim fntFont As New Font("Verdana", CSng(QMSSettings("FontSize")))
            tlpView.Font = fntFont
            FormatWinGrid(gridView, False, False)
            numDays.Value = ChangeDays
            ' Checking a radio raises CheckedChanged, which refills the grid.
            If ChangeDays = 0 Then
                radCurrent.Checked = True
            Else
                radChanges.Checked = True
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewHotsheet Load", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    Private Sub tbtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnClose.Click
        Me.Close()
    End Sub

    Private Sub FillGrid()
        Try
            Hourglass(True)
            Dim cmdHotsheet As SqlClient.SqlCommand = Nothing
            If radChanges.Checked Then
                cmdHotsheet = Hotsheet.GetHotsheetCommand(CInt(numDays.Value))
            ElseIf radCurrent.Checked Then
                cmdHotsheet = Hotsheet.GetHotsheetCommand(0)
            End If
            ' With neither radio checked, the grid is cleared, and Finally still restores the
            ' cursor.
            If cmdHotsheet Is Nothing Then
                gridView.DataSource = Nothing
                Exit Sub
            End If
            Dim tblGrid As DataTable = OpenDataTable(cmdHotsheet)
            FillGridFromTable(gridView, tblGrid)
            With gridView.DisplayLayout.Bands(0)
                For i As Integer = 0 To .Columns.Count - 1
                    Select Case .Columns(i).Key
                        Case "Inserted", "Updated"
                            .Columns(i).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DateTime
                            .Columns(i).PerformAutoResize()
                    End Select
                Next
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewHotsheet FillGrid", eErrorLevel.Medium, "", False, 0)
        Finally
            Hourglass(False)
        End Try
    End Sub

    Private Sub tbtnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbtnRefresh.Click
        FillGrid()
    End Sub

    Private Sub rad_CheckedChanged(sender As Object, e As EventArgs) Handles radCurrent.CheckedChanged, radChanges.CheckedChanged
        ' Switching modes raises this for both radios, so the grid can be filled twice.
        numDays.Enabled = radChanges.Checked
        FillGrid()
    End Sub

    Private Sub numDays_ValueChanged(sender As Object, e As EventArgs) Handles numDays.ValueChanged
        FillGrid()
    End Sub
End Class

' Lets the user choose one report: on load, ReportFilter rows whose ReportName matches fill
' cboReport, and Continue stores the chosen ID in SelectedReportID and closes with OK. Callers
' must set ReportFilter and ReportName before the form loads.
Imports RentaRio

Public Class frmReportSelect
    Public ReportFilter() As DataRow
    Public ReportName As String
    Public SelectedReportID As Integer
    
#Region "Form Events"
    Private Sub frmReportSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ClearCombo(cboReport, True)
            ' If ReportFilter is Nothing, this loop throws, the Catch logs the error and the list
            ' stays empty.
            For Each selectReport As DataRow In ReportFilter
                If selectReport("ReportName") = ReportName Then
                    Dim Item As New FlatComboBoxItem(CStr(selectReport("ReportTitle")), "", "", "", CInt(selectReport("ReportID")))
                    cboReport.Items.Add(Item)
                End If
            Next
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmReportSelect_Load", eErrorLevel.Medium, "", False)
        End Try
    End Sub
#End Region

    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click
        ' When nothing is selected, the click does nothing and the dialog stays open.
        If cboReport.SelectedIndex <> -1 Then
            SelectedReportID = cboReport.ID()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class

' Shows a form where the user picks a date and report filter, then previews the hotsheet report
' for the current user. Loading sets the font, defaults the date to today and copies a default
' filter spec into the filter control. Preview builds a fresh report object from the chosen date
' and filter, then shows it. Errors in both handlers are logged, not raised.
#Region " Namespaces "
Imports Microsoft.VisualBasic
Imports System
Imports RentaRio.Lanvalor.QC.Infrastructure
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
#End Region
Public Class frmPrintHotsheet

    Private Sub frmPrintHotsheet_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        myForms.Remove(Me, False)

    End Sub
    Private Sub frmPrintHotsheet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Hourglass(True)

        Try

            FormatControls(Me)
            ' If the FontSize setting is not numeric, CSng throws, and the Catch skips the date
            ' and filter setup.
            Dim newFont As New System.Drawing.Font("Verdana", CSng(QMSSettings("FontSize")))
            Me.Font = newFont

            dtpHotsheet.Value = Date.Today

            'Get default Report spec outside of use
            Dim ReportFilterSource As clsHotsheetReport

            ' This report object only supplies the user's default filter spec.
            ReportFilterSource = New clsHotsheetReport With {.UserID = myUser.UserID}
            uxReportFilter.ReportFilterSpec = ReportFilterSource.ReportFilterSpec

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmPrintHotsheet Load", eErrorLevel.Medium, "", False, 0)
        End Try

        ' This runs after the Try/Catch, so the hourglass clears even when loading fails.
        Hourglass(False)

    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub
    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click

        Try

            Dim ReportObj As New clsHotsheetReport With {.UserID = myUser.UserID}
            ReportObj.HotsheetDate = dtpHotsheet.Value
            ' The filter bounds run from the start to the end of the picked day. The third
            ' argument is a one-element array holding 0.
            ReportObj.ReportFilterContent = uxReportFilter.ReportFilterContent.SetProperties(StartOfDate(dtpHotsheet.Value), EndOfDate(dtpHotsheet.Value), New Integer(0) {})
            ReportObj.ViewReport(Me)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmPrintHotsheet btnPreview_Click", eErrorLevel.High, "", False, 0)
        End Try

    End Sub
End Class

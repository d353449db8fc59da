''' <summary>
''' Previews a report in a print preview control and offers toolbar actions for zoom, paging, page
''' setup, printing, PDF export and emailing. MyReport must be set before the form loads: Load
''' renders the report, hands its document to the preview and applies the zoom last saved in
''' settings. Paging goes through the ChangePage property, which keeps the preview's zero-based
''' StartPage and the one-based page box in step. Closing the form clears field pictures, disposes
''' the report and removes the form from the global form list.
''' </summary>
Public Class frmViewReport
    ''' <summary>
    ''' Read by every handler here; the caller assigns it before the form is shown.
    ''' </summary>
    Public MyReport As clsReport


    ''' <summary>
    ''' Values above 2 are percentages. The values 1, 2 and -1 are layout modes. Values are stored
    ''' as integers in My.Settings.PreviewZoom and in the menu items' Tag, then cast back to this
    ''' enum.
    ''' </summary>
    Public Enum eZoomLevel
        zm400 = 400
        zm300 = 300
        zm200 = 200
        zm150 = 150
        zm100 = 100
        zm75 = 75
        zm50 = 50
        zm25 = 25
        zmPage = 1
        zmTwoPages = 2
        zmThumbnails = -1
    End Enum


#Region " Form Events "

    Private Sub frmViewReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Paired with the call in Finally, so the cursor is restored even when loading fails.
            SystemGlobals.Hourglass(True)

            ' Render it.  
            MyReport.Report.Render()

            ' Render runs first so that the document handed to the preview already holds the
            ' rendered pages.
            PrintPreview.Document = MyReport.Report.Document
            PrintPreview.Document.DefaultPageSettings.Landscape = MyReport.Report.Document.DefaultPageSettings.Landscape
            PrintPreview.Document.DefaultPageSettings.Margins.Left = MyReport.Report.Document.DefaultPageSettings.Margins.Left
            PrintPreview.Document.DefaultPageSettings.Margins.Right = MyReport.Report.Document.DefaultPageSettings.Margins.Right
            PrintPreview.Document.DefaultPageSettings.Margins.Top = MyReport.Report.Document.DefaultPageSettings.Margins.Top
            PrintPreview.Document.DefaultPageSettings.Margins.Bottom = MyReport.Report.Document.DefaultPageSettings.Margins.Bottom
            ' Forces the preview to draw in colour, whatever the report's document had.
            PrintPreview.Document.DefaultPageSettings.Color = True

            PrintPreview.Refresh()

            ' Mono sizes a tool strip text box by its text, not by its Size (50 in the designer), and leaves the box 1 px wide once laid out empty.
            txtPage.TextBox.MinimumSize = New Size(40, 0)
            ' Reads the ChangePage getter, so the box shows StartPage + 1, e.g. "1" for the first
            ' page.
            txtPage.Text = ChangePage
            txtPage.ToolTipText = "Total pages: " & MyReport.Report.Page
            lblPageCount.Text = "of " & MyReport.Report.GetPageCount

            ' A stored value that matches no enum member falls through every Case in ZoomTo and
            ' leaves the preview as it is.
            ZoomTo(My.Settings.PreviewZoom)

            SystemGlobals.myForms.Add(Me)
        Catch objException As Exception
            ErrLog.WriteToErrLog(objException, "frmViewReport Load", eErrorLevel.High)
        Finally
            SystemGlobals.Hourglass(False)
        End Try
    End Sub
#End Region

#Region " Toolbar Events "


    ''' <summary>
    ''' zm25 has no menu item in this Handles list, so it is reached only through a stored setting.
    ''' </summary>
    Private Sub Zoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Zoom_Thumbnails.Click, Zoom_TwoPages.Click, Zoom_FullPage.Click, Zoom_400.Click, Zoom_300.Click, Zoom_200.Click, Zoom_150.Click, Zoom_50.Click, Zoom_75.Click, Zoom_100.Click
        Dim myItem As ToolStripMenuItem
        myItem = CType(sender, ToolStripMenuItem)
        ' The choice is saved before it is applied, so the next preview opens at the same zoom.
        ' CInt throws if a Tag is not numeric.
        My.Settings.PreviewZoom = CInt(myItem.Tag)
        ZoomTo(CType(myItem.Tag, eZoomLevel))
    End Sub

    ''' <summary>
    ''' Modes set AutoZoom so pages fit the Rows × Columns grid. Percentages set Zoom as a factor,
    ''' e.g. zm150 gives 1.5. Each fixed case resets the grid to 1×1, so leaving thumbnail mode
    ''' shows a single page again.
    ''' </summary>
    Private Sub ZoomTo(ByVal ZoomLevel As eZoomLevel)

        Select Case ZoomLevel
            'Checking for Thumbnail
            Case eZoomLevel.zmThumbnails
                ' 3 rows × 5 columns shows 15 pages at once.
                PrintPreview.Rows = 3
                PrintPreview.Columns = 5
                PrintPreview.AutoZoom = True
            Case eZoomLevel.zmTwoPages
                PrintPreview.Rows = 1
                PrintPreview.Columns = 2
                PrintPreview.AutoZoom = True
            Case eZoomLevel.zmPage
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.AutoZoom = True
            Case eZoomLevel.zm25
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.Zoom = 0.25
            Case eZoomLevel.zm50
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.Zoom = 0.5
            Case eZoomLevel.zm75
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.Zoom = 0.75
            Case eZoomLevel.zm150
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.Zoom = 1.5
            Case eZoomLevel.zm200
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.Zoom = 2
            Case eZoomLevel.zm300
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.Zoom = 3
            Case eZoomLevel.zm400
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.Zoom = 4
            Case eZoomLevel.zm100
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.Zoom = 1
        End Select
    End Sub

    Private Sub btnReportClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportClose.Click
        Me.Close()
        ' The form that opened the report is shown again only when one was recorded.
        If MyReport.SourceForm IsNot Nothing Then MyReport.SourceForm.Show()
    End Sub

    Private Sub btnReportPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportPrint.Click
        Try
            With Me.PrintReport
                .Document = MyReport.Report.Document
                ' Lets the user choose the current page or a page range in the print dialog.
                .AllowCurrentPage = True
                .AllowSomePages = True
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' Printing uses the printer settings the dialog wrote into the document.
                    .Document.Print()
                End If
            End With
        Catch objException As Exception
            ErrLog.WriteToErrLog(objException, "frmViewReport btnReportPrint_Click", eErrorLevel.High)
        End Try
    End Sub

    Private Sub btnReportExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportExport.Click
        Me.SaveFileDialog.DefaultExt = ".pdf"
        Dim myText As String
        ' Without a title, every "rpt" is removed from the report name, e.g. "rptDefects" becomes
        ' "Defects".
        If MyReport.Report.ReportInfo.Title <> "" Then myText = MyReport.Report.ReportInfo.Title Else myText = Replace(MyReport.Report.ReportName, "rpt", "")
        Me.SaveFileDialog.FileName = myText
        Me.SaveFileDialog.Filter = "PDF File|*.pdf"
        Me.SaveFileDialog.FilterIndex = 1
        If Me.SaveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            myText = Me.SaveFileDialog.FileName
            Try
                ' A failed export is only logged; the user sees no message.
                MyReport.Report.RenderToFile(myText, C1.C1Report.FileFormatEnum.Pdf)
            Catch objException As Exception
                ErrLog.WriteToErrLog(objException, "frmViewReport btnReportExport_Click", eErrorLevel.Medium)
            End Try
        End If

    End Sub

    Private Sub btnReportFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportFirst.Click
        ' ChangePage takes zero-based page indexes, so 0 is the first page.
        ChangePage = 0
    End Sub
    Private Sub btnReportNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportNext.Click
        ' The setter has no upper bound, so stopping at the last page is left to the preview
        ' control.
        ChangePage = PrintPreview.StartPage + 1
    End Sub
    Private Sub btnReportPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportPrevious.Click
        ChangePage = PrintPreview.StartPage - 1
    End Sub
    Private Sub btnReportLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportLast.Click
        ' Uses Report.Page as the page count, the same value shown in the tooltip, so Page - 1 is
        ' the last zero-based index.
        ChangePage = MyReport.Report.Page - 1
    End Sub

    Private Sub btnReportSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportSetup.Click
        With Me.PageSetupDialog
            .Document = Me.PrintPreview.Document
            ' Any result other than Cancel applies the edited settings and redraws the preview.
            If .ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                Me.PrintPreview.Document = .Document
                Me.PrintPreview.Refresh()
            End If
        End With

    End Sub


    ''' <summary>
    ''' The getter is one-based and the setter zero-based. Typing 5 sets 4, StartPage becomes 4 and
    ''' the box shows "5". Negative values are clamped to 0. The box is refilled from StartPage, so
    ''' it shows whatever page the control actually accepted.
    ''' </summary>
    Private Property ChangePage() As Integer
        Get
            Return PrintPreview.StartPage + 1
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then value = 0
            PrintPreview.StartPage = value
            txtPage.Text = PrintPreview.StartPage + 1
        End Set
    End Property

    Private Sub txtPage_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPage.GotFocus
        txtPage.SelectAll()
    End Sub

    Private Sub txtPage_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPage.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Converts the typed one-based number to zero-based. An empty box gives -1, which the
            ' setter clamps to the first page.
            ChangePage = NullToZero(txtPage.Text) - 1
        End If
    End Sub

    Private Sub btnReportZoom_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReportZoom.ButtonClick
        ' Clicking the main part of the split button also opens its menu.
        btnReportZoom.ShowDropDown()
    End Sub

    ''' <summary>
    ''' Logs the exception carried by the report's error event.
    ''' </summary>
    Private Sub Report_ReportError(ByVal sender As Object, ByVal e As C1.C1Report.ReportEventArgs)
        ErrLog.WriteToErrLog(e.Exception, _
                             "frmViewReport Report_ReportError", _
                             eErrorLevel.High)
    End Sub

    Private Sub frmViewReport_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Picture references are cleared on each field before the report is disposed.
            For Index As Int32 = 0 To MyReport.Report.Fields.Count - 1
                If MyReport.Report.Fields.Item(Index).Picture IsNot Nothing Then
                    MyReport.Report.Fields.Item(Index).Picture = Nothing
                End If
            Next
            MyReport.Report.Dispose()
        Catch objException As Exception
            ErrLog.WriteToErrLog(objException, _
                                 "frmViewReport frmViewReport_FormClosed", _
                                 eErrorLevel.Medium, _
                                 , True)
        End Try
        ' Sits outside the Try, so the form leaves the global list even when disposal fails.
        myForms.Remove(Me)
    End Sub


    Private Sub btnReportEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportEmail.Click
        Try
            Dim myAttach As String
            If MyReport.Report.ReportInfo.Title <> "" Then
                ' Builds the temporary PDF name the same way export builds its default name: the
                ' title, or the report name without "rpt".
                myAttach = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & MyReport.Report.ReportInfo.Title & ".pdf"
            Else
                myAttach = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & Replace(MyReport.Report.ReportName, "rpt", "") & ".pdf"
            End If

            MyReport.Report.RenderToFile(myAttach, C1.C1Report.FileFormatEnum.Pdf)

            ' Dialogue to ask for email address
            Dim input As String = ""
            ' Asks again until the answer contains "@" or is empty. Cancelling the InputBox
            ' returns "", which ends the loop.
            Do
                input = InputBox(myResources.LookupResource("MSG_SendEmail"), SystemGlobals.ApplicationName)
            Loop Until input.Contains("@") Or input = ""

            If input = "" Then
                MessageBox.Show(myResources.LookupResource("MSG_SendEmailCancel"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' On cancel, the temporary PDF is deleted before leaving.
                If System.IO.File.Exists(myAttach) Then System.IO.File.Delete(myAttach)
                Exit Sub
            End If

            Dim fInfo As New System.IO.FileInfo(myAttach)
            Dim myMail As New clsActiveAlert
            myMail.SendTo = input
            ' The subject uses only the file name, not the temp folder path.
            myMail.Subject = "Lanvalor QC Report: " & fInfo.Name
            myMail.Message = "Report attached"
            myMail.Attachments.Add(myAttach)
            ' The success message appears only when CreateAlert returns True. The temporary file
            ' is deleted afterwards in either case.
            If myMail.CreateAlert Then
                MessageBox.Show(myResources.LookupResource("MSG_EmailSent"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            If System.IO.File.Exists(myAttach) Then
                ' A failed delete is logged at low level here and never reaches the outer handler.
                Try
                    System.IO.File.Delete(myAttach)
                Catch objException As Exception
                    ErrLog.WriteToErrLog(objException, "frmViewReport btnReportEmail_Click Delete attachment", eErrorLevel.Low, , True)
                End Try
            End If
        Catch objException As Exception
            ErrLog.WriteToErrLog(objException, "frmViewReport btnReportEmail_Click", eErrorLevel.Medium)
        End Try


    End Sub

#End Region

End Class

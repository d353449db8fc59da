' Loads a named report definition from the ReportXml document, binds a DataTable and up to two
' subreport tables to it, sets either custom or A4 paper, renders it, and then shows it in the
' preview control or sends it straight to a printer. ViewReport must run first, because the print,
' export, email, paging and drawing code all read the rendered Report and the mReportSize it
' stores. Paging goes through the ChangePage property, which keeps the zero-based
' PrintPreview.StartPage and the one-based page box in step. The chosen zoom is stored under the
' "PreviewZoom" setting and reused by the next preview, and copies and collate choices are stored
' per report name.
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D

Public Class frmReports

#Region " Private Data and parameters "
    ''' <summary>
    ''' Read for the KioskPrinterDialog option when printing directly and for the HasDataSyncService
    ''' option when emailing.
    ''' </summary>
    Dim myConfig As New clsConfig
    ''' <summary>
    ''' Set by ViewReport and read by DoDrawing, so it must be assigned before any page reaches
    ''' PrintDocument1_PrintPage.
    ''' </summary>
    Private mReportSize As clsCustomReportSize
    Public sMailTo As String
    Public sMailCC As String
    Public sMailBCC As String
    Public sSubject As String
    Public sReportName As String
    ''' <summary>
    ''' The calling form, hidden while the preview is shown; ViewReport makes it visible again when
    ''' there is no data, no printer, or an error.
    ''' </summary>
    Public frmHide As Form
    ''' <summary>
    ''' Must be assigned before ViewReport, because Report.Load reads the report definition from
    ''' this document.
    ''' </summary>
    Public ReportXml As Xml.XmlDocument
    ''' <summary>
    ''' Prefilled as the default answer in the email address prompt.
    ''' </summary>
    Public EmailToDefault As String
#End Region

    ''' <summary>
    ''' Values above 2 are percentages; zmPage (1), zmTwoPages (2) and zmThumbnails (-1) are layout
    ''' modes. The zoom menu items carry these numbers in their Tag.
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

    ''' <summary>
    ''' Shared handler for every zoom menu item: the item's Tag holds the eZoomLevel number, which
    ''' is saved as text so the next ViewReport opens at the same zoom.
    ''' </summary>
    Private Sub Zoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Zoom_Thumbnails.Click, Zoom_TwoPages.Click, Zoom_FullPage.Click, Zoom_50.Click, Zoom_75.Click, Zoom_100.Click, Zoom_150.Click, Zoom_200.Click, Zoom_300.Click, Zoom_400.Click
        Dim m As System.Windows.Forms.ToolStripMenuItem
        Dim z As eZoomLevel

        m = CType(sender, System.Windows.Forms.ToolStripMenuItem)
        ' For example, a Tag of "150" gives zm150, which ZoomTo turns into a Zoom of 1.5.
        z = CInt(m.Tag)
        mySettings("PreviewZoom") = CStr(m.Tag)

        ZoomTo(z)
    End Sub

    ''' <summary>
    ''' Fixed percentages show one page at Zoom = percent / 100 (zm75 gives 0.75). The page modes
    ''' turn on AutoZoom with a grid of 1x1, 1x2, or 3 rows by 5 columns (15 thumbnails). A number
    ''' outside the enum matches no case and leaves the preview unchanged.
    ''' </summary>
    Private Sub ZoomTo(ByVal ZoomLevel As eZoomLevel)
        Select Case ZoomLevel
            Case eZoomLevel.zm150
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.Zoom = 1.5
            Case eZoomLevel.zm200
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.Zoom = 2
            Case eZoomLevel.zm25
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.Zoom = 0.25
            Case eZoomLevel.zm300
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.Zoom = 3
            Case eZoomLevel.zm400
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.Zoom = 4
            Case eZoomLevel.zm50
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.Zoom = 0.5
            Case eZoomLevel.zm75
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.Zoom = 0.75
            Case eZoomLevel.zm100
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.Zoom = 1
            Case eZoomLevel.zmPage
                PrintPreview.Rows = 1
                PrintPreview.Columns = 1
                PrintPreview.AutoZoom = True
            Case eZoomLevel.zmTwoPages
                PrintPreview.Rows = 1
                PrintPreview.Columns = 2
                PrintPreview.AutoZoom = True
            Case eZoomLevel.zmThumbnails
                PrintPreview.Rows = 3
                PrintPreview.Columns = 5
                PrintPreview.AutoZoom = True
        End Select
    End Sub

    ''' <summary>
    ''' Returns the report's PrintDocument only when printing with a dialog wanted (kiosk option 1
    ''' or blnUsePrinterDialog), so the caller can show its own printer dialog. Every other path
    ''' returns Nothing, including empty data, no installed printers, a cancelled invalid printer,
    ''' and any exception.
    ''' </summary>
    Function ViewReport(ByVal ReportName As String, ByVal ReportData As DataTable, ByVal myReportSize As clsCustomReportSize, Optional ByVal CallingForm As Form = Nothing, Optional ByVal blnPrint As Boolean = False, _
        Optional ByVal intNoCopies As Integer = 1, Optional ByVal SubReportName As String = Nothing, Optional ByVal SubReportData As DataTable = Nothing, Optional ByVal PrinterName As String = "", Optional ByVal blnUsePrinterDialog As Boolean = False, _
        Optional ByVal SubReportName2 As String = Nothing, Optional ByVal SubReportData2 As DataTable = Nothing) As Printing.PrintDocument
        Dim myReport As clsReports
        Dim myZoom As eZoomLevel

        ViewReport = Nothing

        Try
            'Hide the parent form
            If Not blnPrint Then
                If Not CallingForm Is Nothing Then
                    frmHide = CallingForm
                    frmHide.Hide()
                    ' Hiding a modal form ends its dialog; Mono then leaves the forms the dialog disabled (the main window, its screens) disabled.
                    If frmHide.Modal Then For Each f As Form In Application.OpenForms : f.Enabled = True : Next
                End If
            End If

            ' An empty table stops before anything is loaded: the form closes and the hidden
            ' caller is shown again.
            If ReportData.Rows.Count <= 0 Then
                MsgBox(myCaptions.ReadCaption("MSG_0028"), MsgBoxStyle.Information, AppGlobals.MyApp)
                Me.Close()
                If Not frmHide Is Nothing Then frmHide.Visible = True
                Exit Function
            End If

            If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count <= 0 Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0128"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
                If Not frmHide Is Nothing Then frmHide.Visible = True
                Exit Function
            End If

            ' The name is also stored in ReportName because the per-report print settings keys and
            ' the export and email file names are built from it.
            Report.Load(ReportXml, ReportName)
            Report.ReportName = ReportName
            Report.DataSource.Recordset = ReportData
            ' SubReportName2 is only used when SubReportName is also given; each name must match a
            ' field in the report that holds a subreport.
            If SubReportName <> Nothing Then
                If SubReportName2 <> Nothing Then
                    Report.Fields(SubReportName).Subreport.DataSource.Recordset = SubReportData
                    Report.Fields(SubReportName2).Subreport.DataSource.Recordset = SubReportData2
                Else
                    Report.Fields(SubReportName).Subreport.DataSource.Recordset = SubReportData
                End If
            End If

            mReportSize = myReportSize
            ' Custom sizes and all four margins come from clsCustomReportSize; otherwise the paper
            ' is A4 and the margins are not set here.
            If mReportSize.CustomSize Then
                'Change to Custom Paper
                Report.Layout.PaperSize = Printing.PaperKind.Custom
                Report.Layout.CustomHeight = mReportSize.CustomHeight
                Report.Layout.CustomWidth = mReportSize.CustomWidth
                Report.Layout.MarginTop = mReportSize.MarginTop
                Report.Layout.MarginLeft = mReportSize.MarginLeft
                Report.Layout.MarginRight = mReportSize.MarginRight
                Report.Layout.MarginBottom = mReportSize.MarginBottom
            Else
                Report.Layout.PaperSize = Printing.PaperKind.A4
            End If

            ' Rendering comes before the logo load and before Report.Document, Report.Page and
            ' Report.PageImages are read below.
            Report.Render()
            myReport = New clsReports
            myReport.LoadReportLogo(Report)

            PrintPreview.Document = Report.Document
            PrintPreview.Document.DefaultPageSettings.Landscape = Report.Document.DefaultPageSettings.Landscape
            PrintPreview.Document.DefaultPageSettings.Margins.Left = Report.Document.DefaultPageSettings.Margins.Left
            PrintPreview.Document.DefaultPageSettings.Margins.Right = Report.Document.DefaultPageSettings.Margins.Right
            PrintPreview.Document.DefaultPageSettings.Margins.Top = Report.Document.DefaultPageSettings.Margins.Top
            PrintPreview.Document.DefaultPageSettings.Margins.Bottom = Report.Document.DefaultPageSettings.Margins.Bottom
            ' Colour is forced on for every preview and print.
            PrintPreview.Document.DefaultPageSettings.Color = True
            PrintPreview.Refresh()

            If Not blnPrint Then
                ' Mono sizes a tool strip text box by its text, not by its Size (40 in the resources), and leaves the box 1 px wide once laid out empty.
                txtPage.TextBox.MinimumSize = New Size(40, 0)
                ' Reading ChangePage gives StartPage + 1, so a fresh preview shows the page number
                ' of the current start page.
                txtPage.Text = ChangePage
                txtPage.ToolTipText = "Total pages: " & Report.Page
                lblPageCount.Text = "of " & Report.PageImages.Count

                ' With no stored zoom, 100% is used and saved so that later previews find a value.
                If mySettings("PreviewZoom") = Nothing Then
                    mySettings("PreviewZoom") = eZoomLevel.zm100
                    myZoom = eZoomLevel.zm100
                Else
                    myZoom = CInt(mySettings("PreviewZoom"))
                End If

                ZoomTo(myZoom)
                SystemGlobals.Forms.Add(Me, SystemGlobals.Forms.AppMDIForm)
            Else
                ' The name is checked with a fresh PrinterSettings. If it is invalid, OK keeps the
                ' document's current printer, while Cancel returns Nothing without printing.
                If PrinterName <> "" Then
                    Dim oCheckPrinter As New PrinterSettings
                    oCheckPrinter.PrinterName = PrinterName
                    If oCheckPrinter.IsValid = True Then
                        PrintPreview.Document.PrinterSettings.PrinterName = PrinterName
                    ElseIf MessageBox.Show("Printer name is invalid. Would you like to continue to try to print?", SystemFunctions.ConvString(AppGlobals.MyApp), MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then
                        Exit Function
                    End If
                End If

                'Far east preview crashes problem
                If intNoCopies <= 0 Then intNoCopies = 1
                ' A count of zero or below becomes 1; for example, intNoCopies = 0 prints one
                ' copy.
                PrintPreview.Document.PrinterSettings.Copies = intNoCopies

                ' The kiosk option is checked first. Both it and blnUsePrinterDialog hand the
                ' document back unprinted.
                If myConfig.GetSetting(clsConfig.eOptionID.KioskPrinterDialog) = 1 Then
                    ViewReport = PrintPreview.Document
                ElseIf blnUsePrinterDialog Then
                    ViewReport = PrintPreview.Document
                Else
                    ' Assigning through the WithEvents field attaches PrintDocument1_PrintPage to
                    ' this document, so DoDrawing runs for each page it prints.
                    PrintDocument1 = PrintPreview.Document
                    PrintDocument1.Print()
                    ViewReport = Nothing
                End If
            End If

        Catch ex As Exception
            ' Errors are logged, not raised; the caller is shown again and the function returns
            ' Nothing.
            ErrLog.WriteToErrLog(ex, "frmReports ViewReport", eErrorLevel.High, "", False)
            If Not frmHide Is Nothing Then frmHide.Visible = True
        End Try
    End Function

    Private Sub btnReportClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportClose.Click
        ' Only unregisters the form from SystemGlobals.Forms; it does not close it here.
        SystemGlobals.Forms.Remove(Me)
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        DoDrawing(e.Graphics)
    End Sub

    ''' <summary>
    ''' Acts only when the size is custom and RotateTransform is above zero. It clears the page to
    ''' white, then draws the first rendered page image (index 0) on every printed page. The origin
    ''' is shifted before rotating, so the image turns about the point (TranslateTransformX,
    ''' TranslateTransformY), not about the page corner.
    ''' </summary>
    Private Sub DoDrawing(ByVal e As Graphics)
        'NOTE: Only works for custom size ATM as its for the kiosk
        'Do NOT rotate the image if the degrees has not been set
        If mReportSize.CustomSize And mReportSize.RotateTransform > 0 Then
            e.Clear(Color.White)
            e.SmoothingMode = SmoothingMode.HighQuality
            e.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
            Dim image As Imaging.Metafile
            image = Report.PageImages.Item(0)
            e.TranslateTransform(mReportSize.TranslateTransformX, mReportSize.TranslateTransformY)
            e.RotateTransform(Convert.ToSingle(mReportSize.RotateTransform))
            e.DrawImage(image, 0, 0)
        End If
    End Sub

    Private Sub btnReportPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportPrint.Click
        Dim myPrnDialog As PrintDialog

        Try
            ' Copies and collate are restored from settings keyed "<ReportName>_Copies" and
            ' "<ReportName>_Collate", and saved back only after OK.
            myPrnDialog = PrintReport
            myPrnDialog.Document = Report.Document
            myPrnDialog.AllowCurrentPage = True
            myPrnDialog.AllowSomePages = True
            If mySettings(Report.ReportName & "_Copies") <> Nothing Then myPrnDialog.PrinterSettings.Copies = mySettings(Report.ReportName & "_Copies")
            If mySettings(Report.ReportName & "_Collate") <> Nothing Then myPrnDialog.PrinterSettings.Collate = mySettings(Report.ReportName & "_Collate")

            If myPrnDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                mySettings(Report.ReportName & "_Copies") = myPrnDialog.PrinterSettings.Copies
                mySettings(Report.ReportName & "_Collate") = myPrnDialog.PrinterSettings.Collate
                ' Printing through PrintDocument1 also runs DoDrawing for each page.
                PrintDocument1 = myPrnDialog.Document
                PrintDocument1.Print()
            End If
            myPrnDialog = Nothing
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "btnReportPrint_Click", eErrorLevel.High, "", False)
        End Try
    End Sub

    Private Sub btnReportExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportExport.Click
        Dim myFileName As String

        'Always choose PDF so everything shows
        SaveFileDialog.DefaultExt = ".pdf"
        If Report.ReportInfo.Title <> "" Then
            myFileName = Report.ReportInfo.Title
        Else
            myFileName = Replace(Report.ReportName, "rpt", "")
        End If
        SaveFileDialog.FileName = myFileName
        SaveFileDialog.Filter = "PDF File|*.pdf|Excel sheet|*.xls"
        SaveFileDialog.FilterIndex = 1

        If SaveFileDialog.ShowDialog() = DialogResult.OK Then
            myFileName = SaveFileDialog.FileName
            Try
                ' The extension check ignores case, so "Out.XLS" goes to Excel; any other name,
                ' with or without an extension, is written as PDF.
                If myFileName.EndsWith(".xls", True, gCurrentCulture) Then
                    Report.RenderToFile(myFileName, C1.C1Report.FileFormatEnum.Excel)
                Else
                    Report.RenderToFile(myFileName, C1.C1Report.FileFormatEnum.PDF)
                End If
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmReports btnReportExport_Click", eErrorLevel.Medium, "", False)
            End Try
        End If
    End Sub

    Private Sub btnReportFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportFirst.Click
        ' StartPage is zero-based, so 0 is the first page.
        ChangePage = 0
    End Sub

    Private Sub btnReportNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportNext.Click
        ' ChangePage clamps only below zero; no upper limit is applied here.
        ChangePage = PrintPreview.StartPage + 1
    End Sub

    Private Sub btnReportPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportPrevious.Click
        ' On the first page this gives -1, which ChangePage turns into 0.
        ChangePage = PrintPreview.StartPage - 1
    End Sub

    Private Sub btnReportLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportLast.Click
        ' Report.Page is used as the page count, so the last zero-based start page is one less.
        ChangePage = Report.Page - 1
    End Sub

    Private Sub btnReportSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportSetup.Click
        With PageSetupDialog
            .Document = PrintPreview.Document
            ' Cancel leaves the document as it was; OK puts the edited document back and redraws
            ' the preview.
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
            PrintPreview.Document = .Document
            PrintPreview.Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Gets and sets the one-based page number: the getter returns StartPage + 1, while the setter
    ''' takes a zero-based page and clamps negatives to 0.
    ''' </summary>
    Private Property ChangePage() As Integer
        Get
            Return PrintPreview.StartPage + 1
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then
                value = 0
            End If
            PrintPreview.StartPage = value
            ' The box shows StartPage read back after the set, so it shows whatever value the
            ' control kept.
            txtPage.Text = PrintPreview.StartPage + 1
        End Set
    End Property

    Private Sub txtPage_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPage.GotFocus
        txtPage.SelectAll()
    End Sub

    Private Sub txtPage_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPage.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' The typed page is one-based; typing 5 and pressing Enter sets StartPage to 4.
            ChangePage = SystemFunctions.NullToZero(txtPage.Text, 0) - 1
        End If
    End Sub

    Private Sub btnReportZoom_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReportZoom.ButtonClick
        btnReportZoom.ShowDropDown()
    End Sub

    ''' <summary>
    ''' Renders the report to a PDF under AppPath, asks for an address, and then queues a
    ''' notification when HasDataSyncService is 1, or else sends the email directly. Both the
    ''' subject and the body are "Report attached: " plus the file name. The PDF is written before
    ''' the prompt, so it also stays on disk when the user gives up.
    ''' </summary>
    Private Sub btnReportEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportEmail.Click

        Dim myFileName As String
        Dim EmailAddress As String
        Dim myBody As String
        Dim i As System.IO.FileInfo
        Dim svrEmail As clsEmailMessage

        Try
            If Report.ReportInfo.Title <> "" Then
                myFileName = AppPath & Report.ReportInfo.Title & ".pdf"
            Else
                myFileName = AppPath & Replace(Report.ReportName, "rpt", "") & ".pdf"
            End If

            Report.RenderToFile(myFileName, C1.C1Report.FileFormatEnum.PDF)

            EmailAddress = ""
            ' The prompt repeats until the text contains "@" or is empty; "bob" asks again, and
            ' Cancel returns an empty string, which ends the loop.
            Do
                EmailAddress = InputBox(myCaptions.ReadCaption("MSG_0090"), SystemFunctions.ConvString(AppGlobals.MyApp), EmailToDefault)
            Loop Until EmailAddress.Contains("@") Or EmailAddress = ""

            If EmailAddress = "" Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0119"), SystemFunctions.ConvString(AppGlobals.MyApp), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            i = New IO.FileInfo(myFileName)
            myBody = "Report attached: " + i.Name

            svrEmail = New clsEmailMessage
            svrEmail.LookupUserDetails()

            ' A missing setting counts as 0 through NullToZero, so the direct send path is taken.
            If SystemFunctions.NullToZero(myConfig.GetSetting(clsConfig.eOptionID.HasDataSyncService), 0) = 1 Then
                SystemFunctions.AddNotification(svrEmail.From, EmailAddress, myBody, myBody, i.FullName)
            Else
                svrEmail.SendTo = EmailAddress
                svrEmail.Subject = myBody
                svrEmail.Attachments.Add(i.FullName, Nothing, Nothing, Nothing)
                svrEmail.SendEmail()
            End If

            MessageBox.Show(myCaptions.ReadCaption("MSG_0091"), SystemFunctions.ConvString(AppGlobals.MyApp), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmReports btnReportEmail_Click", eErrorLevel.Medium, "", False)
        End Try
    End Sub

    Private Sub Report_ReportError(ByVal sender As System.Object, ByVal e As C1.C1Report.ReportEventArgs) Handles Report.ReportError
    End Sub
End Class

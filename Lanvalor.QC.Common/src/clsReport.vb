' Wraps a C1Report so that one object loads a report definition, binds data, translates and
' decorates the fields, then shows the report in a viewer form or renders it to PDF.
' LoadReportXmlFile reads the definition from a resource embedded in an assembly and fetches any
' database overrides. ViewReport, both SaveReportToPDF overloads and GetC1Report all go through
' InitialiseReport. InitialiseReport builds the C1Report, binds ReportDataTable and the nested
' SubReports, translates field text, and fills the logo and the printed-date footer. It caches the
' built report in _isInitialised until the C1Report's Disposed event clears that flag.
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports C1.C1Report
Imports System.Xml
Imports System.Drawing.Printing
Imports System.Windows.Forms

Public Class clsReport

    'Purpose : Class to hold c1reportinformation

#Region "Class Variables"

    ''' <summary>
    ''' Set to True only at the end of a successful InitialiseReport and back to False by
    ''' ReportDisposed, so rendering to PDF, which disposes the report, makes the next call rebuild
    ''' it.
    ''' </summary>
    Dim _isInitialised As Boolean = False

    ''' <summary>
    ''' Filled by LoadReportXmlFile and read without a null check in InitialiseReport, so
    ''' LoadReportXmlFile must run first; otherwise InitialiseReport ends in its catch and returns
    ''' False.
    ''' </summary>
    Dim _customReports As DataTable

#End Region

#Region "Class Properties"

    ''' <summary>
    ''' Main recordset. ViewReport, SaveReportToPDF and GetC1Report do nothing useful when it has no
    ''' rows.
    ''' </summary>
    Private _ReportDataTable As DataTable

    Public Property ReportDataTable() As DataTable
        Get
            Return _ReportDataTable
        End Get
        Set(ByVal value As DataTable)
            _ReportDataTable = value
        End Set
    End Property

    Private _ReportName As String

    Public Property ReportName() As String
        Get
            Return _ReportName
        End Get
        Set(ByVal value As String)
            _ReportName = value
        End Set
    End Property

    Private _NoOfCopies As Integer

    Public Property NoOfCopies() As Integer
        Get
            Return _NoOfCopies
        End Get
        Set(ByVal value As Integer)
            _NoOfCopies = value
        End Set
    End Property

    Private _PrinterName As String

    Public Property PrinterName() As String
        Get
            Return _PrinterName
        End Get
        Set(ByVal value As String)
            _PrinterName = value
        End Set
    End Property

    ''' <summary>
    ''' Each entry is matched by SubReportName to a field anywhere in the report tree, and its own
    ''' SubReports are bound recursively.
    ''' </summary>
    Private _SubReports As List(Of clsSubReport)

    Public Property SubReports() As List(Of clsSubReport)
        Get
            Return _SubReports
        End Get
        Set(ByVal value As List(Of clsSubReport))
            _SubReports = value
        End Set
    End Property

    ''' <summary>
    ''' Replaced by a new C1Report on every InitialiseReport that is not served from the cache.
    ''' </summary>
    Private _Report As C1.C1Report.C1Report

    Public Property Report() As C1.C1Report.C1Report
        Get
            Return _Report
        End Get
        Set(ByVal value As C1.C1Report.C1Report)
            _Report = value
        End Set
    End Property

    ''' <summary>
    ''' First logo source tried by GetLogo; an empty value skips straight to the company logo.
    ''' </summary>
    Private _ReportLogoFile As String

    Public Property ReportLogoFile() As String
        Get
            Return _ReportLogoFile
        End Get
        Set(ByVal value As String)
            _ReportLogoFile = value
        End Set
    End Property

    ''' <summary>
    ''' Records the form that ViewReport hid before opening the viewer.
    ''' </summary>
    Private _SourceForm As Form

    Public Property SourceForm() As Form
        Get
            Return _SourceForm
        End Get
        Set(ByVal value As Form)
            _SourceForm = value
        End Set
    End Property

    ''' <summary>
    ''' Loaded from the embedded resource; InitialiseReport may overwrite its contents with XML from
    ''' the custom report rows before the report is loaded from it.
    ''' </summary>
    Private _ReportXml As XmlDocument

    Public Property ReportXml() As XmlDocument
        Get
            Return _ReportXml
        End Get
        Set(ByVal value As XmlDocument)
            _ReportXml = value
        End Set
    End Property

    ''' <summary>
    ''' Shared by every instance. It is called for each translated field after the built-in lookups
    ''' and also for the footer date field, and when it is set LoadReportResources runs even if
    ''' myResources is Nothing.
    ''' </summary>
    Public Shared Property TranslationFunction As Action(Of Field)

    Private _UserId As Integer
    Public Property UserId As Integer
        Get
            Return _UserId
        End Get
        Set(value As Integer)
            _UserId = value
        End Set
    End Property

    ''' <summary>
    ''' Zero means no company-specific logo, so GetLogo falls through to the default company.
    ''' </summary>
    Private _CompanyId As Integer
    Public Property CompanyId As Integer
        Get
            Return _CompanyId
        End Get
        Set(value As Integer)
            _CompanyId = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' SubReports starts as an empty list so GenerateSchemaFiles and LoadReportResources can
    ''' iterate it without null checks.
    ''' </summary>
    Public Sub New()
        SubReports = New List(Of clsSubReport)
        CompanyId = 0
    End Sub

    ''' <summary>
    ''' Rebinds only the main recordset after ReportDataTable is replaced; subreports keep their
    ''' tables, and nothing happens before InitialiseReport has created Report.
    ''' </summary>
    Public Sub UpdatedDataSource()
        If Report IsNot Nothing Then
            Report.DataSource.Recordset = ReportDataTable
        End If
    End Sub

    Public Sub LoadReportXmlFile(assemblyName As String, fileName As String)

        Try
            ' Use ApplicationPath if it is present to allow for different client build locations
            Dim _reportAssemblyPath As String

            ' SystemGlobals.AppPath is used only when that directory exists; otherwise the
            ' assembly is looked for beside the running application.
            If IO.Directory.Exists(SystemGlobals.AppPath) Then
                _reportAssemblyPath = IO.Path.Combine(SystemGlobals.AppPath, assemblyName)
            Else
                _reportAssemblyPath = IO.Path.Combine(My.Application.Info.DirectoryPath, assemblyName)
            End If

            If IO.File.Exists(_reportAssemblyPath) Then
                Dim _assembly = System.Reflection.Assembly.LoadFile(_reportAssemblyPath)
                Dim _resourceName As String

                _resourceName = assemblyName
                ' The last four characters are cut off, so "Lanvalor.QC.Common.dll" with
                ' "ResponseComparison.xml" gives the resource
                ' "Lanvalor.QC.Common.ResponseComparison.xml".
                If assemblyName.EndsWith("dll") Or assemblyName.EndsWith("exe") Then
                    _resourceName = assemblyName.Substring(0, assemblyName.Length - 4)
                End If

                _resourceName = _resourceName + "." + fileName

                Dim _resourceStream = _assembly.GetManifestResourceStream(_resourceName)
                ReportXml = New XmlDocument
                ReportXml.Load(_resourceStream)
            Else
                SystemGlobals.ErrLog.WriteToErrLog(New Exception("File not found"), "clsReport.LoadReportXMLFile", eErrorLevel.High, _reportAssemblyPath & " not found!", False, 0)
            End If

            ' Runs even when the assembly file was not found, keyed on both names;
            ' InitialiseReport later picks a row from the result by ReportName.
            _customReports = SystemGlobals.myDb.ExecuteQuery("QRY_CustomReport_AssemblyList", New With {.AssemblyName = assemblyName, .XMLFileName = fileName}, 0)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReport LoadReportXMLFile", eErrorLevel.High, SystemGlobals.ConvString(assemblyName) & ";" & SystemGlobals.ConvString(fileName), False, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Writes an .xsd and a "_Data.xml" with an inline schema for the main table and each subreport
    ''' table into the application directory, naming files "Report" when the name is null; for
    ''' example "ComparisonReport" gives ComparisonReport.xsd and ComparisonReport_Data.xml.
    ''' </summary>
    Public Sub GenerateSchemaFiles()

        Dim strFileName As String

        Try
            If Me.ReportDataTable IsNot Nothing Then

                strFileName = My.Application.Info.DirectoryPath + "\" + IIf(SystemGlobals.IsNull(ReportName), "Report", ReportName) + ".xsd"

                ReportDataTable.WriteXmlSchema(strFileName)
                ReportDataTable.WriteXml(strFileName.Replace(".xsd", "_Data.xml"), XmlWriteMode.WriteSchema)

                ' Subreport files are written only when the main table is set, and subreports with
                ' no table are skipped.
                If SubReports.Count > 0 Then
                    For Each objSubReport In SubReports

                        If objSubReport.SubReportDataTable IsNot Nothing Then
                            strFileName = My.Application.Info.DirectoryPath + "\" + IIf(SystemGlobals.IsNull(objSubReport.SubReportName), "Report", objSubReport.SubReportName) + ".xsd"

                            objSubReport.SubReportDataTable.WriteXmlSchema(strFileName)
                            objSubReport.SubReportDataTable.WriteXml(strFileName.Replace(".xsd", "_Data.xml"), XmlWriteMode.WriteSchema)
                        End If

                    Next
                End If

            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReport GenerateSchemaFiles", eErrorLevel.Low, "", False, 0)
        End Try

    End Sub

    ''' <summary>
    ''' A null table and an empty table both show the same "no data" message and return before the
    ''' report is built.
    ''' </summary>
    Public Sub ViewReport(pSourceForm As Form)

        Try

            If ReportDataTable Is Nothing Then
                MsgBox(SystemGlobals.myResources.LookupResource("MSG_NoReportData"), MsgBoxStyle.Information, SystemGlobals.ApplicationName)
                Return
            End If

            If Not ReportDataTable.Rows.Count > 0 Then
                MsgBox(SystemGlobals.myResources.LookupResource("MSG_NoReportData"), MsgBoxStyle.Information, SystemGlobals.ApplicationName)
                Return
            End If

            If Me.InitialiseReport = True Then

                If pSourceForm IsNot Nothing Then
                    SourceForm = pSourceForm
                    pSourceForm.Hide()
                    ' Hiding a modal form ends its dialog; Mono then leaves the windows the dialog disabled disabled.
                    If pSourceForm.Modal AndAlso SystemGlobals.myForms.AppMDIForm IsNot Nothing Then SystemGlobals.myForms.AppMDIForm.Enabled = True
                End If

                ' The viewer receives this object rather than a built report, so it works with the
                ' Report property that InitialiseReport just filled.
                Dim FrmNew = New frmViewReport With {.MdiParent = SystemGlobals.myForms.AppMDIForm, .MyReport = Me}

                FrmNew.Show()
                FrmNew.Dock = DockStyle.Fill
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReport GenerateSchemaFiles", eErrorLevel.High, "", False, 0)
        End Try

    End Sub

    ''' <summary>
    ''' No null check on ReportDataTable here, so a missing table raises an exception that the catch
    ''' only logs.
    ''' </summary>
    Public Sub SaveReportToPDF(stream As System.IO.Stream)

        Try

            If ReportDataTable.Rows.Count <= 0 Then
                Exit Sub
            End If

            If InitialiseReport() Then

                ' Forces A4 on the layout for the PDF, on top of the page settings chosen in
                ' InitialiseReport.
                Report.Layout.PaperSize = PaperKind.A4


                Report.RenderToStream(stream, FileFormatEnum.PDF)
                ' Disposing fires ReportDisposed, which clears _isInitialised, so a later call
                ' builds a new report.
                Report.Dispose()
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReport SaveReportToPDF", eErrorLevel.High, "", False, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Save report in PDF format in same location as executable.
    ''' </summary>
    ''' <param name="strFileName">File name passed only</param>
    ''' <remarks></remarks>
    Public Sub SaveReportToPDF(strFileName As String)

        ' The exception thrown for a null table is caught by this method's own catch and logged,
        ' so the caller never sees it.
        Try

            If ReportDataTable Is Nothing Then
                Throw New Exception("ReportDataTable property of Report class is not set to a instance of an object.")
            End If

            If ReportDataTable.Rows.Count <= 0 Then
                Exit Sub
            End If

            If InitialiseReport() Then

                Report.Layout.PaperSize = PaperKind.A4

                Report.RenderToFile(strFileName, FileFormatEnum.PDF)
                Report.Dispose()
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReport SaveReportToPDF", eErrorLevel.High, "", False, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True immediately once built. It returns False only when the outer steps fail, since
    ''' failures loading the logo or date are logged and still count as success.
    ''' </summary>
    Public Function InitialiseReport() As Boolean

        InitialiseReport = False

        If _isInitialised Then
            Return True
        End If

        Try
            'Load the xml version of the report into the report object

            'If the translation system has been installed the load the database xml reports, if they exist
            If _customReports.Rows.Count > 0 Then
                ' Only the first row whose ReportName matches is used; for example ReportName
                ' "ComparisonReport" gives the filter ReportName='ComparisonReport'.
                Dim _rows() = _customReports.Select("ReportName='" & ReportName & "'")

                If _rows.Length > 0 Then
                    Dim _xml = _rows(0)("ReportXML")
                    _xml = _xml.Replace("� RentaRio Software Limited", "RentaRio Software Limited")
                    ReportXml.LoadXml(_xml)
                End If

            End If

            Me.Report = New C1.C1Report.C1Report
            ' The Disposed handler is what resets the cache flag when a caller disposes the
            ' report.
            AddHandler Report.Disposed, AddressOf ReportDisposed
            ' Load picks the definition named ReportName out of ReportXml, so that name must match
            ' a report in the XML.
            Me.Report.Load(ReportXml, Me.ReportName)
            Me.Report.ReportName = Me.ReportName

            'Set the page size 
            Dim psiA4 As New PaperSize("A4", 830, 1170)

            ' Set the PrintDocument to print on A4 paper.
            Dim pdoc As New PrintDocument()
            ' PaperSize dimensions are in hundredths of an inch; this sets the print document's
            ' default page, while the PDF paths set Layout.PaperSize separately.
            Report.Document.DefaultPageSettings.PaperSize = psiA4

            ' Data is bound and field text translated before the logo and date are set, so those
            ' two fields keep the values written below.
            LoadReportResources(Me.Report, Me.ReportDataTable, Me.SubReports)

            ' The logo has its own try block so a bad image is logged at Medium without stopping
            ' the report.
            Try
                Dim myLogo = GetLogo()
                If myLogo IsNot Nothing Then
                    Dim fldLogo = ReportFieldNamed("fldLogo")
                    If fldLogo IsNot Nothing Then
                        fldLogo.Picture = myLogo
                    End If
                End If
            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReport InitialiseReport LoadLogo", eErrorLevel.Medium, "", False, 0)
            End Try

            Try
                ' Lookup is case-insensitive. The fallback finds a field whose text is exactly the
                ' printed-date expression, right-aligns and resizes it, and logs that it is
                ' misnamed.
                Dim footerDate = ReportFieldNamed("ftrDatePrinted")
                If footerDate Is Nothing Then
                    'check if label of the form "Date Printed " & printed
                    footerDate = ReportFieldWithText("""Printed "" & [Date]")
                    If footerDate IsNot Nothing Then
                        footerDate.Align = FieldAlignEnum.RightTop
                        footerDate.Width = 4425
                        SystemGlobals.ErrLog.WriteToErrLog(Nothing, "clsReport InitialiseReport LoadDate", eErrorLevel.Low, "Date field name incorrect in report " & Me.Report.ReportName & ": " & footerDate.Name & " should be ftrDatePrinted.", False, 0)
                    End If
                End If

                If footerDate IsNot Nothing Then
                    Dim dt As DateTime = LocalizationFunctions.CurrentDateTime()
                    Dim mypattern As String = GetCulturePatternFormat()
                    Dim serverUTCOffset = New clsConfig().GetIntegerSetting(clsConfig.eOptionID.ServerUTCOffset, 0)
                    Dim utcLabel As String
                    ' A positive offset such as 2 gives " (UTC+2 hrs)", a negative one such as -5
                    ' gives " (UTC-5 hrs)" because the sign comes from ToString, and zero gives "
                    ' (UTC)".
                    Select Case serverUTCOffset
                        Case Is > 0
                            utcLabel = String.Format(" (UTC+{0} hrs)", serverUTCOffset.ToString)
                        Case Is < 0
                            utcLabel = String.Format(" (UTC{0} hrs)", serverUTCOffset.ToString)
                        Case Else
                            utcLabel = " (UTC)"
                    End Select
                    Dim printedText = "Printed " & dt.ToString(mypattern) & utcLabel
                    footerDate.Text = printedText
                End If

                If Not TranslationFunction Is Nothing Then
                    TranslationFunction.Invoke(footerDate)
                End If

            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReport InitialiseReport LoadDate", eErrorLevel.Medium, "", False, 0)
            End Try

            ' Reached even when the logo or date blocks failed, because those have their own
            ' catches.
            InitialiseReport = True
            _isInitialised = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReport InitialiseReport", eErrorLevel.High, "", False, 0)
        End Try

    End Function

    Private Sub ReportDisposed(sender As Object, e As System.EventArgs)
        _isInitialised = False
    End Sub

    ''' <summary>
    ''' Joins the culture's short date and short time patterns with a space, and falls back to the
    ''' fixed pattern when no culture is set or reading it throws.
    ''' </summary>
    Private Function GetCulturePatternFormat() As String
        Dim defaultPattern = "dd/MM/yyyy HH:mm"
        Try
            If SystemGlobals.myCulture Is Nothing Then Return defaultPattern
            Return SystemGlobals.myCulture.DateTimeFormat.ShortDatePattern.ToString & " " & _
            SystemGlobals.myCulture.DateTimeFormat.ShortTimePattern.ToString
        Catch
            Return defaultPattern
        End Try
    End Function

    'note that names must be unique in a C1report
    Private Function ReportFieldNamed(name As String) As Field
        ' Case-insensitive, returns the first match, and searches only the top-level fields,
        ' unlike ExistingField, which also searches subreports.
        name = name.ToLower
        For i = 0 To Report.Fields.Count - 1
            If Report.Fields(i).Name.ToLower = name Then
                Return Report.Fields(i)
            End If
        Next
        Return Nothing
    End Function

    'note that names must be unique in a C1report
    Private Function ReportFieldWithText(text As String) As Field
        ' Case-insensitive exact match on the whole text; fields with no text are skipped.
        text = text.ToLower
        For i = 0 To Report.Fields.Count - 1
            Dim fieldText = Report.Fields(i).Text
            If fieldText IsNot Nothing AndAlso fieldText.ToLower = text Then
                Return Report.Fields(i)
            End If
        Next
        Return Nothing
    End Function

#Region "Image Loading Functions"

    ''' <summary>
    ''' Tries the sources in order: the explicit logo file, the company attachment when CompanyId is
    ''' not zero, the default company's attachment, then the configured or default logo file. Any
    ''' exception is logged and returns Nothing.
    ''' </summary>
    Public Function GetLogo() As System.Drawing.Image
        Try


            Dim img As System.Drawing.Image


            If ReportLogoFile <> "" Then

                img = FileToImage(ReportLogoFile)

                If img IsNot Nothing Then
                    Return img
                End If

            End If

            If CompanyId <> 0 Then
                Dim _comp = New clsCompany(CompanyId)

                Dim _dat = New clsAttachmentData(_comp.Attachment)

                ' An attachment counts only when it is an image and its content decodes to a
                ' non-null image; otherwise the next source is tried.
                If _dat.IsImage Then
                    img = _dat.ImageContent
                    If img IsNot Nothing Then
                        Return img
                    End If
                End If

            End If

            Dim _comps = New clsCompanyAdmin

            Dim _defaultComp = _comps.DefaultCompany()

            If _defaultComp IsNot Nothing Then

                Dim _dat = New clsAttachmentData(_defaultComp.Attachment)
                If _dat.IsImage Then
                    img = _dat.ImageContent
                    If img IsNot Nothing Then
                        Return img
                    End If
                End If

            End If

            'do we have a file setup for the logo
            Dim configLogo As String
            Dim cconfig As New clsConfig

            ' A setting of "0" means no configured path. A configured file that does not exist
            ' falls back to DefReportLogo.jpg in the application directory, and if that is also
            ' missing FileToImage returns Nothing.
            If cconfig.GetSetting(clsConfig.eOptionID.ReportLogoLocation) <> "0" Then
                configLogo = cconfig.GetSetting(clsConfig.eOptionID.ReportLogoLocation)
                If Not System.IO.File.Exists(configLogo) Then
                    configLogo = My.Application.Info.DirectoryPath + "\DefReportLogo.jpg"
                End If
            Else
                configLogo = My.Application.Info.DirectoryPath + "\DefReportLogo.jpg"
            End If

            img = FileToImage(configLogo)
            Return img
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReport GetLogo", eErrorLevel.Medium, "", False, 0)
            Return Nothing
        End Try

    End Function

    Private Function FileToImage(filename As String) As System.Drawing.Image
        If System.IO.File.Exists(filename) Then
            Return System.Drawing.Image.FromFile(filename)
        Else
            Return Nothing
        End If
    End Function

#End Region

    ''' <summary>
    ''' Binds the table to the report, translates its fields, then recurses into each subreport
    ''' field found by name, passing that clsSubReport's own table and children.
    ''' </summary>
    Private Sub LoadReportResources(rpt As C1.C1Report.C1Report, dt As DataTable, reports As List(Of clsSubReport))
        rpt.DataSource.Recordset = dt
        LoadReportResources(rpt)
        If reports IsNot Nothing Then
            For Each srpt In reports
                ' ExistingField searches the whole field tree, so a subreport may sit inside
                ' another subreport; names with no matching field are skipped silently.
                Dim field = ExistingField(rpt, srpt.SubReportName)
                If field IsNot Nothing Then
                    LoadReportResources(field.Subreport, srpt.SubReportDataTable, srpt.SubReports)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns False when there is no resource source or when translation throws. The recursive
    ''' caller ignores the result.
    ''' </summary>
    Private Function LoadReportResources(rpt As C1.C1Report.C1Report)
        Try

            If SystemGlobals.myResources Is Nothing And TranslationFunction Is Nothing Then Return False
            ' The Like pattern matches text containing "[[[". If any field carries this marker,
            ' only marked fields are stripped and translated; for example "[[[{Title}]]]" becomes
            ' "{Title}" and then the looked-up word. Otherwise every field is translated.
            Dim somefields = From field As Field In rpt.Fields Where field.Text Like "*[[][[][[]*" Select field
            If somefields.Any Then
                For Each myfield In somefields
                    'strip out the brackets
                    myfield.Text = myfield.Text.Replace("[[[", "").Replace("]]]", "")
                    TranslateField(myfield)
                Next
            Else
                For Each myfield As Field In rpt.Fields
                    TranslateField(myfield)
                Next
            End If

            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReport LoadReportResources", eErrorLevel.Medium, "", False, 0)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A non-empty Tag is looked up first, and the text is replaced only when the lookup returns
    ''' something other than the key itself.
    ''' </summary>
    Private Sub TranslateField(field As Field)
        If field.Tag <> "" Then
            Dim newText = SystemGlobals.myResources.LookupResource(field.Tag)
            If newText <> field.Tag Then
                field.Text = newText
            End If
        End If
        If Not SystemGlobals.IsNull(field.Text) Then
            If field.Text.Contains("{") Then
                ' Each "{word}" is replaced by LookupResource(word), for example "{Customer} No"
                ' becomes the looked-up word followed by " No". Every "{" needs a later "}", or
                ' Substring throws and the caller's catch stops translating the remaining fields.
                Do
                    Dim istart = field.Text.IndexOf("{")
                    Dim iend = field.Text.IndexOf("}", istart)

                    Dim wordNeedsTranslating = field.Text.Substring(istart + 1, iend - istart - 1)

                    Dim newtranslatedWord = SystemGlobals.myResources.LookupResource(wordNeedsTranslating)
                    field.Text = field.Text.Replace("{" & wordNeedsTranslating & "}", newtranslatedWord)
                Loop While field.Text.Contains("{")
            End If
            If Not TranslationFunction Is Nothing Then
                TranslationFunction.Invoke(field)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when the table has no rows or initialisation fails. After a caught exception
    ''' it returns the empty C1Report created here instead.
    ''' </summary>
    Public Function GetC1Report() As C1.C1Report.C1Report

        Dim myReport As New C1.C1Report.C1Report

        Try

            If Me.ReportDataTable.Rows.Count > 0 Then

                If Me.InitialiseReport Then
                    myReport = Me.Report
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReport GetC1Report", eErrorLevel.High, "", False, 0)
        End Try

        Return myReport
    End Function

    Public Function ExistingField(fieldName As String) As Field
        Return ExistingField(Report, fieldName)
    End Function
    ''' <summary>
    ''' Depth-first, case-sensitive search that returns the first field with the name, looking
    ''' inside subreports as well.
    ''' </summary>
    Public Function ExistingField(rpt As C1.C1Report.C1Report, fieldName As String) As Field
        For Each _fld As Field In rpt.Fields
            If _fld.Name = fieldName Then Return _fld
            If _fld.Subreport IsNot Nothing Then
                Dim itemInSubReport = ExistingField(_fld.Subreport, fieldName)
                If itemInSubReport IsNot Nothing Then Return itemInSubReport
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Checks only top-level fields, case-sensitively; an exception is logged and gives False.
    ''' </summary>
    Private Function FieldExists(pFieldName As String) As Boolean

        Dim blnFound As Boolean = False

        Try

            For Each field As Field In Report.Fields

                If field.Name = pFieldName Then
                    blnFound = True
                    Exit For
                End If


            Next

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsReport FieldExists", eErrorLevel.High, "", False, 0)
        End Try

        Return blnFound

    End Function

End Class

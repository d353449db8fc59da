' Loads report layouts and shows, prints or exports them with C1Report. LoadReportFile reads the
' layout embedded in a module assembly and must run first, since it sets the ReportXml, ReportSize
' and CustomFilter the other calls use. Rows of APP_CustomReports, read once by the constructor,
' can replace that layout: LoadReportFile narrows them to the module and file, and
' LoadCustomReport picks one by report name, asking the user when several match. Viewing and
' printing hand layout, data and clsCustomReportSize geometry to frmReports, while PDF export
' renders directly and adds the logo.
Imports C1.C1Report
Imports System.IO
Imports System.Xml
Imports System.Drawing.Printing

Public Class clsReports
	Dim frmReports As frmReports
	Dim frmCalling As Form
	Dim dtReportData As DataTable
	Dim dtSubReportData As DataTable
	Dim dtSubReportData2 As DataTable

    ''' <summary>
    ''' Every APP_CustomReports row, or Nothing when that table does not exist.
    ''' </summary>
    Dim dtCustomReports As DataTable
    ''' <summary>
    ''' Custom rows for the module and XML file of the last LoadReportFile call. This is an empty
    ''' array when none match and Nothing when no custom reports were loaded.
    ''' </summary>
    Dim CustomFilter() As DataRow

	Public ReportXml As XmlDocument
	Dim ReportName As String
	''' <summary>
	''' Replaced only by LoadReportFile, so barcode or custom sizes set during one call persist into
	''' later calls until then.
	''' </summary>
	Public ReportSize As clsCustomReportSize
    Public EmailToDefault As String		'Can be set before viewing report or printing


	''' <summary>
	''' Resolves the module to an assembly file in AppPath and reads the manifest resource named
	''' after the module without its extension plus the file name. For example, Stock and
	''' Reports.xml read Stock.Reports.xml from Stock.dll. If no resource has that name, the load
	''' fails and is logged, leaving an empty ReportXml.
	''' </summary>
	Public Sub LoadReportFile(ByVal sModule As String, ByVal sReports As String)
		Try
			Dim ManifestStream As Stream
			Dim sSourceXMLPath, sSourceXMLFile As String
			Dim ModuleAssembly As System.Reflection.Assembly

            If Not dtCustomReports Is Nothing AndAlso dtCustomReports.Rows.Count > 0 Then
                CustomFilter = dtCustomReports.Select("ModuleName = '" & sModule & "' AND XMLFileName = '" & sReports & "'")
            Else
                CustomFilter = Nothing
            End If

            'reset to full size margins etc
            ReportSize = New clsCustomReportSize

			' A name ending in .exe is kept and anything else gets .dll, so the four-character
			' extension can be cut off below.
			If Not sModule.EndsWith(".exe") Then sModule &= ".dll"

			'Load the assembly from the program directory
			sSourceXMLPath = AppPath & sModule
			' A missing module file is reported to the user, and the method ends with ReportXml
			' unchanged, though CustomFilter and ReportSize have already been updated.
			If File.Exists(sSourceXMLPath) Then
				ModuleAssembly = System.Reflection.Assembly.LoadFile(sSourceXMLPath)
			Else
				MsgBox(myCaptions.ReadCaption("MSG_0010") & " " & sModule, MsgBoxStyle.Critical, MyApp)
				ErrLog.WriteToErrLog(Nothing, "clsReports.LoadReportFile", eErrorLevel.High, sSourceXMLPath & " not found!", False)
				Exit Sub
			End If

			'Load the report from the Manifest
			sSourceXMLFile = AppPath & sReports
			ManifestStream = ModuleAssembly.GetManifestResourceStream(sModule.Substring(0, sModule.Length - 4) & "." & sReports)
			ReportXml = New System.Xml.XmlDocument
			' Stops the document from resolving external references such as DTDs while loading.
			ReportXml.XmlResolver = Nothing
			ReportXml.Load(ManifestStream)

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsReports.LoadReportFile", eErrorLevel.Medium, "", False)
		End Try
	End Sub

	''' <summary>
	''' Sets the size, picks the layout and runs the main query, then passes everything to the
	''' already loaded frmReports or a new one for display. A second subreport is used only when the
	''' first subreport command is also given.
	''' </summary>
	Public Sub ViewReport(ByVal cmd As SqlClient.SqlCommand, ByVal sReportName As String, Optional ByVal pfrmCalling As Form = Nothing, Optional ByVal pblnBarcodeLabel As Boolean = False, Optional ByVal pSubReportName As String = Nothing, Optional ByVal cmdSubReport As SqlClient.SqlCommand = Nothing, Optional ByVal pSubReportName2 As String = Nothing, Optional ByVal cmdSubReport2 As SqlClient.SqlCommand = Nothing)
		Try
			Dim ex As Exception

			Try
				' Barcode defaults are loaded before LoadCustomReport, so a chosen custom row with
				' CustomSize set overrides them.
				If pblnBarcodeLabel Then ReportSize.LoadDefaultBarcodeSize()

                ' If the user cancels the selector, the embedded layout from LoadReportFile is
                ' shown.
                LoadCustomReport(sReportName, True)

				dtReportData = OpenDataTable(cmd)
				If dtReportData Is Nothing Then Exit Sub
				frmCalling = pfrmCalling
				ReportName = sReportName

                If Forms.IsLoaded("frmReports") Then
                    frmReports = CType(Forms.GetLoadedForm("frmReports"), frmReports)
                Else
                    frmReports = New frmReports
                End If
				Hourglass(True)

                frmReports.ReportXml = ReportXml
                frmReports.EmailToDefault = EmailToDefault	'S046

                'S86 - If there's a subreport, pass it in too
                If Not cmdSubReport Is Nothing Then
                    'S86 - Up to two subreports
                    If Not cmdSubReport2 Is Nothing Then
                        dtSubReportData = OpenDataTable(cmdSubReport)
                        dtSubReportData2 = OpenDataTable(cmdSubReport2)
                        frmReports.ViewReport(ReportName, dtReportData, ReportSize, frmCalling, False, 1, pSubReportName, dtSubReportData, "", False, pSubReportName2, dtSubReportData2)
                    Else
                        dtSubReportData = OpenDataTable(cmdSubReport)
                        frmReports.ViewReport(ReportName, dtReportData, ReportSize, frmCalling, False, 1, pSubReportName, dtSubReportData, "", False, Nothing, Nothing)
                    End If
                Else
                    'Always pass the optional params since VB doesn't appear to 'remember' the defaults.
                    frmReports.ViewReport(ReportName, dtReportData, ReportSize, frmCalling, False, 1, Nothing, Nothing, "", False, Nothing, Nothing)
                End If
			Catch ex
				ErrLog.WriteToErrLog(ex, "clsReports.ViewReport", eErrorLevel.High, "", False)
			End Try

		Finally
			Hourglass(False)
		End Try
	End Sub


	''' <summary>
	''' Prepares the report as ViewReport does, but sets the print flag and passes the copies,
	''' printer and dialog choice, with no subreports. It returns the PrintDocument that frmReports
	''' gives back, or Nothing after a logged error.
	''' </summary>
	Public Function PrintReport(ByVal cmd As SqlClient.SqlCommand, ByVal sReportName As String, Optional ByVal pfrmCalling As Form = Nothing, Optional ByVal pblnBarcodeLabel As Boolean = False, Optional ByVal pNoCopies As Integer = 1, Optional ByVal pPrinterName As String = "", Optional ByVal pUsePrinterDialog As Boolean = False) As PrintDocument
		Try
			Dim ex As Exception

			Try
				If pblnBarcodeLabel Then ReportSize.LoadDefaultBarcodeSize()

                LoadCustomReport(sReportName, True)

				dtReportData = OpenDataTable(cmd)
				ReportName = sReportName

                If Forms.IsLoaded("frmReports") Then
                    frmReports = CType(Forms.GetLoadedForm("frmReports"), frmReports)
                Else
                    frmReports = New frmReports
                End If
				Hourglass(True)

                frmReports.ReportXml = ReportXml
                frmReports.EmailToDefault = EmailToDefault	  'S046

                frmCalling = pfrmCalling
                PrintReport = frmReports.ViewReport(ReportName, dtReportData, ReportSize, frmCalling, True, pNoCopies, Nothing, Nothing, pPrinterName, pUsePrinterDialog, Nothing, Nothing)

            Catch ex
				ErrLog.WriteToErrLog(ex, "clsReports.ViewReport", eErrorLevel.High, "", False)
				PrintReport = Nothing
			End Try

		Finally
			Hourglass(False)
		End Try
	End Function

	''' <summary>
	''' Renders straight to a PDF file without frmReports. LoadCustomReport is called without
	''' selection, so the first matching custom layout is used silently. If the query returns no
	''' rows, no file is written.
	''' </summary>
	Public Sub SaveReportToPDF(ByVal cmd As SqlClient.SqlCommand, ByVal sReportName As String, ByVal pExportFileName As String, Optional ByVal pSubReportName As String = Nothing, Optional ByVal cmdSubReport As SqlClient.SqlCommand = Nothing)
		Try
			Dim report As C1Report
			Dim ex As Exception

			Try

                LoadCustomReport(sReportName, False)

                dtReportData = OpenDataTable(cmd)
				If dtReportData.Rows.Count <= 0 Then
					Exit Sub
				End If

				'Render the report to the C1Report object
				report = New C1Report

				report.Load(ReportXml, sReportName)
                report.DataSource.Recordset = dtReportData

                'S62 - add a sub report if there is one else nothing will be executed - define the datasource
                If pSubReportName <> Nothing Then
                    ' This is reached only for a non-empty name, because VB treats Nothing and an
                    ' empty string as equal. The report must contain a field of that name that
                    ' holds a subreport.
                    dtSubReportData = OpenDataTable(cmdSubReport)
                    report.Fields(pSubReportName).Subreport.DataSource.Recordset = dtSubReportData
                End If

				LoadReportLogo(report)

				report.RenderToFile(pExportFileName, FileFormatEnum.PDF)
				report.Dispose()

			Catch ex
				If Not report Is Nothing Then report.Dispose()
				ErrLog.WriteToErrLog(ex, "clsReports.SaveReportToPDF", eErrorLevel.High, "", False)
			End Try

		Finally
			Hourglass(False)
		End Try
	End Sub

	''' <summary>
	''' A ReportLogoLocation setting of 0 selects DefReportLogo.jpg in AppPath, and any other value
	''' is used as the path. The image goes to the first field named fldLogo and is disposed when no
	''' such field exists; a missing file means no logo.
	''' </summary>
	Public Sub LoadReportLogo(ByVal pReport As C1Report)
		Try
			Dim cnfg As New clsConfig
			Dim fld As Integer
			Dim RptLogo As System.Drawing.Image
			Dim LogoPath As String

			'default logo
			If cnfg.GetSetting(clsConfig.eOptionID.ReportLogoLocation) <> "0" Then
				LogoPath = cnfg.GetSetting(clsConfig.eOptionID.ReportLogoLocation)
			Else
				LogoPath = AppPath & "DefReportLogo.jpg"
			End If

			'See if logo exists and use it or the default if it exists.
			If File.Exists(LogoPath) Then

				' Reading the bytes first keeps the image independent of the file, so the logo
				' file is not held open while the report uses it.
				RptLogo = System.Drawing.Image.FromStream(New MemoryStream(File.ReadAllBytes(LogoPath)))

				For fld = 0 To pReport.Fields.Count - 1
					If pReport.Fields(fld).Name = "fldLogo" Then
						pReport.Fields(fld).Picture = RptLogo
						Exit Sub
					End If
				Next fld
				RptLogo.Dispose()

			End If
		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsReports.New", eErrorLevel.Low, "", False)
		End Try
	End Sub

    ''' <summary>
    ''' With selection allowed, all custom rows named pReportName are counted. One match is used
    ''' directly; several open frmReportSelect and use the row with the chosen ReportID, and
    ''' cancelling keeps the current layout. Without selection, counting stops at 1, so the first
    ''' match is taken. No match leaves ReportXml and ReportSize as they are.
    ''' </summary>
    Public Sub LoadCustomReport(ByVal pReportName As String, Optional ByVal pblnAllowSelection As Boolean = True)
        Try
            'If there's only one report with a given name, then load it. If there's more than one
            'Display a list in a selector for the user to choose from.
            Dim intRows As Integer = 0
            Dim rowReport As DataRow = Nothing
            Dim blnFound As Boolean = False
            Dim frmReportSelect As frmReportSelect


            If Not CustomFilter Is Nothing Then
                For Each rowReport In CustomFilter
                    If rowReport.Item("ReportName") = pReportName Then
                        'if we're not allowing report selection, we just need to see if there's an entry
                        intRows = intRows + 1
                        If Not pblnAllowSelection Then Exit For
                    End If
                Next

                If intRows = 1 Then
                    'There's only one, so we don't need to bother the user.
                    For Each rowReport In CustomFilter
                        If rowReport.Item("ReportName") = pReportName Then
                            blnFound = True
                            Exit For
                        End If
                    Next
                ElseIf intRows > 1 Then
                    'We have more than one, so cycle through the list and put them in a selector for the user
                    frmReportSelect = New frmReportSelect
                    frmReportSelect.ReportFilter = CustomFilter
                    frmReportSelect.ReportName = pReportName
                    If frmReportSelect.ShowDialog = DialogResult.OK Then
                        For Each rowReport In CustomFilter
                            If rowReport.Item("ReportID") = frmReportSelect.SelectedReportID Then
                                'We found it
                                blnFound = True
                                Exit For
                            End If
                        Next
                    Else
                        'If no report was selected, do nothing.
                        Exit Sub
                    End If
                End If
            End If

            ' blnFound is needed because a loop that runs to its end leaves rowReport on the last
            ' row examined, not on a match.
            If blnFound AndAlso Not rowReport Is Nothing Then
                ReportXml.LoadXml(rowReport.Item("ReportXML"))
                ' Sizes are copied only when the row sets CustomSize. The transforms treat null as
                ' 0, but heights, widths and margins must hold values.
                If rowReport.Item("CustomSize") = True Then
                    ReportSize.CustomSize = True
                    ReportSize.CustomHeight = rowReport.Item("CustomHeight")
                    ReportSize.CustomWidth = rowReport.Item("CustomWidth")
                    ReportSize.RotateTransform = NullToZero(rowReport.Item("RotateTransform"), 0)
                    ReportSize.TranslateTransformX = NullToZero(rowReport.Item("TranslateTransformX"), 0)
                    ReportSize.TranslateTransformY = NullToZero(rowReport.Item("TranslateTransformY"), 0)
                    ReportSize.MarginTop = rowReport.Item("MarginTop")
                    ReportSize.MarginLeft = rowReport.Item("MarginLeft")
                    ReportSize.MarginRight = rowReport.Item("MarginRight")
                    ReportSize.MarginBottom = rowReport.Item("MarginBottom")
                End If
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsReports.LoadCustomReport", eErrorLevel.Medium, "", False)
        End Try
    End Sub

    Public Sub New()
        Try
            Dim cmd As SqlClient.SqlCommand
            Dim strSQL As String

            If Not PMdb.TableExists("APP_CustomReports") Then Exit Sub

            strSQL = "SELECT * FROM APP_CustomReports"
            cmd = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
            ' Raises the timeout to at least 120 seconds, well above the 30-second SqlCommand
            ' default.
            If cmd.CommandTimeout < 120 Then cmd.CommandTimeout = 120
            dtCustomReports = OpenDataTable(cmd)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsReports.New", eErrorLevel.High, "", False)
        End Try
    End Sub

End Class

''' <summary>
''' A new instance has CustomSize False and every number zero.
''' </summary>
Public Class clsCustomReportSize
	Public CustomSize As Boolean
	Public CustomHeight As Integer
	Public CustomWidth As Integer
	Public RotateTransform As Decimal
	Public TranslateTransformX As Integer
	Public TranslateTransformY As Integer
	Public MarginTop As Integer
	Public MarginLeft As Integer
	Public MarginRight As Integer
	Public MarginBottom As Integer

	Public Sub New()
		CustomSize = False
	End Sub

	''' <summary>
	''' Marks the size as custom and fills every field from the barcode settings. Values are
	''' converted implicitly, so a non-numeric setting throws here, and the caller's catch handles
	''' it.
	''' </summary>
	Public Sub LoadDefaultBarcodeSize()
		Me.CustomSize = True

		Dim cnfg As New clsConfig

		'Read the defaults from the config
		CustomHeight = cnfg.GetSetting(clsConfig.eOptionID.BarcodeCustomHeight)
		CustomWidth = cnfg.GetSetting(clsConfig.eOptionID.BarcodeCustomWidth)
		RotateTransform = cnfg.GetSetting(clsConfig.eOptionID.RotateTransform)
		TranslateTransformX = cnfg.GetSetting(clsConfig.eOptionID.TranslateTransformX)
		TranslateTransformY = cnfg.GetSetting(clsConfig.eOptionID.TranslateTransformY)
		MarginTop = cnfg.GetSetting(clsConfig.eOptionID.BarcodeMarginTop)
		MarginLeft = cnfg.GetSetting(clsConfig.eOptionID.BarcodeMarginLeft)
		MarginRight = cnfg.GetSetting(clsConfig.eOptionID.BarcodeMarginRight)
		MarginBottom = cnfg.GetSetting(clsConfig.eOptionID.BarcodeMarginBottom)
	End Sub
End Class

' Builds the purchase-order summary report as an Excel workbook or PDF, either for one PO or for
' every PO in a list or date range, and zips the results when there is more than one.
' GetPoSummaryRef chooses the report class, which is either this class or a type loaded from a
' configured assembly. The static generators then fill POList and export each PO. For Excel,
' WriteReportDataToExcelStream runs one stored procedure and lays its five result tables out on a
' single "Data" sheet, moving down a shared row cursor. The Shared CurrentPONumber carries the PO
' being processed, across instances, into the export and file-naming lambdas.
Imports System.IO
Imports C1.C1Zip
Imports CommandType = System.Data.CommandType
Imports RentaRio.Lanvalor.QC.Reporting
Imports SpreadsheetLight
Imports System.Linq
Imports CryptoTextNET
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions.Helpers.Images

Public Class clsGenericPOSummaryReport
    Inherits QCReport
    ''' <summary>
    ''' Shared rather than per instance, so the name lambdas and WriteReportDataToExcelStream see
    ''' the PO the multi-PO loop is on. Nothing or empty means the whole POList is reported. The
    ''' loop resets it to Nothing in its Finally so later calls start clean.
    ''' </summary>
    Protected Shared Property CurrentPONumber As String
    Public Sub New()
        MyBase.New()
        ' Copies the inherited ReportsContainingAttachments setting from the shared
        ' GenericPOSummaryReport definition in the Reporting library.
        ReportsContainingAttachments = RentaRio.Lanvalor.QC.Reporting.Reports.GenericPOSummaryReport.ReportsContainingAttachments
    End Sub

    ''' <summary>
    ''' Overridable switch for derived report types; this class reports a single assessment type.
    ''' </summary>
    Public Overridable ReadOnly Property IsAssessmentTypeMulti As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Keys are running counters from GetListOfPosInDateRange (1, 2, 3…), and values are PO
    ''' numbers, which may repeat.
    ''' </summary>
    Property POList As Dictionary(Of Int32, String)

    Public Overrides Function WriteReportDataToExcelStream(stream As Stream) As Boolean

        ' With no current PO, all POList values are passed in one call, joined by ToCSV with a
        ' comma, so a single sheet covers every PO in the list.
        If String.IsNullOrEmpty(CurrentPONumber) Then
            Return CreateSpreadsheet(stream, LocalizationFunctions.ToCSV(POList.Values, ","))
        End If
        Return CreateSpreadsheet(stream, CurrentPONumber)
    End Function

    Private Function CreateSpreadsheet(stream As Stream, PO As String) As Boolean
        ' Result tables are read by position: 0 is the PO header, 1 the items, 2 the check data, 3
        ' the images and 4 the logo.
        Dim ds = myDb.ExecuteQueryToDataSet("RPT_PO_Summary_Excel_Export",
                                                     New With {.UserID = UserID, .POList = PO}, 0)
        ' No data set or no tables means nothing is written to the stream and the caller gets
        ' False.
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then
            Return False
        End If

        Dim spreadsheet As New SLDocument

        spreadsheet.AddWorksheet("Data")
        spreadsheet.SelectWorksheet("Data")

        ' Row 1 holds the title and logo. The first section's header row starts at row 5.
        Dim currentRow As Int32 = 5 'leave 3 rows for the main title header insertion


        ' Each Insert* call advances currentRow ByRef only when its table has rows, so an empty
        ' section leaves no gap.
        InsertPODetail(currentRow, spreadsheet, ds.Tables(0))
        InsertPOItemDetail(currentRow, spreadsheet, ds.Tables(1))
        InsertCheckData(currentRow, spreadsheet, ds.Tables(2))

        ' The title uses fixed cells at the top, so it can be written after the sections without
        ' disturbing currentRow.
        InsertHeader(spreadsheet, ds.Tables(4))

        ' Storage settings must be loaded and the image table handed to storage before
        ' InsertImages reads its Attachment column.
        GetImagesFromLanvalorStorage(ds.Tables(3))

        InsertImages(currentRow, spreadsheet, ds.Tables(3))

        SaveSpreadsheet(spreadsheet, stream)

        Return True
    End Function

    Private Sub InsertHeader(spreadsheet As SLDocument, dt As DataTable)
        Dim style As New SLStyle
        style.Font = New SLFont

        style.Font.Bold = True
        style.Font.FontSize = 24
        spreadsheet.SetCellValue(1, 1, "Purchase Order Summary Report")
        spreadsheet.SetCellStyle(1, 1, style)

        If dt.Rows.Count > 0 AndAlso dt.Columns.Contains("Attachment") Then

            ' Only the first row's Attachment is used as the logo, and it is always inserted as
            ' JPEG.
            Dim logo As Byte() = dt.Rows(0).Item("Attachment")

            Dim picture As New SpreadsheetLight.Drawing.SLPicture(logo, ImagePartType.Jpeg)
            ' Zero-based anchor: top row, fourth column, beside the title in A1.
            picture.SetPosition(0, 3)
            spreadsheet.InsertPicture(picture)
        End If
    End Sub

    Private Sub InsertPODetail(ByRef currentRow As Int32, spreadsheet As SLDocument, dt As DataTable)

        Dim dateStyle As New SLStyle
        dateStyle.FormatCode = "dd/mm/yyyy hh:MM:ss"
        If dt.Rows.Count > 0 Then
            ' Writes the column names at currentRow and the data rows beneath it, so row i of the
            ' table lands on sheet row currentRow + i + 1.
            spreadsheet.ImportDataTable(currentRow, 1, dt, True)
            ' The range includes the header row, so its last row is currentRow + Rows.Count.
            Dim table As SLTable = spreadsheet.CreateTable(currentRow, 1, currentRow + dt.Rows.Count, dt.Columns.Count)
            table.SetTableStyle(SLTableStyleTypeValues.Medium4)
            table.HasBandedRows = True

            ' Table display names must be unique in a workbook; each section uses its own name.
            table.DisplayName = "PO_Header"
            spreadsheet.InsertTable(table)

            For Each column As DataColumn In dt.Columns
                For i As Int32 = 0 To dt.Rows.Count - 1
                    If column.DataType Is GetType(DateTime) Then
                        spreadsheet.SetCellStyle(currentRow + i + 1, column.Ordinal + 1, dateStyle)
                    ElseIf column.DataType Is GetType(Boolean) Then
                        ' DBNull and False both show as "NO", so a Boolean cell is never left
                        ' blank.
                        If dt.Rows(i)(column) IsNot DBNull.Value AndAlso CBool(dt.Rows(i)(column)) Then
                            spreadsheet.SetCellValue(currentRow + i + 1, column.Ordinal + 1, "YES")
                        Else
                            spreadsheet.SetCellValue(currentRow + i + 1, column.Ordinal + 1, "NO")
                        End If
                    End If
                Next
            Next

            ' Example: currentRow 5 with 2 rows puts the header on 5 and data on 6–7, and the next
            ' section starts on 10, leaving two blank rows.
            currentRow += dt.Rows.Count + 3
        End If
    End Sub

    Private Sub InsertPOItemDetail(ByRef currentRow As Int32, spreadsheet As SLDocument, dt As DataTable)

        Dim dateStyle As New SLStyle
        dateStyle.FormatCode = "dd/mm/yyyy hh:MM:ss"
        If dt.Rows.Count > 0 Then
            ' Same layout rules as InsertPODetail: header at currentRow, data from currentRow + 1,
            ' cells addressed 1-based by column.Ordinal + 1.
            spreadsheet.ImportDataTable(currentRow, 1, dt, True)
            Dim table As SLTable = spreadsheet.CreateTable(currentRow, 1, currentRow + dt.Rows.Count, dt.Columns.Count)
            table.SetTableStyle(SLTableStyleTypeValues.Medium4)
            table.HasBandedRows = True

            table.DisplayName = "PO_Items"
            spreadsheet.InsertTable(table)

            For Each column As DataColumn In dt.Columns
                For i As Int32 = 0 To dt.Rows.Count - 1
                    If column.DataType Is GetType(DateTime) Then
                        spreadsheet.SetCellStyle(currentRow + i + 1, column.Ordinal + 1, dateStyle)
                    ElseIf column.DataType Is GetType(Boolean) Then
                        If dt.Rows(i)(column) IsNot DBNull.Value AndAlso CBool(dt.Rows(i)(column)) Then
                            spreadsheet.SetCellValue(currentRow + i + 1, column.Ordinal + 1, "YES")
                        Else
                            spreadsheet.SetCellValue(currentRow + i + 1, column.Ordinal + 1, "NO")
                        End If
                    End If
                Next
            Next

            ' Leaves two blank rows before the check data, as the PO header section does.
            currentRow += dt.Rows.Count + 3
        End If
    End Sub

    Private Sub InsertCheckData(ByRef currentRow As Int32, spreadsheet As SLDocument, dt As DataTable)

        Dim dateStyle As New SLStyle
        dateStyle.FormatCode = "dd/mm/yyyy hh:MM:ss"
        Dim redStyle As New SLStyle
        redStyle.Font = New SLFont
        redStyle.Font.FontColor = System.Drawing.Color.Red

        Dim amberStyle As New SLStyle
        amberStyle.Font = New SLFont
        amberStyle.Font.FontColor = System.Drawing.Color.Orange

        Dim greenStyle As New SLStyle
        greenStyle.Font = New SLFont
        greenStyle.Font.FontColor = System.Drawing.Color.Green

        Dim percentageStyle As New SLStyle
        percentageStyle.FormatCode = "0.00%"
        percentageStyle.Alignment = New SLAlignment
        percentageStyle.Alignment.Horizontal = DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Right

        If dt.Rows.Count > 0 Then
            spreadsheet.ImportDataTable(currentRow, 1, dt, True)
            Dim table As SLTable = spreadsheet.CreateTable(currentRow, 1, currentRow + dt.Rows.Count, dt.Columns.Count)
            table.SetTableStyle(SLTableStyleTypeValues.Medium4)
            table.HasBandedRows = True

            table.DisplayName = "Check_Data"
            spreadsheet.InsertTable(table)

            For Each column As DataColumn In dt.Columns
                For i As Int32 = 0 To dt.Rows.Count - 1
                    If column.DataType Is GetType(DateTime) Then
                        spreadsheet.SetCellStyle(currentRow + i + 1, column.Ordinal + 1, dateStyle)
                    ElseIf column.DataType Is GetType(Boolean) Then
                        If dt.Rows(i)(column) IsNot DBNull.Value AndAlso CBool(dt.Rows(i)(column)) Then
                            spreadsheet.SetCellValue(currentRow + i + 1, column.Ordinal + 1, "YES")
                        Else
                            spreadsheet.SetCellValue(currentRow + i + 1, column.Ordinal + 1, "NO")
                        End If
                    End If
                Next

                ' Colours the flag text by its value. Values other than Red, Amber and Green keep
                ' their default style.
                If column.ColumnName = "QC Flag" Then

                    For i As Int32 = 0 To dt.Rows.Count - 1
                        Select Case ConvString(dt.Rows(i)(column))

                            Case "Red"
                                spreadsheet.SetCellStyle(currentRow + i + 1, column.Ordinal + 1, redStyle)
                            Case "Amber"
                                spreadsheet.SetCellStyle(currentRow + i + 1, column.Ordinal + 1, amberStyle)
                            Case "Green"
                                spreadsheet.SetCellStyle(currentRow + i + 1, column.Ordinal + 1, greenStyle)
                        End Select

                    Next
                End If

                ' Any column whose name contains "%" is shown as a right-aligned percentage with
                ' two decimals.
                If column.ColumnName.Contains("%") Then

                    For i As Int32 = 0 To dt.Rows.Count - 1
                        ' Applied after the flag and Boolean handling, so this style is the one
                        ' left on a "%" column's cells.
                        spreadsheet.SetCellStyle(currentRow + i + 1, column.Ordinal + 1, percentageStyle)
                    Next
                End If
            Next

            ' currentRow now points where InsertImages starts stacking pictures.
            currentRow += dt.Rows.Count + 3
        End If
        ' Runs even when the table is empty. It fits columns 1 to Columns.Count + 1 of the check
        ' table, capped at width 75.
        spreadsheet.AutoFitColumn(1, dt.Columns.Count + 1, 75)

    End Sub

    Private Sub GetImagesFromLanvalorStorage(dt As DataTable)
        Using cmd As New Data.SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Get_LanvalorStorageSettings"

            Dim settings As DataTable = OpenDataTable(cmd)

            ' With no settings row, the storage properties keep whatever values they already had.
            If settings.Rows.Count > 0 Then
                LanvalorStorageApiUrl = settings.Rows(0)("StorageApiUrl").ToString
                LanvalorStorageApiKey = settings.Rows(0)("ApiKey").ToString
                LanvalorStorageSecret = settings.Rows(0)("GLSSecret").ToString
            End If
        End Using

        ' Called with the image table after the URL, key and secret are set above.
        PopulateLanvalorStorageAttachments("GenericPOSummaryReport_Images", dt)

    End Sub

    Private Sub InsertImages(ByRef currentRow As Int32, spreadsheet As SLDocument, dt As DataTable)

        If dt.Rows.Count > 0 Then

            Dim imageWatermarker As New ImageWatermarker()

            Dim config As New clsConfig
            ' Zero, the default, means images keep their stored size and each one takes 20 rows.
            Dim imageSize As Int32 = config.GetIntegerSetting(clsConfig.eOptionID.ImageSizeInPoSummaryExport, 0)
            Dim verticalCells As Int32 = 20
            If imageSize <> 0 Then
                ' Row step for each picture is the configured size divided by 20, rounded up. For
                ' example, a size of 300 gives 15 rows and 310 gives 16.
                verticalCells = System.Math.Ceiling(imageSize / 20)
            End If

            For Each row As DataRow In dt.Rows
                ' Rows without an attachment are skipped and do not advance currentRow.
                If row("Attachment") IsNot DBNull.Value Then

                    Dim rawphoto As Byte() = row("Attachment")

                    Dim photoName As String = ConvString(row("AttachmentFileName"))

                    If Not String.IsNullOrWhiteSpace(photoName) Then

                        Dim reportStream As New MemoryStream(rawphoto)

                        ' A non-blank file name is stamped onto the bottom-right of the image
                        ' before any resizing.
                        rawphoto = CType(imageWatermarker.ApplyTextToBottomRight(reportStream, photoName), MemoryStream).ToArray()

                    End If


                    If imageSize <> 0 Then
                        ' Resize happens after the watermark, so the stamped text is scaled with
                        ' the image.
                        rawphoto = ResizeAttachment(rawphoto, 0, imageSize)
                    End If

                    Dim picture As New SpreadsheetLight.Drawing.SLPicture(rawphoto.ToArray, ImagePartType.Jpeg)
                    ' SetPosition is zero-based while currentRow is 1-based, so the picture's top
                    ' edge sits on row currentRow in column A.
                    picture.SetPosition(currentRow - 1, 0)

                    spreadsheet.InsertPicture(picture)
                    ' Pictures stack downwards, one verticalCells block per image.
                    currentRow += verticalCells
                End If
            Next
        End If
    End Sub

    Private Sub SaveSpreadsheet(spreadsheet As SLDocument, stream As Stream)

        'get rid of default sheet
        spreadsheet.DeleteWorksheet("Sheet1")
        ' Selecting "Data" makes it the active sheet when the file is opened.
        spreadsheet.SelectWorksheet("Data")

        spreadsheet.SaveAs(stream)
        ' The document is finished once saved; the caller's stream now holds the workbook.
        spreadsheet.Dispose()

    End Sub

    Public Overridable Property AssessmentTypeID() As Int32
        Get
            ' With no IDs the getter returns the Int32 default of 0.
            If AssessmentTypeIDs IsNot Nothing AndAlso AssessmentTypeIDs.Count > 0 Then
                Return AssessmentTypeIDs(0)
            End If
        End Get
        Set(value As Int32)
            ' The setter always works on the first element. It creates the list or adds an item
            ' only when needed, and leaves other IDs untouched.
            If AssessmentTypeIDs Is Nothing Then
                AssessmentTypeIDs = New List(Of Int32)
            End If
            If AssessmentTypeIDs.Any Then
                AssessmentTypeIDs(0) = value
            Else
                AssessmentTypeIDs.Add(value)
            End If

        End Set
    End Property

    Public Shared Function GetPoSummaryRef() As clsGenericPOSummaryReport
        Dim config As New clsConfig
        Dim sPOSummaryReport As String

        ' Setting format is "assemblyFile;TypeName". Empty or "0" selects this built-in class.
        sPOSummaryReport = config.GetSetting(clsConfig.eOptionID.POSummaryReport)
        If IsNull(sPOSummaryReport) Then
            Return New clsGenericPOSummaryReport
        ElseIf sPOSummaryReport = "0" Then
            Return New clsGenericPOSummaryReport
        Else
            Dim segs() As String = sPOSummaryReport.Split(";"c)
            ' Any other number of ';'-separated parts returns Nothing without logging.
            If segs.Length <> 2 Then
                Return Nothing
            End If

            ' The file is looked up in the relative search path first, then the base directory,
            ' then the application folder.
            Dim searchDirectory As String = AppDomain.CurrentDomain.RelativeSearchPath
            If String.IsNullOrEmpty(searchDirectory) Then
                searchDirectory = AppDomain.CurrentDomain.BaseDirectory
            End If
            If String.IsNullOrEmpty(searchDirectory) Then
                searchDirectory = My.Application.Info.DirectoryPath
            End If

            Dim path As String = System.IO.Path.Combine(searchDirectory, segs(0))

            If System.IO.File.Exists(path) Then

                ' Loading from the file's bytes leaves the file on disk unlocked.
                Dim assy As System.Reflection.Assembly = System.Reflection.Assembly.Load(System.IO.File.ReadAllBytes(path))

                Dim types() As System.Type = assy.GetTypes()
                For Each t As System.Type In types
                    ' Types are matched on short name only. If creating one throws, it is logged
                    ' and the search goes on to later types with the same name.
                    If t.Name = segs(1) Then
                        Try
                            ' The cast of the created object to this class also happens inside the
                            ' Try, so a type that does not derive from it is logged as well.
                            Return assy.CreateInstance(t.FullName)
                        Catch ex As System.Reflection.TargetInvocationException
                            ErrLog.WriteToErrLog(ex, "GetPOSummaryRef TargetInvocationException", eErrorLevel.High, "", False, 0)
                        Catch ex As System.Exception
                            ErrLog.WriteToErrLog(ex, "GetPOSummaryRef", eErrorLevel.High, "", False, 0)
                        End Try
                    End If
                Next
            Else
                ErrLog.WriteToErrLog(Nothing, "clsQCReports GetPOSummaryRef", eErrorLevel.High, path & " not found!", False, 0)
            End If

        End If
        ' Reached on a missing file, a bad setting or no matching type, so callers must handle
        ' Nothing.
        Return Nothing
    End Function

    Protected Sub FillParameter(name As String, fromObject As Object)
        Dim fromType As Type = fromObject.GetType()

        ' Uses the runtime type, so properties declared on a derived report can also be filled.
        Dim toType As Type = [GetType]()
        Dim fromProperty As Reflection.PropertyInfo = fromType.GetProperty(name)
        Dim toProperty As Reflection.PropertyInfo = toType.GetProperty(name)
        ' A name missing on either object is silently skipped.
        If fromProperty IsNot Nothing AndAlso toProperty IsNot Nothing Then
            Dim val = fromProperty.GetValue(fromObject, Nothing)
            ' Throws if the value's type does not fit the target property.
            toProperty.SetValue(Me, val, Nothing)
        End If
    End Sub

    Public Overridable Function FillParameters(params As Object) As clsGenericPOSummaryReport
        Try
            ' An anonymous object such as New With {.POList = x} fills only POList; the other
            ' names are skipped.
            Dim props() As String = {"UserID", "DateFrom", "DateTo", "AssessmentTypeIDs",
                                     "AssessmentID", "SupplierID", "POList"
                                     }
            For Each prop As String In props
                FillParameter(prop, params)
            Next
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsGenericPOSummaryReport FillParameters", eErrorLevel.High, "", False, 0)
        End Try
        Return Me
    End Function

    ''' <summary>
    ''' Intentionally empty for this report type.
    ''' </summary>
    Protected Overrides Sub InitialiseReport()
    End Sub

    Public Overridable Function GetPoCommand(supplierId As Int32) As SqlClient.SqlCommand
        Try
            Dim dl As New clsDataLookup(UserID)
            Using cmdi = dl.GetLookupCommand(9, 5)
                ' Parameters are discovered from the lookup's stored procedure. Each value below
                ' is set only if that parameter exists there.
                DeriveParameters(cmdi)
                If cmdi.Parameters.Contains("@UserID") Then
                    cmdi.Parameters("@UserID").Value = UserID
                End If
                If cmdi.Parameters.Contains("@SupplierID") Then
                    cmdi.Parameters("@SupplierID").Value = supplierId
                End If
                If cmdi.Parameters.Contains("@DateFrom") Then
                    cmdi.Parameters("@DateFrom").Value = DateFrom
                End If
                If cmdi.Parameters.Contains("@DateTo") Then
                    cmdi.Parameters("@DateTo").Value = DateTo
                End If
                ' Returns from inside the Using block; any exception is logged and Nothing is
                ' returned.
                Return cmdi
            End Using
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsGenericPOSummaryReport GetPOCommand", eErrorLevel.High, "", False, 0)
        End Try
        Return Nothing
    End Function

    Public Shared Function GenerateReportFromDate(userId As Int32, startDate As DateTime, endDate As DateTime, reportName As String) As MemoryStream
        Try
            Dim POSummaryRpt = GetPoSummaryRef()
            ' A Nothing result from GetPoSummaryRef throws here and is logged by the Catch, which
            ' then returns Nothing.
            POSummaryRpt.UserID = userId
            Dim poNumbers = POSummaryRpt.GetListOfPosInDateRange(startDate, endDate)
            ' The whole date-range list goes into one PDF. CurrentPONumber is not set here.
            POSummaryRpt.FillParameters(New With {.POList = poNumbers})
            ' No PO is given, so the name has no PO part.
            Dim memstream As New NamedMemoryStream With {.Name = GetPOSummaryReportName(reportName, startDate, "")}
            If POSummaryRpt.ExportToPDF(CType(memstream, MemoryStream)) Then
                Return memstream
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsGenericPOSummaryReport GenerateReportFromDate", eErrorLevel.High, "", False, 0)
        End Try

        Return Nothing
    End Function

    Public Shared Function GenerateExcelExportFromPOList(userId As Int32, POList As Dictionary(Of Int32, String)) As MemoryStream
        Try

            Return GenerateZipOrSingleFromPOList(userId, POList, Function(rpt, stream) rpt.ExportToExcel(stream),
                                          Function(r) "POSummary_" & CurrentPONumber & ".xlsx",
                                          Function() "POSummary.zip")
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsGenericPOSummaryReport GenerateZipReportFromDate", eErrorLevel.High, "", False, 0)
        End Try

        Return Nothing
    End Function

    Private Shared Function GenerateZipOrSingleFromPOList(userId As Int32, POList As Dictionary(Of Int32, String),
                                                          fileGenerator As Func(Of clsGenericPOSummaryReport, MemoryStream, Boolean),
                                                          singlenameGenerator As Func(Of clsGenericPOSummaryReport, String),
                                                          zipnameGenerator As Func(Of String)) As MemoryStream
        Try


            Dim POSummaryRpt = GetPoSummaryRef()
            POSummaryRpt.UserID = userId


            ' An empty list returns Nothing, and a Nothing list throws and is logged, so no file
            ' is made.
            If POList.Count = 0 Then
                Return Nothing
            End If
            If POList.Count > 1 Then


                ' For Some Customers POList can be huge - report gen will run out
                ' Of memory.
                POSummaryRpt.ManualResetDataTables = True

                ' produce a zip with multiple report contents
                Dim summaries As New List(Of NamedMemoryStream)
                ' Distinct makes a PO that appears under several keys export once.
                For Each po As String In POList.Values.Distinct()
                    Try
                        Try
                            CurrentPONumber = po
                            ' The full list is passed each time; WriteReportDataToExcelStream
                            ' narrows it to CurrentPONumber.
                            POSummaryRpt.FillParameters(New With {.POList = POList})
                            Dim reponame = New NamedMemoryStream With {.Name = singlenameGenerator.Invoke(POSummaryRpt)}

                            If fileGenerator.Invoke(POSummaryRpt, reponame) Then
                                summaries.Add(reponame)
                            End If
                        Catch exi As Exception
                            ErrLog.WriteToErrLog(exi, "clsGenericPOSummaryReport GenerateZipReportFromDate Inner loop", eErrorLevel.High, "", False, 0)
                        End Try
                    Finally
                        ' Always cleared, even after a failure, so no later export inherits a
                        ' stale PO.
                        CurrentPONumber = Nothing
                    End Try
                Next

                ' Paired with setting ManualResetDataTables before the loop; Cleanup runs once
                ' after every PO is done.
                If POSummaryRpt.ManualResetDataTables Then
                    POSummaryRpt.Cleanup()
                End If

                If summaries.Count > 0 Then
                    Dim reponame = New NamedMemoryStream With {.Name = zipnameGenerator.Invoke()}
                    ' The True argument makes C1ZipFile create a new archive in the stream.
                    Dim historyZip As New C1ZipFile(reponame, True)
                    For Each summary In summaries
                        ' Each report stream was left at its end after writing, so it is rewound
                        ' before being copied into the zip. Entries are named by the stream's
                        ' Name.
                        summary.Position = 0
                        historyZip.Entries.Add(summary, summary.Name)
                    Next
                    ' Close writes out the archive; the zip stream is returned only after that.
                    historyZip.Close()
                    Return reponame
                End If
            Else
                ' One PO: CurrentPONumber stays unset, so the report covers POList, which here
                ' holds just that PO.
                POSummaryRpt.FillParameters(New With {.POList = POList})
                Dim memstream As New NamedMemoryStream With {.Name = singlenameGenerator.Invoke(POSummaryRpt)}
                If fileGenerator.Invoke(POSummaryRpt, memstream) Then
                    Return memstream
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsGenericPOSummaryReport GenerateZipReportFromDate", eErrorLevel.High, "", False, 0)
        End Try

        ' Also reached when every PO in a multi-PO run failed.
        Return Nothing
    End Function

    Public Shared Function GenerateZipReportFromDate(userId As Int32, startDate As DateTime, endDate As DateTime, reportName As String) As MemoryStream
        Try
            Dim POSummaryRpt = GetPoSummaryRef()

            POSummaryRpt.UserID = userId
            ' A Nothing result from the range query makes POList.Count throw inside the helper;
            ' the helper logs it and returns Nothing.
            Dim poNumbers = POSummaryRpt.GetListOfPosInDateRange(startDate, endDate)


            Return GenerateZipOrSingleFromPOList(userId, poNumbers, Function(rpt, stream) rpt.ExportToPDF(stream),
                                          Function(r) GetPOSummaryReportName(reportName, startDate, CurrentPONumber),
                                          Function() String.Format("POSummary_{0}.zip", startDate.ToString("yyyy_MM_dd")))
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsGenericPOSummaryReport GenerateZipReportFromDate", eErrorLevel.High, "", False, 0)
        End Try

        Return Nothing
    End Function

    Public Overridable Function GetListOfPosInDateRange(startDate As Date, endDate As Date) As Dictionary(Of Int32, String)
        ' Keys are 1-based running counters, not PO identifiers, so a PO returned twice is stored
        ' twice.
        Dim ret As New Dictionary(Of Int32, String)
        Using dtPocount = myDb.ExecuteQuery("QRY_Response_GetPOList",
                                        New With {.UserID = UserID, .StartDate = startDate, .EndDate = endDate}, 0)
            ' A failed query returns Nothing; an empty result returns an empty dictionary.
            If dtPocount Is Nothing Then
                Return Nothing
            End If
            Dim poCounter As Int32 = 1
            For Each po As DataRow In dtPocount.Rows
                ret.Add(poCounter, ConvString(po("PO")))
                poCounter += 1
            Next
        End Using
        Return ret
    End Function

    Private Shared Function GetPOSummaryReportName(reportName As String, startDate As Date, Optional poNumber As String = "") As String
        If String.IsNullOrEmpty(reportName) Then
            ' The format indexes are swapped so the PO comes first. PO "A12" gives
            ' "POSummary_A12_yyyy_MM_dd.pdf", and no PO gives "POSummary_yyyy_MM_dd.pdf".
            Return String.Format(If(String.IsNullOrEmpty(poNumber), "POSummary_{0}.pdf", "POSummary_{1}_{0}.pdf"),
                                      startDate.ToString("yyyy_MM_dd"), poNumber)
        Else
            ' FileInfo.Name drops any directory. When a PO is given, reportName must contain a
            ' lower-case ".pdf", or IndexOf returns -1 and Insert throws. "out\Summary.pdf" with
            ' PO A12 gives "Summary_A12.pdf". The inserted text comes from CurrentPONumber, which
            ' callers set to the same value as poNumber.
            Return If(String.IsNullOrEmpty(poNumber), New FileInfo(reportName),
                      New FileInfo(reportName.Insert(
                          reportName.IndexOf(".pdf", StringComparison.Ordinal),
                          String.Format("_{0}", CurrentPONumber)))).Name
        End If
    End Function

End Class

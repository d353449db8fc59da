' Looks up a stock batch by its barcode and shows the batch's label details, movements, source
' stock codes and linked batches, then fills a set of trace grids on demand. TraceBarcode sets
' TraceBatchID and the full-trace flag. The label, movement and source grids are queried by the
' barcode text. The linked grid and the trace-tab grids are queried by batch ID, through the
' stored procedure named in each grid's Tag. The trace-tab grids are filled only when the user
' opens the trace tab after a successful lookup. The print-label, export and print-trace buttons
' stay enabled only from a successful lookup until the barcode box is next edited.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.StockControl
Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient
Public Class frmTraceBarcode


    ''' <summary>
    ''' Set True by each successful lookup and cleared once the trace-tab grids have been filled, so
    ''' switching back to the trace tab does not re-query until the next lookup.
    ''' </summary>
    Private blnRunFullTrace As Boolean = False
    Private TraceBatchID As Integer = 0

    ''' <summary>
    ''' When a caller sets this before the form loads, the Load handler copies it into the barcode
    ''' box and traces it at once.
    ''' </summary>
    Public Barcode As String

    ''' <summary>
    ''' Tabs for modules that are not installed are removed from tbcTrace. Because the fill and
    ''' export loops walk tbcTrace.TabPages, the grids on removed tabs are never queried or
    ''' exported.
    ''' </summary>
    Private Sub frmTraceBarcode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            InitialiseModule()

            FormatGrid(flexLabel, False, False, False)
            FormatGrid(flexMovements, False, False, True)
            FormatGrid(flexLinked, False, False, True)
            FormatGrid(flexSourceStockCodes, False, False, True)

            For Each myTabPage As TabPage In tbcLabel.TabPages
                myTabPage.BackColor = System.Drawing.SystemColors.Control
            Next

            For Each myTabPage As TabPage In tbcTrace.TabPages
                myTabPage.BackColor = System.Drawing.SystemColors.Control
            Next

            If Not myModules.ModuleInstalled(eModule.Extended_Trace) Then
                tbcTrace.TabPages.Remove(tabApps)
                tbcTrace.TabPages.Remove(tabHarvestAllocation)
                tbcTrace.TabPages.Remove(tabFields)
            End If

            If Not myModules.ModuleInstalled(eModule.QA) Then
                tbcTrace.TabPages.Remove(tabQAActions)
            End If

            If Not myModules.ModuleInstalled(eModule.Produce_Manager) Then
                tbcTrace.TabPages.Remove(tabProductionIn)
                tbcTrace.TabPages.Remove(tabProductionOut)
            End If

            If Not myModules.ModuleInstalled(eModule.Cold_Store) Then
                tbcTrace.TabPages.Remove(tabAdjustments)
            End If

            If Not myModules.ModuleInstalled(eModule.Stock_Control_Replenishment) Then
                tbcTrace.TabPages.Remove(tabOrderAllocation)
            End If

            If Not myModules.ModuleInstalled(eModule.Stock_Control_Fulfilment) Then
                tbcTrace.TabPages.Remove(tabDispatch)
            End If


            ' The automatic trace runs last, after the grids are formatted and the tabs trimmed,
            ' so the first lookup fills a finished layout.
            If Len(Barcode) > 0 Then
                txtBarcode.Text = Barcode
                Call TraceBarcode()
            End If


        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmTraceBarcode_Load", eErrorLevel.Low, "", False)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrace.Click
        TraceBarcode()
    End Sub

    ''' <summary>
    ''' Uses two queries. The first accepts only batches with RecordStatus below 201. If that finds
    ''' nothing, a second query reads the status without the filter, so that the user sees a
    ''' different caption for a batch that exists at status 201 or above than for a barcode that is
    ''' not found.
    ''' </summary>
    Private Sub TraceBarcode()

        ' Reset first, so that after a failed lookup any trace or report query uses batch 0 rather
        ' than the previous batch.
        TraceBatchID = 0

        If txtBarcode.Text.Trim = "" Then

            MessageBox.Show(myCaptions.ReadCaption(104), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtBarcode.Focus()
        Else

            Dim myReader As SqlClient.SqlDataReader = Nothing
            Try

                Hourglass(True)

                'clear previous Commodity information
                flexLabel.Rows.Count = 0
                flexMovements.Rows.Count = 0

                'get batch
                Dim mySelect As String = "SELECT StockBatchID, Barcode FROM PM_StockBatch" _
                    & " WHERE (Barcode = @Barcode) AND (RecordStatus<201)"
                Dim myCMD As New SqlClient.SqlCommand
                With myCMD
                    .Connection = SystemGlobals.PMdb.cnn
                    .CommandType = CommandType.Text
                    ' Raises the timeout to at least 240 seconds but never lowers a larger
                    ' default; the other commands in this form use the same guard.
                    If .CommandTimeout < 240 Then .CommandTimeout = 240
                    .CommandText = mySelect
                    ' Trimmed and upper-cased, so " abc1 " is looked up as "ABC1".
                    .Parameters.AddWithValue("@Barcode", txtBarcode.Text.Trim.ToUpper)
                End With
                myReader = myCMD.ExecuteReader

                If myReader.Read Then
                    TraceBatchID = myReader("StockBatchID")
                    blnRunFullTrace = True
                    ' Writes the normalised barcode back before the later fills, which read
                    ' txtBarcode.Text directly. Setting the text can raise TextChanged, which
                    ' disables btnPrintLabel, so this must come before the enable on the next
                    ' line.
                    txtBarcode.Text = txtBarcode.Text.Trim.ToUpper

                    ' Enabling this button also enables the export and print-trace buttons through
                    ' btnPrintLabel_EnabledChanged.
                    btnPrintLabel.Enabled = True
                    myReader.Close()

                    FillLabelGrid()
                    FillMovementsGrid()
                    ' Barcodes starting "INT" have no source stock codes tab. The tab count (5
                    ' with the tab, 4 without) is used to remove or re-add the tab only once, so
                    ' repeated lookups never duplicate it.
                    If Microsoft.VisualBasic.Left(txtBarcode.Text.Trim.ToUpper, 3) = "INT" Then
                        If tbcLabel.TabPages.Count = 5 Then
                            tbcLabel.TabPages.Remove(tbpSourceStockCodes)
                        End If
                    Else
                        If tbcLabel.TabPages.Count = 4 Then
                            tbcLabel.TabPages.Add(tbpSourceStockCodes)
                        End If
                        FillSourceStockCodes()
                    End If
                    FillTraceGrid(flexLinked)
                    ' Forces the label tab to be current. A later switch to the trace tab then
                    ' raises SelectedIndexChanged, which fills the trace grids for this batch.
                    tbcLabel.SelectedTab = tpgLabel

                Else

                    myReader.Close()
                    mySelect = "SELECT RecordStatus FROM PM_StockBatch" _
                      & " WHERE (Barcode = @Barcode) "
                    myCMD = New SqlClient.SqlCommand
                    With myCMD
                        .Connection = SystemGlobals.PMdb.cnn
                        .CommandType = CommandType.Text
                        If .CommandTimeout < 240 Then .CommandTimeout = 240
                        .CommandText = mySelect
                        .Parameters.AddWithValue("@Barcode", txtBarcode.Text.Trim.ToUpper)
                    End With


                    Dim myReturn As Integer
                    ' With no matching row ExecuteScalar yields nothing and NullToZero turns it
                    ' into 0, which falls into the not-found message below.
                    myReturn = NullToZero(myCMD.ExecuteScalar, 0)

                    If myReturn >= 201 Then
                        MessageBox.Show(myCaptions.ReadCaption(218), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        MessageBox.Show(myCaptions.ReadCaption(104), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If


                    txtBarcode.Focus()

                End If
                ' Both branches have already closed the reader; Close on a closed SqlDataReader
                ' does nothing.
                myReader.Close()
            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "frmTraceBarcode TraceBarcode", eErrorLevel.High, "", False)
            Finally
                Hourglass(False)
                If Not myReader Is Nothing Then
                    If Not myReader.IsClosed Then myReader.Close()
                End If
            End Try
        End If

    End Sub

    ''' <summary>
    ''' A yellow background marks the box while it has focus, and selecting all lets a new scan or
    ''' typed code replace the old one.
    ''' </summary>
    Private Sub txtBarcode_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBarcode.GotFocus
        With txtBarcode
            .BackColor = System.Drawing.Color.Yellow
            .SelectAll()
        End With

    End Sub

    Private Sub txtBarcode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBarcode.KeyDown
        ' Enter runs the same lookup as the trace button.
        If e.KeyCode = Keys.Enter Then TraceBarcode()
    End Sub

    ''' <summary>
    ''' Shows one record transposed: one grid row per result field, with the column caption in
    ''' column 0 and the value in column 1. Only the first record is read. With no record the
    ''' captions appear with empty values, and fields that are null in the record are hidden.
    ''' </summary>
    Private Sub FillLabelGrid()

        Dim myReader As SqlClient.SqlDataReader = Nothing
        Try

            Dim myCMD As New SqlClient.SqlCommand
            With myCMD
                If .CommandTimeout < 240 Then .CommandTimeout = 240
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                ' Package barcodes beginning "PKC" use a separate label procedure. Substring needs
                ' at least three characters, so a shorter barcode throws here and the general
                ' Catch logs it.
                If txtBarcode.Text.Substring(0, 3).ToUpper = "PKC" Then
                    .CommandText = "QRY_Trace_BarcodeLabelPackage"
                Else
                    .CommandText = "QRY_Trace_BarcodeLabel"
                End If

                .Parameters.Add(New SqlClient.SqlParameter("@Barcode", txtBarcode.Text))
            End With
            Debug.Print(myCMD.CommandText)
            Debug.Print("Started: " + CStr(Now))

            myReader = myCMD.ExecuteReader

            Debug.Print("Finished: " + CStr(Now))

            With flexLabel
                .Redraw = False
                .Clear()
                ' Rows are sized to the field count before reading, because each field becomes a
                ' row; a result with 12 columns gives a 12-row, 2-column grid.
                .Rows.Count = myReader.FieldCount
                .Cols.Count = 2

                For N As Integer = 0 To myReader.FieldCount - 1
                    Dim myRow As Row = .Rows(N)
                    myRow(0) = SystemGlobals.myCaptions.ReadDBCaption(myReader.GetName(N))
                Next

                If myReader.HasRows Then
                    myReader.Read()

                    For N As Integer = 0 To myReader.FieldCount - 1
                        Dim myRow As Row = .Rows(N)
                        myRow(1) = myReader(N)

                        If IsNull(myReader(N)) Then myRow.Visible = False
                    Next

                End If


                .Cols(0).TextAlign = TextAlignEnum.RightCenter
                ' The caption column becomes fixed, so it acts as a row header beside the value
                ' column.
                .Cols.Fixed = 1
                .Cols(1).TextAlign = TextAlignEnum.LeftCenter
                .AutoSizeCols(0, .Cols.Count - 1, 2)

            End With

        Catch mySQLExcept As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(mySQLExcept, "frmTraceBarcode FillLabelGrid SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmTraceBarcode FillLabelGrid", eErrorLevel.Low, "", False)
        Finally
            If Not myReader Is Nothing Then
                If Not myReader.IsClosed Then myReader.Close()
            End If
            flexLabel.Redraw = True
        End Try

    End Sub

    ''' <summary>
    ''' Fills the movements grid with a caption header row and one row per returned record, then
    ''' outlines it by the first column.
    ''' </summary>
    Private Sub FillMovementsGrid()

        Dim myReader As SqlClient.SqlDataReader = Nothing
        Try
            Hourglass(True)

            Dim myCMD As New SqlClient.SqlCommand
            With myCMD
                .Connection = SystemGlobals.PMdb.cnn
                If .CommandTimeout < 240 Then .CommandTimeout = 240
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Trace_BarcodeMovements"
                .Parameters.Add(New SqlClient.SqlParameter("@Barcode", txtBarcode.Text))
            End With
            myReader = myCMD.ExecuteReader

            With flexMovements
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = myReader.FieldCount

                Dim colRow As Row = .Rows.Add
                For N As Integer = 0 To myReader.FieldCount - 1
                    colRow.Item(N) = SystemGlobals.myCaptions.ReadDBCaption(myReader.GetName(N))
                Next
                ' The caption row must be fixed before Subtotal runs, so it is not grouped as
                ' data.
                .Rows.Fixed = 1

                If myReader.HasRows Then
                    While myReader.Read
                        Dim aRow As Row = .Rows.Add
                        For N As Integer = 0 To myReader.FieldCount - 1
                            aRow.Item(N) = myReader(N)
                        Next
                    End While
                End If

                .Tree.Style = TreeStyleFlags.Simple
                .Tree.Column = 0

                ' Subtotal starts a new group each time the value in column 0 changes, so the
                ' order of rows from the procedure decides the grouping. The first call adds
                ' untotalled level-1 group rows; the second adds a sum of column 3 to each group.
                .Subtotal(AggregateEnum.None, 1, 0, 1)
                .Subtotal(AggregateEnum.Sum, 1, 0, 3)

                .AutoSizeCols(0, 0, .Rows.Count - 1, .Cols.Count - 1, 2, AutoSizeFlags.SameSize)
            End With

            myReader.Close()
        Catch mySQLExcept As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(mySQLExcept, "frmTraceBarcode FillMovementsGrid SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmTraceBarcode FillMovementsGrid", eErrorLevel.Low, "", False)
        Finally
            If Not myReader Is Nothing Then
                If Not myReader.IsClosed Then myReader.Close()
            End If
            flexMovements.Redraw = True
            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Same layout as the movements grid but grouped only, with no totals. It is filled only for
    ''' barcodes not starting "INT".
    ''' </summary>
    Private Sub FillSourceStockCodes()

        Dim myReader As SqlClient.SqlDataReader = Nothing
        Try
            Hourglass(True)

            Dim myCMD As New SqlClient.SqlCommand
            With myCMD
                .Connection = SystemGlobals.PMdb.cnn
                If .CommandTimeout < 240 Then .CommandTimeout = 240
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Trace_BarcodeSourceStockCodes"
                .Parameters.Add(New SqlClient.SqlParameter("@Barcode", txtBarcode.Text))
            End With
            myReader = myCMD.ExecuteReader

            With flexSourceStockCodes
                .Redraw = False
                .Clear()
                .Rows.Count = 0

                ' The early exit leaves the grid cleared. It still runs the Finally block, which
                ' closes the reader, restores redraw and resets the cursor.
                If Microsoft.VisualBasic.Left(txtBarcode.Text.Trim.ToUpper, 3) = "INT" Then
                    Exit Sub
                End If

                .Cols.Count = myReader.FieldCount

                Dim colRow As Row = .Rows.Add
                For N As Integer = 0 To myReader.FieldCount - 1
                    colRow.Item(N) = SystemGlobals.myCaptions.ReadDBCaption(myReader.GetName(N))
                Next
                .Rows.Fixed = 1

                If myReader.HasRows Then
                    While myReader.Read
                        Dim aRow As Row = .Rows.Add
                        For N As Integer = 0 To myReader.FieldCount - 1
                            aRow.Item(N) = myReader(N)
                        Next
                    End While
                End If

                .Tree.Style = TreeStyleFlags.Simple
                .Tree.Column = 0

                .Subtotal(AggregateEnum.None, 1, 0, 1)

                .AutoSizeCols(0, 0, .Rows.Count - 1, .Cols.Count - 1, 2, AutoSizeFlags.SameSize)
            End With

            myReader.Close()
        Catch mySQLExcept As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(mySQLExcept, "frmTraceBarcode FillSourceStockCodes SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmTraceBarcode FillSourceStockCodes", eErrorLevel.Low, "", False)
        Finally
            If Not myReader Is Nothing Then
                If Not myReader.IsClosed Then myReader.Close()
            End If
            flexSourceStockCodes.Redraw = True
            Hourglass(False)
        End Try

    End Sub


    ''' <summary>
    ''' Generic filler for any trace grid. The stored procedure to run is the grid's Tag, called
    ''' with the current TraceBatchID. Every result column becomes a grid column headed and named by
    ''' its caption.
    ''' </summary>
    Private Sub FillTraceGrid(ByVal flexTrace As C1FlexGrid)

        Dim myReader As SqlClient.SqlDataReader = Nothing
        Try
            Hourglass(True)
            FormatGrid(flexTrace, False, False, True)

            Dim myCMD As New SqlClient.SqlCommand
            With myCMD
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                ' A grid with no Tag throws here; the general Catch logs it and the grid stays
                ' empty.
                .CommandText = flexTrace.Tag.ToString
                If .CommandTimeout < 240 Then .CommandTimeout = 240
                .Parameters.AddWithValue("@StockBatchID", TraceBatchID)
            End With
            myReader = myCMD.ExecuteReader

            With flexTrace
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = myReader.FieldCount

                'Set headings using caption table
                Dim colRow As Row = .Rows.Add
                For N As Integer = 0 To myReader.FieldCount - 1
                    colRow.Item(N) = SystemGlobals.myCaptions.ReadDBCaption(myReader.GetName(N))
                    ' Column names come from captions, so two result fields with the same caption
                    ' give two columns with the same name.
                    .Cols(N).Name = SystemGlobals.myCaptions.ReadDBCaption(myReader.GetName(N))

                    ' DateTime columns are typed and given the localised format, so dates display
                    ' and export consistently rather than as raw text.
                    If myReader.GetFieldType(N).Name = "DateTime" Then
                        .Cols(N).DataType = GetType(System.DateTime)
                        .Cols(N).Format = LocalizationFunctions.DateTimeFormat
                    End If
                Next

                Dim BlnFirst As Boolean = False

                .Rows.Fixed = 1

                If myReader.HasRows Then
                    While myReader.Read
                        Dim aRow As Row = .Rows.Add
                        For N As Integer = 0 To myReader.FieldCount - 1
                            If BlnFirst = False Then
                            End If
                            aRow.Item(N) = myReader(N)
                        Next
                        If BlnFirst = False Then
                            BlnFirst = True
                        End If

                    End While
                End If

                ' Sizing every column after the last row is added fits widths to the full data
                ' set.
                .AutoSizeCols()

            End With


            myReader.Close()
        Catch mySQLExcept As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(mySQLExcept, "frmTraceBarcode FillTraceGrid SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmTraceBarcode FillTraceGrid", eErrorLevel.Low, "", False)
        Finally
            If Not myReader Is Nothing Then If Not myReader.IsClosed Then myReader.Close()


            flexTrace.Redraw = True

            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Row 0 is the fixed caption row, so only data rows trigger a new trace. Column 1 is read as
    ''' the linked batch's barcode and becomes the new lookup.
    ''' </summary>
    Private Sub flexLinked_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexLinked.DoubleClick
        If flexLinked.Row > 0 Then
            txtBarcode.Text = flexLinked(flexLinked.Row, 1)
            TraceBarcode()
        End If
    End Sub

    ''' <summary>
    ''' Checks again that the batch exists before printing, because the box could have been changed
    ''' by code that does not go through TraceBarcode.
    ''' </summary>
    Private Sub btnPrintLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintLabel.Click
        Dim myBatch As New clsStockBatch

        If myBatch.BatchExists(txtBarcode.Text) Then
            myBatch.PrintLabel(0, True)
        Else
            MessageBox.Show(myCaptions.ReadCaption(104), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtBarcode.Focus()
        End If
    End Sub

    Private Sub txtBarcode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBarcode.LostFocus
        txtBarcode.BackColor = System.Drawing.SystemColors.Window
    End Sub

    ''' <summary>
    ''' Saves every grid placed directly on a trace tab into one workbook, passing each tab's text
    ''' as the sheet name. Only visible cells are exported, including the fixed header cells.
    ''' Cancelling the dialog leaves the path empty and nothing is written.
    ''' </summary>
    Private Sub btnExportTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportTrace.Click
        Try
            Dim mySaveFileDialog As New SaveFileDialog
            Dim sFilePath As String = ""

            With mySaveFileDialog
                .DefaultExt = ".xls"
                ' The suggested file name combines the form caption with the barcode, for example
                ' "Trace (ABC1)".
                .FileName = Me.Text & " (" & txtBarcode.Text & ")"
                .Filter = "Excel workbook|*.xls"
                .FilterIndex = 1
                If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    sFilePath = .FileName
                End If

            End With

            If sFilePath = "" Then Exit Sub

            For Each myTabPage As TabPage In tbcTrace.TabPages
                ' Only controls directly on the tab are checked; a grid nested inside a panel or
                ' other container on the tab is not exported.
                For Each myControl As Control In myTabPage.Controls
                    If TypeOf myControl Is C1FlexGrid Then
                        Dim myGrid As C1.Win.C1FlexGrid.C1FlexGrid = myControl
                        myGrid.SaveExcel(sFilePath, myTabPage.Text, C1.Win.C1FlexGrid.FileFlags.VisibleOnly Or C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells)
                    End If
                Next


            Next

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmTraceBarcode btnExportTrace_Click", eErrorLevel.Medium, "", False)
        End Try


    End Sub

    ''' <summary>
    ''' Any edit, including the normalising write in TraceBarcode, disables the print and export
    ''' buttons until a lookup succeeds again.
    ''' </summary>
    Private Sub txtBarcode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBarcode.TextChanged
        btnPrintLabel.Enabled = False
    End Sub

    ''' <summary>
    ''' Keeps the export and print-trace buttons in step with the print-label button, so all three
    ''' share one enabled state.
    ''' </summary>
    Private Sub btnPrintLabel_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrintLabel.EnabledChanged
        btnExportTrace.Enabled = btnPrintLabel.Enabled
        btnPrintTrace.Enabled = btnPrintLabel.Enabled
    End Sub

    ''' <summary>
    ''' Fills the trace-tab grids the first time the trace tab is opened after a lookup. Removed
    ''' module tabs are skipped because they are no longer in TabPages.
    ''' </summary>
    Private Sub tbcLabel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbcLabel.SelectedIndexChanged
        If tbcLabel.SelectedTab Is tpgTrace Then
            If blnRunFullTrace Then
                Try
                    For Each myTabPage As TabPage In tbcTrace.TabPages
                        For Each myControl As Control In myTabPage.Controls
                            If TypeOf myControl Is C1FlexGrid Then
                                Dim myGrid As C1FlexGrid = myControl
                                Call FillTraceGrid(myGrid)
                            End If
                        Next
                    Next
                    tbcTrace.SelectedIndex = 0
                Catch ex As Exception
                    SystemGlobals.ErrLog.WriteToErrLog(ex, "frmTraceBarcode tbcLabel_SelectedIndexChanged", eErrorLevel.Medium, "", False)
                Finally
                    ' Cleared in Finally, so a failure part way through still stops the fill from
                    ' repeating on every later tab switch for the same batch.
                    blnRunFullTrace = False
                End Try

            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs the trace report procedure for the current batch and user and shows it through the
    ''' report viewer.
    ''' </summary>
    Private Sub btnPrintTrace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrintTrace.Click

        Hourglass(True)

        Try
            Dim myCMD As New SqlClient.SqlCommand
            With myCMD
                If .CommandTimeout < 240 Then .CommandTimeout = 240
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_Trace_Barcode"
                .Parameters.AddWithValue("@StockBatchID", TraceBatchID)
                .Parameters.AddWithValue("@UserID", gUserID)
            End With


            ' In debug mode the procedure is also run into a DataTable and its XML schema is
            ' written to a fixed file. Any error there is ignored, so the report still opens.
            If SystemGlobals.blnDebug Then
                Try
                    Dim myTable As System.Data.DataTable = OpenDataTable(myCMD)
                    myTable.WriteXmlSchema("C:\Work Files\Development\Produce Manager\Trace\Reports\TraceBarcodeReport.xsd")
                    myTable.Dispose()
                Catch ex2 As Exception

                End Try
            End If

            Dim myReport As New clsReports
            With myReport
                ' The report definition is loaded by assembly name and file, then rptTraceBarcode
                ' is shown with this form as owner, using the command above as its data source.
                .LoadReportFile("Lanvalor.TT.Trace", "TraceReports.xml")
                .ViewReport(myCMD, "rptTraceBarcode", Me, False, Nothing, Nothing, Nothing, Nothing)
            End With

        Catch mySQLExcept As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(mySQLExcept, "frmTraceBarcode btnPrintTrace_Click SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmTraceBarcode btnPrintTrace_Click", eErrorLevel.Medium, "", False)
        End Try
        ' Placed after the Try block rather than in Finally; both Catch clauses swallow every
        ' exception, so the cursor is still restored after a logged error.
        Hourglass(False)

    End Sub
End Class

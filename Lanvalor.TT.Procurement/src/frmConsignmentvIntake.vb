' The form lets a user pick a date range, load a summary grid from a stored procedure, and see
' detail rows for whichever summary row is selected. The detail query takes its stock code ID from
' hidden column 0 of the selected summary row. bFillingSummary is shared state: it is set while
' the summary is rebuilt, so selection events raised during that time do not start detail queries,
' and Export checks it too. Export runs its own export procedure over the same range and writes
' the rows into a new Excel workbook through late-bound automation. Each query uses the shared
' PMdb.cnn connection and passes the To date through EndOfDate.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.GridFunctions
Imports System.Data.SqlClient

Public Class frmConsignmentvIntake
    ''' <summary>
    ''' True only while FillSummaryGrid runs; FillDetailGrid and Export return at once when it is
    ''' set.
    ''' </summary>
    Private bFillingSummary As Boolean = False

    '--------------------------------------------------------------------------------------------
    ' Form Level Subroutines
    '--------------------------------------------------------------------------------------------

    Private Sub frmConsignmentvIntake_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '----------------------------------------------------------------
        ' Initialise form when shown
        '----------------------------------------------------------------
        Try
            Call InitialiseModule()

            ' Default range is the last seven days up to today.
            dtpFrom.Value = Date.Today.AddDays(-7)
            dtpTo.Value = Date.Today

            Call FormatGrid(flexDetail, False, False, True)
            Call FormatGrid(flexSummary, False, False, True)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmConsignmentvIntake_Load", eErrorLevel.CriticalError, "", False)
        End Try
    End Sub

    '--------------------------------------------------------------------------------------------
    ' Grid Fill Subroutines
    '--------------------------------------------------------------------------------------------

    Private Sub btnFill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFill.Click
        '----------------------------------------------------------------
        ' Fill Summary Data into flexSummary
        '----------------------------------------------------------------

        FillSummaryGrid()

    End Sub

    Private Sub FillSummaryGrid()
        '----------------------------------------------------------------
        ' Fill Summary Data into flexSummary
        '----------------------------------------------------------------
        Dim cmdStaff As SqlCommand
        Dim drStaff As SqlDataReader = Nothing
        Dim rowNew As C1.Win.C1FlexGrid.Row
        Dim ixFld As Integer

        ' Set before any rows are cleared, so selection changes raised while the summary grid is
        ' rebuilt reach FillDetailGrid as a no-op instead of a query.
        bFillingSummary = True
        flexSummary.Rows.Count = 0
        ' Detail rows belong to the previous summary selection, so they are dropped as well.
        flexDetail.Rows.Count = 0

        Try
            cmdStaff = New SqlCommand
            With cmdStaff
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_ConsignmentIntake_Summary"
                .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                .Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
            End With

            Call Hourglass(True)
            drStaff = cmdStaff.ExecuteReader
            With flexSummary
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' The grid's shape follows whatever columns the procedure returns rather than a
                ' fixed layout.
                .Cols.Count = drStaff.FieldCount
                ' Row 0 becomes the header, holding captions translated by ReadDBCaption, while
                ' each column's Name keeps the raw field name.
                rowNew = .Rows.Add
                For ixFld = 0 To drStaff.FieldCount - 1
                    rowNew(ixFld) = myCaptions.ReadDBCaption(drStaff.GetName(ixFld))
                    .Cols(ixFld).Caption = rowNew(ixFld)
                    .Cols(ixFld).Name = drStaff.GetName(ixFld)
                    ' Columns from index 2 onward get the numeric format; with five fields,
                    ' columns 2, 3 and 4 are formatted and columns 0 and 1 are left as returned.
                    If ixFld > 1 Then
                        .Cols(ixFld).Format = NumberFormat(-1)
                    End If
                Next
                ' Column 0 is hidden but still holds the value FillDetailGrid reads as the stock
                ' code ID.
                .Cols(0).Visible = False
                ' With one fixed row, data starts at row 1, which is why FillDetailGrid treats Row
                ' > 0 as a real selection.
                .Rows.Fixed = 1

                If drStaff.HasRows Then
                    Do While drStaff.Read()
                        rowNew = .Rows.Add
                        For ixFld = 0 To drStaff.FieldCount - 1
                            rowNew(ixFld) = drStaff(ixFld)
                        Next
                    Loop
                End If

                .AutoSizeCols(0, .Cols.Count - 1, 2)
            End With
            ' Closed here on success; the Finally block closes it if an exception left it open,
            ' since an open reader on the shared connection would block the next command unless
            ' multiple active result sets are enabled.
            drStaff.Close()

        Catch ExSQL As System.Data.SqlClient.SqlException
            ' SQL errors are logged as critical and all others as minor; neither is rethrown, so
            ' the grid may be left empty or only partly filled.
            ErrLog.WriteToErrLog(ExSQL, "frmConsignmentvIntake FillSummaryGrid SqlException", eErrorLevel.CriticalError, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmConsignmentvIntake FillSummaryGrid", eErrorLevel.MinorError, "", False)
        Finally
            If Not (drStaff Is Nothing) Then
                If Not drStaff.IsClosed Then drStaff.Close()
            End If
            ' Redraw is restored in Finally so the grid is never left frozen after an error.
            flexSummary.Redraw = True
            Call Hourglass(False)
        End Try

        ' Both Catch blocks handle every exception, so this line is always reached and the flag is
        ' always cleared.
        bFillingSummary = False

    End Sub

    Private Sub FillDetailGrid()
        '----------------------------------------------------------------
        ' Fill Detail Data into flexDetail
        '----------------------------------------------------------------

        Dim cmdDetail As SqlCommand
        Dim drDetail As SqlDataReader = Nothing
        Dim rowNew As C1.Win.C1FlexGrid.Row
        Dim ixFld As Integer
        Dim nStockCodeID As Integer = 0
        Dim sName As String

        ' Skips the query while the summary grid is being rebuilt.
        If bFillingSummary Then Exit Sub

        flexDetail.Rows.Count = 0

        Try
            With flexSummary
                ' A value of 0 or less means no data row is selected, so nStockCodeID stays 0 and
                ' the query still runs with that value.
                If .Row > 0 Then nStockCodeID = .GetData(.Row, 0)
            End With
            cmdDetail = New SqlCommand
            With cmdDetail
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_ConsignmentIntake_Detail"
                .Parameters.AddWithValue("@StockCodeID", nStockCodeID)
                .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                .Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
            End With

            Call Hourglass(True)
            drDetail = cmdDetail.ExecuteReader
            With flexDetail
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = drDetail.FieldCount
                rowNew = .Rows.Add
                For ixFld = 0 To drDetail.FieldCount - 1
                    rowNew(ixFld) = myCaptions.ReadDBCaption(drDetail.GetName(ixFld))
                    .Cols(ixFld).Caption = rowNew(ixFld)
                    .Cols(ixFld).Name = drDetail.GetName(ixFld)
                    ' Only column 0 is left unformatted here, unlike the summary grid, where the
                    ' first two are.
                    If ixFld > 0 Then
                        .Cols(ixFld).Format = NumberFormat(-1)
                    End If
                Next
                .Rows.Fixed = 1

                If drDetail.HasRows Then
                    Do While drDetail.Read()
                        rowNew = .Rows.Add
                        For ixFld = 0 To drDetail.FieldCount - 1
                            sName = drDetail.GetName(ixFld)
                            Select Case sName
                                ' Status columns are matched by field name; the text from
                                ' QAScoreText is both displayed and used as the name of the cell
                                ' style applied to that cell.
                                Case "PickStatus", "DispatchStatus"
                                    rowNew(ixFld) = QAScoreText(drDetail(ixFld))
                                    .SetCellStyle(rowNew.Index, ixFld, QAScoreText(drDetail(ixFld)))
                                Case Else
                                    rowNew(ixFld) = drDetail(ixFld)
                            End Select
                        Next
                    Loop
                End If

                .AutoSizeCols(0, .Cols.Count - 1, 2)
            End With
            drDetail.Close()

        Catch ExSQL As System.Data.SqlClient.SqlException
            ErrLog.WriteToErrLog(ExSQL, "frmConsignmentvIntake FillDetailGrid SqlException", eErrorLevel.CriticalError, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmConsignmentvIntake FillDetailGrid", eErrorLevel.MinorError, "", False)
        Finally
            If Not (drDetail Is Nothing) Then
                If Not drDetail.IsClosed Then drDetail.Close()
            End If
            flexDetail.Redraw = True
            Call Hourglass(False)
        End Try

    End Sub

    Private Sub flexSummary_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles flexSummary.AfterSelChange
        '----------------------------------------------------------------
        ' Update Details
        ' When user selects a new row in the Summary grid, fill the
        ' Detail grid
        '----------------------------------------------------------------
        Call FillDetailGrid()

    End Sub

    '--------------------------------------------------------------------------------------------
    ' Command Button-Press Subroutines
    '--------------------------------------------------------------------------------------------

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()

    End Sub

    Private Sub Export()
        '----------------------------------------------------------------
        ' Export the Summary data to an Excel workbook.
        '----------------------------------------------------------------

        Dim xls As Object
        Dim cmdExport As SqlCommand
        Dim drExport As SqlDataReader = Nothing
        Dim ixFld As Integer
        Dim lRow As Integer
        Dim lCol As Integer
        Dim xlWb As Object
        Dim xlWs As Object
        Dim fd As SaveFileDialog
        Dim ExportFileName As String = ""

        ' Exports are refused while the summary grid is loading.
        If bFillingSummary Then Exit Sub

        '' Define Export File
        fd = New SaveFileDialog
        With fd
            ' Choosing an existing file does not raise an overwrite prompt.
            .OverwritePrompt = False
            .DefaultExt = ".xls"
            ' The default name joins the two dates in the current culture's short format with any
            ' "/" removed.
            .FileName = "ConsignmentvsIntake_" & Replace(dtpFrom.Value.ToShortDateString, "/", "") & "_to_" & Replace(dtpTo.Value.ToShortDateString, "/", "")
            .Filter = "Excel workbook|*.xls"
            .FilterIndex = 1
            If (.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                ExportFileName = .FileName
            End If
        End With
        ' An empty name means the dialog was cancelled.
        If ExportFileName = "" Then Exit Sub

        '' Read Data
        cmdExport = New SqlCommand
        With cmdExport
            .Connection = PMdb.cnn
            .CommandType = CommandType.StoredProcedure
            ' Reads from its own export procedure, not from the grid contents, using the same date
            ' range.
            .CommandText = "QRY_ConsignmentIntake_SummaryExport"
            .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
            .Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
        End With

        drExport = cmdExport.ExecuteReader

        '' Create the Workbook and name the worksheet
        xls = CreateObject("Excel.Application")
        xlWb = xls.Workbooks.Add
        ' The new sheet is added after the last sheet the workbook already has.
        xlWs = xlWb.Worksheets.Add(, xlWb.Sheets(xlWb.Sheets.Count))
        xlWs.Name = "ConsignmentvsIntake"
        xlWs.Activate()

        '' Send SELECT results to the worksheet, starting in Cell A1
        lRow = 0
        ' The header row is written only when the first record is read, so an empty result leaves
        ' a sheet with no headers.
        If drExport.HasRows Then
            Do While drExport.Read()
                If lRow = 0 Then
                    For ixFld = 0 To drExport.FieldCount - 1
                        lCol = lCol + 1
                        ' lCol starts at 0 here; the leading apostrophe makes Excel store each
                        ' header as text.
                        xlWs.cells(1, lCol).Value = "'" & drExport.GetName(ixFld)
                    Next
                    ' After the header, lRow is 1, and the increment below puts the first record
                    ' on row 2.
                    lRow = 1
                End If
                lRow = lRow + 1
                ' lCol is reset before each record so every row starts in column A.
                lCol = 0
                For ixFld = 0 To drExport.FieldCount - 1
                    lCol = lCol + 1
                    xlWs.cells(lRow, lCol).Value = drExport(ixFld)
                Next
            Loop
        End If
        drExport.Close()

        '' Format A1:F1 as bold and fit columns A:F.
        With xlWs
            ' Only the first six columns are bolded and auto-fitted, whatever the field count.
            .Range("A1", "F1").Font.Bold = True
            .Columns("A:F").EntireColumn.AutoFit()
        End With

        '' Delete any worksheets that still have a default name
        For Each xlWs In xlWb.Worksheets
            If xlWs.Name Like "Sheet*" Then xlWs.Delete()
        Next

        '' First worksheet is displayed
        xlWb.Sheets(1).Select()

        '' Save and show
        ExportFileName = xls.Workbooks(1).SaveAs(ExportFileName)
        xls.Visible = True

    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        '----------------------------------------------------------------
        ' Export the Summary Grid
        '----------------------------------------------------------------
        Call Export()
    End Sub

End Class

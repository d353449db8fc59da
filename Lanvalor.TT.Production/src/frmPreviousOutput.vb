' Shows production output records for one location within a chosen date range in a grid, and lets
' the user open or delete the selected record. On load the form sets the date pickers and grid
' settings while blnIsLoading is raised, then fills the grid once. After that, any change to
' either date picker refills the grid through FillGrid. Print and Delete read the hidden first
' grid column as the output ID. Delete also finds the stock batch by the row's Barcode column and
' refuses batches whose latest movement is Dispatched.
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.AppGlobals
Imports Lanvalor.TT.Common.StylesFonts
Imports Lanvalor.TT.Common.ProductionFunctions
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Common.eNumbers
Imports System.data.SqlClient
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common.clsSupplyControlGlobals

Public Class frmPreviousOutput
    Public CurrentLocationID As Integer = 0
    Dim blnIsLoading As Boolean = False
    '**********************************************************************************
    Private myGridSettings As clsGridSettings
    '**********************************************************************************
    Private Sub frmPreviousOutput_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Setting the date pickers below raises ValueChanged, which calls FillGrid; the flag makes
        ' those calls return early so that FillGrid does not run before myGridSettings exists.
        blnIsLoading = True
        FormatGrid(flexLabels, False, False, True)

        dtpFrom.Value = Today.AddDays(-2)
        dtpTo.Value = Today

        myGridSettings = New clsGridSettings(flexLabels)

        blnIsLoading = False

        FillGrid()

        ' The Delete button is enabled only when the global blnScreenDelete flag is set.
        btnDelete.Enabled = blnScreenDelete

    End Sub
    '**********************************************************************************
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Close()

    End Sub
    '******************************************************************************
    Private Sub FillGrid()

        ' Skips refreshes triggered by the date pickers while the form is still initialising.
        If blnIsLoading Then Exit Sub

        Dim mySQLReader As SqlClient.SqlDataReader = Nothing
        Try

            Hourglass(True)
            Dim myCommand As New SqlCommand
            With myCommand
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_ProductionOutputDateRange"
                .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                ' The upper bound is passed through EndOfDate rather than sent as the raw picker
                ' value.
                .Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
                .Parameters.AddWithValue("@LocationID", CurrentLocationID)
                mySQLReader = .ExecuteReader
            End With

            With flexLabels
                .Redraw = False
                ' The grid is rebuilt from scratch, so its columns always match the fields the
                ' stored procedure returns.
                .Clear()
                .Rows.Count = 0
                .Cols.Count = mySQLReader.FieldCount
                Dim myNewRow As Row
                Dim i, j As Integer
                myNewRow = .Rows.Add
                For i = 0 To mySQLReader.FieldCount - 1
                    myNewRow.Item(i) = myCaptions.ReadDBCaption(mySQLReader.GetName(i))
                    .Cols(i).Name = mySQLReader.GetName(i)
                Next
                .Rows.Fixed = 1
                ' Column 0 is taken to be the output ID; it is hidden but read by Print and
                ' Delete.
                .Cols(0).Visible = False
                If mySQLReader.HasRows Then
                    Do While mySQLReader.Read
                        myNewRow = .Rows.Add
                        For j = 0 To mySQLReader.FieldCount - 1
                            myNewRow.Item(j) = mySQLReader.Item(j)
                        Next
                    Loop
                End If
                ' Sizes every column to its content, adding 2 units of extra space.
                .AutoSizeCols(0, .Cols.Count - 1, 2)
            End With

            ' Saved grid settings are applied again after the rebuild, because rebuilding replaced
            ' the columns.
            myGridSettings.LoadGridSettings()

        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmPreviousOutput FillGrid SqlException", eErrorLevel.warning, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmPreviousOutput FillGrid", eErrorLevel.high, "", False)
        Finally
            ' Runs on success and on error, so the reader is closed, redraw is restored and the
            ' hourglass is cleared either way.
            If Not mySQLReader Is Nothing AndAlso Not mySQLReader.IsClosed Then mySQLReader.Close()
            flexLabels.Redraw = True
            Hourglass(False)
        End Try

    End Sub
    '******************************************************************************
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        With flexLabels
            ' Row 0 is the header, so nothing happens unless a data row is selected.
            If .Row > 0 Then
                Dim myNewFrm As New Lanvalor.TT.StockControl.frmProductionAccept
                myNewFrm.OutputID = .GetData(.Row, 0)
                myNewFrm.ShowDialog()
                myNewFrm.Dispose()
                ' This list form closes after the opened dialog returns.
                Close()
            End If
        End With

    End Sub
    '******************************************************************************
    Private Sub dtp_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpFrom.ValueChanged, dtpTo.ValueChanged

        FillGrid()

    End Sub
    '******************************************************************************
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        Try

            With flexLabels
                If .Row > 0 Then

                    ' Single quotes in the barcode are doubled so the value stays inside the
                    ' N'...' literal; appending "" turns a null cell into an empty string.
                    Dim myStockBatchID As Integer = PMdb.DLookup("StockBatchID", "PM_StockBatch", "Barcode=N'" & Replace(.Cols("Barcode")(.Row) & "", "'", "''") & "'")
                    ' Finds the highest MovementSource among the batch's items and movements whose
                    ' RecordStatus is below 201. Val converts the lookup result to a number, so a
                    ' non-numeric result becomes 0.
                    Dim intHighestStatus As Integer = Val(PMdb.DLookup("MAX(PM_StockBatchMovements.MovementSource)", _
                                                        "PM_StockBatchItems INNER JOIN PM_StockBatchMovements ON PM_StockBatchItems.StockItemID = PM_StockBatchMovements.StockItemID", _
                                                        "(PM_StockBatchItems.RecordStatus < 201) AND (PM_StockBatchMovements.RecordStatus < 201) AND (PM_StockBatchItems.StockBatchID = " & myStockBatchID & ")"))

                    ' If the batch's highest movement is Dispatched, the user sees an error
                    ' message and nothing is deleted.
                    If intHighestStatus = Lanvalor.TT.StockControl.eMovementSource.Dispatched Then
                        MessageBox.Show(myCaptions.ReadCaption("MSG_0065"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If

                    ' The default button is No, so pressing Enter does not delete.
                    If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                        Dim myProductionOutputID As Integer = .GetData(.Row, 0)

                        Dim myCommand As New SqlCommand
                        With myCommand
                            .Connection = PMdb.cnn
                            .CommandType = CommandType.StoredProcedure
                            .CommandText = "UP_RemoveFromProduction"
                            .Parameters.AddWithValue("@StockBatchID", myStockBatchID)
                            .Parameters.AddWithValue("@ProductionOutputID", myProductionOutputID)
                            .ExecuteNonQuery()
                        End With

                        ' The grid is refilled so the removed output no longer appears.
                        FillGrid()

                    End If

                End If
            End With

        Catch ex As Exception
            ' Failures are logged as warnings, and no message is shown to the user.
            ErrLog.WriteToErrLog(ex, "frmPreviousOutput btnDelete_Click", eErrorLevel.warning, "", False)
        End Try

    End Sub

End Class

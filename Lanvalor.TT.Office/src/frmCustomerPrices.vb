' Shows customer price rows in a grid and saves each cell edit straight to PM_CustomerPrice as the
' user makes it. Load fills the customer combo and three lookup maps, works out the edit rights
' and sets a default date range before the first grid fill. FillRawGrid rebuilds the whole grid
' whenever the customer changes, and it can add a blank row at the end for new entries.
' GridAfterEdit turns an edit into an update of an existing row or an insert of a new one. Delete
' does not remove the database row: it sets RecordStatus on it.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient

Public Class frmCustomerPrices
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These lookup maps turn the ID columns into display text. Load fills them once, and every
    ''' FillRawGrid call attaches them to the rebuilt columns.
    ''' </summary>
    Private cboRaw As System.Collections.Specialized.ListDictionary
    Private cboLstCustomer As System.Collections.Specialized.ListDictionary
    Private cboCurrency As System.Collections.Specialized.ListDictionary
    ''' <summary>
    ''' Default dates that FormatNewRow writes into each blank new row.
    ''' </summary>
    Private dateFrom As Date
    Private dateTo As Date
    ''' <summary>
    ''' True only when the table permission allows edits and the user also has screen edit rights.
    ''' The Delete-key handler checks it.
    ''' </summary>
    Private blnCanEdit As Boolean = True
    ''' <summary>
    ''' Starts as True so that selection changes raised while the customer combo is being filled do
    ''' not run FillRawGrid before the lookup maps exist.
    ''' </summary>
    Private bLoading As Boolean = True

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmCustomerPrices_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim cPT As Common.clsTablePermission
        Try
            bLoading = True
            Common.SystemFunctions.FillCustomerCombo(Me.cboCustomer, False, True)
            Me.cboCustomer.MaxDropDownItems = 15
            cPT = New Common.clsTablePermission(Common.SystemGlobals.PMdb.cnn, "PM_CustomerPrice")
            blnCanEdit = cPT.AllowEdit
            Me.btnDelete.Enabled = blnCanEdit
            ' Both checks must pass. Delete needs the table permission plus the screen delete
            ' right, and edit needs the table permission plus the screen edit right.
            If blnCanEdit Then
                btnDelete.Enabled = Common.UserGlobals.blnScreenDelete
                blnCanEdit = Common.UserGlobals.blnScreenEdit
            End If
            Common.GridFunctions.FormatGrid(Me.flexRaw, blnCanEdit, False, True)
            cboRaw = Common.SystemGlobals.PMdb.FillGridCombo("SELECT StockCodeID, DisplayText + ' (' + ISNULL(UnitName,N'no unit') + ')' FROM VW_StockCode ORDER BY DisplayText", 0)
            cboLstCustomer = Common.SystemGlobals.PMdb.FillGridCombo("SELECT CustomerID, DisplayText FROM VW_Customer ORDER BY DisplayText ", 31)
            cboCurrency = Common.SystemGlobals.PMdb.FillGridCombo("SELECT CurrencyID, CurrencyCode + N' (' + Currency + N')' AS DisplayText FROM APP_Currency ORDER BY CurrencyCode", 0)
            ' New rows default to January 1 through December 31 of the current year.
            dateFrom = DateSerial(Date.Today.Year, 1, 1)
            dateTo = DateSerial(Date.Today.Year, 12, 31)
            ' Cleared just before the first fill so that the FillRawGrid guard lets it run.
            bLoading = False
            Me.FillRawGrid()
        Catch ex As Exception
            Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerPrices_Load", Common.eErrorLevel.Medium, "", False)
        End Try
    End Sub

    Private Sub FillRawGrid()
        Dim SQL As String
        Dim cRead As SqlDataReader = Nothing
        Dim cmd As SqlClient.SqlCommand
        Dim i As Integer
        Dim nRow As C1.Win.C1FlexGrid.Row
        Dim sUserData As String

        ' Skips the rebuild while Load is still setting up the form.
        If bLoading Then
            Exit Sub
        End If
        Try
            Common.SystemFunctions.Hourglass(True)
            SQL = "SELECT CustomerPriceID, CustomerID,StockCodeID, DateFrom, DateTo, UnitCost, CurrencyID FROM VW_CustomerPrice " _
                & "WHERE ( CustomerID = @CustomerID OR  @CustomerID =0) " _
                & "ORDER BY DisplayText, DateFrom"
            cmd = New SqlClient.SqlCommand(SQL, Common.SystemGlobals.PMdb.cnn)
            ' Because of the OR in the query, an ID of 0 returns the prices of every customer.
            cmd.Parameters.AddWithValue("@CustomerID", cboCustomer.ID())
            cRead = cmd.ExecuteReader()
            With Me.flexRaw
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' The columns follow the SELECT order: 0 CustomerPriceID, 1 CustomerID, 2
                ' StockCodeID, 3 DateFrom, 4 DateTo, 5 UnitCost, 6 CurrencyID. GridAfterEdit reads
                ' cells by these positions, so changing the query's column order breaks saving.
                .Cols.Count = cRead.FieldCount
                nRow = .Rows.Add
                For i = 0 To cRead.FieldCount - 1
                    nRow.Item(i) = Common.SystemGlobals.myCaptions.ReadDBCaption(cRead.GetName(i))
                    .Cols(i).Name = cRead.GetName(i)
                    ' UserData keeps the database column name, which later edits use as the field
                    ' to update.
                    .Cols(i).UserData = cRead.GetName(i)
                    sUserData = .Cols(i).UserData.ToString
                    If sUserData = "CustomerPriceID" Then
                        .Cols(i).Visible = False
                    ElseIf sUserData = "DateFrom" OrElse sUserData = "DateTo" Then
                        .Cols(i).DataType = GetType(System.DateTime)
                    ElseIf sUserData = "StockCodeID" Then
                        .Cols(i).DataMap = cboRaw
                    ElseIf sUserData = "CustomerID" Then
                        .Cols(i).DataMap = cboLstCustomer
                    ElseIf sUserData = "CurrencyID" Then
                        .Cols(i).DataMap = cboCurrency
                    End If
                Next i
                .Rows.Fixed = 1
                If cRead.HasRows Then
                    While cRead.Read()
                        nRow = .Rows.Add
                        For i = 0 To cRead.FieldCount - 1
                            nRow.Item(i) = cRead.Item(i)
                        Next i
                    End While
                End If

                ' A blank row for a new entry is added only when a customer is selected and the
                ' user may add records.
                If cboCustomer.SelectedIndex <> -1 And Common.UserGlobals.blnScreenAdd Then

                    nRow = .Rows.Add
                    Me.FormatNewRow(flexRaw)
                End If
                .AutoSizeCols()
                .Update()
            End With

        Catch sqlX As SqlException
            Common.SystemGlobals.ErrLog.WriteToErrLog(sqlX, "frmCustomerPrices FillRawGrid SqlException", Common.eErrorLevel.Low, "", False)
        Catch ex As Exception
            Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerPrices FillRawGrid", Common.eErrorLevel.Low, "", False)

        Finally
            ' Closes the reader and restores Redraw even when filling fails part way, so the
            ' shared connection and the grid stay usable.
            If Not cRead Is Nothing Then
                If Not cRead.IsClosed Then
                    cRead.Close()
                End If
            End If
            Me.flexRaw.Redraw = True
            Common.SystemFunctions.Hourglass(False)
        End Try
    End Sub

    Public Sub FormatNewRow(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim i As Integer
        Dim sUserData As String
        Try
            With flex
                ' Writes the defaults into the last row, but only if there is a row below the
                ' header.
                If .Rows.Count > 1 Then
                    For i = 0 To .Cols.Count - 1
                        sUserData = .Cols(i).UserData.ToString
                        If sUserData = "DateFrom" Then
                            .SetData(.Rows.Count - 1, i, Me.dateFrom)
                        ElseIf sUserData = "DateTo" Then
                            .SetData(.Rows.Count - 1, i, Me.dateTo)
                        ElseIf sUserData = "CustomerID" Then
                            ' A new row is given the customer currently chosen in the combo.
                            .SetData(.Rows.Count - 1, i, Me.cboCustomer.ID)
                        End If
                    Next i
                End If
            End With
        Catch ex As Exception
            Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerPrices FormatNewRow", Common.eErrorLevel.Low, "", False)
        End Try
    End Sub

    Private Sub cboCustomer_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboCustomer.SelectedIndexChanged
        Me.FillRawGrid()
    End Sub

    ''' <summary>
    ''' A row with a positive ID in column 0 already exists in the database, so only the edited
    ''' column is updated. Any other row is inserted once its stock code is set, and the new ID it
    ''' gets back makes later edits take the update path.
    ''' </summary>
    Private Sub GridAfterEdit(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        Dim cT As Common.clsColumnList
        Dim cmd As SqlClient.SqlCommand
        Try

            With flex

                'fix columnwidth 
                .AutoSizeCol(e.col, 2)

                cT = New Common.clsColumnList("PM_CustomerPrice")
                ' For example, editing UnitCost on a row whose ID is 57 updates only UnitCost
                ' where CustomerPriceID = 57.
                If Common.SystemFunctions.NullToZero(flex(e.row, 0), 0) > 0 Then
                    cT.AddFieldValue(flex.Cols(e.col).UserData, flex(e.row, e.col), False)
                    SystemGlobals.SQL = cT.BuildUpdateCommand("CustomerPriceID = " & .Item(e.row, 0), True)
                    cmd = New SqlClient.SqlCommand(SystemGlobals.SQL, Common.SystemGlobals.PMdb.cnn)
                    cmd.ExecuteNonQuery()
                Else
                    ' No insert happens until a stock code is chosen. Values typed into the other
                    ' cells before that stay in the grid only, and they are saved together with
                    ' the insert.
                    If Not Common.SystemFunctions.IsNull(.Item(e.row, 2)) Then
                        ' If the customer cell is empty, the customer from the combo is used
                        ' instead.
                        If flex(e.row, 1) Is Nothing Then
                            cT.AddFieldValue("CustomerID", Me.cboCustomer.ID(), False)
                        Else
                            cT.AddFieldValue("CustomerID", flex(e.row, 1), False)
                        End If
                        cT.AddFieldValue("StockCodeID", flex(e.row, 2), False)
                        cT.AddFieldValue("DateFrom", .Item(e.row, 3), False)
                        cT.AddFieldValue("DateTo", .Item(e.row, 4), False)
                        ' Unit cost and currency are saved only when they were filled in, so empty
                        ' cells are left out of the insert.
                        If Not Common.SystemFunctions.IsNull(.Item(e.row, 5)) Then
                            cT.AddFieldValue(.Cols(5).UserData, .Item(e.row, 5), False)
                        End If
                        If Not Common.SystemFunctions.IsNull(.Item(e.row, 6)) Then
                            cT.AddFieldValue(.Cols(6).UserData, .Item(e.row, 6), False)
                        End If
                        ' The key returned by the insert is stored in column 0, and then a new
                        ' blank row with defaults is added for the next entry.
                        .Item(e.row, 0) = cT.ExecuteAppend(Common.SystemGlobals.PMdb.cnn, "CustomerPriceID")
                        .Rows.Add()

                        Me.FormatNewRow(flex)
                    End If
                End If
            End With
        Catch ex As Exception
            Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerPrices flex_AfterEdit", Common.eErrorLevel.High, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Works only on a saved row with a positive ID, after a confirmation whose default answer is
    ''' No. It marks the record with RecordStatus 201 in the table named by the grid's Tag, using
    ''' the key column named in column 0's UserData.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim cT As Common.clsColumnList
        With Me.flexRaw
            If .Row > 0 AndAlso Common.SystemFunctions.NullToZero(.Item(.Row, 0), 0) > 0 Then
                If MessageBox.Show(Common.SystemGlobals.myCaptions.ReadCaption("MSG_0006"), SystemGlobals.MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    cT = New Common.clsColumnList(Me.flexRaw.Tag)
                    cT.AddFieldValue("RecordStatus", 201, False)
                    cT.ExecuteUpdate(Common.SystemGlobals.PMdb.cnn, .Cols(0).UserData & " = " & .Item(.Row, 0), True)
                    ' The row is taken out of the grid only after the update call returns.
                    .Rows.Remove(.Row)
                End If
            End If
        End With
    End Sub

    Private Sub flexRaw_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexRaw.AfterEdit
        GridAfterEdit(flexRaw, e)
    End Sub

    Private Sub flexRaw_Click(ByVal sender As Object, ByVal e As EventArgs) Handles flexRaw.Click
    End Sub

    ''' <summary>
    ''' The Delete key clears only the date cells, and it goes through the AfterEdit path so the
    ''' cleared value is also saved to the database. The key does nothing in other columns or for
    ''' users without edit rights.
    ''' </summary>
    Private Sub flexRaw_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles flexRaw.KeyUp
        Dim sUserData As String
        If e.KeyCode = Keys.Delete Then
            If Not blnCanEdit Then Exit Sub
            With Me.flexRaw
                sUserData = .Cols(.Col).UserData.ToString
                If sUserData = "DateFrom" OrElse sUserData = "DateTo" Then
                    .SetData(.Row, .Col, Nothing, True)
                    Me.flexRaw_AfterEdit(sender, New C1.Win.C1FlexGrid.RowColEventArgs(.Row, .Col))
                End If
            End With
        End If
    End Sub
End Class

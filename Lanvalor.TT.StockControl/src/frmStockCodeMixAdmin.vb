Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions

''' <summary>
''' The mix of a final stock code (PM_StockCodeMix rows under ParentStockCodeID): the stock codes
''' that make it up and their percentages, opened from the sales forecast and production jobs
''' for the customer and day they show.
''' </summary>
Public Class frmStockCodeMixAdmin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Callers set this before showing the form. It is the ParentStockCodeID that Load reads the
    ''' mix rows by, and the one Save writes onto every new row. CustomerID and CurrentDate only
    ''' change the title.
    ''' </summary>
    Public FinalStockCodeID As Integer
    Public CustomerID As Integer
    ''' <summary>
    ''' Left at its default, CurrentDate equals Nothing and adds no date to the title.
    ''' </summary>
    Public CurrentDate As Date

    Friend WithEvents gridMix As New DataGridView
    Friend WithEvents btnSave As New Button
    Friend WithEvents btnClose As New Button
    ''' <summary>
    ''' Grid rows are bound to this table. Save works through its row states, so the table must come
    ''' from Load before Save can run.
    ''' </summary>
    Private tabMix As DataTable

    Public Sub New()
        AppGlobals.InitialiseModule()
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(480, 300)
        gridMix.SetBounds(8, 8, 464, 250)
        gridMix.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ' Only the two columns built in Load are shown. ProductMixID stays in the table, hidden,
        ' so updates can still find their row.
        gridMix.AutoGenerateColumns = False
        btnSave.SetBounds(316, 266, 75, 26)
        btnSave.Text = "Save"
        btnClose.SetBounds(397, 266, 75, 26)
        btnClose.Text = "Close"
        btnSave.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        gridMix.Name = "gridMix"
        btnSave.Name = "btnSave"
        btnClose.Name = "btnClose"
        Controls.AddRange(New Control() {gridMix, btnSave, btnClose})
    End Sub

    Private Sub frmStockCodeMixAdmin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Text = PMdb.DLookup("DisplayText", "VW_StockCode", "StockCodeID = " & FinalStockCodeID)
            ' A CustomerID of 0 or less leaves the customer name out of the title.
            If CustomerID > 0 Then Text &= " - " & PMdb.DLookup("CustomerName", "PM_Customer", "CustomerID = " & CustomerID)
            If CurrentDate <> Nothing Then Text &= " - " & CurrentDate.ToShortDateString

            Dim colCode As New DataGridViewComboBoxColumn
            colCode.Name = "StockCodeID"
            colCode.DataPropertyName = "StockCodeID"
            colCode.HeaderText = "Stock code"
            ' The combo shows DisplayText for each mix row's StockCodeID and writes back the
            ' chosen StockCodeID.
            colCode.DataSource = OpenDataTable(New SqlClient.SqlCommand("SELECT StockCodeID, DisplayText FROM VW_StockCode ORDER BY DisplayText", PMdb.cnn))
            colCode.ValueMember = "StockCodeID"
            colCode.DisplayMember = "DisplayText"
            colCode.Width = 300
            Dim colPercent As New DataGridViewTextBoxColumn
            colPercent.Name = "PercentMix"
            colPercent.DataPropertyName = "PercentMix"
            colPercent.HeaderText = "%"
            gridMix.Columns.AddRange(New DataGridViewColumn() {colCode, colPercent})

            ' Rows with RecordStatus of 201 or above are not loaded, so they are neither shown nor
            ' saved.
            Dim cmd As New SqlClient.SqlCommand("SELECT ProductMixID, StockCodeID, PercentMix FROM PM_StockCodeMix WHERE (RecordStatus < 201 AND ParentStockCodeID = @ParentStockCodeID)", PMdb.cnn)
            cmd.Parameters.AddWithValue("@ParentStockCodeID", FinalStockCodeID)
            tabMix = OpenDataTable(cmd)
            gridMix.DataSource = tabMix
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockCodeMixAdmin_Load", eErrorLevel.Medium, "", False)
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' Commits the cell still being edited into tabMix, so its row state is set before the
            ' loop reads it.
            gridMix.EndEdit()
            For Each row As DataRow In tabMix.Rows
                ' Only Added and Modified rows are sent. Unchanged and Deleted rows write nothing.
                If row.RowState = DataRowState.Added Or row.RowState = DataRowState.Modified Then
                    ' A row with no stock code chosen is passed over. AcceptChanges below then
                    ' marks it unchanged, so it is sent only if edited again.
                    If IsNull(row("StockCodeID")) Then Continue For
                    Dim cols As New clsColumnList("PM_StockCodeMix")
                    cols.AddFieldValue("StockCodeID", row("StockCodeID"))
                    ' An empty percentage is saved as 0.
                    cols.AddFieldValue("PercentMix", NullToZero(row("PercentMix"), 0))
                    If row.RowState = DataRowState.Added Then
                        ' Only new rows get the parent ID. Updates leave ParentStockCodeID as
                        ' stored.
                        cols.AddFieldValue("ParentStockCodeID", FinalStockCodeID)
                        ' Keeping the new key means a later edit of this row updates it by
                        ' ProductMixID instead of appending it again.
                        row("ProductMixID") = cols.ExecuteAppend(PMdb.cnn, "ProductMixID")
                    Else
                        cols.ExecuteUpdate(PMdb.cnn, "ProductMixID = " & row("ProductMixID"), True)
                    End If
                End If
            Next
            ' Marks every row unchanged, so the next Save sends only edits made after this one.
            tabMix.AcceptChanges()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockCodeMixAdmin btnSave_Click", eErrorLevel.Medium, "", False)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class

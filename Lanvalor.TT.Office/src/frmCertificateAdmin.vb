' Maintains certificate types and the certificates held by each supplier, in two editable grids on
' tabs. On load the form works out edit and delete rights, loads the supplier list, formats both
' grids and fills the certificate grid, then loads the crop and status lookups that the supplier
' grid uses as droplists. Each grid keeps its database column name in every column's UserData, and
' the edit handlers use those names to write one changed cell as an update, or a whole row as an
' insert once its key column is filled. The supplier grid is refilled whenever the supplier or tab
' changes, and Delete soft-deletes the current row of whichever grid last had focus.
Option Explicit On

Imports Lanvalor.TT.Common.SystemGlobals
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common

Public Class frmCertificateAdmin
    ''' <summary>
    ''' Set by flex_GotFocus and read by btnDelete_Click, so Delete acts on the grid the user last
    ''' entered; it stays Nothing until either grid gets focus.
    ''' </summary>
    Private flexCurrent As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Starts True and is lowered on load if either the table permission or the screen edit right
    ''' is missing; it is passed to FormatGrid for both grids.
    ''' </summary>
    Private blnCanEdit As Boolean = True
    ''' <summary>
    ''' Loaded once on load and reused as the CropCode and StatusID droplists each time the supplier
    ''' grid is rebuilt.
    ''' </summary>
    Private cboCrop As Collections.Specialized.ListDictionary
    Private cboStatus As Collections.Specialized.ListDictionary

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmCertificateAdmin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim Security As New clsTablePermission(PMdb.cnn, "PM_Certificate")
            blnCanEdit = Security.AllowEdit
            ' The Delete button is decided before the screen edit check on the next line, so a
            ' user without screen edit rights can still delete when the table allows edits and the
            ' screen allows deletes.
            If Not blnCanEdit Then btnDelete.Enabled = blnCanEdit Else btnDelete.Enabled = UserGlobals.blnScreenDelete
            If Not UserGlobals.blnScreenEdit Then blnCanEdit = False

            'Fill Grids
            SystemFunctions.FillSupplierCombo(cboSupplier, False, 1)
            GridFunctions.FormatGrid(Me.flexCertificate, blnCanEdit, False, True)
            GridFunctions.FormatGrid(Me.flexSupplier, blnCanEdit, False, True)

            FillCertificateGrid()

            'Grid droplist stuff
            cboCrop = PMdb.FillGridCombo("SELECT CropCode, Crop FROM VW_CW_Crop ORDER BY Crop", 0)
            cboStatus = PMdb.FillGridCombo("SELECT StatusID, StatusName FROM APP_CertificateStatus", 0)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCertificateAdmin_Load", eErrorLevel.Medium, "", False)
        End Try
    End Sub

#Region "Grid Fills"

    Private Sub FillCertificateGrid()
        Dim rdr As SqlDataReader = Nothing
        Try
            SystemFunctions.Hourglass(True)

            Dim sSQL As String = "SELECT CertificateID, CertificateName, DefaultDays, RequiredByIntake " &
                                 "FROM PM_Certificate WHERE (RecordStatus < 201) ORDER BY CertificateName"
            Dim sqlcmd As New SqlCommand(sSQL, PMdb.cnn)

            rdr = sqlcmd.ExecuteReader
            With flexCertificate
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' One grid column per reader field, so column positions follow the SELECT order: 0
                ' is the hidden ID, 1 is the name.
                .Cols.Count = rdr.FieldCount

                'Headings first
                Dim r As C1.Win.C1FlexGrid.Row : r = .Rows.Add
                For i As Integer = 0 To rdr.FieldCount - 1
                    r(i) = myCaptions.ReadDBCaption(rdr.GetName(i))
                    ' UserData keeps the raw database column name, which the edit handlers later
                    ' use as the field name to write.
                    .Cols(i).UserData = rdr.GetName(i)

                    Select Case .Cols(i).UserData.ToString
                        Case "CertificateID"
                            .Cols(i).Visible = False
                        Case "DefaultDays"
                            .Cols(i).DataType = GetType(Integer)
                        Case "RequiredByIntake"
                            .Cols(i).DataType = GetType(Boolean)
                    End Select
                Next i
                ' Makes the heading row fixed, so data starts at row 1 and Row 0 is never treated
                ' as a record.
                .Rows.Fixed = 1

                If rdr.HasRows Then
                    While rdr.Read
                        r = .Rows.Add
                        For i As Integer = 0 To rdr.FieldCount - 1
                            r(i) = rdr(i)
                        Next i
                    End While
                End If

                ' An empty trailing row is added for new entries only when the user may add; its
                ' ID cell stays empty, so AfterEdit treats it as an insert.
                If UserGlobals.blnScreenAdd Then r = .Rows.Add
                .AutoSizeCols(0, .Cols.Count - 1, 2)
            End With

        Catch sex As SqlException
            ErrLog.WriteToErrLog(sex, "frmCertificateAdmin FillCertificateGrid SqlException", eErrorLevel.Low, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCertificateAdmin FillCertificateGrid", eErrorLevel.Low, "", False)
        Finally
            If rdr IsNot Nothing Then
                If Not rdr.IsClosed Then rdr.Close()
            End If
            ' Done in Finally so the grid redraws and the cursor is restored even when the query
            ' fails.
            flexCertificate.Redraw = True
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

#End Region

#Region "Grid Edits"

    Private Sub flexCertificate_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexCertificate.AfterEdit
        Dim cl As clsColumnList

        Try
            With flexCertificate
                ' Widens the edited column to fit the new value before the save is attempted.
                .AutoSizeCol(e.Col, 2)
                cl = New clsColumnList("PM_Certificate")

                ' A row is existing when its hidden ID cell holds a positive number; an empty cell
                ' on the new row gives 0.
                If SystemFunctions.NullToZero(.Item(e.Row, 0), 0) > 0 Then  'Existing, update
                    cl.AddFieldValue(CStr(.Cols(e.Col).UserData), .Item(e.Row, e.Col), False)
                    ' Only the one edited field is written, keyed on the row's CertificateID.
                    cl.ExecuteUpdate(PMdb.cnn, "CertificateID = " & .Item(e.Row, 0), True)
                Else                                                        'New, insert
                    ' The row is inserted only once it has a name, with the other columns already
                    ' filled on the new row.
                    If Not SystemFunctions.IsNull(.Item(e.Row, 1)) Then
                        cl.AddFieldValue("CertificateName", .Item(e.Row, 1), False)
                        For i As Integer = 2 To .Cols.Count - 1
                            ' Columns are taken from 2 onward because 0 is the key and 1 (the
                            ' name) was already added; empty cells are left out of the insert.
                            If Not SystemFunctions.IsNull(.Item(e.Row, i)) Then cl.AddFieldValue(CStr(.Cols(i).UserData), .Item(e.Row, i), False)
                        Next
                        ' The new key returned by the insert is stored in the hidden column, so
                        ' further edits on this row take the update path instead of inserting
                        ' again.
                        .Item(e.Row, 0) = cl.ExecuteAppend(PMdb.cnn, "CertificateID")
                        ' A fresh empty row is appended so another certificate can be entered.
                        .Rows.Add()
                    End If
                End If

            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCertificateAdmin flexCertificate_AfterEdit", eErrorLevel.High, "", False)
        End Try
    End Sub

    Private Sub flexSupplier_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexSupplier.AfterEdit
        Dim cl As clsColumnList
        ' Holds the certificate's DefaultDays as a whole number of days.
        Dim dblDays As Integer

        Try
            With flexSupplier
                .AutoSizeCol(e.Col, 2)
                cl = New clsColumnList("PM_SupplierCertificate")

                Select Case .Cols(e.Col).UserData.ToString
                    Case "StartDate" 'If start date entered add DefaultDays
                        If IsDate(.Item(e.Row, e.Col)) Then
                            ' Fills EndDate only when a certificate is chosen in column 1 and the
                            ' next column has no date yet, so a date the user typed is never
                            ' overwritten; this relies on EndDate directly following StartDate in
                            ' the SELECT.
                            If IsNumeric(.Item(e.Row, 1)) And Not IsDate(.Item(e.Row, e.Col + 1)) Then
                                dblDays = CInt(SystemFunctions.NullToZero(PMdb.DLookup("DefaultDays", "PM_Certificate", "CertificateID = " & .Item(e.Row, 1)), 0))
                                ' For example, a certificate with DefaultDays 365 and a StartDate
                                ' entered gives an EndDate 365 days later; a missing DefaultDays
                                ' gives 0 and EndDate equals StartDate.
                                .SetData(e.Row, e.Col + 1, DateAdd(Microsoft.VisualBasic.DateInterval.Day, dblDays, CDate(.Item(e.Row, e.Col))))
                                ' EndDate is queued on the same column list, so for an existing
                                ' row the update below writes both dates together.
                                cl.AddFieldValue(CStr(.Cols(e.Col + 1).UserData), .Item(e.Row, e.Col + 1), False)
                            End If
                        End If
                End Select

                If SystemFunctions.NullToZero(.Item(e.Row, 0), 0) > 0 Then  'Existing, update
                    cl.AddFieldValue(CStr(.Cols(e.Col).UserData), .Item(e.Row, e.Col), False)
                    cl.ExecuteUpdate(PMdb.cnn, "SupplierCertificateID = " & .Item(e.Row, 0), True)

                Else                                                        'New, insert
                    ' The row is inserted only once a certificate is chosen, with the values typed
                    ' into other columns before that.
                    If Not SystemFunctions.IsNull(.Item(e.Row, 1)) Then
                        ' The column list is rebuilt for the insert; a computed EndDate is not
                        ' lost because the loop below reads it back from the grid cell.
                        cl = New clsColumnList("PM_SupplierCertificate")
                        ' The new row is tied to the supplier currently chosen in the combo.
                        cl.AddFieldValue("SupplierID", cboSupplier.ID, False)
                        cl.AddFieldValue("CertificateID", .Item(e.Row, 1), False)
                        For i As Integer = 2 To .Cols.Count - 1
                            If Not SystemFunctions.IsNull(.Item(e.Row, i)) Then cl.AddFieldValue(CStr(.Cols(i).UserData), .Item(e.Row, i), False)
                        Next
                        .Item(e.Row, 0) = cl.ExecuteAppend(PMdb.cnn, "SupplierCertificateID")
                        .Rows.Add()
                    End If
                End If
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCertificateAdmin flexSupplier_AfterEdit", eErrorLevel.High, "", False)
        End Try
    End Sub

#End Region

    Private Sub flex_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles flexCertificate.GotFocus, flexSupplier.GotFocus
        flexCurrent = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        Dim cl As clsColumnList

        ' Nothing to delete until one of the grids has had focus.
        If flexCurrent Is Nothing Then Exit Sub

        With flexCurrent
            ' Row 0 is the heading, and rows without a positive ID were never saved, so both are
            ' skipped.
            If .Row > 0 AndAlso SystemFunctions.NullToZero(.Item(.Row, 0), 0) > 0 Then
                If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    cl = New clsColumnList(CStr(.Tag))
                    ' Deletes by setting RecordStatus to 201; both fills only read rows below 201,
                    ' so the record drops out of later loads while staying in the table.
                    cl.AddFieldValue("RecordStatus", 201, False)
                    ' The key column name comes from the first column's UserData and the table
                    ' name from the grid's Tag.
                    cl.ExecuteUpdate(PMdb.cnn, .Cols(0).UserData & " = " & .Item(.Row, 0), True)
                    ' The row is removed from the grid only after the user confirms, and without a
                    ' reload.
                    .Rows.Remove(.Row)
                End If
            End If
        End With

    End Sub

    Private Sub FillSupplierGrid()
        Dim rdr As SqlDataReader = Nothing
        Dim cboCert As Collections.Specialized.ListDictionary

        Try
            SystemFunctions.Hourglass(True)

            Dim sSQL As String = "SELECT CertificateID, CertificateName FROM PM_Certificate WHERE (RecordStatus < 201) ORDER BY CertificateName"
            Dim sqlcmd As SqlCommand

            ' The certificate droplist is reread on every fill, so certificates added or deleted
            ' on the other tab show up here.
            cboCert = PMdb.FillGridCombo(sSQL, 0)

            sSQL = "SELECT SupplierCertificateID, CertificateID, CertificationNo, StartDate, EndDate, CropCode, StatusID, Notes " &
                   "FROM PM_SupplierCertificate " &
                   "WHERE (RecordStatus < 201 AND SupplierID = @SupplierID) " &
                   "ORDER BY CertificateID, StartDate"

            sqlcmd = New SqlCommand(sSQL, PMdb.cnn)
            ' The supplier ID goes in as a parameter; with no supplier chosen the query returns no
            ' data rows and only the headings are shown.
            sqlcmd.Parameters.AddWithValue("@SupplierID", cboSupplier.ID)

            rdr = sqlcmd.ExecuteReader

            With flexSupplier
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = rdr.FieldCount

                'Headings first
                Dim r As C1.Win.C1FlexGrid.Row : r = .Rows.Add
                For i As Integer = 0 To rdr.FieldCount - 1
                    r(i) = myCaptions.ReadDBCaption(rdr.GetName(i))
                    .Cols(i).UserData = rdr.GetName(i)

                    Select Case .Cols(i).UserData.ToString
                        Case "SupplierCertificateID"
                            .Cols(i).Visible = False
                        Case "StartDate", "EndDate"
                            .Cols(i).DataType = GetType(DateTime)
                        Case "CertificateID"
                            ' DataMap shows the certificate name in the cell while the cell value
                            ' stays the CertificateID that is saved.
                            .Cols(i).DataMap = cboCert
                        Case "CropCode"
                            .Cols(i).DataMap = cboCrop
                        Case "StatusID"
                            .Cols(i).DataMap = cboStatus
                    End Select
                Next i
                .Rows.Fixed = 1

                If rdr.HasRows Then
                    While rdr.Read
                        r = .Rows.Add
                        For i As Integer = 0 To rdr.FieldCount - 1
                            r(i) = rdr(i)
                        Next i
                    End While
                End If

                ' An entry row is offered only when a supplier is chosen and the user may add,
                ' since inserts need a SupplierID.
                If Not cboSupplier.SelectedIndex = -1 And UserGlobals.blnScreenAdd Then r = .Rows.Add()
                .AutoSizeCols(0, .Cols.Count - 1, 2)
            End With

        Catch sex As SqlException
            ErrLog.WriteToErrLog(sex, "frmCertificateAdmin FillSupplierGrid SqlException", eErrorLevel.Low, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCertificateAdmin FillSupplierGrid", eErrorLevel.Low, "", False)
        Finally
            If rdr IsNot Nothing Then
                If Not rdr.IsClosed Then rdr.Close()
            End If
            flexSupplier.Redraw = True
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

    Private Sub cboSupplier_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboSupplier.SelectedIndexChanged
        FillSupplierGrid()
    End Sub

    Private Sub tbcCertificates_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbcCertificates.SelectedIndexChanged
        ' Refilling on entry to the supplier tab picks up certificate changes made on the
        ' certificate tab.
        If tbcCertificates.SelectedTab Is tabSuppliers Then FillSupplierGrid()
    End Sub
End Class

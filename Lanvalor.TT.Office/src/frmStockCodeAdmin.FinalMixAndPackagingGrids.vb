' Loads and edits two C1FlexGrid grids on the stock code form. flexFinalMix holds the component
' stock codes of the parent in lngFinalID, and flexPackaging holds every stock code of type 10, 11
' or 12. Both fill routines build their columns from the reader's field names. Translated captions
' go in a fixed header row, and the raw field names are kept in Name and UserData; AfterEdit later
' uses UserData as the database column to write. cboStockCode and cboPackType act as column
' DataMaps, so stored IDs show as text. BeforeEdit decides which final-mix cells may be edited
' from the row's stock type, and AfterEdit writes each edit straight to PM_StockCodeMix.
Option Strict Off
Option Explicit On

Imports CDS = Lanvalor.TT.Common.SystemFunctions
Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemClasses

Partial Public Class frmStockCodeAdmin
	Inherits System.Windows.Forms.Form


#Region " FILL Functions "
    ''' <summary>
    ''' Rebuilds flexFinalMix from scratch for lngFinalID and skips records with RecordStatus 201 or
    ''' above. When lngFinalID is zero or less, the grid keeps only bare columns, with no header row
    ''' and no entry row.
    ''' </summary>
    Private Sub FillFinalMixGrid()
        Dim sdr As SqlDataReader = Nothing
        Dim cmd As SqlCommand
        Dim ctr As Integer
        Dim r As Row

        Try
            Hourglass(True)
            SQL = "SELECT ProductMixID, StockCodeID, PercentMix, TotalPacksPerProduct, TotalProductPerPack, Required, Hide,YieldStockCode " & _
                    "FROM PM_StockCodeMix " & _
                    "WHERE (RecordStatus < 201 AND ParentStockCodeID = " & lngFinalID & ")"
            cmd = New SqlCommand(SQL, PMdb.cnn)
            sdr = cmd.ExecuteReader
            With Me.flexFinalMix
                ' Redraw is turned off while rows are added, and the Finally block turns it back
                ' on even when the query throws.
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' Grid columns follow the SELECT order by position. BeforeEdit and AfterEdit rely
                ' on that order: 0 is ProductMixID, 1 is StockCodeID, 2 to 4 are the numeric mix
                ' fields and 7 is YieldStockCode.
                .Cols.Count = sdr.FieldCount
                If lngFinalID > 0 Then
                    r = .Rows.Add
                    For ctr = 0 To sdr.FieldCount - 1
                        ' The header cell shows the translated caption, while Name and UserData
                        ' keep the raw field name, which AfterEdit uses when building its update
                        ' and insert commands.
                        r.Item(ctr) = myCaptions.ReadDBCaption(sdr.GetName(ctr))
                        .Cols(ctr).Name = sdr.GetName(ctr)
                        .Cols(ctr).UserData = sdr.GetName(ctr)
                        Select Case .Cols(ctr).Name
                            Case "ProductMixID"
                                .Cols(ctr).Visible = False
                            Case "StockCodeID"
                                ' The grid stores StockCodeID values but displays the matching
                                ' text from cboStockCode, so FillStockCodeCombo's entries decide
                                ' what the user sees.
                                .Cols(ctr).DataMap = cboStockCode
                            Case "Required", "Hide", "YieldStockCode"
                                .Cols(ctr).DataType = GetType(Boolean)
                            Case "PercentMix", "TotalPacksPerProduct", "TotalProductPerPack"
                                .Cols(ctr).DataType = GetType(System.Single)
                        End Select
                    Next
                    ' Fixing the first row makes it the header, so data rows start at index 1.
                    .Rows.Fixed = 1
                    If sdr.HasRows Then
                        While sdr.Read
                            r = .Rows.Add
                            For ctr = 0 To sdr.FieldCount - 1
                                r.Item(ctr) = sdr(ctr)
                            Next
                        End While
                    End If
                    ' In add mode a blank trailing row acts as the entry row. AfterEdit inserts a
                    ' record once a stock code is chosen there.
                    If UserGlobals.blnScreenAdd Then
                        r = .Rows.Add
                    End If
                    .AutoSizeCols()
                End If
            End With
        Catch ex As SqlException
            ' SQL errors are logged as Severe and other errors as Normal. Nothing is rethrown, so
            ' the caller carries on with whatever rows were already added.
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillFinalMixGrid SqlException", eErrorLevel.Severe, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillFinalMixGrid", eErrorLevel.Normal, "", False)
        Finally
            ' The reader is closed here so that an open reader does not hold the shared PMdb
            ' connection when later commands run.
            If sdr IsNot Nothing Then
                If Not sdr.IsClosed Then
                    sdr.Close()
                End If
            End If
            Me.flexFinalMix.Redraw = True
            Hourglass(False)
        End Try
    End Sub
    ''' <summary>
    ''' Fills cboStockCode with every stock code whose StockTypeID is not 99, ordered by Description
    ''' and then StockCode, keyed by StockCodeID and shown as DisplayTextUnit.
    ''' </summary>
    Private Sub FillStockCodeCombo()
        Dim cmd As SqlCommand
        Dim sdr As SqlDataReader
        Try
            Hourglass(True)
            SQL = "SELECT * FROM VW_StockCode " & _
              "WHERE (StockTypeID <> 99) ORDER BY Description, StockCode"
            cmd = New SqlCommand(SQL, PMdb.cnn)
            sdr = cmd.ExecuteReader

            With Me.cboStockCode
                .Clear()
                ' Key 0 comes first with the default caption. A row whose stock code is 0 shows
                ' that caption, and BeforeEdit treats 0 as no stock code chosen.
                .Add(0, myCaptions.ReadCaption(CStr(eCaptionList.Default)))
                While sdr.Read
                    .Add(sdr("StockCodeID"), sdr("DisplayTextUnit"))
                End While
            End With
            sdr.Close()
            Hourglass(False)
        Catch ex As SqlException
            Hourglass(False)
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillStockCodeCombo SqlException", eErrorLevel.Normal, "", False)
        Catch ex As Exception
            Hourglass(False)
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillStockCodeCombo", eErrorLevel.Normal, "", False)
        End Try
    End Sub
#End Region

#Region " GotFocus "
    ''' <summary>
    ''' Each grid's GotFocus records it in flexCurrent, so code working on flexCurrent acts on the
    ''' grid the user was last in.
    ''' </summary>
    Private Sub flexCrops_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexCrops.GotFocus
        Me.flexCurrent = flexCrops
    End Sub
    Private Sub flexFinal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexFinal.GotFocus
        Me.flexCurrent = Me.flexFinal
    End Sub
    Private Sub flexFinalMix_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexFinalMix.GotFocus
        Me.flexCurrent = Me.flexFinalMix
    End Sub
    Private Sub flexRaw_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexRaw.GotFocus
        Me.flexCurrent = flexRaw
    End Sub
#End Region

#Region " BeforeEdit "
    ''' <summary>
    ''' Each time a VarietyID cell starts editing, builds a new dropdown editor that holds only the
    ''' varieties of that row's CropCode and preselects the current variety. For example, a row with
    ''' CropCode 5 and VarietyID 12 lists the CropCode 5 varieties with ID 12 selected. Header row 0
    ''' is skipped.
    ''' </summary>
    Private Sub flexCrops_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexCrops.BeforeEdit
        Dim myGrid As C1FlexGrid
        Dim cboVariety As ComboBox, intVarietyID As Integer, intCommidityCode As Integer
        Dim cmd As SqlCommand, sdr As SqlDataReader, myItem As ComboBoxItem, SQL As String

        Try
            myGrid = Me.flexCrops
            If e.Row > 0 Then
                Select Case e.Col
                    Case myGrid.Cols("VarietyID").Index
                        intVarietyID = NullToZero(myGrid.Item(e.Row, "VarietyID"), 0)
                        intCommidityCode = NullToZero(myGrid.Item(e.Row, "CropCode"), 0)
                        SQL = "SELECT VarietyID, Variety FROM VW_CW_Variety WHERE (CropCode = @CropCode) ORDER BY Variety"
                        cmd = New SqlCommand(SQL, PMdb.cnn)
                        cmd.Parameters.AddWithValue("@CropCode", intCommidityCode)
                        sdr = cmd.ExecuteReader
                        cboVariety = New ComboBox
                        With cboVariety
                            .BeginUpdate()
                            .DropDownStyle = ComboBoxStyle.DropDownList
                            .Items.Clear()
                            While sdr.Read
                                ' The item text comes from Variety (field 1) and its ID from
                                ' VarietyID (field 0), which is why ID is compared with the row's
                                ' current VarietyID.
                                myItem = New ComboBoxItem(sdr(1), sdr(0))
                                .Items.Add(myItem)
                                If myItem.ID = intVarietyID Then
                                    .SelectedItem = myItem
                                End If
                            End While
                            .EndUpdate()
                        End With
                        sdr.Close()
                        ' The editor is set on the whole column but rebuilt on every edit, so each
                        ' row gets a list filtered by its own crop.
                        myGrid.Cols(e.Col).Editor = cboVariety
                End Select
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin flexCrops_BeforeEdit", eErrorLevel.Normal, "", False)
        End Try

    End Sub
    ''' <summary>
    ''' Allows or blocks editing per cell, based on the StockTypeID of the stock code in column 1.
    ''' With no stock code (null or 0), columns 2 to 4 are locked. Column 2 needs type 3 or below,
    ''' column 3 needs type 3 or below or 12, and column 4 needs type 10 or 11. For example, type 12
    ''' opens column 3 only. All other columns stay editable.
    ''' </summary>
    Private Sub flexFinalMix_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexFinalMix.BeforeEdit
        Dim strStockType As String

        Select Case e.Col
            Case 2, 3, 4
                If NullToZero(Me.flexFinalMix.Item(e.Row, 1), 0) > 0 Then
                    ' The looked-up type is held in a String. The numeric comparisons below work
                    ' because Option Strict Off lets Visual Basic convert it at run time.
                    strStockType = PMdb.DLookup("StockTypeID", "PM_StockCode", "StockCodeID = " & CLng(Me.flexFinalMix.Item(e.Row, 1)))
                    If e.Col = 2 Then
                        If strStockType <= 3 Then
                            e.Cancel = False
                        Else
                            e.Cancel = True
                        End If
                    ElseIf e.Col = 3 Then
                        If strStockType <= 3 Or strStockType = 12 Then
                            e.Cancel = False
                        Else
                            e.Cancel = True
                        End If
                    ElseIf e.Col = 4 Then
                        If strStockType = 10 Or strStockType = 11 Then
                            e.Cancel = False
                        Else
                            e.Cancel = True
                        End If
                    End If
                Else
                    e.Cancel = True
                End If
            Case 7
                e.Cancel = False
            Case Else
                e.Cancel = False
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Saves an edit as soon as it is made. If the edited row has YieldStockCode ticked, it counts
    ''' the ticked data rows. When more than one is ticked, each other ticked row is cleared in the
    ''' grid and an update is sent for it, keyed on its ProductMixID. For example, if rows 1 and 3
    ''' are ticked and the user edits row 3, cnt is 2 and row 1 is cleared.
    ''' </summary>
    Private Sub flexFinalMix_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexFinalMix.AfterEdit
        Dim ctr As Integer, cnt As Integer
        Dim cmd As SqlCommand
        Dim clmns As clsColumnList
        Try
            cnt = 0
            If Me.flexFinalMix.Item(e.Row, "YieldStockCode") = True Then
                ' Starts at 1 to skip the header row and, when adding is enabled, stops before the
                ' last row, which is then the blank entry row.
                For ctr = 1 To Me.flexFinalMix.Rows.Count - IIf(UserGlobals.blnScreenAdd, 2, 1)
                    If Me.flexFinalMix.Item(ctr, "YieldStockCode") = True Then
                        cnt += 1
                    End If
                Next
                If cnt > 1 Then
                    For ctr = 1 To Me.flexFinalMix.Rows.Count - IIf(UserGlobals.blnScreenAdd, 2, 1)
                        If Me.flexFinalMix.Item(ctr, "YieldStockCode") = True And ctr <> e.Row Then
                            Me.flexFinalMix.Item(ctr, "YieldStockCode") = False
                            clmns = New clsColumnList("PM_StockCodeMix")
                            clmns.AddFieldValue(Me.flexFinalMix.Cols(e.Col).UserData, Me.flexFinalMix.Item(ctr, e.Col), False)
                            SQL = clmns.BuildUpdateCommand("ProductMixID = " & CLng(Me.flexFinalMix.Item(ctr, 0)), True)
                            cmd = New SqlCommand(SQL, PMdb.cnn)
                            cmd.ExecuteNonQuery()
                        End If
                    Next
                End If
            End If
            With Me.flexFinalMix
                ' Resizes the edited column to fit, with extra padding.
                .AutoSizeCol(e.Col, 2)
                clmns = New clsColumnList("PM_StockCodeMix")
                ' A ProductMixID above zero means the record already exists, so only the edited
                ' column, named by UserData, is updated.
                If NullToZero(.Item(e.Row, 0), 0) > 0 Then 'Modify the existing record
                    clmns.AddFieldValue(.Cols(e.Col).UserData, .Item(e.Row, e.Col), False)
                    SQL = clmns.BuildUpdateCommand("ProductMixID = " & CLng(.Item(e.Row, 0)), True)
                    cmd = New SqlCommand(SQL, PMdb.cnn)
                    cmd.ExecuteNonQuery()
                Else  'Add new record, if stock code is not null
                    ' An insert needs a stock code. Edits made on a blank row before a stock code
                    ' is chosen are not saved.
                    If Not IsNull(.Item(e.Row, 1)) Then
                        clmns.AddFieldValue("ParentStockCodeID", lngFinalID, False)
                        clmns.AddFieldValue("StockCodeID", .Item(e.Row, 1), False)
                        ' Column 1 is already written as StockCodeID, so another field is added
                        ' only when a later column was edited.
                        If e.Col > 1 Then
                            clmns.AddFieldValue(.Cols(e.Col).UserData, .Item(e.Row, e.Col), False)
                        End If
                        ' The value returned by ExecuteAppend is stored as the row's ProductMixID,
                        ' so later edits on this row take the update branch. A new blank row is
                        ' then added for the next entry.
                        .Item(e.Row, 0) = clmns.ExecuteAppend(PMdb.cnn, "ProductMixID")
                        .Rows.Add()
                    End If
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin flexFinalMix_AfterEdit", eErrorLevel.Critical, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the three pack types with keys 10, 11 and 12. These are the same type values
    ''' FillPackGrid filters on and BeforeEdit checks for columns 3 and 4.
    ''' </summary>
    Private Sub FillPackTypeCombo()
        Try
            Hourglass(True)
            With Me.cboPackType
                .Clear()
                .Add(10, myCaptions.ReadCaption("PT_01"))
                .Add(11, myCaptions.ReadCaption("PT_02"))
                .Add(12, myCaptions.ReadCaption("PT_03"))

            End With
            Hourglass(False)
        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillPackTypeCombo SqlException", eErrorLevel.Normal, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillPackTypeCombo", eErrorLevel.Normal, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds flexPackaging with all stock codes of types 10, 11 and 12 whose RecordStatus is
    ''' below 201, in the same header-then-data pattern as FillFinalMixGrid. Unlike that routine, it
    ''' does not depend on a selected parent.
    ''' </summary>
    Private Sub FillPackGrid()
        Dim sdr As SqlDataReader = Nothing
        Dim cmd As SqlCommand
        Dim ctr As Integer
        Dim r As Row

        Try
            Hourglass(True)
            SQL = "SELECT StockCodeID, StockTypeID, StockCode, Description, StockCodeGroup, " & _
                  "StockCodeSubGroup, StockCodeArea,DefaultWeight, IntakeDefault, DefaultCount, DefaultGrossWeight, " & _
                  "StockBufferLevel, IsPalletised, NonStock, ShowInProcurement, " & _
                  "ShowInProduction, ShowInSales, Hide, RecordStatus " & _
                  "FROM PM_StockCode " & _
                  "WHERE (RecordStatus < 201) AND (StockTypeID = 10 OR StockTypeID = 11 OR StockTypeID = 12) " & _
                  "ORDER BY Description"
            cmd = New SqlCommand(SQL, PMdb.cnn)
            sdr = cmd.ExecuteReader
            With Me.flexPackaging
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = sdr.FieldCount
                r = .Rows.Add
                For ctr = 0 To sdr.FieldCount - 1
                    r.Item(ctr) = myCaptions.ReadDBCaption(sdr.GetName(ctr))
                    .Cols(ctr).Name = sdr.GetName(ctr)
                    .Cols(ctr).UserData = sdr.GetName(ctr)
                    ' This match uses UserData rather than Name; both hold the same field name.
                    Select Case .Cols(ctr).UserData.ToString()
                        Case "StockCodeID"
                            .Cols(ctr).Visible = False
                        Case "StockTypeID"
                            ' StockTypeID is shown through cboPackType, so the stored 10, 11 or 12
                            ' appears as its caption.
                            .Cols(ctr).DataMap = cboPackType
                        Case "DefaultWeight", "DefaultGrossWeight"
                            .Cols(ctr).DataType = GetType(System.Single)
                        Case "DefaultCount", "StockBufferLevel"
                            .Cols(ctr).DataType = GetType(System.Int32)
                        Case "IntakeDefault", "Hide", "NonStock", "IsPalletised", "ShowInProcurement", "ShowInProduction", "ShowInSales"
                            .Cols(ctr).DataType = GetType(Boolean)
                    End Select
                Next
                .Rows.Fixed = 1
                ' The last column is RecordStatus, the final field in the SELECT, so it is loaded
                ' but hidden.
                .Cols(.Cols.Count - 1).Visible = False
                ' Frozen counts columns from the left, so adding 1 to Description's index keeps
                ' every column up to and including Description in view while scrolling.
                .Cols.Frozen = .Cols("Description").Index + 1
                If sdr.HasRows Then
                    While sdr.Read
                        r = .Rows.Add
                        For ctr = 0 To sdr.FieldCount - 1
                            r.Item(ctr) = sdr(ctr)
                        Next
                    End While
                End If
                If UserGlobals.blnScreenAdd Then
                    r = .Rows.Add
                End If
                ' Column widths are sized after the data and the optional blank row are added, so
                ' the widths fit the loaded values.
                .AutoSizeCols()
            End With
        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillPackGrid SqlException", eErrorLevel.Severe, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillPackGrid", eErrorLevel.Normal, "", False)
        Finally
            If sdr IsNot Nothing Then
                If Not sdr.IsClosed Then
                    sdr.Close()
                End If
            End If
            Me.flexPackaging.Redraw = True
            Hourglass(False)
        End Try
    End Sub
End Class

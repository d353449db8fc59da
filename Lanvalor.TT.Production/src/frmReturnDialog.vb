' Shows the items recorded against one production input barcode in a grid and lets the operator
' enter how much of each comes back, then returns the totals to the caller through properties.
' Loading runs a stored procedure keyed on the barcode label's text, so Barcode must be set before
' the form loads. Row 1 holds the expected gross weight, and editing it (or any row when AutoCalc
' is set) scales every other row by the same ratio. Confirm sums the returned column into crate,
' pallet and other totals and closes with OK.
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common

Public Class frmReturnDialog

    ''' <summary>
    ''' Total returned for rows whose stock type is neither 10 nor 11; it is rebuilt on every
    ''' Confirm and zeroed by Cancel.
    ''' </summary>
    Private m_szReturnQuantity As Single
    Private m_szCratesQuantity As Integer
    ''' <summary>
    ''' When True, editing any item row rescales the other rows, not only the gross weight row.
    ''' </summary>
    Public AutoCalc As Boolean                'fix issue #33
    Private m_szPaletteQuantity As Integer

#Region "Properties"
    Public Property CratesQuantity() As Integer
        Get
            Return m_szCratesQuantity
        End Get
        Set(ByVal Value As Integer)
            m_szCratesQuantity = Value
        End Set
    End Property
    Public Property PaletteQuantity() As Integer
        Get
            Return m_szPaletteQuantity
        End Get
        Set(ByVal Value As Integer)
            m_szPaletteQuantity = Value
        End Set
    End Property
    Public Property ReturnQuantity() As Single
        Get
            Return m_szReturnQuantity
        End Get
        Set(ByVal Value As Single)
            m_szReturnQuantity = Value
        End Set
    End Property

    ''' <summary>
    ''' The value lives in the label itself, and the load query reads the label text, so set this
    ''' before the form is shown.
    ''' </summary>
    Public Property Barcode() As String
        Get
            Return lblBarCode.Text
        End Get
        Set(ByVal Value As String)
            lblBarCode.Text = Value
        End Set
    End Property
#End Region

#Region "Form Methods"

    Private Sub frmReturnDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        GetProductionInputDetails()
        GridFunctions.FormatGrid(Me.flexUnits, True, False, True)

    End Sub

    ''' <summary>
    ''' Only the return quantity is zeroed here; the crate and pallet totals keep whatever they held
    ''' before.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_szReturnQuantity = 0
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Totals are rebuilt from scratch from column 3 (returned), grouped by column 1 (stock type):
    ''' type 10 goes to crates, type 11 to pallets and the rest to the return quantity.
    ''' </summary>
    Private Sub btnConfirm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnConfirm.Click
        Dim iRowCount As Integer
        m_szReturnQuantity = 0 'Reset the quantity
        m_szCratesQuantity = 0
        m_szPaletteQuantity = 0
        Try
            With flexUnits
                If .Rows.Count > 1 Then
                    For iRowCount = 1 To .Rows.Count - 1
                        Select Case .Item(iRowCount, 1) 'check if operation
                            Case 10
                                m_szCratesQuantity += SystemFunctions.NullToZero(.Item(iRowCount, 3), 0)
                            Case 11
                                m_szPaletteQuantity += SystemFunctions.NullToZero(.Item(iRowCount, 3), 0)
                            Case Else
                                ' The gross weight row has no stock type, so its weight is left
                                ' out of the return quantity.
                                If Not .Item(iRowCount, 1) = Nothing Then m_szReturnQuantity += SystemFunctions.NullToZero(.Item(iRowCount, 3), 0)
                        End Select
                    Next iRowCount

                End If
            End With
        Catch Ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmReturnDialog btnConfirm_Click", eErrorLevel.Critical, "", False)
        End Try
        ' Also reached after a logged error, so the caller gets OK with whatever was summed up to
        ' that point.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

#End Region

#Region "DB Methods"

''' <summary>
''' Builds the grid as header row 0, gross weight row 1, then one row per record with a non-negative
''' quantity; its columns are item ID, stock type, description, returned (editable) and expected.
''' </summary>
Private Sub GetProductionInputDetails()

    Dim szExpectedQuantity As Single
    Dim Row As C1.Win.C1FlexGrid.Row
    Dim dr As SqlDataReader = Nothing

    Try
        SystemFunctions.Hourglass(True)
        Dim sqlcmd As SqlCommand = New SqlCommand
        With sqlcmd
            .Connection = SystemGlobals.PMdb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QRY_ProductionInputBarcode"
            .Parameters.AddWithValue("@Barcode", Me.lblBarCode.Text)
            dr = .ExecuteReader
        End With
        If dr.HasRows = True Then
            With Me.flexUnits
                .Rows.Count = 0
                .Cols.Count = 5
                Row = .Rows.Add
                .Rows.Fixed = 1
                Row(0) = "StockItemID"
                Row(1) = "StockTypeID"
                Row(2) = SystemGlobals.myCaptions.ReadDBCaption("UnitID")
                .Cols(3).Caption = SystemGlobals.myCaptions.ReadCaption("C_0193")
                Row(4) = "StockQuantity"
                ' The expected gross weight builds up row by row and is written into row 1 after
                ' the loop.
                szExpectedQuantity = 0
                Row = .Rows.Add
                Row(2) = SystemGlobals.myCaptions.ReadDBCaption("GrossWeight")

                Do While dr.Read()
                    If dr("Quantity") >= 0 Then
                        Row = .Rows.Add
                        Row(0) = dr("StockItemID")
                        Row(1) = dr("StockTypeID")
                        Select Case dr("StockTypeID")
                            Case 10, 11
                                Row(2) = dr("Description")
                                ' Types 10 and 11 are counted units, so their weight is default
                                ' weight times count, for example 20 units at 1.5 gives 30.
                                szExpectedQuantity += (SystemFunctions.NullToZero(dr("DefaultWeight"), 0) * dr("Quantity"))
                            Case Else
                                Row(2) = dr("Description") & " (" & dr("UnitName") & ")"
                                szExpectedQuantity += dr("NetWeight")
                        End Select
                        Row(3) = 0  'Populate the returned quantity with zero
                        Row(4) = dr("Quantity")
                    End If
                Loop

                Row = .Rows(1)
                Row(3) = 0
                Row(4) = szExpectedQuantity

                .Cols(0).Visible = False
                .Cols(1).Visible = False
                .Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                ' Fixing the first three columns leaves column 3 as the only editable one. Hidden
                ' column 4 keeps the expected value that edits are checked and scaled against.
                .Cols.Fixed = 3
                .Cols(3).DataType = GetType(Single)
                .Cols(4).DataType = GetType(Single)
                .Cols(4).Visible = False
                .Cols.MaxSize = CType(.Width * 0.5, Integer)
                .AutoSizeCols()


            End With
        End If
    Catch Ex As Exception
        SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmReturnDialog GetProductionInputDetails", eErrorLevel.Critical, "", False)
        ' On failure the dialog is marked Cancel with a zero return quantity.
        m_szReturnQuantity = 0
        Me.DialogResult = DialogResult.Cancel
    Finally
        ' The reader is closed here on every path so the shared connection is free for the next
        ' command.
        SystemFunctions.Hourglass(False)
        If dr IsNot Nothing Then
            If Not dr.IsClosed Then dr.Close()
        End If

    End Try
End Sub


#End Region

    ''' <summary>
    ''' Ratio is the entered value over the expected value. For example, an expected gross of 200
    ''' with 50 entered gives 0.25. A row of type 3 or less expecting 13.5 then becomes 3.38 (two
    ''' decimals), and a type 10 row expecting 10 becomes Ceiling(2.5) = 3.
    ''' </summary>
    Private Sub flexUnits_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexUnits.AfterEdit
        Dim iRowNo As Integer
        Dim RetrunedRatio As Single
        Dim IsTopRow As Boolean
        Try
            With Me.flexUnits
                IsTopRow = False
                ' Only the gross weight row has an empty column 0, so this marks the top row.
                If SystemFunctions.IsNull(.GetData(e.Row, 0)) Then
                    IsTopRow = True
                Else
                    IsTopRow = Me.AutoCalc  'Fix issue #33
                End If

                RetrunedRatio = CType(Val(.GetData(e.Row, e.Col)) / Val(.GetData(e.Row, e.Col + 1)), Single)
                ' Entering zero gives a ratio of 0, which leaves the other rows untouched.
                If RetrunedRatio > 0 And IsTopRow Then 'We should not allow auto calc when a retursn modified manually.
                    For iRowNo = 1 To .Rows.Count - 1
                        If iRowNo <> e.Row Then
                            Select Case .GetData(iRowNo, 1)
                                Case Is <= 3
                                    .SetData(iRowNo, e.Col, System.Math.Round(.GetData(iRowNo, e.Col + 1) * RetrunedRatio, 2))
                                Case Nothing
                                Case Else
                                    .SetData(iRowNo, e.Col, System.Math.Ceiling(.GetData(iRowNo, e.Col + 1) * RetrunedRatio))
                            End Select
                        End If
                    Next iRowNo
                End If
            End With
        Catch Ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmReturnDialog flexUnits_AfterEdit", eErrorLevel.Critical, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Rejects non-numeric input and any value above the expected value in the next column, so the
    ''' scaling ratio never exceeds 1.
    ''' </summary>
    Private Sub flexUnits_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexUnits.ValidateEdit
        Try
            With Me.flexUnits
                If Not IsNumeric(.Editor.Text) Then
                    MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Critical, AppGlobals.MyApp)
                    e.Cancel = True
                ElseIf CDbl(.Editor.Text) > .GetData(e.Row, e.Col + 1) Then
                    MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0039"), MsgBoxStyle.Critical, AppGlobals.MyApp)
                    e.Cancel = True
                End If
            End With
        Catch Ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmReturnDialog flexUnits_ValidateEdit", eErrorLevel.Critical, "", False)
        End Try


    End Sub
End Class

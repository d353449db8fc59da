' Lists the rows returned by the harvest allocation find procedure in a grid and hands the chosen
' row's IDs back through public fields. On load the grid is formatted and then filled. FillGrid
' names each grid column after its database column, and the double-click handler depends on those
' names to read cells. A double-click on a data row copies four values into the fields and closes
' the form with OK.
Imports Lanvalor.TT.Common

Public Class frmFindDrilling
    ''' <summary>
    ''' Within this form, only the double-click handler sets these fields.
    ''' </summary>
    Public SupplierID As Integer
    Public UCN As Integer
    Public FieldID As Integer
    Public PMFieldCroppingID As Integer

    Private Sub frmFindDrilling_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Common.GridFunctions.FormatGrid(flexConsignments, False, False, True)
            FillGrid()

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmFindDrilling_Load", eErrorLevel.Medium, "", False)
        End Try

    End Sub

    Private Sub FillGrid()
        ' Purpose: Fill Grid
        Dim dr As SqlClient.SqlDataReader = Nothing

        Try
            SystemFunctions.Hourglass(True)

            Dim cmdFind As New SqlClient.SqlCommand
            With cmdFind
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_HarvestAllocation_Find"
                dr = .ExecuteReader
            End With

            With Me.flexConsignments
                .Redraw = False
                .Clear()
                ' Rows and columns are cleared so the column count can be rebuilt to match the
                ' reader's field count.
                .Rows.Count = 0
                .Cols.Count = dr.FieldCount

                ' set the headings
                Dim r = .Rows.Add
                For i As Integer = 0 To dr.FieldCount - 1
                    r(i) = SystemGlobals.myCaptions.ReadDBCaption(dr.GetName(i))
                    .Cols(i).Name = dr.GetName(i)

                    ' The ID columns are hidden but kept, so a double-click can still read them.
                    Select Case dr.GetName(i)
                        Case "PMFieldCroppingID", "PMFieldID", "SupplierID"
                            ' ID Columns.
                            .Cols(i).Visible = False
                        Case "HarvestDate", "DateRequired"
                            .Cols(i).DataType = GetType(System.DateTime)
                    End Select
                Next

                ' Fixing the caption row keeps it apart from the data rows; this is why the
                ' double-click handler checks Row > 0.
                .Rows.Fixed = 1

                ' Populate Rows
                If dr.HasRows Then
                    Do While dr.Read()
                        r = .Rows.Add
                        For i As Integer = 0 To dr.FieldCount - 1
                            r(i) = dr(i)
                        Next
                    Loop
                End If

                .AutoSizeCols()

            End With

        Catch ex As SqlClient.SqlException
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmFindDrilling FillGrid SqlException", eErrorLevel.High, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmFindDrilling FillGrid", eErrorLevel.Medium, "", False)
        Finally
            ' dr is still Nothing if ExecuteReader threw, so it is checked before being closed.
            If dr IsNot Nothing Then
                If dr.IsClosed = False Then dr.Close()
            End If

            ' Redraw is restored even after a failure, so the grid is not left frozen.
            Me.flexConsignments.Redraw = True
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

    Private Sub flexConsignments_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexConsignments.DoubleClick
        Try

            With Me.flexConsignments
                If .Row > 0 Then
                    ' If a named column is missing, the lookup throws and the error is logged.
                    ' Fields assigned before the failure keep their new values, and the form stays
                    ' open.
                    PMFieldCroppingID = .Item(.Row, "PMFieldCroppingID")
                    FieldID = .Item(.Row, "PMFieldID")
                    SupplierID = .Item(.Row, "SupplierID")
                    UCN = .Item(.Row, "UCN")

                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmFindDrilling flexConsignments_DoubleClick", eErrorLevel.High, "", False)
        End Try
    End Sub
End Class

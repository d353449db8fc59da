' Shows the trace date codes in a grid that the user can only view and close. On load, the module
' globals are set up and the grid is formatted. FillCodesGrid then reads the codes over the shared
' connection and builds the grid's columns and rows from the reader. Failures are written to the
' error log rather than raised to the caller.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient
Public Class frmViewTraceCodes

#Region "Form Handling Routines"

    Private Sub frmViewTraceCodes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call InitialiseModule()
            FormatGrid(flexCodes, False, False, True)
            FillCodesGrid()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewTraceCodes_Load", eErrorLevel.Medium, "", False)
        End Try
    End Sub


    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#End Region

#Region "Grid Control"

    Private Sub FillCodesGrid()
        '----------------------------------------------------------------------------------------------
        ' Procedure : FillCodesGrid
        ' DaTe      : 5/18/2007
        ' Purpose   : loads the trace date codes into the grid
        '----------------------------------------------------------------------------------------------
        Dim rdr As SqlClient.SqlDataReader = Nothing
        Try
            Call Hourglass(True)
            Dim strSQL As String = "SELECT DateCodeID" _
                                & ", TraceCode" _
                                & ", TraceDate" _
                               & " FROM PM_TraceDateCodes" _
                               & " WHERE (RecordStatus < 201)" _
                               & " ORDER BY TraceDate DESC"
            Dim mySC As New SqlClient.SqlCommand(strSQL, PMdb.cnn)
            rdr = mySC.ExecuteReader

            With flexCodes
                ' Redraw stays off while the grid is rebuilt, and the Finally block turns it back
                ' on, so the grid paints again even after a failed load.
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = rdr.FieldCount
                ' This first row receives each field's caption and becomes the fixed header row
                ' below. Columns are named after the fields so that they can be found by name
                ' later.
                Dim r As Row = .Rows.Add
                For C As Integer = 0 To rdr.FieldCount - 1
                    r.Item(C) = myCaptions.ReadDBCaption(rdr.GetName(C))
                    .Cols(C).Name = rdr.GetName(C)
                Next
                .Rows.Fixed = 1
                ' These lookups rely on the query's field names, so renaming a field in the SQL
                ' makes this throw, and the error is logged.
                .Cols.Item("DateCodeID").Visible = False
                .Cols.Item("TraceCode").TextAlign = TextAlignEnum.LeftCenter
                .Cols.Item("TraceDate").DataType = GetType(System.DateTime)

                ' With no data rows, the grid keeps only its header row.
                If rdr.HasRows Then
                    Do While rdr.Read
                        r = .Rows.Add
                        For C As Integer = 0 To rdr.FieldCount - 1
                            ' Cells are copied by position, which matches the column order taken
                            ' from the reader above.
                            r.Item(C) = rdr.Item(C)
                        Next
                    Loop
                End If

                .AutoSizeCols()
            End With
        Catch ex As SqlClient.SqlException
            ErrLog.WriteToErrLog(ex, "frmViewTraceCodes FillCodesGrid SqlException", eErrorLevel.High, "", False)
            Exit Sub
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewTraceCodes FillCodesGrid", eErrorLevel.Medium, "", False)
            Exit Sub
        Finally
            ' rdr is still Nothing if the command throws before a reader is returned, so it is
            ' checked before closing.
            If Not rdr Is Nothing Then
                If Not rdr.IsClosed Then rdr.Close()
            End If
            flexCodes.Redraw = True
            Call Hourglass(False)
        End Try
    End Sub

#End Region

End Class

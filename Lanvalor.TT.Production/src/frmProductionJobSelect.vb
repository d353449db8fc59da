' Lists the planned jobs for one production line and lets the user start the selected one. The
' caller sets ProductionLineID before showing the form. Load runs a stored procedure for that line
' and fills flexJobs with a caption row, storing each column's database field name in that
' column's UserData. Selecting a data row enables btnStart, which takes column 0 of that row as
' the line ID, checks that job lines exist for it, then stamps them as started and closes with OK;
' Cancel closes without writing anything.
Option Explicit On

Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemFunctions

Public Class frmProductionJobSelect

    ' Public variables for passing to and from form
    Public ProductionLineID As Integer = 0


    Private Sub frmProductionJobSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Form processing
        Dim rsJobs As SqlClient.SqlDataReader = Nothing

        Try

            ' Set the grid up to display the work-to-do
            GridFunctions.FormatGrid(flexJobs, False, False, True)

            ' Select open job information
            Dim cmdJobs As New SqlClient.SqlCommand
            With cmdJobs
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_ProductionJob_LinePlanned"

                ' Add parameters
                .Parameters.Add(New SqlClient.SqlParameter("@ProductionLine", ProductionLineID))

                ' Get interested records
                rsJobs = .ExecuteReader
            End With

            With flexJobs

                ' initialise formatting styles
                Dim CS As C1.Win.C1FlexGrid.CellStyle
                ' Registers one named style for each QA score value from 1 to 3, named by
                ' QAScoreText and coloured by QAScoreColour, so that rows can later pick a style
                ' by name.
                For i As Integer = 1 To 3
                    CS = .Styles.Add(QAScoreText(CType(i, eQAScore)), "Normal")
                    CS.ForeColor = QAScoreColour(CType(i, eQAScore))
                Next

                ' Prepare for data
                .Redraw = False
                ' Clearing and zeroing the rows before setting the column count means the grid's
                ' shape always follows the reader's field count.
                .Clear()
                .Rows.Count = 0
                .Cols.Count = rsJobs.FieldCount

                ' Load the headers
                If ProductionLineID > 0 Then
                    Dim rowNew As C1.Win.C1FlexGrid.Row = .Rows.Add
                    Dim fldName As String
                    For fld As Integer = 0 To rsJobs.FieldCount - 1

                        ' Set the caption
                        rowNew.Item(fld) = SystemGlobals.myCaptions.ReadDBCaption(rsJobs.GetName(fld))

                        ' Store the field database name
                        .Cols(fld).UserData = rsJobs.GetName(fld)

                        ' And behave according to the actual field name
                        fldName = .Cols(fld).UserData
                        ' Select Case True runs only the first case that holds; hidden columns
                        ' still hold their values, so they can still be read from the grid.
                        Select Case True
                            Case fldName = "ProductionLineID"
                                .Cols(fld).Visible = False
                            Case fldName = "StartTime", fldName = "FinishTime"
                                .Cols(fld).DataType = GetType(DateTime)
                                .Cols(fld).Format = LocalizationFunctions.DateTimeFormat
                            Case fldName = "Status"
                                .Cols(fld).Visible = False
                        End Select
                    Next

                    ' Fix the rows
                    .Rows.Fixed = 1

                    ' Fix the columns
                    .Cols.Fixed = 2

                    ' Loop through the records
                    If rsJobs.HasRows Then
                        ' Each record becomes one row, with fields copied by ordinal so they line
                        ' up with the caption row built above.
                        Do While rsJobs.Read
                            rowNew = .Rows.Add

                            ' Store the data
                            For fld As Integer = 0 To rsJobs.FieldCount - 1

                                ' Store the value
                                rowNew.Item(fld) = rsJobs.Item(fld)

                                ' Special case - status - if down then set the whole row to a special style
                                If rsJobs.GetName(fld) = "Status" Then
                                    ' A Down line gets the Fail style registered earlier on its
                                    ' whole row, so it shows in that score's colour; any other
                                    ' status keeps the normal style.
                                    If NullToZero(rsJobs.Item("Status")) = eProductionLineStatus.Down Then
                                        rowNew.Style = .Styles(QAScoreText(eQAScore.Fail))
                                    End If
                                End If

                            Next
                        Loop
                    End If

                    ' Format the grid
                    .AutoSizeCols(0, .Cols.Count - 1, 2)

                End If

            End With

        Catch ex As Exception
            ' Errors are logged as fatal and the form stays open with whatever rows were loaded
            ' before the failure.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionJobSelect_Load", eErrorLevel.Fatal)
        Finally
            flexJobs.Redraw = True
            ' Closing the reader in Finally frees the shared connection, which by default can hold
            ' only one open reader, before any later command runs.
            If rsJobs IsNot Nothing Then If Not rsJobs.IsClosed Then rsJobs.Close()
        End Try

    End Sub

    Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click

        ' Start a new job if it is not started

        ' Check permissions
        If Not UserGlobals.HasPermission(ePermissionType.AddProductionHead, True) Then Exit Sub

        ' The permission check above returns before any database work when the user lacks
        ' AddProductionHead.
        Try

            ' Check the job is not already started
            Dim JobSQL As String = "SELECT PM_ProductionJobLine.ProductionLineID, PM_ProductionJob.JobStatus" _
                                                & " FROM PM_ProductionJob INNER JOIN" _
                                                & " PM_ProductionJobLine ON" _
                                                & " PM_ProductionJob.ProductionJobID = PM_ProductionJobLine.ProductionJobID" _
                                                & " INNER JOIN VW_StockCode ON" _
                                                & " PM_ProductionJobLine.StockCodeID = VW_StockCode.StockCodeID" _
                                                & " WHERE (PM_ProductionJob.RecordStatus < 201)" _
                                                & " AND (PM_ProductionJobLine.RecordStatus < 201)" _
                                                & " AND (PM_ProductionJobLine.ProductionLineID = @ProductionLineID)"


            Dim cmdJob As New SqlClient.SqlCommand(JobSQL, SystemGlobals.PMdb.cnn)
            ' The value in column 0 of the selected row is used as the production line ID, both
            ' here and in the update filter below.
            cmdJob.Parameters.AddWithValue("@ProductionLineID", NullToZero(flexJobs.GetData(flexJobs.Row, 0)))

            Dim rsJob As SqlClient.SqlDataReader = cmdJob.ExecuteReader
            ' When no live job line exists for that production line, the user is warned and
            ' nothing is written.
            If Not rsJob.HasRows Then
                rsJob.Close()
                MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0096"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            If Not rsJob.IsClosed Then rsJob.Close()

            ' OK, create the new job

            ' Add the row to the database with given date and time
            With New Common.clsColumnList("PM_ProductionJobLine")
                .AddFieldValue("StartTime", Now, False)
                .AddFieldValue("FinishTime", DBNull.Value, False)
                .AddFieldValue("Status", ePPJStatus.Progressing)
                ' The filter matches on ProductionLineID alone, so every job line on that
                ' production line gets the current time, a cleared finish time and Progressing
                ' status.
                .ExecuteUpdate(SystemGlobals.PMdb.cnn, "ProductionLineID = " & NullToZero(flexJobs.GetData(flexJobs.Row, 0)), True)
            End With

            ' Done
            DialogResult = Windows.Forms.DialogResult.OK
            ' Returning OK tells the caller that a job was started.
            Me.Close()

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "btnStart_Click", eErrorLevel.Fatal)
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Cancel job creation

        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' Row 0 is the fixed caption row and Row is -1 when nothing is selected, so the button is
    ''' enabled only while a data row is selected.
    ''' </summary>
    Private Sub flexJobs_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles flexJobs.AfterSelChange

        ' Selection change - enable or disable the 'open job' button

        btnStart.Enabled = (flexJobs.Row > 0)

    End Sub
End Class

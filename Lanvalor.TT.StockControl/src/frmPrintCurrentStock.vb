' Lets the user choose stock locations and a stock main group, then previews a current-stock
' report as a summary or a detail listing. On load, the location list and the group combo are
' filled from the shared connection. Preview first rewrites this user's rows in TEMP_Selected and
' TEMP_SelectedNodes. It then runs a stored procedure whose only parameter is the user ID, so
' those rows must be written before the report runs.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemClasses
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.UserGlobals
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System.Xml

Public Class frmPrintCurrentStock

    ''' <summary>
    ''' Any failure here is logged and the form stays open with whatever had been filled up to that
    ''' point.
    ''' </summary>
    Private Sub frmPrintCurrentStock_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            InitialiseModule()

            radSummary.Checked = True

            Dim strOpenQuery As String
            ' Only rows flagged as stock locations are listed, sorted by name; each item keeps its
            ' LocationID for the insert in Preview.
            strOpenQuery = "SELECT LocationID, LocationName FROM VW_Location WHERE (StockLocation = 1) ORDER BY LocationName"
            Dim oReader As SqlDataReader = Nothing
            Dim cmdChk As New SqlCommand(strOpenQuery, PMdb.cnn)
            oReader = cmdChk.ExecuteReader()

            With lstLocations
                .Items.Clear()

                ' With no rows the list stays empty, and Preview then writes no location rows for
                ' this user.
                If oReader.HasRows Then
                    .BeginUpdate()
                    Do While oReader.Read()
                        Dim anItem As New ListViewItemID
                        anItem.Text = oReader("LocationName")
                        anItem.ID = oReader("LocationID")
                        .Items.Add(anItem, False)
                    Loop
                    .EndUpdate()
                End If
            End With
            ' The reader must be closed before the shared connection can run the next command.
            oReader.Close()

            ' Main group 3 is left out here and also in the stock-type insert in Preview, so the
            ' combo and the report agree.
            strOpenQuery = "SELECT DISTINCT StockMainGroup FROM APP_StockType WHERE (StockMainGroup <> 3)"
            cmdChk = New SqlCommand(strOpenQuery, PMdb.cnn)
            oReader = cmdChk.ExecuteReader()
            ClearCombo(cboStockType, True)
            With cboStockType
                .BeginUpdate()
                ' This first entry carries no group value; the insert in Preview treats a group ID
                ' of 0 as every group except 3.
                Dim aCbo As New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption(31))
                .Items.Add(aCbo)
                Do While oReader.Read()
                    aCbo = New RentaRio.FlatComboBoxItem _
                    (myCaptions.ReadCaption("ST_0" & oReader("StockMainGroup").ToString), , , , oReader("StockMainGroup"))
                    .Items.Add(aCbo)
                Loop
                .EndUpdate()
                oReader.Close()
                .SelectedIndex = 0
            End With

        Catch exc As Exception
            ErrLog.WriteToErrLog(exc, "frmPrintCurrentStock_Load", eErrorLevel.high)
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Works in two phases: the first rebuilds the selection rows, the second shows the report. Any
    ''' error in the first phase skips the report entirely.
    ''' </summary>
    Private Sub btnPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreview.Click

        Hourglass(True)

        Try

            Dim strDeleteSQL As String
            ' Only this user's rows are removed, so selections saved by other users are left in
            ' place.
            strDeleteSQL = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
            Dim cmd As New SqlCommand(strDeleteSQL, PMdb.cnn)
            cmd.Parameters.AddWithValue("@UserID", UserGlobals.gUserID)
            cmd.ExecuteNonQuery()

            Dim strInsertSQL As String = "INSERT INTO TEMP_Selected (SelectedID, UserID) VALUES (@LocationID, @UserID)"
            ' A new command is built for each item so that its parameters are not added twice. If
            ' nothing is checked, the user has no location rows.
            For Each anItem As ListViewItemID In lstLocations.CheckedItems
                cmd = New SqlCommand(strInsertSQL, PMdb.cnn)
                cmd.CommandText = strInsertSQL
                cmd.Parameters.AddWithValue("@LocationID", anItem.ID)
                cmd.Parameters.AddWithValue("@UserID", UserGlobals.gUserID)
                cmd.ExecuteNonQuery()
            Next

            strDeleteSQL = "DELETE FROM TEMP_SelectedNodes WHERE (UserID = @UserID)"
            cmd = New SqlCommand(strDeleteSQL, PMdb.cnn)
            cmd.Parameters.AddWithValue("@UserID", UserGlobals.gUserID)
            cmd.ExecuteNonQuery()

            ' AND binds tighter than OR: an ID of 0 selects all types outside group 3, a positive
            ' ID selects only that group, and a negative ID selects nothing.
            strInsertSQL = "INSERT INTO dbo.TEMP_SelectedNodes (SelectedID, SelectedText, UserID) " _
            & "SELECT StockTypeID, StockTypeDescription, @UserID AS UserID FROM dbo.APP_StockType " _
            & "WHERE (@StockGroupID = 0) AND (StockMainGroup <> 3) OR (@StockGroupID > 0) AND (StockMainGroup = @StockGroupID)"
            ' This reuses the delete command, which already holds @UserID, so only @StockGroupID
            ' is added.
            cmd.CommandText = strInsertSQL
            cmd.Parameters.AddWithValue("@StockGroupID", cboStockType.ID)
            cmd.ExecuteNonQuery()

        Catch sqlExc As SqlException
            ' Errors here are logged, and the report block below is skipped.
            ErrLog.WriteToErrLog(sqlExc, "frmPrintCurrentStock btnPreview_Click SelectData SqlException", eErrorLevel.high)
            Hourglass(False)
            Exit Sub
        Catch exc As Exception
            ErrLog.WriteToErrLog(exc, "frmPrintCurrentStock btnPreview_Click SelectData", eErrorLevel.high)
            Hourglass(False)
            Exit Sub
        End Try

        Try

            Dim cmd As New SqlCommand
            Dim strReportName As String
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                ' This raises the timeout to at least 60 seconds and keeps any longer value.
                If .CommandTimeout < 60 Then .CommandTimeout = 60
                ' The same radio choice picks the report name again below, so the procedure, the
                ' schema and the report must be changed together.
                If radSummary.Checked Then
                    .CommandText = "RPT_StockCurrentSummary"
                    strReportName = "CurrentStockReport.xsd"
                Else
                    .CommandText = "RPT_StockCurrentDetail"
                    strReportName = "CurrentStockDetailReport.xsd"
                End If
                .Parameters.AddWithValue("@UserID", UserGlobals.gUserID)
            End With

            ' In debug mode the result schema is written to a fixed development path, and any
            ' error during that write is ignored.
            If blnDebug Then
                Try
                    Dim dtTable As DataTable = OpenDataTable(cmd)
                    dtTable.WriteXmlSchema("C:\Development\Produce Manager\ProduceManagerKiosk\StockControl\Reports\" & strReportName)
                    dtTable.Dispose()
                Catch Exc As Exception

                End Try
            End If

            Dim rptRpt As New clsReports
            With rptRpt
                ' In debug mode the report definition is read from disk with a fresh size object;
                ' otherwise it is loaded by module and file name.
                If blnDebug Then
                    Dim xmlDoc As New XmlDocument
                    xmlDoc.Load("C:\Development\Produce Manager\ProduceManagerKiosk\StockControl\Reports\StockReports.xml")
                    rptRpt.ReportXml = xmlDoc
                    rptRpt.ReportSize = New clsCustomReportSize
                Else
                    .LoadReportFile("Lanvalor.TT.StockControl", "StockReports.xml")
                End If
                If radSummary.Checked Then
                    .ViewReport(cmd, "rptStockCurrentSummary", Me)
                Else
                    .ViewReport(cmd, "rptStockCurrentDetail", Me)
                End If
            End With

        Catch sqlExc As SqlException
            ErrLog.WriteToErrLog(sqlExc, "frmPrintCurrentStock btnPreview_Click SqlException", eErrorLevel.high)
        Catch exc As Exception
            ErrLog.WriteToErrLog(exc, "frmPrintCurrentStock btnPreview_Click", eErrorLevel.high)
        End Try

        ' Reached whether or not the report phase failed, so the cursor is always restored here.
        Hourglass(False)

    End Sub

    ''' <summary>
    ''' Highlights the combo while it has focus; the LostFocus handler restores the normal window
    ''' colour.
    ''' </summary>
    Private Sub cbo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboStockType.GotFocus

        Dim aCbo As Control = DirectCast(sender, Control)
        aCbo.BackColor = Color.Yellow

    End Sub

    Private Sub cbo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboStockType.LostFocus

        Dim aCbo As Control = DirectCast(sender, Control)
        aCbo.BackColor = SystemColors.Window

    End Sub

    ''' <summary>
    ''' Both buttons share this handler, which branches on the sender's name; any name other than
    ''' btnSelectAll clears every check.
    ''' </summary>
    Private Sub btnClearAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearAll.Click, btnSelectAll.Click

        With lstLocations
            For i As Integer = 0 To .Items.Count - 1
                Select Case sender.name
                    Case "btnSelectAll"
                        .SetItemChecked(i, True)
                    Case Else
                        .SetItemChecked(i, False)
                End Select
            Next
        End With

    End Sub

End Class

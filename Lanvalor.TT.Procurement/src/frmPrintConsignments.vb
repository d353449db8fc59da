' Lets the user narrow consignments by supplier and order-date range, or pick one consignment,
' then preview either a consignment report or a consignment barcode report. Changing the supplier
' or either date rebuilds the consignment list. Preview works in two phases that must run in
' order: it first replaces this user's rows in TEMP_Selected with the chosen consignment IDs, then
' runs the report commands with only the same user ID. All queries share the connection PMdb.cnn.
Imports System.Data.SqlClient

Imports RentaRio
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Procurement.AppGlobals
Imports Lanvalor.TT.Procurement.AppFunctions

Public Class frmPrintConsignments
    ''' <summary>
    ''' The default window runs from two days before today to today. Setting the supplier index and
    ''' the dates can raise the change handlers below, so the consignment list is built from these
    ''' defaults.
    ''' </summary>
    Private Sub frmPrintConsignments_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitialiseModule()
        FillSupplierCombo(cboSupplier, True, 1)
        cboSupplier.SelectedIndex = 0
        dtpFrom.Value = Date.Today.AddDays(-2)
        dtpTo.Value = Date.Today
        radConsignmentReport.Checked = True
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' The form is taken out of the Forms collection before it closes.
        Forms.Remove(Me)
        Me.Close()
    End Sub

    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        Hourglass(True)

        Try
            ' Only this user's earlier selection is cleared, so rows written for other users stay
            ' in place.
            Dim sCmd As String = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
            Dim ccmd As SqlCommand = New SqlCommand(sCmd, PMdb.cnn)
            ccmd.Parameters.AddWithValue("@UserID", gUserID)
            ccmd.ExecuteNonQuery()
            ' A chosen consignment wins over the supplier and dates. Its "all" entry has ID 0, so
            ' the supplier and date branches run only when no single consignment is picked. A
            ' supplier ID that is not positive drops the supplier filter.
            If cboConsignment.ID > 0 Then
                sCmd = "INSERT INTO TEMP_Selected (SelectedID, UserID) SELECT DISTINCT ConsignmentID, @UserID FROM VW_Consignments WHERE (ConsignmentID = @ConsignmentID)"
                ' The same command object is reused, so @UserID, added for the DELETE, stays bound
                ' for the INSERT.
                ccmd.Parameters.AddWithValue("@ConsignmentID", cboConsignment.ID)
            ElseIf cboSupplier.ID > 0 Then
                sCmd = "INSERT INTO TEMP_Selected (SelectedID, UserID) SELECT DISTINCT ConsignmentID, @UserID FROM VW_Consignments WHERE (SupplierID = @SupplierID) AND (OrderDate BETWEEN @DateFrom AND @DateTo)"
                ccmd.Parameters.AddWithValue("@SupplierID", cboSupplier.ID)
                ccmd.Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                ' EndOfDate widens the To date to the end of that day so orders placed later that
                ' day still fall inside BETWEEN. The From value is used unchanged; the load
                ' default is midnight.
                ccmd.Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
            Else
                sCmd = "INSERT INTO TEMP_Selected (SelectedID, UserID) SELECT DISTINCT ConsignmentID, @UserID FROM VW_Consignments WHERE (OrderDate BETWEEN @DateFrom AND @DateTo)"
                ccmd.Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                ccmd.Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
            End If
            ' The text is swapped only after the branch has added the parameters its statement
            ' needs.
            ccmd.CommandText = sCmd
            ' Errors are logged and end the preview, so no report runs against a partial or
            ' earlier selection.
            ccmd.ExecuteNonQuery()
        Catch sqlex As SqlException
            ErrLog.WriteToErrLog(sqlex, "frmPrintConsignments btnPreview_Click SelectData SqlException", eErrorLevel.Medium, "", False)
            Hourglass(False)
            Exit Sub
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmPrintConsignments btnPreview_Click SelectData", eErrorLevel.Medium, "", False)
            Hourglass(False)
            Exit Sub
        End Try

        Try
            If radConsignmentReport.Checked Then
                Dim rpt As New SqlCommand
                With rpt
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    ' The timeout is raised to at least 180 seconds, but a larger existing value
                    ' is kept.
                    If .CommandTimeout < 180 Then .CommandTimeout = 180
                    .CommandText = "RPT_Consignments"
                    .Parameters.AddWithValue("@UserID", gUserID)
                End With

                ' In debug mode the report data is read once more and its schema is written to a
                ' fixed path before the report is shown.
                If blnDebug Then
                    Dim rptdt As DataTable = OpenDataTable(rpt)
                    rptdt.WriteXmlSchema("C:\Work Files\Development\GLTT\Procurement\Reports\ConsignmentReport.xsd")
                    rptdt.Dispose()
                End If

                Dim rptReport As New clsReports
                With rptReport
                    If blnDebug Then
                        Dim dt As DataTable = OpenDataTable(rpt)
                        Dim xmlRep As New Xml.XmlDocument
                        ' In debug mode the report definition comes from a path relative to
                        ' AppPath instead of LoadReportFile.
                        xmlRep.Load(AppPath & "..\..\Procurement\Reports\ProcurementReports.xml")
                        rptReport.ReportXml = xmlRep
                        rptReport.ReportSize = New clsCustomReportSize
                    Else : .LoadReportFile("Lanvalor.TT.Procurement", "ProcurementReports.xml")
                    End If
                    .ViewReport(rpt, "rptConsignments", Me, False, Nothing, Nothing, Nothing, Nothing)
                End With
            ElseIf radBarcodes.Checked Then
                ' This inner Try catches barcode errors, so they are logged here and never reach
                ' the outer handlers. Hourglass is still reset at the end.
                Try
                    Dim rpt As New SqlCommand
                    With rpt
                        .Connection = PMdb.cnn
                        .CommandType = CommandType.StoredProcedure
                        If .CommandTimeout < 100 Then .CommandTimeout = 100
                        ' Barcodes are generated first for this user's selection. The same command
                        ' is then pointed at the barcode report, keeping @UserID.
                        .CommandText = "QRY_GenerateConsignmentBarcodes"
                        .Parameters.AddWithValue("@UserID", gUserID)
                        .ExecuteNonQuery()
                        .CommandText = "RPT_ConsignmentBarcodes"
                    End With

                    If blnDebug Then
                        ' A failure to write the debug schema is logged at low level and does not
                        ' stop the preview.
                        Try
                            Dim rptdt As DataTable = OpenDataTable(rpt)
                            rptdt.WriteXmlSchema("C:\Work Files\Development\GLTT\Procurement\Reports\ConsignmentBarcode.xsd")
                            rptdt.Dispose()
                        Catch ex As Exception
                            ErrLog.WriteToErrLog(ex, "frmPrintConsignments btnPreview_Click DEBUG", eErrorLevel.Low, "", True)
                        End Try
                    End If

                    Dim rptReport As New clsReports
                    With rptReport
                        .LoadReportFile("Lanvalor.TT.Procurement", "ProcurementReports.xml")
                        .ViewReport(rpt, "rptConsignmentBarcode", Me, True, Nothing, Nothing, Nothing, Nothing)
                    End With
                Catch sqlex As SqlException
                    ErrLog.WriteToErrLog(sqlex, "frmPrintConsignments btnPreview_Click SqlException", eErrorLevel.Medium, "", False)
                Catch ex As Exception
                    ErrLog.WriteToErrLog(ex, "frmPrintConsignments btnPreview_Click", eErrorLevel.Medium, "", False)
                End Try
            End If
        Catch sqlex As SqlException
            ErrLog.WriteToErrLog(sqlex, "frmPrintConsignments btnPreview_Click SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmPrintConsignments btnPreview_Click", eErrorLevel.Medium, "", False)
        End Try

        ' Reached after the report phase whether it succeeded or logged an error. Only selection
        ' failures leave earlier.
        Hourglass(False)
    End Sub

    ''' <summary>
    ''' Rebuilds the consignment list for the current supplier and date range, newest consignment
    ''' number first, under a leading entry with ID 0.
    ''' </summary>
    Private Sub FillConsignmentCombo()
        Dim rsData As SqlDataReader = Nothing
        Dim ci As FlatComboBoxItem
        Try
            Dim sp_cmd As New SqlCommand
            With sp_cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.Text
                If cboSupplier.ID > 0 Then
                    .CommandText = "SELECT DISTINCT ConsignmentID, ConsignmentNo, OrderDate FROM VW_Consignments WHERE (OrderDate BETWEEN @DateFrom AND @DateTo) AND (SupplierID = @SupplierID) ORDER BY ConsignmentNo DESC"
                    .Parameters.AddWithValue("@SupplierID", cboSupplier.ID)
                Else
                    .CommandText = "SELECT DISTINCT ConsignmentID, ConsignmentNo, OrderDate FROM VW_Consignments WHERE (OrderDate BETWEEN @DateFrom AND @DateTo) ORDER BY ConsignmentNo DESC"
                End If
                .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                .Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
                rsData = .ExecuteReader
            End With

            Call ClearCombo(cboConsignment, True)
            With cboConsignment
                .BeginUpdate()
                ' ID 0 makes the preview fall back to the supplier and date filters.
                ci = New FlatComboBoxItem(myCaptions.ReadCaption(31), "", "", "", 0)
                .Items.Add(ci)
                Do While rsData.Read
                    ' Each entry shows the consignment number with its order date in brackets and
                    ' carries the ConsignmentID for the preview.
                    ci = New FlatComboBoxItem(rsData("ConsignmentNo") & " (" & rsData("OrderDate") & ")", "", "", "", rsData("ConsignmentID"))
                    .Items.Add(ci)
                Loop
                ' Going back to the first entry keeps a choice made under the old filters from
                ' carrying over to the new list.
                .SelectedIndex = 0
                .EndUpdate()
            End With
            rsData.Close()
        Catch ex As Exception
            ' On error the list may be left cleared or partly filled. The preview then sees ID 0
            ' or a listed ID.
            ErrLog.WriteToErrLog(ex, "frmPrintConsignments FillConsignmentCombo", eErrorLevel.Low, "", False)
        Finally
            ' Closes the reader if an exception left it open, so later commands on the shared
            ' connection are not blocked by it.
            If rsData IsNot Nothing Then
                If Not rsData.IsClosed Then rsData.Close()
            End If
        End Try
    End Sub

    Private Sub cboSupplier_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSupplier.SelectedIndexChanged
        ' Keeps the consignment list matched to the chosen supplier.
        FillConsignmentCombo()
    End Sub

    Private Sub dtp_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpFrom.ValueChanged, dtpTo.ValueChanged
        ' Each change to either date runs the query again.
        FillConsignmentCombo()
    End Sub

End Class

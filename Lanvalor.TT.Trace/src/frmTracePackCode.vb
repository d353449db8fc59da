' Traces production job lines through the stages of their history on one form. The user picks
' lines either by a pack code, which is turned into a finish date, or by a stock code plus a date.
' Matching lines load into a checkbox grid. Running a trace writes the ticked line IDs into
' TEMP_Selected under the current user and calls QRY_Trace_PackCode. Each trace tab then fills its
' own grid from a stored procedure keyed on that user ID, but only when the tab is selected. The
' blnTraceOK flag and empty grids decide when a tab re-queries, and export walks every tab so that
' each one fills before it is saved.
Imports System.Windows.Forms
Imports System.Drawing
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common
Imports RentaRio
Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' Summary description for frmTracePackCode.
''' </summary>
Public Class frmTracePackCode
#Region "Inherits, Declarations & Constructors"
    ''' <summary>
    ''' Set True only by btnTrace_Click, once at least one row was appended to TEMP_Selected.
    ''' FillTraceGrid runs no query while it is False. FillSelectItemsGrid resets it so that a fresh
    ''' selection list cannot show trace results from an earlier run.
    ''' </summary>
    Private blnTraceOK As Boolean = False


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Tabs for modules that are not installed are removed here, so the tab at index 1, used by
    ''' btnTrace_Click, is whichever trace tab remains first.
    ''' </summary>
    Private Sub frmTracePackCode_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try
            InitialiseModule()
            FillStockCodeCombo()

            ' The select grid is marked editable, but flexSelect_BeforeEdit cancels edits in every
            ' column except the checkbox column 0.
            FormatGrid(flexSelect, False, False, True)
            flexSelect.AllowEditing = True
            ' Export stays off until a trace has been attempted.
            btnExportTrace.Enabled = False

            ' Remove tabs for modules not installed
            If Not SystemGlobals.myModules.ModuleInstalled(eModule.Harvesting) Then
                tbcTrace.TabPages.Remove(tpgAllocation)
                tbcTrace.TabPages.Remove(tpgFieldDetails)
                tbcTrace.TabPages.Remove(tpgFieldHistory)
            End If

            If Not SystemGlobals.myModules.ModuleInstalled(eModule.QualityAssurance) Then
                tbcTrace.TabPages.Remove(tpgQA)
            End If

            If Not SystemGlobals.myModules.ModuleInstalled(eModule.ProductionMgt) Then
                tbcTrace.TabPages.Remove(tpgProductionIn)
                tbcTrace.TabPages.Remove(tpgProductionOut)
            End If

            If Not SystemGlobals.myModules.ModuleInstalled(eModule.StockControl) Then
                tbcTrace.TabPages.Remove(tpgAdjustments)
            End If

            ' Set backcolor for all tabs
            Dim tpg As TabPage
            For Each tpg In tbcTrace.TabPages
                tpg.BackColor = SystemColors.Control
            Next

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmTracePackCode_Load", eErrorLevel.High)
        End Try
    End Sub

    ''' <summary>
    ''' Each row of QRY_ProductionStockCodes becomes a combo item that shows DisplayTextUnit and
    ''' carries StockCodeID as its ID. FillSelectItemsGrid later reads that ID through
    ''' cboStockCode.ID.
    ''' </summary>
    Private Sub FillStockCodeCombo()
        Dim dr As SqlDataReader = Nothing
        Try
            ClearCombo(cboStockCode, True)
            With cboStockCode
                Dim item As FlatComboBoxItem

                ' Display only items with as a stock code created for a product generating stock
                Dim strSQL As String = "QRY_ProductionStockCodes"
                Dim cmd As New SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
                cmd.CommandType = CommandType.StoredProcedure

                dr = cmd.ExecuteReader

                Do While dr.Read
                    item = New FlatComboBoxItem(CStr(dr("DisplayTextUnit")), "", "", "", CInt(dr("StockCodeID")))
                    .Items.Add(item)
                Loop
                dr.Close()
            End With

        Catch myerror As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(myerror, "frmTracePackCode FillStockCodeCombo SqlException", eErrorLevel.Med)
        Catch myerror As Exception
            SystemGlobals.ErrLog.WriteToErrLog(myerror, "frmTracePackCode FillStockCodeCombo", eErrorLevel.Med)
        Finally
            ' Closes the reader if an exception left it open, so the shared connection is not held
            ' by an open reader when later commands run on it.
            If Not dr Is Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Has two modes, chosen by rdoPackCode. In pack-code mode it first runs
    ''' QRY_Trace_GetDateFromCode as a scalar to get a date. It then reuses the same command object
    ''' as a text query on VW_ProductionJobLines for that finish day. In the other mode it filters
    ''' on StockCodeID and the DU date. Both modes compare dates through FNC_TrimDate.
    ''' </summary>
    Private Sub FillSelectItemsGrid()
        Dim dr As SqlDataReader = Nothing
        blnTraceOK = False

        Try
            Hourglass(True)

            Dim cmd As New SqlCommand
            Dim strSQL As String
            With cmd

                ' CommandTimeout is in seconds; this lifts it to at least 240 and leaves a larger
                ' value unchanged.
                If .CommandTimeout < 240 Then .CommandTimeout = 240
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure

                If rdoPackCode.Checked = True Then
                    .CommandText = "QRY_Trace_GetDateFromCode"
                    .Parameters.AddWithValue("@TraceCode", txtPackCode.Text)

                    ' The scalar result is converted with CDate, so the pack code must resolve to
                    ' a date value.
                    Dim objResult As Object = cmd.ExecuteScalar
                    strSQL = "SELECT * FROM VW_ProductionJobLines " & _
                        "WHERE (dbo.FNC_TrimDate(FinishTime) = dbo.FNC_TrimDate(@FinishTime))"
                    .Parameters.AddWithValue("@FinishTime", CDate(objResult))
                Else
                    strSQL = "SELECT * FROM VW_ProductionJobLines WHERE StockCodeID = @StockCodeID" & _
                        " AND dbo.FNC_TrimDate(DUDate)= dbo.FNC_TrimDate(@DUDate)"
                    .Parameters.AddWithValue("@StockCodeID", cboStockCode.ID)
                    .Parameters.AddWithValue("@DUDate", dtpDUDate.Value)
                End If
                .CommandText = strSQL
            End With

            Debug.Print(strSQL)

            ' The command was set up as a stored procedure for the lookup, so it must be switched
            ' to Text before the built SELECT runs.
            cmd.CommandType = CommandType.Text
            dr = cmd.ExecuteReader

            With flexSelect
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' One extra leading column holds the checkbox, so data field n sits in grid column
                ' n+1. For example, 5 fields give 6 grid columns.
                .Cols.Count = dr.FieldCount + 1

                ' Add a row for column captions
                Dim fgr As Row = .Rows.Add
                fgr.Item(0) = SystemGlobals.myCaptions.ReadCaption(141)

                Dim intCol As Integer

                ' Add a checkbox column
                .Cols(0).Name = "Select"
                .Cols(0).DataType = GetType(Boolean)

                ' Write field headings into the grid
                For intCol = 0 To dr.FieldCount - 1
                    With .Cols(intCol + 1)
                        fgr.Item(intCol + 1) = SystemGlobals.myCaptions.ReadDBCaption(dr.GetName(intCol))
                        .Name = dr.GetName(intCol)
                        ' Hide any ID fields
                        If Mid(dr.GetName(intCol), Len(dr.GetName(intCol)) - 1, 2) = "ID" Then
                            .Visible = False
                        End If
                    End With
                Next

                ' Row 0 holds the captions and is fixed, so data rows start at index 1.
                ' btnTrace_Click and btnSelect_Click skip index 0 for this reason.
                .Rows.Fixed = 1

                If dr.HasRows Then
                    Do While dr.Read
                        fgr = .Rows.Add()
                        ' Every loaded row starts unticked.
                        fgr.Item(0) = False
                        For intCol = 0 To dr.FieldCount - 1
                            fgr.Item(intCol + 1) = dr.Item(intCol)
                        Next
                    Loop
                End If
                .AutoSizeCols()
            End With

            dr.Close()

        Catch myerror As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(myerror, "frmTracePackCode FillSelectItemsGrid SqlException", eErrorLevel.High)
        Catch myerror As Exception
            SystemGlobals.ErrLog.WriteToErrLog(myerror, "frmTracePackCode FillSelectItemsGrid", eErrorLevel.High)
        Finally
            If Not dr Is Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If
            ' Redraw is restored in Finally so that an error cannot leave the grid frozen.
            flexSelect.Redraw = True
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Only column 0, the checkbox, accepts edits; any other column cancels the edit.
    ''' </summary>
    Private Sub flexSelect_BeforeEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles flexSelect.BeforeEdit
        Select Case e.Col
            Case 0
                e.Cancel = False
            Case Else
                e.Cancel = True
        End Select
    End Sub

#End Region

    Private Sub btnTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrace.Click
        ' ********************************************************************
        '   Description:    get all chosen items and insert into temp table 
        '                   then call PackCode procedure to do the trace

        '   Parameters:     none
        '   Returns:   
        '   Notes:          Procedure is QRY_Trace_PackCode
        ' ********************************************************************
        Try
            blnTraceOK = False
            ' Export is enabled as soon as a trace is attempted, even if nothing turns out to be
            ' selected.
            btnExportTrace.Enabled = True
            ' Clears only this user's earlier selections, so IDs from a previous trace do not mix
            ' into the new one.
            Dim strSQL As String = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
            Dim cmd As New SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
            cmd.Parameters.AddWithValue("@UserID", gUserID)

            ' Delete all from Temp_Selected for current userID
            cmd.ExecuteNonQuery()

            Dim fgr As Row
            For Each fgr In flexSelect.Rows
                If fgr.Index = 0 Then 'must be the header row

                ElseIf fgr.Item(0) = True Then
                    'Add each item into the temp table
                    Dim col As New clsColumnList("TEMP_Selected")
                    ' Each ticked row appends one TEMP_Selected record pairing the user ID with
                    ' that row's hidden ProductionLineID.
                    col.AddFieldValue("UserID", CInt(gUserID))
                    col.AddFieldValue("SelectedID", fgr.Item("ProductionLineID"))
                    ' A result above 0 is taken as a successful insert. One success among the
                    ' ticked rows is enough to set blnTraceOK.
                    If col.ExecuteAppend(SystemGlobals.PMdb.cnn, "SelectedID") > 0 Then
                        'Process has got at least one row to base trace on
                        blnTraceOK = True
                    End If
                End If
            Next

            ' Run procedure to select the item
            cmd = New SqlCommand
            With cmd
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Trace_PackCode"
                If .CommandTimeout < 240 Then .CommandTimeout = 240
                ' The procedure finds the selection through this user ID, the same key the rows
                ' were appended under. It runs even when no row was ticked.
                .Parameters.Add(New SqlParameter("@UserID", CInt(gUserID)))
            End With

            cmd.ExecuteNonQuery()


            ' CLEAR THE GRIDS
            Dim tpg As TabPage
            Dim ctl As Control
            ' Resetting Rows.Count to 0 on every grid except the items grid is what makes
            ' FillTraceGrid query again on the next tab visit.
            For Each tpg In tbcTrace.TabPages
                If tpg Is tpgItems Then
                    'don't do this grid
                Else
                    For Each ctl In tpg.Controls
                        If TypeOf ctl Is C1FlexGrid Then
                            With CType(ctl, C1FlexGrid)
                                .Clear()
                                .Cols.Count = 0
                                .Rows.Count = 0
                            End With
                        End If
                    Next
                End If
            Next

            If blnTraceOK Then
                ' Changing SelectedIndex raises SelectedIndexChanged, which fills the grid of that
                ' first trace tab.
                tbcTrace.SelectedIndex = 1 ' move on to the first trace tab
            Else
                ' Shown when nothing was appended, so the trace tabs stay empty.
                MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0024"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch myerror As Exception
            SystemGlobals.ErrLog.WriteToErrLog(myerror, "frmTracePackCode btnTrace_Click", eErrorLevel.High)
        End Try
    End Sub

#Region "Tabs and Buttons"

    ''' <summary>
    ''' Matches on the tab's Name. Tabs without a case, such as the items tab, load nothing. The
    ''' event also fires when code sets SelectedIndex or SelectedTab, which is how a trace run and
    ''' export trigger fills.
    ''' </summary>
    Private Sub tbcTrace_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbcTrace.SelectedIndexChanged
        Select Case tbcTrace.SelectedTab.Name

            Case "tpgAllocation"
                Call FillTraceGrid(flexHarvestAllocation, "QRY_Trace_PackCode_Allocation")

            Case "tpgFieldDetails"
                Call FillTraceGrid(flexFieldDetails, "QRY_Trace_PackCode_FieldDetails")

            Case "tpgFieldHistory"
                Call FillTraceGrid(flexFieldHistory, "QRY_Trace_PackCode_Applications")

            Case "tpgIntake"
                Call FillTraceGrid(flexIntake, "QRY_Trace_PackCode_Intake")

            Case "tpgQA"
                Call FillTraceGrid(flexQAActions, "QRY_Trace_PackCode_QAActions")

            Case "tpgAdjustments"
                Call FillTraceGrid(flexAdjustments, "QRY_Trace_PackCode_Adjustments")

            Case "tpgProductionIn"
                Call FillTraceGrid(flexProductionIn, "QRY_Trace_PackCode_ProductionIn")

            Case "tpgProductionOut"
                Call FillTraceGrid(flexProductionOut, "QRY_Trace_PackCode_ProductionOut")

            Case "tpgDispatch"
                Call FillTraceGrid(flexDispatch, "QRY_Trace_PackCode_Dispatch")

        End Select
    End Sub

    ''' <summary>
    ''' Shared by both buttons, and the button is told apart by the late-bound sender.name. Any
    ''' sender other than btnSelectAll clears the ticks, and the caption row at index 0 is skipped.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click, btnClearAll.Click
        Dim fgr As Row
        For Each fgr In flexSelect.Rows
            If fgr.Index > 0 Then
                Select Case sender.name
                    Case "btnSelectAll"
                        fgr.Item("Select") = True
                    Case Else
                        fgr.Item("Select") = False
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads a trace grid at most once per trace. It returns early when no trace succeeded, or when
    ''' the grid still holds rows from an earlier visit. Only grids emptied by btnTrace_Click or
    ''' btnGetData_Click are queried again.
    ''' </summary>
    Private Sub FillTraceGrid(ByVal flex As C1FlexGrid, ByVal pCommand As String)
        Dim dr As SqlDataReader = Nothing

        Try
            Hourglass(True)
            ' FormatGrid runs before the early exits, so it is applied on every visit, even when
            ' no query follows.
            FormatGrid(flex, False, False, True)

            If Not blnTraceOK Then Exit Sub
            If flex.Rows.Count > 0 Then Exit Sub

            Dim cmd As New SqlCommand
            With cmd

                If .CommandTimeout < 240 Then .CommandTimeout = 240
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = pCommand
                ' Each trace procedure reads the current selection through the user's
                ' TEMP_Selected rows.
                .Parameters.AddWithValue("@UserID", CInt(gUserID))
            End With


            dr = cmd.ExecuteReader

            With flex
                .Redraw = False
                ' Unlike the select grid, there is no checkbox column, so fields map one-to-one
                ' onto grid columns.
                .Cols.Count = dr.FieldCount

                ' Add a row for column captions
                Dim fgr As Row = .Rows.Add

                Dim intCol As Integer

                ' Write field headings into the grid
                For intCol = 0 To dr.FieldCount - 1
                    fgr.Item(intCol) = SystemGlobals.myCaptions.ReadDBCaption(dr.GetName(intCol))
                Next

                .Rows.Fixed = 1

                If dr.HasRows Then
                    Do While dr.Read
                        fgr = .Rows.Add()

                        For intCol = 0 To dr.FieldCount - 1
                            'If the first row the check the datatype
                            If fgr.Index = 1 Then
                                If dr.Item(intCol).GetType Is GetType(Date) Then
                                    .Cols(intCol).DataType = GetType(Date)
                                    .Cols(intCol).Format = DateTimeFormat()
                                End If
                            End If
                            fgr.Item(intCol) = dr.Item(intCol)
                        Next
                    Loop
                End If
                ' Auto-sizes every cell, caption row included, with a margin of 2 and the SameSize
                ' flag.
                .AutoSizeCols(0, 0, .Rows.Count - 1, .Cols.Count - 1, 2, AutoSizeFlags.SameSize)
            End With

            dr.Close()

        Catch myerror As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(myerror, "frmTracePackCode FillTraceGrid SqlException", eErrorLevel.Med)
        Catch myerror As Exception
            SystemGlobals.ErrLog.WriteToErrLog(myerror, "frmTracePackCode FillTraceGrid", eErrorLevel.High)
        Finally
            If Not dr Is Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If
            flex.Redraw = True
            Hourglass(False)
        End Try
    End Sub


    ''' <summary>
    ''' Starts a new lookup. It turns export off, empties every trace grid and returns to the first
    ''' tab. It then reloads the select grid, which also resets blnTraceOK.
    ''' </summary>
    Private Sub btnGetData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetData.Click
        btnExportTrace.Enabled = False
        'CLEAR THE GRIDS
        Dim tpg As TabPage
        Dim ctl As Control
        For Each tpg In tbcTrace.TabPages
            If tpg Is tpgItems Then
                'don't do this grid
            Else
                For Each ctl In tpg.Controls
                    If TypeOf ctl Is C1FlexGrid Then
                        With CType(ctl, C1FlexGrid)
                            .Clear()
                            .Cols.Count = 0
                            .Rows.Count = 0
                        End With
                    End If
                Next
            End If
        Next

        ' The items tab has no case in tbcTrace_SelectedIndexChanged, so this selection loads no
        ' trace data.
        tbcTrace.SelectedIndex = 0 ' Reset to first tab
        FillSelectItemsGrid()


    End Sub
#End Region

    ''' <summary>
    ''' The pack code box and stock code combo turn yellow while they have focus; ctrl_LostFocus
    ''' restores the window colour.
    ''' </summary>
    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPackCode.GotFocus, cboStockCode.GotFocus
        Dim ctrl As Control
        ctrl = CType(sender, Control)
        ctrl.BackColor = Color.Yellow
    End Sub

    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPackCode.LostFocus, cboStockCode.LostFocus
        Dim ctrl As Control
        ctrl = CType(sender, Control)
        ctrl.BackColor = SystemColors.Window
    End Sub

    Private Sub btnGetData_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetData.EnabledChanged

    End Sub

    Private Sub btnExportTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportTrace.Click
        Try
            Dim dlg As New SaveFileDialog
            Dim strFilename As String = ""

            With dlg
                .DefaultExt = ".xls"
                If rdoPackCode.Checked Then
                    ' Slashes are replaced with dashes because "/" cannot appear in a file name.
                    .FileName = Me.Text & " " & "(" & Replace(txtPackCode.Text, "/", "-") & ")"
                Else
                    ' The date text comes from CStr, so its format follows the current culture;
                    ' any slashes in it are replaced as well.
                    .FileName = Me.Text & " " & "(" & Replace(CStr(dtpDUDate.Value) & "_" & cboStockCode.Text, "/", "-") & ")"
                End If

                .Filter = "Excel workbook|*.xls"
                .FilterIndex = 1

                If .ShowDialog() = DialogResult.OK Then
                    strFilename = .FileName
                End If
            End With

            ' Cancelling the dialog leaves strFilename empty, so nothing is saved.
            If strFilename = "" Then Exit Sub

            Dim tpg As TabPage
            Dim ctl As Control
            For Each tpg In tbcTrace.TabPages
                ' Selecting each tab in turn raises SelectedIndexChanged, which fills any trace
                ' grid not yet viewed before it is saved.
                tbcTrace.SelectedTab = tpg

                For Each ctl In tpg.Controls
                    If TypeOf ctl Is C1FlexGrid Then
                        With CType(ctl, C1FlexGrid)
                            ' Every grid is written to the same file name with its tab text as the
                            ' sheet name, including the fixed caption row and the displayed
                            ' formatting.
                            .SaveExcel(strFilename, tpg.Text, FileFlags.IncludeFixedCells Or FileFlags.AsDisplayed)
                        End With
                    End If
                Next
            Next
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmTraceBarcode btnExportTrace_Click", eErrorLevel.Med)
        End Try
    End Sub

    ''' <summary>
    ''' Both radio buttons share this handler. Only rdoPackCode is tested, so either event gives the
    ''' same layout, matching the mode test in FillSelectItemsGrid.
    ''' </summary>
    Private Sub rdoPackCode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoPackCode.CheckedChanged, rdoProduct_DUdate.CheckedChanged
        If rdoPackCode.Checked Then
            lblPackCode.Visible = True
            txtPackCode.Visible = True
            lblDUDate.Visible = False
            dtpDUDate.Visible = False
            lblStockCode.Visible = False
            cboStockCode.Visible = False
        Else
            lblPackCode.Visible = False
            txtPackCode.Visible = False
            lblDUDate.Visible = True
            dtpDUDate.Visible = True
            lblStockCode.Visible = True
            cboStockCode.Visible = True
        End If
    End Sub
End Class

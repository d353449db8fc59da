' Shows collected question responses for the assessment type chosen in a combo and a date range,
' in a read-only grid. Load sets up the font, grid, combo and default dates while a loading flag
' blocks refreshes, then clears the flag and fills the grid once. After that, each change to the
' combo or either date picker, and the refresh button, calls FillGrid. FillGrid rebuilds the grid
' from a command supplied by the lookup object. InitializeRow then colours rows from the flag ID
' columns that FillGrid hides.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors

Public Class frmViewResponseDetail

    'form for viewing collected question responses

#Region "Class level declarations"

    ''' <summary>
    ''' Starts True so the ValueChanged events raised while Load sets the combo and dates do not
    ''' each run a query; FillGrid exits while this is set.
    ''' </summary>
    Private blnLoading As Boolean = True

    Private Lookup As New clsDataLookup
    Private myConfig As New clsConfig


#End Region

#Region "Form events"


    Private Sub frmViewResponseDetail_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        SystemGlobals.myForms.Remove(Me, False)

    End Sub

    Private Sub frmViewResponseDetail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'perform one time actions when form loads

        Try

            blnLoading = True
            
            ' The font size comes from settings and goes through CSng, so a non-numeric setting
            ' throws and is logged by the Catch below.
            Dim fntView As New Font("Verdana", CSng(SystemGlobals.QMSSettings("FontSize")))
            cboView.Font = fntView

            'format the grid
            WinGridSettings.FormatWinGrid(gridResponses, False, False)

            'fill lookup combo
            SystemGlobals.FillUltraComboCmd(cboView, Lookup.GetAssessmentTypeReportingCommand, "", Nothing)

            'default dates
            dtpFrom.Value = Date.Today.AddDays(-myConfig.GetSetting(clsConfig.eOptionID.ReportPreviousDays))
            dtpTo.Value = Date.Today

        Catch ex As Exception

            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmViewResponseDetail_Load", eErrorLevel.Medium, "", False, 0)

        Finally

            ' Done in Finally so the flag is cleared and the grid filled even if a setup step
            ' threw; an empty combo value then goes through NullToZero before CInt.
            blnLoading = False
            FillGrid()

        End Try

    End Sub

    Private Sub tbtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnClose.Click

        Me.Close()

    End Sub

#End Region

#Region "Object events"

    Private Sub cboView_ItemNotInList(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.ValidationErrorEventArgs) Handles cboView.ItemNotInList

        ' With empty text, focus may leave the combo instead of being held on an invalid entry.
        If e.InvalidText = Nothing Then e.RetainFocus = False

    End Sub

    Private Sub cboView_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboView.ValueChanged

        FillGrid()

    End Sub

#End Region

#Region "Private methods"

    Private Sub FillGrid()

        If blnLoading = True Then Exit Sub

        Try

            SystemGlobals.Hourglass(True)

            'used to reset grid
            gridResponses.DataSource = Nothing

            ' The end date goes through EndOfDate so rows on the last selected day are not cut off
            ' at midnight, while the start date is passed as the picker holds it.
            Dim oCmd As SqlCommand = Lookup.GetResponseDetailCommand(CInt(SystemGlobals.NullToZero(cboView.Value)), _
                                                                     dtpFrom.Value, _
                                                                     LocalizationFunctions.EndOfDate(dtpTo.Value))
            ' The grid was already cleared above, so an early exit leaves it empty; Finally still
            ' restores the cursor.
            If oCmd Is Nothing Then Exit Sub

            'get the data into a datatable
            Dim dt As DataTable = DataFunctions.OpenDataTable(oCmd)

            WinGridSettings.FillGridFromTable(gridResponses, dt)

            ' The flag ID columns are hidden but kept, because InitializeRow reads them. Every
            ' column is disabled, so the grid is view-only.
            Dim band As UltraGridBand = gridResponses.DisplayLayout.Bands(0)
            For idx As Integer = 0 To band.Columns.Count - 1
                Select Case band.Columns(idx).Key
                    Case "Actual_QAFlagID", "Question_QAFlagID"
                        band.Columns(idx).Hidden = True
                    Case "EndDate"
                        band.Columns(idx).Format = LocalizationFunctions.DateTimeFormat
                End Select
                band.Columns(idx).CellActivation = Activation.Disabled
            Next

            ' Sizes columns from the visible rows only, not the whole data set.
            gridResponses.DisplayLayout.PerformAutoResizeColumns(False, PerformAutoSizeType.VisibleRows)

        Catch ex As Exception

            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmViewResponseDetail FillGrid", eErrorLevel.Medium, "", False, 0)

        Finally

            SystemGlobals.Hourglass(False)

        End Try

    End Sub

#End Region

    Private Sub tbtnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnRefresh.Click

        FillGrid()

    End Sub

    ''' <summary>
    ''' Both pickers share this handler, so changing either date requeries at once.
    ''' </summary>
    Private Sub dtp_ValueChanged(sender As Object, e As System.EventArgs) Handles dtpFrom.ValueChanged, dtpTo.ValueChanged

        FillGrid()

    End Sub

    Private Sub gridResponses_InitializeRow(sender As Object, e As InitializeRowEventArgs) Handles gridResponses.InitializeRow

        Try

            Dim row As UltraGridRow = e.Row

            ' The question's flag colours the whole row, and the two unacceptable flags also
            ' switch the text to white.
            If SystemGlobals.IsNull(row.Cells("Question_QAFlagID").Value) = False Then
                row.Appearance.BackColor = SystemGlobals.QAFlagColour(CInt(row.Cells("Question_QAFlagID").Value))
                Select Case row.Cells("Question_QAFlagID").Value
                    Case SystemGlobals.eQAFlag.UnacceptableMinor, SystemGlobals.eQAFlag.UnacceptableMajor
                        row.Appearance.ForeColor = Color.White
                End Select
            End If

            ' The actual flag colours only the Overall_QAFlag cell, leaving the row colour from
            ' the question flag.
            If SystemGlobals.IsNull(row.Cells("Actual_QAFlagID").Value) = False Then
                row.Cells("Overall_QAFlag").Appearance.BackColor = SystemGlobals.QAFlagColour(CInt(row.Cells("Actual_QAFlagID").Value))
                Select Case row.Cells("Actual_QAFlagID").Value
                    Case SystemGlobals.eQAFlag.UnacceptableMinor, SystemGlobals.eQAFlag.UnacceptableMajor
                        row.Cells("Overall_QAFlag").Appearance.ForeColor = Color.White
                End Select
            End If

        Catch ex As Exception

            ' Logged at Low level, so a missing column or bad value only leaves that row
            ' uncoloured.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmViewResponseDetail gridResponses_InitializeRow", eErrorLevel.Low, "", False, 0)

        End Try

    End Sub

End Class

' Records and edits harvest assessments for one field crop, and keeps its earlier assessments
' visible in a grid. The user picks a supplier, then a field, then a crop, and each combo's
' handler fills the next one. Selecting a crop loads its area, row width, dates and seed rate,
' refills the history grid, and binds the latest current assessment into the controls of
' grpAssessment. Each of those controls maps to a database column through its Tag, and saving
' reads the same Tag mapping to insert or update PM_FieldHarvestAssessment. The flags blnBinding,
' blnDateChange and blnYieldChanged stop the linked date and yield handlers from firing each other
' in loops while values are written in code.
Option Explicit On 

Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals

Public Class frmHarvestAssessment

#Region " Declarations "

    ''' <summary>
    ''' The caller sets this before showing the form. A value above zero opens the form in edit
    ''' mode: Load calls LoadAssessmentToEdit, Close returns Cancel, and a successful save returns
    ''' OK and closes the form.
    ''' </summary>
    Public LoadAssessmentID As Integer
    ''' <summary>
    ''' The ID of the assessment bound to grpAssessment, where 0 means a new entry. SaveAssessment
    ''' uses it to choose between insert and update, ValidateData uses it to choose the Add or
    ''' Modify permission, and tbtnDelete_Click acts only when it is above zero.
    ''' </summary>
    Private AssessmentID As Integer = 0
    ''' <summary>
    ''' Set by each date handler while it writes the other date controls, so that their ValueChanged
    ''' handlers return at once instead of recalculating again.
    ''' </summary>
    Private blnDateChange As Boolean = False
    ''' <summary>
    ''' Stays true while BindAssessment or LoadAssessmentToEdit fills controls from stored data.
    ''' While it is set, the yield handlers do not recalculate and cboStockCode's handler does not
    ''' look up a new yield.
    ''' </summary>
    Private blnBinding As Boolean = False
    ''' <summary>
    ''' Set while one of the estimated-yield, total-yield or target-cut handlers writes another
    ''' yield field, so those handlers do not recompute each other without end.
    ''' </summary>
    Private blnYieldChanged As Boolean = False
    ''' <summary>
    ''' The estimated yield scaled up to a 100% target cut, which numTargetCut_ValueChanged scales
    ''' back down. Example: an estimate of 30 at a cut of 60 gives 30 * (100 / 60) = 50.
    ''' </summary>
    Private sngMaxYield As Single = 0

    Private CroppingGUID As Guid                        ' The unique ID for the crop that we are currently working on
    Private sngCropArea As Single                       ' The area of the crop
    ''' <summary>
    ''' Set to 2 when the crop record has a null or zero row width, so the unit 24 formulas never
    ''' divide by zero.
    ''' </summary>
    Private sngRowWidth As Single                       ' The width between rows in metres
    ''' <summary>
    ''' Date's default (Nothing) means there is no date, and ValidateData then skips the start-date
    ''' check.
    ''' </summary>
    Private dteSafeHarvest As Date                      ' The estimated safe harvest date
    ''' <summary>
    ''' Filters cboStockCode to the stock codes for this crop code.
    ''' </summary>
    Private intCropCode As Integer                      ' The stock crop code for the dameg crop (used to check crop codes)
    Private intDefStockCode As Integer                  ' The default stock code, based on the crop code.
    ''' <summary>
    ''' A value of 0 or less counts as no seed rate. When the yield unit is 26, this rate becomes
    ''' the fallback yield.
    ''' </summary>
    Private sngSeedRate As Single   ' The standard seed rate for the crop type

#End Region


#Region " Form Load"

    ''' <summary>
    ''' The three QA score styles are named by QAScoreText, so FillPreviousGrid can apply them by
    ''' the same text it writes into QAScore cells. The combos are filled before
    ''' LoadAssessmentToEdit tries to select items in them.
    ''' </summary>
    Private Sub frmHarvestAssessment_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call AppGlobals.InitialiseModule()
            Call GridFunctions.FormatGrid(flexPrevious, False, False, True)
            Dim i As Integer
            Dim tStyle As C1.Win.C1FlexGrid.CellStyle
            ' The style names must match exactly the text that FillPreviousGrid writes for scores
            ' 1 to 3.
            For i = 1 To 3
                tStyle = flexPrevious.Styles.Add(SystemFunctions.QAScoreText(i), "Normal")
                tStyle.BackColor = SystemFunctions.QAScoreColour(i)
            Next
            ' FillPreviousGrid applies this grey style to rows whose IsCurrent is False.
            tStyle = flexPrevious.Styles.Add("Inactive", "Normal")
            tStyle.ForeColor = Color.Gray

            Call FillCombos()
            Call SystemFunctions.FillSupplierCombo(cboSupplier, False, 1)

            ' Set permitted options for toolbar buttons
            tbtnDelete.Enabled = UserGlobals.blnScreenDelete
            tbtnNew.Enabled = UserGlobals.blnScreenAdd

            ' Edit mode only. In new-entry mode the user starts from an empty supplier selection.
            If LoadAssessmentID > 0 Then
                Call LoadAssessmentToEdit()
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment_Load", eErrorLevel.ErrorMessage, "", False)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the supplier, field, cropping and harvest date of LoadAssessmentID and selects them
    ''' through the combo cascade, then locks each combo. When the stored assessment is no longer
    ''' current, the user is told so, and the latest current assessment for the crop is bound
    ''' instead, or a blank one when none exists.
    ''' </summary>
    Private Sub LoadAssessmentToEdit()
        Try
            ' The combo selections below start handlers that bind data, and this flag keeps the
            ' yield recalculation quiet during them.
            blnBinding = True
            Dim intSupplierID As Integer
            Dim intFieldID As Integer
            Dim intCroppingID As Integer
            Dim dteHarvest As Date
            Dim blnCurrent As Boolean

            FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
            StartPosition = FormStartPosition.CenterParent

            Dim strSQL As String = "SELECT VW_CW_FarmInfo.SupplierID, VW_CW_Field.PMFieldID, VW_CW_FieldCropping.PMFieldCroppingID " _
            & ",dbo.VW_CW_FieldCropping.HarvestDate FROM PM_FieldHarvestAssessment INNER JOIN " _
            & "VW_CW_FieldCropping ON PM_FieldHarvestAssessment.PMFieldCroppingGUID = VW_CW_FieldCropping.PMFieldCroppingGUID INNER JOIN " _
            & "VW_CW_Field ON VW_CW_FieldCropping.PMFieldID = VW_CW_Field.PMFieldID INNER JOIN " _
            & "VW_CW_FarmInfo ON VW_CW_Field.PMFarmerID = VW_CW_FarmInfo.PMFarmerID " _
            & "WHERE (PM_FieldHarvestAssessment.HarvestAssessmentID = @HarvestAssessmentID)"
            Dim cmd As New Data.SqlClient.SqlCommand(strSQL, PMdb.cnn)
            cmd.Parameters.AddWithValue("@HarvestAssessmentID", LoadAssessmentID)
            Dim rdr As Data.SqlClient.SqlDataReader = cmd.ExecuteReader
            Try
                ' When no row matches, the locals keep their defaults: zero IDs and Date's minimum
                ' value. A minimum date makes the Previous radio get chosen below.
                If rdr.Read Then
                    intSupplierID = rdr("SupplierID")
                    intFieldID = rdr("PMFieldID")
                    intCroppingID = rdr("PMFieldCroppingID")
                    dteHarvest = rdr("HarvestDate")
                End If
            Finally
                If Not rdr.IsClosed Then rdr.Close()
            End Try

            ' Order matters here. Selecting the supplier fills cboField, and selecting the field
            ' fills cboCrop. Setting the radio then refills cboCrop through rdo_CheckedChanged,
            ' and only after that is the crop selected.
            Call SystemFunctions.SelectComboItem(cboSupplier, intSupplierID, True)
            cboSupplier.Enabled = False
            Call SystemFunctions.SelectComboItem(cboField, intFieldID, True)
            cboField.Enabled = False

            ' A harvest date later than 24 hours before now counts as current. Example: at 10:00
            ' today, a harvest at 12:00 yesterday is later than 10:00 yesterday, so it is current.
            If dteHarvest > DateAdd(DateInterval.Day, -1, Now) Then
                rdoCurrent.Checked = True
            Else
                rdoPrevious.Checked = True
            End If
            ' Selecting the crop runs cboCrop_SelectedIndexChanged, which fills the grid and crop
            ' details and binds the latest current assessment. The code below then binds the
            ' chosen assessment in its place.
            Call SystemFunctions.SelectComboItem(cboCrop, intCroppingID, True)
            cboCrop.Enabled = False

            strSQL = "SELECT IsCurrent FROM PM_FieldHarvestAssessment WHERE (HarvestAssessmentID = @HarvestAssessmentID)"

            cmd = New Data.SqlClient.SqlCommand(strSQL, PMdb.cnn)
            cmd.Parameters.AddWithValue("@HarvestAssessmentID", LoadAssessmentID)
            blnCurrent = cmd.ExecuteScalar
            ' A current assessment is bound directly. A superseded one is replaced by the highest
            ' current ID for the crop.
            If blnCurrent Then
                Call BindAssessment(LoadAssessmentID)
            Else
                MessageBox.Show(myCaptions.ReadCaption("MSG_0121"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' DLookup returns text. IsNumeric covers the case where the crop has no current
                ' assessment.
                Dim strResult As String = PMdb.DLookup("MAX(HarvestAssessmentID)", "VW_FieldHarvestAssessmentDetails", "(PMFieldCroppingID = " & cboCrop.ID & ") AND (IsCurrent = 1)")
                If IsNumeric(strResult) Then
                    Call BindAssessment(CInt(strResult))
                Else
                    Call BindAssessment(0)
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment LoadAssessmentToEdit", eErrorLevel.ErrorMessage, "", False)
        Finally
            blnBinding = False
        End Try
    End Sub

    ''' <summary>
    ''' Quality items are added in the order RefDam, NonRefDam, NonDam, and each item carries its
    ''' eQAScore value as the item ID and its score colour. The week combo uses IDs 1 to 53, and the
    ''' yield-unit list comes from APP_Unit rows with UnitType 6.
    ''' </summary>
    Private Sub FillCombos()
        Try
            With cboQuality
                .Items.Clear()
                Dim Item As New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption("Q_03"), "", "", "", SystemFunctions.eQAScore.RefDam)
                Item.ForeColor = SystemFunctions.QAScoreColour(SystemFunctions.eQAScore.RefDam)
                .Items.Add(Item)
                Item = New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption("Q_02"), "", "", "", SystemFunctions.eQAScore.NonRefDam)
                Item.ForeColor = SystemFunctions.QAScoreColour(SystemFunctions.eQAScore.NonRefDam)
                .Items.Add(Item)
                Item = New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption("Q_01"), "", "", "", SystemFunctions.eQAScore.NonDam)
                Item.ForeColor = SystemFunctions.QAScoreColour(SystemFunctions.eQAScore.NonDam)
                .Items.Add(Item)
            End With
            Dim i As Integer
            For i = 1 To 53       ' Weeks
                ' Each week item's ID is its number, so SelectComboItem can select the value
                ' returned by GetWeekNo.
                cboHarvestWeek.Items.Add(New RentaRio.FlatComboBoxItem(i.ToString, "", "", "", i))
            Next

            Dim strSql As String = "SELECT UnitID, UnitName FROM APP_Unit WHERE (UnitType = 6) ORDER BY UnitName"
            SystemFunctions.FillComboSQL(cboYieldUnit, strSql, False, 0)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment FillCombos", eErrorLevel.Critical, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Paints the focused data-entry control yellow. ctrl_LostFocus puts back the standard window
    ''' colour.
    ''' </summary>
    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles numTargetCut.GotFocus, txtComments.GotFocus, txtEstYield.GotFocus, txtTotalYield.GotFocus, cboSupplier.GotFocus, cboField.GotFocus, cboCrop.GotFocus, cboHarvestWeek.GotFocus, cboStockCode.GotFocus, cboQuality.GotFocus, numDuration.GotFocus, cboYieldUnit.GotFocus
        Dim ctrl As Control = CType(sender, Control)
        ctrl.BackColor = Color.Yellow
    End Sub

    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles numTargetCut.LostFocus, txtComments.LostFocus, txtEstYield.LostFocus, txtTotalYield.LostFocus, cboSupplier.LostFocus, cboField.LostFocus, cboCrop.LostFocus, cboHarvestWeek.LostFocus, cboStockCode.LostFocus, cboQuality.LostFocus, numDuration.LostFocus, cboYieldUnit.LostFocus
        Dim ctrl As Control = CType(sender, Control)
        ctrl.BackColor = SystemColors.Window
    End Sub

#End Region

#Region " Combo Selection "

    ''' <summary>
    ''' Clears both dependent combos first, so a field or crop from the previous supplier can never
    ''' stay selected. Then loads this supplier's fields by name.
    ''' </summary>
    Private Sub cboSupplier_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSupplier.SelectedIndexChanged
        Try
            SystemFunctions.ClearCombo(cboField, True)
            SystemFunctions.ClearCombo(cboCrop, True)
            If cboSupplier.SelectedIndex <> -1 Then
                Dim strSQL As String = "SELECT VW_CW_Field.PMFieldID, VW_CW_Field.FieldName FROM VW_CW_FarmInfo INNER JOIN " _
                & "VW_CW_Field ON VW_CW_FarmInfo.PMFarmerID = VW_CW_Field.PMFarmerID " _
                & "WHERE (VW_CW_FarmInfo.SupplierID = @SupplierID) " _
                & "ORDER BY VW_CW_Field.FieldName"

                Dim cmd As New SqlClient.SqlCommand(strSQL, PMdb.cnn)
                cmd.Parameters.AddWithValue("@SupplierID", cboSupplier.ID)
                SystemFunctions.FillComboCmd(cboField, cmd, False, 0)

            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment cboSupplier_SelectedIndexChanged", eErrorLevel.Critical, "", False)
        Finally
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

   
    ''' <summary>
    ''' Reloads the crops for the field. Current mode lists crops with a harvest date after 24 hours
    ''' ago and allows editing. Previous mode lists crops harvested before tomorrow and disables
    ''' grpAssessment. Crops with a null harvest date appear in both lists.
    ''' </summary>
    Private Sub cboField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField.SelectedIndexChanged
        Try
            SystemFunctions.ClearCombo(cboCrop, True)
            If cboField.SelectedIndex <> -1 Then

                Dim strSql As String
                If rdoCurrent.Checked Then
                    strSql = "SELECT PMFieldCroppingID, CropDisplayText FROM VW_CW_FieldCropping WHERE (PMFieldID = @PMFieldID) AND (HarvestDate > DATEADD(day, - 1, GETDATE()) OR HarvestDate IS NULL) ORDER BY CropDisplayText"
                    grpAssessment.Enabled = True
                Else
                    strSql = "SELECT PMFieldCroppingID, CropDisplayText FROM VW_CW_FieldCropping WHERE (PMFieldID = @PMFieldID) AND (HarvestDate < DATEADD(day, + 1, GETDATE()) OR HarvestDate IS NULL) ORDER BY CropDisplayText"
                    grpAssessment.Enabled = False
                End If

                Dim cmd As New SqlClient.SqlCommand(strSql, PMdb.cnn)
                cmd.Parameters.AddWithValue("@PMFieldID", cboField.ID)
                SystemFunctions.FillComboCmd(cboCrop, cmd, False, 0)
                ' A single crop is selected automatically, and that runs the crop handler at once.
                If cboCrop.Items.Count = 1 Then cboCrop.SelectedIndex = 0
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment cboField_SelectedIndexChanged", eErrorLevel.Critical, "", False)
        Finally
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds flexPrevious from QRY_FieldHarvestAssessment for the selected crop. Columns and
    ''' their names come from the reader's schema, and the one fixed header row holds the database
    ''' captions. When more than one current assessment exists, a total row filled from
    ''' QRY_FieldHarvestAssessmentTotals is added above the data.
    ''' </summary>
    Private Sub FillPreviousGrid()
        flexPrevious.Rows.Count = 0
        Dim rdr As SqlClient.SqlDataReader = Nothing
        Try
            SystemFunctions.Hourglass(True)
            Dim cmd As New SqlClient.SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_FieldHarvestAssessment"
                .Parameters.AddWithValue("@PMFieldCroppingID", cboCrop.ID)
            End With
            rdr = cmd.ExecuteReader
            With flexPrevious
                Dim i As Integer
                Dim r As Integer
                Dim c As Integer
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = 0
                ' Column count and order follow the procedure's result set exactly, so the
                ' procedure must return HarvestAssessmentID, Updated and IsCurrent, which are used
                ' by name below.
                .Cols.Count = rdr.FieldCount
                Dim rw As C1.Win.C1FlexGrid.Row
                rw = .Rows.Add
                r = 0
                c = 0
                For i = 0 To rdr.FieldCount - 1
                    .Cols(i).Name = rdr.GetName(i)
                    rw(i) = myCaptions.ReadDBCaption(rdr.GetName(i))
                    ' QAScore keeps no data type because its cells hold caption text, not the
                    ' stored number.
                    If rdr.GetName(i) <> "QAScore" Then
                        .Cols(i).DataType = rdr.GetFieldType(i)
                    End If
                Next
                .Cols("HarvestAssessmentID").Visible = False
                .Cols("Updated").Format = LocalizationFunctions.DateTimeFormat()
                .Rows.Fixed = 1
                Dim intCount As Integer = 0
                If rdr.HasRows Then
                    Do While rdr.Read
                        rw = .Rows.Add
                        For i = 0 To rdr.FieldCount - 1
                            If rdr.GetName(i) = "QAScore" Then
                                ' The score becomes its caption text and takes the style
                                ' registered under that text in the Load event.
                                rw(i) = SystemFunctions.QAScoreText(CInt(rdr(i)))
                                .SetCellStyle(rw.Index, i, SystemFunctions.QAScoreText(CInt(rdr(i))))
                            Else
                                rw(i) = rdr(i)
                            End If
                        Next
                        If rdr("IsCurrent") = False Then
                            rw.Style = .Styles("Inactive")
                        Else
                            intCount += 1
                        End If
                    Loop
                End If
                rdr.Close()
                ' The total row appears only when at least two current rows exist. Example:
                ' current cuts of 60 and 40 give a total row, and a single current row gives none.
                If intCount > 1 Then
                    .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
                    .Tree.Column = 1
                    .SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.AboveData
                    ' With a grouping column of -1, Subtotal adds one grand-total row. Because it
                    ' is placed above the data under one fixed row, that row is row 1.
                    .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, 0, myCaptions.ReadCaption(CStr(31)))
                    ' Reuses the same command and its @PMFieldCroppingID parameter. Each total is
                    ' written into row 1 under the grid column with the same name, so every column
                    ' the totals procedure returns must also exist in the main result.
                    cmd.CommandText = "QRY_FieldHarvestAssessmentTotals"
                    rdr = cmd.ExecuteReader
                    If rdr.Read Then
                        For i = 0 To rdr.FieldCount - 1
                            .Item(1, rdr.GetName(i)) = rdr(i)
                        Next
                    End If
                    rdr.Close()
                End If
                .AutoSizeCols()
            End With

        Catch ex As Data.SqlClient.SqlException
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment FillPreviousGrid SqlException", eErrorLevel.ErrorMessage, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment FillPreviousGrid", eErrorLevel.Critical, "", False)
        Finally
            ' Closes the reader when an exception has skipped the normal Close calls.
            If rdr IsNot Nothing Then
                If Not rdr.IsClosed Then rdr.Close()
            End If
            flexPrevious.Redraw = True
            SystemFunctions.Hourglass(False)
        End Try
    End Sub


    ''' <summary>
    ''' Refreshes the history grid first, then reads the crop's details, fills the stock-code and
    ''' growth-stage combos, and finally binds the latest current assessment. When the crop cannot
    ''' be found, every crop field is reset, so ValidateData will reject a save.
    ''' </summary>
    Private Sub cboCrop_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCrop.SelectedIndexChanged

        Call FillPreviousGrid()

        Try
            ' Get the unique identifier for the crop
            Dim cmd As New SqlClient.SqlCommand("QRY_Get_CW_FieldCropping", PMdb.cnn)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.AddWithValue("@PMFieldCroppingID", cboCrop.ID)
            Dim rdr As SqlClient.SqlDataReader = cmd.ExecuteReader
            If rdr.Read Then
                ' CroppingGUID is the key saved with each assessment and used by the delete
                ' queries.
                CroppingGUID = rdr("PMFieldCroppingGUID")
                sngCropArea = rdr("Area")
                sngRowWidth = SystemFunctions.NullToZero(rdr("RowWidth"), 0)
                If sngRowWidth = 0 Then
                    sngRowWidth = 2
                End If
                If SystemFunctions.IsNull(rdr("ProposedEHD")) Then
                    lbllProposedSafeharvest.Text = myCaptions.ReadCaption(CStr(eCaptionList.Default))
                    dteSafeHarvest = Nothing
                Else
                    dteSafeHarvest = rdr("ProposedEHD")
                    lbllProposedSafeharvest.Text = FormatDateTime(dteSafeHarvest, DateFormat.ShortDate) & " " & FormatDateTime(dteSafeHarvest, DateFormat.ShortTime)
                End If
                ' dteSafeHarvest ends up holding EHD, or Nothing when EHD is null, whatever
                ' ProposedEHD held. ValidateData checks that value.
                If SystemFunctions.IsNull(rdr("EHD")) Then
                    lblSafeHarvest.Text = myCaptions.ReadCaption(CStr(eCaptionList.Default))
                    dteSafeHarvest = Nothing
                Else
                    dteSafeHarvest = rdr("EHD")
                    lblSafeHarvest.Text = FormatDateTime(dteSafeHarvest, DateFormat.ShortDate) & " " & FormatDateTime(dteSafeHarvest, DateFormat.ShortTime)
                End If

                intCropCode = rdr("CropCode")
                intDefStockCode = CInt(SystemFunctions.NullToZero(rdr("DefaultStockCodeID"), 0))
                sngSeedRate = SystemFunctions.NullToZero(rdr("SeedRate"), 0)
                If sngSeedRate <= 0 Then
                    lblSeedRate.Text = myCaptions.ReadCaption(CStr(eCaptionList.Default))
                Else
                    lblSeedRate.Text = FormatNumber(sngSeedRate, 0)
                End If
                ' Closed before the next commands run on the same connection, because that
                ' connection cannot run them while this reader is open.
                rdr.Close()
                Dim strSQL As String = "SELECT StockCodeID, DisplayText FROM VW_StockCodeCrops WHERE (CropCode = @CropCode) ORDER BY DisplayText"
                cmd = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
                cmd.Parameters.AddWithValue("@CropCode", intCropCode)
                ' Preselects the crop's default stock code, which sets off the yield-unit lookup
                ' in cboStockCode_SelectedIndexChanged.
                SystemFunctions.FillComboCmd(cboStockCode, cmd, False, intDefStockCode)
                ' Offers the growth stages already recorded for the stock code of this crop's
                ' first assessment row. A crop with no assessments gets an empty list.
                strSQL = "SELECT DISTINCT GrowthStage FROM PM_FieldHarvestAssessment WHERE (StockCodeID = (SELECT TOP 1 StockCodeID FROM PM_FieldHarvestAssessment WHERE PMFieldCroppingGUID=@PMFieldCroppingGUID)  ) and GrowthStage IS NOT null ORDER BY GrowthStage"
                cmd = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
                cmd.Parameters.AddWithValue("@PMFieldCroppingGUID", CroppingGUID)
                SystemFunctions.FillComboCmd(cboGrowthStage, cmd, False, 0)
                ' Binds the highest-numbered current assessment for the crop, or a blank form when
                ' there is none.
                Dim strResult As String = PMdb.DLookup("MAX(HarvestAssessmentID)", "VW_FieldHarvestAssessmentDetails", "(PMFieldCroppingID = " & cboCrop.ID & ") AND ( IsCurrent = 1)")
                If IsNumeric(strResult) Then
                    Call BindAssessment(CInt(strResult))
                Else
                    Call BindAssessment(0)
                End If
            Else
                rdr.Close()

                ' Clears the crop state, which leaves CroppingGUID empty, so ValidateData blocks
                ' saving until a crop is chosen.
                CroppingGUID = Nothing
                sngCropArea = 0
                dteSafeHarvest = Nothing
                intCropCode = 0
                intDefStockCode = 0
                sngSeedRate = 0
                SystemFunctions.ClearCombo(cboStockCode, True)
                lbllProposedSafeharvest.Text = "(None)"
                lblSafeHarvest.Text = "(None)"
                lblSeedRate.Text = "(None)"
                Call BindAssessment(0)
            End If
            If Not rdr.IsClosed Then rdr.Close()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment cboCrop_SelectedIndexChanged", eErrorLevel.ErrorMessage, "", False)
        End Try
    End Sub

#End Region

#Region " Controls "

    Private Sub tbtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnClose.Click
        ' Edit-mode callers get Cancel whenever the form is closed without saving.
        If LoadAssessmentID > 0 Then DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Turns the chosen week into a start date in this year. When that week has already ended, it
    ''' uses next year's week instead. Example: picking week 2 in March gives week 2 of next year.
    ''' Finish is start plus the duration in days.
    ''' </summary>
    Private Sub cboHarvestWeek_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboHarvestWeek.SelectedIndexChanged
        If blnDateChange Then Exit Sub
        blnDateChange = True

        Try
            If cboHarvestWeek.SelectedIndex <> -1 Then
                Dim intWeek As Integer = cboHarvestWeek.ID
                Dim dteStart As Date = SystemFunctions.GetWeekStart(intWeek, Year(Date.Today))
                ' Week start plus 6 days is the week's last day. If that day is before today, the
                ' week is over.
                If dteStart.AddDays(6) < Date.Today Then dteStart = SystemFunctions.GetWeekStart(intWeek, Year(Date.Today) + 1)
                dtpStart.Value = dteStart
                dtpFinish.Value = dtpStart.Value.AddDays(numDuration.Value)
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment cboHarvestWeek_SelectedIndexChanged", eErrorLevel.Critical, "", False)
        Finally
            blnDateChange = False
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the week combo and the finish date in line with a start date the user typed or picked.
    ''' </summary>
    Private Sub dtpStart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpStart.ValueChanged
        If blnDateChange Then Exit Sub
        Try
            blnDateChange = True
            Dim intWeek As Integer = SystemFunctions.GetWeekNo(dtpStart.Value)
            SystemFunctions.SelectComboItem(cboHarvestWeek, intWeek, True)
            dtpFinish.Value = dtpStart.Value.AddDays(numDuration.Value)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment dtpStart_ValueChanged", eErrorLevel.ErrorMessage, "", False)
        Finally
            blnDateChange = False
        End Try
    End Sub

    ''' <summary>
    ''' Finish date is start date plus duration in days. Example: start 3 June and duration 5 give 8
    ''' June.
    ''' </summary>
    Private Sub numDuration_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numDuration.ValueChanged
        If blnDateChange Then Exit Sub
        Try
            blnDateChange = True
            dtpFinish.Value = dtpStart.Value.AddDays(numDuration.Value)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment numDuration_ValueChanged", eErrorLevel.ErrorMessage, "", False)
        Finally
            blnDateChange = False
        End Try
    End Sub

    ''' <summary>
    ''' A finish date before the start drags the start back to it. Because blnDateChange is set, the
    ''' start handler does not run, so the week combo and duration stay unchanged.
    ''' </summary>
    Private Sub dtpFinish_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFinish.ValueChanged
        If blnDateChange Then Exit Sub
        Try
            blnDateChange = True
            If dtpFinish.Value < dtpStart.Value Then dtpStart.Value = dtpFinish.Value
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment dtpFinish_ValueChanged", eErrorLevel.ErrorMessage, "", False)
        Finally
            blnDateChange = False
        End Try
    End Sub

    ''' <summary>
    ''' Works out the yield unit for the new stock code. The PM_SupplySetup unit comes first.
    ''' Without one, the stock code's assessment mask or default unit decides. The chosen unit is
    ''' selected in cboYieldUnit. When the user, not a binding, moves from one stock code to another
    ''' and the unit changes, a new estimated yield per unit is fetched.
    ''' </summary>
    Private Sub cboStockCode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboStockCode.SelectedIndexChanged
        Try
            If cboStockCode.ID > 0 Then
                Dim lngOldStockCodeID As Integer
                Dim lngOldYieldUnit As Integer
                Dim strOldUnit As String
                Dim strUnitID As String
                Dim strAssessmentMask As String
                ' Remembers the shared gStockCodeID, the yield unit and the unit label from
                ' before, so a real user change can be detected further down.
                lngOldStockCodeID = gStockCodeID
                lngOldYieldUnit = cboYieldUnit.ID
                strOldUnit = lblStockCodeUnit.Text

                gStockCodeID = cboStockCode.ID

                strUnitID = PMdb.DLookup("UnitID", "PM_SupplySetup", "StockCodeID=" & gStockCodeID & " AND UnitID IS NOT NULL")


                Dim strDefaultUnitId As String
                strDefaultUnitId = PMdb.DLookup("DefaultUnitID", "PM_StockCode", "StockCodeID=" & gStockCodeID & " AND DefaultUnitID IS NOT NULL")

                If Not IsNumeric(strUnitID) Then
                    ' get the assessment mask value for this stock code
                    strAssessmentMask = PMdb.DLookup("AssessmentMask", "PM_StockCode", "StockCodeID=" & gStockCodeID & " AND AssessmentMask IS NOT NULL")
                    Dim sngAssessmentMask As Single = SystemFunctions.NullToZero(strAssessmentMask, 0)
                    ' With no assessment mask, default unit 0 or 7 maps to 16, 8 maps to 17 and 12
                    ' maps to 26. Any other default unit leaves strUnitID as DLookup returned it.
                    If sngAssessmentMask = 0 Then
                        Dim sngDefaultUnit As Single = SystemFunctions.NullToZero(strDefaultUnitId, 0)
                        If sngDefaultUnit = 0 OrElse sngDefaultUnit = 7 Then          'if assess by area then its ha
                            strUnitID = 16
                        ElseIf sngDefaultUnit = 8 Then          'if assess by row len then its 100m
                            strUnitID = 17
                        ElseIf sngDefaultUnit = 12 Then         'if assess by plants  then its plant/ha
                            strUnitID = 26
                        End If
                    Else
                        ' Masks 1 to 3 use the unit in APP_StockCodeMask when it has one.
                        ' Otherwise mask 1 maps to 26, mask 2 to 14 and mask 3 to 15.
                        If sngAssessmentMask = 1 OrElse sngAssessmentMask = 2 OrElse sngAssessmentMask = 3 Then 'if sack,bale or tonnage
                            Dim intUnit As Integer = PMdb.DLookup("UnitID", "APP_StockCodeMask", "StockCodeMaskID=" & SystemFunctions.NullToZero(strAssessmentMask, 0) & " AND UnitID IS NOT NULL")
                            If SystemFunctions.NullToZero(intUnit, 0) = 0 Then
                                Dim sngDefaultUnit As Single = SystemFunctions.NullToZero(strAssessmentMask, 0)
                                If sngDefaultUnit = 1 Then
                                    strUnitID = 26
                                ElseIf sngDefaultUnit = 2 Then
                                    strUnitID = 14
                                ElseIf sngDefaultUnit = 3 Then
                                    strUnitID = 15
                                End If
                            Else
                                strUnitID = intUnit
                            End If
                        End If
                    End If
                Else
                    ' Remaps the unit from the setup row. Units 9 and 27 follow the default-unit
                    ' rule used above, 10 becomes 14, 11 becomes 15, 23 becomes 24, and any other
                    ' unit is kept.
                    Select Case CInt(strUnitID)
                        Case 9, 27 ' Both KG & litres need to go with tonnes
                            Dim sngDefaultUnit As Single = SystemFunctions.NullToZero(strDefaultUnitId, 0)
                            If sngDefaultUnit = 0 OrElse sngDefaultUnit = 7 Then          'if assess by area then its ha
                                strUnitID = 16
                            ElseIf sngDefaultUnit = 8 Then          'if assess by row len then its 100m
                                strUnitID = 17
                            ElseIf sngDefaultUnit = 12 Then         'if assess by plants  then its plant/ha
                                strUnitID = 26
                            End If
                        Case 10
                            strUnitID = 14
                        Case 11
                            strUnitID = 15
                        Case 23
                            strUnitID = 24
                    End Select
                End If

                SystemFunctions.SelectComboItem(cboYieldUnit, CInt(strUnitID), True)

                lblStockCodeUnit.Text = PMdb.DLookup("UnitName", "VW_StockCode", "StockCodeID=" & gStockCodeID)
                ' Runs only for a user change between two real stock codes, and only when the
                ' yield unit or the stock-code unit label actually differs. Binding a saved
                ' assessment never overwrites its yield here.
                If Not blnBinding And lngOldStockCodeID > 0 And Not gStockCodeID = lngOldStockCodeID Then
                    If Not lngOldYieldUnit = CInt(strUnitID) Or Not strOldUnit = lblStockCodeUnit.Text Then
                        Dim cmd As New SqlClient.SqlCommand("QRY_SupplySetup_IndField", PMdb.cnn)

                        cmd.CommandType = CommandType.StoredProcedure
                        cmd.Parameters.AddWithValue("@PMFieldCroppingID", cboCrop.ID)
                        cmd.Parameters.AddWithValue("@StockCodeID", gStockCodeID)
                        Dim rdr As SqlClient.SqlDataReader = cmd.ExecuteReader
                        If rdr.Read() Then
                            ' A positive YieldPerUnit from the field's supply setup is used as it
                            ' stands. Otherwise, for unit 26, the seed rate scaled by the cut is
                            ' used. Example: seed rate 40000 at a cut of 50 gives 20000.
                            If SystemFunctions.NullToZero(rdr("YieldPerUnit"), 0) > 0 Then
                                txtEstYield.Text = rdr("YieldPerUnit")
                            Else
                                If CDbl(strUnitID) = 26 Then
                                    If sngSeedRate > 0 And numTargetCut.Value > 0 Then
                                        txtEstYield.Text = sngSeedRate * (numTargetCut.Value / 100)
                                    End If
                                End If
                            End If
                        End If
                        rdr.Close()

                    End If
                End If
            Else
                lblStockCodeUnit.Text = ""
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment cboStockCode_SelectedIndexChanged", eErrorLevel.Critical, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' With 0, clears every control in grpAssessment and fills defaults for a new assessment.
    ''' Otherwise, reads the row from VW_FieldHarvestAssessmentDetails and copies each column named
    ''' by a control's Tag into that control. It then rebuilds the derived week, duration, maximum
    ''' yield, total and lock state. An ID that is not found falls back to the blank form.
    ''' </summary>
    Private Sub BindAssessment(ByVal pAssessmentID As Integer)
        Try
            blnBinding = True
            ' Ticked by default, so saving adds a new row and keeps the history, unless the user
            ' unticks it on an editable assessment.
            chkLogNew.Checked = True
            If pAssessmentID = 0 Then
                Dim Ctrl As Control
                AssessmentID = 0
                For Each Ctrl In grpAssessment.Controls
                    If TypeOf Ctrl Is RentaRio.FlatComboBox Then
                        Dim cbo As RentaRio.FlatComboBox = CType(Ctrl, RentaRio.FlatComboBox)
                        Call SystemFunctions.ClearCombo(cbo, False)
                    ElseIf TypeOf Ctrl Is DateTimePicker Then
                        Dim dtp As DateTimePicker = CType(Ctrl, DateTimePicker)
                        dtp.Value = Date.Today
                    ElseIf TypeOf Ctrl Is NumericUpDown Then
                        Dim num As NumericUpDown = CType(Ctrl, NumericUpDown)
                        num.Value = 0
                    ElseIf TypeOf Ctrl Is TextBox Then
                        Dim txt As TextBox = CType(Ctrl, TextBox)
                        txt.Text = ""
                    End If
                Next
                ' Resets the target cut while blnBinding is still true, so no yield is
                ' recalculated from the old values.
                numTargetCut.Value = 100
                sngMaxYield = 0
                ' Setting blnDateChange makes the week handler return, so dtpStart keeps today's
                ' date while the week combo shows today's week.
                blnDateChange = True
                SystemFunctions.SelectComboItem(cboHarvestWeek, SystemFunctions.GetWeekNo(dtpStart.Value), True)
                blnDateChange = False
                SystemFunctions.SelectComboItem(cboStockCode, intDefStockCode, True)
                If cboStockCode.SelectedIndex = -1 And cboStockCode.Items.Count = 1 Then cboStockCode.SelectedIndex = 0
                chkLogNew.Enabled = False
                ' Offers the share of the crop not yet covered by current assessments. Example:
                ' current cuts summing to 70 give 30. blnBinding is cleared briefly so
                ' numTargetCut_ValueChanged runs, and with sngMaxYield at 0 it only fills a yield
                ' from the seed rate when the unit is 26.
                Dim intTotal As Integer = SystemFunctions.NullToZero(PMdb.DLookup("SUM(TargetCut)", "VW_FieldHarvestAssessmentDetails", "(PMFieldCroppingID = " & cboCrop.ID & ") AND (IsCurrent = 1)"), 0)
                If intTotal < 100 Then
                    blnBinding = False
                    numTargetCut.Value = 100 - intTotal
                    blnBinding = True
                End If
            Else
                Dim strSQL As String = "SELECT * FROM VW_FieldHarvestAssessmentDetails WHERE (HarvestAssessmentID=@AssessmentID)"
                Dim cmd As New System.Data.SqlClient.SqlCommand(strSQL, PMdb.cnn)
                cmd.Parameters.AddWithValue("@AssessmentID", pAssessmentID)
                Dim dt As DataTable = SystemFunctions.OpenDataTable(cmd)
                If dt.Rows.Count > 0 Then
                    AssessmentID = pAssessmentID
                    Dim dr As DataRow = dt.Rows(0)
                    Dim ctrl As Control
                    For Each ctrl In grpAssessment.Controls
                        ' Controls with an empty Tag are not bound to any column and are skipped.
                        If ctrl.Tag <> "" Then
                            If TypeOf ctrl Is RentaRio.FlatComboBox Then
                                Dim cbo As RentaRio.FlatComboBox = CType(ctrl, RentaRio.FlatComboBox)
                                ' GrowthStage is stored as free text, so its combo gets its text
                                ' set instead of an item selected by ID.
                                If ctrl.Tag <> "GrowthStage" Then
                                    SystemFunctions.SelectComboItem(cbo, SystemFunctions.NullToZero(dr.Item(cbo.Tag), 0), True)
                                Else
                                    If dr.Item(cbo.Tag) Is System.DBNull.Value Then
                                        cbo.Text = ""
                                    Else
                                        cbo.Text = dr.Item(cbo.Tag)
                                    End If
                                End If
                            ElseIf TypeOf ctrl Is DateTimePicker Then
                                Dim dtp As DateTimePicker = CType(ctrl, DateTimePicker)
                                dtp.Value = CDate(dr.Item(dtp.Tag))
                            ElseIf TypeOf ctrl Is NumericUpDown Then
                                Dim num As NumericUpDown = CType(ctrl, NumericUpDown)
                                num.Value = SystemFunctions.NullToZero(dr.Item(num.Tag), 0)
                            ElseIf TypeOf ctrl Is TextBox Then
                                Dim txt As TextBox = CType(ctrl, TextBox)
                                txt.Text = SystemFunctions.ConvString(dr.Item(txt.Tag))
                            End If
                        End If
                    Next
                    ' Selecting the stock code in the loop runs its handler, which picks a derived
                    ' yield unit. Selecting the stored unit again afterwards makes the saved value
                    ' win.
                    SystemFunctions.SelectComboItem(cboYieldUnit, SystemFunctions.NullToZero(dr.Item(cboYieldUnit.Tag), 0), True)

                    blnDateChange = True
                    SystemFunctions.SelectComboItem(cboHarvestWeek, SystemFunctions.GetWeekNo(dtpStart.Value), True)
                    ' blnDateChange stays set, so the week and duration can be rebuilt from the
                    ' stored dates without the handlers moving those dates.
                    numDuration.Value = DateDiff(DateInterval.Day, dtpStart.Value, dtpFinish.Value)
                    blnDateChange = False
                    ' When the stored estimate is empty or zero, units 16, 17 and 26 fall back to
                    ' the stored YieldAmount per area.
                    If SystemFunctions.NullToZero(txtEstYield.Text, 0) = 0 Then
                        Select Case cboYieldUnit.ID
                            Case 16, 17, 26
                                txtEstYield.Text = SystemFunctions.NullToZero(dr.Item("YieldAmount"), 0)
                        End Select
                    End If
                    ' A zero cut is raised to 100, which also keeps the division below from
                    ' dividing by zero.
                    If numTargetCut.Value = 0 Then numTargetCut.Value = 100
                    If SystemFunctions.NullToZero(txtEstYield.Text, 0) > 0 Then
                        ' Example: an estimate of 45 at a cut of 90 gives a maximum of 45 * (100 /
                        ' 90) = 50.
                        sngMaxYield = SystemFunctions.NullToZero(txtEstYield.Text, 0) * (100 / numTargetCut.Value)
                    Else
                        sngMaxYield = 0
                    End If
                    ' Setting this text runs txtTotalYield_TextChanged, which does not check
                    ' blnBinding, so the estimated yield is worked back from the stored total.
                    txtTotalYield.Text = FormatNumber(SystemFunctions.NullToZero(dr.Item("TotalAmount"), 0), 0)
                    ' Automatically forecast assessments cannot be logged as new. Disabling the
                    ' checkbox also disables Delete through chkLogNew_EnabledChanged.
                    If dr.Item("Autoforecast") = True Then
                        chkLogNew.Enabled = False
                    Else
                        chkLogNew.Enabled = True
                    End If
                    ' An assessment whose harvest date is more than 14 days past becomes
                    ' read-only.
                    If DateAdd(DateInterval.Day, 14, CDate(dr.Item("HarvestDate"))) < Now Then
                        grpAssessment.Enabled = False
                    Else
                        grpAssessment.Enabled = True
                    End If
                Else
                    BindAssessment(0)
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment BindAssessment", eErrorLevel.Critical, "", False)
        Finally
            blnBinding = False
        End Try
    End Sub

#End Region

#Region " Menu"

    Private Sub tbtnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnNew.Click
        ' Clears the form for a new assessment of the selected crop. AssessmentID becomes 0, so
        ' the next save inserts.
        Call BindAssessment(0)
    End Sub


#End Region

#Region " Data "

    Private Sub tbtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnSave.Click
        SaveAssessment()
    End Sub

    ''' <summary>
    ''' Checks permission first: Add for a new assessment, Modify for an existing one. Then it
    ''' checks that a crop is selected, that the start date fits the safe-harvest date, and that a
    ''' stock code, numeric yields and a quality are given. Each failure shows a message, moves
    ''' focus to the control at fault and returns False.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Try
            If AssessmentID = 0 Then
                If Not UserGlobals.HasPermission(ePermissionType.Add, True) Then
                    Exit Function
                End If
            Else
                If Not UserGlobals.HasPermission(ePermissionType.Modify, True) Then
                    Exit Function
                End If
            End If

            ValidateData = False

            ' Check they've selected a crop
            If CroppingGUID = Guid.Empty Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0022"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cboCrop.Focus()
                Exit Function
            End If

            ' There is a safe harvest date
            If dteSafeHarvest <> Nothing Then
                If dtpStart.Value.ToShortDateString = dteSafeHarvest.ToShortDateString Then
                    If MessageBox.Show(myCaptions.ReadCaption("MSG_0122") & vbNewLine & myCaptions.ReadDBCaption("EHD") & ": " & dteSafeHarvest.ToString, AppGlobals.MyApp, _
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                        dtpStart.Focus()
                        Exit Function
                    End If
                ElseIf dtpStart.Value < dteSafeHarvest Then
                    MessageBox.Show(myCaptions.ReadCaption("MSG_0104") & vbNewLine & myCaptions.ReadDBCaption("EHD") & ": " & dteSafeHarvest.ToString, AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    dtpStart.Focus()
                    Exit Function
                End If
            End If

            ' Check they have selected a stock code
            If cboStockCode.ID <= 0 Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0022"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cboStockCode.Focus()
                Exit Function
            End If

            ' Check they have given a numeric value for yield
            If Not IsNumeric(txtEstYield.Text) Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0014"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtEstYield.Focus()
                Exit Function
            End If

            ' Check they have given a numeric value for yield
            If Not IsNumeric(txtTotalYield.Text) Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0014"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtTotalYield.Focus()
                Exit Function
            End If

            ' Check they've selected a tolliance
            If cboQuality.ID <= 0 Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0022"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cboQuality.Focus()
                Exit Function
            End If

            Return True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment ValidateData", eErrorLevel.ErrorMessage, "", False)
        End Try

    End Function

    ''' <summary>
    ''' Inserts when the assessment is new or chkLogNew is ticked; otherwise updates the row in
    ''' place. In edit mode the Finally closes with OK once the save has completed.
    ''' </summary>
    Private Sub SaveAssessment()
        If Not ValidateData() Then Exit Sub
        Dim blnSaved As Boolean = False
        SystemFunctions.Hourglass(True)
        Try
            ' Builds the column values from the Tags of the controls in grpAssessment, the same
            ' mapping BindAssessment reads from.
            Dim cls As New clsColumnList("PM_FieldHarvestAssessment")
            Dim Obj As Control
            For Each Obj In grpAssessment.Controls
                If Obj.Tag <> "" Then
                    If TypeOf Obj Is RentaRio.FlatComboBox Then
                        Dim cbo As RentaRio.FlatComboBox = CType(Obj, RentaRio.FlatComboBox)
                        ' A combo with no selection saves null, except GrowthStage, which saves
                        ' whatever text was typed.
                        If cbo.ID > 0 Then
                            cls.AddFieldValue(CStr(cbo.Tag), cbo.ID, False)
                        Else
                            If Obj.Tag <> "GrowthStage" Then
                                cls.AddFieldValue(CStr(cbo.Tag), DBNull.Value, False)
                            Else
                                cls.AddFieldValue(CStr(cbo.Tag), cbo.Text, False)
                            End If
                        End If
                    ElseIf TypeOf Obj Is DateTimePicker Then
                        Dim dtp As DateTimePicker = CType(Obj, DateTimePicker)
                        cls.AddFieldValue(CStr(dtp.Tag), dtp.Value, False)
                    ElseIf TypeOf Obj Is NumericUpDown Then
                        Dim num As NumericUpDown = CType(Obj, NumericUpDown)
                        cls.AddFieldValue(CStr(num.Tag), num.Value, False)
                    ElseIf TypeOf Obj Is TextBox Then
                        Dim txt As TextBox = CType(Obj, TextBox)
                        ' An empty text box is stored as null, not as an empty string.
                        cls.AddFieldValue(CStr(txt.Tag), SystemFunctions.ZeroLenToNull(txt.Text), False)
                    End If
                End If
            Next
            ' YieldAmount is the total spread over the crop area. Example: a total of 5000 over an
            ' area of 2.5 stores 2000.
            cls.AddFieldValue("YieldAmount", SystemFunctions.NullToZero(txtTotalYield.Text, 0) / sngCropArea, False)
            cls.AddFieldValue("UserID", UserGlobals.gUserID, False)
            ' Insert path. After a successful insert that replaces an existing assessment, the
            ' replaced row is flagged IsCurrent = False, so only the new row counts as current.
            If AssessmentID = 0 Or chkLogNew.Checked Then
                cls.AddFieldValue("PMFieldCroppingGUID", CroppingGUID, False)
                cls.AddFieldValue("Updated", Now, False)
                Dim lngAssessmentId As Integer = cls.ExecuteAppend(PMdb.cnn, "HarvestAssessmentID")
                If lngAssessmentId > 0 Then
                    If AssessmentID > 0 Then
                        Dim cls2 As New clsColumnList("PM_FieldHarvestAssessment")
                        cls2.AddFieldValue("IsCurrent", False, False)
                        cls2.ExecuteUpdate(PMdb.cnn, "HarvestAssessmentID=" & AssessmentID, False)
                    End If
                End If
                AssessmentID = lngAssessmentId
            Else
                ' Update path: overwrites the bound row in place without adding to its history.
                cls.ExecuteUpdate(PMdb.cnn, "HarvestAssessmentID=" & AssessmentID, True)
            End If
            MessageBox.Show(myCaptions.ReadCaption("MSG_0108"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Refreshes the grid and binds the saved row again, so AssessmentID and the derived
            ' fields match what is now stored.
            Call FillPreviousGrid()
            Call BindAssessment(AssessmentID)
            blnSaved = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment SaveAssessment", eErrorLevel.System, "", False)
        Finally
            SystemFunctions.Hourglass(False)
            ' Only edit-mode callers get OK, and only after the save has finished without an
            ' exception.
            If LoadAssessmentID > 0 AndAlso blnSaved Then
                DialogResult = Windows.Forms.DialogResult.OK
                Close()
            End If
        End Try
    End Sub

#End Region
   
   


    Private Sub flexPrevious_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexPrevious.ContextMenuChanged

    End Sub

    ''' <summary>
    ''' Row 0 is the header. Superseded rows cannot be opened for editing, and current rows are
    ''' bound by their hidden HarvestAssessmentID.
    ''' </summary>
    Private Sub flexPrevious_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexPrevious.DoubleClick
        With flexPrevious
            If .Row > 0 Then
                If .Item(.Row, "IsCurrent") = False Then
                    MessageBox.Show(myCaptions.ReadCaption("MSG_0109"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    Call BindAssessment(CType(.Item(.Row, "HarvestAssessmentID"), Integer))
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' For users allowed to delete, the Delete button follows chkLogNew, so it is off for new and
    ''' auto-forecast assessments.
    ''' </summary>
    Private Sub chkLogNew_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLogNew.EnabledChanged
        If UserGlobals.HasPermission(ePermissionType.Delete, False) Then
            tbtnDelete.Enabled = chkLogNew.Enabled
        End If
    End Sub

    ''' <summary>
    ''' Marks the bound assessment deleted by setting RecordStatus to 201, which the count query
    ''' leaves out through RecordStatus &lt; 201. It refuses when the crop has at most one current
    ''' live assessment, so the last one cannot be removed. Afterwards it reloads the crop through
    ''' its selection handler.
    ''' </summary>
    Private Sub tbtnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbtnDelete.Click
        If AssessmentID > 0 Then
            If Not UserGlobals.HasPermission(ePermissionType.Delete, True) Then Exit Sub
            If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), AppGlobals.MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                Dim strSQL As String = "SELECT COUNT(*) AS AssessmentCount FROM PM_FieldHarvestAssessment WHERE (PMFieldCroppingGUID = @PMFieldCroppingGUID) AND (IsCurrent = 1) AND (RecordStatus < 201)"
                Dim cmd As New System.Data.SqlClient.SqlCommand(strSQL, PMdb.cnn)
                cmd.Parameters.AddWithValue("@PMFieldCroppingGUID", CroppingGUID)
                Dim num As Object = cmd.ExecuteScalar
                If SystemFunctions.NullToZero(num, 0) <= 1 Then
                    MessageBox.Show(myCaptions.ReadCaption("MSG_0117"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    Dim cls As New clsColumnList("PM_FieldHarvestAssessment")
                    cls.AddFieldValue("RecordStatus", 201, False)
                    cls.ExecuteUpdate(PMdb.cnn, "HarvestAssessmentID = " & AssessmentID, True)
                    cboCrop_SelectedIndexChanged(sender, e)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rescales the estimate from sngMaxYield when the target cut changes. Example: a maximum of 50
    ''' at a cut of 60 gives 30.00. Units 16, 17 and 26 round to whole numbers. For unit 15 the
    ''' estimate stays as it is and only the total is recalculated. Writing txtEstYield with the
    ''' flag cleared also updates the total.
    ''' </summary>
    Private Sub numTargetCut_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numTargetCut.ValueChanged
        If blnBinding Then Exit Sub
        If blnYieldChanged Then Exit Sub
        Try

            Dim sngYield As Single = sngMaxYield
            ' With no maximum yet, unit 26 falls back to the seed rate. Any other unit leaves the
            ' estimate untouched.
            If sngYield = 0 Then
                If sngSeedRate > 0 And cboYieldUnit.ID = 26 Then
                    sngYield = sngSeedRate
                Else
                    Exit Sub
                End If
            End If
            blnYieldChanged = True
            Dim sngCut As Single = numTargetCut.Value
            ' The cut is a percentage, turned here into a fraction. A zero cut stays 0.
            If sngCut > 0 Then sngCut = sngCut / 100
            Dim intDigits As Integer = 2
            Select Case cboYieldUnit.ID
                Case 15
                    blnYieldChanged = False
                    txtEstYield_TextChanged(sender, e)
                    Exit Sub
                Case 16, 17, 26
                    sngYield *= sngCut
                    intDigits = 0
                Case Else
                    sngYield *= sngCut
            End Select
            blnYieldChanged = False
            txtEstYield.Text = FormatNumber(sngYield, intDigits)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment numTargetCut_ValueChanged", eErrorLevel.ErrorMessage, "", False)
        Finally
            blnYieldChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' Works out a per-area figure from the estimate and unit, then sets the total to that figure
    ''' times the crop area, rounded to whole numbers. Unit 15 uses seed rate * cut * yield, 14 uses
    ''' 10000 * yield, 16, 17 and 26 use the yield as it is, and 24 uses 10000 * yield / row width.
    ''' Any other unit gives a total of 0.
    ''' </summary>
    Private Sub txtEstYield_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEstYield.TextChanged
        If blnBinding Then Exit Sub
        If blnYieldChanged Then Exit Sub
        Try
            blnYieldChanged = True
            Dim sngYield As Single = SystemFunctions.NullToZero(txtEstYield.Text, 0)
            Dim sngCut As Single = numTargetCut.Value
            If sngCut > 0 Then sngCut = sngCut / 100
            Dim sngTot As Single = 0
            If sngYield > 0 Then
                Select Case cboYieldUnit.ID
                    Case 15
                        If sngSeedRate > 0 Then
                            sngTot = sngSeedRate * sngCut * sngYield
                        End If
                    Case 14
                        sngTot = 10000 * sngYield
                    Case 16, 17, 26
                        sngTot = sngYield
                    Case 24
                        ' Example: a yield of 3 with a row width of 2 gives 15000 per area. With
                        ' an area of 1.5, the total is 22500.
                        sngTot = 10000 * sngYield / sngRowWidth
                End Select
            Else
                ' An empty or zero estimate for unit 26 is filled from the seed rate at the
                ' current cut. Example: 40000 at 50% gives 20000.
                If cboYieldUnit.ID = 26 Then
                    If sngSeedRate > 0 Then
                        sngTot = sngSeedRate * sngCut
                        txtEstYield.Text = FormatNumber(sngTot, 0)
                    End If
                End If
            End If
            txtTotalYield.Text = FormatNumber(sngTot * sngCropArea, 0)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment txtEstYield_TextChanged", eErrorLevel.ErrorMessage, "", False)
        Finally
            blnYieldChanged = False
        End Try
    End Sub

    Private Sub cboYieldUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboYieldUnit.SelectedIndexChanged
        ' A new unit changes the per-area formula, so the total is recalculated from the current
        ' estimate.
        txtEstYield_TextChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Works the estimate back from the total. The total is divided by the crop area first, then
    ''' the formula for the unit is reversed. Example: for unit 14, a total of 30000 over 1.5 gives
    ''' 20000 / 10000 = 2.00. With a zero total or area, the estimate becomes 0.
    ''' </summary>
    Private Sub txtTotalYield_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTotalYield.TextChanged
        If blnYieldChanged Then Exit Sub
        Try
            blnYieldChanged = True
            Dim sngTotal As Single = SystemFunctions.NullToZero(txtTotalYield.Text, 0)
            Dim sngCut As Single = numTargetCut.Value
            If sngCut > 0 Then sngCut = sngCut / 100
            Dim sngYield As Single = 0
            Dim intDigits As Integer = 2
            If sngTotal > 0 And sngCropArea > 0 Then
                Dim sng As Single = sngTotal / sngCropArea
                Select Case cboYieldUnit.ID
                    Case 15
                        If sngSeedRate > 0 Then
                            sngYield = sng / (sngSeedRate * sngCut)
                        End If
                    Case 14
                        sngYield = sng / (10000)
                    Case 16, 17, 26
                        sngYield = sng
                        If cboYieldUnit.ID = 26 Then intDigits = 0
                    Case 24
                        sngYield = (sng / 10000) * sngRowWidth
                End Select
            End If
            txtEstYield.Text = FormatNumber(sngYield, intDigits)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment txtYieldTotal_TextChanged", eErrorLevel.ErrorMessage, "", False)
        Finally
            blnYieldChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' In Current mode, Delete on a row for an auto-forecast assessment sets RecordStatus to 201 on
    ''' every auto-forecast assessment of the crop, not just that row. The crop is then reloaded.
    ''' </summary>
    Private Sub flexPrevious_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexPrevious.KeyUp
        If rdoPrevious.Checked Then Exit Sub
        If e.KeyCode = Keys.Delete Then
            With flexPrevious
                If (.Row > 0 And SystemFunctions.NullToZero(.Item(.Row, "HarvestAssessmentID"), 0) > 0 And .Item(.Row, "Autoforecast") = True) Then
                    If Not UserGlobals.HasPermission(ePermissionType.Delete, True) Then Exit Sub
                    If MessageBox.Show(myCaptions.ReadCaption("MSG_0136"), AppGlobals.MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        Dim cls As New clsColumnList("PM_FieldHarvestAssessment")
                        cls.AddFieldValue("RecordStatus", 201, False)
                        cls.ExecuteUpdate(PMdb.cnn, "PMFieldCroppingGUID = '" & CroppingGUID.ToString & "' AND Autoforecast = 1", True)
                        cboCrop_SelectedIndexChanged(sender, e)
                    End If
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Runs the same crop reload as cboField_SelectedIndexChanged. In Previous mode, each crop's
    ''' label carries its drill year, and crops are listed newest year first. Switching radios fires
    ''' this for both buttons, so the list is rebuilt twice.
    ''' </summary>
    Private Sub rdo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoCurrent.CheckedChanged, rdoPrevious.CheckedChanged
        Try
            SystemFunctions.ClearCombo(cboCrop, True)
            If cboField.SelectedIndex <> -1 Then

                Dim strSql As String
                If rdoCurrent.Checked Then
                    strSql = "SELECT PMFieldCroppingID, CropDisplayText FROM VW_CW_FieldCropping WHERE (PMFieldID = @PMFieldID) AND (HarvestDate > DATEADD(day, - 1, GETDATE()) OR HarvestDate IS NULL) ORDER BY CropDisplayText"
                    grpAssessment.Enabled = True
                Else
                    strSql = "SELECT PMFieldCroppingID, CropDisplayText + ' (' + CONVERT(nvarchar(4),DATEPART(year,DrillDate)) + ')' FROM VW_CW_FieldCropping WHERE (PMFieldID = @PMFieldID) AND (HarvestDate < DATEADD(day, + 1, GETDATE()) OR HarvestDate IS NULL) ORDER BY DATEPART(year,DrillDate) DESC,CropDisplayText"
                    grpAssessment.Enabled = False
                End If

                Dim cmd As New SqlClient.SqlCommand(strSql, PMdb.cnn)
                cmd.Parameters.AddWithValue("@PMFieldID", cboField.ID)
                SystemFunctions.FillComboCmd(cboCrop, cmd, False, 0)
                If cboCrop.Items.Count = 1 Then cboCrop.SelectedIndex = 0
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmHarvestAssessment cboField_SelectedIndexChanged", eErrorLevel.Critical, "", False)
        Finally
            SystemFunctions.Hourglass(False)
        End Try
       
    End Sub
End Class

' Collects repeated sample readings for one assessment question in a modal dialog and condenses
' them into a summary that the caller reads back from ReturnValue and SampleText. The caller fills
' the public fields (data type, question ID, tables, instrument) before showing the dialog. Load
' then sets up the input control, the sample sets and the summary choice, and attaches an
' instrument handler when there is one. Each accepted entry (typed number, yes/no pick, instrument
' event, reading button or selection popup) adds a row to SamplesDataTable. CheckRowConstraints
' then sets a recommended QA flag and colour for that row, and the summary is refreshed. Changing
' the selected sample set refilters the grid, and Save checks the per-set minimum counts before
' closing with OK.
Imports System.Linq
Imports Microsoft.VisualBasic.Collection
Imports Lanvalor.QC
Imports Lanvalor.QC.Common
Imports InstrumentHandlers

Public Class frmSamplesDialog
    ''' <summary>
    ''' Assigned on Save from GetReturnValue, which reads this field before it is overwritten, so a
    ''' value set beforehand decides whether a data type 7 result is converted with CInt.
    ''' </summary>
    Public ReturnValue As Object
    ''' <summary>
    ''' Filled on Save by GetSampleCommentText: either the values of flagged samples in a single
    ''' set, or one summary line per non-empty set.
    ''' </summary>
    Public SampleText As String
    ''' <summary>
    ''' Shared store of sample rows that may hold several questions and sets; the grid binds to all
    ''' of it and FillGrid hides the rows that do not belong, so nothing is removed from the table
    ''' by filtering.
    ''' </summary>
    Public SamplesDataTable As DataTable
    ''' <summary>
    ''' Picks the input mode: 2 uses cboSample and the Sample_Boolean column, 7 uses numSample for
    ''' whole numbers and 8 uses it for decimals, both in Sample_Numeric; Load rejects any other
    ''' value with Abort.
    ''' </summary>
    Public DataTypeID As Integer
    Public AssessmentQuestionID As Integer
    Public InstrumentID As Integer
    ''' <summary>
    ''' When above zero, question rows are matched on AssessmentSourceID instead of
    ''' AssessmentQuestionID, formulas read the Response_N and Score_N columns, and new numeric
    ''' samples carry this value in a Postfix column.
    ''' </summary>
    Public CurrentCheckPostfix As Integer = 0
    ''' <summary>
    ''' Supplies the values substituted for [Header(id)] tokens when a constraint formula is
    ''' evaluated.
    ''' </summary>
    Public HeaderDataTable As DataTable
    ''' <summary>
    ''' Supplies [Response(id)] and [Score(id)] token values and this question's acceptable range;
    ''' if it is Nothing, Load returns before SetCaptions and instrument setup run.
    ''' </summary>
    Public QuestionResponsesDataTable As DataTable

    Private Sample As New clsResponseSample
    ''' <summary>
    ''' Minimum row count each set needs before Save succeeds; a value below 1 turns the check off.
    ''' </summary>
    Private MinSampleCount As Integer
    ''' <summary>
    ''' Key of the one visible sample column, set by FillGrid; constraint checks, colouring,
    ''' blank-entry checks and comment text all index cells by it, so it must be set before rows are
    ''' checked.
    ''' </summary>
    Private strSampleCol As String = ""
    ''' <summary>
    ''' Constraint rows for this question, tested in table order by CheckRowConstraints.
    ''' </summary>
    Private SampleConstraints As DataTable
    Private Response As clsResponse
    ''' <summary>
    ''' Acceptable range handed to the selection popup; both are set together, and only when the
    ''' question row has both values.
    ''' </summary>
    Private intAcceptableMin As Integer
    Private intAcceptableMax As Integer
    ''' <summary>
    ''' Live instrument handler attached by InitialiseInstrumentation; released in FormClosed.
    ''' </summary>
    Protected _instrumentHandler As InstrumentHandlers.IInstrumentHandler
    ''' <summary>
    ''' Kept so OnInstrument_ReadinessChanged can switch the dynamically created buttons on and off.
    ''' </summary>
    Protected _instrumentUserActionControls As List(Of Button)
    Protected _instrumentUserInitializeControl As Button
    Protected _instrumentUserSetupControl As Button

    ''' <summary>
    ''' Releases the instrument handler whenever the dialog closes, whatever the DialogResult.
    ''' </summary>
    Private Sub frmSamplesDialog_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If _instrumentHandler IsNot Nothing Then
            _instrumentHandler.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Sets up the dialog in a fixed order: input control for the data type, summary choice,
    ''' constraints, grid format, sample sets (whose selection fills the grid), acceptable range,
    ''' captions, then instrumentation. Any exception is logged and ends setup early.
    ''' </summary>
    Private Sub frmSamplesDialog_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Dim intDecimals As Integer

            FormatControls(Me)
            ' Mono's NumericUpDown raises no KeyUp of its own (its text box has the keys): Enter there adds the sample.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then AddHandler numSample.Controls.OfType(Of TextBox).Single().KeyUp, AddressOf numSample_KeyUp
            '   expand and center on mdi form
            Dim fontSize As Single = QMSSettings("FontSize")
            ' The font size comes from the shared settings, so the dialog scales with the rest of
            ' the application.
            Font = New Font("Verdana", fontSize)

            ' Sizes the dialog from the owner: an 1200x800 owner gives width 600, left 300, height
            ' 600, top 100, from the owner's top-left.
            If Owner IsNot Nothing Then
                Width = Owner.Width * 0.5
                Left = Owner.Left + Owner.Width * 0.25
                Height = Owner.Height * 0.75
                Top = Owner.Top + Owner.Height * 0.125
            End If

            Dim Config As New clsConfig

            ' Chooses the input control; numeric types keep numSample visible and highlight its
            ' text for typing.
            Select Case DataTypeID
                Case 2 '   boolean
                    numSample.Visible = False
                    cboSample.Visible = True

                    ' No is added before Yes, so index 0 is No and 1 is Yes;
                    ' cboSample_SelectedIndexChanged stores that index as Sample_Boolean.
                    cboSample.Items.Add(myResources.LookupResource("CAP_No"))
                    cboSample.Items.Add(myResources.LookupResource("CAP_Yes"))
                Case 7
                    numSample.DecimalPlaces = 0
                    SelectNumControl()
                Case 8
                    ' Uses the configured score decimals, and falls back to 2 places when the
                    ' setting is zero or missing.
                    intDecimals = NullToZero(Config.GetSetting(clsConfig.eOptionID.cfgScoreDecimals))
                    If intDecimals > 0 Then
                        numSample.DecimalPlaces = intDecimals
                    Else
                        numSample.DecimalPlaces = 2
                    End If
                    SelectNumControl()
                Case Else
                    CustomMessageBox(myResources.LookupResource("MSG_InvalidSampleDataType"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    ' Abort is set before Close so the caller can tell an unsupported type from a
                    ' cancel; Exit Sub skips all later setup.
                    DialogResult = DialogResult.Abort
                    Close()
                    Exit Sub
            End Select
            ' Response computes every summary and per-set count used by the dialog.
            Response = New clsResponse
            Sample.AssessmentQuestionID = AssessmentQuestionID
            MinSampleCount = Sample.GetMinSampleCount
            Dim intSampleSummaryID As Integer = Sample.GetSampleSummaryID
            ' A positive summary ID stored for the question locks the combo on that choice;
            ' otherwise the combo starts at value 4 and the user may change it.
            FillUltraComboCmd(cboSampleSummary, Sample.GetSampleSummaryCommand, , intSampleSummaryID)
            If intSampleSummaryID > 0 Then
                cboSampleSummary.Enabled = False
            Else
                cboSampleSummary.Value = 4
                cboSampleSummary.Enabled = True
            End If
            SampleConstraints = Sample.GetQuestionSampleConstraints

            FormatWinGrid(gridSamples)
            ' ListIndex numbers the row selectors by position, giving each visible sample a
            ' running number.
            gridSamples.DisplayLayout.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.ListIndex

            Dim blnMultiSampleSet As Boolean
            ' The multi-set setting is read as a number and any non-zero value enables several
            ' sets.
            Dim intMultiSamples As Single = NullToZero(Config.GetSetting(clsConfig.eOptionID.cfgMultiSampleSets))
            blnMultiSampleSet = CBool(intMultiSamples)

            ' Single-set mode: one entry is added and the set controls are hidden. Setting
            ' SelectedIndex raises cboSampleSet_SelectedIndexChanged, which runs FillGrid; this is
            ' where the grid is first filled and strSampleCol is set.
            If Not blnMultiSampleSet Then
                cboSampleSet.Items.Add(ConvertNumberToAlpha(1))
                lblSampleSet.Visible = False
                cboSampleSet.Visible = False
                btnNewSet.Visible = False
                cboSampleSet.SelectedIndex = 0
            Else
                ' The highest SampleNo stored for this question gives the number of existing sets;
                ' for rows with SampleNo 1, 2 and 3 the combo gets three entries and the first is
                ' selected, which fills the grid.
                Dim MAX As Object = SamplesDataTable.Compute("MAX(SampleNo)", "AssessmentQuestionID=" & CStr(AssessmentQuestionID))

                If NullToZero(MAX) > 0 Then
                    '   add combo box entries for current samples
                    For intSet As Integer = 1 To NullToZero(MAX)
                        cboSampleSet.Items.Add(ConvertNumberToAlpha(intSet))
                    Next
                    cboSampleSet.SelectedIndex = 0
                Else
                    '   add next/first sample set
                    cboSampleSet.Items.Add(ConvertNumberToAlpha(cboSampleSet.Items.Count + 1))
                    cboSampleSet.SelectedIndex = cboSampleSet.Items.Count - 1
                End If
            End If

            ' The reading button depends only on InstrumentID; the event-driven handler is
            ' attached separately in InitialiseInstrumentation.
            If InstrumentID > 0 Then
                btnInstrumentReading.Visible = True
            End If

            If QuestionResponsesDataTable Is Nothing Then Exit Sub
            Dim rows() As DataRow
            ' The same column choice as CalculateSampleFormula, so a checked postfix question is
            ' found by its source ID.
            If CurrentCheckPostfix > 0 Then
                rows = QuestionResponsesDataTable.Select("AssessmentSourceID = " & CStr(AssessmentQuestionID))
            Else
                rows = QuestionResponsesDataTable.Select("AssessmentQuestionID = " & CStr(AssessmentQuestionID))
            End If
            ' rows(0) expects at least one matching response row; with none, the exception goes to
            ' the Catch below and SetCaptions and instrument setup are skipped.
            If Not IsNull(rows(0)("Acceptable_Numeric_Min")) And Not IsNull(rows(0)("Acceptable_Numeric_Max")) Then
                intAcceptableMin = CType(rows(0)("Acceptable_Numeric_Min"), Integer)
                intAcceptableMax = CType(rows(0)("Acceptable_Numeric_Max"), Integer)
                btnSampleSelection.Visible = True
            End If

            SetCaptions()

            InitialiseInstrumentation()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSamplesDialog Load", eErrorLevel.medium)
        End Try
    End Sub

    ''' <summary>
    ''' Attaches a handler only when the instrument appears in the lookup list for this data type
    ''' and the resolved handler is ready or user-initialized; otherwise the dialog works without
    ''' instrument events.
    ''' </summary>
    Private Sub InitialiseInstrumentation()
        If InstrumentID > 0 Then
            Cursor.Current = Cursors.WaitCursor

            Dim Lookup As New clsDataLookup

            Dim dt As DataTable = DataFunctions.OpenDataTable(Lookup.GetInstrumentCommand(DataTypeID))
            Dim instrumentCheck = dt.Select("InstrumentID = " & CStr(InstrumentID))

            If instrumentCheck.Any() Then
                _instrumentHandler = InstrumentHandlerResolver.ResolveHandler(InstrumentID)
                If _instrumentHandler IsNot Nothing Then
                    ' Readings and errors are subscribed for both cases; readiness changes matter
                    ' only to user-initialized instruments, whose buttons depend on them.
                    If _instrumentHandler.IsReady Or _instrumentHandler.IsUserInitialized Then
                        AddHandler _instrumentHandler.NewReadingAvailable, AddressOf OnInstrument_NewReadingAvailable
                        AddHandler _instrumentHandler.ErrorOccurred, AddressOf OnInstrument_ErrorOccurred
                        If _instrumentHandler.IsUserInitialized Then
                            AddHandler _instrumentHandler.ReadinessChanged, AddressOf OnInstrument_ReadinessChanged
                        End If
                        SetupUserInstrumentActions()
                    End If
                End If
            End If

            Cursor.Current = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Lays out buttons from left to right in pnlUserInstrumentActions: setup first, then
    ''' initialize, then one per action. Each Left is the sum of the widths placed before it, so
    ''' setup and initialize widths of 80 and 90 put the first action button at 170.
    ''' </summary>
    Private Sub SetupUserInstrumentActions()
        If _instrumentHandler Is Nothing Then Return

        ' One tooltip instance serves all the created buttons.
        Dim toolTip As New ToolTip()
        toolTip.AutoPopDelay = 5000
        toolTip.InitialDelay = 1000
        toolTip.ReshowDelay = 500

        Dim controLeft As Integer = 0

        If _instrumentHandler.HasUserSetup Then
            Dim setupControl = New Button With {
                .Name = "btnInstrumentUserSetup",
                .Text = _instrumentHandler.UserInstrumentSetupInfo.SetupDisplayText,
                .AutoSize = True,
                .AutoSizeMode = AutoSizeMode.GrowAndShrink,
                .Left = controLeft,
                .Enabled = True
            }
            _instrumentUserSetupControl = setupControl
            pnlUserInstrumentActions.Controls.Add(setupControl)

            controLeft = controLeft + setupControl.Width

            toolTip.SetToolTip(setupControl, _instrumentHandler.UserInstrumentSetupInfo.HelpSummary)
            AddHandler setupControl.Click, AddressOf OnUserInstrumentSetup
        End If

        ' Create User Instrument initialize action button if necessary
        If _instrumentHandler.IsUserInitialized Then
            Dim initializeControl = New Button With {
                .Name = "btnInstrumentUserInitialize",
                .Text = _instrumentHandler.UserInstrumentInitializeInfo.InitialisationDisplayText,
                .AutoSize = True,
                .AutoSizeMode = AutoSizeMode.GrowAndShrink,
                .Left = controLeft,
                .Enabled = True
            }
            _instrumentUserInitializeControl = initializeControl
            pnlUserInstrumentActions.Controls.Add(initializeControl)

            controLeft = controLeft + initializeControl.Width

            toolTip.SetToolTip(initializeControl, _instrumentHandler.UserInstrumentInitializeInfo.HelpSummary)
            AddHandler initializeControl.Click, AddressOf OnUserInstrumentInitialise
        End If
        ' Create User Instrument action buttons if necessary
        If _instrumentHandler.UserInstrumentActionsInfo IsNot Nothing Then
            _instrumentUserActionControls = New List(Of Button)

            For Each action In _instrumentHandler.UserInstrumentActionsInfo
                Dim newControl = New Button With {
                    .Name = "btnInstrumentAction" + action.ActionName,
                    .Text = action.ActionDisplayText,
                    .AutoSize = True,
                    .AutoSizeMode = AutoSizeMode.GrowAndShrink,
                    .Left = controLeft,
                    .Enabled = IIf(_instrumentHandler.IsUserInitialized, _instrumentHandler.IsReady, True)
                }
                _instrumentUserActionControls.Add(newControl)
                pnlUserInstrumentActions.Controls.Add(newControl)

                controLeft = controLeft + newControl.Width

                toolTip.SetToolTip(newControl, action.HelpSummary)
                AddHandler newControl.Click, AddressOf OnUserInstrumentAction
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shared Click handler for all action buttons; the action to run comes from the sender's Name
    ''' rather than from a per-button closure.
    ''' </summary>
    Private Sub OnUserInstrumentAction(sender As Object, e As EventArgs)
        If _instrumentHandler Is Nothing Then Return
        If Not TypeOf sender Is Button Then Return

        Dim actionName = sender.Name.ToString.Replace("btnInstrumentAction", "")
        _instrumentHandler.ExecuteUserAction(actionName)
    End Sub

    Private Sub OnUserInstrumentInitialise(sender As Object, e As EventArgs)
        If _instrumentHandler IsNot Nothing Then
            ' Wait cursor during the handler's initialization call, restored afterwards.
            Cursor.Current = Cursors.WaitCursor
            _instrumentHandler.UserInitializeInstrument()
            Cursor.Current = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Disables the whole form while the handler's setup runs so no samples are entered meanwhile;
    ''' the Catch re-enables it before rethrowing so an error does not leave the dialog locked.
    ''' </summary>
    Private Sub OnUserInstrumentSetup(sender As Object, e As EventArgs)
        If _instrumentHandler IsNot Nothing Then

            Me.Enabled = False

            Try
                _instrumentHandler.UserSetupInstrument()
                Me.Enabled = True

            Catch ex As Exception
                Me.Enabled = True
                Throw

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Readings from the handler take the same path as typed numbers, so they get the current set
    ''' number, the constraint check and the summary update.
    ''' </summary>
    Private Sub OnInstrument_NewReadingAvailable(sender As Object, reading As Double)
        EnterSampleNumber(reading)
    End Sub

    ''' <summary>
    ''' When the instrument becomes ready, initialize and setup are disabled and the actions are
    ''' enabled; when it stops being ready, the reverse. Setup is toggled only when an initialize
    ''' button exists.
    ''' </summary>
    Private Sub OnInstrument_ReadinessChanged(sender As Object, isReady As Boolean)
        If isReady Then

            If _instrumentUserInitializeControl IsNot Nothing Then
                _instrumentUserInitializeControl.Enabled = False
                If _instrumentUserSetupControl IsNot Nothing Then _instrumentUserSetupControl.Enabled = False
            End If
            If _instrumentUserActionControls IsNot Nothing Then
                For Each instrumentUserActionControl In _instrumentUserActionControls
                    instrumentUserActionControl.Enabled = True
                Next

            End If
        Else
            If _instrumentUserInitializeControl IsNot Nothing Then
                _instrumentUserInitializeControl.Enabled = True
                If _instrumentUserSetupControl IsNot Nothing Then _instrumentUserSetupControl.Enabled = True
            End If
            If _instrumentUserActionControls IsNot Nothing Then
                For Each instrumentUserActionControl In _instrumentUserActionControls
                    instrumentUserActionControl.Enabled = False
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Instrument errors are logged only; the dialog stays open and usable.
    ''' </summary>
    Private Sub OnInstrument_ErrorOccurred(sender As Object, ex As Exception)
        ErrLog.WriteToErrLog(ex, "frmSamplesDialog Instrument Error", eErrorLevel.medium)
    End Sub

    ''' <summary>
    ''' Highlights the leading characters of a zero value so the next typed digits replace it: one
    ''' character without decimals, otherwise places + 2, so 2 places select 4 characters, the whole
    ''' of 0.00.
    ''' </summary>
    Private Sub SelectNumControl()
        Try
            Dim range As Integer = 1
            If numSample.DecimalPlaces > 0 Then
                range += numSample.DecimalPlaces + 1
            End If
            numSample.Select(0, range)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSamplesDialog SelectNumControl", eErrorLevel.low)
        End Try
    End Sub
    ''' <summary>
    ''' Rebinds the grid to the whole SamplesDataTable, shows only the sample column for the data
    ''' type with a matching editor, then hides rows of other questions and other sets and refreshes
    ''' the summary.
    ''' </summary>
    Private Sub FillGrid()
        Try
            FillGridFromTable(gridSamples, SamplesDataTable)
            gridSamples.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
            Dim col As Infragistics.Win.UltraWinGrid.UltraGridColumn
            With gridSamples.DisplayLayout.Bands(0)
                For Each col In .Columns
                    Dim blnHide As Boolean = True
                    Select Case col.Key
                        Case "Sample_Boolean"
                            If DataTypeID = 2 Then
                                blnHide = False
                                strSampleCol = col.Key
                            End If
                        Case "Sample_Numeric"
                            Select Case DataTypeID
                                Case 7, 8
                                    Dim txt As New Infragistics.Win.UltraWinEditors.UltraNumericEditor
                                    txt.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals
                                    If DataTypeID = 7 Then
                                        txt.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Integer
                                        ' Integer samples accept an optional minus sign and up to
                                        ' five digits.
                                        txt.MaskInput = "-nnnnn"
                                    Else
                                        txt.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double
                                        txt.MaskInput = NumberDecimalFormat()
                                    End If
                                    txt.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always
                                    col.EditorComponent = txt
                                    blnHide = False
                                    strSampleCol = col.Key
                            End Select
                    End Select
                    col.Hidden = blnHide
                Next

            End With

            Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
            For Each row In gridSamples.Rows
                ' Rows of other questions stay in the table and the grid but are hidden; matching
                ' rows get their saved flag colour back.
                If row.Cells("AssessmentQuestionID").Value <> AssessmentQuestionID Then
                    row.Hidden = True
                Else
                    '   color background of sample according to qaflag
                    '   note that only min, max constraints can generate a qaflag
                    If Not IsNull(row.Cells("Recommended_QAFlagID").Value) And Not IsNull(strSampleCol) Then
                        With row.Cells(strSampleCol)
                            .Appearance.BackColor = QAFlagColour(row.Cells("Recommended_QAFlagID").Value)
                            .Appearance.ForeColor = Color.White
                        End With
                    End If
                End If
                ' Set filter: index 0 (or -1 when nothing is selected) shows SampleNo 1 and rows
                ' whose SampleNo is empty, since NullToZero turns that into 0. Any other index n
                ' shows SampleNo n + 1, so the third set (index 2) keeps SampleNo 3.
                If cboSampleSet.SelectedIndex <= 0 Then
                    If NullToZero(row.Cells("SampleNo").Value) > 1 Then
                        row.Hidden = True
                    End If
                Else
                    If NullToZero(row.Cells("SampleNo").Value) <> cboSampleSet.SelectedIndex + 1 Then
                        row.Hidden = True
                    End If
                End If

            Next
            UpdateSampleSummary()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSamplesDialog FillGrid", eErrorLevel.medium)
        End Try
    End Sub
    ''' <summary>
    ''' Recomputes the summary text for the selected set with the chosen summary type; the set
    ''' number is SelectedIndex + 1, the same numbering used for new rows.
    ''' </summary>
    Private Sub UpdateSampleSummary()
        Try
            txtSummary.Text = Response.GetSampleSummary(DataTypeID, AssessmentQuestionID, cboSampleSummary.Value,
                                                        SamplesDataTable, cboSampleSet.SelectedIndex + 1).ToString
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSamplesDialog UpdateSampleSummary", eErrorLevel.medium)
        End Try
    End Sub
    Private Sub gridSamples_AfterCellUpdate(sender As Object, e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles gridSamples.AfterCellUpdate
        ' Commits the edit to SamplesDataTable first, so the constraint check and the summary,
        ' which reads the table, see the new value.
        e.Cell.Row.Update()
        If e.Cell.Column.Key = strSampleCol Then
            CheckRowConstraints(e.Cell.Row)
            UpdateSampleSummary()
        End If
    End Sub

    ''' <summary>
    ''' Save: if a set is short of samples the message shows the minimum count; otherwise the
    ''' comment text and return value are built and the dialog closes with OK.
    ''' </summary>
    Private Sub btnEnterSummary_Click(sender As Object, e As EventArgs) Handles btnEnterSummary.Click
        Try
            If Not ValidateNumberOfSamples() Then
                CustomMessageBox(myResources.LookupResource("MSG_MinSampleCount").Replace("{MINCOUNT}", MinSampleCount.ToString),
                                  ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Else
                SampleText = GetSampleCommentText()
                ReturnValue = GetReturnValue()
                DialogResult = DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSamplesDialog FillGrid", eErrorLevel.medium)
        End Try
    End Sub

    ''' <summary>
    ''' Counts rows not hidden, which after FillGrid are the selected set of this question only.
    ''' </summary>
    Private Function GetTotalNoOfSamples() As Integer
        Return (From r In gridSamples.Rows Where r.Hidden = False).Count
    End Function
    ''' <summary>
    ''' With at most one set, returns the values of visible samples flagged 3, joined by commas (for
    ''' example "12, 15"). If there are none, or there are several sets, it builds one "Sample X:
    ''' summary from a count of n" part per set with samples.
    ''' </summary>
    Private Function GetSampleCommentText() As String
        Dim strText As String = ""
        If cboSampleSet.Items.Count <= 1 Then
            '   check for failing samples in set 1
            Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
            For Each row In gridSamples.Rows
                If Not row.Hidden Then
                    '   if the current sample is rejected flag it
                    If Not IsNull(row.Cells("Recommended_QAFlagID").Value) Then
                        If row.Cells("Recommended_QAFlagID").Value = 3 Then
                            If strText = "" Then
                                strText = row.Cells(strSampleCol).Value
                            Else
                                strText += ", " & row.Cells(strSampleCol).Value
                            End If
                        End If
                    End If
                End If
            Next
            If Not String.IsNullOrWhiteSpace(strText) Then
                Return strText
            End If
        End If
        '   reset for review totals only
        strText = ""
        For intSetNo As Integer = 1 To cboSampleSet.Items.Count
            Dim strSetText As String = "Sample " & ConvertNumberToAlpha(intSetNo) & ": "
            strSetText += Response.GetSampleSummary(DataTypeID, AssessmentQuestionID, cboSampleSummary.Value, SamplesDataTable, intSetNo).ToString
            Dim intCount As Integer = GetNoOfSamplesInSet(intSetNo)
            strSetText += " from a count of " & CStr(intCount)
            '   only record the first sample if it exists
            If intSetNo = 1 And intCount > 0 Then
                strText = strSetText
            ElseIf intCount > 0 Then
                strText += ", " & strSetText
            End If
        Next
        Return strText
    End Function

    ''' <summary>
    ''' Passes when no minimum is set or the selected set has no visible rows. Otherwise every set
    ''' from 1 to the combo count must reach the minimum, so a minimum of 3 with sets holding 3 and
    ''' 2 samples fails.
    ''' </summary>
    Private Function ValidateNumberOfSamples() As Boolean
        If MinSampleCount < 1 Then Return True

        '   allow cancel without samples (will not save to database)
        If GetTotalNoOfSamples() = 0 Then Return True

        Dim blnValid As Boolean = True
        For intSet As Integer = 1 To cboSampleSet.Items.Count
            If GetNoOfSamplesInSet(intSet) < MinSampleCount Then
                blnValid = False
            End If
        Next
        Return blnValid
    End Function

    ''' <summary>
    ''' Calls GetSampleSummary with summary type 1 for the given set and uses its Value as that
    ''' set's row count.
    ''' </summary>
    Private Function GetNoOfSamplesInSet(sampleNo As Integer) As Integer
        Return Response.GetSampleSummary(DataTypeID, AssessmentQuestionID, 1, SamplesDataTable, sampleNo).Value
    End Function

    ''' <summary>
    ''' Returns the summary text. Only for data type 7 with a non-blank ReturnValue already present
    ''' is that earlier value converted with CInt and returned instead.
    ''' </summary>
    Private Function GetReturnValue() As Object

        Dim objValue As Object = txtSummary.Text
        '   note that return value may not contain sample summary if value is numeric
        If Not String.IsNullOrWhiteSpace(ReturnValue) Then
            If DataTypeID = 7 Then
                objValue = CInt(ReturnValue)
            End If
        End If
        Return objValue
    End Function

    ''' <summary>
    ''' Enter adds the current value as a sample, resets the control to 0 and highlights it so the
    ''' next number types straight over it.
    ''' </summary>
    Private Sub numSample_KeyUp(sender As Object, e As KeyEventArgs) Handles numSample.KeyUp
        If e.KeyCode = Keys.Enter Then
            EnterSampleNumber(numSample.Value)
            numSample.Value = 0
            SelectNumControl()
        End If

    End Sub

    ''' <summary>
    ''' Common entry point for numeric samples from the keyboard, instrument events, the reading
    ''' button and the selection popup; a value that is not numeric adds nothing.
    ''' </summary>
    Private Sub EnterSampleNumber(num As Object)
        If IsNumeric(num) Then
            Dim row As DataRow = SamplesDataTable.NewRow
            row("AssessmentQuestionID") = AssessmentQuestionID
            ' New rows belong to the selected set, numbered SelectedIndex + 1.
            row("SampleNo") = cboSampleSet.SelectedIndex + 1
            row("Sample_Numeric") = num
            If CurrentCheckPostfix > 0 Then
                ' The Postfix column is created the first time a postfixed sample is added.
                If Not SamplesDataTable.Columns.Contains("Postfix") Then SamplesDataTable.Columns.Add("Postfix")
                row("Postfix") = CurrentCheckPostfix
            End If
            SamplesDataTable.Rows.Add(row)
            ' The row just added to the bound table is taken to be the last grid row and is
            ' checked against the constraints.
            CheckRowConstraints(gridSamples.Rows(gridSamples.Rows.Count - 1))
            UpdateSampleSummary()
            Dim col As Infragistics.Win.UltraWinGrid.UltraGridColumn
            ' Hides the Postfix column, which may only now have appeared in the grid.
            With gridSamples.DisplayLayout.Bands(0)
                For Each col In .Columns
                    If col.Header.Caption = "Postfix" Then col.Hidden = True
                Next
            End With
        End If

    End Sub

    ''' <summary>
    ''' Each Yes or No pick adds a row storing the selected index. Resetting to -1 lets the same
    ''' answer be picked again, and the -1 guard ignores the event raised by that reset.
    ''' </summary>
    Private Sub cboSample_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSample.SelectedIndexChanged
        If cboSample.SelectedIndex <> -1 Then
            Dim row As DataRow = SamplesDataTable.NewRow
            row("AssessmentQuestionID") = AssessmentQuestionID
            row("SampleNo") = cboSampleSet.SelectedIndex + 1
            row("Sample_Boolean") = cboSample.SelectedIndex
            SamplesDataTable.Rows.Add(row)
            CheckRowConstraints(gridSamples.Rows(gridSamples.Rows.Count - 1))
            UpdateSampleSummary()
            cboSample.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Tests every constraint row: the first passing row (Result 1) gives its QAFlagID. If none
    ''' passes but a row with QAFlagID 1 failed, the flag becomes 3. Rows left at -1 affect nothing.
    ''' </summary>
    Private Sub CheckRowConstraints(row As Infragistics.Win.UltraWinGrid.UltraGridRow)
        '   check current row against constraint parameters
        '   color background if sample is at a constraint limit
        '   if the sample is outside the constraints set the sample row qaflag
        '   and color the sample
        '   note that only qaflags can be generated from sample constraints (incl values and formulas)

        Try
            ' The cell's normal colour is taken from the ResponseQuestionID cell, and the old flag
            ' is cleared so a value that now meets the constraints loses its earlier flag.
            row.Cells(strSampleCol).Appearance.BackColor = row.Cells("ResponseQuestionID").Appearance.BackColor
            row.Cells(strSampleCol).Appearance.ForeColor = SystemColors.ControlText
            row.Cells("Recommended_QAFlagID").Value = System.DBNull.Value

            ' Example: value 25 against row A (min 10, max 20, flag 1) and row B (min 20, max 30,
            ' flag 2). A fails and sets blnLimit, B passes and is collected, so the flag is 2.
            ' Without B it would be 3.
            Dim col As New Collection
            If SampleConstraints.Rows.Count > 0 And Not IsNull(row.Cells(strSampleCol).Value) Then
                Dim value As Object = row.Cells(strSampleCol).Value
                Dim NegativeRow As DataRow = Nothing
                Dim blnLimit As Boolean = False
                For Each rowSC As DataRow In SampleConstraints.Rows
                    '   0 = fail
                    '   1 = constraint limit
                    Dim Result As Integer = -1
                    Select Case DataTypeID
                        Case 2 '   boolean
                            ' A boolean constraint is skipped, leaving Result at -1, when its
                            ' boolean value is empty, even if formula limits are present.
                            If IsNull(rowSC("SampleConstraint_Boolean")) Then
                            Else
                                If CBool(value) = rowSC("SampleConstraint_Boolean") Then
                                    Result = 1
                                End If
                                If Not IsNull(rowSC("SampleConstraint_Formula_Min")) Then
                                    If CBool(value) > CBool(CalculateSampleFormula(rowSC("SampleConstraint_Formula_Min"))) Then
                                        Result = 0
                                    Else
                                        Result = 1
                                    End If
                                End If
                                If Result <> 0 Then
                                    If Not IsNull(rowSC("SampleConstraint_Formula_Max")) Then
                                        If CBool(value) < CBool(CalculateSampleFormula(rowSC("SampleConstraint_Formula_Max"))) Then
                                            Result = 0
                                        Else
                                            Result = 1
                                        End If
                                    End If
                                End If
                            End If
                        Case 7, 8
                            ' Numeric limits apply in order: minimum, then maximum only if the
                            ' minimum did not fail. With min 5 and max 10, a value of 12 passes
                            ' the minimum (1) and fails the maximum (0).
                            If Not IsNull(rowSC("SampleConstraint_Numeric_Min")) Then
                                If NullToZero(value) < rowSC("SampleConstraint_Numeric_Min") Then
                                    Result = 0
                                Else
                                    Result = 1
                                End If
                            End If
                            If Result <> 0 Then
                                If Not IsNull(rowSC("SampleConstraint_Numeric_Max")) Then
                                    If NullToZero(value) > rowSC("SampleConstraint_Numeric_Max") Then
                                        Result = 0
                                    Else
                                        Result = 1
                                    End If
                                End If
                            End If
                            ' Do we have a formula constraint?
                            If Result <> 0 AndAlso Not IsNull(rowSC("SampleConstraint_Formula_Min")) Then
                                Dim constraintMin = CalculateSampleFormula(rowSC("SampleConstraint_Formula_Min"))
                                If constraintMin IsNot Nothing AndAlso NullToZero(value) < constraintMin Then
                                    Result = 0
                                Else
                                    Result = 1
                                End If
                            End If
                            If Result <> 0 Then
                                If Not IsNull(rowSC("SampleConstraint_Formula_Max")) Then
                                    Dim constraintMax = CalculateSampleFormula(rowSC("SampleConstraint_Formula_Max"))
                                    If constraintMax IsNot Nothing AndAlso NullToZero(value) > constraintMax Then
                                        Result = 0
                                    Else
                                        Result = 1
                                    End If
                                End If
                            End If
                        ' List and checklist types run no tests, so their rows keep Result at -1.
                        Case 9
                            '   no constraint for lists
                        Case 10
                            '   no constraint for checklists
                    End Select
                    If Result = 1 Then
                        '   constraint limit
                        col.Add(rowSC, Nothing, Nothing, Nothing)
                    Else
                        '    qaflag 1 is green (no constraint violation)
                        If NullToZero(rowSC("QAFlagID")) = 1 And Result = 0 Then
                            blnLimit = True
                        End If
                    End If
                Next
                If col.Count > 0 Then
                    ' VB collections are 1-based, so col(1) is the first passing constraint in
                    ' table order.
                    row.Cells("Recommended_QAFlagID").Value = col(1).Item("QAFlagID")
                ElseIf blnLimit Then
                    row.Cells("Recommended_QAFlagID").Value = 3
                End If

                If Not IsNull(row.Cells("Recommended_QAFlagID").Value) Then
                    row.Cells(strSampleCol).Appearance.BackColor = QAFlagColour(row.Cells("Recommended_QAFlagID").Value)
                End If

                ' White text is used whenever a flag colour replaced the normal background.
                If row.Cells(strSampleCol).Appearance.BackColor <> row.Cells("ResponseQuestionID").Appearance.BackColor Then
                    row.Cells(strSampleCol).Appearance.ForeColor = Color.White
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSamplesDialog CheckRowConstraints", eErrorLevel.medium)
        End Try
    End Sub

    ''' <summary>
    ''' A new summary type recomputes the displayed summary at once.
    ''' </summary>
    Private Sub cboSampleSummary_ValueChanged(sender As Object, e As EventArgs) Handles cboSampleSummary.ValueChanged
        UpdateSampleSummary()
    End Sub

    ''' <summary>
    ''' Only the sample column is protected; a blank entry there cancels the edit and leaves the
    ''' previous value.
    ''' </summary>
    Private Sub gridSamples_BeforeCellUpdate(sender As Object, e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) Handles gridSamples.BeforeCellUpdate
        '   prevent blank entry
        If IsNull(e.NewValue) And e.Cell.Column.Key = strSampleCol Then
            CustomMessageBox(myResources.LookupResource("MSG_TextBlank"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Delete removes one selected row after a confirmation that defaults to No. A row with a
    ''' ResponseSampleID is also deleted through Sample, and Delete(False) skips the grid's own
    ''' prompt.
    ''' </summary>
    Private Sub gridSamples_KeyUp(sender As Object, e As KeyEventArgs) Handles gridSamples.KeyUp
        '   handle delete
        If e.KeyCode = Keys.Delete Then
            If gridSamples.Selected.Rows.Count = 1 Then
                If CustomMessageBox(myResources.LookupResource("MSG_ConfirmDelete"), ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    With gridSamples.Selected.Rows(0)
                        If Not IsNull(.Cells("ResponseSampleID").Value) Then
                            Sample.DeleteResponseSample(.Cells("ResponseSampleID").Value)
                        End If
                        .Delete(False)
                        UpdateSampleSummary()
                    End With
                End If
            End If
        End If
    End Sub

    Private Sub btnNewSet_Click(sender As Object, e As EventArgs) Handles btnNewSet.Click
        ' A new set is added only when the selected set already holds a sample for this question,
        ' so empty sets cannot pile up; selecting the new entry refills the grid.
        Dim rows As DataRow() = gridSamples.DataSource.Select("AssessmentQuestionID = " & CStr(AssessmentQuestionID) & " AND SampleNo = " & CStr(cboSampleSet.SelectedIndex + 1))
        If rows.Length > 0 Then
            cboSampleSet.Items.Add(ConvertNumberToAlpha(cboSampleSet.Items.Count + 1))
            cboSampleSet.SelectedIndex = cboSampleSet.Items.Count - 1
        End If
    End Sub

    ''' <summary>
    ''' Each set change rebuilds the grid filter and the summary for the chosen set.
    ''' </summary>
    Private Sub cboSampleSet_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSampleSet.SelectedIndexChanged
        FillGrid()
    End Sub

    ''' <summary>
    ''' Takes a reading through clsInstrument on demand, separate from the event-driven handler. A
    ''' single value, or the first column of each row of a returned table, is rounded to the
    ''' control's decimals (2 places turn 3.14159 into 3.14) and added as a sample.
    ''' </summary>
    Private Sub btnInstrumentReading_Click(sender As Object, e As EventArgs) Handles btnInstrumentReading.Click
        Try
            Dim Instrument As New clsInstrument(InstrumentID)
            If Instrument.ReturnType = clsInstrument.eReturnType.SingleValue Then
                Dim Value = Instrument.GetReadingValue()
                '   note that a null value is returned from an invalid reading value
                If Value IsNot Nothing Then
                    EnterSampleNumber(Math.Round(NullToZero(Value), numSample.DecimalPlaces))
                End If
            ElseIf Instrument.ReturnType = clsInstrument.eReturnType.DataTable Then
                Dim ArrayValues As Object = Instrument.GetReadingObject
                '   note that a null value is returned from an invalid reading value
                If ArrayValues IsNot Nothing Then
                    Dim dt As DataTable = ArrayValues
                    If dt.Rows.Count > 0 Then
                        For Each Row As DataRow In dt.Rows
                            EnterSampleNumber(Math.Round(NullToZero(Row(0)), numSample.DecimalPlaces))
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSamplesDialog btnInstrumentReading_Click", eErrorLevel.medium)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces [Response(id)], [Score(id)] and [Header(id)] tokens with values from the response
    ''' and header tables, then evaluates the result. For example, with CurrentCheckPostfix 2,
    ''' [Response(15)] takes the Response_2 value of the row whose AssessmentSourceID is 15.
    ''' </summary>
    Private Function CalculateSampleFormula(formula As String) As Object
        Try

            Dim strResponse As String = "Response"
            Dim strAssessmentSourceID As String
            Dim strResponseXXX As String
            Dim strScoreXXX As String

            If CurrentCheckPostfix > 0 Then
                strAssessmentSourceID = "AssessmentSourceID"
                strResponseXXX = "Response_" & CurrentCheckPostfix
                strScoreXXX = "Score_" & CurrentCheckPostfix
            Else
                strAssessmentSourceID = "AssessmentQuestionID"
                strResponseXXX = "Response"
                strScoreXXX = "Score"
            End If

            If QuestionResponsesDataTable.Rows.Count > 0 Then
                For Each Row As DataRow In QuestionResponsesDataTable.Rows
                    Dim strToken As String = "[Response(" & Row(strAssessmentSourceID).ToString & ")]"
                    If formula.Contains(strToken) Then
                        formula = formula.Replace(strToken, FormulaReplaceText(Row(strResponseXXX).ToString))
                    End If
                    strToken = "[Score(" & Row(strAssessmentSourceID).ToString & ")]"
                    If formula.Contains(strToken) Then
                        formula = formula.Replace(strToken, FormulaReplaceText(Row(strScoreXXX).ToString))
                    End If
                Next
            End If

            If HeaderDataTable.Rows.Count > 0 Then
                For Each Row As DataRow In HeaderDataTable.Rows
                    Dim strToken As String = "[Header(" & Row("AssessmentHeaderID").ToString & ")]"
                    If formula.Contains(strToken) Then
                        formula = formula.Replace(strToken, FormulaReplaceText(Row(strResponse).ToString))
                    End If
                Next
            End If

            Dim calcValue = calcFormula.Calculate(formula)
            ' An evaluation error returns DBNull, while an exception returns Nothing, which the
            ' numeric checks treat as no limit.
            If calcValue.IsError Then
                ErrLog.WriteToErrLog(Nothing, "frmAssessment CalculateSampleFormula IsError=True", eErrorLevel.medium, formula, True)
                Return DBNull.Value
            End If
            Return calcValue.Value
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment CalculateSampleFormula", eErrorLevel.medium, formula, True)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Opens the selection popup with the acceptable range. Decimal mode follows the DataTypeID of
    ''' the question's response row, and each returned string is trimmed and passed to
    ''' EnterSampleNumber, which drops anything that is not numeric.
    ''' </summary>
    Private Sub btnSampleSelection_Click(sender As Object, e As EventArgs) Handles btnSampleSelection.Click
        Try
            Dim frmCombo = New frmComboPopup
            frmCombo.SampleSelection = True
            frmCombo.Title = "Sample Selection"
            Dim fontSize As Single = QMSSettings("FontSize")
            frmCombo.Font = New Font("Verdana", fontSize)
            frmCombo.StartPosition = FormStartPosition.CenterScreen
            frmCombo.AcceptableSampleMin = intAcceptableMin
            frmCombo.AcceptableSampleMax = intAcceptableMax
            Dim rows() As DataRow
            If CurrentCheckPostfix > 0 Then
                rows = QuestionResponsesDataTable.Select("AssessmentSourceID = " & CStr(AssessmentQuestionID))
            Else
                rows = QuestionResponsesDataTable.Select("AssessmentQuestionID = " & CStr(AssessmentQuestionID))
            End If
            Dim dataType = rows(0)("DataTypeID")
            If dataType = 7 Then
                frmCombo.NumericDecimal = False
            ElseIf dataType = 8 Then
                frmCombo.NumericDecimal = True
            End If

            ' Samples are added only when the popup closes with OK, and the popup is owned by the
            ' main MDI form.
            If frmCombo.ShowDialog(myForms.AppMDIForm) = Windows.Forms.DialogResult.OK Then
                For Each strSample As String In frmCombo.SelectedSamples
                    strSample = strSample.Trim
                    EnterSampleNumber(strSample)
                Next
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment btnSampleSelection_Click", eErrorLevel.medium)
        End Try
    End Sub

    ''' <summary>
    ''' Dialog title and Save button text come from the resource lookup.
    ''' </summary>
    Private Sub SetCaptions()

        Text = myResources.LookupResource("CAP_RecordSamples")
        btnEnterSummary.Text = myResources.LookupResource("CAP_Save")

    End Sub

End Class

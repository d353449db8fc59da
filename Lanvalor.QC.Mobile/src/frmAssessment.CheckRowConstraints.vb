' Re-evaluates one assessment grid row after its response changes. It first clears the row's QA
' flag, score and colours, then derives a score from the response where the question's score
' calculation type asks for one. The response is then tested against every constraint row in
' _questionConstraints for that question. Met constraints go to VerifyRowConstraints; if none are
' met but a Pass constraint was missed, the row is flagged Fail instead. The resulting flag sets
' the response colour, and in the two multi-check formats the Summary cell is tested against the
' same constraints and coloured the same way, while rows without constraints but with a system
' question go to CheckRowSystemQuestion.
Imports System.Data.SqlClient
Imports System.Linq
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports Lanvalor.QC.Common.SystemGlobals
Imports Lanvalor.QC.Common.eStateMachineTypes
Imports Lanvalor.QC.Common.eQueueLockTypes
Imports Lanvalor.QC.Common.eDataLookups
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Common.frmMessage
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports Enumerators = Lanvalor.QC.Common.Enumerators

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

#Region "Event Handlers"

#Region "Form Events"
#End Region

#Region "Toolbar"
#End Region

#Region "Queue Menu"
#End Region

#End Region

#Region "Private Subs and Functions"

#Region "Form Level Subs and Functions"
#Region "Validation"
    Private Sub CheckRowConstraints(row As UltraGridRow, grid As UltraGrid, Optional ShowFailurePopup As Boolean = True)
        Try
            Dim responseColumn As String
            Dim scoreColumn As String
            Dim sourceColumn As String
            Dim qaFlagColumn As String
            Dim dontChangeColumn As String
            Dim lookupColumn As String

            ' gridMultiCheck holds one column set per check, chosen by _currentCheckSuffix; with a
            ' suffix of 2, for example, the response is read from Response_2 and the flag is
            ' written to QAFlagID_2. Other grids use fixed column names. The column held in
            ' sourceColumn is the one whose value is matched against the constraints'
            ' AssessmentQuestionID.
            If grid.Name = gridMultiCheck.Name Then
                responseColumn = "Response" & "_" & _currentCheckSuffix
                scoreColumn = "Score" & "_" & _currentCheckSuffix
                sourceColumn = "AssessmentSourceID"
                qaFlagColumn = "QAFlagID" & "_" & _currentCheckSuffix
                dontChangeColumn = "AttributeText"
                lookupColumn = "LookupSourceID"
            Else
                responseColumn = "Response"
                scoreColumn = "Score"
                sourceColumn = "AssessmentQuestionID"
                qaFlagColumn = "Recommended_QAFlagID"
                dontChangeColumn = "Question"
                lookupColumn = "LookupAssessmentQuestionID"
            End If

            'we run all this to ensure the sanity checks don't clear the row background
            row.Cells(responseColumn).Appearance.BackColor = row.Cells(sourceColumn).Appearance.BackColor
            ' Clearing the flag and score first means a response that now meets nothing ends with
            ' both empty, rather than keeping the previous result. The text is set back to
            ' ControlText because the white text applied further down is only ever added in this
            ' method, never removed.
            row.Cells(responseColumn).Appearance.ForeColor = SystemColors.ControlText
            row.Cells(qaFlagColumn).Value = DBNull.Value
            row.Cells(scoreColumn).Value = DBNull.Value
            ' Summary colours are reset in both multi-check formats, as the summary is checked in
            ' each.
            If _assessmentFormat = SystemGlobals.eAssessmentFormat.MultiCheck OrElse _assessmentFormat = SystemGlobals.eAssessmentFormat.MultiCheckSummary Then
                ' The Summary cell gets the same colour reset, but its Summary_QAFlagID is not
                ' cleared here, so only a newly met summary constraint changes that flag.
                row.Cells("Summary").Appearance.BackColor = row.Cells(sourceColumn).Appearance.BackColor
                row.Cells("Summary").Appearance.ForeColor = SystemColors.ControlText
            End If

            ' CheckScore becomes True only for the percentage-of-sample calculation; the
            ' constraints are then tested against the computed score rather than against the raw
            ' count that was entered.
            Dim CheckScore As Boolean = False
            If Not IsNull(row.Cells(responseColumn).Value) Then
                ' A null ScoreCalculationID becomes 0 through NullToZero and falls into Case Else,
                ' which leaves the score empty.
                Select Case NullToZero(row.Cells("ScoreCalculationID").Value)
                    Case SystemGlobals.eScoreCalculationTypes.Value
                        'Set score value to response (max 100%)
                        Dim value As Single = NullToZero(row.Cells(responseColumn).Value)
                        ' Worked example: a response of 120 is capped to 100, and 45.67 is stored
                        ' as 45.7 after rounding to one decimal place.
                        If value > 100 Then
                            value = 100
                        End If
                        row.Cells(scoreColumn).Value = Math.Round(value, 1)
                    Case SystemGlobals.eScoreCalculationTypes.PercentageOfSample
                        'Set score value to percentage of sample
                        Dim SampleSize As Single = 0
                        Dim ResponseValue As Single = NullToZero(row.Cells(responseColumn).Value)
                        ' The sample size is the response, in the same column, of the first row in
                        ' the grid's table whose Sys_Question starts with Sample. If there is no
                        ' such row, or its response is empty or zero, SampleSize stays 0.
                        Dim r() As DataRow = CType(grid.DataSource, DataTable).Select("Sys_Question Like 'Sample%'")
                        If r.Length > 0 Then
                            SampleSize = NullToZero(r(0)(responseColumn))
                        End If
                        ' Worked example: 7 out of a sample of 20 gives 35, and 25 out of 20 gives
                        ' 125, which is capped to 100. With no sample size the score stays null,
                        ' yet CheckScore is still set below, so the constraints then test that
                        ' null score.
                        If SampleSize > 0 Then
                            Dim value As Single = (ResponseValue / SampleSize) * 100
                            If value > 100 Then
                                value = 100
                            End If
                            row.Cells(scoreColumn).Value = Math.Round(value, 1)
                        End If
                        CheckScore = True
                    Case Else
                        'Do nothing
                End Select
            End If

            ' The cell value is concatenated straight into the filter expression. For
            ' gridMultiCheck it is the AssessmentSourceID value that selects the constraint rows.
            Dim AssessmentConstraintsToTest() As DataRow = _questionConstraints.Select("AssessmentQuestionID = " & row.Cells(sourceColumn).Value)
            ' Collects the constraint DataRows whose condition the response meets; these are what
            ' VerifyRowConstraints receives.
            Dim ConstraintFailures As New Collection

            ' A row that has constraints but no DataTypeID matches neither this branch nor the
            ' ElseIf. It keeps the cleared flag and score, and nothing else happens.
            If AssessmentConstraintsToTest.Length > 0 And Not IsNull(row.Cells("DataTypeID").Value) Then
                Dim response As Object
                If CheckScore Then
                    response = row.Cells(scoreColumn).Value
                Else
                    response = row.Cells(responseColumn).Value
                End If
                ' For the arrival pack barcode question, leading zeros are stripped before the
                ' comparison, so 000123 is tested as 123; a response made only of zeros becomes an
                ' empty string.
                If Not IsNull(row.Cells("Sys_Question").Value) AndAlso row.Cells("Sys_Question").Value = "PackBarcode_Arrival" AndAlso ConvString(response).Length > 0 AndAlso response.ToString().StartsWith("0") Then
                    response = response.ToString().TrimStart("0"c)
                End If
                ' Set when a constraint carrying the Pass flag was evaluated and not met. It only
                ' matters when no constraint at all was met.
                Dim PassConstraintViolated As Boolean = False
                For Each rowConstraint As DataRow In AssessmentConstraintsToTest
                    ' Three states: -1 means the constraint gave no verdict, 1 that the response
                    ' meets it, and 0 that it does not. Tests written as If constraintViolated
                    ' Then treat both -1 and 1 as true. A max bound is therefore checked when the
                    ' min bound was met or absent, and skipped once the min bound has already
                    ' given 0.
                    Dim constraintViolated As Integer = -1
                    Dim dataTypeID = CInt(row.Cells("DataTypeID").Value)
                    ' For list questions the data type comes from the row named by the lookup
                    ' column, found by matching it against sourceColumn in the same grid's table.
                    ' If no such row exists, r(0) throws and the whole check ends in the Catch
                    ' block.
                    If row.Cells("DataTypeID").Value = SystemGlobals.eDataTypes.List Then
                        'Get the data type of the list selection
                        Dim sourceID = CInt(row.Cells(lookupColumn).Value)
                        Dim r() As DataRow = grid.DataSource.select(sourceColumn & "='" & sourceID & "'")
                        dataTypeID = CInt(r(0)("DataTypeID"))
                    End If
                    Select Case dataTypeID
                        Case SystemGlobals.eDataTypes.Alphanumeric, SystemGlobals.eDataTypes.Numeric
                            'ConvString is probably not necessary, but we do it anyway as a sanity check
                            Dim value As String = ConvString(response)
                            ' Text constraints compare only the first Constraint_Text_LeftChars
                            ' characters, as formatted by FormatCheckText; a null length becomes
                            ' 0. An equal value meets the constraint. A differing value counts as
                            ' a miss only for a Pass constraint; otherwise it stays at -1 and has
                            ' no effect.
                            If Not IsNull(rowConstraint("Constraint_Text")) Then
                                Dim CheckLength As Integer = NullToZero(rowConstraint("Constraint_Text_LeftChars"))
                                If SystemGlobals.FormatCheckText(value, CheckLength) = SystemGlobals.FormatCheckText(rowConstraint("Constraint_Text"), CheckLength) Then
                                    constraintViolated = 1
                                ElseIf rowConstraint("QAFlagID") = SystemGlobals.eQAFlag.Pass Then
                                    constraintViolated = 0
                                End If
                            ElseIf Not IsNull(rowConstraint("Constraint_Formula_Min")) Then
                                ' When only a formula is given, the response must exactly equal
                                ' the formula result converted to a string.
                                If value = CStr(CalculateFormula(rowConstraint("Constraint_Formula_Min"))) Then
                                    constraintViolated = 1
                                Else
                                    constraintViolated = 0
                                End If
                            End If
                        Case SystemGlobals.eDataTypes.TrueFalse
                            ' Any non-zero response counts as true, and a null response counts as
                            ' false.
                            Dim value = NullToZero(response) <> 0
                            If Not IsNull(rowConstraint("Constraint_Boolean")) Then
                                ' A mismatch leaves -1 here, so a formula bound below can still
                                ' decide the result.
                                If value = rowConstraint("Constraint_Boolean") Then
                                    constraintViolated = 1
                                End If
                                If Not IsNull(rowConstraint("Constraint_Formula_Min")) Then
                                    ' Boolean bounds follow VB ordering, in which True converts to
                                    ' -1 and so compares below False.
                                    If value > CBool(CalculateFormula(rowConstraint("Constraint_Formula_Min"))) Then
                                        constraintViolated = 0
                                    Else
                                        constraintViolated = 1
                                    End If
                                End If
                                If constraintViolated Then
                                    If Not IsNull(rowConstraint("Constraint_Formula_Max")) Then
                                        If value < CBool(CalculateFormula(rowConstraint("Constraint_Formula_Max"))) Then
                                            constraintViolated = 0
                                        Else
                                            constraintViolated = 1
                                        End If
                                    End If
                                End If
                            End If
                        Case SystemGlobals.eDataTypes.Date, SystemGlobals.eDataTypes.DateTime, SystemGlobals.eDataTypes.Time
                            ' An empty or unparseable date leaves the whole method, not just this
                            ' constraint. Later constraints, the Fail rule and the colouring are
                            ' all skipped for this row.
                            If IsNull(response) Then
                                Exit Sub
                            End If
                            If Not IsDate(response) Then
                                Exit Sub
                            End If
                            Dim value = CDate(response)
                            If Not IsNull(rowConstraint("Constraint_Date_TypeID")) Then
                                Dim ConstraintDate As DateTime
                                ' Other date types are resolved by DataLookupID, and an answer in
                                ' the header grid is preferred over one in the current grid. If
                                ' neither grid has a matching row, DateRows(0) throws and the
                                ' Catch block logs it.
                                If rowConstraint("Constraint_Date_TypeID") = Enumerators.DataType.CurrentDate Then
                                    ConstraintDate = Date.Today
                                Else
                                    Dim ConstraintDateTypeID As Integer = rowConstraint("Constraint_Date_TypeID")
                                    Dim DateHeaderRows() As DataRow = gridHeader.DataSource.Select("DataLookupID='" & ConstraintDateTypeID & "'")
                                    Dim DateRows() As DataRow = grid.DataSource.select("DataLookupID='" & ConstraintDateTypeID & "'")
                                    If DateHeaderRows.Length > 0 Then
                                        ConstraintDate = DateHeaderRows(0)("ResponseText")
                                    Else
                                        ConstraintDate = DateRows(0)("ResponseText")
                                    End If
                                End If
                                If Not IsNull(rowConstraint("Constraint_Date_MinValue")) Then
                                    ' Min and max are day offsets from the reference date. Worked
                                    ' example: with the reference date today, min -7 and max 0, a
                                    ' response three days ago meets the constraint (1). One eight
                                    ' days ago gives 0 at the min. One tomorrow passes the min but
                                    ' fails the max, giving 0.
                                    Dim limitDate As DateTime = ConstraintDate.AddDays(rowConstraint("Constraint_Date_MinValue"))
                                    If value < limitDate Then
                                        constraintViolated = 0
                                    Else
                                        constraintViolated = 1
                                    End If
                                End If
                                If constraintViolated Then
                                    If Not IsNull(rowConstraint("Constraint_Date_MaxValue")) Then
                                        Dim limitDate As DateTime = ConstraintDate.AddDays(rowConstraint("Constraint_Date_MaxValue"))
                                        If value > limitDate Then
                                            constraintViolated = 0
                                        Else
                                            constraintViolated = 1
                                        End If
                                    End If
                                End If
                            End If
                            ' Formula bounds run after the day-offset bounds and, when present,
                            ' replace their result rather than combining with it.
                            If Not IsNull(rowConstraint("Constraint_Formula_Min")) Then
                                If value < CDate(CalculateFormula(rowConstraint("Constraint_Formula_Min"))) Then
                                    constraintViolated = 0
                                Else
                                    constraintViolated = 1
                                End If
                            End If
                            If constraintViolated Then
                                If Not IsNull(rowConstraint("Constraint_Formula_Max")) Then
                                    If value > CDate(CalculateFormula(rowConstraint("Constraint_Formula_Max"))) Then
                                        constraintViolated = 0
                                    Else
                                        constraintViolated = 1
                                    End If
                                End If
                            End If
                        Case SystemGlobals.eDataTypes.Integer, SystemGlobals.eDataTypes.Decimal
                            If Not IsNull(rowConstraint("Constraint_Numeric_Min")) Then
                                ' Worked example: min 5, max 10. A response of 7 passes the min
                                ' (1) and is not above 10, so it stays 1 and the constraint is
                                ' met. 12 passes the min but gives 0 at the max. 3 gives 0 at the
                                ' min, and the max is skipped. A null response counts as 0.
                                If NullToZero(response) < CSng(rowConstraint("Constraint_Numeric_Min")) Then
                                    constraintViolated = 0
                                Else
                                    constraintViolated = 1
                                End If
                            End If
                            If constraintViolated Then
                                If Not IsNull(rowConstraint("Constraint_Numeric_Max")) Then
                                    If NullToZero(response) > CSng(rowConstraint("Constraint_Numeric_Max")) Then
                                        constraintViolated = 0
                                    Else
                                        constraintViolated = 1
                                    End If
                                End If
                            End If
                            ' Formula bounds follow the same pattern and overwrite the fixed-bound
                            ' result. A formula that yields null is ignored and leaves the earlier
                            ' verdict.
                            If Not IsNull(rowConstraint("Constraint_Formula_Min")) Then
                                Dim value2 = CalculateFormula(rowConstraint("Constraint_Formula_Min"))
                                If Not IsNull(value2) Then
                                    If NullToZero(response) < NullToZero(value2) Then
                                        constraintViolated = 0
                                    Else
                                        constraintViolated = 1
                                    End If
                                End If
                            End If
                            If constraintViolated Then
                                If Not IsNull(rowConstraint("Constraint_Formula_Max")) Then
                                    Dim value2 = CalculateFormula(rowConstraint("Constraint_Formula_Max"))
                                    If Not IsNull(value2) Then
                                        If NullToZero(response) > NullToZero(value2) Then
                                            constraintViolated = 0
                                        Else
                                            constraintViolated = 1
                                        End If
                                    End If
                                End If
                            End If
                        Case SystemGlobals.eDataTypes.Image, SystemGlobals.eDataTypes.Document
                            ' Image and document responses are ids compared numerically. A null id
                            ' leaves the whole method, as an unreadable date does.
                            If IsNull(response) Then
                                Exit Sub
                            End If
                            ' With Constraint_SourceID the response id must equal it. A different
                            ' positive id counts as a miss only for a Pass constraint.
                            If Not IsNull(rowConstraint("Constraint_SourceID")) Then
                                If NullToZero(response) = rowConstraint("Constraint_SourceID") Then
                                    constraintViolated = 1
                                Else
                                    If NullToZero(rowConstraint("QAFlagID")) = SystemGlobals.eQAFlag.Pass And NullToZero(response) > 0 Then
                                        constraintViolated = 0
                                    End If
                                End If
                            ElseIf Not IsNull(rowConstraint("Constraint_Date_TypeID")) Then
                                ' Here the fallback lookup reads gridAssessment whichever grid is
                                ' being checked, and CurrentDate uses Date.Now including the time.
                                ' If the found row has a null Response, the method is left.
                                Dim ConstraintDateTypeID As Integer = rowConstraint("Constraint_Date_TypeID")
                                Dim DateHeaderRows() As DataRow = gridHeader.DataSource.Select("DataLookupID='" & ConstraintDateTypeID & "'")
                                Dim DateRows() As DataRow = gridAssessment.DataSource.select("DataLookupID='" & ConstraintDateTypeID & "'")
                                Dim ConstraintDate As DateTime
                                If DateHeaderRows.Length > 0 Then
                                    If ConstraintDateTypeID = Enumerators.DataType.CurrentDate Then
                                        ConstraintDate = Date.Now
                                    Else
                                        ConstraintDate = DateHeaderRows(0)("ResponseText")
                                    End If
                                Else
                                    If ConstraintDateTypeID = Enumerators.DataType.CurrentDate Then
                                        ConstraintDate = Date.Now
                                    ElseIf Not IsNull(DateRows(0)("Response")) Then
                                        ConstraintDate = DateRows(0)("ResponseText")
                                    Else
                                        Exit Sub
                                    End If
                                End If
                                If Not IsNull(rowConstraint("Constraint_Date_MinValue")) Then
                                    Dim limitDate As DateTime = ConstraintDate.AddDays(rowConstraint("Constraint_Date_MinValue"))
                                    ' The response itself is converted with CDate, so a value that
                                    ' is not a date throws and is logged by the Catch block.
                                    If CDate(response) < limitDate Then
                                        constraintViolated = 0
                                    Else
                                        constraintViolated = 1
                                    End If
                                End If
                                If constraintViolated Then
                                    If Not IsNull(rowConstraint("Constraint_Date_MaxValue")) Then
                                        Dim limitDate As DateTime = ConstraintDate.AddDays(rowConstraint("Constraint_Date_MaxValue"))
                                        If CDate(response) > limitDate Then
                                            constraintViolated = 0
                                        Else
                                            constraintViolated = 1
                                        End If
                                    End If
                                End If
                            End If
                        Case Else
                            'text can just have date constraints but so as not to overly complicate we use Constraint_Text and Constraint_Text_LeftChars left 5, 8 and 10
                            If Not IsNull(rowConstraint("Constraint_Text")) Then
                                ' Same left-characters comparison as the alphanumeric case, but
                                ' applied to the raw response object instead of its string form.
                                Dim CheckLength As Integer = NullToZero(rowConstraint("Constraint_Text_LeftChars"))
                                If SystemGlobals.FormatCheckText(response, CheckLength) = SystemGlobals.FormatCheckText(rowConstraint("Constraint_Text"), CheckLength) Then
                                    constraintViolated = 1
                                ElseIf rowConstraint("QAFlagID") = SystemGlobals.eQAFlag.Pass Then
                                    constraintViolated = 0
                                End If
                            Else
                                Continue For 'might as well exit here otherwise constraintViolated may be set to 0
                            End If
                    End Select

                    ' Meeting any constraint, whatever its flag, adds it to the failures list. A
                    ' missed Pass constraint only sets the pass flag, and a -1 result does
                    ' neither.
                    If constraintViolated = 1 Then
                        ConstraintFailures.Add(rowConstraint)
                    ElseIf NullToZero(rowConstraint("QAFlagID")) = SystemGlobals.eQAFlag.Pass And constraintViolated = 0 Then
                        PassConstraintViolated = True
                    End If
                Next
                ' Met constraints take priority, and VerifyRowConstraints handles them. Only when
                ' none were met does a missed Pass constraint become Fail, and only for a
                ' non-empty response, so an unanswered question stays unflagged.
                If ConstraintFailures.Count > 0 Then
                    ' ShowFailurePopup is passed through unchanged; this method uses it nowhere
                    ' else.
                    VerifyRowConstraints(grid, ConstraintFailures, row, ShowFailurePopup)
                ElseIf PassConstraintViolated And Not IsNull(row.Cells(responseColumn).Value) Then
                    row.Cells(qaFlagColumn).Value = eQAFlag.Fail
                End If
                ' The colour comes from whatever flag is now in the cell, whether
                ' VerifyRowConstraints set it or the Fail rule above did.
                If Not IsNull(row.Cells(qaFlagColumn).Value) And Not IsNull(row.Cells(responseColumn).Value) Then 'if we have a QA flag set then change colours
                    row.Cells(responseColumn).Appearance.BackColor = SystemGlobals.QAFlagColour(row.Cells(qaFlagColumn).Value)
                End If
                ' Any background other than that of the question text column is treated as a flag
                ' colour and gets white text for contrast.
                If row.Cells(responseColumn).Appearance.BackColor <> row.Cells(dontChangeColumn).Appearance.BackColor Then
                    row.Cells(responseColumn).Appearance.ForeColor = Color.White
                End If
                'also run the constraints and QC on the summary column...
                Select Case _assessmentFormat
                    Case SystemGlobals.eAssessmentFormat.MultiCheck, SystemGlobals.eAssessmentFormat.MultiCheckSummary
                        ' Summary rows whose Multi_SampleSummaryID is Blank are not checked.
                        ' Otherwise the same constraint rows are reused against the Summary value.
                        If NullToZero(row.Cells("Multi_SampleSummaryID").Value) <> eAssessmentQuestions.Blank Then
                            For Each rowConstraint As DataRow In AssessmentConstraintsToTest
                                Dim summaryResponse As Object
                                summaryResponse = row.Cells("Summary").Value
                                If Not IsNull(summaryResponse) Then
                                    Dim constraintViolated As Integer = -1
                                    ' The summary uses the row's own DataTypeID without the list
                                    ' resolution above. It has no date, text or alphanumeric case,
                                    ' so constraints of those types leave the summary result at
                                    ' -1.
                                    Select Case CInt(row.Cells("DataTypeID").Value)
                                        Case SystemGlobals.eDataTypes.TrueFalse
                                            ' The summary holds true/false as text, so Yes maps to
                                            ' 1 and anything else, including No, maps to 0.
                                            If summaryResponse = "Yes" Then
                                                summaryResponse = 1
                                            Else
                                                summaryResponse = 0
                                            End If
                                            If Not IsNull(rowConstraint("Constraint_Boolean")) Then
                                                If NullToZero(summaryResponse) <> 0 = rowConstraint("Constraint_Boolean") Then
                                                    constraintViolated = 1
                                                End If
                                                If Not IsNull(rowConstraint("Constraint_Formula_Min")) Then
                                                    If CBool(summaryResponse) > CBool(CalculateFormula(rowConstraint("Constraint_Formula_Min"))) Then
                                                        constraintViolated = 0
                                                    Else
                                                        constraintViolated = 1
                                                    End If
                                                End If
                                                ' Testing <> 0 behaves the same as the bare tests
                                                ' above: both -1 and 1 go on to the max bound.
                                                If constraintViolated <> 0 Then
                                                    If Not IsNull(rowConstraint("Constraint_Formula_Max")) Then
                                                        If CBool(summaryResponse) < CBool(CalculateFormula(rowConstraint("Constraint_Formula_Max"))) Then
                                                            constraintViolated = 0
                                                        Else
                                                            constraintViolated = 1
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Case SystemGlobals.eDataTypes.Integer, SystemGlobals.eDataTypes.Decimal
                                            If Not IsNull(rowConstraint("Constraint_Numeric_Min")) Then
                                                If NullToZero(summaryResponse) < CSng(rowConstraint("Constraint_Numeric_Min")) Then
                                                    constraintViolated = 0
                                                Else
                                                    constraintViolated = 1
                                                End If
                                            End If
                                            If constraintViolated <> 0 Then
                                                If Not IsNull(rowConstraint("Constraint_Numeric_Max")) Then
                                                    If NullToZero(summaryResponse) > CSng(rowConstraint("Constraint_Numeric_Max")) Then
                                                        constraintViolated = 0
                                                    Else
                                                        constraintViolated = 1
                                                    End If
                                                End If
                                            End If
                                            If Not IsNull(rowConstraint("Constraint_Formula_Min")) Then
                                                ' Unlike the response check, a null formula result
                                                ' here is turned into 0 and still compared rather
                                                ' than skipped.
                                                If NullToZero(summaryResponse) < NullToZero(CalculateFormula(rowConstraint("Constraint_Formula_Min"))) Then
                                                    constraintViolated = 0
                                                Else
                                                    constraintViolated = 1
                                                End If
                                            End If
                                            If constraintViolated <> 0 Then
                                                If Not IsNull(rowConstraint("Constraint_Formula_Max")) Then
                                                    If NullToZero(summaryResponse) > CalculateFormula(rowConstraint("Constraint_Formula_Max")) Then
                                                        constraintViolated = 0
                                                    Else
                                                        constraintViolated = 1
                                                    End If
                                                End If
                                            End If
                                        Case SystemGlobals.eDataTypes.Image, SystemGlobals.eDataTypes.Document
                                            If IsNull(summaryResponse) Then
                                                Exit Sub
                                            End If
                                            If Not IsNull(rowConstraint("Constraint_SourceID")) Then
                                                If NullToZero(summaryResponse) = rowConstraint("Constraint_SourceID") Then
                                                    constraintViolated = 1
                                                Else
                                                    If NullToZero(rowConstraint("QAFlagID")) = SystemGlobals.eQAFlag.Pass And NullToZero(summaryResponse) > 0 Then
                                                        constraintViolated = 0
                                                    End If
                                                End If
                                            ElseIf Not IsNull(rowConstraint("Constraint_Date_TypeID")) Then
                                                Dim ConstraintDateTypeID As Integer = rowConstraint("Constraint_Date_TypeID")
                                                Dim DateHeaderRows() As DataRow = gridHeader.DataSource.Select("DataLookupID='" & ConstraintDateTypeID & "'")
                                                Dim DateRows() As DataRow = gridAssessment.DataSource.select("DataLookupID='" & ConstraintDateTypeID & "'")
                                                Dim ConstraintDate As DateTime
                                                If DateHeaderRows.Length > 0 Then
                                                    If ConstraintDateTypeID = eDataLookups.CurrentDate Then
                                                        ConstraintDate = Date.Now
                                                    Else
                                                        ConstraintDate = DateHeaderRows(0)("ResponseText")
                                                    End If
                                                Else
                                                    If ConstraintDateTypeID = eDataLookups.CurrentDate Then
                                                        ConstraintDate = Date.Now
                                                    ElseIf Not IsNull(DateRows(0)("Response")) Then
                                                        ConstraintDate = DateRows(0)("ResponseText")
                                                    Else
                                                        ' A missing reference date leaves the whole method,
                                                        ' so the Summary colouring below is skipped as well.
                                                        Exit Sub
                                                    End If
                                                End If
                                                If Not IsNull(rowConstraint("Constraint_Date_MinValue")) Then
                                                    Dim limitDate As DateTime = ConstraintDate.AddDays(rowConstraint("Constraint_Date_MinValue"))
                                                    If CDate(summaryResponse) < limitDate Then
                                                        constraintViolated = 0
                                                    Else
                                                        constraintViolated = 1
                                                    End If
                                                End If
                                                If constraintViolated <> 0 Then
                                                    If Not IsNull(rowConstraint("Constraint_Date_MaxValue")) Then
                                                        Dim limitDate As DateTime = ConstraintDate.AddDays(rowConstraint("Constraint_Date_MaxValue"))
                                                        If CDate(summaryResponse) > limitDate Then
                                                            constraintViolated = 0
                                                        Else
                                                            constraintViolated = 1
                                                        End If
                                                    End If
                                                End If
                                            End If
                                    End Select

                                    ' Each met constraint writes its own QAFlagID, so when several
                                    ' are met the last one in constraint order wins. Constraints
                                    ' that are not met leave the existing summary flag untouched.
                                    If constraintViolated = 1 Then
                                        row.Cells("Summary_QAFlagID").Value = rowConstraint("QAFlagID")
                                    End If
                                End If
                            Next
                            ' Same colouring rule as the response cell, measured against the
                            ' AttributeText background.
                            If Not IsNull(row.Cells("Summary").Value) And Not IsNull(row.Cells("Summary_QAFlagID").Value) Then 'if we have a QA flag set then change colours
                                row.Cells("Summary").Appearance.BackColor = SystemGlobals.QAFlagColour(row.Cells("Summary_QAFlagID").Value)
                                If row.Cells("Summary").Appearance.BackColor <> row.Cells("AttributeText").Appearance.BackColor Then
                                    row.Cells("Summary").Appearance.ForeColor = Color.White
                                End If
                            End If
                        End If
                End Select
            ElseIf AssessmentConstraintsToTest.Length = 0 And Not IsNull(row.Cells(responseColumn).Value) And Not IsNull(row.Cells("Sys_Question").Value) Then
                ' System questions without constraints go to CheckRowSystemQuestion, with False as
                ' its third argument. A row that has constraints never reaches this call.
                CheckRowSystemQuestion(row, grid, False)
            End If
        Catch ex As Exception
            ' Any exception is logged and swallowed. Flags and colours changed before the error
            ' stay as they are, and the caller is not told.
            ErrLog.WriteToErrLog(ex, "frmAssessment CheckRowConstraints", eErrorLevel.Error, "", False, 0)
        End Try
    End Sub
#End Region

#End Region

#End Region

End Class

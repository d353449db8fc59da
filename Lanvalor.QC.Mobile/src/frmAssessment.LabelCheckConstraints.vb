' Evaluates the answers on the label-check grid of the assessment form against the question
' constraints and turns the results into a recommended QA flag per row and an overall label-check
' status. CheckRowLabelCheckConstraints handles one grid row at a time. It first reads related
' answers from the header grid and from other label-check rows: the sample date, UK packaging,
' country of origin and date of sampling. It then tests each constraint for the row's question,
' collects the ones that match and passes them to VerifyRowConstraints, or marks the row with flag
' 3 when a pass-type constraint failed. CheckLabelCheckConstraints should run after the rows have
' been evaluated, because it only reads each row's Recommended_QAFlagID and keeps the highest
' value for the status label.
Imports Lanvalor.QC.Common.SystemGlobals
Imports Infragistics.Win
Imports Lanvalor.QC.Common
Imports InstrumentHandlers
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports Enumerators = Lanvalor.QC.Common.Enumerators

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

#Region " Locals "

#End Region

    ''' <summary>
    ''' Recomputes the recommendation and colouring for one label-check row. It reads the shared
    ''' _questionConstraints table, the header grid and all label-check rows, and writes
    ''' Recommended_QAFlagID and the Response cell appearance back onto the row.
    ''' </summary>
    Private Sub CheckRowLabelCheckConstraints(ByVal row As Infragistics.Win.UltraWinGrid.UltraGridRow)
        'test constraints for a given LC row  
        'based on VerifyRowConstraints - but with the LC and SQ data tables altered for header values (e.g. DOM)/    
        Try
            ' Resets the row before testing so that a colour or recommendation from an earlier
            ' answer does not survive a changed answer. The Response cell takes the background of
            ' the question cell, which is also the baseline used at the end to decide on white
            ' text.
            row.Cells("Response").Appearance.BackColor = row.Cells("AssessmentQuestionID").Appearance.BackColor
            row.Cells("Response").Appearance.ForeColor = System.Drawing.SystemColors.ControlText
            row.Cells("Recommended_QAFlagID").Value = DBNull.Value

            ' Working verdict for the constraint being tested: -1 means undetermined, 1 means the
            ' answer meets the constraint, and 0 means it breaks it.
            Dim QAFlagID As Integer = -1

            ' Defaults to today and is replaced by the header sample date when that response
            ' parses as a date. The date branches below overwrite it again from their own lookup.
            Dim lookupDate As Date = Date.Today
            Dim aRow As Infragistics.Win.UltraWinGrid.UltraGridRow
            Dim headerDUDate() As DataRow
            Dim responseDate

            'handle special case where son sample date is a constraint on Label Check
            'header(DataLookupID = 12 - 'Sample Date') 'response text is treated as date                                
            headerDUDate = CType(gridHeader.DataSource, DataTable).Select("DataLookupID='12'")
            If headerDUDate.Count > 0 Then
                responseDate = headerDUDate(0)("Response")
                If IsDate(responseDate) Then lookupDate = responseDate
            End If
            Dim UKPackaging
            Dim CountryOrigin
            Dim CountryDateofSampling
            ' One pass over every label-check row collects the answers that other questions are
            ' cross-checked against. If a Sys_Question value appears twice, the later row wins.
            For Each aRow In gridLabelCheck.Rows
                Select Case aRow.Cells("Sys_Question").Value.ToString
                    Case "UKPackaging"
                        UKPackaging = aRow.Cells("Response").Value
                    Case "CountryOrigin"
                        CountryOrigin = aRow.Cells("Response").Value
                    Case "DUDate"
                        CountryDateofSampling = aRow.Cells("Response").Value
                End Select
            Next aRow

            'handle special case of day of week
            Dim DayOfWeekProblem As Boolean = False
            Dim ConstraintsToApply As New Collection
            ' DUDayOfWeek is checked directly against the weekday of the DUDate answer rather than
            ' through constraints. DatePart with the default first day counts Sunday as 1. If
            ' DUDate is a Wednesday it returns 4, so a response of 4 recommends flag 1 and a
            ' response of 5 sets DayOfWeekProblem. An empty response falls through to the normal
            ' constraint checks.
            Select Case row.Cells("Sys_Question").Text
                Case "DUDayOfWeek"
                    Dim calDayOfWeek As Integer
                    If SystemGlobals.IsNull(CountryDateofSampling) Then
                        GoTo NextQuestion
                    Else
                        calDayOfWeek = DatePart(DateInterval.Weekday, CountryDateofSampling)
                        If Not SystemGlobals.IsNull(row.Cells("Response").Value) Then
                            Dim Value = CInt(row.Cells("Response").Value)
                            If calDayOfWeek = Value Then
                                QAFlagID = 1
                                row.Cells("Recommended_QAFlagID").Value = 1
                                GoTo NextQuestion
                            Else
                                QAFlagID = 0
                                DayOfWeekProblem = True
                                GoTo NextQuestion
                            End If
                        End If
                    End If
                Case Else
            End Select

            Dim ResponseConstraints() As DataRow
            ' Fetches every constraint row for this question. The ID is concatenated straight into
            ' the DataTable filter expression.
            ResponseConstraints = _questionConstraints.Select("AssessmentQuestionID = " & row.Cells("AssessmentQuestionID").Value)

            ' Constraints are evaluated only when the question has constraints, a data type and an
            ' answer. Otherwise the row keeps the reset state from the top of the method.
            If ResponseConstraints.Length > 0 And Not SystemGlobals.IsNull(row.Cells("DataTypeID").Value) And Not SystemGlobals.IsNull(row.Cells("Response").Value) Then

                Dim currentResponse As Object = row.Cells("Response").Value
                Dim currentRow As DataRow = Nothing

                DayOfWeekProblem = False

                For Each currentRow In ResponseConstraints
                    QAFlagID = -1  'start off with nothing determined for this constraint

                    Select Case row.Cells("Sys_Question").Text

                        ' Country answers are matched against the alias list named by
                        ' Constraint_SourceID. Both sides go through FormatCheckText, so the
                        ' comparison uses the same normalisation on each side. Any alias that does
                        ' not match sets 0, and the first match sets 1 and leaves the alias loop.
                        ' An empty alias table leaves the verdict at -1.
                        Case "CountryOrigin", "CountryOrigin_CaseEnd"

                            If SystemGlobals.IsNull(currentRow("Constraint_SourceID")) Then GoTo NextConstraint
                            Dim table As DataTable = _lookup.GetCountryAliasDataTable(CInt(currentRow("Constraint_SourceID")))
                            For Each iRow As DataRow In table.Rows
                                'string comparison - check text against list                                   
                                If FormatCheckText(CStr(currentResponse)) = FormatCheckText(CStr(iRow("CountryAlias"))) Then
                                    'first time in QAFlagID = 1 fix
                                    QAFlagID = 1

                                    'second time in QAFlagID = 1 or 0 fix
                                    If Not SystemGlobals.IsNull(UKPackaging) Then
                                        'second time in , so previously QAFlagID = 1
                                        If currentRow("Constraint_SourceID") = 223 Then
                                            'Packaging must be UK if Country of Origin is in this datalist
                                            If Not CBool(UKPackaging) Then QAFlagID = 0
                                        Else
                                            'Packaging cannot be UK if Country of Origin is in any other datalist
                                            If UKPackaging Then QAFlagID = 0
                                        End If
                                    End If

                                    ' The case-end country must also equal the CountryOrigin
                                    ' answer collected earlier, after the same text formatting.
                                    ' For example, "France" against a parent answer of "Spain"
                                    ' turns a matched alias into a failure.
                                    If QAFlagID = 1 And row.Cells("Sys_Question").Text = "CountryOrigin_CaseEnd" Then
                                        '3rd time in?????? Case end and it also has to equal valuefrom parent -HMM!!!
                                        If Not SystemGlobals.IsNull(CountryOrigin) Then
                                            'Case end and it also has to equal value from parent 
                                            If FormatCheckText(CStr(currentResponse)) <> FormatCheckText(CStr(CountryOrigin)) Then QAFlagID = 0
                                        End If
                                    End If
                                    GoTo btnOKClick
                                Else
                                    QAFlagID = 0
                                End If
                            Next
                            GoTo OKUpdate

                        Case Else
                            ' business as usual
                            Select Case row.Cells("DataTypeID").Value
                                ' A boolean mismatch leaves the verdict at -1. That means the
                                ' constraint is neither applied nor treated as a failure.
                                Case Enumerators.DataType.dtBoolean

                                    If SystemGlobals.IsNull(currentRow("Constraint_Boolean")) Then GoTo NextConstraint
                                    'handle boolean constraints separately because otherwise false will show as a numeric
                                    If CBool(currentResponse) = currentRow("Constraint_Boolean") Then
                                        QAFlagID = 1
                                    End If

                                Case Enumerators.DataType.dtDate

                                    'check dates
                                    If Not SystemGlobals.IsNull(currentRow("Constraint_Date_TypeID")) And IsDate(currentResponse) Then
                                        Dim minValue As Date
                                        Dim maxValue As Date
                                        Dim lookup As Integer

                                        ' Constraint_Date_TypeID 1 anchors the window on today.
                                        ' Any other value is a DataLookupID whose ResponseText is
                                        ' taken from the header grid first, and from the
                                        ' label-check grid when the header has no such row.
                                        If currentRow("Constraint_Date_TypeID") = 1 Then
                                            'check assessment day
                                            lookupDate = Date.Today
                                        Else
                                            lookup = currentRow("Constraint_Date_TypeID")
                                            'check other question by datalookupid - try sample/lab first, then working instructions
                                            Dim row1() As DataRow = gridHeader.DataSource.Select("DataLookupID='" & lookup & "'")
                                            Dim row2() As DataRow = gridLabelCheck.DataSource.select("DataLookupID='" & lookup & "'")

                                            If row1.Length > 0 Then
                                                lookupDate = row1(0)("ResponseText")
                                            Else
                                                lookupDate = row2(0)("ResponseText")
                                            End If
                                        End If
                                        ' Min and max are day offsets from the anchor date. The
                                        ' max is checked only if the min did not fail. For
                                        ' example, anchor 10 Jan with min -3 and max 0 accepts 7
                                        ' to 10 Jan, so 6 Jan gives 0 and 8 Jan gives 1.
                                        If Not SystemGlobals.IsNull(currentRow("Constraint_Date_MinValue")) Then
                                            'minimum value
                                            minValue = lookupDate.AddDays(CDbl(currentRow("Constraint_Date_MinValue")))
                                            If CDate(currentResponse) < minValue Then
                                                QAFlagID = 0
                                            Else
                                                QAFlagID = 1
                                            End If
                                        End If
                                        If QAFlagID <> 0 AndAlso Not SystemGlobals.IsNull(currentRow("Constraint_Date_MaxValue")) Then
                                            'maximum value
                                            maxValue = lookupDate.AddDays(CDbl(currentRow("Constraint_Date_MaxValue")))
                                            If CDate(currentResponse) > maxValue Then
                                                QAFlagID = 0
                                            Else
                                                QAFlagID = 1
                                            End If
                                        End If

                                        ' A case-end date that passes its window must also equal
                                        ' the DUDate answer when that answer is a date. Otherwise
                                        ' the verdict drops to 0.
                                        If QAFlagID = 1 And row.Cells("Sys_Question").Text = "DUDate_CaseEnd" Then
                                            '2nd time in?????? Case end and it also has to equal value of child
                                            If IsDate(CountryDateofSampling) AndAlso CDate(CountryDateofSampling) <> CDate(currentResponse) Then QAFlagID = 0
                                        End If

                                    End If

                                ' Time and date-time answers keep the verdict at -1, so their
                                ' constraints never reach the apply list or the failure flag.
                                Case Enumerators.DataType.dtTime, Enumerators.DataType.dtDateTime
                                    'no constraints are checked for these types

                                Case Enumerators.DataType.dtNumeric, Enumerators.DataType.dtDecimal

                                    ' The four numeric limits run in order: fixed min, fixed max,
                                    ' formula min, formula max. Each later limit runs only while
                                    ' no earlier one has failed, so the last limit evaluated
                                    ' decides the verdict. For example, min 5 and max 10 with an
                                    ' answer of 12 gives 1, then 0. An empty answer is compared as
                                    ' zero.
                                    If Not SystemGlobals.IsNull(currentRow("Constraint_Numeric_Min")) Then
                                        'numeric minimum value
                                        If NullToZero(currentResponse) < currentRow("Constraint_Numeric_Min") Then
                                            QAFlagID = 0
                                        Else
                                            QAFlagID = 1
                                        End If
                                    End If

                                    If QAFlagID <> 0 AndAlso Not SystemGlobals.IsNull(currentRow("Constraint_Numeric_Max")) Then
                                        'numeric maximum value
                                        If NullToZero(currentResponse) > currentRow("Constraint_Numeric_Max") Then
                                            QAFlagID = 0
                                        Else
                                            QAFlagID = 1
                                        End If
                                    End If

                                    'formula minimum value
                                    If QAFlagID <> 0 AndAlso Not SystemGlobals.IsNull(currentRow("Constraint_Formula_Min")) Then
                                        ' The formula minimum is tested only if the fixed limits
                                        ' did not fail.
                                        If NullToZero(currentResponse) < CalculateFormula(CStr(currentRow("Constraint_Formula_Min"))) Then
                                            QAFlagID = 0
                                        Else
                                            QAFlagID = 1
                                        End If
                                    End If
                                    'formula maximum value
                                    If QAFlagID <> 0 AndAlso Not SystemGlobals.IsNull(currentRow("Constraint_Formula_Max")) Then
                                        If NullToZero(currentResponse) > CalculateFormula(CStr(currentRow("Constraint_Formula_Max"))) Then
                                            QAFlagID = 0
                                        Else
                                            QAFlagID = 1
                                        End If
                                    End If

                                ' For list answers, the stored response is compared numerically
                                ' with Constraint_SourceID. A mismatch counts as a failure only
                                ' when the constraint's own QAFlagID is 1 and an item was actually
                                ' chosen (value above zero). Any other mismatch stays
                                ' undetermined.
                                Case Enumerators.DataType.dtList, Enumerators.DataType.dtMultiList

                                    'check response against itemregisterdatalookup 

                                    If Not SystemGlobals.IsNull(currentRow("Constraint_SourceID")) Then
                                        'This would check that the response is the same as any DLP value in quesion constraints.

                                        If NullToZero(currentResponse) = currentRow("Constraint_SourceID") Then
                                            QAFlagID = 1
                                        ElseIf NullToZero(currentRow("QAFlagID")) = 1 And NullToZero(currentResponse) > 0 Then
                                            QAFlagID = 0
                                        End If
                                    Else

                                        ' A list constraint without a source ID is treated as a
                                        ' date window around a looked-up date. This uses the same
                                        ' header-then-label-check lookup and day offsets as the
                                        ' date branch, applied to the answer read as a date.
                                        If SystemGlobals.IsNull(currentRow("Constraint_Date_TypeID")) Then GoTo NextConstraint
                                        Dim minValue As Date
                                        Dim maxValue As Date
                                        Dim lookup As Integer

                                        lookup = currentRow("Constraint_Date_TypeID")
                                        'check other question by datalookupid - try sample/lab first, then working instructions
                                        Dim row1() As DataRow = gridHeader.DataSource.Select("DataLookupID='" & lookup & "'")
                                        Dim row2() As DataRow = gridLabelCheck.DataSource.select("DataLookupID='" & lookup & "'")

                                        If row1.Length > 0 Then
                                            lookupDate = row1(0)("ResponseText")
                                        Else
                                            lookupDate = row2(0)("ResponseText")
                                        End If

                                        If Not SystemGlobals.IsNull(currentRow("Constraint_Date_MinValue")) Then
                                            'minimum value
                                            minValue = lookupDate.AddDays(CDbl(currentRow("Constraint_Date_MinValue")))
                                            If CDate(currentResponse) < minValue Then
                                                QAFlagID = 0
                                            Else
                                                QAFlagID = 1
                                            End If
                                        End If

                                        If QAFlagID <> 0 AndAlso Not SystemGlobals.IsNull(currentRow("Constraint_Date_MaxValue")) Then
                                            'maximum value
                                            maxValue = lookupDate.AddDays(CDbl(currentRow("Constraint_Date_MaxValue")))
                                            If CDate(currentResponse) > maxValue Then
                                                QAFlagID = 0
                                            Else
                                                QAFlagID = 1
                                            End If
                                        End If

                                    End If

                                Case Else

                                    ' Text constraints compare the answer with Constraint_Text
                                    ' through FormatCheckText. Constraint_Text_LeftChars is passed
                                    ' to both calls, and an empty value becomes 0. As with lists,
                                    ' a mismatch fails only for constraints whose QAFlagID is 1.
                                    If SystemGlobals.IsNull(currentRow("Constraint_Text")) Then GoTo NextConstraint

                                    Dim OK As Boolean
                                    Dim leftChars As Integer = CInt(NullToZero(currentRow("Constraint_Text_LeftChars")))
                                    OK = FormatCheckText(CStr(currentResponse), leftChars) = FormatCheckText(CStr(currentRow("Constraint_Text")), leftChars)

                                    If OK Then
                                        QAFlagID = 1
                                    Else
                                        If currentRow("QAFlagID") = 1 Then
                                            QAFlagID = 0
                                        End If
                                    End If

                            End Select

                    End Select
' Every branch that finishes a test arrives here. Both labels lead to the same bookkeeping for the
' current constraint.
btnOKClick:         ' next code  updates the revised constraint list flag after we test
OKUpdate:
                    ' Matching constraints are collected for VerifyRowConstraints. A constraint
                    ' that failed while carrying QAFlagID 1 is remembered as a problem instead.
                    ' Undetermined verdicts (-1) change nothing.
                    If QAFlagID = 1 Then
                        ConstraintsToApply.Add(currentRow)
                    ElseIf currentRow("QAFlagID") = 1 And QAFlagID = 0 Then
                        DayOfWeekProblem = True
                    End If

NextConstraint:
                Next 'constraint

NextQuestion:
                ' Any matching constraint takes precedence: the collected set goes to
                ' VerifyRowConstraints together with this row. Only when nothing matched does a
                ' recorded problem set flag 3, which CheckLabelCheckConstraints shows as the fail
                ' status.
                If ConstraintsToApply.Count > 0 Then
                    VerifyRowConstraints(gridLabelCheck, ConstraintsToApply, row, True)
                ElseIf DayOfWeekProblem Then
                    row.Cells("Recommended_QAFlagID").Value = 3
                End If

                ' The background follows the recommended flag whenever one was set, whether by the
                ' weekday check, by VerifyRowConstraints or by the problem case above.
                If Not SystemGlobals.IsNull(row.Cells("Recommended_QAFlagID").Value) Then
                    row.Cells("Response").Appearance.BackColor = QAFlagColour(row.Cells("Recommended_QAFlagID").Value)
                End If

                ' White text is used only when the background differs from the question cell's
                ' colour restored at the start. This keeps text readable on a flag colour.
                If row.Cells("Response").Appearance.BackColor <> row.Cells("AssessmentQuestionID").Appearance.BackColor Then
                    row.Cells("Response").Appearance.ForeColor = System.Drawing.Color.White
                End If

            End If

        Catch ex As Exception
            ' Any exception is logged at error level and not rethrown. The row can be left partly
            ' updated, for example reset but not recoloured.
            ErrLog.WriteToErrLog(ex, "frmAssessment CheckRowLabelCheckConstraints", eErrorLevel.elError)
        End Try
    End Sub

    ''' <summary>
    ''' Sets _response.RecommendedFlag and RecommendedScore and updates lblLabelCheckStatus from the
    ''' Recommended_QAFlagID values already written onto the label-check rows.
    ''' </summary>
    Private Sub CheckLabelCheckConstraints()
        'the recommended outcome is the highest of the recommended results
        Try

            ' Both values are reset first so that a stale result from an earlier pass cannot win
            ' the maximum below.
            _response.RecommendedFlag = 0  'qaNone
            _response.RecommendedScore = 0

            Dim row As UltraWinGrid.UltraGridRow
            ' The overall flag is the highest row flag, and empty rows are ignored. For example,
            ' rows holding 1, empty and 3 give 3.
            For Each row In gridLabelCheck.Rows
                If Not SystemGlobals.IsNull(row.Cells("Recommended_QAFlagID").Value) Then
                    If row.Cells("Recommended_QAFlagID").Value > _response.RecommendedFlag Then _response.RecommendedFlag = row.Cells("Recommended_QAFlagID").Value
                End If
            Next

            ' Zero means no row was flagged, so the label shows N/A with neutral colours and no
            ' pass or fail wording.
            Select Case _response.RecommendedFlag
                Case 0 'qaNone
                    'not checked for constraints
                    lblLabelCheckStatus.Text = "N/A"
                    lblLabelCheckStatus.ForeColor = Color.Black
                    lblLabelCheckStatus.BackColor = Color.Transparent
                Case Else
                    ' Only flag 3 is shown as the fail caption, and any other non-zero flag shows
                    ' the pass caption. The background comes from the same QAFlagColour mapping
                    ' used for the row cells.
                    If _response.RecommendedFlag = 3 Then
                        lblLabelCheckStatus.Text = myResources.LookupResource("CAP_Fail")
                    Else
                        lblLabelCheckStatus.Text = myResources.LookupResource("CAP_Pass")
                    End If
                    lblLabelCheckStatus.ForeColor = Color.White
                    lblLabelCheckStatus.BackColor = QAFlagColour(_response.RecommendedFlag)
            End Select
            ' The final flag is also kept as an Integer in the label's Tag, and the zero case is
            ' stored too.
            lblLabelCheckStatus.Tag = CInt(_response.RecommendedFlag)

        Catch ex As Exception
            ' Failures here are logged only as warnings. The label may keep text or colours from
            ' before the exception.
            ErrLog.WriteToErrLog(ex, "frmAssessment CheckLabelCheckConstraints", eErrorLevel.elWarning)
        End Try
    End Sub


End Class

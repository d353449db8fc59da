' Cascades a changed lookup answer on the assessment form to the dependent rows of the header,
' footer or multi-check grid. TriggerLookup reads the trigger rows for the changed lookup. For
' each dependent grid row it builds that row's lookup command and fills the stored-procedure
' parameters from other rows' answers and from fixed values. It then either writes a scalar result
' straight into the response cell or swaps in a combo editor filled from a table result. Both
' kinds of result come through ResultOfCommand, which first fills ENV_ parameters from environment
' variables and then serves repeat calls from a cache keyed on the command text, and a combo left
' with a single option is auto-selected and fed back into TriggerLookup, so changes ripple down a
' chain of lookups.
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Common.SystemGlobals
Imports Lanvalor.QC.Common.DataFunctions

Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports System.Data.SqlClient
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions.Enumerators
Imports DataType = Lanvalor.QC.Common.Enumerators.DataType

Partial Public Class frmAssessment
    Inherits Form


    ''' <summary>
    ''' Handles all data functions triggered by data lookups
    ''' </summary>
    Private Sub TriggerLookup(ByVal pDataLookupId As Integer,
                              ByVal pResponse As Object,
                              ByVal pIsBinding As Boolean,
                              ByVal grid As UltraGrid)

        ' Every exception below is caught and only logged, so a failure partway through leaves
        ' cells already changed by earlier triggers in place and the caller sees no error.
        Try

            ' A zero or negative lookup id, or a null response, means there is nothing to cascade
            ' and the method does nothing; the response value is checked here but not used
            ' further.
            If pDataLookupId > 0 And Not IsNull(pResponse) Then

                ' get all related lookup triggers for the product profile
                Dim dtTrigger As DataTable = _response.GetAssessmentHeaderTriggers(pDataLookupId, _response.AssessmentTypeID)

                ' Logged only when at least one trigger exists, because the message reads the
                ' first trigger's SourceObjectColumn.
                If myPerformance IsNot Nothing And dtTrigger.Rows.Count > 0 Then
                    myPerformance.LogEvent("ASSESSMENT: Header lookup triggered for " & dtTrigger.Rows(0)("SourceObjectColumn"),
                                           dtTrigger.Rows.Count,
                                           GetDataTableSize(dtTrigger),
                                           False)
                End If


                ' The multi-check grid keeps one response column per check, so its name carries
                ' the current check suffix: suffix 2 gives "Response_2", while the other grids use
                ' "Response". Every read and write below uses this name, including reading other
                ' rows' answers as parameters.
                Dim responseColName As String
                If grid.Name = gridMultiCheck.Name Then
                    responseColName = "Response_" & _currentCheckSuffix
                Else
                    responseColName = "Response"
                End If

                ' Each trigger row names, in DataLookupID_Update, the lookup whose grid rows must
                ' be recalculated.
                For Each dr As DataRow In dtTrigger.Rows

                    Dim bSkipTrigger As Boolean = False

                    ' In the multi-check grid, the first row whose DataSource is not
                    ' QMS_AssessmentHeader stops the scan and marks this trigger skipped; rows
                    ' scanned before it have already been processed.
                    For Each row As UltraGridRow In grid.Rows

                        If grid.Name = gridMultiCheck.Name Then
                            If row.Cells("DataSource").Value <> "QMS_AssessmentHeader" Then
                                bSkipTrigger = True
                                Exit For
                            End If
                        End If

                        ' Only rows whose own lookup matches the trigger's target are
                        ' recalculated; the others are only passed over.
                        If NullToZero(row.Cells("DataLookupID").Value) = dr("DataLookupID_Update") Then

                            ' should be part of the Support Multiselect add on, moved here for reuse
                            Dim sLastValue As Object = Nothing
                            ' The previous answer is kept so that a rebuilt combo can reselect it
                            ' further down if it is still one of the new options.
                            If Not IsNull(row.Cells(responseColName).Value) Then
                                sLastValue = row.Cells(responseColName).Value
                            End If

                            Dim bBuildFullListOption As Boolean = False

                            ' create command
                            Dim cmd As SqlCommand = _lookup.GetLookupCommand(row.Cells("DataTypeID").Value, row.Cells("DataLookupID").Value)
                            ' Without a command for this row, the remaining rows of this trigger
                            ' are not visited, but the trigger is still logged as complete.
                            If cmd Is Nothing Then
                                Exit For
                            End If

                            ' DeriveParameters asks the server for the stored procedure's
                            ' parameter list, so the loop below fills whatever parameters the
                            ' procedure declares rather than a fixed set.
                            SqlCommandBuilder.DeriveParameters(cmd)

                            ' Input parameters are filled by name. First comes the answer of
                            ' another grid row whose SourceObjectColumn equals the name without
                            ' "@" and without any "LIST_" prefix. If that leaves it unset, the
                            ' fixed names handled after the search are used.
                            For i As Integer = 0 To cmd.Parameters.Count - 1
                                If cmd.Parameters(i).Direction = ParameterDirection.Input Then

                                    ' get source object
                                    Dim sObject = cmd.Parameters(i).ParameterName.Replace("@", "")

                                    Dim bIsList As Boolean = False
                                    ' A "@LIST_" parameter such as "@LIST_Supplier" is matched to
                                    ' the source row "Supplier" but asks for every selected value
                                    ' of a multi-select answer as a comma list.
                                    If sObject.StartsWith("LIST_") Then
                                        sObject = sObject.Substring(5)
                                        bIsList = True
                                    End If

                                    For Each rowSource As UltraGridRow In grid.Rows
                                        If rowSource.Cells("SourceObjectColumn").Value.ToString = sObject Then

                                            ' An empty source answer, or a match on the very row
                                            ' being recalculated, ends the search with the
                                            ' parameter left unset, so the fallback names below
                                            ' may still fill it.
                                            If IsNull(rowSource.Cells(responseColName).Value) Or rowSource.Index = row.Index Then
                                                Exit For
                                            Else

                                                Select Case cmd.Parameters(i).DbType

                                                    ' Date parameters receive the source answer
                                                    ' converted with CDate.
                                                    Case DbType.DateTime
                                                        ' pass date value
                                                        cmd.Parameters(i).Value = CDate(rowSource.Cells(responseColName).Value)
                                                    Case Else
                                                        If grid.Name <> gridMultiCheck.Name Then
                                                            ' A multi-select source whose answer is non-numeric
                                                            ' holds no single id, so the chosen ids are read
                                                            ' from the multi-select tables instead; a numeric
                                                            ' answer is passed through as it is.
                                                            If rowSource.Cells("AllowMultiSelect").Value = True And
                                                              Not IsNull(rowSource.Cells(responseColName).Value) And
                                                              Not IsNumeric(rowSource.Cells(responseColName).Value) Then

                                                                ' handles a multiselct parent call
                                                                If bIsList Then

                                                                    ' Header rows keep their multi-select picks in
                                                                    ' _headerMultiple keyed by AssessmentHeaderID; any
                                                                    ' other grid reaching here reads _footerMultiple
                                                                    ' keyed by AssessmentFooterID.
                                                                    Dim dr2() As DataRow
                                                                    If grid Is gridHeader Then
                                                                        dr2 = _headerMultiple.Select("AssessmentHeaderID=" & rowSource.Cells("AssessmentHeaderID").Value)
                                                                    Else
                                                                        dr2 = _footerMultiple.Select("AssessmentFooterID=" & rowSource.Cells("AssessmentFooterID").Value)
                                                                    End If

                                                                    ' The picked Multi_SourceID values are joined with
                                                                    ' commas, e.g. ids 4, 7 and 9 give "4,7,9"; with no
                                                                    ' picks the parameter stays unset.
                                                                    If dr2.Length > 0 Then
                                                                        Dim sList As String = ""
                                                                        For z As Integer = 0 To dr2.Length - 1
                                                                            If z = 0 Then
                                                                                sList = dr2(0)("Multi_SourceID")
                                                                            Else
                                                                                sList = sList & "," & dr2(z)("Multi_SourceID")
                                                                            End If
                                                                        Next
                                                                        cmd.Parameters(i).Value = sList
                                                                    End If
                                                                Else

                                                                    ' we pass -1 into the command to catch instances where a response record has already
                                                                    ' been created and we need eveything back as if someone had not selected anything
                                                                    cmd.Parameters(i).Value = -1

                                                                End If

                                                            Else
                                                                ' allow for a multiselect parent field to cascade to a child
                                                                ' it's flagged as single select
                                                                cmd.Parameters(i).Value = rowSource.Cells(responseColName).Value
                                                            End If
                                                        Else
                                                            ' In the multi-check grid a non-date source answer
                                                            ' is always passed straight through, without
                                                            ' multi-select handling.
                                                            cmd.Parameters(i).Value = rowSource.Cells(responseColName).Value
                                                        End If

                                                End Select

                                                ' Only the first source row with a matching name is
                                                ' used.
                                                Exit For
                                            End If
                                        End If
                                    Next

                                    ' coded continuation of lookups 
                                    ' used mainly for parameters with multiple responses and full lists
                                    If IsNull(cmd.Parameters(i).Value) Then
                                        ' Fallbacks for parameters that no source row supplied;
                                        ' names not listed here keep no value.
                                        Select Case cmd.Parameters(i).ParameterName

                                            Case "@AssessmentTypeID"
                                                cmd.Parameters(i).Value = _response.AssessmentTypeID

                                            Case "@UserID"
                                                cmd.Parameters(i).Value = myUser.UserID

                                            ' While binding, the full list is requested directly.
                                            ' Otherwise the short list is loaded and a "..."
                                            ' full-list button is added to the combo below.
                                            Case "@FullList"
                                                If pIsBinding Then
                                                    cmd.Parameters(i).Value = True
                                                Else
                                                    cmd.Parameters(i).Value = False
                                                    bBuildFullListOption = True
                                                End If

                                        End Select
                                    End If
                                End If
                            Next

                            ' only update cells direcly for not combos
                            If NullToZero(row.Cells("IsCombo").Value) = False Then
                                ' Non-combo rows are only recalculated outside binding; during
                                ' binding their stored answers are left untouched.
                                If pIsBinding = False Then
                                    ' The scalar result goes straight into the response cell and
                                    ' is Nothing when the command failed.
                                    Dim iResult = ResultOfCommand(cmd, True)
                                    row.Cells(responseColName).Value = iResult

                                    ' access flag
                                    If row.Cells("AllowEdit").Value = False And Not IsNull(iResult) Then
                                        ' A non-editable row is locked only once it holds a value;
                                        ' an empty result leaves it editable so it can still be
                                        ' answered.
                                        row.Cells(responseColName).Activation = Activation.ActivateOnly
                                    Else
                                        row.Cells(responseColName).Activation = Activation.AllowEdit
                                    End If

                                    ' get value in the right display format
                                    Dim vVal = iResult

                                    ' Lookup_DataTypeID, when set, overrides DataTypeID for
                                    ' choosing the display format.
                                    Dim intTrueDataTypeID As Integer = NullToZero(row.Cells("Lookup_DataTypeID").Value)

                                    If intTrueDataTypeID = 0 Then
                                        intTrueDataTypeID = NullToZero(row.Cells("DataTypeID").Value)
                                    End If

                                    ' Type 3 is handled as a date: a date result is shown as a
                                    ' short date string and anything else is blanked to DBNull.
                                    If intTrueDataTypeID = 3 Then
                                        If IsDate(iResult) Then
                                            vVal = CDate(iResult).ToShortDateString
                                        Else
                                            vVal = System.DBNull.Value
                                        End If
                                    End If

                                    ' ResponseText is written for the header and footer grids
                                    ' only.
                                    If grid.Name <> gridMultiCheck.Name Then
                                        row.Cells("ResponseText").Value = vVal
                                    End If

                                    ' Update commits the row's cell changes.
                                    row.Update()

                                End If

                            Else
                                ' Combo rows get a fresh editor on every call, filled from the
                                ' table result; a failed command leaves it without items.
                                Dim cbo = CreateUltraComboEditor()
                                Dim dt = ResultOfCommandDT(cmd)
                                If dt IsNot Nothing Then
                                    FillUltraComboCmd(cbo, dt, "", Nothing, Nothing)
                                End If

                                ' The SupplierProfile button is added only for combo rows on
                                ' lookup 1 when the ComboImageSupplierProfile setting is above
                                ' zero.
                                If row.Cells("DataTypeID").Value = DataType.Combo And
                            NullToZero(row.Cells("DataLookupID").Value) = 1 And
                            NullToZero(_config.GetSetting(clsConfig.eOptionID.ComboImageSupplierProfile)) > 0 Then

                                    Dim buttonImg As New EditorButton()
                                    buttonImg.Appearance.Image = myImages.LoadImage("icon_reports_16")
                                    buttonImg.Key = "SupplierProfile"

                                    cbo.ButtonsRight.Add(buttonImg)

                                End If

                                ' call routine to add product profile button to combo where it is a
                                ' cascading value
                                Call AddProductProfileButtonToRowWithCombo(row, cbo)

                                ' add separate drop down butotn
                                Dim button As New EditorButton()
                                button.Appearance.ThemedElementAlpha = Alpha.Transparent
                                button.Appearance.BackColor = _lanvalorGreen
                                button.Appearance.Image = myImages.LoadImage("inline_lookup")
                                button.ButtonStyle = UIElementButtonStyle.ButtonSoft
                                ' The ComboPopup and ComboFullList keys are what the click
                                ' handlers use to tell the buttons apart.
                                button.Key = "ComboPopup"

                                ' add full list option
                                cbo.ButtonsRight.Add(button)
                                If bBuildFullListOption Then
                                    Dim buttonList As New EditorButton()
                                    buttonList.Text = "..."
                                    buttonList.Key = "ComboFullList"
                                    buttonList.ButtonStyle = UIElementButtonStyle.ButtonSoft
                                    buttonList.Appearance = _buttonAppearance
                                    cbo.ButtonsRight.Add(buttonList)
                                End If

                                ' allow us to identify the button
                                If grid Is gridHeader Then
                                    ' The handler depends on the grid, so each grid's combo
                                    ' buttons are routed to that grid's own action.
                                    AddHandler cbo.EditorButtonClick,
                                        AddressOf ComboButtonAction_Header
                                ElseIf grid Is gridMultiCheck Then
                                    AddHandler cbo.EditorButtonClick,
                                        AddressOf ComboButtonAction_Assessment
                                Else
                                    AddHandler cbo.EditorButtonClick,
                                        AddressOf ComboButtonAction_Footer
                                End If

                                ' replace the editor in the cell
                                SetEditorComponent(row.Cells(responseColName), cbo)

                                ' Outside binding, the new option list decides the answer at once.
                                If pIsBinding = False Then
                                    Dim strCell As Object

                                    ' auto pick the first option in the combo
                                    ' makes reviews more efficient
                                    If cbo.Items.Count = 1 Then
                                        ' With exactly one option it is chosen and cascaded by
                                        ' calling TriggerLookup again with this row's lookup, so a
                                        ' chain of single-option lookups fills itself in.
                                        row.Cells(responseColName).Value = cbo.Items(0).DataValue

                                        '  call multilookup if the row is available
                                        Dim iDataLookupID As Integer = NullToZero(row.Cells("DataLookupID").Value)
                                        Call TriggerLookup(iDataLookupID, cbo.Items(0).DataValue, False, grid)

                                        ' A non-editable row stays locked once it holds the
                                        ' auto-picked value.
                                        If row.Cells("AllowEdit").Value = False Then
                                            row.Cells(responseColName).Activation = Activation.ActivateOnly
                                        End If
                                    Else
                                        ' With zero or several options the answer is cleared, and
                                        ' a non-editable row is opened for editing so a choice can
                                        ' be made.
                                        row.Cells(responseColName).Value = System.DBNull.Value

                                        If row.Cells("AllowEdit").Value = False Then
                                            row.Cells(responseColName).Activation = Activation.AllowEdit
                                        End If
                                    End If


                                    ' Text gives the display text of the chosen option, which is
                                    ' copied to ResponseText for the header and footer grids.
                                    strCell = row.Cells(responseColName).Text

                                    If grid.Name <> gridMultiCheck.Name Then
                                        row.Cells("ResponseText").Value = strCell
                                    End If

                                    ' change of tact on the row.updates
                                    ' so that we do not trigger on underlying tools unless our intention is to trigger them.
                                    ' in this case, the underlying cell update actions will occur regardless.
                                    row.Update()

                                End If

                                ' This runs for binding and non-binding calls alike, after any
                                ' Update above. A single option is set again. Otherwise, for
                                ' single-select rows or grids with no AllowMultiSelect column, the
                                ' cell is cleared and the earlier answer restored if it is still
                                ' offered.
                                If cbo.Items.Count = 1 Then
                                    ' default to the only option
                                    row.Cells(responseColName).Value = cbo.Items(0).DataValue

                                ElseIf (grid.DataSource.Columns.Contains("AllowMultiSelect") = False) _
                            Or ((grid.DataSource.Columns.Contains("AllowMultiSelect") = True) _
                            AndAlso (row.Cells("AllowMultiSelect").Value = False)) Then
                                    ' default back to the initial value if it is in the range
                                    row.Cells(responseColName).Value = ""
                                    If Not IsNull(sLastValue) Then
                                        For z As Integer = 0 To cbo.Items.Count - 1
                                            ' A non-numeric earlier answer is compared to the
                                            ' option display text and a numeric one to the option
                                            ' data value, e.g. an earlier 15 is kept only if some
                                            ' option has DataValue 15.
                                            If Not IsNumeric(sLastValue) Then

                                                If sLastValue = cbo.Items(z).DisplayText Then
                                                    row.Cells(responseColName).Value = sLastValue
                                                    Exit For
                                                End If
                                            Else
                                                If sLastValue = cbo.Items(z).DataValue Then
                                                    row.Cells(responseColName).Value = sLastValue
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End If

                    Next

                    ' A skipped trigger gets no completion log entry.
                    If bSkipTrigger Then
                        Continue For
                    End If

                    If Not myPerformance Is Nothing Then
                        myPerformance.LogEvent("ASSESSMENT: Header lookup complete for " & dr("LookupSP"), False)
                    End If

                Next
                ' The response column is resized once, after all triggers, to fit the new values.
                Call grid.DisplayLayout.Bands(0).Columns(responseColName).PerformAutoResize()

            End If

        Catch ex As Exception
            ' Errors are logged and not rethrown.
            ErrLog.WriteToErrLog(ex, "frmAssessment TriggerLookup", eErrorLevel.Error, "", False, 0)
        End Try

    End Sub

    ''' <summary>
    ''' look up all the variables in the footer lookup which start with ENV_ and fill them in if appropriate
    ''' </summary>
    Private Function FillEnvironmentParameters(ByVal cmd As SqlCommand) As SqlCommand

        ' propogate variables which begin with ENV_ with environment variable of that name
        For Each param As SqlParameter In cmd.Parameters
            ' The prefix test ignores case, and Substring(5) drops the five characters "@ENV_", so
            ' "@ENV_COMPUTERNAME" reads the COMPUTERNAME variable.
            If param.ParameterName.StartsWith("@ENV_", StringComparison.CurrentCultureIgnoreCase) Then
                Dim sEnvName = param.ParameterName.Substring(5)
                ' An unset variable gives Nothing, leaving the parameter without a value.
                param.Value = Environment.GetEnvironmentVariable(sEnvName)
            End If
        Next
        ' The same command object is changed in place and returned.
        Return cmd

    End Function

    ''' <summary>
    ''' Table form of ResultOfCommand; gives Nothing when the command failed.
    ''' </summary>
    Public Function ResultOfCommandDT(ByVal cmd As SqlCommand) As DataTable
        Return ResultOfCommand(cmd, False)
    End Function

    ''' <summary>
    ''' Runs a command either as a scalar or as a table. Results are shared across calls for the
    ''' same command text through the "frmAssessment.ResultOfCommand" cache, which is built with a
    ''' two-minute span.
    ''' </summary>
    Public Function ResultOfCommand(ByVal cmd As SqlCommand, Optional IsScalar As Boolean = False) As Object

        Try

            ' see if data in cache
            Dim iCache As New clsCache(Of Object)("frmAssessment.ResultOfCommand", New TimeSpan(0, 2, 0))

            ' ENV_ values are filled before the key is built, so they become part of the key.
            FillEnvironmentParameters(cmd)

            ' use the SQL text as the key for the cache
            ' define the type of command
            Dim sKey As String = ToText(cmd)


            ' open the data in a datatable, push into cache and return
            If IsScalar Then

                ' The "scalar|" and "datatable|" prefixes keep the two kinds of result for the
                ' same command apart.
                sKey = "scalar|" & sKey

                ' see if data in cache
                Dim dat = iCache.Value(sKey)
                ' A cached Nothing counts as a miss, so a command that returned no row is run
                ' again on every call.
                If Not dat Is Nothing Then
                    Return dat
                End If

                ' ExecuteScalar returns the first column of the first row, or Nothing when there
                ' are no rows.
                Dim iResult As Object = cmd.ExecuteScalar
                iCache.Value(sKey) = iResult
                Return iResult

            Else

                sKey = "datatable|" & sKey

                ' see if data in cache
                Dim dat = iCache.Value(sKey)
                If Not dat Is Nothing Then
                    Return dat
                End If

                ' The table from OpenDataTable is cached under the key before it is returned.
                dat = OpenDataTable(cmd)
                iCache.Value(sKey) = dat
                Return dat

            End If
        Catch ex As Exception
            ' Any failure in the cache, the parameters or the command is logged, and the call ends
            ' with Nothing.
            ErrLog.WriteToErrLog(ex, "frmAssessment ResultOfCommand")
        End Try
        Return Nothing

    End Function

End Class

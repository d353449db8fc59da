' Builds the SQL SELECT statement for the search grid from the rows of flexSelect, and stores it
' in GridSQL for the rest of the form to use. BuildSQL makes two passes over the grid. The first
' pass collects the selected columns, any aggregates and the sort rows, and refills the chart and
' group combo boxes. The second pass turns each row's criteria into WHERE conditions and a filter
' tooltip, and adds the GROUP BY list. NumericFilter checks numeric filter text before it is put
' into the SQL, and any exception ends up in the single Catch handler.
Imports System.Data.OleDb
Imports RentaRio
Imports C1.Win.C1FlexGrid
Partial Public Class frmSearch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Leaves GridSQL empty when no field is ticked, when a criterion that needs a value has none,
    ''' or when any step throws; otherwise GridSQL holds the finished statement, with WHERE, GROUP
    ''' BY and ORDER BY clauses only when they apply.
    ''' </summary>
    Private Sub BuildSQL()
        Dim sAggregate As String = ""
        Dim sField As String = ""
        Dim sGroup As String = ""
        Dim sDateBetween1 As String
        Dim sDateBetween2 As String
        Dim s() As String
        Dim sOrFilter As String
        Dim sWhere As String = ""
        Dim sGroupFields As String = ""
        Dim sFilterText As String = ""
        Dim bGroup As Boolean
        Dim sChart As Boolean
        Dim drSort As DataRow
        ' Clearing GridSQL first means every early exit or error leaves no stale statement behind.
        GridSQL = ""
        With Me
            Try
                cboChartCaptions.Items.Clear()
                cboChartValues.Items.Clear()
                cboChartValues2.Items.Clear()
                cboGroupField.Items.Clear()
                cboGroupChange.Items.Clear()
                ' Removes the item at position 1 until the collection is empty, so the type list
                ' can be rebuilt in the same order as the SELECT columns below.
                While GridDataTypes.Count > 0
                    GridDataTypes.Remove(1)
                End While

                ' dtSort gets one row per sorted column on this pass, and it is read back once the
                ' loops are done to build ORDER BY.
                dtSort.Rows.Clear()
                With flexSelect
                    For i As Integer = 1 To .Rows.Count - 1
                        'Only build the select string for those items that are ticked to be included/grouped
                        If .GetData(i, SelectOption.Include) = True Then
                            ' Any included row with an aggregate turns the whole query into a
                            ' grouped query. bGroup is never reset inside the loop, so it is final
                            ' before the second pass uses it.
                            If Not .GetData(i, SelectOption.AggregateType) = Nothing Then
                                bGroup = True
                                'Any aggregations I.e COUNT, SUM etc
                                sAggregate = UCase(.GetData(i, SelectOption.AggregateType))
                                If sAggregate = "COUNT" Then
                                    ' Double columns get their aggregate wrapped in ROUND(...,2).
                                    ' COUNT always counts DISTINCT values, so a row for Amount
                                    ' with COUNT becomes ROUND(COUNT(DISTINCT Amount),2) AS
                                    ' [name].
                                    If .GetData(i, SelectOption.FieldDataType) = ClassGlobals.cData.xDouble Then
                                        sField &= IIf(sField = "", "", ", ") & "ROUND(" & sAggregate & "(DISTINCT " & .GetData(i, SelectOption.TableFieldName) & "),2) AS [" & .GetData(i, SelectOption.FieldName) & "]"
                                    Else
                                        sField &= IIf(sField = "", "", ", ") & "" & sAggregate & "(DISTINCT " & .GetData(i, SelectOption.TableFieldName) & ") AS [" & .GetData(i, SelectOption.FieldName) & "]"
                                    End If
                                Else
                                    'Get the ROUND of the AGGREGATE
                                    If .GetData(i, SelectOption.FieldDataType) = ClassGlobals.cData.xDouble Then
                                        sField &= IIf(sField = "", "", ", ") & "ROUND(" & sAggregate & "(" & .GetData(i, SelectOption.TableFieldName) & "),2) AS [" & .GetData(i, SelectOption.FieldName) & "]"
                                    Else
                                        sField &= IIf(sField = "", "", ", ") & "" & sAggregate & "(" & .GetData(i, SelectOption.TableFieldName) & ") AS [" & .GetData(i, SelectOption.FieldName) & "]"
                                    End If
                                End If
                                ' Each aggregated table field is recorded with a trailing ";" so
                                ' the second pass can leave it out of GROUP BY.
                                sGroup &= .GetData(i, SelectOption.TableFieldName) & ";"
                            Else
                                sField &= IIf(sField = "", "", ", ") & .GetData(i, SelectOption.TableFieldName) & " AS [" & .GetData(i, SelectOption.FieldName) & "]"
                            End If
                            ' A sort row is added only when both a sort type and a sort order are
                            ' set; a row with just one of them is not sorted.
                            If Not .GetData(i, SelectOption.SortType) = Nothing And Not .GetData(i, SelectOption.SortOrder) = Nothing Then
                                drSort = dtSort.Rows.Add
                                If Not .GetData(i, SelectOption.AggregateType) = Nothing Then
                                    'IF aggregate type is there then sort text needs to be aggregate(field) for like aggregate Select
                                    'for example in SELECT sum(field) then Order by sum(field)
                                    drSort.Item("FieldName") = UCase(.GetData(i, SelectOption.AggregateType)) & "(" & IIf(UCase(.GetData(i, SelectOption.AggregateType)) = "COUNT", "DISTINCT ", "") & .GetData(i, SelectOption.TableFieldName) & ")"
                                Else
                                    'If no aggregate then FieldName is needed
                                    drSort.Item("FieldName") = .GetData(i, SelectOption.TableFieldName)
                                End If
                                drSort.Item("SortType") = .GetData(i, SelectOption.SortType)
                                drSort.Item("SortOrder") = .GetData(i, SelectOption.SortOrder)
                            End If
                            ' The caption and group combos list every included field, while the
                            ' chart value combos below list only numeric fields.
                            cboChartCaptions.Items.Add(New FlatComboBoxItem(.GetData(i, SelectOption.FieldName), "", "", "", 0))
                            cboGroupField.Items.Add(New FlatComboBoxItem(.GetData(i, SelectOption.FieldName), "", "", "", 0))
                            cboGroupChange.Items.Add(New FlatComboBoxItem(.GetData(i, SelectOption.FieldName), "", "", "", 0))

                            Select Case Val(.GetData(i, SelectOption.FieldDataType))
                                Case ClassGlobals.cData.xInteger, ClassGlobals.cData.xCurrency, ClassGlobals.cData.xDouble
                                    cboChartValues.Items.Add(New FlatComboBoxItem(.GetData(i, SelectOption.FieldName), "", "", "", 0))
                                    cboChartValues2.Items.Add(New FlatComboBoxItem(.GetData(i, SelectOption.FieldName), "", "", "", 0))
                                ' A calculation column makes sChart True, which later drops
                                ' DISTINCT from a query that is not grouped.
                                Case ClassGlobals.cData.xCalculation
                                    sChart = True
                            End Select
                            ' One type entry is added per included column, in SELECT order, so
                            ' position n in GridDataTypes describes result column n.
                            GridDataTypes.Add(.GetData(i, SelectOption.FieldDataType))
                        End If
                    Next
                    For j As Integer = 1 To .Rows.Count - 1
                        If Not .GetData(j, SelectOption.Criteria) = Nothing Then
                            Select Case CStr(.GetData(j, SelectOption.Criteria))
                                ' These criteria need a filter value. If it is missing, the grid
                                ' row is selected, the message is shown with the field name, and
                                ' the method returns with GridSQL empty.
                                Case "<", ">", "<=", ">=", "=", "Between", "Like", "Not Like", "= {..OR..}", "<>"
                                    If .GetData(j, SelectOption.Filter) = Nothing Then
                                        .Row = j
                                        MsgBox(myCaptions.ReadCaption(69, False) & .GetData(j, SelectOption.FieldName), MsgBoxStyle.Critical, MyApp)
                                        GridSQL = ""
                                        Exit Sub
                                    End If
                            End Select
                            Select Case Val(.GetData(j, SelectOption.FieldDataType))
                                Case ClassGlobals.cData.xBoolean
                                    ' Yes/no fields only add a condition for "Yes" (= 1) or "No"
                                    ' (= 0). Any other value adds nothing to WHERE but still
                                    ' appears in the tooltip.
                                    If .GetData(j, SelectOption.Filter) = "Yes" Then
                                        sWhere = sWhere & IIf(sWhere = "", "", " AND ") & "(" & .GetData(j, SelectOption.TableFieldName) & " = 1)"
                                    ElseIf .GetData(j, SelectOption.Filter) = "No" Then
                                        sWhere = sWhere & IIf(sWhere = "", "", " AND ") & "(" & .GetData(j, SelectOption.TableFieldName) & " = 0)"
                                    End If
                                Case ClassGlobals.cData.xInteger, ClassGlobals.cData.xCurrency, ClassGlobals.cData.xDouble
                                    ' The criterion is placed between the field and the checked
                                    ' filter text. For example, criterion "Between" with filter
                                    ' "10 and 20" gives "(Field Between 10 AND 20)". Text that is
                                    ' not numeric throws in NumericFilter and is reported by the
                                    ' Catch block.
                                    sWhere = sWhere & IIf(sWhere = "", "", " AND ") & "(" & .GetData(j, SelectOption.TableFieldName) & " " & .GetData(j, SelectOption.Criteria) & " " & NumericFilter(.GetData(j, SelectOption.Filter)) & ")"
                                Case ClassGlobals.cData.xList
                                    ' A multi-value list filter is split on ";" and each value is
                                    ' quoted with its single quotes doubled. For example, "A;B"
                                    ' becomes "((Field)='A' OR (Field)='B')".
                                    If .GetData(j, SelectOption.Criteria) = "= {..OR..}" Then
                                        sOrFilter = ""
                                        s = .GetData(j, SelectOption.Filter).ToString.Split(CChar(";"))
                                        For i As Integer = 0 To s.Length - 1
                                            If sOrFilter = "" Then
                                                sOrFilter = "(" & .GetData(j, SelectOption.TableFieldName) & ")='" & Replace(s(i), "'", "''") & "'"
                                            Else
                                                sOrFilter &= " OR (" & .GetData(j, SelectOption.TableFieldName) & ")='" & Replace(s(i), "'", "''") & "'"
                                            End If
                                        Next
                                        sOrFilter = IIf(sOrFilter = "", "", "(" & sOrFilter & ")")
                                        sWhere = sWhere & IIf(sWhere = "", sOrFilter, " AND " & sOrFilter)
                                    Else
                                        ' IS NULL and IS NOT NULL are matched without regard to
                                        ' case and take no value. Any other criterion quotes the
                                        ' filter as a text literal.
                                        If UCase(.GetData(j, SelectOption.Criteria)) = "IS NULL" Then
                                            sWhere = sWhere & IIf(sWhere = "", "", " AND ") & "(" & .GetData(j, SelectOption.TableFieldName) & " IS NULL)"
                                        ElseIf UCase(.GetData(j, SelectOption.Criteria)) = "IS NOT NULL" Then
                                            sWhere = sWhere & IIf(sWhere = "", "", " AND ") & "(" & .GetData(j, SelectOption.TableFieldName) & " IS NOT NULL)"
                                        Else
                                            sWhere = sWhere & IIf(sWhere = "", "", " AND ") & "(" & .GetData(j, SelectOption.TableFieldName) & " " & .GetData(j, SelectOption.Criteria) & " '" & Replace(CStr(.GetData(j, SelectOption.Filter)), "'", "''") & "')"
                                        End If
                                    End If
                                Case ClassGlobals.cData.xDate
                                    ' The Between filter is split at the first " AND ": the text
                                    ' before it is the start date and the text after it (+5 skips
                                    ' " AND ") is the end date. Both are passed through CDate and
                                    ' SQLDate. If " AND " is missing, Left gets a negative length
                                    ' and throws, which the Catch block reports.
                                    If .GetData(j, SelectOption.Criteria) = "Between" Then
                                        sDateBetween1 = Strings.Left(.GetData(j, SelectOption.Filter), InStr(1, .GetData(j, SelectOption.Filter), " AND ") - 1)
                                        sDateBetween1 = SQLDate(CDate(sDateBetween1))
                                        sDateBetween2 = Strings.Mid(.GetData(j, SelectOption.Filter), InStr(1, .GetData(j, SelectOption.Filter), " AND ") + 5)
                                        sDateBetween2 = SQLDate(CDate(sDateBetween2))
                                        sWhere = sWhere & IIf(sWhere = "", "", " AND ") & "(" & .GetData(j, SelectOption.TableFieldName) & " Between " & sDateBetween1 & " AND " & sDateBetween2 & ")"
                                    Else
                                        If UCase(.GetData(j, SelectOption.Criteria)) = "IS NULL" Then
                                            sWhere = sWhere & IIf(sWhere = "", "", " AND ") & "(" & .GetData(j, SelectOption.TableFieldName) & " IS NULL)"
                                        ElseIf UCase(.GetData(j, SelectOption.Criteria)) = "IS NOT NULL" Then
                                            sWhere = sWhere & IIf(sWhere = "", "", " AND ") & "(" & .GetData(j, SelectOption.TableFieldName) & " IS NOT NULL)"
                                        Else
                                            ' A single-date criterion converts the filter with
                                            ' CDate, so text that cannot be read as a date throws
                                            ' here.
                                            sWhere = sWhere & IIf(sWhere = "", "", " AND ") & "(" & .GetData(j, SelectOption.TableFieldName) & " " & .GetData(j, SelectOption.Criteria) & " " & SQLDate(CDate(.GetData(j, SelectOption.Filter))) & ")"
                                        End If
                                    End If
                                Case ClassGlobals.cData.xCalculation
                                    sChart = True
                                    ' A calculation filter is always compared as a quoted text
                                    ' literal, whatever the criterion is.
                                    sWhere = sWhere & IIf(sWhere = "", "", " AND ") & "(" & .GetData(j, SelectOption.TableFieldName) & " " & .GetData(j, SelectOption.Criteria) & " '" & Replace(CStr(.GetData(j, SelectOption.Filter)), "'", "''") & "')"
                                Case Else
                            End Select
                            ' Every row with a criterion adds to the tooltip, even when its type
                            ' adds nothing to WHERE. For example, "Filter for Amount > 10 AND
                            ' Region Like X".
                            sFilterText = IIf(sFilterText = "", "Filter for ", sFilterText & " AND ")
                            sFilterText &= .GetData(j, SelectOption.FieldName) & " " & .GetData(j, SelectOption.Criteria) & " " & .GetData(j, SelectOption.Filter)
                        End If

                        If .GetData(j, SelectOption.Include) = True Then
                            If bGroup Then
                                ' The ";" added in front of sGroup and the ";"s around the name
                                ' make this a whole-name match. With sGroup "Amount;", the search
                                ' for ";Amount;" finds it, so Amount stays out of GROUP BY, while
                                ' a field such as "Amt" is still added.
                                If InStr(";" & sGroup, ";" & .GetData(j, SelectOption.TableFieldName) & ";") = 0 Then
                                    sGroupFields = IIf(sGroupFields = "", "GROUP BY " & .GetData(j, SelectOption.TableFieldName), sGroupFields & ", " & .GetData(j, SelectOption.TableFieldName))
                                End If
                            End If
                        End If
                    Next
                End With

                GridSQL = ""
                If sFilterText <> "" Then
                    ' Static keeps one ToolTip for the form across calls, so each call replaces
                    ' the previous text on flexResults instead of creating another tooltip.
                    Static ToolTip1 As New ToolTip()
                    ToolTip1.AutoPopDelay = 5000
                    ToolTip1.InitialDelay = 1000
                    ToolTip1.ReshowDelay = 500
                    ToolTip1.ShowAlways = True
                    ToolTip1.SetToolTip(Me.flexResults, sFilterText)
                End If
                If sField <> "" Then
                    ' A grouped query never uses DISTINCT. A query that is not grouped uses
                    ' DISTINCT unless a calculation column was met, in which case every row is
                    ' returned.
                    If bGroup Then
                        GridSQL = "SELECT " & sField & " " & sFrom
                        If sWhere <> "" Then
                            GridSQL = GridSQL & " WHERE (" & sWhere & ")"
                        End If
                        GridSQL = GridSQL & " " & sGroupFields
                    Else
                        If sChart Then
                            GridSQL = "SELECT " & sField & " " & sFrom
                        Else
                            GridSQL = "SELECT DISTINCT " & sField & " " & sFrom
                        End If
                        If sWhere <> "" Then
                            GridSQL = GridSQL & " WHERE (" & sWhere & ")"
                        End If
                    End If
                    If dtSort.Rows.Count > 0 Then
                        ' Sorting by SortOrder and then FieldName makes the ORDER BY priority
                        ' follow the user's order numbers, with ties broken by name.
                        Dim drTmp() As DataRow = dtSort.Select("", "SortOrder, FieldName")
                        Dim sSort As String = ""
                        For Each drTmp2 As DataRow In drTmp
                            If sSort <> "" Then
                                sSort &= ", "
                            End If
                            sSort &= drTmp2.Item("FieldName")
                            ' Only a SortType equal to caption 78 adds DESC; any other value
                            ' leaves the column in the default ascending order.
                            If drTmp2.Item("SortType") = myCaptions.ReadCaption(78, False) Then
                                sSort &= " DESC"
                            End If
                        Next
                        If sSort <> "" Then
                            GridSQL = GridSQL & " ORDER BY " & sSort
                        End If
                    End If
                Else
                    ' Reached when no row is ticked for inclusion, so no SELECT can be formed and
                    ' GridSQL stays empty.
                    MsgBox(myCaptions.ReadCaption(30, False), MsgBoxStyle.Exclamation, MyApp)
                End If
            Catch ex As Exception
                ' Covers conversion errors from CDate, a missing " AND " in a Between date filter
                ' and FormatException from NumericFilter. The error is shown with caption 33 and
                ' written to the error log, and it is not passed on to the caller.
                MsgBox(myCaptions.ReadCaption(33, False), MsgBoxStyle.Critical, MyApp)
                WriteToErrLog(ex, "frmSearch BuildSQL")
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Returns the filter unchanged in meaning, but split on "AND" without regard to case, with
    ''' each part trimmed and checked to be a plain decimal or exponent number. The parts are then
    ''' joined again with " AND ". Nothing or blank text returns "".
    ''' </summary>
    Private Function NumericFilter(ByVal oFilter As Object) As String
        Dim sText As String = If(oFilter Is Nothing, "", CStr(oFilter)).Trim()
        If sText = "" Then Return ""
        Dim sParts() As String = System.Text.RegularExpressions.Regex.Split(sText, "\s+AND\s+", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        For k As Integer = 0 To sParts.Length - 1
            sParts(k) = sParts(k).Trim()
            ' Accepts forms such as "12", "-3.5", ".5" and "1e3". A value such as "1,000" or "abc"
            ' fails and throws.
            If Not System.Text.RegularExpressions.Regex.IsMatch(sParts(k), "^[+-]?(\d+(\.\d*)?|\.\d+)([eE][+-]?\d+)?$") Then
                Throw New FormatException("Invalid numeric filter value: " & sText)
            End If
        Next
        Return String.Join(" AND ", sParts)
    End Function

End Class

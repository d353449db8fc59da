' Shared culture, date, string and DataTable helpers, gathered in one module.
' SetCurrentCultureFromDB reads the configured culture code and passes it to SetCurrentCulture,
' which stores the result in the shared myCulture and applies it to the current thread. The format
' functions read myCulture first and fall back to the thread culture, so they still return a
' pattern before any culture is set. CurrentDateTime prefers the database clock and falls back to
' the local clock. SearchFor builds a lazy chain of row filters that calls SearchRow on each row,
' and ToDataTable turns the result back into a table.
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

Public Module LocalizationFunctions
#Region "Localization Functions"

    Public Sub SetCurrentCultureFromDB()
        Dim config As New clsConfig
        Dim strTemp As String
        strTemp = config.GetStringSetting(clsConfig.eOptionID.CultureCode, "")
        ' An empty or missing setting leaves the thread culture as it is.
        If Not String.IsNullOrEmpty(strTemp) Then
            SetCurrentCulture(strTemp)
        End If
    End Sub

    Public Sub SetCurrentCulture(Optional ByVal strOverrideCulture As String = "")
        Try
            Dim CultureChanged As Boolean = False

            If myCulture Is Nothing Then
                CultureChanged = True
            End If

            ' The result may be Nothing. That case is handled below, so the thread culture is
            ' never set to Nothing.
            myCulture = CultureHelper.GetCultureInfo(Threading.Thread.CurrentThread.CurrentCulture, strOverrideCulture)

            If Not Threading.Thread.CurrentThread.CurrentUICulture Is myCulture Or CultureChanged Then
            End If

            If myCulture IsNot Nothing Then
                Threading.Thread.CurrentThread.CurrentUICulture = myCulture
                Threading.Thread.CurrentThread.CurrentCulture = myCulture
            Else
                ' A Nothing culture is logged at low level, and the thread keeps its previous
                ' cultures.
                ErrLog.WriteToErrLog(Nothing, "modGlobals SetCurrentCulture Nothing", eErrorLevel.Low, "Attempting to set culture to " & strOverrideCulture, False, 0)
            End If

        Catch ex As Exception
            ' Exceptions are logged and swallowed, so callers never see a failure here.
            ErrLog.WriteToErrLog(ex, "modGlobals SetCurrentCulture", eErrorLevel.Medium, "", False, 0)
        End Try

    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function EndOfDate(ByVal pDate As Date) As Date
        ' DateSerial drops the time part. The three additions then move the value to 23:59:59 of
        ' the same day. A value with fractional seconds past 23:59:59 compares later than this
        ' result.
        EndOfDate = DateSerial(pDate.Year, pDate.Month, pDate.Day)
        EndOfDate = EndOfDate.AddHours(23)
        EndOfDate = EndOfDate.AddMinutes(59)
        EndOfDate = EndOfDate.AddSeconds(59)
    End Function

    Public Function StartOfDate(ByVal pDate As Date) As Date
        ' Returns midnight at the start of pDate's day.
        StartOfDate = DateSerial(pDate.Year, pDate.Month, pDate.Day)
    End Function

    Public Function ShortDateFormat() As String
        If myCulture IsNot Nothing Then
            ShortDateFormat = myCulture.DateTimeFormat.ShortDatePattern
        Else
            ShortDateFormat = Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern
        End If
    End Function

    Public Function ShortTimeFormat() As String
        If myCulture IsNot Nothing Then
            ShortTimeFormat = myCulture.DateTimeFormat.ShortTimePattern
        Else
            ShortTimeFormat = Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortTimePattern
        End If

        ' Every 12-hour h becomes H, so "h:mm tt" turns into "H:mm tt" and "hh:mm tt" into "HH:mm tt".
        ShortTimeFormat = Replace(ShortTimeFormat, "h", "H")
        ' A pattern with a single hour letter is padded: "H:mm" becomes "HH:mm", so hours always
        ' take two digits.
        If CountInString(ShortTimeFormat, "H") = 1 Then
            ShortTimeFormat = Replace(ShortTimeFormat, "H", "HH")
        End If
        ' Removes every "t", which drops the AM/PM designator. For example, "HH:mm tt" becomes
        ' "HH:mm " with the space kept.
        ShortTimeFormat = Replace(ShortTimeFormat, "t", "")
    End Function

    Public Function DateTimeFormat() As String
        DateTimeFormat = ShortDateFormat() & " " & ShortTimeFormat()
    End Function

    Public Function CurrentDate() As Date
        ' Uses the database date when it can be read, truncated to midnight.
        CurrentDate = StartOfDate(CurrentDateTime)
    End Function

    Public Function CurrentDateTime() As Date
        Try
            Dim oDate As Object
            Using oCmd As New SqlClient.SqlCommand
            ' ExecuteScalar needs an open connection. If the connection is closed, or the
            ' procedure fails, the Catch below returns the local clock instead.
            oCmd.Connection = myDb.cnn
            oCmd.CommandType = CommandType.StoredProcedure
            oCmd.CommandText = "QRY_CurrentDateTime"
            oDate = oCmd.ExecuteScalar
            ' A null result from the procedure also falls back to the local clock.
            If IsNull(oDate) Then
                CurrentDateTime = System.DateTime.Now
            Else
                CurrentDateTime = CDate(oDate)
            End If
            End Using

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modGlobals CurrentDateTime", eErrorLevel.Medium, "", False, 0)
            CurrentDateTime = System.DateTime.Now
        End Try
    End Function
#End Region

#Region "General String Functions"
    <System.Runtime.CompilerServices.Extension>
    Public Function ToCSV(Of T)(ByVal lst As IEnumerable(Of T), Optional ByVal joinCharacter As String = ",") As String
        If lst Is Nothing Then
            ' A Nothing list yields an empty string rather than an exception.
            Return String.Empty
        End If
        Return String.Join(joinCharacter, lst.Select(Function(x) x.ToString()).ToArray())
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Contains(ByVal this As String, ByVal toCheck As String, ByVal comp As StringComparison) As Boolean
        ' An empty toCheck gives IndexOf 0, so it always counts as contained.
        Return this.IndexOf(toCheck, comp) >= 0
    End Function

    Public Function TakeCopy(ByVal dt As DataTable, Optional ByVal takeFirst As Integer = 100, Optional ByVal skipFirst As Integer = 0, Optional ByRef didTruncate As Boolean = False) As DataTable
        ' Select with no filter returns the table's current rows as an array, which are then
        ' windowed by skip and take.
        Dim tmp = dt.Select
        Dim rows = tmp.Skip(skipFirst).Take(takeFirst).ToArray
        Dim newDt = dt.Clone

        Array.ForEach(rows, Sub(row)
                                newDt.ImportRow(row)
                            End Sub)
        ' Flags whether the window missed any rows. With 250 rows, skip 0 and take 100, 250 <> 100
        ' gives True. With skip 200, 50 rows come back and 250 = 250 gives False. With skip 300, 0
        ' rows come back and 250 <> 300 gives True.
        didTruncate = tmp.Count <> skipFirst + rows.Count

        Return newDt
    End Function

#End Region

#Region "SearchFor"

    <System.Runtime.CompilerServices.Extension>
    Public Function SearchFor(ByVal dt As DataTable, ByVal searchText As String, Optional ByVal initialSelect As Func(Of DataRow, Boolean) = Nothing, Optional ByVal alwaysInclude As Func(Of DataRow, Boolean) = Nothing, Optional ByVal includedRowsAtTop As Boolean = True, Optional ByVal matchType As SearchMatch = SearchMatch.AllWordsMatch, Optional ByVal columnsToSearch As IEnumerable(Of String) = Nothing) As DataTable

        ' Passing dt to ToDataTable keeps dt's schema, so a search with no hits still returns an
        ' empty table with the right columns.
        Return dt.AsEnumerable.SearchFor(searchText, initialSelect:=initialSelect, alwaysInclude:=alwaysInclude, includedRowsAtTop:=includedRowsAtTop, matchType:=matchType, columnsToSearch:=columnsToSearch).ToDataTable(dt)

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function SearchFor(ByVal rows As IEnumerable(Of DataRow), ByVal searchText As String, Optional ByVal initialSelect As Func(Of DataRow, Boolean) = Nothing, Optional ByVal alwaysInclude As Func(Of DataRow, Boolean) = Nothing, Optional ByVal includedRowsAtTop As Boolean = True, Optional ByVal matchType As SearchMatch = SearchMatch.AllWordsMatch, Optional ByVal columnsToSearch As IEnumerable(Of String) = Nothing) As IEnumerable(Of DataRow)

        'Will return an enumeration so ensure you implement a force evaluation wherever returned.

        'Part 1 - Safety and setup
        Dim includedRows As New List(Of DataRow)
        ' Materialising rows lets includedRows hold every input row, before initialSelect runs,
        ' for the union in step 5. rows is then a separate copy, so the source is enumerated only
        ' once.
        If rows Is Nothing Then rows = New DataRow() {}
        If alwaysInclude IsNot Nothing OrElse columnsToSearch IsNot Nothing Then
            includedRows = rows.ToList
            rows = includedRows.ToList
        End If

        'Part 2 - Determine DataTable and columns to search
        Dim cols As List(Of DataColumn) = Nothing

        ' Column names are resolved against the first row's table, and unknown names are skipped.
        ' If no name is found, cols is an empty list and no row matches the search text. If
        ' columnsToSearch is Nothing, cols stays Nothing and SearchRow searches every column.
        If columnsToSearch IsNot Nothing AndAlso includedRows.Count > 0 Then
            Dim tbl = includedRows.FirstOrDefault.Table
            cols = New List(Of DataColumn)
            For Each colName As String In columnsToSearch
                If tbl.Columns.Contains(colName) Then
                    cols.Add(tbl.Columns(colName))
                End If
            Next
        End If

        '3 Initial selection is a pre-filter to the searchText and matchType processes. e.g., If only want non-deleted
        ' items to be checked against the searchText filter.
        If initialSelect IsNot Nothing Then rows = rows.Where(initialSelect)

        '4 Select rows that match the search text and matchType criteria
        If Not String.IsNullOrEmpty(searchText) Then
            '4.1 Exact match
            If matchType = SearchMatch.ExactMatchOnly Then
                ' The whole searchText must appear in one column, compared case-insensitively
                ' under the current culture.
                rows = rows.Where(Function(r) r.SearchRow(searchText, cols))
            Else
                '4.2 Any words match or ALL words must match
                Dim words As List(Of String) = searchText.Split({" "c, ControlChars.Tab, ControlChars.Lf, ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries).ToList
                rows = rows.Where(Function(r) r.SearchRow(words, matchType, cols))
            End If
        End If

        '5 OR against those rows that always are selected.
        If alwaysInclude IsNot Nothing Then
            ' Always-included rows come from includedRows, so they bypass initialSelect. Union
            ' compares DataRow references, so a row that both matched and is always included
            ' appears once.
            rows = rows.Union(includedRows.Where(alwaysInclude))
        End If

        '6 Bring back the forced selection to the top of the list (in memory sort)
        If includedRowsAtTop And alwaysInclude IsNot Nothing Then
            ' OrderByDescending on a Boolean key puts True rows first. The sort is stable, so each
            ' group keeps its earlier order.
            rows = rows.OrderByDescending(alwaysInclude)
        End If

        ' Nothing has run yet. Every filter above executes when the caller enumerates the result.
        Return rows
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToDataTable(ByVal rows As IEnumerable(Of DataRow), Optional ByVal dt As DataTable = Nothing) As DataTable
        ' Cloning copies only the schema, so the caller's table is never filled.
        If dt IsNot Nothing Then dt = dt.Clone

        For Each row In rows
            ' Without a template, the first row's table gives the schema. With no rows and no
            ' template, the function returns Nothing.
            If dt Is Nothing Then dt = row.Table.Clone
            dt.ImportRow(row)
        Next

        Return dt
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function SearchRow(ByVal dr As DataRow, ByVal text As String, Optional ByVal columnsToSearch As IEnumerable(Of DataColumn) = Nothing) As Boolean

        Dim dt As DataTable = dr.Table

        ' With no column list, every column is searched. A DBNull value gives an empty string and
        ' never matches non-empty text.
        If columnsToSearch Is Nothing Then columnsToSearch = dt.Columns.ToList

        For Each column As DataColumn In columnsToSearch
            If dr(column).ToString.Contains(text, StringComparison.CurrentCultureIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function SearchRow(ByVal dr As DataRow, ByVal words As IEnumerable(Of String), Optional ByVal matchType As SearchMatch = SearchMatch.AllWordsMatch, Optional ByVal columnsToSearch As IEnumerable(Of DataColumn) = Nothing) As Boolean

        ' A Nothing word list matches every row. An empty list matches none, because AnyMatch
        ' stays False.
        If words Is Nothing Then Return True
        Dim wds As List(Of String) = words.ToList
        Dim dt As DataTable = dr.Table

        If columnsToSearch Is Nothing Then columnsToSearch = dt.Columns.ToList

        ' Each column is judged on its own, so for AllWordsMatch all words must appear in the same
        ' column. For the words "red car", a row with "red bike" and "blue car" passes
        ' AnyWordMatches but fails AllWordsMatch.
        For Each column As DataColumn In columnsToSearch
            Dim AllMatch As Boolean = True
            Dim AnyMatch As Boolean = False

            For Each word As String In wds
                ' Uses an ordinal, case-insensitive comparison, unlike the culture-aware
                ' comparison in the single-text overload.
                If dr(column).ToString.Contains(word, StringComparison.OrdinalIgnoreCase) Then
                    AnyMatch = True
                Else
                    AllMatch = False
                End If
            Next

            ' ExactMatchOnly satisfies neither test, so this overload returns False for it.
            ' SearchFor sends that mode to the other overload.
            If matchType = SearchMatch.AnyWordMatches And AnyMatch Then Return True

            If matchType = SearchMatch.AllWordsMatch And AnyMatch And AllMatch Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Selects which SearchRow overload SearchFor uses and how the split words are combined.
    ''' </summary>
    Public Enum SearchMatch
        ExactMatchOnly = 0
        AnyWordMatches = 1
        AllWordsMatch = 2
    End Enum

#End Region

#Region "Select IDs"

    <System.Runtime.CompilerServices.Extension>
    Public Function SelectIDs(ByVal this As DataTable, ByVal IDs As IEnumerable(Of Integer), Optional ByVal UniqueIDColumn As String = Nothing) As DataTable
        ' IDs must not be Nothing. ToList lets Contains test the IDs repeatedly without
        ' enumerating the source again.
        Dim lstIDs As List(Of Integer) = IDs.ToList
        Dim newDt As DataTable = this.Clone

        For Each row As DataRow In this.Rows
            ' Keeps rows whose UniqueIDColumn (or first column if none is given), converted with CInt, is in IDs.
            If lstIDs.Contains(CInt(If(UniqueIDColumn Is Nothing, row(0), row(UniqueIDColumn)))) Then
                newDt.ImportRow(row)
            End If
        Next

        Return newDt
    End Function

#End Region

#Region "Cross Tab"

    ''' <summary>
    ''' Extension method to get the CrossTab of a datatable
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CrossTab(ByVal dtS As DataTable, ByVal leftColumn As String, ByVal topField As String, ByVal dataValue As String, Optional ByVal topFieldFormat As String = "{0}", Optional ByVal defaultDataValue As Object = Nothing) As DataTable

        If dtS Is Nothing Then Return Nothing

        Dim dtD As New DataTable
        dtD.TableName = dtS.TableName
        Dim dtLeft As New DataTable
        Dim dtTop As New DataTable
        ' Each distinct left value becomes a row, and each distinct top value becomes a column.
        ' Both sets are read through DefaultView, so any filter set on that view applies to them.
        dtLeft = dtS.DefaultView.ToTable(True, dtS.Columns(leftColumn).ColumnName)
        dtTop = dtS.DefaultView.ToTable(True, dtS.Columns(topField).ColumnName)

        ' create the dtDestination schema
        Dim leftCol As New DataColumn

        leftCol.ColumnName = leftColumn
        leftCol.Caption = leftColumn
        leftCol.DataType = dtS.Columns(leftColumn).DataType
        dtD.Columns.Add(leftCol)

        For Each topColrow As DataRow In dtTop.Rows
            Dim topColumn As New DataColumn

            ' A column name is the top value passed through topFieldFormat and trimmed. For
            ' example, "Week {0}" with 3 gives "Week 3". Two values that format to the same name,
            ' or to leftColumn's name, make Columns.Add throw.
            topColumn.ColumnName = String.Format(topFieldFormat, topColrow(topField)).Trim
            ' Without defaultDataValue, the column keeps DataColumn's default String type, and
            ' empty cells stay DBNull.
            If defaultDataValue IsNot Nothing Then
                topColumn.DefaultValue = defaultDataValue
                topColumn.DataType = defaultDataValue.GetType
            End If
            dtD.Columns.Add(topColumn)
        Next

        For Each leftrow As DataRow In dtLeft.Rows
            Dim dRow As DataRow
            dRow = dtD.NewRow
            dRow(0) = leftrow(leftColumn)
            dtD.Rows.Add(dRow)
        Next

        ' Fill in values in dtDestination
        Dim i As Integer = 0

        For Each dRowS As DataRow In dtS.Rows
            ' Left values are compared as strings, and the data value is stored as its string
            ' form.
            Dim lCol As String = dRowS(leftColumn).ToString
            Dim dataV As String = dRowS(dataValue).ToString
            Dim tCol As String = String.Format(topFieldFormat, dRowS(topField)).Trim
            ' found the left column, find the top column, then insert data
            For Each dRowD As DataRow In dtD.Rows
                If lCol = dRowD(0).ToString Then 'found Left Column
                    For i = 0 To dRowD.Table.Columns.Count - 1
                        If dRowD.Table.Columns(i).ColumnName = tCol Then
                            ' in this case we found the right column on the left row.  Input the data and drop through stream.
                            Dim r As Integer = dtD.Rows.IndexOf(dRowD)
                            ' When several source rows share a left and top pair, the last one
                            ' processed overwrites the earlier ones.
                            dtD.Rows(r)(i) = dataV
                            Exit For
                        End If
                    Next
                    Exit For
                End If
            Next
        Next

        ' Finally sort it
        dtD.DefaultView.Sort = dtD.Columns(0).ColumnName
        Return dtD
    End Function
#End Region

#Region "To List"

    <System.Runtime.CompilerServices.Extension>
    Public Function FromCSV(ByVal csv As String, Optional ByVal trimItems As Boolean = True) As List(Of String)
        ' Empty entries are dropped before trimming. So "a,,b" gives a and b, while "a, ,b" gives
        ' a, an empty string and b.
        Return ToList(csv, {","}, trimItems)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToList(ByVal csv As String, ByVal seperator As String, Optional ByVal trimItems As Boolean = True) As List(Of String)
        If String.IsNullOrEmpty(seperator) Then
            ' A Nothing or empty separator falls back to a comma.
            seperator = ","
        End If
        Return ToList(csv, {seperator}, trimItems)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToList(ByVal csv As String, ByVal seperator As IEnumerable(Of String), Optional ByVal trimItems As Boolean = True) As List(Of String)
        Dim lst As List(Of String)
        If seperator Is Nothing Then seperator = {","}
        ' csv must not be Nothing, because Split is called on it directly.
        lst = csv.Split(seperator.ToArray, StringSplitOptions.RemoveEmptyEntries).Select(Function(x As String) If(trimItems, x.Trim, x)).ToList
        Return lst
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToList(ByVal col As DataColumnCollection) As List(Of DataColumn)

        ' Copies the collection into a typed list. SearchRow uses this as its default set of
        ' columns.
        Dim lst As New List(Of DataColumn)
        For Each cr As DataColumn In col
            lst.Add(cr)
        Next
        Return lst
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToList(ByVal col As DataTableCollection) As List(Of DataTable)

        ' Copies each table into a typed list, in the collection's order.
        Dim lst As New List(Of DataTable)
        For Each cr As DataTable In col
            lst.Add(cr)
        Next
        Return lst
    End Function

#End Region

End Module

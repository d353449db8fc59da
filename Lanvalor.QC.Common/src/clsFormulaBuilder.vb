' Converts assessment formulas between a stored form that names questions and headers by ID, such
' as [Score(12)], and an editable form that names them by text in hash marks, such as
' [Score(#Age#)]. Both directions use question and header tables that stored procedures load once
' per instance. Validate converts to the stored form, then looks for unbalanced brackets and
' unresolved hash-marked names. ConvertFormulaHeaders separately swaps header text using a cached
' replacement list.
Imports System.Text.RegularExpressions
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

Public Class clsFormulaBuilder

    Public ReadOnly Property UserID As Integer
    Public ReadOnly Property AssessmentID As Integer


    ''' <summary>
    ''' Outcome of Validate; IsValid is set true only when Issues is empty.
    ''' </summary>
    Public Class FormulaResult
        Public UserFormula As String
        Public DBFormula As String
        Public IsValid As Boolean
        Public Issues As New List(Of String)
    End Class

    ''' <summary>
    ''' One row of QRY_Assessment_GetFormulaReplacements: text to look for and the text that takes
    ''' its place.
    ''' </summary>
    Private Class replacement_header

        Public original As String
        Public replacement As String


    End Class

    ''' <summary>
    ''' Both IDs are fixed for the life of the instance and feed the stored procedure parameters and
    ''' the replacement cache key.
    ''' </summary>
    Sub New(ByVal UserID As Integer, ByVal assessmentID As Integer)
        _UserID = UserID
        _AssessmentID = assessmentID
    End Sub

    ''' <summary>
    ''' Nothing means not yet loaded, so the next call queries again.
    ''' </summary>
    Private _headerDT As DataTable = Nothing
    Private _questionDT As DataTable = Nothing

    ''' <summary>
    ''' On error it logs and returns Nothing without caching, so a later call retries.
    ''' </summary>
    Public Function QuestionTreeView() As DataTable
        If _questionDT IsNot Nothing Then Return _questionDT

        Try
            Using cmd = New Global.System.Data.SqlClient.SqlCommand("QRY_AssessmentQuestion_AdminTreeView", SystemGlobals.myDb.cnn) With {.CommandType = Global.System.Data.CommandType.StoredProcedure}
                cmd.Parameters.AddWithValue("@AssessmentID", AssessmentID)
                _questionDT = DataFunctions.OpenDataTable(cmd)
                Return _questionDT
            End Using
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsFormulaBuilder FillQuestionsTreeView", eErrorLevel.Medium)
            Return Nothing
        End Try
    End Function

    Public Function HeaderTreeView() As DataTable
        If _headerDT IsNot Nothing Then Return _headerDT

        Try
            Using cmd = New Global.System.Data.SqlClient.SqlCommand("QRY_AssessmentHeader_TreeViewList", SystemGlobals.myDb.cnn) With {.CommandType = Global.System.Data.CommandType.StoredProcedure}
                cmd.Parameters.AddWithValue("@AssessmentID", AssessmentID)
                _headerDT = DataFunctions.OpenDataTable(cmd)
                Return _headerDT
            End Using
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsFormulaBuilder FillHeaderTreeView", eErrorLevel.Medium)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Each ID reference is replaced by exact text search per row; e.g. question 12 named Age turns
    ''' [Response(12)]+[Score(12)] into [Response(#Age#)]+[Score(#Age#)]. The search includes the
    ''' closing )], so [Response(12)] never matches inside [Response(123)].
    ''' </summary>
    Public Function ConvertToUserFormula(ByVal databaseFormula As String) As String
        Try
            If databaseFormula Is Nothing Then Return Nothing
            Dim QuestionDT = QuestionTreeView()
            Dim headreDT = HeaderTreeView()

            Dim formula As String = databaseFormula

            For Each row As DataRow In QuestionDT.Rows
                Dim replaceme As String = "[Response(" & row("AssessmentQuestionID") & ")]"
                If formula.Contains(replaceme) Then formula = formula.Replace(replaceme, "[Response(#" & row("Question") & "#)]")
                replaceme = "[Score(" & row("AssessmentQuestionID") & ")]"
                If formula.Contains(replaceme) Then formula = formula.Replace(replaceme, "[Score(#" & row("Question") & "#)]")
            Next

            For Each row As DataRow In headreDT.Rows
                Dim replaceme As String = "[Header(" & row("AssessmentHeaderID") & ")]"
                If formula.Contains(replaceme) Then formula = formula.Replace(replaceme, "[Header(#" & row("HeaderText") & "#)]")
            Next

            Return formula
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsFormulaBuilder ConvertToUserFormula", eErrorLevel.Medium, databaseFormula)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Takes idColumn from the first row whose matchcolumn equals value exactly and
    ''' case-sensitively; no match gives Nothing, which is passed through SystemGlobals.ConvString.
    ''' </summary>
    Private Function getValueFromDT(dt As DataTable, idColumn As String, matchcolumn As String, value As String) As String
        Return SystemGlobals.ConvString((From row In dt.AsEnumerable() Where row(matchcolumn).Equals(value) Select row(idColumn)).FirstOrDefault())
    End Function

    Private Function replaceField(ByVal input As String, matcher As String, dt As DataTable, idColumn As String, matchcolumn As String) As String
        ' Only Name(#text#) is matched, so the square brackets stay; e.g. Header(#Intro#) with
        ' header ID 5 becomes Header(5). Replace changes every copy of a match, and unknown names
        ' keep their hashes for Issues to report.
        Dim rgx As New Regex(matcher & "\(#([^#]*)#\)")
        For Each m As Match In rgx.Matches(input)
            Dim all = m.Groups(0).Value
            Dim fldname = m.Groups(1).Value
            Dim idValue = getValueFromDT(dt, idColumn, matchcolumn, fldname)

            If Not String.IsNullOrEmpty(idValue) Then input = input.Replace(all, matcher & "(" & idValue & ")")
        Next
        Return input
    End Function

    ''' <summary>
    ''' Headers, responses and scores are resolved in turn against the cached tables. On any error
    ''' the result is an empty string, which Validate treats as a failed conversion.
    ''' </summary>
    Public Function ConvertToDBFormula(ByVal userFormula As String) As String
        Try
            Dim QuestionDT = QuestionTreeView()
            Dim headreDT = HeaderTreeView()

            Dim formula As String = userFormula
            formula = replaceField(formula, "Header", headreDT, "AssessmentHeaderID", "HeaderText")
            formula = replaceField(formula, "Response", QuestionDT, "AssessmentQuestionID", "Question")
            formula = replaceField(formula, "Score", QuestionDT, "AssessmentQuestionID", "Question")
            Return formula
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsFormulaBuilder ConvertToDBFormula", eErrorLevel.Medium, userFormula)
            Return String.Empty
        End Try
    End Function

    Private Function Issues(ByVal dbFormula As String) As List(Of String)
        Dim results As New List(Of String)

        If CountCharacter(dbFormula, "["c) <> CountCharacter(dbFormula, "]"c) Then
            results.Add("Mismatched square brackets.")
        End If
        If CountCharacter(dbFormula, "("c) <> CountCharacter(dbFormula, ")"c) Then
            results.Add("Mismatched brackets.")
        End If

        Dim flds As New List(Of String)
        ' Catches a name that follows an opening hash and ends at the next hash, ) or ], e.g.
        ' Intro in (#Intro#) or (#Intro).
        Dim rgx As New Regex("#([^#\)\]]+)[#]*")
        Dim fld As String
        For Each m As Match In rgx.Matches(dbFormula)
            fld = m.Groups(1).Value
            If Not flds.Contains(fld) Then
                flds.Add(fld)
                results.Add(fld & " is not a valid field name.")
            End If
        Next
        ' Catches a name that ends with a closing hash and contains no ( or [, e.g. Intro in
        ' (Intro#); a name the first pattern already reported is not listed twice.
        rgx = New Regex("[#]*([^#\(\[]+)#")
        For Each m As Match In rgx.Matches(dbFormula)
            Dim fieldName = m.Groups(1).Value
            If Not flds.Contains(fieldName) Then
                flds.Add(fieldName)
                results.Add(fieldName & " is not a valid field name.")
            End If
        Next

        Return results
    End Function

    Private Function CountCharacter(ByVal source As String, ByVal character As Char) As Integer
        Dim result = 0
        For Each ch As Char In source
            If ch = character Then result += 1
        Next
        Return result
    End Function

    ''' <summary>
    ''' The parameter has no declared type, so it is Object and is converted to String on the call
    ''' to ConvertToDBFormula.
    ''' </summary>
    Public Function Validate(ByVal userFormula) As FormulaResult
        Dim newformula = ConvertToDBFormula(userFormula)
        Dim issueList = Issues(newformula)
        ' An empty result counts as a failed conversion unless the input was itself the empty
        ' string; a Nothing input is not excluded, because only the empty string is compared.
        If String.IsNullOrEmpty(newformula) AndAlso Not "".Equals(userFormula) Then
            issueList.Add("The formula could not be converted.")
        End If
        Dim isValid As Boolean = (issueList.Count = 0)
        Return New FormulaResult With {
                .IsValid = isValid,
                .Issues = issueList,
                .UserFormula = userFormula,
                .DBFormula = newformula
        }
    End Function

    ''' <summary>
    ''' Key example: assessment 7 with type 3 gives Replacement7:3. Only Nothing from the cache
    ''' triggers a load, and the loaded list is stored even when empty.
    ''' </summary>
    Private Function GetHeaderReplacements(assessmentTypeID As Integer) As List(Of replacement_header)
        Dim cache As New clsCache(Of List(Of replacement_header))("ReplacementHeader")
        Dim key As String = "Replacement" & AssessmentID.ToString & ":" & assessmentTypeID.ToString
        Dim data As New List(Of replacement_header)


        data = cache.Item(key)

        If data Is Nothing Then
            data = LoadHeaderReplacements(assessmentTypeID)
            cache.Item(key) = data
        End If

        Return data
    End Function

    ''' <summary>
    ''' Reads pairs for the user, assessment and type; a Nothing table yields an empty list. Errors
    ''' are not caught here and reach the caller of ConvertFormulaHeaders.
    ''' </summary>
    Private Function LoadHeaderReplacements(assessmentTypeID As Integer) As List(Of replacement_header)

        Dim data As New List(Of replacement_header)

        Using cmd As New SqlClient.SqlCommand("QRY_Assessment_GetFormulaReplacements", SystemGlobals.myDb.cnn) With {.CommandType = CommandType.StoredProcedure}
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.Parameters.AddWithValue("@AssessmentID", AssessmentID)
            cmd.Parameters.AddWithValue("@AssessmentTypeID", assessmentTypeID)

            Dim dt As DataTable = DataFunctions.OpenDataTable(cmd)

            If dt IsNot Nothing Then
                For Each row As DataRow In dt.Rows
                    data.Add(New replacement_header With {.original = SystemGlobals.ConvString(row("OriginalHeader")),
                                                          .replacement = SystemGlobals.ConvString(row("ReplacementHeader"))
                             })
                Next row
            End If
        End Using

        Return data

    End Function

    Public Function ConvertFormulaHeaders(ByVal databaseFormula As String, assessmentTypeID As Integer) As String

        If databaseFormula Is Nothing Then Return Nothing

        Dim formula As String = databaseFormula
        Dim reps = GetHeaderReplacements(assessmentTypeID)
        ' Pairs apply in list order to the working formula, so text produced by one pair can be
        ' matched by a later one; pairs whose two texts are equal are skipped.
        For Each replacement In reps
            ' The presence test reads the working formula and ignores case, and Replace uses
            ' a text comparison, so occurrences in any case change.
            If replacement.original <> replacement.replacement And
                LocalizationFunctions.Contains(formula, replacement.original, StringComparison.CurrentCultureIgnoreCase) Then
                formula = Replace(formula, replacement.original, replacement.replacement, 1, -1, CompareMethod.Text)
            End If
        Next

        Return formula
    End Function

End Class

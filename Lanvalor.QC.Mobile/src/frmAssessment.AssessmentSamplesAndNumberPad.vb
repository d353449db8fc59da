' Handles the editor buttons on frmAssessment's answer grids: text dialogs, instrument readings,
' numeric up/down steps, the number pad and the samples dialog. ShowAssessmentNumberPad picks the
' grid and column-name set from _assessmentFormat and routes each button key to its action. For
' multi-check formats, SamplesAction first gives _assessmentSamples an ID key and hands the dialog
' a copy holding only the current check's rows. On OK it merges that copy back by ID. Other
' formats let the dialog edit _assessmentSamples directly. After OK, the active row's response and
' comment are written back and dependent sample summary rows are recalculated.
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Common.SystemGlobals
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Enumerators = Lanvalor.QC.Common.Enumerators

Partial Public Class frmAssessment
  Inherits Form

#Region " Form Level Variables "

#End Region


#Region " Form/Control Events "

  ''' <summary>
  ''' Opens the shared text dialog on the Response column of gridAssessment's active row; the
  ''' handler below does the same for QuestionComment.
  ''' </summary>
  Private Sub ShowAssessmentTextDialog(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs)
    ShowTextDialog(Me.gridAssessment, "Response")
  End Sub
  Private Sub ShowAssessmentCommentDialog(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs)
    ShowTextDialog(Me.gridAssessment, "QuestionComment")
  End Sub
#End Region

#Region " Functions and Subs "

  ''' <summary>
  ''' Gives _assessmentSamples the integer key that the multi-check filter and merge depend on.
  ''' SamplesAction calls it before filtering so that every live row has an ID when the merge
  ''' converts IDs with CInt.
  ''' </summary>
  Private Sub SetupAssessmentSampleDataTableForMultiCheck()

    ' The column is added only once, so repeated calls keep existing IDs.
    If Not _assessmentSamples.Columns.Contains("ID") Then
      _assessmentSamples.Columns.Add("ID", GetType(Integer))
      _assessmentSamples.Columns("ID").AutoIncrement = True
      _assessmentSamples.Columns("ID").AutoIncrementSeed = 1
    End If

    ' Each live row with no ID gets its position plus one, e.g. the third row gets 3. The AndAlso
    ' skips deleted rows, whose fields cannot be read.
    For i = 0 To _assessmentSamples.Rows.Count - 1
      If _assessmentSamples.Rows(i).RowState <> DataRowState.Deleted AndAlso IsNull(_assessmentSamples.Rows(i)("ID")) Then
        _assessmentSamples.Rows(i)("ID") = i + 1
      End If
    Next

    Dim columns(1) As DataColumn
    columns(0) = _assessmentSamples.Columns("ID")
    _assessmentSamples.PrimaryKey = columns
  End Sub


  ''' <summary>
  ''' Returns one check's sample rows as a separate table with the same schema, so dialog edits
  ''' reach _assessmentSamples only through the merge. When the table is empty or has no Postfix
  ''' column, the master table itself is returned.
  ''' </summary>
  Private Function FilterAssessmentSampleDataByMultiCheckId(currentCheckPostfix As Integer) As DataTable

    If _assessmentSamples.Rows.Count > 0 And _assessmentSamples.Columns.Contains("Postfix") Then
      Dim filteredAssessmentSampleDataTable As DataTable = _assessmentSamples.Clone
      ' Object.Equals on the boxed value matches only when the stored Postfix is an Integer equal
      ' to currentCheckPostfix.
      Dim rows As DataRow() = (From dr In _assessmentSamples Where dr.RowState <> DataRowState.Deleted Where dr("Postfix").Equals(currentCheckPostfix)).ToArray()
      For Each row As DataRow In rows
        filteredAssessmentSampleDataTable.ImportRow(row)
      Next
      Return filteredAssessmentSampleDataTable
    Else
      Return _assessmentSamples
    End If

  End Function


  ''' <summary>
  ''' Writes one column only when Object.Equals sees a difference. Two DBNull values count as equal,
  ''' so a null source leaves the destination's default in place.
  ''' </summary>
  Private Sub UpdateColumnIfDifferent(source As DataRow, destination As DataRow, columnName As String)

    If Not source(columnName).Equals(destination(columnName)) Then
      destination(columnName) = source(columnName)
    End If

  End Sub

  ''' <summary>
  ''' Applies the dialog's edited copy (sample) to master for one postfix, matching rows by ID. Here
  ''' sampleRows holds master's rows for this postfix and masterRows holds the copy's rows.
  ''' </summary>
  Private Sub MergeSampleDataBackInToMaster(sample As DataTable, master As DataTable, postFix As Integer)

    ' DataTable does not override Equals, so this is a reference check. When the filter returned
    ' master itself, the dialog already edited it in place and nothing is merged.
    If Not master.Equals(sample) Then

        ' ToDictionary throws on a duplicate ID and CInt fails on a null one, so IDs must be
        ' filled and unique first.
        Dim sampleRows     = (From dr In master Where dr.RowState <> DataRowState.Deleted Where dr("Postfix") = postFix).ToDictionary(Of Integer)(Function(dr) CInt(dr("ID")))
        Dim masterRows     = (From dr In sample Where dr.RowState <> DataRowState.Deleted).ToDictionary(Of Integer)(Function(dr) CInt(dr("ID")))
        Dim sampleRowKeys  = sampleRows.Keys.ToList()
        Dim masterRowKeys  = masterRows.Keys.ToList()
        ' Example: master rows for this postfix have IDs 3 and 4, and the copy has IDs 4 and 7. ID
        ' 3 is deleted, ID 4 is updated and ID 7 is added.
        Dim matchingIds    = sampleRowKeys.Intersect(masterRowKeys).ToList()
        Dim rowsToBeAdded  = masterRowKeys.Except(sampleRowKeys)
        Dim rowsTheyDeleted = sampleRowKeys.Except(masterRowKeys).ToList()

        For Each kvp As KeyValuePair(Of Integer, DataRow) In sampleRows
            Dim id As Integer = kvp.Key
            Dim sampledRow As DataRow = kvp.Value
            ' Delete only marks an existing row as Deleted, which is why both queries above skip
            ' that state.
            If rowsTheyDeleted.Contains(id) Then
                sampledRow.Delete()
            End If

            If matchingIds.Contains(id) Then
                Dim masterRow As DataRow = masterRows(id)
                ' Only these five sample columns are synced; other columns of the master row keep
                ' their values.
                UpdateColumnIfDifferent(masterRow, sampledRow, "AssessmentQuestionID")
                UpdateColumnIfDifferent(masterRow, sampledRow, "SampleNo")
                UpdateColumnIfDifferent(masterRow, sampledRow, "Sample_Numeric")
                UpdateColumnIfDifferent(masterRow, sampledRow, "Recommended_QAFlagID")
                UpdateColumnIfDifferent(masterRow, sampledRow, "Postfix")
            End If
        Next
        ' ID is not among the copied columns, so each new row takes its ID from master's own
        ' auto-increment counter, not from the copy.
        For Each id In rowsToBeAdded
            Dim masterRow As DataRow = masterRows(id)
            Dim newRow As DataRow = master.NewRow()

            UpdateColumnIfDifferent(masterRow, newRow, "AssessmentQuestionID")
            UpdateColumnIfDifferent(masterRow, newRow, "SampleNo")
            UpdateColumnIfDifferent(masterRow, newRow, "Sample_Numeric")
            UpdateColumnIfDifferent(masterRow, newRow, "Recommended_QAFlagID")
            UpdateColumnIfDifferent(masterRow, newRow, "Postfix")

            master.Rows.Add(newRow)
        Next
    End If

  End Sub


  ''' <summary>
  ''' Handles every editor button on the grids by e.Button.Key. Any exception, such as there being
  ''' no active row, is logged through ErrLog and not rethrown.
  ''' </summary>
  Private Sub ShowAssessmentNumberPad(sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs)

    Try

      Dim activeGrid As Infragistics.Win.UltraWinGrid.UltraGrid
      Dim columnNames As IColumnNames
      ' Multi-check formats keep one set of response columns per check in gridMultiCheck, so the
      ' names are built from _currentCheckSuffix.
      Select Case _assessmentFormat
        Case eAssessmentFormat.MultiCheck2, eAssessmentFormat.MultiCheck3, eAssessmentFormat.MultiCheck4
          activeGrid = gridMultiCheck
          columnNames = New MultiCheckColumnNames(_currentCheckSuffix)
        Case Else
          activeGrid = gridAssessment
          columnNames = New StandardColumnNames()
      End Select


      Select Case e.Button.Key
        Case "Samples"
          SamplesAction(activeGrid, columnNames)
        Case "Instrument"
          ' The instrument is built from InstrumentID, or 0 when it is null; a Nothing reading
          ' leaves the response unchanged.
          Dim instrument = New clsInstrument(NullToZero(activeGrid.ActiveRow.Cells("InstrumentID").Value))
          Dim value = instrument.GetReadingValue()
          If value IsNot Nothing Then
            activeGrid.ActiveRow.Cells(columnNames.Response).Value = NullToZero(value)
          End If
        Case "QuestionComment"
          ' This always targets gridMultiCheck and the current check's comment column, whatever
          ' the format.
          ShowTextDialog(Me.gridMultiCheck, "Comments_" & _currentCheckSuffix)
        Case "NumericUp"

          ' Steps by 1 for whole-number types and 0.1 for decimal types, and an empty response
          ' starts at the step: null becomes 0.1, then a second press gives 0.2. Lookup questions
          ' step by their Lookup_DataTypeID, and other types are left unchanged.
          Select Case activeGrid.ActiveRow.Cells("DataTypeID").Value
            Case Enumerators.DataType.NumericUpDown
              If IsNull(activeGrid.ActiveRow.Cells(columnNames.Response).Value) Then
                activeGrid.ActiveRow.Cells(columnNames.Response).Value = 1
              Else
                activeGrid.ActiveRow.Cells(columnNames.Response).Value += 1
              End If
            Case Enumerators.DataType.NumericDecimalUpDown
              If IsNull(activeGrid.ActiveRow.Cells(columnNames.Response).Value) Then
                activeGrid.ActiveRow.Cells(columnNames.Response).Value = 0.1
              Else
                activeGrid.ActiveRow.Cells(columnNames.Response).Value += 0.1
              End If
            Case Enumerators.DataType.Lookup
              Select Case activeGrid.ActiveRow.Cells("Lookup_DataTypeID").Value
                Case Enumerators.DataType.NumericUpDown
                  If IsNull(activeGrid.ActiveRow.Cells(columnNames.Response).Value) Then
                    activeGrid.ActiveRow.Cells(columnNames.Response).Value = 1
                  Else
                    activeGrid.ActiveRow.Cells(columnNames.Response).Value += 1
                  End If
                Case Enumerators.DataType.NumericDecimalUpDown
                  If IsNull(activeGrid.ActiveRow.Cells(columnNames.Response).Value) Then
                    activeGrid.ActiveRow.Cells(columnNames.Response).Value = 0.1
                  Else
                    activeGrid.ActiveRow.Cells(columnNames.Response).Value += 0.1
                  End If
              End Select
          End Select

        Case "NumericDown"

          ' Mirrors NumericUp: an empty response becomes -1 or -0.1, otherwise the step is
          ' subtracted.
          Select Case activeGrid.ActiveRow.Cells("DataTypeID").Value
            Case Enumerators.DataType.NumericUpDown
              If IsNull(activeGrid.ActiveRow.Cells(columnNames.Response).Value) Then
                activeGrid.ActiveRow.Cells(columnNames.Response).Value = -1
              Else
                activeGrid.ActiveRow.Cells(columnNames.Response).Value -= 1
              End If
            Case Enumerators.DataType.NumericDecimalUpDown
              If IsNull(activeGrid.ActiveRow.Cells(columnNames.Response).Value) Then
                activeGrid.ActiveRow.Cells(columnNames.Response).Value = -0.1
              Else
                activeGrid.ActiveRow.Cells(columnNames.Response).Value -= 0.1
              End If
            Case Enumerators.DataType.Lookup
              Select Case activeGrid.ActiveRow.Cells("Lookup_DataTypeID").Value
                Case Enumerators.DataType.NumericUpDown
                  If IsNull(activeGrid.ActiveRow.Cells(columnNames.Response).Value) Then
                    activeGrid.ActiveRow.Cells(columnNames.Response).Value = -1
                  Else
                    activeGrid.ActiveRow.Cells(columnNames.Response).Value -= 1
                  End If
                Case Enumerators.DataType.NumericDecimalUpDown
                  If IsNull(activeGrid.ActiveRow.Cells(columnNames.Response).Value) Then
                    activeGrid.ActiveRow.Cells(columnNames.Response).Value = -0.1
                  Else
                    activeGrid.ActiveRow.Cells(columnNames.Response).Value -= 0.1
                  End If
              End Select
          End Select

        Case Else
          ' Any other key opens the number pad on the chosen grid.
          Call ShowNumberPad(activeGrid)
      End Select
    Catch ex As Exception
      ErrLog.WriteToErrLog(ex, "frmAssessment ShowAssessmentNumberPad", eErrorLevel.Error, "", False, 0)
    End Try

  End Sub

  ''' <summary>
  ''' Opens the samples dialog for the active row and applies its results. The grid's DataSource
  ''' must be a DataTable for the cast to succeed.
  ''' </summary>
  Private Sub SamplesAction(gridActiveGrid As UltraGrid, columnNames As IColumnNames)
    Dim frmSamples As New frmSamplesDialog
    frmSamples.HeaderDataTable = CType(gridHeader.DataSource, DataTable)
    frmSamples.QuestionResponsesDataTable = CType(gridActiveGrid.DataSource, DataTable)

    Dim dataTypeID As Integer
    Dim instrumentDataTypeID As Integer


    Select Case _assessmentFormat
      Case eAssessmentFormat.MultiCheck2, eAssessmentFormat.MultiCheck3, eAssessmentFormat.MultiCheck4
        ' IDs must exist before filtering because the merge after OK matches rows by ID.
        SetupAssessmentSampleDataTableForMultiCheck()
        frmSamples.CurrentCheckPostfix = _currentCheckSuffix
        frmSamples.SamplesDataTable = FilterAssessmentSampleDataByMultiCheckId(_currentCheckSuffix)
      Case Else
        frmSamples.SamplesDataTable = _assessmentSamples
    End Select

    frmSamples.Text += " [" & gridActiveGrid.ActiveRow.Cells(columnNames.Question).Text & "]"
    frmSamples.AssessmentQuestionID = CInt(gridActiveGrid.ActiveRow.Cells(columnNames.AssessmentQuestion).Value)
    instrumentDataTypeID = NullToZero(gridActiveGrid.ActiveRow.Cells("Sample_DataTypeID").Value)
    dataTypeID = NullToZero(gridActiveGrid.ActiveRow.Cells("DataTypeID").Value)
    ' A sample data type other than None overrides the question's own DataTypeID for the dialog.
    frmSamples.DataTypeID = If(instrumentDataTypeID = Enumerators.DataType.None, dataTypeID, instrumentDataTypeID)
    frmSamples.InstrumentID = NullToZero(gridActiveGrid.ActiveRow.Cells("InstrumentID").Value)

    ' Only OK applies anything; the dialog is disposed after either result.
    Dim result As DialogResult = frmSamples.ShowDialog(myForms.AppMDIForm)
    If result = DialogResult.OK Then
      Dim samplesDataTable As DataTable

      Select Case _assessmentFormat
        Case eAssessmentFormat.MultiCheck2, eAssessmentFormat.MultiCheck3, eAssessmentFormat.MultiCheck4
          MergeSampleDataBackInToMaster(frmSamples.SamplesDataTable, _assessmentSamples, frmSamples.CurrentCheckPostfix)
          ' In multi-check formats, summaries are computed from the dialog's copy, which holds
          ' only the current check's rows.
          samplesDataTable = frmSamples.SamplesDataTable
        Case Else
          samplesDataTable = _assessmentSamples
      End Select

      ' The response is overwritten only when the samples have no separate type or share the
      ' question's type; otherwise only the comment below changes.
      If instrumentDataTypeID = Enumerators.DataType.None Or instrumentDataTypeID = dataTypeID Then
        gridActiveGrid.ActiveRow.Cells(columnNames.Response).Value = frmSamples.ReturnValue

        ' Recalc any sample summary lookup values
        For Each row As UltraGridRow In gridActiveGrid.Rows
          ' Recomputes each SampleSummaryLookup row whose Lookup points at the active question. It
          ' passes the active question's DataTypeID and ID, the row's SampleSummaryID and its
          ' sample set (0 when LookupSampleSet is null), then locks the cell against hand edits.
          If NullToZero(row.Cells("DataTypeID").Value) = Enumerators.DataType.SampleSummaryLookup Then
            If NullToZero(row.Cells(columnNames.Lookup).Value) = gridActiveGrid.ActiveRow.Cells(columnNames.AssessmentQuestion).Value Then
              If Not IsNull(row.Cells("LookupSampleSet").Value) Then
                row.Cells(columnNames.Response).Value = _response.GetSampleSummary(NullToZero(gridActiveGrid.ActiveRow.Cells("DataTypeID").Value), NullToZero(gridActiveGrid.ActiveRow.Cells(columnNames.AssessmentQuestion).Value), NullToZero(row.Cells("SampleSummaryID").Value), samplesDataTable, CInt(row.Cells("LookupSampleSet").Value))
              Else
                row.Cells(columnNames.Response).Value = _response.GetSampleSummary(NullToZero(gridActiveGrid.ActiveRow.Cells("DataTypeID").Value), NullToZero(gridActiveGrid.ActiveRow.Cells(columnNames.AssessmentQuestion).Value), NullToZero(row.Cells("SampleSummaryID").Value), samplesDataTable, 0)
              End If

              row.Cells(columnNames.Response).Activation = Activation.NoEdit
            End If
          End If
        Next

      End If

      ' Blank or whitespace-only sample text clears the comment to an empty string.
      If String.IsNullOrWhiteSpace(frmSamples.SampleText) Then
        gridActiveGrid.ActiveRow.Cells(columnNames.QuestionComment).Value = ""
      Else

        gridActiveGrid.ActiveRow.Cells(columnNames.QuestionComment).Value = frmSamples.SampleText
        Select Case _assessmentFormat
          Case eAssessmentFormat.MultiCheck2, eAssessmentFormat.MultiCheck3, eAssessmentFormat.MultiCheck4
            ' Only multi-check rows get the comment indicator, for the current check's suffix.
            ShowCommentIndicator(gridActiveGrid.ActiveRow, _currentCheckSuffix)
        End Select
      End If

    End If
    frmSamples.Dispose()

  End Sub

  ''' <summary>
  ''' Optionally shows the MSG_TextBlank resource message, then makes the given cell active so the
  ''' user lands on it.
  ''' </summary>
  Private Sub SetUICellIsRequired(ByVal grid As UltraGrid, ByVal cell As UltraGridCell, ByVal shouldShowMessage As Boolean)

    If shouldShowMessage Then
      CustomMessageBox(myResources.LookupResource("MSG_TextBlank"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
    End If


    grid.ActiveCell = cell

  End Sub


#End Region

End Class

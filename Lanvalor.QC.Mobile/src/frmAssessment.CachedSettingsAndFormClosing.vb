' Holds the assessment form's cached lookups, its closing and cleanup logic, and its function-key
' shortcuts. Corrective-action types and header source triggers are each loaded once on first
' access and then reused. Tolerance and mobile-action settings are shared through one cache that
' any of their getters reloads once ten seconds have passed. On closing, the grid chosen by
' assessment format is checked for edits, and the user is asked whether to save. Cleanup runs only
' if the close goes ahead: combo editors are disposed first, then grid editor components and the
' grids themselves.
Imports Lanvalor.QC.Common.clsCorrectiveActionAdmin
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win
Imports System.ComponentModel
Imports System.Data.SqlTypes
Imports Lanvalor.QC.Common.clsResponse
Imports Lanvalor.QC.Common.SystemGlobals
Imports Lanvalor.QC.Common
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports Lanvalor.QC.Common.StringFunctions
Imports System.Diagnostics.CodeAnalysis

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form


    Protected ReadOnly Property AssessmentTypeCaTypeDataTable As DataTable
        Get
            ' Loads the table on first access only; after that the same table is reused for the
            ' life of the form.
            If _assessmentTypeCaTypeDataTable Is Nothing Then
                _assessmentTypeCaTypeDataTable = New clsCorrectiveActionAdmin().GetAssessmentTypeCATypes()
            End If

            Return _assessmentTypeCaTypeDataTable
        End Get
    End Property


    Private Function DoesAssessmentTypeHaveDefaultCorrectiveAction(ByVal assessmentTypeId As Integer, ByVal flagID As Integer) As Boolean
        ' Builds a DataTable.Select filter from the two integers; for example, 5 and 2 give
        ' "AssessmentTypeID = 5 AND Question_QAFlagID = 2". Returns True when at least one row
        ' matches.
        Return AssessmentTypeCaTypeDataTable.Select("AssessmentTypeID = " & assessmentTypeId & " AND Question_QAFlagID = " & flagID).Count > 0
    End Function

    Private Function AssessmentTypeCorrectiveActionTypeId(ByVal assessmentTypeId As Integer, ByVal flagID As Integer) As Integer?
        Try

            ' Uses the first matching row only. If no row matches, indexing (0) throws, and the
            ' Catch turns that or any other failure into Nothing.
            Return CType(AssessmentTypeCaTypeDataTable.Select("AssessmentTypeID = " & assessmentTypeId & " AND Question_QAFlagID = " & flagID)(0)("CorrectiveActionTypeID"), Integer?)

        Catch
            Return Nothing
        End Try
    End Function


    Protected ReadOnly Property AssessmentHeaderSourceTriggers As Dictionary(Of String, String)
        Get
            If _assessmentHeaderSourceTriggers Is Nothing Then
                Dim dtAhst = _response.GetAssessmentHeaderSourceTriggers
                _assessmentHeaderSourceTriggers = New Dictionary(Of String, String)
                For Each row As DataRow In dtAhst.Rows
                    ' The key joins columns 0 and 2 with "|". Values are always empty, so the
                    ' dictionary works as a set, and the ContainsKey check keeps duplicate rows
                    ' from making Add throw.
                    If Not _assessmentHeaderSourceTriggers.ContainsKey(row(0).ToString & "|" & row(2).ToString) Then
                        _assessmentHeaderSourceTriggers.Add(row(0).ToString & "|" & row(2).ToString, "")
                    End If
                Next
            End If

            Return _assessmentHeaderSourceTriggers
        End Get
    End Property

    Public ReadOnly Property FractionReceivingTolerance As Double
        Get
            ' All three setting getters share one expiry, so a stale read from any of them reloads
            ' all three values together.
            If Date.Now > _configCacheExpiry Then LoadConfigValues()
            Return _fractionReceivingTolerance
        End Get
    End Property

    Public ReadOnly Property PercentReceivingTolerance As Integer
        Get
            ' Converts the fraction to a whole percent; 0.05 gives 5. CType rounds rather than
            ' truncates, so 0.125 gives 12.5, which rounds to the even value 12.
            Return CType(100 * FractionReceivingTolerance, Integer)
        End Get
    End Property

    Public ReadOnly Property FractionRejectTolerance As Double
        Get
            If Date.Now > _configCacheExpiry Then LoadConfigValues()
            Return _fractionRejectTolerance
        End Get
    End Property

    Public ReadOnly Property PercentRejectTolerance As Integer
        Get
            Return CType(100 * FractionRejectTolerance, Integer)
        End Get
    End Property

    Public ReadOnly Property SupplierApprovalMobileAction As Integer
        Get
            If Date.Now > _configCacheExpiry Then LoadConfigValues()
            Return _supplierApprovalMobileAction
        End Get
    End Property


    Private Sub LoadConfigValues()
        ' The stored settings are percentages and are scaled to fractions; a setting of 10 becomes
        ' 0.1. A null setting becomes 0, which means no tolerance.
        _fractionReceivingTolerance = NullToZero(_config.GetSetting(clsConfig.eOptionID.BreakerReceivingTolerance)) * 0.01
        _fractionRejectTolerance = NullToZero(_config.GetSetting(clsConfig.eOptionID.BreakerRejectTolerance)) * 0.01
        _supplierApprovalMobileAction = _config.GetIntegerSetting(clsConfig.eOptionID.SupplierApprovalMobileAction, 0)

        ' The expiry is set after loading, so reads within the next ten seconds return these
        ' values without querying the config again.
        _configCacheExpiry = Date.Now.AddSeconds(10)
    End Sub

    Private Function CalculateMaxAllowedToProcess(ByVal ordered As Integer, ByVal received As Integer) As Integer
        ' Starts from the larger of ordered and received and adds the reject tolerance. For
        ' example, ordered 100, received 120 and a tolerance of 0.05 give 120 × 1.05 = 126.
        Return CType(Math.Max(ordered, received) * (1 + FractionRejectTolerance), Integer)
    End Function

    Private Sub frmAssessment_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        myForms.Remove(Me, False)
    End Sub

    Private Sub frmAssessment_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim grd As UltraGrid
        ' Multi-score, multi-choice and multi-guided assessments are edited in gridMultiCheck;
        ' every other format uses gridAssessment.
        Select Case _response.GetAssessmentFormat
            Case SystemGlobals.eAssessmentFormat.MultiScore, SystemGlobals.eAssessmentFormat.MultiChoice, SystemGlobals.eAssessmentFormat.MultiGuided
                grd = gridMultiCheck
            Case Else
                grd = gridAssessment
        End Select

        ' Uses Or rather than OrElse, so all three modification checks run. Answering No closes
        ' the form without saving; a failed save cancels the close.
        If IsGridModified(grd) Or IsDataTableModified(_assessmentSamples) Or IsDataTableModified(_assessmentCas) Then
            If CustomMessageBox(myResources.LookupResource("MSG_SaveChanges"), ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, 0, 0) = DialogResult.Yes Then
                If Not SaveAssessment(False) Then
                    e.Cancel = True
                End If
            End If
        End If
        ' Disposing the grids and combo editors on a cancelled close would leave the still-open
        ' form without working controls, so cleanup waits until the close is certain.
        If Not e.Cancel Then
            CleanUpMemory()
        End If
    End Sub

    ''' <summary>
    ''' Create an UltraComboEditor to be used in the UltraGrid.  This is done to prevent a freeze that happens when using a dropdown list in the UltraGrid.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateUltraComboEditor() As UltraComboEditor
        ' Every editor created here is tracked, so CleanUpComboBoxes can dispose it even when it
        ' is not in the form's control tree.
        If _lstInGridComboBoxes Is Nothing Then _lstInGridComboBoxes = New List(Of UltraComboEditor)

        Dim newComboEditor As New UltraComboEditor
        _lstInGridComboBoxes.Add(newComboEditor)
        Return newComboEditor
    End Function


    Private Sub CleanUpMemory()
        Try
            ' Combo editors are disposed before the grids that may use them as cell editors.
            CleanUpComboBoxes()
            CleanUpGrids()

            GC.Collect() 'This should be done right after the disposal calls, otherwise it will not clean up all the resources
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment CleanUpMemory", eErrorLevel.High, "", False, 0)
        End Try
    End Sub

    Private Sub CleanUpGrids()

        'clean up EditorComponents in grids:
        For Each grd As UltraWinGrid.UltraGrid In FindControls(Me, GetType(UltraWinGrid.UltraGrid))
            ClearEditorComponents(grd)
            ' Cell editor components are released before the grid itself is disposed.
            grd.Dispose()
        Next
    End Sub

    Private Sub CleanUpComboBoxes()
        'clean up comboboxes

        For Each ctl In FindComboBoxes(Me)
            ' The cast holds because FindComboBoxes returns only tracked UltraComboEditor
            ' instances and controls whose type is exactly UltraComboEditor.
            Dim cbo As UltraComboEditor = CType(ctl, UltraComboEditor)
            cbo.Items.Clear()
            cbo.Dispose()
        Next
    End Sub

    Private Sub SetEditorComponent(ByVal cell As UltraGridCell, ByVal obj As Object)
        ' Disposes any previous editor before assigning the new one, so repeated calls on one cell
        ' do not leave old components undisposed.
        If cell.EditorComponent IsNot Nothing Then
            cell.EditorComponent.Dispose()
            cell.EditorComponent = Nothing
        End If

        cell.EditorComponent = CType(obj, System.ComponentModel.Component)
    End Sub

    Private Sub ClearEditorComponents(ByVal grid As UltraGrid)
        Dim gridEnum As RowEnumerator = grid.Rows.GetEnumerator
        While gridEnum.MoveNext
            Dim row As UltraGridRow = gridEnum.Current
            Dim cellEnum As CellEnumerator = row.Cells.GetEnumerator
            While cellEnum.MoveNext
                Dim cell As UltraGridCell = cellEnum.Current
                If cell.EditorComponent IsNot Nothing Then
                    cell.EditorComponent.Dispose()
                    cell.EditorComponent = Nothing
                End If
            End While
        End While
    End Sub

    Private Function FindControls(ByVal ctl As Windows.Forms.Control, ByVal T As Type) As List(Of Windows.Forms.Control)
        Dim ctls As New List(Of Windows.Forms.Control)
        If ctl Is Nothing Then Return ctls
        ' Matches the exact type only, so subclasses are not found. The children of a matching
        ' control are not searched.
        If ctl.GetType Is T Then
            ctls.Add(ctl)
        ElseIf ctl.HasChildren Then
            For Each child As Windows.Forms.Control In ctl.Controls
                ctls.AddRange(FindControls(child, T))
            Next
        End If
        FindControls = ctls
    End Function

    Private Function FindComboBoxes(ByVal ctl As Windows.Forms.Control) As List(Of Windows.Forms.Control)

        'First, find any in _lstInGridComboBoxes

        'Next, look for combo boxes outside of the grids.
        Dim ctls As New List(Of Windows.Forms.Control)
        ' Returns an empty list until CreateUltraComboEditor has created the tracking list.
        If _lstInGridComboBoxes IsNot Nothing Then
            ' The tracked editors are added only when the search starts at a form, which is how
            ' CleanUpComboBoxes calls it.
            If TypeOf ctl Is Windows.Forms.Form Then
                'If it is a form, add all items from the _lstInGridComboBoxes
                ctls.AddRange(CType(_lstInGridComboBoxes, IEnumerable).Cast(Of Windows.Forms.Control)())
            End If
            'Now search for all combo boxes that are children of the frmAssessment form (not just children of the grid control)
            ctls.AddRange(FindControls(ctl, GetType(UltraComboEditor)))
        End If

        Return ctls
    End Function


    Private Sub frmAssessment_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles Me.KeyUp
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                tbcAssessment.SelectedTab = tabHeader
            Case Windows.Forms.Keys.F2
                Select Case _response.GetAssessmentFormat()
                    Case SystemGlobals.eAssessmentFormat.LabelCheck
                        tbcAssessment.SelectedTab = tabLabelCheck
                    Case SystemGlobals.eAssessmentFormat.ShelfLife
                        tbcAssessment.SelectedTab = tabShelfLife
                    Case SystemGlobals.eAssessmentFormat.MultiChoice, SystemGlobals.eAssessmentFormat.MultiGuided, SystemGlobals.eAssessmentFormat.MultiScore
                        tbcAssessment.SelectedTab = tabMultiCheck
                    Case Else
                        tbcAssessment.SelectedTab = tabAssessment
                End Select
            Case Windows.Forms.Keys.F3
                ' A tab whose Parent is Nothing has been removed from the tab control, so
                ' selecting it is skipped.
                If tabComments.Parent IsNot Nothing Then
                    tbcAssessment.SelectedTab = tabComments
                End If
            Case Windows.Forms.Keys.F4
                tbcAssessment.SelectedTab = tabSpec
            Case Windows.Forms.Keys.F7
                tbcAssessment.SelectedTab = tabPrevious
            Case Windows.Forms.Keys.F8
                ' F8 refreshes whichever list belongs to the current tab and does nothing on other
                ' tabs.
                If tbcAssessment.SelectedTab Is tabHeader Then
                    btnGetAssessments.PerformClick()
                ElseIf tbcAssessment.SelectedTab Is tabPrevious Then
                    btnFillPreviousGrid.PerformClick()
                End If
            Case Windows.Forms.Keys.F9
                If tbcAssessment.SelectedTab Is tabHeader Then
                    ' The top start button takes priority when it is visible; otherwise the
                    ' regular start button is clicked.
                    If btnStartAssessmentTop.Visible Then
                        btnStartAssessmentTop.PerformClick()
                    Else
                        btnStartAssessment.PerformClick()
                    End If
                End If
        End Select
    End Sub

    Private Sub InstrumentHandler_NewReadingAvailable(ByVal sender As Object, ByVal reading As Single)
        ' The Single reading is converted to text implicitly for display.
        MessageBox.Show(reading)
    End Sub

End Class

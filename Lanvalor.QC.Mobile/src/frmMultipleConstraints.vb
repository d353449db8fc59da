' Shows a read-only grid of the constraint rows from dtConstraints that also appear in
' colConstraints, so the user can pick one and hand it back through SelectedRow. The caller must
' set dtConstraints, colConstraints and intDataTypeID before showing the form, because Load calls
' FillGrid, which reads all three. Only the constraint columns that fit the question's data type
' are shown. OK or a row double-click closes with DialogResult OK, while Cancel closes without
' setting it.
Imports Lanvalor.QC.Common.SystemGlobals
Imports Lanvalor.QC.Common
Imports Infragistics.Win.UltraWinGrid

Public Class frmMultipleConstraints
    Public dtConstraints As DataTable
    ''' <summary>
    ''' Holds DataRows whose QuestionConstraintID values decide which rows of dtConstraints stay in
    ''' the grid.
    ''' </summary>
    Public colConstraints As Collection
    Public intDataTypeID As Integer
    ''' <summary>
    ''' Stays Nothing unless OK is pressed; the caller reads it after the dialog returns OK.
    ''' </summary>
    Public SelectedRow As UltraGridRow
    Private Sub frmMultipleConstraints_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FormatControls(Me)
        ' CType throws if the FontSize setting cannot convert to Single.
        Dim fnt As New Font("Verdana", CType(QMSSettings.Item("FontSize"), Single))
        Me.Font = fnt
        FormatWinGrid(gridConstraints, False, False)
        FillGrid()
    End Sub
    Private Sub FillGrid()
        Try
            Hourglass(True)
            ' Works on a copy so the filtering deletions below leave the caller's table untouched.
            Dim dtNew As DataTable = dtConstraints.Copy
            For Each dr As DataRow In dtNew.Rows
                Dim boolFound As Boolean = False
                ' Linear scan for each table row, so the cost grows with the size of both inputs.
                For Each drVar As DataRow In colConstraints
                    If drVar("QuestionConstraintID") = dr("QuestionConstraintID") Then
                        boolFound = True
                        Exit For
                    End If
                Next
                If Not boolFound Then
                    ' Delete only marks the row; AcceptChanges below removes marked rows before
                    ' the table is bound.
                    dr.Delete()
                End If
            Next
            dtNew.AcceptChanges()
            FillGridFromTable(gridConstraints, dtNew)
            gridConstraints.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[False]
            With gridConstraints.DisplayLayout.Bands(0)
                .Columns("QuestionConstraintID").Hidden = True
                .Columns("AssessmentQuestionID").Hidden = True
                For Each dc As DataColumn In dtNew.Columns
                    ' The single-line If covers only Hidden, so the CellActivation line runs for
                    ' every column and the whole grid becomes read-only. All Constraint_ columns
                    ' start hidden, and the Select below shows some of them again for each type.
                    If dc.ColumnName.StartsWith("Constraint_") Then .Columns(dc.ColumnName).Hidden = True
                    .Columns(dc.ColumnName).CellActivation = Activation.Disabled
                Next
                ' For example, 7 shows the numeric and formula min/max columns, 2 shows
                ' Constraint_Boolean with the formula pair, and 9, 10 or any other ID leave every
                ' Constraint_ column hidden.
                Select Case intDataTypeID
                    Case 1, 6 'text
                        .Columns("Constraint_Text").Hidden = False
                        .Columns("Constraint_Text").PerformAutoResize()
                        .Columns("Constraint_Formula_Min").Hidden = False
                        .Columns("Constraint_Formula_Max").Hidden = False
                        .Columns("Constraint_Formula_Min").PerformAutoResize()
                        .Columns("Constraint_Formula_Max").PerformAutoResize()
                    Case 2 'boolean
                        .Columns("Constraint_Boolean").Hidden = False
                        .Columns("Constraint_Boolean").PerformAutoResize()
                        .Columns("Constraint_Formula_Min").Hidden = False
                        .Columns("Constraint_Formula_Max").Hidden = False
                        .Columns("Constraint_Formula_Min").PerformAutoResize()
                        .Columns("Constraint_Formula_Max").PerformAutoResize()
                    Case 3, 4, 5 '(date, time, datetime)
                        .Columns("Constraint_Date_Min").Hidden = False
                        .Columns("Constraint_Date_Max").Hidden = False
                        .Columns("Constraint_Date_Min").PerformAutoResize()
                        .Columns("Constraint_Date_Max").PerformAutoResize()
                        .Columns("Constraint_Formula_Min").Hidden = False
                        .Columns("Constraint_Formula_Max").Hidden = False
                        .Columns("Constraint_Formula_Min").PerformAutoResize()
                        .Columns("Constraint_Formula_Max").PerformAutoResize()
                    Case 7, 8 '(int, numeric)
                        .Columns("Constraint_Numeric_Min").Hidden = False
                        .Columns("Constraint_Numeric_Max").Hidden = False
                        .Columns("Constraint_Numeric_Min").PerformAutoResize()
                        .Columns("Constraint_Numeric_Max").PerformAutoResize()
                        .Columns("Constraint_Formula_Min").Hidden = False
                        .Columns("Constraint_Formula_Max").Hidden = False
                        .Columns("Constraint_Formula_Min").PerformAutoResize()
                        .Columns("Constraint_Formula_Max").PerformAutoResize()
                    Case 9 '(freetext)
                    Case 10 '(multiplechoice)
                End Select
                .Columns("Score").Hidden = True
                .Columns("GuidanceID").Hidden = True
                .Columns("CorrectiveActionTypeID").Hidden = True
                .Columns("QAFlagID").Hidden = True
            End With
            For Each dr As UltraGridRow In gridConstraints.Rows
                If dr.Cells("QAFlagID").Value > 0 Then
                End If
            Next
            ' Runs after all visibility changes, so widths fit only the columns and rows that end
            ' up visible.
            gridConstraints.DisplayLayout.PerformAutoResizeColumns(False, PerformAutoSizeType.VisibleRows)
        Catch ex As Exception
            ' On error the form stays open with whatever grid state had been reached.
            ErrLog.WriteToErrLog(ex, "frmAssessment FillPreviousGrid", eErrorLevel.Error, "", False, 0)
        End Try
    End Sub


    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' ActiveRow is Nothing when no row is active, so the caller may get Nothing even with an
        ' OK result.
        SelectedRow = gridConstraints.ActiveRow
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub gridConstraints_DoubleClickRow(sender As Object, e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles gridConstraints.DoubleClickRow
        SelectedRow = e.Row
        ' Closes through the OK handler, which sets SelectedRow again from ActiveRow.
        btnOK.PerformClick()
    End Sub
End Class

Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Common.SystemGlobals
Imports DataType = Lanvalor.QC.Common.Enumerators.DataType

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

#Region " Double-click on an answer "

    ' A double-click on an editable answer opens the same dialog as the cell's own button: the
    ' pick list for a lookup, the number pad for a number, the text dialog for text; on the
    ' question grid a question with samples opens the samples dialog, and the comment column the
    ' comment dialog. Other types (yes/no, dates) are answered in the cell itself.

    Private Sub gridHeader_DoubleClickCell(ByVal sender As Object, ByVal e As DoubleClickCellEventArgs) Handles gridHeader.DoubleClickCell
        Try
            If e.Cell.Column.Key = "Response" Then OpenAnswerDialog(gridHeader, e.Cell)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment gridHeader_DoubleClickCell", eErrorLevel.Error, "", False, 0)
        End Try
    End Sub

    Private Sub gridFooter_DoubleClickCell(ByVal sender As Object, ByVal e As DoubleClickCellEventArgs) Handles gridFooter.DoubleClickCell
        Try
            If e.Cell.Column.Key = "Response" Then OpenAnswerDialog(gridFooter, e.Cell)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment gridFooter_DoubleClickCell", eErrorLevel.Error, "", False, 0)
        End Try
    End Sub

    Private Sub gridAssessment_DoubleClickCell(ByVal sender As Object, ByVal e As DoubleClickCellEventArgs) Handles gridAssessment.DoubleClickCell
        Try
            Select Case e.Cell.Column.Key
                Case "Response"
                    If IsAnswerEditable(e.Cell) AndAlso NullToZero(e.Cell.Row.Cells("HasSamples").Value) = -1 Then
                        gridAssessment.ActiveCell = e.Cell
                        SamplesAction(gridAssessment, New StandardColumnNames())
                    Else
                        OpenAnswerDialog(gridAssessment, e.Cell)
                    End If
                Case "QuestionComment"
                    If IsAnswerEditable(e.Cell) Then
                        gridAssessment.ActiveCell = e.Cell
                        ShowTextDialog(gridAssessment, "QuestionComment")
                    End If
            End Select
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment gridAssessment_DoubleClickCell", eErrorLevel.Error, "", False, 0)
        End Try
    End Sub

    Private Function IsAnswerEditable(ByVal cell As UltraGridCell) As Boolean
        Return cell.Activation = Activation.AllowEdit AndAlso cell.Column.CellActivation = Activation.AllowEdit
    End Function

    Private Sub OpenAnswerDialog(ByVal grid As UltraGrid, ByVal cell As UltraGridCell)
        If Not IsAnswerEditable(cell) Then Exit Sub
        grid.ActiveCell = cell
        Select Case CInt(NullToZero(cell.Row.Cells("DataTypeID").Value))
            Case DataType.SystemLookup, DataType.CustomLookup
                ShowComboPopup(grid)
            Case DataType.NumericInteger, DataType.NumericDecimal
                ShowNumberPad(grid)
            Case DataType.ShortText, DataType.LongText
                ShowTextDialog(grid, "Response")
        End Select
    End Sub

#End Region

End Class

' Handles edits to response and score cells in the assessment grid for the check picked by
' `_currentCheckSuffix`, and provides two naming schemes for the grid's question columns. A
' response edit fills the response text column, then reruns row and assessment constraints. A
' score edit is capped and rechecked. `IColumnNames` lets other code read column keys without
' knowing which scheme is in use.
Imports Lanvalor.QC.Common.SystemGlobals
Imports System.ComponentModel
Imports Lanvalor.QC.Common
Imports Infragistics.Win.UltraMessageBox
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common.ComponentArt

Partial Public Class frmAssessment
    Inherits Form

    ''' <summary>
    ''' Only cells whose column key carries the current check suffix are handled. Edits to any other
    ''' column fall through the `Select Case` untouched.
    ''' </summary>
    Private Sub SetResponseOrScore(gridUpdate As UltraGrid, e As CellEventArgs)
        Select Case e.Cell.Column.Key
            Case $"Response_{_currentCheckSuffix}"
                ' A null response or the literal placeholder text counts as no answer. Score is
                ' reset to 0, and the response text and QA flag are cleared to `DBNull`.
                If IsNull(e.Cell.Row.Cells($"Response_{_currentCheckSuffix}").Text) _
                            Or e.Cell.Row.Cells($"Response_{_currentCheckSuffix}").Text = "______.__" Then
                    e.Cell.Row.Cells($"Score_{_currentCheckSuffix}").Value = 0
                    e.Cell.Row.Cells($"Response_Text_{_currentCheckSuffix}").Value = DBNull.Value
                    e.Cell.Row.Cells($"QAFlagID_{_currentCheckSuffix}").Value = DBNull.Value
                Else
                ' A null `DataTypeID` becomes 0 through `NullToZero`, so such rows reach the final
                ' `Else` and copy the cell's display `Text`.
                Dim DataTypeID As Single = NullToZero(e.Cell.Row.Cells("DataTypeID").Value)
                ' For type 3 the response is converted with `CDate` and stored as a short date
                ' string. A `DBNull` response clears the text instead.
                If DataTypeID = 3 Then
                    If IsDBNull(e.Cell.Row.Cells($"Response_{_currentCheckSuffix}").Value) Then
                        e.Cell.Row.Cells($"Response_Text_{_currentCheckSuffix}").Value = DBNull.Value
                    Else
                    e.Cell.Row.Cells($"Response_Text_{_currentCheckSuffix}").Value =
                         CDate(e.Cell.Row.Cells($"Response_{_currentCheckSuffix}").Value).ToShortDateString
                    End If
                ElseIf DataTypeID = 4 Or DataTypeID = 5 Or DataTypeID = 7 Or DataTypeID = 8 Then
                    ' Types 4, 5, 7 and 8 copy the raw cell `Value`, where other types copy the
                    ' displayed `Text`.
                    e.Cell.Row.Cells($"Response_Text_{_currentCheckSuffix}").Value = e.Cell.Row.Cells($"Response_{_currentCheckSuffix}").Value
                Else
                    e.Cell.Row.Cells($"Response_Text_{_currentCheckSuffix}").Value = e.Cell.Row.Cells($"Response_{_currentCheckSuffix}").Text
                End If
                End If

                ' Row constraints run before assessment-wide constraints, and `Update` commits the
                ' row only after both. This happens for cleared and filled responses alike.
                CheckRowConstraints(e.Cell.Row, gridUpdate, True)
                CheckAssessmentConstraints(False, gridUpdate)
                e.Cell.Row.Update()
            Case $"Score_{_currentCheckSuffix}"
                ' `DBNull` scores are skipped. A value above 100, such as 130, is set to 100.
                ' There is no lower bound here.
                If Not IsDBNull(e.Cell.Row.Cells($"Score_{_currentCheckSuffix}").Value) _
                                    AndAlso e.Cell.Row.Cells($"Score_{_currentCheckSuffix}").Value > 100 Then
                    e.Cell.Row.Cells($"Score_{_currentCheckSuffix}").Value = 100
                End If
                ' Score edits recheck only assessment-level constraints. Neither the row
                ' constraints nor `Update` are called on this path.
                CheckAssessmentConstraints(False, gridUpdate)
        End Select
    End Sub

    ''' <summary>
    ''' Fixed column keys that do not depend on any check suffix.
    ''' </summary>
    Private Class StandardColumnNames
        Implements IColumnNames
        Public ReadOnly Property AssessmentQuestion As String Implements IColumnNames.AssessmentQuestion
            Get
                Return "AssessmentQuestionID"
            End Get
        End Property
        Public ReadOnly Property Lookup As String Implements IColumnNames.Lookup
            Get
                Return "LookupAssessmentQuestionID"
            End Get
        End Property
        Public ReadOnly Property Question As String Implements IColumnNames.Question
            Get
                Return "Question"
            End Get
        End Property
        Public ReadOnly Property QuestionComment As String Implements IColumnNames.QuestionComment
            Get
                Return "QuestionComment"
            End Get
        End Property
        Public ReadOnly Property Response As String Implements IColumnNames.Response
            Get
                Return "Response"
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Keys for grids with one column set per check. The comment and response keys append the
    ''' suffix, so a suffix of "2" gives "Comments_2" and "Response_2".
    ''' </summary>
    Private Class MultiCheckColumnNames
        Implements IColumnNames
        Private _CheckSuffix As String
        Public Sub New(currentCheckSuffix As String)

            ' `CheckSuffix` is read on every property get, so changing it later changes the keys
            ' returned afterward.
            CheckSuffix = currentCheckSuffix
        End Sub

        Public Property CheckSuffix As String
            Get
                Return _CheckSuffix
            End Get
            Set(ByVal Value As String)
                _CheckSuffix = Value
            End Set
        End Property
        Public ReadOnly Property AssessmentQuestion As String Implements IColumnNames.AssessmentQuestion
            Get
                Return "AssessmentSourceID"
            End Get
        End Property
        Public ReadOnly Property Lookup As String Implements IColumnNames.Lookup
            Get
                Return "LookupSourceID"
            End Get
        End Property
        Public ReadOnly Property Question As String Implements IColumnNames.Question
            Get
                Return "AttributeText"
            End Get
        End Property
        Public ReadOnly Property QuestionComment As String Implements IColumnNames.QuestionComment
            Get
                Return $"Comments_{CheckSuffix}"
            End Get
        End Property
        Public ReadOnly Property Response As String Implements IColumnNames.Response
            Get
                Return $"Response_{CheckSuffix}"
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Both naming classes implement this, so callers can pick either scheme through one type.
    ''' </summary>
    Private Interface IColumnNames
        ReadOnly Property Response As String
        ReadOnly Property Lookup As String
        ReadOnly Property AssessmentQuestion As String
        ReadOnly Property Question As String
        ReadOnly Property QuestionComment As String
    End Interface

End Class

Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common

Public Class frmPreviousChecks

    ''' <summary>
    ''' Must be set before the form loads, because Load fills the grid from it.
    ''' </summary>
    Public PreviousChecksDataTable As DataTable

    Public ReadOnly Property AQCResponseGUID As Guid
        Get

            If PreviousChecksDataTable IsNot Nothing Then
                'this is a bit of a modified form. I expect to only have one row in the datasource. But if I were ever to return more, I always want the first row
                If Me.PreviousChecksDataTable.Rows.Count > 0 Then
                    'the data structure may never have been set, so check it exists before we use it
                    If Me.PreviousChecksDataTable.Columns.Contains("GUID") Then
                        ' A DBNull in the first row's GUID cell throws here rather than falling
                        ' through to the default.
                        Return PreviousChecksDataTable.Rows(0)("GUID")
                    End If
                End If
            End If
            ' Nothing on a Guid property returns the default Guid, not a null, when the table, its
            ' rows or the GUID column are absent.
            Return Nothing

        End Get
    End Property

    'but it has been modified so I can return the QA flag state that the user selected...
    Public ReadOnly Property QAFlagID As SystemGlobals.eQAFlag
        Get
            If PreviousChecksDataTable IsNot Nothing Then
                'this is a bit of a modified form. I expect to only have one row in the datasource. But if I were ever to return more, I always want the first row
                If Me.PreviousChecksDataTable.Rows.Count > 0 Then
                    'the data structure may never have been set, so check it exists before we use it
                    If Me.PreviousChecksDataTable.Columns.Contains("Lookup_QAFlagID") Then
                        Return PreviousChecksDataTable.Rows(0)("Lookup_QAFlagID")
                    End If
                End If
            End If
            ' Nothing here becomes the eQAFlag member with value 0, not a null.
            Return Nothing
        End Get
    End Property



    Private Sub frmPreviousChecks_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            SystemGlobals.FormatControls(Me)

            ' If the FontSize setting is missing or not numeric, the Catch is reached and FillGrid
            ' never runs.
            Dim f As New Font("Verdana", CSng(SystemGlobals.QMSSettings("FontSize")))
            Me.tlpPrevious.Font = f

            WinGridSettings.FormatWinGrid(Me.gridPrevious, False, False)

            If Me.Owner IsNot Nothing Then
                ' For example, a 1000x800 owner gives a 900x560 form placed 50 from the owner's
                ' left edge and 120 from its top edge.
                Me.Width = Me.Owner.Width * 0.9
                Me.Left = Me.Owner.Left + Me.Owner.Width * 0.05
                Me.Height = Me.Owner.Height * 0.7
                Me.Top = Me.Owner.Top + Me.Owner.Height * 0.15
            End If

            FillGrid()

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPreviousChecks Load", eErrorLevel.Error, "", False, 0)
        End Try
    End Sub

    Private Sub FillGrid()
        SystemGlobals.Hourglass(True)
        Try
            'remove the active appearance in the grid
            Me.gridPrevious.DisplayLayout.Override.ActiveRowAppearance = Nothing
            Me.gridPrevious.DisplayLayout.AutoFitStyle = AutoFitStyle.ResizeAllColumns
            Me.gridPrevious.DisplayLayout.Override.RowSizing = RowSizing.AutoFree
            Me.gridPrevious.DisplayLayout.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.True

            WinGridSettings.FillGridFromTable(Me.gridPrevious, PreviousChecksDataTable)
            With Me.gridPrevious.DisplayLayout.Bands(0)
                'hide the lookup fields and other invisible fields...
                For ColCount = 0 To .Columns.Count - 1
                    If .Columns(ColCount).Key.StartsWith("Lookup_") Then
                        .Columns(ColCount).Hidden = True
                    ElseIf .Columns(ColCount).Key = "GUID" Then
                        .Columns(ColCount).Hidden = True
                    Else
                        .Columns(ColCount).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
                        ' This uses the grid width at fill time, e.g. 740 gives a maximum of 185
                        ' per column.
                        .Columns(ColCount).MaxWidth = Me.gridPrevious.Width * 0.25
                        If .Columns(ColCount).Key = "CheckDate" Then
                            .Columns(ColCount).Format = LocalizationFunctions.DateTimeFormat()
                        End If
                    End If

                Next
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPreviousChecks FillGrid", eErrorLevel.Error, "", False, 0)
        End Try
        ' This sits outside the Try, so the hourglass is cleared even when FillGrid logs an error.
        SystemGlobals.Hourglass(False)
    End Sub

    Private Sub gridPrevious_InitializeRow(sender As Object, e As InitializeRowEventArgs) Handles gridPrevious.InitializeRow
        'colour the background colour of the row according to the QAFlagID value
        'cell values may contain DBNull values, so cope with that.
        Try
            With e.Row
                ' A table without Lookup_QAFlagID throws here and is only logged as a warning.
                If Not SystemGlobals.IsNull(.Cells("Lookup_QAFlagID").Value) Then
                    .Appearance.BackColor = SystemGlobals.QAFlagColour(CInt(.Cells("Lookup_QAFlagID").Value))
                    Select Case .Cells("Lookup_QAFlagID").Value
                        Case SystemGlobals.eQAFlag.Critical, SystemGlobals.eQAFlag.Failed
                            .Appearance.ForeColor = Color.White
                    End Select
                End If
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPreviousChecks gridPrevious_InitializeRow", eErrorLevel.Warning, "", False, 0)
        End Try
    End Sub

End Class

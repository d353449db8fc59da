' Provides a user control with one or two group-by dropdowns, filled from a report filter query.
' The option table is fetched lazily and cached in _dt. Setting ReportFilterSpec clears that
' cache, refills both combos for the spec's filter type, and sets how many tiers are visible. On
' Load the current user's ID is picked up before the combos are filled. Changes in the first combo
' are mirrored into SelectedValue and SelectedItem, while both tiers can be read as numbers
' through GetGroupByTypeID.
Imports RentaRio.Lanvalor.QC.Reporting
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports RentaRio.Lanvalor.QC.Infrastructure
Imports System.Windows.Forms

Public Class ctlReportGroupBy
    Private filter As clsReportFilter
    Private Property UserID As Integer = 0


#Region "Properties"
    Dim _selectedIndex As Integer
    ''' <summary>
    ''' The setter pushes the index to the combo, but the getter returns only the stored value.
    ''' Selection changes in the combo do not update it, so the two can differ.
    ''' </summary>
    Public Property SelectedIndex As Integer
        Get
            Return _selectedIndex
        End Get
        Set(value As Integer)
            _selectedIndex = value
            uxGroupBy.SelectedIndex = value
        End Set
    End Property

    Dim _selectedValue As Integer
    Public Property SelectedValue As Integer
        Get
            Return _selectedValue
        End Get
        Set(value As Integer)
            _selectedValue = value
            uxGroupBy.Value = value
        End Set
    End Property

    Dim _selectedItem As Object
    Public Property SelectedItem As Object
        Get
            Return _selectedItem
        End Get
        Set(value As Object)
            _selectedItem = value
            uxGroupBy.SelectedItem = value

        End Set
    End Property

    ''' <summary>
    ''' -1 means the first column auto-sizes. Setting any negative value switches it to AutoSize,
    ''' while 120 gives a fixed width of 120. Sets made in the designer are ignored.
    ''' </summary>
    Public Property LeftColumnWidth As Single
        Get
            If tlpGroupBy.ColumnStyles(0).SizeType = SizeType.AutoSize Then
                Return -1
            Else
                Return tlpGroupBy.ColumnStyles(0).Width
            End If
        End Get
        Set(value As Single)
            If Not DesignMode Then
                If value < 0 Then
                    tlpGroupBy.ColumnStyles(0).SizeType = SizeType.AutoSize
                Else
                    tlpGroupBy.ColumnStyles(0).SizeType = SizeType.Absolute
                    tlpGroupBy.ColumnStyles(0).Width = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the same convention as LeftColumnWidth, applied to the second column.
    ''' </summary>
    Public Property CenterColumnWidth As Single
        Get
            If tlpGroupBy.ColumnStyles(1).SizeType = SizeType.AutoSize Then
                Return -1
            Else
                Return tlpGroupBy.ColumnStyles(1).Width
            End If
        End Get
        Set(value As Single)
            If Not DesignMode Then
                If value < 0 Then
                    tlpGroupBy.ColumnStyles(1).SizeType = SizeType.AutoSize
                Else
                    tlpGroupBy.ColumnStyles(1).SizeType = SizeType.Absolute
                    tlpGroupBy.ColumnStyles(1).Width = value
                End If
            End If
        End Set
    End Property

    Dim _numberOfTiers As Integer = 1
    Public Property NumberOfTiers As Integer
        Get
            Return _numberOfTiers
        End Get
        Set(value As Integer)
            ' The second tier is shown for values of 2 or more and hidden for 0 or 1. Values above
            ' 2 behave like 2.
            uxGroupBy2.Visible = value >= 2
            lblGroupBy2.Visible = value >= 2
            _numberOfTiers = value
        End Set
    End Property

    ''' <summary>
    ''' Only tiers 1 and 2 are read. Another tier number, an empty selection or a non-numeric value
    ''' gives 0.
    ''' </summary>
    Public Function GetGroupByTypeID(tier As Integer) As Integer
        Dim OutVal As Integer = 0
        If tier = 1 Then
            Integer.TryParse(uxGroupBy.Value, OutVal)
        ElseIf tier = 2 Then
            Integer.TryParse(uxGroupBy2.Value, OutVal)
        End If
        Return OutVal
    End Function

    Dim _reportFilterSpec As clsReportFilterSpec = Nothing
    Public Property ReportFilterSpec As clsReportFilterSpec
        Get
            If DesignMode Then
                Return Nothing
            End If
            Return _reportFilterSpec
        End Get
        Set(value As clsReportFilterSpec)
            If Not DesignMode Then
                _reportFilterSpec = value
                ' Clearing the cache makes RefillCombos query again with the new spec's filter
                ' type.
                _dt = Nothing
                RefillCombos()
                If _reportFilterSpec IsNot Nothing Then
                    ' A Nothing spec keeps the current tier count.
                    NumberOfTiers = _reportFilterSpec.MaxNumberOfTiers
                End If
            End If
        End Set
    End Property

    Dim _dt As DataTable
    ''' <summary>
    ''' With no spec the query uses ReportFilterType.Unspecified. Load does not clear _dt, so a
    ''' table cached by an earlier ReportFilterSpec set is reused, including the UserID in effect
    ''' when it was fetched.
    ''' </summary>
    Private ReadOnly Property GroupDataTable As DataTable
        Get
            If DesignMode Then
                Return Nothing
            End If
            If _dt Is Nothing Then
                Dim F As New clsReportFilter(UserID)
                Dim filter As ReportFilterType = ReportFilterType.Unspecified
                If ReportFilterSpec IsNot Nothing Then
                    filter = ReportFilterSpec.ReturnFilterType
                End If
                _dt = OpenDataTable(F.GetFilterByCommand(filter, False))
            End If
            Return _dt
        End Get
    End Property

#End Region

    Private Sub RefillCombos()
        ' Both combos are filled from the same cached table instance.
        FillUltraComboCmd(uxGroupBy, GroupDataTable, "", Nothing, Nothing)
        FillUltraComboCmd(uxGroupBy2, GroupDataTable, "", Nothing, Nothing)
    End Sub

    Private Sub ctlReportGroupBy_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not DesignMode Then
            If myUser IsNot Nothing Then
                UserID = myUser.UserID
            End If
            RefillCombos()
        End If
    End Sub

    Private Sub uxGroupBy_SelectionChanged(sender As Object, e As EventArgs) Handles uxGroupBy.SelectionChanged
        ' Only the first tier is mirrored, and the second combo has no selection handler.
        SelectedValue = CType(uxGroupBy.Value, Integer)
        SelectedItem = uxGroupBy.SelectedItem
    End Sub

    ''' <summary>
    ''' Only the combos are reset. The stored SelectedIndex field is not changed here.
    ''' </summary>
    Public Sub Clear()
        uxGroupBy2.SelectedIndex = -1
        uxGroupBy.SelectedIndex = -1
    End Sub
End Class

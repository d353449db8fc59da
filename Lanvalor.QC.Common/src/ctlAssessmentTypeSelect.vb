' User control for picking assessment types, either one at a time in an Infragistics combo or
' several at once in a checked list. Both controls bind the same DataTable, and only one is
' visible at a time. ReloadIDs fills that table from a lookup command and drops types missing from
' AllowedAssessmentTypesCommand's result. It runs on Load and whenever
' IsUsingReportingAssessmentCommand changes. HideIDs removes rows until the next reload, and the
' AssessmentTypeIDs properties read and write the selection in whichever control is shown.
Imports System.ComponentModel

Public Class ctlAssessmentTypeSelect

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
#End Region

    'Internal variables
    Private _assessmentTypes As DataTable
    Private _isUsingReportingAssessmentCommand As Boolean
    Private _AllowedAssessmentTypesCommand As SqlClient.SqlCommand

    'Public properties
    Public Property IsMultipleSelect() As Boolean
        Get
            ' The mode is read from the list's Visible flag, which WinForms reports as False while
            ' the control or a parent is hidden, so the combo branch is used then.
            Return lstAssessmentType.Visible
        End Get
        Set(ByVal value As Boolean)
            cboAssessmentType.Visible = Not (value)
            lstAssessmentType.Visible = value
            ' The control's own height follows whichever child is shown.
            Me.Height = IIf(value, lstAssessmentType.Height, cboAssessmentType.Height)
        End Set
    End Property

    Public Property IsUsingReportingAssessmentCommand() As Boolean
        Get
            Return _isUsingReportingAssessmentCommand
        End Get
        Set(ByVal value As Boolean)
            ' Reloads only on a real change, which also brings back rows removed by HideIDs.
            If _isUsingReportingAssessmentCommand <> value Then
                _isUsingReportingAssessmentCommand = value
                ShowAllIDs()
            End If
        End Set
    End Property


    Public Property AssessmentTypeID() As Integer
        Get
            Return AssessmentTypeIDs.FirstOrDefault
        End Get
        Set(ByVal value As Integer)
            AssessmentTypeIDs = New Integer() {value}.ToList
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty list when nothing is checked or selected.
    ''' </summary>
    Public Property AssessmentTypeIDs() As List(Of Integer)
        Get
            Dim Result As New List(Of Integer)

            If IsMultipleSelect Then
                For Each R As DataRowView In lstAssessmentType.CheckedItems
                    Result.Add(CInt(R.Row("AssessmentTypeID")))
                Next

            Else
                If cboAssessmentType.SelectedItem IsNot Nothing Then
                    Result.Add(cboAssessmentType.SelectedItem.DataValue)
                End If
            End If

            Return Result
        End Get
        Set(ByVal value As List(Of Integer))
            Dim i As Integer

            If IsMultipleSelect Then
                For i = 0 To lstAssessmentType.Items.Count - 1
                    Dim R As DataRowView = lstAssessmentType.Items(i)
                    ' Checks rows whose ID is in value and unchecks the rest; value must not be
                    ' Nothing. Each change that SetItemChecked makes raises ItemCheck, which this
                    ' control forwards.
                    lstAssessmentType.SetItemChecked(i, value.Contains(CInt(R.Row("AssessmentTypeID"))))
                Next
            Else
                For i = 0 To cboAssessmentType.Items.Count - 1
                    Dim R As Infragistics.Win.ValueListItem = cboAssessmentType.Items(i)
                    ' When several items match, the last one stays selected; when none match, the
                    ' current selection is kept.
                    If value.Contains(CInt(R.DataValue)) Then
                        cboAssessmentType.SelectedItem = R
                    End If
                Next
            End If
        End Set
    End Property


    Public ReadOnly Property SelectedAssessmentType() As Object
        Get
            Return lstAssessmentType.SelectedItem
        End Get
    End Property

    Public Property AllowedAssessmentTypesCommand() As SqlClient.SqlCommand
        Get
            Return _AllowedAssessmentTypesCommand
        End Get
        Set(ByVal value As SqlClient.SqlCommand)
            _AllowedAssessmentTypesCommand = value
        End Set
    End Property

    Private Sub AssessmentType_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstAssessmentType.ItemCheck
        RaiseEvent ItemCheck(sender, e)
    End Sub

    ''' <summary>
    ''' Needs the table loaded by Load or ReloadIDs first. Removing rows from the shared table hides
    ''' them in both controls: types {1,2,3} with HideIDs({2}) leave {1,3} until the next reload.
    ''' </summary>
    Public Sub HideIDs(ByVal assessmentTypeIDs As IEnumerable(Of Integer))
        Dim AssessmentTypeRows As List(Of DataRow)
        If Not DesignMode Then
            Dim ids As List(Of Integer) = assessmentTypeIDs.ToList
            AssessmentTypeRows = _assessmentTypes.Select.Where(Function(x) ids.Contains(x("AssessmentTypeID"))).ToList

            For Each R As DataRow In AssessmentTypeRows
                _assessmentTypes.Rows.Remove(R)
            Next

        End If
    End Sub


    'Public methods
    Public Sub ShowAllIDs()
        ReloadIDs()
    End Sub

    Public Sub ReloadIDs()
        If Not DesignMode Then
            Dim SC As SqlClient.SqlCommand

            If IsUsingReportingAssessmentCommand Then
                SC = New clsDataLookup().GetAssessmentTypeCommand
            Else
                SC = New clsDataLookup().GetAssessmentTypeReportingCommand
            End If

            _assessmentTypes = DataFunctions.OpenDataTable(SC)

            ' Keeps only the types the allowed command returns, matched on its AssessmentTypeID
            ' column: loaded {1,2,3} with allowed {2,3,4} leave {2,3}, and 4 is not added. A
            ' Nothing result leaves the table unfiltered.
            SC = AllowedAssessmentTypesCommand
            If SC IsNot Nothing Then
                Dim DT As DataTable = DataFunctions.OpenDataTable(SC)
                If DT IsNot Nothing Then
                    Dim AllowedIDs As List(Of Integer) = DT.Select.Select(Function(x) CInt(x("AssessmentTypeID"))).ToList
                    Dim AssessmentTypes As List(Of DataRow) = _assessmentTypes.Select.Where(Function(x) Not AllowedIDs.Contains(x("AssessmentTypeID"))).ToList
                    For Each R As DataRow In AssessmentTypes
                        _assessmentTypes.Rows.Remove(R)
                    Next
                End If
            End If

            ' Both controls bind this one table, so later row removals show in both.
            cboAssessmentType.DataSource = _assessmentTypes
            cboAssessmentType.DisplayMember = "AssessmentType"
            cboAssessmentType.ValueMember = "AssessmentTypeID"

            lstAssessmentType.DataSource = _assessmentTypes
            lstAssessmentType.DisplayMember = "AssessmentType"
        End If
    End Sub


    Public Event ItemCheck(sender As Object, e As ItemCheckEventArgs)

    Private Sub ctlAssessmentTypeSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not DesignMode Then
            ReloadIDs()
        End If
    End Sub
End Class

' Declares the form's class-level state and its WithEvents control fields. The constructor builds
' the controls through InitializeComponent. Dispose releases the designer's component container
' before handing off to the base Form.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports C1.Win.C1FlexGrid

Partial Public Class frmSearch
    Inherits System.Windows.Forms.Form

    'Class level variables
    Dim tabHeight As Single
    ''' <summary>
    ''' These class-level fields live as long as the form, so a value set by one member persists
    ''' into later calls until it is overwritten.
    ''' </summary>
    Dim iSource As Integer
    Dim GridSQL As String
    Dim sFrom As String
    Dim StartTime As DateTime
    Dim iRecords As Long
    Dim SearchID As Long
    Dim bIsChart As Boolean
    ''' <summary>
    ''' WithEvents lets Handles clauses bind event handlers to these fields, and assigning a
    ''' different control to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents splSelect As System.Windows.Forms.SplitContainer
    Friend WithEvents tsSearch As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnGetData As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnLoad As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblTime As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lblCount As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblLoad As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tcboLoad As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnClose As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' GridDataTypes is created empty when the form is constructed, so it is never Nothing when
    ''' first read, while dtSort starts as Nothing.
    ''' </summary>
    Dim GridDataTypes As New Collection
    Dim dtSort As DataTable
    Friend WithEvents radSaveUpdate As System.Windows.Forms.RadioButton
    Friend WithEvents radSaveNew As System.Windows.Forms.RadioButton
    Friend WithEvents grpPrint As System.Windows.Forms.GroupBox
    Friend WithEvents cboPrintMode As RentaRio.FlatComboBox
    Friend WithEvents btnPreviewGrid As RentaRio.FlatButton
    Friend WithEvents chkCollapseSummary As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' components holds non-control components that need disposing and may stay Nothing, which is
    ''' why Dispose tests it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents tpgChart As System.Windows.Forms.TabPage
    Friend WithEvents flexSelect As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents grpChart As System.Windows.Forms.GroupBox
    Friend WithEvents lblCaptions As System.Windows.Forms.Label
    Friend WithEvents lblValues As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents chartResults As C1.Win.C1Chart.C1Chart
    Friend WithEvents sfdExport As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cboSource As RentaRio.FlatComboBox
    Friend WithEvents cboChartCaptions As RentaRio.FlatComboBox
    Friend WithEvents cboChartValues As RentaRio.FlatComboBox
    Friend WithEvents cboChartType As RentaRio.FlatComboBox
    Friend WithEvents btnRefreshChart As RentaRio.FlatButton
    Friend WithEvents btnPrintChart As RentaRio.FlatButton
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tpgSelect As System.Windows.Forms.TabPage
    Friend WithEvents tabSearch As System.Windows.Forms.TabControl

    ''' <summary>
    ''' InitializeComponent creates and assigns the control fields, so any use of them before this
    ''' call finds Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose (disposing True), not during
        ' finalization, when they may already be collected.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs in both cases so the Form still releases its own handle and child
        ' controls.
        MyBase.Dispose(disposing)
    End Sub
End Class

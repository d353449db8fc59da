' Declares the assessment form's controls, its private working state and its disposal and
' construction. The toolbar buttons, numeric and text inputs, the multi-check tab with its layout
' panel, grid and guidance controls, the section combo and the filter checkboxes are declared
' WithEvents, so handlers can attach to them with Handles clauses. The private fields hold data
' tables, helper objects, configuration values and flags such as loading, binding, copying and
' saved state. The constructor runs InitializeComponent, and Dispose releases the component
' container before base disposal.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports Lanvalor.QC.Common
Imports RentaRio.LanvaLor.QC.HelpersAndExtensions.Air

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' When disposing is False the call comes from finalization, so other managed objects
            ' are left alone; components is Nothing if no component was ever added to the
            ' container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Controls declared WithEvents let event handlers bind through Handles clauses instead of
    ''' AddHandler calls.
    ''' </summary>
    Friend WithEvents tbtnCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents numQuantityRejected As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtQAScore As System.Windows.Forms.TextBox
    Friend WithEvents lblComments_Overall As System.Windows.Forms.LinkLabel
    Friend WithEvents tabMultiCheck As System.Windows.Forms.TabPage
    Friend WithEvents tlpMultiCheck As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblMultiChecks As System.Windows.Forms.Label
    Friend WithEvents btnMultiChecksDown As System.Windows.Forms.Button
    Friend WithEvents btnMultiChecksUp As System.Windows.Forms.Button
    Friend WithEvents gridMultiCheck As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents txtMultiCheckGuidance As System.Windows.Forms.TextBox
    Friend WithEvents btnMultiCheckGuidance As System.Windows.Forms.Button
    Friend WithEvents txtNumMultiChecks As System.Windows.Forms.TextBox
    Friend WithEvents cboQuestionSection As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblQuestionSection As System.Windows.Forms.Label
    Friend WithEvents chkFilterByAssessment As Windows.Forms.CheckBox
    Friend WithEvents chkShowOutstandingOnly As Windows.Forms.CheckBox
    Friend WithEvents btnShelfLifeNext As Windows.Forms.Button

#Region "Declarations"

    'shared data objects
    Private _response As New clsResponse
    ''' <summary>
    ''' These helpers are created with the form, so they exist before any handler runs, unlike the
    ''' DataTable fields below, which stay Nothing until assigned.
    ''' </summary>
    Private _lookup As New clsDataLookup
    Private _correctiveAction As New clsCorrectiveAction
    Private _guidance As DataTable
    Private _questionConstraints As DataTable
    Private _assessmentConstraints As DataTable
    Private _assessmentSamples As DataTable
    Private _headerMultiple As DataTable
    Private _footerMultiple As DataTable
    Private _assessmentCas As DataTable
    Private _correctiveActionAttachments As DataTable
    Private _attachment As New clsAttachment
    Private _assessmentAttachments As DataTable
    ''' <summary>
    ''' Boolean flags default to False in Visual Basic, so the form starts out neither loading nor
    ''' binding.
    ''' </summary>
    Private _isLoading As Boolean
    Private mySpellChecker As clsSpellChecker

    Private _config As New clsConfig
    Private _specificationGuidanceId As Integer
    Private _headerIsUpdated As Boolean = False

    Private _includeCommentSection As Boolean = False

    Private _dtFormulaReference As DataTable

    ' declared here to avoid issue with column using in child procedures - not used in mobile but referenced in passed declarations
    Private _allowRagOverride As Boolean
    Private _isBinding As Boolean = False
    Private _repeatCheck As Boolean = False
    Private _specStorageMode As Integer
    Private _specLocation As String
    Private _qaFlagId As Integer
    Private _packsAreEntered As Boolean
    Private _copyingInProgress As Boolean = False

#Region "MultiCheck declarations"

    Private _dtMultiCheck As DataTable
    ''' <summary>
    ''' Both multi-check counters start at 1 rather than 0.
    ''' </summary>
    Private _currentCheckSuffix As Integer = 1
    Private _totalChildChecks As Integer = 1

#End Region

    ''' <summary>
    ''' Starts as True, so a freshly opened form holds no unsaved changes.
    ''' </summary>
    Private _isSaved As Boolean = True
    Private _buttonAppearance As New Infragistics.Win.Appearance
    Private _questionColumnWidth As Integer
    ''' <summary>
    ''' Both colours are fixed RGB values that cannot be reassigned after construction.
    ''' </summary>
    Private ReadOnly _lanvalorGreen As Color = Color.FromArgb(91, 165, 70)
    Private ReadOnly _lanvalorGrey As Color = Color.FromArgb(144, 153, 174)
    Private _canFilterByAssessment As Boolean
    Private _assessmentFormat As SystemGlobals.eAssessmentFormat
    Private _assessmentTypeCaTypeDataTable As DataTable
    Private _canFilterOutstanding As Boolean
    Private _assessmentHeaderSourceTriggers As Dictionary(Of String, String)
    ''' <summary>
    ''' DateTime.MinValue is earlier than any real time, so it lies before any expiry moment the
    ''' code later compares against.
    ''' </summary>
    Private _configCacheExpiry As DateTime = DateTime.MinValue
    Private _fractionReceivingTolerance As Double
    Private _fractionRejectTolerance As Double
    Private _supplierApprovalMobileAction As Integer
    Private _lstInGridComboBoxes As List(Of Infragistics.Win.UltraWinEditors.UltraComboEditor)

#End Region

#Region "Constructor"

    ''' <summary>
    ''' InitializeComponent must run first, because it creates the controls that the WithEvents
    ''' fields refer to.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

#End Region

End Class

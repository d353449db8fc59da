' Declares a Windows Forms form whose fields hold several C1FlexGrid grids on tab pages, a set of
' ListDictionary lookups, two Long IDs and an edit flag. The constructor runs the base form setup
' first and then InitializeComponent, and Dispose releases the components container.
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Collections.Specialized
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid

Partial Public Class frmStockCodeAdmin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Not created here, so it is Nothing until some code assigns a grid to it.
    ''' </summary>
    Private flexCurrent As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Each ListDictionary is created empty when the form is constructed, so none of these fields
    ''' is Nothing at that point.
    ''' </summary>
    Private cboCropUnit As New ListDictionary
    Private cboCrop As New ListDictionary
    Private cboVariety As New ListDictionary
    Private cboCustomer As New ListDictionary
    Private cboFinalUnit As New ListDictionary
    Private cboUnitStockCode As New ListDictionary
    Private cboStockCode As New ListDictionary
    Private cboPackType As New ListDictionary
    ''' <summary>
    ''' Both IDs start at zero and keep that value until code assigns them.
    ''' </summary>
    Private lngRMID As Long = 0
    Private lngFinalID As Long = 0
    Private cboVarietyUnit As New ListDictionary
    ''' <summary>
    ''' Starts as True when the form is constructed.
    ''' </summary>
    Private blnCanEdit As Boolean = True

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' WithEvents lets handlers bind to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents tabVarieties As System.Windows.Forms.TabPage
    Friend WithEvents tabInspected As System.Windows.Forms.TabPage
    Friend WithEvents flexInspected As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tabWaste As System.Windows.Forms.TabPage
    Friend WithEvents flexWaste As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents flexVariety As C1.Win.C1FlexGrid.C1FlexGrid

    Private cboQAStatus As New ListDictionary

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose, not during finalization,
        ' but the base class is called in both cases.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As RentaRio.FlatButton
    Friend WithEvents btnDelete As RentaRio.FlatButton
    Friend WithEvents tbcStockCodes As System.Windows.Forms.TabControl
    Friend WithEvents tabRaw As System.Windows.Forms.TabPage
    Friend WithEvents tabFinal As System.Windows.Forms.TabPage
    Friend WithEvents flexRaw As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents splRaw As System.Windows.Forms.Splitter
    Friend WithEvents flexCrops As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents splFinal As System.Windows.Forms.Splitter
    Friend WithEvents flexFinal As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents flexFinalMix As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tabPackaging As System.Windows.Forms.TabPage
    Friend WithEvents flexPackaging As C1.Win.C1FlexGrid.C1FlexGrid

#End Region
End Class

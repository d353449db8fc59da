' Declares part of the dispatch form. It covers disposal, the controls the form exposes with
' events, the private fields for its working state, and the constructor. The constructor builds
' the controls through InitializeComponent. Dispose releases the designer's component container
' before handing off to the base form. Apart from blnMonitorCOMPort, none of the fields is
' assigned here, so each starts at its type's default.
Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient
Imports Lanvalor.TT.StockControl

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDispatch
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True. On the finalizer path they
        ' may already be collected. The Nothing check covers a form whose container was never
        ' created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths and after the container, so the form itself is always
        ' released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls. Assigning a new instance to a field
    ''' moves those handlers to it.
    ''' </summary>
    Friend WithEvents cboPalletType As RentaRio.FlatComboBox
    Friend WithEvents lblGDN As System.Windows.Forms.Label
    Friend WithEvents txtGDN As System.Windows.Forms.TextBox
    Friend WithEvents btnLookup As System.Windows.Forms.Button
    Friend WithEvents chkFreeStock As System.Windows.Forms.CheckBox
    Friend WithEvents cboStockCode As RentaRio.FlatComboBox
    Friend WithEvents chkAutoCalcStock As System.Windows.Forms.CheckBox
    Friend WithEvents txtDispatchTemp As System.Windows.Forms.TextBox
    Friend WithEvents lblDispatchTemp As System.Windows.Forms.Label
    Friend WithEvents btnRemoveItem As System.Windows.Forms.Button
    Friend WithEvents lblETA As System.Windows.Forms.Label
    Friend WithEvents dtpETA As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDriver As System.Windows.Forms.Label
    Friend WithEvents txtDriver As System.Windows.Forms.TextBox
    Friend WithEvents btnDispatchLabel As System.Windows.Forms.Button
    Friend WithEvents btnViewStatus As System.Windows.Forms.Button
    Friend WithEvents btnViewStocks As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents chkBarcodeAutoScan As System.Windows.Forms.CheckBox
    Friend WithEvents txtAirlineName As System.Windows.Forms.TextBox
    Friend WithEvents txtFlightRef As System.Windows.Forms.TextBox
    Friend WithEvents txtPortodDeparture As System.Windows.Forms.TextBox
    Friend WithEvents txtPortOfArrival As System.Windows.Forms.TextBox
    Friend WithEvents lblAirlinename As System.Windows.Forms.Label
    Friend WithEvents lblFlightref As System.Windows.Forms.Label
    Friend WithEvents lblportofdeparture As System.Windows.Forms.Label
    Friend WithEvents lblportofarrival As System.Windows.Forms.Label
    Friend WithEvents btnGetWeights As System.Windows.Forms.Button
    ''' <summary>
    ''' Declared WithEvents so a Handles clause can respond to the port's events, such as
    ''' DataReceived.
    ''' </summary>
    Friend WithEvents COMScales As System.IO.Ports.SerialPort
    Friend WithEvents lblDepartureAirport As System.Windows.Forms.Label
    Friend WithEvents lblArrivalAirport As System.Windows.Forms.Label
    Friend WithEvents cboArrivalAirport As RentaRio.FlatComboBox
    Friend WithEvents cboDepartureAirport As RentaRio.FlatComboBox

    ''' <summary>
    ''' The Integer fields here default to 0, and batch defaults to Nothing.
    ''' </summary>
    Private intDispatchID As Integer
    Private intStockBatchID As Integer
    Private intSalesItemID As Integer
    Private batch As clsStockBatch


    Private intSavedDispatchID As Integer

    Private intProductUnitType As Integer
    Private intPrevSalesItemID As Integer

    Private BarcodeEngine As eBarcodeEngine
    Private intDispatchItemID As Integer

    ''' <summary>
    ''' blnMonitorCOMPort is explicitly False. blnDispatchSingleOrder takes the Boolean default,
    ''' which is also False.
    ''' </summary>
    Private blnMonitorCOMPort As Boolean = False, blnDispatchSingleOrder As Boolean
    Private QuantityType As Integer
    Private iScales As Integer

    ''' <summary>
    ''' Until InitializeComponent returns, every WithEvents control field is Nothing, so any setup
    ''' code belongs after it.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class

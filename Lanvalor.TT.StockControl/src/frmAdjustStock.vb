' Declares the designer-side half of a form: its controls, a serial port component, private
' per-instance fields, a constructor that builds the controls and a Dispose override that frees
' them. Field initializers run before the constructor body, so the flags start False and
' iBarcodeCol at zero before any control exists.
Imports Lanvalor.TT.Common
Imports System.Collections.Specialized
Imports System.IO.Ports
Imports System.Math

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Partial Class frmAdjustStock
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnPrintLabel As RentaRio.FlatButton
    Friend WithEvents btnFillGrid As RentaRio.FlatButton
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblDateFrom As System.Windows.Forms.Label
    Friend WithEvents txtGrossWeight As System.Windows.Forms.TextBox
    Friend WithEvents lnkGrossWeight As System.Windows.Forms.LinkLabel
    ''' <summary>
    ''' WithEvents lets handlers in the partial class bind to this port with a Handles clause; the
    ''' field stays Nothing until InitializeComponent assigns it.
    ''' </summary>
    Friend WithEvents COMScales As System.IO.Ports.SerialPort

    Private iBarcodeCol As Integer = 0
    Private cboStockCode As ListDictionary
    Private blnLoading As Boolean = False
    Private iTransferStockPosition As Integer
    Private bUseScales As Boolean
    Private blnMonitorCOMPort As Boolean = False
    Private blnMonitorCOMPort2 As Boolean = False
    Private iScales As Integer
    Private sngNewPalletWeight As Single

    ''' <summary>
    ''' InitializeComponent must run first, since every WithEvents field is Nothing until it assigns
    ''' them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components can be Nothing when no non-control components were created, so the check
        ' avoids a null dereference.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs whether or not disposing is True, so the base form's cleanup happens on both the
        ' Dispose and finalizer paths.
        MyBase.Dispose(disposing)
    End Sub
End Class

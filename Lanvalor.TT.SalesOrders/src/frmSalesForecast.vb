' Designer part of the form: the constructor builds its controls, Dispose frees the component
' container before the base form, and private fields hold per-form state.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.StockControl
Imports System.Drawing.Design
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSalesForecast
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally still lets the base form dispose if freeing components throws.
        Try
            ' When disposing is False, only the base dispose runs; components stays Nothing if the
            ' form has none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region " Variables "

    Private blnIsLoading As Boolean = True
    Private SelDate As Date
    Private SelIDListPos As Integer
    Private bRaiseCboEvent As Boolean = True
    Private bShowStockCodes As Boolean
    Private ColsPerDay As Integer = 5

#End Region

End Class

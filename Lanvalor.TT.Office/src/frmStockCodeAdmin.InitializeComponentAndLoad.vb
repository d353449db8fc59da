Option Explicit On 

Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.UserGlobals
Imports System.Collections.Specialized
Imports System.Text

Partial Public Class frmStockCodeAdmin
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStockCodeAdmin))
        Me.grpButtons = New System.Windows.Forms.GroupBox
        Me.btnDelete = New RentaRio.FlatButton
        Me.btnClose = New RentaRio.FlatButton
        Me.flexRaw = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tbcStockCodes = New System.Windows.Forms.TabControl
        Me.tabRaw = New System.Windows.Forms.TabPage
        Me.flexCrops = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.splRaw = New System.Windows.Forms.Splitter
        Me.tabVarieties = New System.Windows.Forms.TabPage
        Me.flexVariety = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabInspected = New System.Windows.Forms.TabPage
        Me.flexInspected = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabFinal = New System.Windows.Forms.TabPage
        Me.flexFinalMix = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.splFinal = New System.Windows.Forms.Splitter
        Me.flexFinal = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabPackaging = New System.Windows.Forms.TabPage
        Me.flexPackaging = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tabWaste = New System.Windows.Forms.TabPage
        Me.flexWaste = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpButtons.SuspendLayout()
        CType(Me.flexRaw, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbcStockCodes.SuspendLayout()
        Me.tabRaw.SuspendLayout()
        CType(Me.flexCrops, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabVarieties.SuspendLayout()
        CType(Me.flexVariety, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabInspected.SuspendLayout()
        CType(Me.flexInspected, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabFinal.SuspendLayout()
        CType(Me.flexFinalMix, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.flexFinal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPackaging.SuspendLayout()
        CType(Me.flexPackaging, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabWaste.SuspendLayout()
        CType(Me.flexWaste, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpButtons
        '
        resources.ApplyResources(Me.grpButtons, "grpButtons")
        Me.grpButtons.Controls.Add(Me.btnDelete)
        Me.grpButtons.Controls.Add(Me.btnClose)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.TabStop = False
        '
        'btnDelete
        '
        Me.btnDelete.BorderColor = System.Drawing.SystemColors.Control
        Me.btnDelete.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.ForeColor = System.Drawing.Color.Red
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.TabStop = False
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.BorderColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.ForeColor = System.Drawing.Color.Maroon
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabStop = False
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flexRaw
        '
        resources.ApplyResources(Me.flexRaw, "flexRaw")
        Me.flexRaw.Cursor = System.Windows.Forms.Cursors.Default
        Me.flexRaw.Name = "flexRaw"
        Me.flexRaw.Rows.Count = 0
        Me.flexRaw.Rows.DefaultSize = 18
        Me.flexRaw.Rows.Fixed = 0
        Me.flexRaw.StyleInfo = resources.GetString("flexRaw.StyleInfo")
        Me.flexRaw.Tag = "PM_StockCode"
        '
        'tbcStockCodes
        '
        resources.ApplyResources(Me.tbcStockCodes, "tbcStockCodes")
        Me.tbcStockCodes.Controls.Add(Me.tabRaw)
        Me.tbcStockCodes.Controls.Add(Me.tabVarieties)
        Me.tbcStockCodes.Controls.Add(Me.tabInspected)
        Me.tbcStockCodes.Controls.Add(Me.tabFinal)
        Me.tbcStockCodes.Controls.Add(Me.tabPackaging)
        Me.tbcStockCodes.Controls.Add(Me.tabWaste)
        Me.tbcStockCodes.Name = "tbcStockCodes"
        Me.tbcStockCodes.SelectedIndex = 0
        '
        'tabRaw
        '
        Me.tabRaw.Controls.Add(Me.flexCrops)
        Me.tabRaw.Controls.Add(Me.splRaw)
        Me.tabRaw.Controls.Add(Me.flexRaw)
        resources.ApplyResources(Me.tabRaw, "tabRaw")
        Me.tabRaw.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tabRaw.Name = "tabRaw"
        Me.tabRaw.UseVisualStyleBackColor = True
        '
        'flexCrops
        '
        resources.ApplyResources(Me.flexCrops, "flexCrops")
        Me.flexCrops.Name = "flexCrops"
        Me.flexCrops.Rows.Count = 0
        Me.flexCrops.Rows.DefaultSize = 18
        Me.flexCrops.Rows.Fixed = 0
        Me.flexCrops.StyleInfo = resources.GetString("flexCrops.StyleInfo")
        Me.flexCrops.Tag = "PM_StockCodeCrops"
        '
        'splRaw
        '
        Me.splRaw.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.splRaw.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.splRaw, "splRaw")
        Me.splRaw.Name = "splRaw"
        Me.splRaw.TabStop = False
        '
        'tabVarieties
        '
        Me.tabVarieties.Controls.Add(Me.flexVariety)
        resources.ApplyResources(Me.tabVarieties, "tabVarieties")
        Me.tabVarieties.Name = "tabVarieties"
        Me.tabVarieties.UseVisualStyleBackColor = True
        '
        'flexVariety
        '
        resources.ApplyResources(Me.flexVariety, "flexVariety")
        Me.flexVariety.Name = "flexVariety"
        Me.flexVariety.Rows.Count = 0
        Me.flexVariety.Rows.DefaultSize = 18
        Me.flexVariety.Rows.Fixed = 0
        Me.flexVariety.StyleInfo = resources.GetString("flexVariety.StyleInfo")
        Me.flexVariety.Tag = "PM_StockCode"
        '
        'tabInspected
        '
        Me.tabInspected.Controls.Add(Me.flexInspected)
        resources.ApplyResources(Me.tabInspected, "tabInspected")
        Me.tabInspected.Name = "tabInspected"
        Me.tabInspected.UseVisualStyleBackColor = True
        '
        'flexInspected
        '
        resources.ApplyResources(Me.flexInspected, "flexInspected")
        Me.flexInspected.Name = "flexInspected"
        Me.flexInspected.Rows.Count = 0
        Me.flexInspected.Rows.DefaultSize = 18
        Me.flexInspected.Rows.Fixed = 0
        Me.flexInspected.StyleInfo = resources.GetString("flexInspected.StyleInfo")
        Me.flexInspected.Tag = "PM_StockCode"
        '
        'tabFinal
        '
        Me.tabFinal.Controls.Add(Me.flexFinalMix)
        Me.tabFinal.Controls.Add(Me.splFinal)
        Me.tabFinal.Controls.Add(Me.flexFinal)
        resources.ApplyResources(Me.tabFinal, "tabFinal")
        Me.tabFinal.Name = "tabFinal"
        Me.tabFinal.UseVisualStyleBackColor = True
        '
        'flexFinalMix
        '
        resources.ApplyResources(Me.flexFinalMix, "flexFinalMix")
        Me.flexFinalMix.Name = "flexFinalMix"
        Me.flexFinalMix.Rows.Count = 0
        Me.flexFinalMix.Rows.DefaultSize = 18
        Me.flexFinalMix.Rows.Fixed = 0
        Me.flexFinalMix.StyleInfo = resources.GetString("flexFinalMix.StyleInfo")
        Me.flexFinalMix.Tag = "PM_StockCodeMix"
        '
        'splFinal
        '
        Me.splFinal.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.splFinal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.splFinal, "splFinal")
        Me.splFinal.Name = "splFinal"
        Me.splFinal.TabStop = False
        '
        'flexFinal
        '
        resources.ApplyResources(Me.flexFinal, "flexFinal")
        Me.flexFinal.Name = "flexFinal"
        Me.flexFinal.Rows.Count = 0
        Me.flexFinal.Rows.DefaultSize = 18
        Me.flexFinal.Rows.Fixed = 0
        Me.flexFinal.StyleInfo = resources.GetString("flexFinal.StyleInfo")
        Me.flexFinal.Tag = "PM_StockCode"
        '
        'tabPackaging
        '
        Me.tabPackaging.Controls.Add(Me.flexPackaging)
        resources.ApplyResources(Me.tabPackaging, "tabPackaging")
        Me.tabPackaging.Name = "tabPackaging"
        Me.tabPackaging.UseVisualStyleBackColor = True
        '
        'flexPackaging
        '
        resources.ApplyResources(Me.flexPackaging, "flexPackaging")
        Me.flexPackaging.Name = "flexPackaging"
        Me.flexPackaging.Rows.Count = 0
        Me.flexPackaging.Rows.DefaultSize = 18
        Me.flexPackaging.Rows.Fixed = 0
        Me.flexPackaging.StyleInfo = resources.GetString("flexPackaging.StyleInfo")
        Me.flexPackaging.Tag = "PM_StockCode"
        '
        'tabWaste
        '
        Me.tabWaste.Controls.Add(Me.flexWaste)
        resources.ApplyResources(Me.tabWaste, "tabWaste")
        Me.tabWaste.Name = "tabWaste"
        Me.tabWaste.UseVisualStyleBackColor = True
        '
        'flexWaste
        '
        resources.ApplyResources(Me.flexWaste, "flexWaste")
        Me.flexWaste.Name = "flexWaste"
        Me.flexWaste.Rows.Count = 0
        Me.flexWaste.Rows.DefaultSize = 18
        Me.flexWaste.Rows.Fixed = 0
        Me.flexWaste.StyleInfo = resources.GetString("flexWaste.StyleInfo")
        Me.flexWaste.Tag = "PM_StockCode"
        '
        'frmStockCodeAdmin
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.tbcStockCodes)
        Me.Controls.Add(Me.grpButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmStockCodeAdmin"
        Me.ShowInTaskbar = False
        Me.grpButtons.ResumeLayout(False)
        CType(Me.flexRaw, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbcStockCodes.ResumeLayout(False)
        Me.tabRaw.ResumeLayout(False)
        CType(Me.flexCrops, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabVarieties.ResumeLayout(False)
        CType(Me.flexVariety, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabInspected.ResumeLayout(False)
        CType(Me.flexInspected, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabFinal.ResumeLayout(False)
        CType(Me.flexFinalMix, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.flexFinal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPackaging.ResumeLayout(False)
        CType(Me.flexPackaging, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabWaste.ResumeLayout(False)
        CType(Me.flexWaste, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' blnCanEdit must be settled before the first FormatGrid call, because each grid takes it as
    ''' its edit flag when it is formatted.
    ''' </summary>
    Private Sub frmStockCodeAdmin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim cmd As SqlClient.SqlCommand
            Dim myTablePermission As New clsTablePermission(PMdb.cnn, "PM_StockCode")
            ' Table-level permission decides first; screen flags can only narrow it, so when the
            ' table denies edit, Delete stays disabled and the grids stay read-only whatever the
            ' screen flags say.
            blnCanEdit = myTablePermission.AllowEdit
            btnDelete.Enabled = blnCanEdit

            ' Example: table allows edit, blnScreenDelete False, blnScreenEdit True; Delete ends
            ' disabled while the grids stay editable.
            If blnCanEdit Then
                btnDelete.Enabled = blnScreenDelete
                blnCanEdit = blnScreenEdit
            End If
            ' Only the raw and crop grids are formatted before the fills below; the other six
            ' grids are formatted afterwards and are not filled in this method.
            FormatGrid(flexRaw, blnCanEdit, False, True)
            FormatGrid(flexCrops, blnCanEdit, False, True)

            ' Filled before FillRawGrid and in the same UI pass, not deferred, so the unit list is
            ' ready when the raw grid loads.
            FillCropUnitCombo()                                     'Fill Crop Unit Combo now, inline with UI
            FillRawGrid()
            FillCropCombo()                                         'Fill Crop Combo now, inline with UI

            FormatGrid(flexVariety, blnCanEdit, False, True)
            FormatGrid(flexFinal, blnCanEdit, False, True)
            FormatGrid(flexFinalMix, blnCanEdit, False, True)
            FormatGrid(flexPackaging, blnCanEdit, False, True)
            FormatGrid(flexInspected, blnCanEdit, False, True)
            FormatGrid(flexWaste, blnCanEdit, False, True)

            ' Every grid gets single-column sorting, so clicking a header sorts by that column
            ' alone.
            flexVariety.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.SingleColumn
            flexFinal.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.SingleColumn
            flexFinalMix.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.SingleColumn
            flexPackaging.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.SingleColumn
            flexInspected.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.SingleColumn
            flexWaste.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.SingleColumn
            flexRaw.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.SingleColumn
            flexCrops.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.SingleColumn

            ' The tabs are removed after every grid has been formatted, so hidden grids are still
            ' set up but never shown.
            If Not myModules.ModuleInstalled(eModule.ChemicalWarehouse) Then
                ' The Varieties tab is shown only when the ChemicalWarehouse module is installed,
                ' yet the variety sync below runs either way.
                tbcStockCodes.TabPages.Remove(tabVarieties)
            End If

            If Not myModules.ModuleInstalled(eModule.QualityAssessment) Then
                ' The Waste tab is kept only when the QualityAssessment module is installed.
                tbcStockCodes.TabPages.Remove(tabWaste)
            End If

            ' The sync failure is caught and logged here under its own tag, so the rest of the
            ' form stays usable even when it fails.
            Try
                ' QRY_SyncCWVarieties is run on every load with no parameters, and nothing it
                ' returns is read.
                cmd = New SqlClient.SqlCommand
                With cmd
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "QRY_SyncCWVarieties"
                End With
                ' PMdb.cnn must already be open; SqlCommand does not open it.
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin_Load_SyncVarieties", eErrorLevel.High, "", False)
            End Try

        Catch ex As Exception
            ' An error in any earlier step skips everything after it, including tab removal and
            ' the sync, and the form still opens.
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin_Load", eErrorLevel.High, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Fills cboCustomer with top-level customers only, since rows with a ParentCustomerID are left
    ''' out, and with RecordStatus below 201, the same live-record filter the grid queries use.
    ''' </summary>
    Private Sub FillCustomerCombo()
        Try
            Hourglass(True)
            SQL = "SELECT * FROM PM_Customer WHERE (RecordStatus < 201) AND (ParentCustomerID IS NULL) ORDER BY CustomerName"
            Dim cmd As New SqlClient.SqlCommand(SQL, PMdb.cnn)
            Dim myReader As SqlClient.SqlDataReader = cmd.ExecuteReader
            ' Cleared first, so calling this again refills the list instead of adding duplicate
            ' keys, which would make Add throw.
            cboCustomer.Clear()
            ' Key 0 holds the default caption ahead of the customers, which are then added in name
            ' order.
            cboCustomer.Add(0, myCaptions.ReadCaption(CStr(eCaptionList.Default)))
            Do While myReader.Read
                ' Each entry's key is CustomerID and its text is CustomerName.
                cboCustomer.Add(myReader.Item("CustomerID"), myReader.Item("CustomerName"))
            Loop
            ' The reader is closed so later commands can run on the shared PMdb.cnn, which refuses
            ' a new command while a reader is open unless multiple active result sets are enabled.
            myReader.Close()
            Hourglass(False)
        Catch ex As SqlClient.SqlException
            ' With no Finally block, each handler turns the hourglass off itself.
            Hourglass(False)
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillCustomerCombo SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            Hourglass(False)
            ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin FillCustomerCombo", eErrorLevel.Medium, "", False)
        End Try
    End Sub

End Class

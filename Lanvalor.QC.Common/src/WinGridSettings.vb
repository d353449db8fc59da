Imports System.Drawing.Printing

Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports LanvalorStorage.Core
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinGrid.ExcelExport

''' <summary>
''' CurrentGrid is shared by every grid this module formats. It is set by the last mouse click, and
''' export and print preview always act on that grid.
''' </summary>
Public Module WinGridSettings

    ''' <summary>
    ''' Display mode of an assessment (clsResponse.GetAssessment_DisplayMode).
    ''' </summary>
    Public Enum eDisplayMode
        Standard = 1
        Waterfall = 2
        Training = 3
    End Enum
    'Sets a grid up, with scrollbars hidden, correct appearances etc
    Private CurrentGrid As UltraGrid
    Private LastContextMenu As ContextMenuStrip
    ''' <summary>
    ''' Each call attaches the click, print-preview and filter-dialog handlers again, so call this
    ''' once per grid.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub FormatWinGrid(ByVal grid As Infragistics.Win.UltraWinGrid.UltraGrid, Optional ByVal blnAdminMode As Boolean = False, Optional blnDisableSorting As Boolean = False)
        With grid
            'Delete the useless 'Drag a column header here.' part (we are not going to use this function anyway)
            .DisplayLayout.GroupByBox.Hidden = True

            'AppearancesDO
            Dim oL As New Infragistics.Win.Appearance
            oL.BackColor = System.Drawing.SystemColors.Window
            oL.BorderColor = System.Drawing.SystemColors.InactiveCaption
            .DisplayLayout.Appearance = oL

            .DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid

            ' Admin mode allows adding and editing with row selectors and no filtering. Otherwise
            ' the grid is read-only, with a highlighted active row, header filter icons and cell
            ' selection.
            If blnAdminMode Then
                'Single user version
                .DisplayLayout.Override.AllowAddNew = AllowAddNew.Yes
                .DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True
                .DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True
                .DisplayLayout.Override.ActiveRowAppearance = Nothing
                .DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False
            Else
                'Network version
                .DisplayLayout.Override.AllowAddNew = AllowAddNew.No
                .DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
                .DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
                Dim ActiveRowAppearance As New Infragistics.Win.Appearance
                ActiveRowAppearance.BackColor = SystemColors.Highlight
                ActiveRowAppearance.ForeColor = SystemColors.HighlightText
                .DisplayLayout.Override.ActiveRowAppearance = ActiveRowAppearance
                'We want to show a VENN diagram style selector for filtering
                .DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True
                .DisplayLayout.Override.FilterUIType = FilterUIType.HeaderIcons
                .DisplayLayout.Override.CellClickAction = CellClickAction.CellSelect
            End If
            If blnDisableSorting Then
                .DisplayLayout.Override.AllowColMoving = AllowColMoving.NotAllowed
                ' External sorting shows the sort indicator but leaves the row order to the
                ' caller.
                .DisplayLayout.Override.HeaderClickAction = HeaderClickAction.ExternalSortSingle 'Used to disable the ordering by clicking the header
            Else
                .DisplayLayout.Override.AllowColMoving = AllowColMoving.WithinGroup 'Enabled moving and sorting
                .DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortMulti
            End If
            .DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
            .DisplayLayout.Override.AllowColSizing = AllowColSizing.Free 'Free means you can resize and add to widths of other fields
            .DisplayLayout.Appearance.BackColor = Color.White
            'Format the grid to GL corporate colours
            Dim oH As New Infragistics.Win.Appearance
            oH.BackColor = Color.FromArgb(91, 165, 70)
            oH.ForeColor = Color.White
            ' Headers are bold only when the grid font is 11 or smaller, so larger fonts are not
            ' made heavier still.
            If .Font.Size <= 11 Then oH.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
            oH.ThemedElementAlpha = Infragistics.Win.Alpha.UseAlphaLevel
            .DisplayLayout.Override.HeaderAppearance = oH
            .DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand

            .DisplayLayout.Override.RowAlternateAppearance.BackColor = Color.FromArgb(219, 236, 217)
            ' A grid named gridLookup keeps the default active-cell border.
            If .Name <> "gridLookup" Then
                .DisplayLayout.Override.ActiveCellBorderThickness = 3
                .DisplayLayout.Override.ActiveCellAppearance.BorderColor = Color.FromArgb(91, 165, 70)
            End If

            .DisplayLayout.ScrollBounds = ScrollBounds.ScrollToLastItem
            .DisplayLayout.ScrollStyle = ScrollStyle.Immediate  ' Scroll bar moves as you scroll
            Dim gsk As New GridKeyActionMapping(Keys.Enter, CType(42, UltraGridAction), 0, CType(1, UltraGridState), Infragistics.Win.SpecialKeys.All, 0)
            .KeyActionMappings.Add(gsk)

        End With


        'Add any additional items to the context menu for the grid
        AddHandler grid.MouseClick, AddressOf grid_MouseClick
        AddHandler grid.InitializePrintPreview, AddressOf grid_InitializePrintPreview
        AddHandler grid.BeforeCustomRowFilterDialog, AddressOf grid_BeforeCustomRowFilterDialog

    End Sub
    Private Sub grid_BeforeCustomRowFilterDialog(sender As Object, e As BeforeCustomRowFilterDialogEventArgs)
        Try


            ' Finds the operand grid through the dialog's nested control names. If any name is not
            ' found, the exception is logged at Low level and the dialog opens unchanged.
            Dim f As Control = e.CustomRowFiltersDialog
            Dim filtergrid As UltraGrid = CType(f.Controls("CustomRowFiltersControl").Controls("ultraBackgroundPanel").Controls(
                "controlsPanel").Controls("gridPanel").Controls(0), UltraGrid)

            Dim column As UltraGridColumn

            'row will contain the Operand column and we'll remove the (blank) text from there
            column = filtergrid.DisplayLayout.Bands(0).Columns("Operand")

            ' An empty NullText shows an unset operand as blank instead of a placeholder.
            column.NullText = ""

        Catch ex As Exception

            ' log any errors that might occur
            ErrLog.WriteToErrLog(ex, "modWinGrid grid_BeforeCustomRowFilterDialog", eErrorLevel.Low)

        End Try

    End Sub
    Sub grid_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try

            CurrentGrid = CType(sender, UltraGrid)
            ' The menu appears only for a right-click on a grid with at least one row. A new menu
            ' is built on every such click.
            If CurrentGrid.Rows.Count > 0 AndAlso e.Button = MouseButtons.Right Then
                If LastContextMenu IsNot Nothing Then LastContextMenu.Dispose()
                Dim ctxMnu As New ContextMenuStrip
                LastContextMenu = ctxMnu
                Dim mnuItem As New ToolStripMenuItem(myResources.LookupResource("CAP_ExportToExcel"), myImages.LoadImage("Excel_16"))
                ctxMnu.Items.Add(mnuItem)
                AddHandler mnuItem.Click, AddressOf ExportGridToExcel
                mnuItem = New ToolStripMenuItem(myResources.LookupResource("CAP_PrintPreview"), myImages.LoadImage("preview_16"))
                ctxMnu.Items.Add(mnuItem)
                AddHandler mnuItem.Click, AddressOf PrintPreviewGrid
                ctxMnu.Show(CurrentGrid, e.X, e.Y)
            End If

        Catch ex As Exception

            ' log any errors that might occur
            ErrLog.WriteToErrLog(ex, "modWinGrid grid_MouseClick", eErrorLevel.Low)

        End Try
    End Sub
    Private Sub ExportGridToExcel(sender As Object, e As System.EventArgs)
        Try

            Dim SaveDialog As New SaveFileDialog
            SaveDialog.DefaultExt = ".xls"
            ' The default file name is the grid name without "grid" (case-sensitive), so
            ' "gridOrders" gives "Orders".
            SaveDialog.FileName = Replace(CurrentGrid.Name, "grid", "")
            SaveDialog.Filter = "Excel workbook|*.xls"
            SaveDialog.FilterIndex = 1
            If SaveDialog.ShowDialog = DialogResult.OK Then
                Dim uge As New UltraGridExcelExporter
                uge.Export(CurrentGrid, SaveDialog.FileName)
                uge.Dispose()
            End If
            SaveDialog = Nothing

        Catch ex As Exception

            ' log any errors that might occur
            ErrLog.WriteToErrLog(ex, "modWinGrid ExportGridExcel", eErrorLevel.Medium)

        End Try
    End Sub
    Private Sub PrintPreviewGrid(ByVal sender As Object, ByVal e As System.EventArgs)
        CurrentGrid.PrintPreview()
    End Sub
    ''' <summary>
    ''' Sizes the preview from CurrentGrid, not from sender. The dialog is 90% of the grid's width
    ''' and height, offset by 5%, so an 800-pixel-wide grid gives a 720-pixel dialog at left 40.
    ''' </summary>
    Public Sub grid_InitializePrintPreview(ByVal sender As Object, ByVal e As CancelablePrintPreviewEventArgs)
        Try

            '-----------------------------------------------------------------------
            ' Initialize the printing and print preview settings.

            With e.DefaultLogicalPageLayoutInfo

                ' The printout is one page wide in landscape, so wide grids shrink instead of
                ' splitting across pages.
                .FitWidthToPages = 1
                'In the  UltraGridPrintDocument (the DocumentPrinter here) you can set the 
                'Page Layout using the ‘PageSettings’ property.  For example:
                e.PrintDocument.DefaultPageSettings.Landscape = True

            End With

            e.PrintPreviewSettings.DialogWidth = CInt(CurrentGrid.Width * 0.9)
            e.PrintPreviewSettings.DialogLeft = CInt(CurrentGrid.Width * 0.05)
            e.PrintPreviewSettings.DialogHeight = CInt(CurrentGrid.Height * 0.9)
            e.PrintPreviewSettings.DialogTop = CInt(CurrentGrid.Height * 0.05)


        Catch ex As Exception

            ' log any errors that might occur
            ErrLog.WriteToErrLog(ex, "modWinGrid grid_InitializePrintPreview", eErrorLevel.Medium)

        End Try
    End Sub
    ''' <summary>
    ''' Clears the data source and unbound columns before rebinding, so columns from the previous
    ''' table do not remain. Captions come from GetDBCaption for bound columns only, and each column
    ''' is auto-sized.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub FillGridFromTable(ByVal grid As UltraGrid, ByVal dt As DataTable)
        Try

            grid.DataSource = Nothing
            'Forces grid to discard existing columns (with cfields removed).
            Dim band As UltraGridBand
            For Each band In grid.DisplayLayout.Bands
                band.Columns.ClearUnbound()
            Next

            'fill grid
            grid.SetDataBinding(dt, Nothing)

            'Apply grid captions
            For Each band In grid.DisplayLayout.Bands
                For c As Integer = 0 To band.Columns.BoundColumnsCount - 1
                    band.Columns(c).Header.Caption = GetDBCaption(band.Columns(c).Key)
                    band.Columns(c).PerformAutoResize()
                Next
            Next

        Catch ex As Exception
            'log any errors that might occur
            ErrLog.WriteToErrLog(ex, "FillGridFromTable", eErrorLevel.Medium)

        End Try


    End Sub
    ''' <summary>
    ''' Leaves edit mode and then commits the active row, so pending cell edits count as changes.
    ''' Returns False when there is no data source or an exception occurs.
    ''' </summary>
    Public Function IsGridModified(ByVal grid As UltraGrid) As Boolean
        Dim blnModified As Boolean = False
        Try
            'Ensure the grid is not in an edit state
            If grid.ActiveCell IsNot Nothing Then
                If grid.ActiveCell.IsInEditMode Then grid.PerformAction(UltraGridAction.ExitEditMode)
            End If
            'Update the current cell if changed
            If grid.ActiveRow IsNot Nothing Then grid.ActiveRow.Update()
            'Get the modified status of the underlying datatable
            If grid.DataSource IsNot Nothing Then blnModified = IsDataTableModified(grid.DataSource)
        Catch ex As Exception
            'log any errors that might occur
            ErrLog.WriteToErrLog(ex, "FillGridFromTable", eErrorLevel.Low)
        End Try
        Return blnModified
    End Function


End Module

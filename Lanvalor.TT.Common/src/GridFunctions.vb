' Styles C1FlexGrid controls and gives each grid passed to FormatGrid a right-click menu for
' printing, Excel export, filtering and choosing frozen columns. FormatGrid subscribes
' flex_MouseClick. That handler stores the clicked grid in the shared CurrentGrid field, and every
' menu handler then acts on that field, so they only make sense after a click has set it.
' UpdateDBGrid works on its own: it writes grid rows back to a database table, keyed on column 0.
' Errors in most methods are logged through ErrLog and not rethrown, so callers get no exception.
Option Explicit On
Imports C1.Win.C1FlexGrid.Util
Imports SystemClasses
Imports SystemFunctions


Public Module GridFunctions

    ''' <summary>
    ''' The grid most recently clicked with any mouse button. It is assigned before the button and
    ''' row checks, and it stays set after the menu closes.
    ''' </summary>
    Private CurrentGrid As C1.Win.C1FlexGrid.C1FlexGrid

    ''' <summary>
    ''' The context menu shown by the last right-click; it is released when the next one is built.
    ''' </summary>
    Private CurrentMenu As ContextMenuStrip

    ''' <summary>
    ''' Sets editing, selection and colour styles. It also hooks the right-click menu, so a grid
    ''' formatted this way always gets the menu.
    ''' </summary>
    Public Sub FormatGrid(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid, Optional ByVal blnCanEdit As Boolean = False, _
                            Optional ByVal blnCanAdd As Boolean = False, Optional ByVal AlternateBackColor As Boolean = True)
        Try
            With (flex)
                .AllowEditing = blnCanEdit
                .AllowAddNew = blnCanAdd
                .BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
                .VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
                .KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
                ' Editable grids select single cells and block sorting and column dragging.
                ' Read-only grids select whole rows and use a custom focus colour.
                If blnCanEdit Then
                    .SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
                    .AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
                    .AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
                Else
                    .SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
                    .Styles.Focus.BackColor = Color.FromArgb(118, 160, 220)
                    .Styles.Focus.ForeColor = SystemColors.HighlightText
                End If

                If AlternateBackColor Then
                    .Styles.Alternate.BackColor = Color.FromArgb(216, 231, 252)
                End If

                If blnCanAdd Then
                    .Styles.EmptyArea.BackColor = SystemColors.AppWorkspace
                Else
                    .Styles.EmptyArea.BackColor = SystemColors.Control
                End If

                ' The header and subtotal fonts reuse the grid's current font size, so set
                ' flex.Font before calling if a different size is wanted.
                Dim fsize As Single = flex.Font.Size
                .Styles.Fixed.Font = New System.Drawing.Font("Verdana", fsize, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                .Styles.Highlight.BackColor = Color.FromArgb(50, 109, 202)
                .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0).BackColor = Color.FromArgb(144, 153, 174)
                .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0).Font = New System.Drawing.Font("Verdana", fsize, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal1).BackColor = Color.FromArgb(133, 146, 181)

            End With
            AddHandler flex.MouseClick, AddressOf flex_MouseClick
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modFlexGrid FormatGrid", eErrorLevel.Low, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the context menu on every right-click. A grid with no rows gets no menu.
    ''' </summary>
    Public Sub flex_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            CurrentGrid = DirectCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)
            If CurrentGrid.Rows.Count > 0 Then
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    Dim imltr As New clsImages
                    ' Disposing the previous menu frees it and its items before a new one replaces
                    ' it in CurrentMenu.
                    If CurrentMenu IsNot Nothing Then
                        CurrentMenu.Dispose()
                    End If
                    Dim fcms As New ContextMenuStrip
                    CurrentMenu = fcms
                    Dim fcmi As ToolStripMenuItem

                    fcmi = New ToolStripMenuItem(myCaptions.ReadCaption(135), imltr.LoadResource("printer_16x16"))
                    fcms.Items.Add(fcmi)
                    AddHandler fcmi.Click, AddressOf PrintGrid

                    fcmi = New ToolStripMenuItem(myCaptions.ReadCaption(136), imltr.LoadResource("printer_16x16"))
                    fcms.Items.Add(fcmi)
                    AddHandler fcmi.Click, AddressOf PrintGridWidth


                    fcmi = New ToolStripMenuItem(myCaptions.ReadCaption(137), imltr.LoadResource("Excel_16x16")) 'export excel
                    fcms.Items.Add(fcmi)
                    AddHandler fcmi.Click, AddressOf ExportGridExcel

                    fcmi = New ToolStripMenuItem(myCaptions.ReadCaption(155), imltr.LoadResource("zoom_16x16"))
                    fcms.Items.Add(fcmi)
                    AddHandler fcmi.Click, AddressOf FilterGrid

                    ' The frozen-column submenu appears only when the grid already has at least
                    ' one frozen column.
                    If CurrentGrid.Cols.Frozen > 0 And CurrentGrid.Rows.Count > 0 Then
                        fcmi = New ToolStripMenuItem(myCaptions.ReadCaption(195))
                        For i As Integer = 0 To CurrentGrid.Cols.Count - 1
                            If CurrentGrid.Cols(i).Visible Then
                                ' Each visible column gets an item that carries its index as ID
                                ' and its row-0 text as caption. The item whose index plus one
                                ' equals Frozen is checked, marking the last frozen column. For
                                ' example, with Frozen = 3, column 2 is checked.
                                Dim ftsmi As New ToolStripMenuItemID
                                ftsmi.ID = i
                                ftsmi.Text = CurrentGrid.Item(0, i)
                                ftsmi.CheckOnClick = True
                                If i + 1 = CurrentGrid.Cols.Frozen Then
                                    ftsmi.Checked = True
                                End If
                                AddHandler ftsmi.Click, AddressOf ChangeFrozenCols
                                fcmi.DropDownItems.Add(ftsmi)
                            End If
                        Next
                        fcms.Items.Add(fcmi)
                    End If
                    ' The X and Y values are relative to the grid, so the menu opens at the click
                    ' point.
                    fcms.Show(CurrentGrid, e.X, e.Y)
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modFlexGrid flex_MouseClick", eErrorLevel.Low, "", False)

        End Try
    End Sub
    Public Sub PrintGrid(ByVal sender As System.Object, ByVal e As EventArgs)
        ' MyApp is passed as the print document name. Both the preview and print dialogs are
        ' shown.
        CurrentGrid.PrintGrid(MyApp, C1.Win.C1FlexGrid.PrintGridFlags.ShowPreviewDialog Or C1.Win.C1FlexGrid.PrintGridFlags.ShowPrintDialog)
    End Sub
    Public Sub PrintGridWidth(ByVal sender As System.Object, ByVal e As EventArgs)
        ' Same as PrintGrid, but the output is scaled to fit the page width.
        CurrentGrid.PrintGrid(MyApp, C1.Win.C1FlexGrid.PrintGridFlags.FitToPageWidth Or C1.Win.C1FlexGrid.PrintGridFlags.ShowPreviewDialog Or C1.Win.C1FlexGrid.PrintGridFlags.ShowPrintDialog)
    End Sub

    Public Sub ExportGridExcel(ByVal sender As System.Object, ByVal e As EventArgs)
        Try
            Dim fSD As New SaveFileDialog
            With (fSD)
                .DefaultExt = ".xls"
                ' The default file name is the grid name with "flex" removed, so "flexOrders"
                ' becomes "Orders".
                .FileName = Replace(CurrentGrid.Name, "flex", "")
                .Filter = "Excel workbook|*.xls"
                .FilterIndex = 1
                ' Only visible columns are counted. The export goes ahead only when there are at
                ' most 256 of them; otherwise the user gets a message instead of the dialog.
                Dim iCount As Integer = 0
                For i As Integer = 0 To CurrentGrid.Cols.Count - 1
                    If CurrentGrid.Cols(i).IsVisible Then
                        iCount += 1
                    End If
                Next
                If iCount < 257 Then
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' Writes one sheet named PM_Export that holds the fixed header cells and
                        ' the visible columns, with values in their displayed format.
                        CurrentGrid.SaveExcel(.FileName, "PM_Export", (C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells Or C1.Win.C1FlexGrid.FileFlags.VisibleOnly Or C1.Win.C1FlexGrid.FileFlags.AsDisplayed))
                    End If
                Else
                    MessageBox.Show("Cannot export to Excel if more than 255 columns!", MyApp, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modFlexGrid ExportGridExcel", eErrorLevel.Medium, "", False)
        End Try
    End Sub
    Public Sub FilterGrid(ByVal sender As System.Object, ByVal e As EventArgs)
        Try
            ' The filter form receives the grid through its _flexFilter field. The Using block
            ' disposes the form once the modal dialog closes.
            Using fFilter As New frmFilterGrid
                fFilter._flexFilter = CurrentGrid
                fFilter.ShowDialog()
            End Using
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modFlexGrid FilterGrid", eErrorLevel.Medium, "", False)
        End Try
    End Sub
    Public Sub ChangeFrozenCols(ByVal sender As System.Object, ByVal e As EventArgs)
        Try
            ' Senders of any other type are ignored.
            If TypeOf (sender) Is SystemClasses.ToolStripMenuItemID Then
                Dim ftsmi As SystemClasses.ToolStripMenuItemID = DirectCast(sender, SystemClasses.ToolStripMenuItemID)
                ' Frozen is a count of columns while ID is an index, hence the +1. Choosing column
                ' 4 freezes columns 0 to 4, so Frozen becomes 5.
                CurrentGrid.Cols.Frozen = ftsmi.ID + 1
                ' Saves the new frozen count through clsGridSettings for this grid.
                Dim fGS As New clsGridSettings(CurrentGrid)
                fGS.SaveGridFrozenCols(CurrentGrid.Cols.Frozen)
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modFlexGrid ExportGridExcel", eErrorLevel.Medium, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' Row 0 is skipped and column 0 holds each record's ID. A row is skipped when its ID, passed
    ''' through NullToZero, is not above zero. Each column's UserData supplies the field name for
    ''' that cell's value.
    ''' </summary>
    Public Sub UpdateDBGrid(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal pTableName As String, ByVal pIDFieldName As String)

        Try
            With flex
                If .Rows.Count > 1 Then
                    ' When there are no fixed columns, reading starts at column 1 so the ID column
                    ' is not written. Otherwise it starts after the fixed columns; with Cols.Fixed
                    ' = 2 it starts at column 2.
                    Dim startCol As Integer = 1
                    If .Cols.Fixed > 0 Then
                        startCol = .Cols.Fixed
                    End If
                    For i As Integer = 1 To .Rows.Count - 1
                        If NullToZero(.Item(i, 0), 0.0F) > 0 Then
                            ' A fresh column list is made per row, so one row's values never reach
                            ' another row's update.
                            Dim fCLst As New clsColumnList(pTableName)
                            For j As Integer = startCol To .Cols.Count - 1
                                If .Cols(j).Visible Then
                                    ' Hidden columns and cells holding Nothing add no field, which
                                    ' leaves those database fields unchanged.
                                    If Not .Item(i, j) Is Nothing Then
                                        fCLst.AddFieldValue(.Cols(j).UserData, .Item(i, j), False)
                                    End If
                                End If
                            Next
                            ' A row with no collected values sends no update at all.
                            If fCLst.colFields.Count > 0 Then
                                ' The condition is built as "IDField = value" from column 0 of the
                                ' same row.
                                fCLst.ExecuteUpdate(PMdb.cnn, pIDFieldName & " = " & .Item(i, 0), True)
                            End If
                        End If
                    Next
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modFlexGrid UpdateDBGrid", eErrorLevel.Medium, "", False)
        End Try

    End Sub


End Module

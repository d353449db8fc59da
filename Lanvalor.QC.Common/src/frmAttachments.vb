' Shows a caller-supplied table of attachments in a grid, where the user can add files read from
' disk as byte arrays, delete rows and open a row's bytes as a temporary file. The caller sets
' AttachmentDataTable, and optionally Postfix, before showing the form; Load then calls FillGrid,
' which numbers missing Postfix values and binds the grid. Adding goes from tbtnNew, which creates
' an empty grid row, to LocateAttachment, which fills that row from a chosen file after size and
' type checks or cancels it. Cell edits are committed only when ValidateRow passes, and closing is
' blocked while any row fails it.
Imports System.IO
Public Class frmAttachments

    ''' <summary>
    ''' Must be set before Load. When it has a Postfix column, FillGrid replaces it with a sorted
    ''' copy, and the grid is bound to that copy, so edits land in the new table.
    ''' </summary>
    Public AttachmentDataTable As DataTable
    ''' <summary>
    ''' When greater than zero, this value is written to the Postfix cell of every row that
    ''' LocateAttachment fills; zero leaves that cell untouched.
    ''' </summary>
    Public Postfix As Int32 = 0
    Dim myConfig As New clsConfig
    Dim Attachments As New clsAttachment

    ''' <summary>
    ''' Every row is validated with messages shown, and any failing row cancels the close. The loop
    ''' does not stop at the first failure, so one message can appear per row with a blank title.
    ''' </summary>
    Private Sub frmAttachments_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow

            For Each row In gridAttachment.Rows
                If Not ValidateRow(row, True) Then
                    e.Cancel = True
                End If
            Next
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAttachments_FormClosing", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub


    ''' <summary>
    ''' The order matters: captions, formatting and permissions are set before FillGrid binds the
    ''' data. With an empty table and add permission, it clicks New at once, so the file dialog
    ''' opens as soon as the form loads.
    ''' </summary>
    Private Sub frmAttachments_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objFont As Font
        Hourglass(True)
        Try
            SetCaptions()
            FormatControls(Me)
            objFont = New Font("Verdana", CSng(QMSSettings.Item("FontSize")))
            Me.Font = objFont
            WinGridSettings.FormatWinGrid(Me.gridAttachment, True, False)
            Me.tbtnNew.Enabled = myUser.ScreenAdd
            Me.tbtnDelete.Enabled = myUser.ScreenDelete
            Me.tbtnSave.Enabled = myUser.ScreenEdit

            ' Without edit permission the whole grid is made read-only, not just the Save button.
            If Not myUser.ScreenEdit Then
                gridAttachment.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
            End If

            FillGrid()

            If AttachmentDataTable.Rows.Count = 0 And tbtnNew.Enabled Then
                tbtnNew.PerformClick()
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAttachments_Load", eErrorLevel.Medium, "", False, 0)
        End Try
        ' Kept outside the Try so the cursor is restored even after a logged exception.
        Hourglass(False)
    End Sub


    ''' <summary>
    ''' When the table has a Postfix column, it sorts by SourceObjectID and fills only null Postfix
    ''' values. The first row gets 1, a row whose SourceObjectID differs from the previous row gets
    ''' SourceObjectID minus the first ID plus 1, and a row with the same ID copies the previous
    ''' row's Postfix. Example: IDs 10, 10, 12, all null, become 1, 1, 3.
    ''' </summary>
    Private Sub FillGrid()
        Dim intFirstSourceObjectID As Int32
        Try

            If AttachmentDataTable.Columns.Contains("Postfix") Then
                'First sort the table
                Dim dv As New DataView(AttachmentDataTable)
                ' Sorting puts rows with equal SourceObjectID next to each other, which the
                ' copy-from-previous rule below relies on.
                dv.Sort = "SourceObjectID ASC"
                AttachmentDataTable = dv.ToTable

                If AttachmentDataTable.Rows.Count > 0 Then
                    'check for nulls in Postfix field, and set them to 1 if they are null
                    If IsNull(AttachmentDataTable.Rows(0).Item("Postfix")) Then
                        AttachmentDataTable.Rows(0).Item("Postfix") = 1
                    End If
                    ' After the sort this is the smallest ID, and it is the base for every offset
                    ' computed in the loop.
                    intFirstSourceObjectID = AttachmentDataTable.Rows(0).Item("SourceObjectID")
                End If

                For x As Integer = 1 To AttachmentDataTable.Rows.Count - 1
                    If IsNull(AttachmentDataTable.Rows(x).Item("Postfix")) Then
                        ' A row with the same ID copies whatever the previous row holds, even a
                        ' preset value. Example: IDs 5 with Postfix 4, then 5 with null, gives 4.
                        If AttachmentDataTable.Rows(x).Item("SourceObjectID") <> AttachmentDataTable.Rows(x - 1).Item("SourceObjectID") Then
                            'The SourceObjectIDs are different
                            'Set the postfix equal to the difference of the first source object ID and this source object id + 1
                            AttachmentDataTable.Rows(x).Item("Postfix") = AttachmentDataTable.Rows(x).Item("SourceObjectID") - intFirstSourceObjectID + 1
                        Else
                            'The SourceObjectIDs are the same so set this postfix the same as the previous row postfix
                            AttachmentDataTable.Rows(x).Item("Postfix") = AttachmentDataTable.Rows(x - 1).Item("Postfix")
                        End If
                    End If

                Next
            End If

            ' Every column key below must exist in the bound table; a missing one throws, and the
            ' remaining columns stay visible after the error is logged.
            WinGridSettings.FillGridFromTable(Me.gridAttachment, AttachmentDataTable)
            With Me.gridAttachment.DisplayLayout.Bands(0)
                .Columns.Item("AttachmentID").Hidden = True
                .Columns.Item("AttachmentSourceID").Hidden = True
                .Columns.Item("SourceObjectID").Hidden = True
                ' The file name cannot be typed in; it is only set by LocateAttachment from the
                ' chosen file.
                .Columns.Item("AttachmentFileName").CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
                .Columns.Item("Attachment").Hidden = True
                .Columns.Item("AttachmentURL").Hidden = True
                .Columns.Item("TempID").Hidden = True
                .Columns.Item("IsTemp").Hidden = True
                .Columns.Item("LanvalorStorageId").Hidden = True
                .PerformAutoResizeColumns(False, Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAttachments FillGrid", eErrorLevel.Medium, "", False, 0)
        End Try

    End Sub

    Private Sub tbtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnClose.Click
        Me.Close()
    End Sub

    Private Sub tbtnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnNew.Click

        ' The new row is assumed to be the last one, so it becomes the active row that
        ' LocateAttachment fills or cancels.
        Me.gridAttachment.DisplayLayout.Bands(0).AddNew()

        Me.gridAttachment.ActiveRow = Me.gridAttachment.Rows(Me.gridAttachment.Rows.Count - 1)

        LocateAttachment()
    End Sub

    ''' <summary>
    ''' Works on the grid's active row. A new row accepts several files, with an extra grid row
    ''' added for each file after the first; an existing row accepts one file, which replaces its
    ''' contents. A rejected file cancels its own row and the loop moves on, and each accepted row
    ''' is committed with Update.
    ''' </summary>
    Private Sub LocateAttachment()
        Try
            ' Configures the shared dialog extender to show thumbnails for this dialog.
            myForms.OpenFileEx.Enabled = True
            myForms.OpenFileEx.DialogViewType = clsFileDialogExtender.DialogViewTypes.Thumbnails

            OpenFileDialog = New OpenFileDialog
            With OpenFileDialog
                .Title = "Find file to upload..."
                ' The saved folder is used only if it still exists; it is updated from each chosen
                ' file so the next dialog opens there.
                If Directory.Exists(My.Settings.DefaultAttachmentLocation) Then
                    .InitialDirectory = My.Settings.DefaultAttachmentLocation
                End If

                .Filter = "Image Files|*.bmp;*.jpg;*.jpeg;*.gif;*.png|Documents|*.doc;*.docx;*.pdf|All files|*.*"
                .FilterIndex = 1
                Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow = Me.gridAttachment.ActiveRow
                .Multiselect = row.IsAddRow  'at the moment allows only one grid row to be an add row
                Dim oFileInfo As FileInfo
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    If .FileNames.Length > 0 Then
                        Dim buffer() As Byte
                        Dim fstream As FileStream
                        Dim oFile As String
                        Dim strValidAttachments As String
                        Dim strValidAttArray As String()
                        Dim blnValidAttach As Boolean

                        For x As Integer = 0 To .FileNames.Length - 1
                            If x > 0 Then
                                row = Me.gridAttachment.DisplayLayout.Bands(0).AddNew
                            End If

                            oFileInfo = New FileInfo(.FileNames(x))
                            My.Settings.DefaultAttachmentLocation = oFileInfo.DirectoryName

                            'Ensure file is not greater than max allowed file size  (Size is KB)
                            Dim MaxFileSize As Integer = CInt(NullToZero(myConfig.GetSetting(clsConfig.eOptionID.MaxAttachmentSize)))
                            ' The setting is in KB, and a missing or zero value turns the limit
                            ' off. Example: 500 gives 512,000 bytes, so a 600,000-byte file is
                            ' over the limit.
                            If MaxFileSize > 0 AndAlso (oFileInfo.Length > MaxFileSize * 1024) Then
                                'Now check to see if this is an Image file
                                Dim strFileExt As String = oFileInfo.Extension.ToLower
                                Select Case strFileExt
                                    ' Oversized images can be shrunk into the temp folder under
                                    ' the same name. On success, oFileInfo points at the resized
                                    ' copy, so the type check and the read below use that copy.
                                    Case ".jpg", ".jpeg", ".gif", ".bmp", ".png"
                                        'ask if they want to resize it
                                        If CustomMessageBox(myResources.LookupResource("MSG_MaxAttachmentSizeImage").Replace("{MAXSIZE}", MaxFileSize.ToString), ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, 0, 0) = System.Windows.Forms.DialogResult.Yes Then
                                            'Resize image and save to temp file in temp directory
                                            Dim newFile As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & .SafeFileNames(x)
                                            If Not ResizeImage(oFileInfo.FullName, newFile) Then
                                                row.CancelUpdate()
                                                Continue For
                                            Else
                                                oFileInfo = New FileInfo(newFile)
                                            End If
                                        Else
                                            ' Declining the resize drops this file's row.
                                            row.CancelUpdate()
                                            Continue For
                                        End If
                                    Case Else
                                        CustomMessageBox(myResources.LookupResource("MSG_MaxAttachmentSize").Replace("{MAXSIZE}", MaxFileSize.ToString), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                                        row.CancelUpdate()
                                        Continue For
                                End Select
                            End If

                            'Check for valid attachment type
                            strValidAttachments = myConfig.GetSetting(clsConfig.eOptionID.ValidAttachments).ToString
                            ' A value of "0" allows any type. Otherwise the value is a semicolon
                            ' list compared case-insensitively with FileInfo.Extension, which
                            ' includes the dot, so ".pdf;.DOCX" accepts report.docx.
                            If strValidAttachments <> "0" Then
                                strValidAttArray = strValidAttachments.Split(";"c)
                                blnValidAttach = False
                                For Each strExt As String In strValidAttArray
                                    If strExt.ToUpper = oFileInfo.Extension.ToUpper Then
                                        blnValidAttach = True
                                        Exit For
                                    End If
                                Next
                                If Not blnValidAttach Then
                                    CustomMessageBox(myResources.LookupResource("MSG_InvalidAttachmentType").Replace("{FILEEXT}", oFileInfo.Extension), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                                    row.CancelUpdate()
                                    Continue For
                                End If
                            End If

                            ' The buffer holds the whole file. A length beyond the Int32 range
                            ' throws in CInt, and the outer Catch ends the loop.
                            ReDim buffer(CInt(oFileInfo.Length) - 1)
                            fstream = oFileInfo.OpenRead
                            fstream.Read(buffer, 0, buffer.Length)
                            fstream.Close()

                            row.Cells("Attachment").Value = buffer

                            ' The title is the chosen name with its last extension removed, even
                            ' after a resize. Example: "scan.final.pdf" becomes "scan.final";
                            ' InStrRev is 1-based, so position minus 1 is the length to keep.
                            oFile = .SafeFileNames(x)
                            If InStrRev(oFile, ".") > 0 Then
                                oFile = oFile.Substring(0, (InStrRev(oFile, ".") - 1))
                            End If
                            row.Cells("AttachmentTitle").Value = oFile

                            row.Cells("AttachmentFileName").Value = .SafeFileNames(x)
                            If Postfix > 0 Then
                                row.Cells("Postfix").Value = Postfix
                            End If
                            ' Commits the row to the bound table, so the next file's AddNew starts
                            ' from a clean row.
                            row.Update()
                        Next
                    End If

                Else
                    ' Cancelling the dialog discards pending changes on the active row, which
                    ' removes a row just added by tbtnNew.
                    row.CancelUpdate()
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAttachments LocateAttachment", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub


    ''' <summary>
    ''' After each cell edit the column is resized, and the row is committed only when its title is
    ''' present; no message is shown here.
    ''' </summary>
    Private Sub gridAttachment_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles gridAttachment.AfterCellUpdate
        'adjust the column width(s)
        e.Cell.Column.PerformAutoResize()
        If ValidateRow(e.Cell.Row, False) Then
            e.Cell.Row.Update()
        End If
    End Sub

    ''' <summary>
    ''' Only the AttachmentTitle cell is checked, and a null value returns False. Because False is
    ''' set first and Exit Try skips the final True, an exception also returns False. A row without
    ''' that column passes.
    ''' </summary>
    Private Function ValidateRow(ByVal row As Infragistics.Win.UltraWinGrid.UltraGridRow, ByVal blnShowMessage As Boolean) As Boolean
        Try
            Dim Cell As Infragistics.Win.UltraWinGrid.UltraGridCell
            Dim I As Integer

            ValidateRow = False
            For I = 0 To row.Cells.Count - 1
                Cell = row.Cells(I)
                Select Case Cell.Column.Key
                    Case "AttachmentTitle"
                        If IsNull(row.Cells(I).Value) Then
                            If blnShowMessage Then
                                CustomMessageBox(myResources.LookupResource("MSG_TextBlank"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                            End If
                            Exit Try
                        End If
                End Select
            Next I
            ValidateRow = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAttachments ValidateRow", eErrorLevel.Low, "", False, 0)
        End Try
    End Function


    ''' <summary>
    ''' Acts only when exactly one row is selected, and the confirmation defaults to No. A row with
    ''' an AttachmentID is deleted through clsAttachment before it leaves the grid, while an unsaved
    ''' row is only removed. Delete(False) suppresses the grid's own prompt.
    ''' </summary>
    Private Sub tbtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnDelete.Click
        Dim myRow As Infragistics.Win.UltraWinGrid.UltraGridRow

        If gridAttachment.Selected.Rows.Count <> 1 Then Exit Sub

        If CustomMessageBox(myResources.LookupResource("MSG_ConfirmDelete"), ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2, 0, 0) = System.Windows.Forms.DialogResult.Yes Then
            myRow = gridAttachment.Selected.Rows(0)
            If Not IsNull(myRow.Cells("AttachmentID").Value) Then
                Attachments.DeleteAttachment(CInt(myRow.Cells("AttachmentID").Value))
            End If
            myRow.Delete(False)
        End If

    End Sub

    ''' <summary>
    ''' Double-clicking the file name lets the user pick a replacement file for that row.
    ''' </summary>
    Private Sub gridAttachment_DoubleClickCell(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickCellEventArgs) Handles gridAttachment.DoubleClickCell
        If e.Cell.Column.Key = "AttachmentFileName" Then
            LocateAttachment()
        End If
    End Sub

    ''' <summary>
    ''' Writes the active row's bytes to the temp folder, using only the file-name part of the
    ''' stored name, and hands the path to Process.Start.
    ''' </summary>
    Private Sub tbtnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnView.Click
        Dim FileName As String

        If Not Me.gridAttachment.ActiveRow Is Nothing AndAlso Me.gridAttachment.ActiveRow.Cells("AttachmentFileName").Text.Length > 0 Then
            Try
                Hourglass(True)
                Dim tempDir As String = Path.GetFullPath(My.Computer.FileSystem.SpecialDirectories.Temp).TrimEnd(Path.DirectorySeparatorChar)
                FileName = Path.GetFullPath(Path.Combine(tempDir, Path.GetFileName(Me.gridAttachment.ActiveRow.Cells("AttachmentFileName").Text)))
                Dim fileDir As String = Path.GetDirectoryName(FileName)
                ' The resolved folder must equal the temp folder, compared without case; anything
                ' else throws and is logged, so nothing is written.
                If fileDir Is Nothing OrElse Not String.Equals(fileDir.TrimEnd(Path.DirectorySeparatorChar), tempDir, StringComparison.OrdinalIgnoreCase) Then
                    Throw New IOException("Invalid attachment file name: " & Me.gridAttachment.ActiveRow.Cells("AttachmentFileName").Text)
                End If
                ' A cell without bytes makes this cast or the write below throw, and the error is
                ' logged.
                Dim buffer() As Byte = CType(Me.gridAttachment.ActiveRow.Cells("Attachment").Value, Byte())

                ' FileMode.Create overwrites an earlier temp copy with the same name.
                Dim fstream As FileStream = New FileStream(FileName, FileMode.Create, FileAccess.Write)
                fstream.Write(buffer, 0, buffer.Length)
                fstream.Close()

                If File.Exists(FileName) Then
                    Dim pstart As New System.Diagnostics.Process
                    pstart.StartInfo.FileName = FileName
                    pstart.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                    pstart.Start()
                End If
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmAttachments tbtnView_Click", eErrorLevel.Medium, "", False, 0)
            End Try
            Hourglass(False)
        End If
    End Sub

    ''' <summary>
    ''' Captions come from resource lookups; the Save button is not given one here.
    ''' </summary>
    Private Sub SetCaptions()
        Me.Text = myResources.LookupResource("CAP_Attachments")
        Me.tbtnNew.Text = myResources.LookupResource("CAP_andNew")
        Me.tbtnDelete.Text = myResources.LookupResource("CAP_andDelete")
        Me.tbtnClose.Text = myResources.LookupResource("CAP_andClose")
        Me.tbtnView.Text = myResources.LookupResource("CAP_andViewAttachment")
    End Sub

End Class

' Shows the rows of a caller-supplied guidance table as cards in an Infragistics grid, with image
' attachments drawn as square thumbnails. On load the form is sized to its owner and the grid is
' formatted, then FillGrid builds an ImageList of thumbnails keyed by attachment file name, binds
' the table and lays out the cards. Double-clicking a thumbnail writes that row's attachment bytes
' to the temp folder and starts a process on the file. InitializeRow colours each row by its QA
' flag. GuidanceDataTable must be set before the form loads, because FillGrid reads it.
Option Explicit On

Imports Infragistics.Win.UltraWinGrid
Imports System.Drawing.Imaging
Imports Infragistics.Win
Imports RentaRio.Lanvalor.QC.Infrastructure

Public Class frmViewGuidanceDetail
    ''' <summary>
    ''' Set by the caller before the form is shown. FillGrid reads its rows and may set
    ''' AttachmentFileName to DBNull on rows whose attachment is not an image.
    ''' </summary>
    Public GuidanceDataTable As DataTable
    ''' <summary>
    ''' Thumbnails keyed by AttachmentFileName, rebuilt on each call to FillGrid. The grid looks
    ''' these keys up to set the image cells.
    ''' </summary>
    Private GuidanceImages As ImageList

    Private Sub frmViewGuidanceDetail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The matching Hourglass(False) is in Finally, so the cursor is restored even when
            ' loading fails.
            SystemGlobals.Hourglass(True)

            'Set the font size
            Dim appFont As New Font("Verdana", SystemGlobals.QMSSettings.Item("FontSize"))
            Me.Font = appFont

            'Position the form in the center of the owner
            If Not Owner Is Nothing Then
                ' The form is 90% of the owner's size. Example: an owner of 1000 x 800 gives 900 x
                ' 720 at 50, 40 from the owner's top-left corner.
                Me.Width = CInt(Owner.Width * 0.9)
                Me.Left = Owner.Left + CInt(Owner.Width * 0.05)
                Me.Height = CInt(Owner.Height * 0.9)
                Me.Top = Owner.Top + CInt(Owner.Height * 0.05)
            End If

            Call FormatWinGrid(Me.gridGuidance, False, False)
            ' With these appearances cleared, an active or selected row keeps the colours set in
            ' gridGuidance_InitializeRow.
            Me.gridGuidance.DisplayLayout.Override.ActiveRowAppearance = Nothing
            Me.gridGuidance.DisplayLayout.Override.SelectedRowAppearance = Nothing
            ' Runs after FormatWinGrid, so the card layout settings in FillGrid are applied to the
            ' already formatted grid.
            Call FillGrid()

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmViewGuidanceDetail_Load", eErrorLevel.Medium, "", False, 0)
        Finally
            SystemGlobals.Hourglass(False)
        End Try
    End Sub

    Private Sub FillGrid()
        Try
            GuidanceImages = New ImageList
            GuidanceImages.ColorDepth = ColorDepth.Depth32Bit
            ' The thumbnail side is a quarter of the grid width, capped at 256, the largest
            ' ImageList image size. A grid 800 wide gives 200, and one 1200 wide gives 300, which
            ' is capped to 256.
            Dim imageSize As Integer = CInt(Me.gridGuidance.Width / 4)
            If imageSize > 256 Then imageSize = 256
            GuidanceImages.ImageSize = New System.Drawing.Size(imageSize, imageSize)

            'Set up the images
            For Each dr As DataRow In GuidanceDataTable.Rows
                If Not IsNull(dr.Item("AttachmentFileName")) Then
                    ' The extension runs from the last dot and includes it. For example,
                    ' "plan.v2.PNG" gives ".PNG", which becomes ".png" below. A name with no dot
                    ' gives "", which matches no case.
                    Dim ext As String = If(dr.Item("AttachmentFileName").ToString.LastIndexOf(".") < 0, "", dr.Item("AttachmentFileName").ToString.Substring(dr.Item("AttachmentFileName").ToString.LastIndexOf(".")))

                    'Check the image format first
                    Dim imFormat As ImageFormat = Nothing
                    ' Only these four extensions count as images. Any other extension, ".jpeg"
                    ' included, leaves imFormat as Nothing, and the row is handled as a non-image.
                    Select Case ext.ToLower
                        Case ".gif"
                            imFormat = ImageFormat.Gif
                        Case ".bmp"
                            imFormat = ImageFormat.Bmp
                        Case ".png"
                            imFormat = ImageFormat.Png
                        Case ".jpg"
                            imFormat = ImageFormat.Jpeg
                    End Select

                    ' imFormat serves only as a flag here. Bitmap works out the real format from
                    ' the bytes.
                    If Not imFormat Is Nothing Then
                        'Get the attachment binary
                        Dim bytes() As Byte = CType(dr.Item("Attachment"), Byte())

                        ' Create a memory stream to read the bytes
                        Dim ms As New System.IO.MemoryStream
                        ms.Write(bytes, 0, bytes.Length)
                        ' Writing leaves the stream at its end, so it must be rewound before
                        ' Bitmap reads from it.
                        ms.Position = 0
                        Dim bm As New Bitmap(ms)

                        'Now create a thumbnail image
                        Dim tn As New Bitmap(imageSize, imageSize)
                        Dim gr As Graphics = Graphics.FromImage(tn)
                        ' Large images are scaled down and drawn at the top-left corner. For
                        ' example, with imageSize 200, an 800 x 400 image gives factor 0.25 and is
                        ' drawn at 200 x 100. Smaller images are centred without scaling.
                        If bm.Height > imageSize Or bm.Width > imageSize Then
                            'Copy the image as it is and proportionally reduce it in size to fit,
                            'scaling by the larger of the height and the width
                            Dim factor As Single
                            ' Dividing by the larger side keeps both sides within imageSize. A
                            ' square image takes the width branch, which gives the same factor.
                            If bm.Height > bm.Width Then
                                'Reduce by the height
                                factor = CSng(imageSize / bm.Height)
                            Else
                                factor = CSng(imageSize / bm.Width)
                            End If
                            gr.DrawImage(bm, 0, 0, bm.Width * factor, bm.Height * factor)
                        Else
                            Dim borderX, borderY As Integer
                            ' For example, a 100 x 50 image in a 200 thumbnail gives borders of 50
                            ' and 75. It is then drawn 101 x 51 at 50, 75.
                            borderX = CInt((imageSize - bm.Width) / 2)
                            borderY = CInt((imageSize - bm.Height) / 2)

                            gr.DrawImage(bm, borderX, borderY, tn.Width - (borderX * 2) + 1, tn.Height - (borderY * 2) + 1)
                        End If
                        ' The stream, graphics and source bitmap are released here. The thumbnail
                        ' tn is kept because it is added to the ImageList next.
                        gr.Dispose()
                        bm.Dispose()
                        ms.Close()

                        'Add the image to the collection
                        GuidanceImages.Images.Add(CStr(dr.Item("AttachmentFileName")), tn)

                    Else
                        'Not an image, so clear the file name
                        dr.Item("AttachmentFileName") = DBNull.Value
                        ' This marks the row as unchanged, so clearing the name is not left as a
                        ' pending edit. A row cleared this way shows no image in the grid.
                        dr.AcceptChanges()
                    End If
                End If
            Next
            ' Filtering is turned off before the table is bound.
            Me.gridGuidance.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False
            Call FillGridFromTable(Me.gridGuidance, GuidanceDataTable)

            With Me.gridGuidance.DisplayLayout.Bands(0)
                .CardView = True

                'Set the column visibility
                .Columns("Title").Hidden = True
                .Columns("Attachment").Hidden = True
                .Columns("AttachmentFileName").Hidden = True  'Keep this as it is the key for the images
                .Columns("ShortGuidance").Hidden = True
                .Columns("GuidanceDesc").Hidden = True
                .Columns("GuidanceURL").Hidden = True
                .Columns("QAFlagID").Hidden = True

                'Set the caption
                .CardSettings.CaptionField = "Title"
                .CardSettings.ShowCaption = True
                .CardSettings.Style = CardStyle.MergedLabels
                ' Cards are shown in one row of at most three.
                .CardSettings.MaxCardAreaCols = 3
                .CardSettings.MaxCardAreaRows = 1

                .CardSettings.AutoFit = True

                'Check which fields have values and set the images
                Dim HasImage As Boolean = False, HasString As Boolean = False
                ' HasImage and HasString decide whether a column is shown for the whole band. One
                ' row with a value is enough to keep that column visible.
                For Each dr As UltraGridRow In Me.gridGuidance.Rows

                    If Not IsNull(dr.Cells("AttachmentFileName").Value) Then
                        HasImage = True
                        ' The cell value is the same key used when the thumbnail was added in the
                        ' first loop.
                        dr.Cells("AttachmentImage").Appearance.ImageBackground = GuidanceImages.Images.Item(dr.Cells("AttachmentFileName").Value)
                    End If

                    If Not IsNull(dr.Cells("GuidanceString").Value) Then HasString = True
                Next

                'Setup the visibility of the fields
                'Attachments
                If Not HasImage Then
                    .Columns("AttachmentTitle").Hidden = True
                    .Columns("AttachmentImage").Hidden = True
                Else
                    ' The image cell is given the thumbnail size, so the picture fills it exactly.
                    .Columns("AttachmentImage").RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(imageSize, imageSize)
                End If

                ' Guidance text
                If Not HasString Then
                    .Columns("GuidanceString").Hidden = True
                Else
                    .Columns("GuidanceString").CellMultiLine = DefaultableBoolean.True
                    If HasImage Then
                        ' When there is an image, the text cell takes a quarter of the grid width
                        ' and half its height. Without an image it gets 90% of the height. For
                        ' example, an 800 x 600 grid gives 200 x 300 or 200 x 540.
                        .Columns("GuidanceString").RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(CInt(Me.gridGuidance.Width / 4), CInt(Me.gridGuidance.Height / 2))
                    Else
                        .Columns("GuidanceString").RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(CInt(Me.gridGuidance.Width / 4), CInt(Me.gridGuidance.Height * 0.9))
                    End If
                End If

                ' Each column is placed by its index, hidden columns included, which gives one
                ' vertical stack inside each card.
                For col As Integer = 0 To .Columns.Count - 1
                    .Columns(col).RowLayoutColumnInfo.OriginX = 0
                    .Columns(col).RowLayoutColumnInfo.OriginY = col
                    .Columns(col).RowLayoutColumnInfo.SpanX = 2
                    .Columns(col).RowLayoutColumnInfo.SpanY = 2
                Next

                ' The RowLayoutColumnInfo settings above take effect only under ColumnLayout.
                .RowLayoutStyle = RowLayoutStyle.ColumnLayout
            End With
        Catch ex As Exception
            ' A failure leaves the form open with whatever grid setup finished before it.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmViewGuidanceDetail FillGrid", eErrorLevel.High, "", False, 0)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub gridGuidance_DoubleClickCell(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickCellEventArgs) Handles gridGuidance.DoubleClickCell
        ' Only double-clicks on the image cell are handled. All other cells are ignored.
        Select Case e.Cell.Column.Key
            Case "AttachmentImage"
                ' If a file attachment has been selected
                Try
                    ' An empty background means the row has no image attachment. Exit Sub here
                    ' still runs Finally, which calls Hourglass(False).
                    If e.Cell.Appearance.ImageBackground Is Nothing Then Exit Sub

                    SystemGlobals.Hourglass(True)

                    Dim fn As String = e.Cell.Row.Cells("AttachmentFileName").Text
                    ' The trailing separator is trimmed, so the path can be compared with
                    ' GetDirectoryName, which returns no trailing separator.
                    Dim tempDir As String = System.IO.Path.GetFullPath(My.Computer.FileSystem.SpecialDirectories.Temp).TrimEnd(System.IO.Path.DirectorySeparatorChar)
                    ' Only the file-name part of the stored name is used. Any folder part is
                    ' dropped.
                    Dim localFn As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(tempDir, System.IO.Path.GetFileName(fn)))
                    ' The handler stops unless the resolved path lies directly in the temp folder,
                    ' so the file is written only there.
                    If Not String.Equals(System.IO.Path.GetDirectoryName(localFn), tempDir, StringComparison.OrdinalIgnoreCase) Then Exit Sub

                    'Get the guidance row
                    Dim rows() As DataRow = Me.GuidanceDataTable.Select("AttachmentFileName='" & fn.Replace("'", "''") & "'")
                    ' The filter above doubles single quotes, so a name such as a'b.png is matched
                    ' literally. When no row matches, nothing is written.
                    If rows.Length = 0 Then Exit Sub

                    ' Get the file attachment bytes
                    Dim bytes() As Byte = CType(rows(0).Item("Attachment"), Byte())

                    ' Write the bytes to a temporary file
                    Dim st As New System.IO.FileStream(localFn, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                    ' FileMode.Create overwrites a temp file of the same name that was left by an
                    ' earlier double-click.
                    st.Write(bytes, 0, bytes.Length)
                    st.Close()

                    If System.IO.File.Exists(localFn) Then
                        'Open the file
                        Dim attFile As New System.Diagnostics.Process
                        attFile.StartInfo.FileName = localFn
                        attFile.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                        attFile.Start()
                    End If
                Catch Ex As Exception
                    SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmViewGuidanceDetail gridGuidance_DoubleClickCell", eErrorLevel.Medium, "", False, 0)
                Finally
                    SystemGlobals.Hourglass(False)
                End Try

        End Select
    End Sub

    Private Sub gridGuidance_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles gridGuidance.InitializeRow
        Try
            Dim dr As UltraGridRow = e.Row

            ' Set the background and foreground colours to reflect Query Priorities (QAFlags)
            If Not IsNull(dr.Cells("QAFlagID").Value) Then
                ' The QAFlagID value is cast to eQAFlag and mapped by QAFlagColour to the row's
                ' back colour, with white text. Rows with a null QAFlagID keep the default
                ' colours.
                dr.Appearance.BackColor = QAFlagColour(CType(CInt(dr.Cells("QAFlagID").Value), SystemGlobals.eQAFlag))
                dr.Appearance.ForeColor = Color.White
            End If
        Catch Ex As Exception
            ' Errors are logged at low level, and the row is still displayed.
            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmViewGuidanceDetail gridGuidance_InitializeRow", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub

End Class

' Builds and sends the e-mail alert for one QC response and exports the report file that goes with
' it. ResponseAlert loads the response, issue, contact, supplier and attachment result sets, then
' decides whether the assessment contacts, the supplier or both get an alert. It fills the
' template tokens in the subject and body and attaches the file from
' GetAttachmentForResponseAlert. That helper exports a PDF through ExportResponseReport and zips
' it with any stored attachments via CreateAttachmentsZip. All of these share ResponseID,
' AssessmentTypeID and _userId from the class, and ResponseAlert sets AssessmentTypeID from the
' first response row before the export runs, so the export depends on that order.
Imports LanvalorStorage
Imports System.Text
Imports System.Windows.Forms
Imports System.Data.SqlClient

Partial Public Class clsResponse

    ''' <summary>
    ''' Returns True once the response has been handled: either alerts were created, or there was
    ''' nothing to send and the response was marked as notified. It returns False when an exception
    ''' is caught before either point sets sendDone. qcAction switches to the path driven by the
    ''' latest response action; setNotifySupplier, notifyGroupId and setNotifyAssessor are read only
    ''' on that path.
    ''' </summary>
    Public Function ResponseAlert(ByVal qcAction As Boolean, Optional setNotifySupplier As Boolean = False, Optional notifyGroupId As Integer = 0, Optional setNotifyAssessor As Boolean = False) As Boolean
        Dim sendDone As Boolean = False
        Try

            'Get the check details

            Dim myCmd As New SqlClient.SqlCommand

            myCmd.Connection = SystemGlobals.myDb.cnn
            myCmd.CommandType = CommandType.StoredProcedure
            myCmd.CommandText = "QRY_Response_Alert"
            myCmd.Parameters.AddWithValue("@ResponseID", ResponseID)
            ' The procedure is expected to return five tables in this order: response rows
            ' (possibly several, each with an AssessmentHeaderID), issues, assessment contacts,
            ' supplier contacts and attachments.
            Dim rst As DataSet = DataFunctions.OpenDataSet(myCmd, False)

            'Check status of result set
            If rst.Tables.Count >= 5 Then
                Dim ReponseTbl As DataTable = rst.Tables(0)
                Dim ResponseIssues As DataTable = rst.Tables(1)
                Dim AssessmentContactTbl As DataTable = rst.Tables(2)
                Dim SupplierTbl As DataTable = rst.Tables(3)
                ' The attachment rows go through FillAttachmentFromStorageId with the Attachment
                ' and LanvalorStorageId column names; CreateAttachmentsZip later reads file bytes
                ' from Attachment and names from AttachmentFileName.
                Dim attachmentsTbl As DataTable = FillAttachmentFromStorageId(rst.Tables(4), "Attachment", "LanvalorStorageId")

                'which are set up to be sent alerts to the supplier
                Dim _myConfig As New clsConfig
                ' Mode for immediate supplier alerts on the non-action path: 0 turns them off, and
                ' 1, 2 and 3 are handled in the Select Case below. Any other value sends nothing
                ' to the supplier.
                Dim _alertSupplierImmediate As Integer = _myConfig.GetSetting(clsConfig.eOptionID.AlertSupplierImmediate)
                Dim LiveAlert As String = ""

                ' Only the first response row drives the send decision and the fallback body; the
                ' other rows are used only for Header and Response tokens.
                If ReponseTbl.Rows.Count > 0 Then
                    Dim ReponseRow As DataRow = ReponseTbl.Rows(0)

                    'ASPRC-149 Get the assessment type ID for this response
                    AssessmentTypeID = ReponseRow.Item("AssessmentTypeID")  'ASPRC-149

                    Dim AssessmentSend As Boolean = False
                    Dim SupplierSend As Boolean = False
                    ' Set when the latest action has QAActionID 9. It skips the action-path send
                    ' decisions and sends the method through the non-action branch too, while
                    ' keeping the action-based subject.
                    Dim ignoreQAFlag As Boolean = False

                    If qcAction Then
                        myCmd = New SqlClient.SqlCommand
                        myCmd.Connection = SystemGlobals.myDb.cnn
                        myCmd.CommandType = CommandType.StoredProcedure
                        ' Re-reads the response together with the action and notification group.
                        ' The result replaces rst, so the first query's tables survive only
                        ' through the variables captured above.
                        myCmd.CommandText = "QRY_ResponseAction_Alert"
                        With myCmd
                            .Parameters.AddWithValue("@ResponseID", ResponseID)
                            .Parameters.AddWithValue("@ResponseActionID", ResponseActionID)
                            .Parameters.AddWithValue("@NotificationGroupID", notifyGroupId)
                        End With

                        rst = DataFunctions.OpenDataSet(myCmd, False)

                        'get the latest Response Action details
                        If rst.Tables(0).Rows.Count > 0 Then
                            ' The last row of the first table is taken as the latest action.
                            Dim responseActRow As DataRow = rst.Tables(0).Rows(rst.Tables(0).Rows.Count - 1)

                            ' An action ID of 9 keeps the contacts from the first query; any other
                            ' ID swaps in the action-specific contact list returned as the second
                            ' table.
                            If NullToZero(responseActRow.Item("QAActionID")) = 9 Then
                                'Treat as override
                                ignoreQAFlag = True

                            Else
                                'update the assessment contacts
                                AssessmentContactTbl = rst.Tables(1)
                            End If

                            ' Assessor recipients come from a third table and are added only when
                            ' the caller asks and the procedure returned that table.
                            If setNotifyAssessor And rst.Tables.Count >= 3 Then
                                For Each alertToAssessorRecip As DataRow In rst.Tables(2).Rows
                                    ' Recipients are matched by e-mail, with single quotes doubled
                                    ' so the filter expression stays valid. Only addresses not
                                    ' already present are added, and just the first two columns
                                    ' are copied, so the third table's columns must line up with
                                    ' the contact table's.
                                    Dim assessorAlertRows As DataRow() = AssessmentContactTbl.Select("EMail='" & alertToAssessorRecip.Item("Email").ToString().Replace("'", "''") & "'")
                                    If assessorAlertRows.Length = 0 Then
                                        Dim drAssessorAlertRow As DataRow
                                        drAssessorAlertRow = AssessmentContactTbl.NewRow
                                        drAssessorAlertRow.Item(0) = alertToAssessorRecip.Item(0)
                                        drAssessorAlertRow.Item(1) = alertToAssessorRecip.Item(1)
                                        AssessmentContactTbl.Rows.Add(drAssessorAlertRow)
                                    End If
                                Next

                            End If

                            'Any contacts?
                            If Not ignoreQAFlag Then
                                If AssessmentContactTbl.Rows.Count > 0 Then
                                    AssessmentSend = True
                                End If

                                'ASPRC-151 Supplier Alert Send now if configured to do so
                                If SupplierTbl.Rows.Count > 0 Then
                                    ' On the action path the supplier is alerted only if the
                                    ' caller asked and supplier contacts exist; the
                                    ' AlertSupplierImmediate setting is not consulted here.
                                    SupplierSend = setNotifySupplier
                                End If
                            End If

                            ' Subject for the action path. For example, QAAction 'Rejected', a
                            ' null QAFlag, AssessmentName 'Goods In' and AssessmentType 'Daily'
                            ' give 'Rejected / Goods In / Daily'; a non-null flag adds its own ' /
                            ' ' segment after the action.
                            LiveAlert = responseActRow.Item("QAAction").ToString + " / " + IIf(IsNull(responseActRow.Item("QAFlag")), "", responseActRow.Item("QAFlag").ToString + " / ") + ReponseRow.Item("AssessmentName").ToString + " / " + ReponseRow.Item("AssessmentType").ToString

                        End If

                    End If

                    ' Runs for ordinary alerts and for the override action. When qcAction is set
                    ' and the action query returned no rows, neither branch runs, no alert goes
                    ' out and the response is marked notified at the end.
                    If Not qcAction Or ignoreQAFlag Then
                        'Any contacts?

                        If AssessmentContactTbl.Rows.Count > 0 Then
                            AssessmentSend = True
                        End If

                        ' A supplier alert needs supplier contacts, a non-zero mode and a positive
                        ' ImmediateSupplierReport on the response.
                        If SupplierTbl.Rows.Count > 0 And _alertSupplierImmediate > 0 Then
                            If NullToZero(ReponseRow.Item("ImmediateSupplierReport")) > 0 Then
                                ' Mode 1 sends only on a red QA flag and mode 2 always sends. Mode
                                ' 3 sends on a red flag or when the response has attachments, so a
                                ' non-red flag with NumAttachments 2 still sends.
                                Select Case _alertSupplierImmediate
                                    Case 1
                                        'ASPRC-151 - changed job to response
                                        'ASPRC-149
                                        If ReponseRow.Item("QAFlagID") = eQAFlag.Red Then
                                            SupplierSend = True
                                        End If
                                    Case 2
                                        SupplierSend = True
                                    Case 3
                                        If ReponseRow.Item("QAFlagID") = eQAFlag.Red Then
                                            SupplierSend = True
                                        ElseIf ReponseRow.Item("NumAttachments") > 0 Then
                                            SupplierSend = True
                                        End If
                                End Select
                            End If
                        End If

                        ' Skipped for the override action so its action-based subject stands;
                        ' otherwise the subject leads with the override flag text when one exists.
                        If Not ignoreQAFlag Then
                            Dim QAFlagText As String = ReponseRow.Item("QAFlag").ToString
                            If Not IsNull(ReponseRow.Item("QAFlag_Override")) Then QAFlagText = ReponseRow.Item("QAFlag_Override").ToString
                            LiveAlert = QAFlagText & " / " & ReponseRow.Item("AssessmentName").ToString & " / " & ReponseRow.Item("AssessmentType").ToString
                        End If

                    End If


                    If AssessmentSend Or SupplierSend Then

                        ' Create Email

                        Dim subject As String = ""
                        Dim MessageBody As String = ""
                        Dim MessageFooter As String = ""

                        ' Action-path alerts use no template, so subject, body and footer stay
                        ' empty and the generated summary becomes the body.
                        If Not qcAction Then
                            If Not IsNull(ReponseRow.Item("Subject")) Then
                                subject = ReponseRow.Item("Subject")
                            End If

                            If Not IsNull(ReponseRow.Item("MessageBody")) Then
                                MessageBody = ReponseRow.Item("MessageBody")
                            End If

                            If Not IsNull(ReponseRow.Item("MessageFooter")) Then
                                MessageFooter = ReponseRow.Item("MessageFooter")
                            End If
                        End If


                        ' -------------------------
                        'replace system field values first
                        For Each col As DataColumn In ReponseTbl.Columns
                            ' Each [System(Column)] token takes the first response row's value for
                            ' that column, so [System(AssessmentName)] becomes the assessment
                            ' name. Footer tokens are not replaced.
                            subject = subject.Replace("[System(" & col.ColumnName & ")]", ConvString(ReponseRow.Item(col.ColumnName)))
                            MessageBody = MessageBody.Replace("[System(" & col.ColumnName & ")]", ConvString(ReponseRow.Item(col.ColumnName)))
                        Next

                        'second Header & Response Tokens
                        Dim sb As New StringBuilder
                        ' Each response row fills its own [Header(id)] and [Response(id)] tokens
                        ' by AssessmentHeaderID. It also adds a 'Header: Response.' line to the
                        ' summary when the response text is not null. This loop reuses ReponseRow
                        ' and leaves it on the last row.
                        For Each ReponseRow In ReponseTbl.Rows
                            subject = subject.Replace("[Header(" & ReponseRow.Item("AssessmentHeaderID") & ")]", ConvString(ReponseRow.Item("HeaderText")))
                            MessageBody = MessageBody.Replace("[Header(" & ReponseRow.Item("AssessmentHeaderID") & ")]", ConvString(ReponseRow.Item("HeaderText")))
                            subject = subject.Replace("[Response(" & ReponseRow.Item("AssessmentHeaderID") & ")]", ConvString(ReponseRow.Item("ResponseText")))
                            MessageBody = MessageBody.Replace("[Response(" & ReponseRow.Item("AssessmentHeaderID") & ")]", ConvString(ReponseRow.Item("ResponseText")))

                            If Not IsNull(ReponseRow.Item("ResponseText")) Then
                                sb.AppendLine(ReponseRow.Item("HeaderText") + ": " + ReponseRow.Item("ResponseText") & ".")
                            End If
                        Next

                        ' A non-blank template subject replaces the computed LiveAlert subject.
                        subject = subject.Trim

                        If subject <> "" Then
                            LiveAlert = subject
                        End If

                        ' Subjects longer than 255 characters are cut to their first 254.
                        If LiveAlert.Length > 255 Then
                            LiveAlert = LiveAlert.Substring(0, 254)
                        End If

                        sb.AppendLine()

                        'build up the failure block
                        Dim cqaRiskRows() As DataRow = ResponseIssues.Select("QAFlagID='3'")
                        If cqaRiskRows.Length > 0 Then
                            Dim sbCQA As New StringBuilder
                            Dim cqaTitle As String = SystemGlobals.GetCaption("CAP_RedIssues_Bold") + ":"
                            sbCQA.AppendLine(cqaTitle)
                            sbCQA.AppendLine(New String("="c, cqaTitle.Length))
                            For Each ResponseIssueRow As DataRow In cqaRiskRows
                                sbCQA.AppendLine("*" & ResponseIssueRow.Item("Question").ToString & " (" & ResponseIssueRow.Item("Response_Text").ToString & ")" & IIf(Not IsNull(ResponseIssueRow.Item("QuestionComments")), "- (" & ResponseIssueRow.Item("QuestionComments").ToString & ")", ""))
                            Next
                            sb.AppendLine(sbCQA.ToString)
                            MessageBody = MessageBody.Replace("[System(Red_Issues)]", ConvString(sbCQA.ToString))
                        Else
                            MessageBody = MessageBody.Replace("[System(Red_Issues)]", "")
                        End If

                        'build up the major failure block
                        Dim majFailRows() As DataRow = ResponseIssues.Select("QAFlagID='2'")
                        If majFailRows.Length > 0 Then
                            Dim sbMaj As New StringBuilder
                            Dim majTitle As String = SystemGlobals.GetCaption("CAP_AmberIssues_Bold") + ":"
                            sbMaj.AppendLine(majTitle)
                            sbMaj.AppendLine(New String("="c, majTitle.Length))
                            For Each ResponseIssueRow As DataRow In majFailRows
                                sbMaj.AppendLine("*" & ResponseIssueRow.Item("Question").ToString & " (" & ResponseIssueRow.Item("Response_Text").ToString & ")" & IIf(Not IsNull(ResponseIssueRow.Item("QuestionComments")), "- (" & ResponseIssueRow.Item("QuestionComments").ToString & ")", ""))
                            Next
                            sb.AppendLine(sbMaj.ToString)
                            MessageBody = MessageBody.Replace("[System(Amber_Issues)]", ConvString(sbMaj.ToString))
                        Else
                            MessageBody = MessageBody.Replace("[System(Amber_Issues)]", "")
                        End If

                        ' A non-empty template body replaces the whole summary, including header
                        ' lines and issue blocks. The issue blocks then appear only where the
                        ' template places their tokens.
                        If MessageBody <> "" Then
                            sb = New StringBuilder(MessageBody)
                        Else

                            ' Back to the first row, since the token loop left ReponseRow on the
                            ' last one.
                            ReponseRow = ReponseTbl.Rows(0)
                            With sb
                                .AppendLine("Date assessed : " & ReponseRow.Item("EndDate"))
                                ' The score line is left out when the HideQAScore setting is
                                ' non-zero.
                                If NullToZero(_myConfig.GetSetting(clsConfig.eOptionID.HideQAScore)) = 0 Then
                                    .AppendLine("QA Score      : " & ReponseRow.Item("Actual_Score"))
                                End If
                                ' Quantities are shown only when either of them is positive.
                                If NullToZero(ReponseRow.Item("QuantityAccepted")) > 0 Or NullToZero(ReponseRow.Item("QuantityRejected")) > 0 Then
                                    .AppendLine("Qty Accepted  : " & ReponseRow.Item("QuantityAccepted"))
                                    .AppendLine("Qty Rejected  : " & ReponseRow.Item("QuantityRejected"))
                                End If

                                ' The override flag text is shown whenever an override flag ID is
                                ' present.
                                If Not IsNull(ReponseRow.Item("QAFlagID_Override")) Then
                                    .AppendLine("QA Status     : " & UCase(ReponseRow.Item("QAFlag_Override")))
                                Else
                                    .AppendLine("QA Status     : " & UCase(ReponseRow.Item("QAFlag")))
                                End If

                                If Not IsNull(ReponseRow.Item("QAAction")) Then
                                    .AppendLine("Action        : " & ReponseRow.Item("QAAction") & IIf(IsNull(ReponseRow.Item("ActionCode")), "", " (" & ReponseRow.Item("ActionCode") & ")"))
                                End If

                                ' Action comments take precedence over the response's own
                                ' comments.
                                If IsNull(ReponseRow.Item("ActionComments")) Then
                                    .AppendLine("Comments      : " & ReponseRow.Item("Comments"))
                                Else
                                    .AppendLine("Comments      : " & ReponseRow.Item("ActionComments"))
                                End If

                            End With

                        End If

                        ' Yields the exported PDF, a zip of the PDF and stored attachments, or an
                        ' empty string when export or zipping failed. In the last case the alert
                        ' still goes out without a file, carrying a note and a high-level log
                        ' entry.
                        Dim attachmentFilename = GetAttachmentForResponseAlert(attachmentsTbl)
                        Dim isAttachmentValid = IsResponseAlertAttachmentValid(attachmentFilename)
                        If Not isAttachmentValid Then
                            sb.AppendLine()
                            sb.AppendLine("NOTE: We were unable to add an attachment to this email. Please log in to view the check.")

                            SystemGlobals.ErrLog.WriteToErrLog(Nothing, "clsResponse ResponseAlert Unable to create attachment", eErrorLevel.High, "ResponseID: " + ConvString(ResponseID) + " failed to generate.", True, 0)
                        End If

                        ' When this setting is on, the link joins BaseURL directly to
                        ' 'Checks/QCChecks/SetAction/' and the ResponseID with no separator, so
                        ' ResponseID 42 ends in 'SetAction/42'.
                        Dim showLinkToCheckInAlertEmail = _myConfig.GetBooleanSetting(clsConfig.eOptionID.ShowLinkToCheckInAlertEmail)
                        If showLinkToCheckInAlertEmail Then
                            Dim baseUrl = _myConfig.GetStringSetting(clsConfig.eOptionID.BaseURL, "")
                            sb.AppendLine()
                            sb.AppendLine("Click here to set an action for this check in QC Office:")
                            sb.AppendLine(String.Format("{0}Checks/QCChecks/SetAction/{1}", baseUrl, ResponseID))
                        End If

                        If MessageFooter <> "" Then
                            sb.AppendLine()
                            sb.AppendLine(MessageFooter)
                        End If

                        ' Contacts and supplier get separate alerts with the same subject, body
                        ' and file; when both are sent, Sent holds the supplier alert's result.
                        Dim Sent As Boolean = False

                        If AssessmentSend Then
                            Dim newAlert As New clsActiveAlert
                            ' Recipients come from the contact table, which may by now hold the
                            ' action-specific contacts and the added assessor rows.
                            newAlert.FormatSendTo(AssessmentContactTbl)
                            newAlert.Subject = LiveAlert
                            newAlert.Message = sb.ToString
                            If isAttachmentValid Then
                                newAlert.Attachments.Add(attachmentFilename, Nothing, Nothing, Nothing)
                            End If

                            Sent = newAlert.CreateAlert()
                        End If

                        If SupplierSend Then
                            Dim newAlert As New clsActiveAlert
                            newAlert.FormatSendTo(SupplierTbl)
                            newAlert.Subject = LiveAlert
                            newAlert.Message = sb.ToString
                            If isAttachmentValid Then
                                newAlert.Attachments.Add(attachmentFilename, Nothing, Nothing, Nothing)
                            End If

                            Sent = newAlert.CreateAlert()
                        End If

                        'update Response Table
                        If Sent And Not qcAction Then
                            myCmd.Parameters.Clear()
                            myCmd.CommandText = "UP_Response_NotificationSent"
                            myCmd.Parameters.AddWithValue("@ResponseID", ResponseID)
                            myCmd.ExecuteNonQuery()
                        End If

                        ' The temporary attachment is deleted after both alerts are created; a
                        ' failed delete is logged at low level and does not change the result.
                        If isAttachmentValid Then
                            Try
                                IO.File.Delete(attachmentFilename)
                            Catch ex As Exception
                                ErrLog.WriteToErrLog(ex, "clsResponse ResponseAlert Delete attachment", eErrorLevel.Low, "", True, 0)
                            End Try
                        End If

                        sendDone = True
                        ' Leaving the Try here skips the unconditional update below, so a sent
                        ' action alert never marks the response as notified.
                        Exit Try
                    End If

                End If
            End If

            ' Reached when nothing was sent. sendDone is set before the update runs, so a failing
            ' update is logged but the method still returns True.
            sendDone = True
            myCmd.Parameters.Clear()
            myCmd.CommandText = "UP_Response_NotificationSent"
            myCmd.Parameters.AddWithValue("@ResponseID", ResponseID)
            myCmd.ExecuteNonQuery()

        Catch ex As Exception
            ' Errors are logged and the method returns whatever sendDone held at that point.
            ErrLog.WriteToErrLog(ex, "clsResponse ResponseAlert", eErrorLevel.High, "", False, 0)
        End Try

        Return sendDone
    End Function

    ''' <summary>
    ''' Treats an empty path, a path that makes FileInfo throw, or a missing file as no attachment.
    ''' </summary>
    Private Function IsResponseAlertAttachmentValid(ByVal filename As String) As Boolean
        If String.IsNullOrEmpty(filename) Then
            Return False
        End If

        Try
            Dim finfo = New IO.FileInfo(filename)
            Return finfo.Exists
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The PDF is exported every time. With stored attachments it is zipped together with them;
    ''' otherwise the PDF path is returned as is, which is empty when the export failed. Any
    ''' exception yields an empty string.
    ''' </summary>
    Private Function GetAttachmentForResponseAlert(ByVal dtAttachments As DataTable) As String
        Try
            Dim fileToAttach As String = String.Empty
            Dim pdfExport As String = ExportResponseReport()

            If dtAttachments IsNot Nothing AndAlso dtAttachments.Rows.Count > 0 Then
                fileToAttach = CreateAttachmentsZip(dtAttachments, pdfExport)
            Else
                fileToAttach = pdfExport
            End If

            Return fileToAttach
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds Attachments_&lt;ResponseID&gt;.zip in _myAlert.GetTempDir(). The zip holds the PDF,
    ''' when pdfPath contains '.pdf', and each row's Attachment bytes saved under its
    ''' AttachmentFileName. Returns the zip path, or pdfPath when the table is empty; the result
    ''' stays empty if an error is logged before it is set.
    ''' </summary>
    Public Function CreateAttachmentsZip(ByVal attachments As DataTable, ByVal pdfPath As String) As String
        Dim result = ""
        Try

            Dim zipAttachName As String = ""
            Dim attachFilename As String

            Dim attachBytes(0) As Byte
            Dim itemRow As Integer

            If attachments.Rows.Count > 0 Then
                Dim fs As System.IO.FileStream
                itemRow = 0
                Dim zipPdf As Boolean = False
                Dim bt As Byte()
                'Note the pdf report is not part of the table.

                'General note: tried directly attaching the files,
                'but it seems to corrupt the pdf file - never attaches. Hence the zipping up.
                If InStr(pdfPath, ".pdf") Then
                    attachFilename = pdfPath
                    zipAttachName = "Attachments_" & ResponseID.ToString & ".zip"
                    ' The PDF starts a new archive with True. Afterwards the zip is read into
                    ' attachBytes so later iterations can restore the file before adding to it.
                    Dim zipFile As New C1.C1Zip.C1ZipFile(_myAlert.GetTempDir() & "\" & zipAttachName, True)

                    zipFile.Entries.Add(attachFilename)
                    zipFile.Close()
                    zipPdf = True
                    Dim fi As New IO.FileInfo(_myAlert.GetTempDir() & "\" & zipAttachName)
                    ' The buffer is sized from the file length and filled by a single Read.
                    bt = New Byte(CInt(fi.Length()) - 1) {}
                    fs = fi.OpenRead()
                    fs.Read(bt, 0, bt.Length)
                    fs.Close()
                    attachBytes = bt
                End If

                For itemRow = 0 To attachments.Rows.Count - 1

                    'Check to see if this is the first attachment
                    If Not zipPdf Then
                        attachFilename = System.IO.Path.GetFileName(attachments.Rows(itemRow)("AttachmentFileName").ToString)
                        ' Names over 50 characters are cut to 50 while keeping the extension, so a
                        ' 60-character name ending '.pdf' keeps its first 46 characters plus
                        ' '.pdf'.
                        If attachFilename.Length > 50 Then
                            Dim attachExt As String = System.IO.Path.GetExtension(attachFilename)
                            attachFilename = attachFilename.Substring(0, 50 - NullToZero(attachExt.Length)) & attachExt
                        End If
                        ' Each stored attachment is written to the temp directory under its
                        ' shortened name before that file is added to the zip.
                        attachFilename = _myAlert.GetTempDir() & "\" & attachFilename
                        zipAttachName = "Attachments_" & ResponseID.ToString & ".zip"

                        Dim attachBytes1 As Byte() = attachments.Rows(itemRow)("Attachment")


                        Dim fs1 As New IO.FileStream(attachFilename, IO.FileMode.Create, IO.FileAccess.Write)
                        fs1.Write(attachBytes1, 0, attachBytes1.Length)

                        fs1.Close()

                        Dim zipFile As New C1.C1Zip.C1ZipFile(_myAlert.GetTempDir() & "\" & zipAttachName, True)
                        zipFile.Entries.Add(attachFilename)
                        zipFile.Close()
                        zipPdf = True

                        'Attach zip file - fix for C1 closing file.
                        Dim fi1 As New System.IO.FileInfo(_myAlert.GetTempDir() & "\" & zipAttachName)
                        Dim bt1 = New Byte(CInt(fi1.Length()) - 1) {}
                        Dim fs2 = fi1.OpenRead()
                        fs2.Read(bt1, 0, bt1.Length)
                        fs2.Close()
                        attachBytes = bt1
                    Else
                        '. add extra attachments to this zip file - fix for C1 closing file.
                        zipAttachName = "Attachments_" & ResponseID.ToString & ".zip"
                        ' Rewrites the zip from the bytes saved after the previous step, then
                        ' opens it with False to add this row's file and saves the new bytes
                        ' again.
                        fs = New IO.FileStream(_myAlert.GetTempDir() & "\" & zipAttachName, IO.FileMode.Create, IO.FileAccess.Write)
                        fs.Write(attachBytes, 0, attachBytes.Length)
                        fs.Close()

                        With attachments.Rows(itemRow)
                            attachFilename = System.IO.Path.GetFileName(.Item("AttachmentFileName").ToString)
                            If attachFilename.Length > 50 Then
                                Dim attachExt As String = System.IO.Path.GetExtension(attachFilename)
                                attachFilename = attachFilename.Substring(0, 50 - NullToZero(attachExt.Length)) & attachExt
                            End If
                            attachFilename = _myAlert.GetTempDir() & "\" & attachFilename
                            Dim attachBytes1 As Byte() = .Item("Attachment")


                            Dim fs1 As New IO.FileStream(attachFilename, IO.FileMode.Create, IO.FileAccess.Write)
                            fs1.Write(attachBytes1, 0, attachBytes1.Length)
                            fs1.Close()

                            Dim zipFile As New C1.C1Zip.C1ZipFile(_myAlert.GetTempDir() & "\" & zipAttachName, False)
                            zipFile.Entries.Add(attachFilename)
                            zipFile.Close()


                            'Attach zip file - fix for C1 closing file.
                            Dim fi1 As New System.IO.FileInfo(_myAlert.GetTempDir() & "\" & zipAttachName)
                            Dim bt1 = New Byte(CInt(fi1.Length()) - 1) {}
                            Dim fs2 = fi1.OpenRead()
                            fs2.Read(bt1, 0, bt1.Length)
                            fs2.Close()

                            attachBytes = bt1

                        End With
                    End If
                Next

                result = _myAlert.GetTempDir() & "\" & zipAttachName
            Else
                result = pdfPath
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse CreateAttachmentZip", eErrorLevel.High, "", False, 0)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Exports the response report to QCCheck_&lt;ResponseID&gt;.pdf in the user's temp folder and
    ''' returns that path, or an empty string when export fails or throws. The multi-check report is
    ''' used when IsSuitableForAssessmentType accepts the current AssessmentTypeID. Otherwise the
    ''' standard response report is used, with ShowCa and ShowGuidance set from their two settings.
    ''' </summary>
    Public Function ExportResponseReport() As String
        Dim result As String = ""
        Try
            Dim CurrUserExportCheck As New clsAssessmentAdmin(_userId) 'ASPRC-351 Create Instance object
            If clsMultiCheck_ResponseReport.IsSuitableForAssessmentType(AssessmentTypeID, False) Then
                Dim MultiCheck_ResponseReport As New clsMultiCheck_ResponseReport()
                MultiCheck_ResponseReport.AssessmentTypeId = AssessmentTypeID
                MultiCheck_ResponseReport.UserID = _userId
                MultiCheck_ResponseReport.ResponseIDs = {ResponseID}
                MultiCheck_ResponseReport.AppId = 4

                ' Both report paths write the same file name, so a later export for the same
                ' response overwrites the earlier file.
                Dim rptName As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\QCCheck_" & ResponseID.ToString & ".pdf"
                If MultiCheck_ResponseReport.ExportToPDF(rptName) Then
                    result = rptName.ToString
                    Exit Try
                End If
            Else
                Dim rptResponse As New clsResponseReport(0)

                ' A setting that NullToZero reduces to 0 hides the section; any other value shows
                ' it.
                If NullToZero(_myConfig.GetSetting(clsConfig.eOptionID.ResponseReportShowCA)) = 0 Then
                    rptResponse.ShowCa = False
                Else
                    rptResponse.ShowCa = True
                End If

                If NullToZero(_myConfig.GetSetting(clsConfig.eOptionID.ResponseReportShowGuidance)) = 0 Then
                    rptResponse.ShowGuidance = False
                Else
                    rptResponse.ShowGuidance = True
                End If

                rptResponse.AssessmentTypeId = AssessmentTypeID
                rptResponse.UserID = _userId
                rptResponse.ResponseIds = {ResponseID}
                rptResponse.AppId = 4

                'should always go to pdf


                Dim rptName As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\QCCheck_" & ResponseID.ToString & ".pdf"
                If rptResponse.ExportToPDF(rptName) Then
                    result = rptName.ToString
                End If
                Exit Try
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse ExportResponseReport", eErrorLevel.Medium, "", False, 0)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns the ExecuteScalar result for the current AssessmentTypeID, converted to Boolean by
    ''' late binding. When an exception is logged the function ends without a Return and so yields
    ''' False.
    ''' </summary>
    Public Function ShowAssessmentAction() As Boolean
        Try
            Dim myCmd As New SqlClient.SqlCommand
            myCmd.Connection = SystemGlobals.myDb.cnn
            myCmd.CommandType = CommandType.StoredProcedure
            myCmd.CommandText = "QRY_AssessmentType_GetShowAction"
            myCmd.Parameters.AddWithValue("@AssessmentTypeID", AssessmentTypeID)

            Return myCmd.ExecuteScalar

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponse ShowAssessmentAction", eErrorLevel.Medium, "", False, 0)
        End Try
    End Function
End Class

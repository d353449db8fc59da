''' <summary>
''' Signs off or rejects QAS assessments for one user, whose ID and full name are fixed at
''' construction and reused in queries and alert text. A sign-off is refused while the assessment
''' has empty stock codes. Otherwise approval alerts are built first, earlier versions are archived
''' when the assessment is ready for final sign-off, the sign-off goes to clsAssessmentAdmin, and
''' the prepared alerts are sent only if the assessment ends up Active. The approval email lists
''' changes since the previous version, which GetVersionChanges gets by grouping guidance and
''' attachment rows into links and keeping the unmatched ones. The outer class's public methods log
''' any exception and return Nothing or False.
''' </summary>
Public Class clsQASSignOff
    ''' <summary>
    ''' Admin object for the same user; every status, lock and sign-off change in this class goes
    ''' through it.
    ''' </summary>
    Dim Assessment As clsAssessmentAdmin
    Dim UserID As Integer
    ''' <summary>
    ''' Looked up once in the constructor and used as the signer or rejecter name in both alert
    ''' bodies.
    ''' </summary>
    Dim UserFullName As String
    ''' <summary>
    ''' Supplies the stored procedure names that may override the defaults; a setting of "0" means
    ''' no override.
    ''' </summary>
    Dim myConfig As New clsConfig

    ''' <summary>
    ''' All three instance fields are derived from pUserID here, so the user is fixed for the
    ''' object's lifetime.
    ''' </summary>
    Public Sub New(ByVal pUserID As Integer)
        UserID = pUserID
        Dim myUser As New clsUser
        UserFullName = myUser.GetUserFullName(pUserID)
        Assessment = New clsAssessmentAdmin(pUserID)
    End Sub

    Public Function GetAssessmentPendingSignOff() As DataTable
        Dim myDT As DataTable = Nothing

        Try
            ' The setting comes back as an Object; when it equals "0", the built-in procedure name
            ' is used instead.
            Dim mySQL As Object = myConfig.GetSetting(clsConfig.eOptionID.QASSignOffCommand)
            If mySQL = "0" Then mySQL = "QAS_QRY_Assessment_AdminList_SignOff"

            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = CStr(mySQL)
            myCMD.Parameters.AddWithValue("@UserID", UserID)

            ' If anything above throws, myDT stays Nothing, so callers receive Nothing rather than
            ' an exception.
            myDT = DataFunctions.OpenDataTable(myCMD)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsQASSignOff GetAssessmentPendingSignOff", eErrorLevel.High, "", False, 0)
        End Try

        Return myDT
    End Function

    ''' <summary>
    ''' Lists the earlier versions of an assessment; SignOffAssessment runs the same procedure and
    ''' reads its PreviousAssessmentID column.
    ''' </summary>
    Public Function GetPreviousAssessments(ByVal intAssessmentID As Integer) As DataTable
        Dim myDT As DataTable = Nothing

        Try
            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "QAS_QRY_Assessment_PreviousList"
            myCMD.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
            myDT = DataFunctions.OpenDataTable(myCMD)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsQASSignOff GetPreviousAssessments", eErrorLevel.High, "", False, 0)
        End Try

        Return myDT
    End Function

    ''' <summary>
    ''' If the query throws, the error is logged at Medium level and 0 is returned, so the caller
    ''' sees no empty stock codes.
    ''' </summary>
    Private Function NumberOfEmptyStockCodes(ByVal assessmentID As Integer) As Integer
        Dim result As Integer = 0
        Try
            result = CInt(SystemGlobals.myDb.ExecuteScalar("QAS_QRY_Assessment_EmptyStockCodeCount", New With {.AssessmentID = assessmentID, .UserID = UserID}))
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsQASSignOff NumberOfEmptyStockCodes", eErrorLevel.Medium, "", False, 0)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns False without changing anything while any stock code is empty; otherwise returns the
    ''' result of Assessment.SignOffAssessment. An exception raised after that call leaves bSuccess
    ''' at the value already set.
    ''' </summary>
    Public Function SignOffAssessment(ByVal intAssessmentID As Integer, ByVal strComments As String) As Boolean
        Dim bSuccess As Boolean = False

        Try
            If NumberOfEmptyStockCodes(intAssessmentID) > 0 Then
                Return False
            End If

            ' The alerts are built from the header data as it stands before any status change, but
            ' they are sent only after the sign-off below.
            Dim preAlerts = PreGenerateApprovalSignOffAlerts(intAssessmentID, strComments)
            ' Readiness is read before the sign-off call and controls only the archiving of
            ' earlier versions; the sign-off itself runs either way.
            Dim checkAssessmentStatus As Boolean = Assessment.IsReadyForFinalSignOff(intAssessmentID)

            If checkAssessmentStatus Then
                Dim myCMD As SqlClient.SqlCommand = New SqlClient.SqlCommand
                myCMD.Connection = SystemGlobals.myDb.cnn
                myCMD.CommandType = CommandType.StoredProcedure
                myCMD.CommandText = "QAS_QRY_Assessment_PreviousList"
                myCMD.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
                Dim myDT As DataTable = DataFunctions.OpenDataTable(myCMD)

                ' For each earlier version, any checkout is terminated first, then its attachments
                ' are archived and its status is set to Archive.
                For Each myRow As DataRow In myDT.Rows
                    ' The raw column value is passed here, while the lock update below converts it
                    ' with CInt.
                    If Assessment.IsCheckedOut(myRow("PreviousAssessmentID")) Then
                        Assessment.UpdateRecordLock(CInt(myRow("PreviousAssessmentID")), clsAssessmentAdmin.eLockStatus.CheckOutTerminated)
                    End If

                    Dim myCMDa As SqlClient.SqlCommand = New SqlClient.SqlCommand
                    myCMDa.Connection = SystemGlobals.myDb.cnn
                    myCMDa.CommandType = CommandType.StoredProcedure
                    myCMDa.CommandText = "QAS_UP_Attachment_AssessmentArchive"
                    myCMDa.Parameters.AddWithValue("@AssessmentID", myRow("PreviousAssessmentID"))
                    myCMDa.ExecuteNonQuery()

                    Assessment.UpdateAssessmentStatus(CInt(myRow("PreviousAssessmentID")), clsAssessmentAdmin.eAssessmentStatus.Archive)
                Next
            End If

            ' bSuccess is set only from this call, so a failure in the archiving loop skips the
            ' sign-off and returns False.
            bSuccess = Assessment.SignOffAssessment(intAssessmentID, strComments)

            ' Under any other status after sign-off, the pre-built alerts are dropped unsent.
            If Assessment.GetAssessmentStatus(intAssessmentID) = clsAssessmentAdmin.eAssessmentStatus.Active Then
                For Each preAlert In preAlerts
                    preAlert.CreateAlert()
                Next
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsQASSignOff SignOffAssessment", eErrorLevel.High, "", False, 0)
        End Try

        Return bSuccess
    End Function

    ''' <summary>
    ''' The procedure returns a header table and a recipient table; with fewer than two tables, or
    ''' no rows in either, the list comes back empty. Otherwise there is one alert per recipient
    ''' row, and all of them share one subject and one body.
    ''' </summary>
    Private Function PreGenerateApprovalSignOffAlerts(ByVal assessmentId As Integer, ByVal comments As String) As List(Of clsActiveAlert)
        Dim alerts As New List(Of clsActiveAlert)
        Dim cmd As New SqlClient.SqlCommand
        cmd.Connection = SystemGlobals.myDb.cnn
        cmd.CommandType = CommandType.StoredProcedure
        cmd.CommandText = "QAS_QRY_Assessment_SignOffApprovedAlert"
        cmd.Parameters.AddWithValue("@AssessmentID", assessmentId)
        Dim ds As DataSet = DataFunctions.OpenDataSet(cmd, False)
        If ds.Tables.Count >= 2 Then
            Dim dtHead As DataTable = ds.Tables(0)
            Dim dtUsers As DataTable = ds.Tables(1)
            If dtHead.Rows.Count > 0 And dtUsers.Rows.Count > 0 Then
                Dim h As DataRow = dtHead.Rows(0)
                ' For example, AssessmentName "Pump" and Version 3 give "New QAS Master alert:
                ' Pump v3".
                Dim subject As String = "New QAS Master alert: " & h("AssessmentName").ToString() & " v" & h("Version").ToString()
                ' A subject longer than 255 characters is cut to its first 254 characters.
                If subject.Length > 255 Then
                    subject = subject.Substring(0, 254)
                End If
                ' The body is built once, before the loop, so every recipient gets identical text.
                Dim body As String = GenerateApprovalSignOffEmailBody(assessmentId, h, comments)
                For Each u As DataRow In dtUsers.Rows
                    Dim alert As New clsActiveAlert
                    alert.SendTo = u("EMail")
                    alert.Subject = subject
                    alert.Message = body
                    alerts.Add(alert)
                Next
            End If
        End If

        Return alerts
    End Function

    ''' <summary>
    ''' Builds six header lines and a blank line, then "Changes since last version:" followed by one
    ''' line per changed attribute, or "None" when there are no changes.
    ''' </summary>
    Private Function GenerateApprovalSignOffEmailBody(ByVal assessmentID As Integer, ByVal headerResultSet As DataRow, ByVal comments As String) As String
        Dim sbMessage As New System.Text.StringBuilder
        With sbMessage
            .AppendLine("The following assessment has been signed-off:")
            .AppendLine("Assessment    : " & headerResultSet("AssessmentName"))
            .AppendLine("Version       : " & headerResultSet("Version"))
            ' The stock code is upper-cased only for display.
            .AppendLine("SKU           : " & UCase(headerResultSet("StockCode")))
            .AppendLine("Description   : " & headerResultSet("Description"))
            .AppendLine("Signed-off by : " & UserFullName)
            .AppendLine("Comments      : " & comments)
        End With
        Dim sbRecentChanges As New System.Text.StringBuilder
        ' When the header has no previous assessment, no comparison is run and the changes section
        ' reads "None".
        Dim prevAssessmentId As Object = headerResultSet("PreviousAssessmentId")
        If Not SystemGlobals.IsNull(prevAssessmentId) Then
            Dim versionChanges As DataTable = Me.GetVersionChanges(assessmentID, CInt(prevAssessmentId))
            ' GetVersionChanges returns Nothing on failure; the If substitutes an empty table, so
            ' a failed comparison also yields "None".
            For Each r As DataRow In If(versionChanges, New DataTable).Rows
                ' Only the Attribute column is used here; the previous and current values are not
                ' included in the email.
                sbRecentChanges.AppendLine(SystemGlobals.ConvString(r("Attribute")))
            Next
        End If
        If sbRecentChanges.Length = 0 Then sbRecentChanges.AppendLine("None")
        sbMessage.AppendLine()
        sbMessage.AppendLine("Changes since last version:")
        sbMessage.Append(sbRecentChanges)

        Return sbMessage.ToString()
    End Function

    ''' <summary>
    ''' Returns True as soon as Assessment.RejectSignOff succeeds. An exception while building or
    ''' sending the alert is logged, and True is still returned.
    ''' </summary>
    Public Function RejectSignOff(ByVal intAssessmentID As Integer, ByVal strComments As String) As Boolean
        Dim bReturn As Boolean = False

        Try
            If Assessment.RejectSignOff(intAssessmentID, strComments) Then
                bReturn = True

                ' Same override convention as the pending list: "0" selects the default rejection
                ' alert procedure.
                Dim mySQL As String = myConfig.GetSetting(clsConfig.eOptionID.QASSignOffRejectAlertCommand)
                If mySQL = "0" Then mySQL = "QAS_QRY_Assessment_SignOffRejectAlert"

                Dim myCMD As New SqlClient.SqlCommand
                myCMD.Connection = SystemGlobals.myDb.cnn
                myCMD.CommandType = CommandType.StoredProcedure
                myCMD.CommandText = CStr(mySQL)
                myCMD.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
                myCMD.Parameters.AddWithValue("@UserID", UserID)

                ' Table 0 holds the assessment header and table 1 holds the users to notify.
                Dim myDS As DataSet = DataFunctions.OpenDataSet(myCMD, False)
                If myDS.Tables.Count >= 2 Then
                    Dim myHDRs As DataTable = myDS.Tables(0)
                    Dim myUSRs As DataTable = myDS.Tables(1)

                    If myHDRs.Rows.Count > 0 And myUSRs.Rows.Count > 0 Then
                        Dim myHDR As DataRow = myHDRs.Rows(0)
                        Dim strSubject As String = "Sign off Rejection alert: " & myHDR("AssessmentName").ToString & " v" & myHDR("Version").ToString
                        ' Same 255-character rule as the approval subject: a longer subject keeps
                        ' its first 254 characters.
                        If strSubject.Length > 255 Then strSubject = strSubject.Substring(0, 254)

                        Dim sbMessage As New System.Text.StringBuilder
                        With sbMessage
                            .AppendLine("The following assessment has been rejected for sign-off:")
                            .AppendLine("Assessment    : " & myHDR("AssessmentName"))
                            .AppendLine("Version       : " & myHDR("Version"))
                            .AppendLine("SKU           : " & UCase(myHDR("StockCode")))
                            .AppendLine("Description   : " & myHDR("Description"))
                            .AppendLine("Rejected by   : " & UserFullName)
                            .AppendLine("Reason        : " & strComments)
                        End With

                        Dim myAlert As New clsActiveAlert
                        ' Unlike sign-off, a single alert is created and its recipients are
                        ' formatted from the whole user table.
                        myAlert.FormatSendTo(myUSRs)
                        myAlert.Subject = strSubject
                        myAlert.Message = sbMessage.ToString
                        ' Created straight away, with no check on the resulting assessment status.
                        myAlert.CreateAlert()
                    End If
                End If

            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsQASSignOff RejectSignOff", eErrorLevel.High, "", False, 0)
        End Try

        Return bReturn
    End Function

    ''' <summary>
    ''' The procedure returns three tables: version header rows, guidance rows and attachment rows.
    ''' Each link that is not a full match becomes one row holding its attribute, previous and
    ''' current text, and the after-sign-off flag. Any exception is logged and Nothing is returned.
    ''' </summary>
    Public Function GetVersionChanges(ByVal intAssessmentID As Integer, ByVal intPrevAssessmentID As Integer) As DataTable
        Try
            Using myCMD As New SqlClient.SqlCommand("QAS_QRY_Assessment_VersionChangeList", SystemGlobals.myDb.cnn) With {.CommandType = CommandType.StoredProcedure}
                myCMD.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
                myCMD.Parameters.AddWithValue("@PreviousAssessmentID", intPrevAssessmentID)
                Dim myDS As DataSet = DataFunctions.OpenDataSet(myCMD, False)
                ' The constructor reads only table 0 for the two assessment IDs and the last
                ' rejection date.
                Dim linkList As New link_list(myDS.Tables(0))
                Dim dtChanges As DataTable

                ' Guidance rows are imported first because they create the links; an attachment
                ' row whose LinkID has no link throws, and the whole call returns Nothing.
                For Each guidanceRow As DataRow In myDS.Tables(1).Rows
                    linkList.ImportGuidanceRow(guidanceRow, intAssessmentID, intPrevAssessmentID)
                Next
                For Each attachmentRow As DataRow In myDS.Tables(2).Rows
                    linkList.ImportAttachmentRow(attachmentRow, intAssessmentID, intPrevAssessmentID)
                Next
                ' This must run before IsMatch is read; without it guidanceMatches stays False and
                ' every link would be reported as changed.
                linkList.MarkMatches()

                dtChanges = New DataTable
                dtChanges.Columns.Add("Attribute", GetType(String))
                dtChanges.Columns.Add("PreviousVersion", GetType(String))
                dtChanges.Columns.Add("CurrentVersion", GetType(String))
                dtChanges.Columns.Add("IsUpdatedAfterSignOff", GetType(Boolean))

                ' Links come back in key order (SortKey, then Attribute, then LinkID), which sets
                ' the row order of the result.
                For Each l As link In linkList.links
                    If Not l.IsMatch Then
                        l.AddDataRow(dtChanges)
                    End If
                Next
                ' Marks the added rows as unchanged, so the table has no pending Added state.
                dtChanges.AcceptChanges()
                Return dtChanges
            End Using
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsQASSignOff GetVersionChanges", eErrorLevel.High, "", False, 0)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Collects the version header values and the links, kept in a SortedList under a composite
    ''' sort key.
    ''' </summary>
    Private Class link_list
        ''' <summary>
        ''' Only rows labelled "Previous" or "Current" are used; other labels are ignored, and if a
        ''' label repeats, the last row wins.
        ''' </summary>
        Public Sub New(ByVal dt As DataTable)
            For Each dw As DataRow In dt.Rows
                Dim assessmentVersion As String = SystemGlobals.ConvString(dw("AssessmentVersion"))
                Select Case assessmentVersion
                    Case "Previous"
                        PreviousAssessmentID = SystemGlobals.NullToZero(dw("AssessmentID"))
                        PreviousUpdated = SystemGlobals.NullToNothing(dw("Updated"))
                    Case "Current"
                        AssessmentID = SystemGlobals.NullToZero(dw("AssessmentID"))
                        Updated = SystemGlobals.NullToNothing(dw("Updated"))
                        LastRejectionDate = SystemGlobals.NullToNothing(dw("LastRejectionDate"))
                End Select
            Next
        End Sub

        ''' <summary>
        ''' True only when the date is strictly later than LastRejectionDate. With no rejection date
        ''' it is always False; for example, a rejection on the 1st and an update on the 2nd give
        ''' True.
        ''' </summary>
        Private Function IsDateAfterSignOff(ByVal dtm As Date) As Boolean
            If LastRejectionDate.HasValue Then
                Return dtm > LastRejectionDate.Value
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' A row belongs to the previous version when its AssessmentID equals previousAssessmentID,
        ''' and to the current version otherwise. It is stored under its AttachmentID, and
        ''' SortedList.Add throws if that ID is already on the same side.
        ''' </summary>
        Public Function ImportAttachmentRow(ByVal dr As DataRow, ByVal assessmentID As Integer, ByVal previousAssessmentID As Integer) As clsQASSignOff.link
            Dim linkID As String = SystemGlobals.ConvString(dr("LinkID"))
            Dim rowAssId As Integer = CInt(SystemGlobals.NullToZero(dr("AssessmentID")))
            ' The Updated column is converted to Date implicitly, so the row must carry a value
            ' here.
            Dim updatedDate As Date = dr("Updated")
            Dim isUpdatedAfterSignOff = Me.IsDateAfterSignOff(updatedDate)
            Dim attachment As New attachment_content With _
                {.AttachmentID = dr("AttachmentID"), _
                 .AttachmentTitle = SystemGlobals.ConvString(dr("AttachmentTitle")), _
                 .AttachmentFileName = SystemGlobals.ConvString(dr("AttachmentFileName")), _
                 .AttachmentHash = SystemGlobals.ConvString(dr("AttachmentHash")), _
                 .AttachmentURL = SystemGlobals.ConvString(dr("AttachmentURL")), _
                 .Updated = updatedDate}
            Dim isPrevious As Boolean = rowAssId = previousAssessmentID
            ' Searches a fresh copy of the links for the LinkID; attachments can only attach to
            ' links that guidance rows already created.
            Dim foundLink As link = links.Where(Function(x) linkID = x.LinkID).FirstOrDefault()
            If foundLink Is Nothing Then
                Throw New Exception("Attachment does not have an atribute to link to.")
            End If
            ' The flag is only ever raised, so one late row marks the whole link as updated after
            ' sign-off.
            If isUpdatedAfterSignOff Then
                foundLink.IsUpdatedAfterSignOff = True
            End If

            If isPrevious Then
                foundLink.previous_attachment_contents.Add(attachment.AttachmentID, attachment)
            Else
                foundLink.attachment_contents.Add(attachment.AttachmentID, attachment)
            End If
            Return foundLink
        End Function

        ''' <summary>
        ''' Finds or creates the link for this LinkID, then stores the guidance as the previous or
        ''' current content according to the row's AssessmentID.
        ''' </summary>
        Public Function ImportGuidanceRow(ByVal dr As DataRow, ByVal assessmentID As Integer, ByVal previousAssessmentID As Integer)
            Dim linkID As String = SystemGlobals.ConvString(dr("LinkID"))
            Dim rowAssId As Integer = CInt(SystemGlobals.NullToZero(dr("AssessmentID")))
            Dim updatedDate As Date = dr("Updated")
            Dim isUpdatedAfterSignOff = Me.IsDateAfterSignOff(updatedDate)
            Dim guidance As New guidance_content With _
                {.Attribute = dr("Attribute"), _
                 .Value = SystemGlobals.ConvString(dr("Value")), _
                 .Updated = CDate(SystemGlobals.NullToNothing(dr("Updated")))}
            Dim isPrevious As Boolean = rowAssId = previousAssessmentID

            Dim foundLink As link = links.Where(Function(x) linkID = x.LinkID).FirstOrDefault()
            If foundLink Is Nothing Then
                ' A new link records the IDs passed in, not the ones read from the header table.
                foundLink = New link With {.LinkID = linkID, .PreviousAssessmentID = previousAssessmentID, .AssessmentID = assessmentID}
                Dim key = dr("SortKey") & guidance.Attribute & linkID 'Any text to make <Attribute> follow <SortKey>
                _links.Add(key, foundLink)
            End If
            If isUpdatedAfterSignOff Then
                foundLink.IsUpdatedAfterSignOff = True
            End If
            If isPrevious Then
                ' A later guidance row for the same link and side replaces the earlier one.
                foundLink.previous_guidance_contents = guidance
            Else
                foundLink.guidance_contents = guidance
            End If
            Return foundLink
        End Function

        ''' <summary>
        ''' Delegates to each link; the matching state lives on the links themselves.
        ''' </summary>
        Public Sub MarkMatches()
            Dim nonMatches As New List(Of clsQASSignOff.link)
            For Each l In Me.links
                l.MarkMatches()
            Next
        End Sub

        ''' <summary>
        ''' Each call returns a new list in key order, so changes to the list do not affect _links,
        ''' although the link objects are shared.
        ''' </summary>
        Public ReadOnly Property links As List(Of link)
            Get
                Return _links.Values.ToList()
            End Get
        End Property

        ''' <summary>
        ''' The header values are set by the constructor; only LastRejectionDate is read inside this
        ''' class, by IsDateAfterSignOff.
        ''' </summary>
        Private _PreviousAssessmentID As Integer
        Public Property PreviousAssessmentID As Integer
            Get
                Return _PreviousAssessmentID
            End Get
            Set(value As Integer)
                _PreviousAssessmentID = value
            End Set
        End Property
        Private _AssessmentID As Integer
        Public Property AssessmentID As Integer
            Get
                Return _AssessmentID
            End Get
            Set(value As Integer)
                _AssessmentID = value
            End Set
        End Property
        Private _PreviousUpdated As Date
        Public Property PreviousUpdated As Date
            Get
                Return _PreviousUpdated
            End Get
            Set(value As Date)
                _PreviousUpdated = value
            End Set
        End Property
        Private _Updated As Date
        Public Property Updated As Date
            Get
                Return _Updated
            End Get
            Set(value As Date)
                _Updated = value
            End Set
        End Property
        ''' <summary>
        ''' Null when the Current header row has no rejection date, in which case no row counts as
        ''' updated after sign-off.
        ''' </summary>
        Private _LastRejectionDate As Nullable(Of Date)
        Public Property LastRejectionDate As Nullable(Of Date)
            Get
                Return _LastRejectionDate
            End Get
            Set(value As Nullable(Of Date))
                _LastRejectionDate = value
            End Set
        End Property
        ''' <summary>
        ''' Keyed by SortKey, Attribute and LinkID concatenated, so Add throws on a duplicate
        ''' composite key.
        ''' </summary>
        Private _links As New SortedList(Of String, link)
    End Class

    ''' <summary>
    ''' Holds one linked attribute's guidance and attachments for both versions, and decides whether
    ''' they differ.
    ''' </summary>
    Private Class link
        Public Property LinkID As String
        Public Property AssessmentID As Integer
        Public Property PreviousAssessmentID As Integer
        ''' <summary>
        ''' Attachments count as matching when the change summary is Nothing or empty.
        ''' </summary>
        Private ReadOnly Property attachmentsMatch As Boolean
            Get
                Return String.IsNullOrEmpty(attachmentMatchText)
            End Get
        End Property
        Private Property attachmentMatchText As String
            Get
                Return _attachmentMatchText
            End Get
            Set(value As String)
                _attachmentMatchText = value
            End Set
        End Property
        Private _attachmentMatchText As String
        ''' <summary>
        ''' Both attachment lists are keyed by AttachmentID, which is how added, removed and
        ''' modified attachments are paired.
        ''' </summary>
        Public Property attachment_contents As New SortedList(Of Integer, attachment_content)
        Public Property previous_attachment_contents As New SortedList(Of Integer, attachment_content)
        ''' <summary>
        ''' Set only by MarkMatches and False by default.
        ''' </summary>
        Private Property guidanceMatches As Boolean
        Public Property guidance_contents As clsQASSignOff.guidance_content
        Public Property previous_guidance_contents As clsQASSignOff.guidance_content

        ''' <summary>
        ''' A link is unchanged only when both its guidance and its attachments match.
        ''' </summary>
        Public ReadOnly Property IsMatch As Boolean
            Get
                Return guidanceMatches And attachmentsMatch
            End Get
        End Property

        Public Property IsUpdatedAfterSignOff As Boolean

        ''' <summary>
        ''' When there is no current guidance, guidanceMatches stays False, so a link holding only
        ''' previous guidance is always reported.
        ''' </summary>
        Public Sub MarkMatches()
            If Not guidance_contents Is Nothing Then
                ' Match returns "match" when attribute and value are equal, or when there is no
                ' previous guidance and the current value is empty.
                If guidance_contents.Match(previous_guidance_contents) = "match" Then
                    guidanceMatches = True
                End If
            End If
            attachmentMatchText = AttachmentChanges()
        End Sub
        ''' <summary>
        ''' Summarises attachment differences as text joined with a comma, for example "2
        ''' attachments added,1 attachment modified"; an empty result means no difference.
        ''' </summary>
        Public Function AttachmentChanges() As String
            Dim results As New List(Of String)
            Dim myAttachment_contents As New SortedList(Of Integer, attachment_content)
            ' Falls back to an empty list when either collection is Nothing, so the counts below
            ' never dereference Nothing.
            If Not Me.attachment_contents Is Nothing Then
                myAttachment_contents = attachment_contents
            End If
            Dim myPrevious_attachment_contents As New SortedList(Of Integer, attachment_content)
            If Not Me.previous_attachment_contents Is Nothing Then
                myPrevious_attachment_contents = previous_attachment_contents
            End If
            ' Added and removed count the AttachmentIDs found in only one of the two lists. For
            ' example, 3 current and 1 previous attachment sharing one ID report "2
            ' attachments added" and nothing removed.
            Dim added As Integer = myAttachment_contents.Keys.Where(Function(k) Not myPrevious_attachment_contents.ContainsKey(k)).Count()
            Dim removed As Integer = myPrevious_attachment_contents.Keys.Where(Function(k) Not myAttachment_contents.ContainsKey(k)).Count()
            If added > 1 Then
                results.Add(added & " attachments added")
            ElseIf added = 1 Then
                results.Add("1 attachment added")
            End If
            If removed > 1 Then
                results.Add(removed & " attachments removed")
            ElseIf removed = 1 Then
                results.Add("1 attachment removed")
            End If
            Dim updated As Integer = 0
            ' Every current and previous pair is compared, but Match returns "updated" only for
            ' equal IDs, so each shared ID adds at most one. For example, ID 5 on both sides with
            ' a different hash gives "1 attachment modified".
            For Each new_ac As KeyValuePair(Of Integer, attachment_content) In myAttachment_contents
                For Each old_ac As KeyValuePair(Of Integer, attachment_content) In myPrevious_attachment_contents
                    If new_ac.Value.Match(old_ac.Value) = "updated" Then
                        updated += 1
                    End If
                Next
            Next
            If updated > 1 Then
                results.Add(updated & " attachments modified")
            ElseIf updated = 1 Then
                results.Add("1 attachment modified")
            End If
            Return LocalizationFunctions.ToCSV(results, ",")
        End Function
        ''' <summary>
        ''' Uses the current guidance's attribute, falling back to the previous guidance's and then
        ''' to an empty string. CurrentVersion is the current value plus the attachment summary, and
        ''' PreviousVersion is the previous value plus a count of previous attachments.
        ''' </summary>
        Public Function AddDataRow(ByVal dt As DataTable) As DataRow
            Dim attribute As String
            If guidance_contents Is Nothing AndAlso previous_guidance_contents Is Nothing Then
                attribute = ""
            ElseIf guidance_contents Is Nothing Then
                attribute = previous_guidance_contents.Attribute
            Else
                attribute = guidance_contents.Attribute
            End If
            Dim value As String = If(guidance_contents Is Nothing, "", guidance_contents.Value)
            Dim previous_value As String = If(previous_guidance_contents Is Nothing, "", previous_guidance_contents.Value)
            ' The summary is recomputed here instead of reading attachmentMatchText.
            Dim changes = AttachmentChanges()
            If changes.Length > 0 Then
                If value.Length > 0 Then
                    ' For example, value "Blue" with one new attachment gives "Blue (1 attachment
                    ' added)"; with no value, the summary alone is used.
                    value = value & " (" & changes & ")"
                Else
                    value = changes
                End If
            End If
            Dim attachments As New SortedList(Of Integer, attachment_content)
            If Not Me.previous_attachment_contents Is Nothing Then
                attachments = Me.previous_attachment_contents
            End If

            If attachments.Count > 0 Then
                ' For example, previous value "Red" with 2 previous attachments gives "Red (2
                ' attachments)", and one attachment gives the singular form.
                Dim attachmentDescription As String = attachments.Count & " attachment" & If(attachments.Count = 1, "", "s")
                If previous_value.Length > 0 Then
                    previous_value = previous_value & " (" & attachmentDescription & ")"
                Else
                    previous_value = attachmentDescription
                End If
            End If

            Dim dw As DataRow = dt.NewRow()
            dw("Attribute") = attribute
            dw("PreviousVersion") = previous_value
            dw("CurrentVersion") = value
            dw("IsUpdatedAfterSignOff") = IsUpdatedAfterSignOff
            dt.Rows.Add(dw)
            Return dw
        End Function
    End Class

    Private Class guidance_content
        Public Property Attribute As String
        Public Property Value As String
        Public Property Updated As Date
        ''' <summary>
        ''' With no previous guidance, returns "match" only when this value is empty. Equal
        ''' attribute and value return "match", an equal attribute with a different value returns
        ''' "updated", and anything else returns an empty string.
        ''' </summary>
        Public Function Match(ByVal g As clsQASSignOff.guidance_content) As String
            If g Is Nothing Then
                If Not String.IsNullOrEmpty(Value) Then
                    Return ""
                Else
                    Return "match"
                End If
            End If
            Dim attributeMatch As Boolean = Me.Attribute = g.Attribute
            Dim valueMatch As Boolean = Me.Value = g.Value
            If attributeMatch And valueMatch Then
                Return "match"
            ElseIf attributeMatch Then
                Return "updated"
            Else
                Return ""
            End If
        End Function
    End Class

    Private Class attachment_content
        Public Property AttachmentID As Integer
        Public Property AttachmentTitle As String
        Public Property AttachmentFileName As String
        Public Property AttachmentHash As String
        Public Property AttachmentURL As String
        Public Property Updated As Date
        ''' <summary>
        ''' Equal IDs with equal file name, hash, title and URL return "match", equal IDs otherwise
        ''' return "updated", and different IDs return an empty string; the Updated date is not
        ''' compared.
        ''' </summary>
        Public Function Match(ByVal a As attachment_content) As String
            Dim matchs As Boolean = AttachmentID = a.AttachmentID
            Dim contents As Boolean = AttachmentFileName = a.AttachmentFileName And _
                AttachmentHash = a.AttachmentHash And _
                AttachmentTitle = a.AttachmentTitle And _
                AttachmentURL = a.AttachmentURL
            If matchs And contents Then
                Return "match"
            ElseIf matchs Then
                Return "updated"
            Else
                Return ""
            End If
        End Function
    End Class
End Class

' Serves the quality-assessment administration screens for one user: it builds SQL Server
' stored-procedure commands and data tables for assessments, questions, guidance, specification
' headers, stock codes and suppliers, and it saves edits made to those tables back to the
' database. The user ID given to the constructor is sent with most calls. Through a lazily loaded
' user level, it also decides which procedures the summary and class lists use. The assessment and
' question IDs held on the instance stand in whenever an optional ID argument is left out. Image
' attachments use temporary IDs: rows are added in memory with IDs from AttachmentIDSeed upward,
' linked to their owner once the owner is saved, then written in one attachment save, while image
' lists read from the database are written to disk with thumbnails. Most methods log errors and
' return False, Nothing or a partly built command instead of throwing.
Imports System.IO
Imports System.Drawing
Imports System.Text
Imports RentaRio.Lanvalor.QC.Reporting

Public Class clsQASAdmin
   ''' <summary>
   ''' User whose ID is passed to nearly every procedure; it is fixed at construction, so one
   ''' instance serves one user.
   ''' </summary>
   Private UserID As Integer
   Private myConfig As New clsConfig
   ''' <summary>
   ''' Nullable so HasValue can mark whether the level has been loaded; once set it is reused for
   ''' the life of the instance, so an existing instance does not see a later change in the
   ''' database.
   ''' </summary>
   Private _UserLevel As Integer?
   Public ReadOnly Property UserLevel As Integer
      Get
         ' Loaded on first read only; GetClassCommand and GetAssessmentSummary both branch on this
         ' value.
         If Not _UserLevel.HasValue Then
            _UserLevel = (New clsUser).GetUserLevel(UserID)
         End If
         Return _UserLevel
      End Get
   End Property
   Private _UserFullName As String = Nothing
   Private ReadOnly Property UserFullName As String
      Get
         ' Nothing means not loaded yet; if the lookup itself returns Nothing, the next read
         ' queries again.
         If _UserFullName Is Nothing Then _UserFullName = (New clsUser).GetUserFullName(UserID)
         Return _UserFullName
      End Get
   End Property

   Sub New(ByVal pUserID As Integer)
      UserID = pUserID
      Dim _User As New clsUser
   End Sub

   ''' <summary>
   ''' Choice passed to GetAssessmentSourceCommand and CreateAssessment; within CreateAssessment
   ''' only CopyExisting changes the behaviour, by also copying attachments.
   ''' </summary>
   Enum eAssessmentSource
      CreateFromTemplate = 1
      CopyExisting = 2
      AddToExisting = 3
   End Enum

   ''' <summary>
   ''' Fallback assessment for the methods whose optional assessmentID is omitted; it stays 0 until
   ''' a caller sets AssessmentID.
   ''' </summary>
   Private CurrentAssessmentID As Integer
   Property AssessmentID() As Integer
      Get
         Return CurrentAssessmentID
      End Get
      Set(ByVal Value As Integer)
         CurrentAssessmentID = Value
      End Set
   End Property

   ''' <summary>
   ''' Fallback question for GetAssessmentQuestion and GetQuestionGuidance when no ID is passed; it
   ''' stays 0 until set.
   ''' </summary>
   Private CurrentAssessmentQuestionID As Integer
   Property AssessmentQuestionID() As Integer
      Get
         Return CurrentAssessmentQuestionID
      End Get
      Set(ByVal Value As Integer)
         CurrentAssessmentQuestionID = Value
      End Set
   End Property

   Function GetClassCommand(Optional ByVal businessGroup As String = Nothing) As SqlClient.SqlCommand
      Dim cmdReturn As New SqlClient.SqlCommand
      Try
         If UserLevel = eUserLevel.QAS_External Then
            With cmdReturn
               .Connection = myDb.cnn
               .CommandType = CommandType.StoredProcedure
               .CommandText = "QAS_QRY_StockCodeSubGroup_SupplierCombo"
               .Parameters.AddWithValue("@UserID", UserID)
               If Not String.IsNullOrEmpty(businessGroup) Then
                  .Parameters.AddWithValue("@BusinessGroup", businessGroup)
               End If
            End With
         Else
            cmdReturn = (New clsDataLookup(UserID)).GetStockCodeSubGroupCommand(businessGroup)
         End If
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetClassCommand_Supplier", eErrorLevel.Medium, "", False)
      End Try
      Return cmdReturn
   End Function

   ''' <summary>
   ''' Returns the dashboard list of assessments for this user, optionally narrowed by class,
   ''' business group, a report filter or one assessment; on any error it logs and returns Nothing.
   ''' </summary>
   Function GetAssessmentSummary(Optional ByVal pStockCodeSubGroup As String = Nothing, Optional ByVal businessGroup As String = Nothing, Optional content As clsReportFilterContent = Nothing, Optional assessmentID As Integer? = Nothing) As DataTable
      Dim dataTable As DataTable = Nothing

      Try
         Dim cmdAssessment As New SqlClient.SqlCommand
         With cmdAssessment
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure

            Dim commandText As String
            ' The procedure name comes from a per-level setting, and a value of "0" means no
            ' override, so the built-in procedure for that level is used; for example, an external
            ' user with the setting at "0" runs QAS_QRY_Assessment_AdminList_Supplier.
            If UserLevel = eUserLevel.QAS_External Then
               commandText = CType(myConfig.GetSetting(clsConfig.eOptionID.QASDashboardSupplierCommand), String)
               If commandText = "0" Then
                  commandText = "QAS_QRY_Assessment_AdminList_Supplier"
               End If
            ElseIf UserLevel = eUserLevel.QAS_Customer Then
               commandText = CType(myConfig.GetSetting(clsConfig.eOptionID.QASDashboardCustomerCommand), String)
               If commandText = "0" Then
                  commandText = "QAS_QRY_Assessment_AdminList_Customer"
               End If
            Else
               commandText = CType(myConfig.GetSetting(clsConfig.eOptionID.QASDashboardCommand), String)
               If commandText = "0" Then
                  commandText = "QAS_QRY_Assessment_AdminList"
               End If
            End If
            .CommandText = commandText

            ' Asks the server for the procedure's parameter list, so an overriding procedure may
            ' declare any subset of the parameters filled below; parameters it does not declare
            ' are simply not set.
            SqlClient.SqlCommandBuilder.DeriveParameters(cmdAssessment)

            ' A filter is applied only when content says one is set and the chosen procedure
            ' declares @IsFilterApplied; a procedure without that parameter never gets a filter,
            ' even if content carries one.
            Dim filterApplied As Boolean = (content IsNot Nothing AndAlso content.IsFilterApplied AndAlso cmdAssessment.Parameters.Contains("@IsFilterApplied"))
            If filterApplied Then
               ' Runs before the query executes, for this user and the filter type taken from
               ' content's filter spec, so the filter is in place when the procedure reads it.
               Dim myFilter As New clsReportFilter(UserID, content.FilterSpec.ReturnFilterType)
               myFilter.ApplyFilter(content)
            End If

            ' Only input parameters are filled, matched by exact name; any other derived
            ' parameters keep what derivation gave them, and nullable arguments left as Nothing
            ' are passed as Nothing.
            For intCount As Integer = 0 To .Parameters.Count - 1
               If .Parameters(intCount).Direction = ParameterDirection.Input Then
                  Select Case .Parameters(intCount).ParameterName
                     Case "@UserID"
                        .Parameters(intCount).Value = UserID
                     Case "@StockCodeSubGroup"
                        .Parameters(intCount).Value = pStockCodeSubGroup
                     Case "@BusinessGroup"
                        .Parameters(intCount).Value = businessGroup
                     Case "@IsFilterApplied"
                        .Parameters(intCount).Value = filterApplied
                     Case "@AssessmentID"
                        .Parameters(intCount).Value = assessmentID
                  End Select
               End If
            Next
            dataTable = OpenDataTable(cmdAssessment)
         End With
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetAssessmentSummary", eErrorLevel.High)
      End Try
      Return dataTable
   End Function

   Function GetAssessmentSourceCommand(ByVal pSource As eAssessmentSource, Optional ByVal StockCodeID As Integer = 0) As SqlClient.SqlCommand
      Dim cmdSource As New SqlClient.SqlCommand
      Try
         With cmdSource
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure

            Select Case pSource
               Case eAssessmentSource.CreateFromTemplate
                  .CommandText = "QAS_QRY_Assessment_TemplateCombo"
               Case eAssessmentSource.CopyExisting
                  .CommandText = "QAS_QRY_Assessment_CopyCombo"
                  .Parameters.AddWithValue("@UserID", UserID)
               Case eAssessmentSource.AddToExisting
                  .CommandText = "QAS_QRY_Assessment_AddToCombo"
                  .Parameters.AddWithValue("@UserID", UserID)
            End Select
            .Parameters.AddWithValue("@StockCodeID", StockCodeID)
         End With
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetAssessmentSourceCommand", eErrorLevel.Medium)
      End Try
      Return cmdSource
   End Function

   Function CreateAssessment(ByVal pStockCodeID As Integer, ByVal pSource As eAssessmentSource, _
      ByVal pSourceAssessmentID As Integer, Optional ByVal pCustomerID As Integer? = Nothing) As Boolean
      Dim blnReturn As Boolean = False
      Try
         Dim intNewAssessmentID As Integer = 0
         ' Arguments go to the helper as an anonymous object whose property names match the
         ' procedure's parameters; NewAssessmentID starts at 0 and is read back after the call, so
         ' it stays 0 unless the call writes the new ID into it.
         Dim args = New With {.UserID = UserID, .StockCodeID = pStockCodeID, .SourceAssessmentID = pSourceAssessmentID, .CustomerID = pCustomerID, .AssessmentCreationSourceID = clsAssessmentAdmin.eAssessmentCreationSourceID.QASScreen, .NewAssessmentID = 0}
         myDb.ExecuteNonQuery("QAS_APP_Assessment_Create", args)

         intNewAssessmentID = args.NewAssessmentID
         ' An ID of 0 or below counts as failure and returns False without copying attachments or
         ' checking anything out.
         If intNewAssessmentID > 0 Then
            Dim myAdmin As New clsAssessmentAdmin(UserID)
            If pSource = eAssessmentSource.CopyExisting Then
               'copy all attachments from the original assessment to the new assessment
               myAdmin.CopyAttachments(pSourceAssessmentID, intNewAssessmentID)
            End If
            ' Set before the checkout step, so an error during checkout is logged but the method
            ' still returns True, because the assessment already exists.
            blnReturn = True

            ' Checking out the new assessment leaves it locked for this user to edit; the step is
            ' skipped if it is already checked out.
            If Not myAdmin.IsCheckedOut(intNewAssessmentID) Then myAdmin.CheckOutAssessment(intNewAssessmentID)
         End If
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin CreateAssessment", eErrorLevel.High)
      End Try
      Return blnReturn
   End Function

   ''' <summary>
   ''' Copies the original as a new version with the caller's version number, marks the copy as a
   ''' temporary specification with a validity window, a supplier and an optional rationale, and
   ''' checks it out to this user. Unlike CreateNewVersion, attachments are not copied here. The
   ''' result is True only when the copy returns a positive ID.
   ''' </summary>
   Function CreateTempSpec(ByVal intOriginalAssessmentID As Integer, ByVal strNewVersion As String, ByVal dteFrom As Date, ByVal dteTo As Date, ByVal intSupplierID As Integer, Optional ByVal rationale As String = Nothing) As Boolean
      Try
         Dim intNewAssessmentID As Integer = 0
         intNewAssessmentID = CType(myDb.ExecuteScalar("APP_Assessment_Copy", _
            New With {.AssessmentID = intOriginalAssessmentID, .UserID = UserID, .NewVersion = True, .VersionNo = strNewVersion, _
            .AssessmentCreationSourceID = clsAssessmentAdmin.eAssessmentCreationSourceID.QASScreen}), Integer)
         If intNewAssessmentID > 0 Then
            ' Runs only after a positive copy ID, so the validity dates and supplier always land
            ' on the new copy and never on the original.
            myDb.ExecuteNonQuery("QAS_UP_Assessment_TempSpec", New With {.AssessmentID = intNewAssessmentID, .ValidFrom = dteFrom, .ValidTo = dteTo, .SupplierID = intSupplierID, .UserID = UserID, .RationaleForExistence = rationale})

            Dim myAdmin As New clsAssessmentAdmin(UserID)
            myAdmin.CheckOutAssessment(intNewAssessmentID)

            Return True
         End If
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin CreateTempSpec", eErrorLevel.High)
      End Try
      Return False
   End Function


   ''' <summary>
   ''' Overload for callers that do not need the new ID, which is discarded.
   ''' </summary>
   Function CreateNewVersion(ByVal intOriginalAssessmentID As Integer) As Boolean
      Dim newAssessmentID As Integer = 0
      Return CreateNewVersion(intOriginalAssessmentID, newAssessmentID)
   End Function

   ''' <summary>
   ''' The version number is worked out by clsAssessmentAdmin before copying, and the copy is
   ''' flagged as a new version; on success the attachments follow it and the copy is checked out to
   ''' this user.
   ''' </summary>
   Function CreateNewVersion(ByVal intOriginalAssessmentID As Integer, ByRef newAssessmentID As Integer) As Boolean
      Dim blnReturn As Boolean = False
      Try
         Dim myAdmin As New clsAssessmentAdmin(UserID)
         Dim strNewVersion As String = myAdmin.GetNewVersionNo(intOriginalAssessmentID)
         Dim intNewAssessmentID As Integer = 0
         ' The copy procedure's scalar result is the new assessment's ID; 0 or less leaves the
         ' method returning False.
         intNewAssessmentID = CType(myDb.ExecuteScalar("APP_Assessment_Copy", _
            New With {.AssessmentID = intOriginalAssessmentID, .UserID = UserID, .NewVersion = True, .VersionNo = strNewVersion, _
            .AssessmentCreationSourceID = clsAssessmentAdmin.eAssessmentCreationSourceID.QASScreen}), Integer)
         If intNewAssessmentID > 0 Then
            'copy all attachments from the original assessment to the new assessment
            myAdmin.CopyAttachments(intOriginalAssessmentID, intNewAssessmentID)
            myAdmin.CheckOutAssessment(intNewAssessmentID)
            blnReturn = True
         End If
         ' Written even when the copy fails, so the caller sees 0 for no ID; if an exception
         ' occurs before this line, the ByRef value keeps whatever the caller passed in.
         newAssessmentID = intNewAssessmentID
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin CreateNewVersion", eErrorLevel.High)
      End Try
      Return blnReturn
   End Function

   ''' <summary>
   ''' Both parameters are looked up by name after derivation, so a procedure missing either one
   ''' raises an error, which is logged and turned into a Nothing result.
   ''' </summary>
   Function AuditTrail(ByVal assessmentID As Integer) As DataTable
      Try
         Dim _cmd As New SqlClient.SqlCommand
         With _cmd
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_QRY_Assessment_AuditTrail"
            DeriveParameters(_cmd)
            _cmd.Parameters("@AssessmentID").Value = assessmentID
            _cmd.Parameters("@UserID").Value = UserID
         End With
         Return OpenDataTable(_cmd)
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin IsReadyForFinalSignOff", eErrorLevel.Medium)
         Return Nothing
      End Try
   End Function
   ''' <summary>
   ''' Passes only when the guidance check returns no rows, each returned row naming a question
   ''' without guidance; for rows whose Question values are Q1 and Q2, the warning ends with "Q1,
   ''' Q2" and the result is False. strWarnings is written only on that failing path and is
   ''' otherwise left as the caller passed it.
   ''' </summary>
   Function ValidateSendForSignOff(ByVal intAssessmentID As Integer, ByRef strWarnings As String) As Boolean
      Dim blnReturn As Boolean = False
      Try
         Dim cmdCheck As New SqlClient.SqlCommand
         With cmdCheck
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_QRY_Assessment_ValidateGuidance"
            .Parameters.AddWithValue("@AssessmentID", intAssessmentID)
         End With

         Dim dtValid As DataTable = OpenDataTable(cmdCheck)
         If dtValid.Rows.Count > 0 Then
            Dim strList As String = Nothing
            For Each drValid As DataRow In dtValid.Rows
               ' The separator goes before every name except the first, which is added while
               ' strList is still unset.
               If Not IsNull(strList) Then strList &= ", "
               strList += drValid("Question")
            Next
            strWarnings = "Guidance has not been filled in for the following questions: " & strList
         Else
            blnReturn = True
         End If
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin ValidateSendForSignOff", eErrorLevel.Medium)
      End Try
      Return blnReturn
   End Function
   ''' <summary>
   ''' Requires that this user holds the checkout; otherwise nothing changes and the result is
   ''' False.
   ''' </summary>
   Function SendForSignOff(ByVal intAssessmentID As Integer) As Boolean
      Dim blnReturn As Boolean = False
      Try

         Dim myAdmin As New clsAssessmentAdmin(UserID)
         If myAdmin.IsCheckedOutByMe(intAssessmentID) Then
            ' The lock changes and the alert run only when the status moves to pending sign-off; a
            ' failed status update returns False.
            If myAdmin.UpdateAssessmentStatus(intAssessmentID, clsAssessmentAdmin.eAssessmentStatus.Pending_Sign_Off) Then

               'alert owner that the process is now waiting on him/her
               myAdmin.UpdateRecordLock(intAssessmentID, clsAssessmentAdmin.eLockStatus.CheckIn)
               ' The lock is checked in, taken again for this user, and then set to the
               ' SendForSignOff state; these three calls run in this order before the alert is
               ' built.
               myAdmin.CheckOutAssessment(intAssessmentID)
               myAdmin.UpdateRecordLock(intAssessmentID, clsAssessmentAdmin.eLockStatus.SendForSignOff)
               Dim cmdAlert As New SqlClient.SqlCommand
               With cmdAlert
                  .Connection = myDb.cnn
                  .CommandType = CommandType.StoredProcedure
                  .CommandText = "QAS_QRY_Assessment_SignOffAlert"
                  .Parameters.AddWithValue("@AssessmentID", intAssessmentID)
               End With
               ' The alert procedure returns two result sets, the assessment's details first and
               ' the recipients second; with fewer than two sets no alert is sent.
               Dim _ds As DataSet = OpenDataSet(cmdAlert, False)
               If _ds.Tables.Count >= 2 Then
                  Dim _dtAssessment As DataTable = _ds.Tables(0)
                  Dim _dtRecipients As DataTable = _ds.Tables(1)
                  ' The alert is skipped if either set is empty, but by then the status has
                  ' already changed, so the method still returns True.
                  If _dtAssessment.Rows.Count > 0 And _dtRecipients.Rows.Count > 0 Then
                     Dim _drAssessment As DataRow = _dtAssessment.Rows(0)

                     Dim _objStockCode = _drAssessment("StockCode")
                     ' A missing stock code shows as "No SKU Entered"; otherwise it is upper-cased
                     ' for the message.
                     If IsNull(_objStockCode) Then
                        _objStockCode = "No SKU Entered"
                     Else
                        _objStockCode = UCase(_objStockCode)
                     End If

                     Dim _subject As String = "Sign off alert: " & _drAssessment("AssessmentName").ToString & " v" & _drAssessment("Version").ToString
                     ' Keeps the subject under 255 characters: a 300-character subject is cut to
                     ' its first 254.
                     If _subject.Length > 255 Then _subject = _subject.Substring(0, 254)

                     Dim _sbMessage As New StringBuilder
                     With _sbMessage
                        .AppendLine("The following assessment is now ready for sign off:")
                        .AppendLine("Assessment    : " & _drAssessment("AssessmentName"))
                        .AppendLine("Version       : " & _drAssessment("Version"))
                        .AppendLine("SKU           : " & _objStockCode)
                        .AppendLine("Description   : " & _drAssessment("Description"))
                        .AppendLine("Class         : " & _drAssessment("StockCodeSubGroup"))
                        ' UserFullName is loaded on first use and cached, so repeated alerts from
                        ' one instance query the name once.
                        .AppendLine("Updated by    : " & UserFullName)
                     End With

                     Dim _newAlert As New clsActiveAlert
                     ' Recipients come straight from the second result set; clsActiveAlert turns
                     ' them into its send-to list before the alert is created.
                     _newAlert.FormatSendTo(_dtRecipients)
                     _newAlert.Subject = _subject
                     _newAlert.Message = _sbMessage.ToString
                     _newAlert.CreateAlert()
                  End If
               End If
               blnReturn = True
            End If
         End If
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin SendForSignOff", eErrorLevel.High)
      End Try
      Return blnReturn
   End Function

   ''' <summary>
   ''' The command is built inside the error handler but run after it, so errors from the query
   ''' itself reach the caller instead of being logged here.
   ''' </summary>
   Function GetAssessment(ByVal assessmentID As Integer) As DataTable
      Dim cmdAssessment As New SqlClient.SqlCommand
      Try
         With cmdAssessment
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QRY_Assessment_Select"
            .Parameters.AddWithValue("@AssessmentID", assessmentID)
         End With
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsTTAdmin GetAssessment", eErrorLevel.Medium)
      End Try
      Return OpenDataTable(cmdAssessment)
   End Function

   ''' <summary>
   ''' Assessment combo scoped to this user, returned without running it.
   ''' </summary>
   Function GetAssessmentCommand() As SqlClient.SqlCommand
      Dim cmdSource As New SqlClient.SqlCommand
      Try
         With cmdSource
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_QRY_Assessment_AdminComboUser"
            .Parameters.AddWithValue("@UserID", UserID)
         End With
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetAssessmentCommand", eErrorLevel.Medium)
      End Try
      Return cmdSource
   End Function

   Function GetQuestionGroups(Optional ByVal assessmentID As Integer? = Nothing) As DataTable
      Dim dtGroups As DataTable = Nothing
      Try
         Dim cmdGroups As New SqlClient.SqlCommand
         With cmdGroups
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_QRY_AssessmentQuestion_GroupList"
            ' If(assessmentID, Me.AssessmentID) uses the argument when given and the instance's
            ' AssessmentID otherwise; the other list methods below use the same fallback.
            .Parameters.AddWithValue("@AssessmentID", If(assessmentID, Me.AssessmentID))
         End With
         dtGroups = OpenDataTable(cmdGroups)
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetQuestionGroups", eErrorLevel.High)
      End Try
      Return dtGroups
   End Function

   Function GetQuestionSections(Optional ByVal assessmentID As Integer? = Nothing) As DataTable
      Dim dtSections As DataTable = Nothing
      Try
         Dim cmdSections As New SqlClient.SqlCommand
         With cmdSections
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_QRY_AssessmentQuestion_SectionList"
            ' Uses the same argument-or-instance fallback as GetQuestionGroups; on error it
            ' returns Nothing.
            .Parameters.AddWithValue("@AssessmentID", If(assessmentID, Me.AssessmentID))
         End With
         dtSections = OpenDataTable(cmdSections)
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetQuestionSections", eErrorLevel.High)
      End Try
      Return dtSections
   End Function

   ''' <summary>
   ''' Loads one header link by its own ID, scoped to this user, with no assessment fallback.
   ''' </summary>
   Function GetSpecificationHeaderLink(ByVal assessmentSpecHeaderID As Integer) As DataTable
      Dim dtHeaders As DataTable = Nothing
      Try
         Dim cmdHeaders As New SqlClient.SqlCommand
         With cmdHeaders
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_QRY_AssessmentSpecHeader_Select"
            .Parameters.AddWithValue("@UserID", UserID)
            .Parameters.AddWithValue("@AssessmentSpecHeaderID", assessmentSpecHeaderID)
         End With
         dtHeaders = OpenDataTable(cmdHeaders)
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetSpecificationHeaderLink", eErrorLevel.High)
      End Try
      Return dtHeaders
   End Function

   Function GetSpecificationHeader(Optional ByVal assessmentID As Integer? = Nothing) As DataTable
      Dim dtHeaders As DataTable = Nothing
      Try
         Dim cmdHeaders As New SqlClient.SqlCommand
         With cmdHeaders
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_QRY_AssessmentSpecHeader_AdminList"
            With .Parameters
               ' The argument-or-instance fallback applies to the assessment only; the user always
               ' comes from the instance.
               .AddWithValue("@AssessmentID", If(assessmentID, Me.AssessmentID))
               .AddWithValue("@UserID", UserID)
            End With
         End With
         dtHeaders = OpenDataTable(cmdHeaders)
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetSpecificationHeader", eErrorLevel.High)
      End Try
      Return dtHeaders
   End Function


   ''' <summary>
   ''' Attachment IDs at or above this value are temporary and belong to images added in memory that
   ''' are not saved yet. The save methods clear them so the database assigns real IDs, and
   ''' DeleteImage treats them as never stored.
   ''' </summary>
   Private Const AttachmentIDSeed As Integer = 1000000

   ''' <summary>
   ''' Loads the assessment's header attachments and, for each row that has content, writes the
   ''' image under pImageDir and records its paths. FilePath holds the thumbnail path when the image
   ''' is wider than pImageWidth and the full image otherwise, while FullSizeFilePath points at the
   ''' full image.
   ''' </summary>
   Function GetHeaderImageDataTable(ByVal pAssessmentID As Integer, ByVal pImageDir As String, ByVal pImageWidth As Integer) As DataTable
      Dim dtImages As DataTable = Nothing
      Try
         Dim cmdAttachment As New SqlClient.SqlCommand
         With cmdAttachment
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_QRY_Attachment_HeaderList"
            .Parameters.AddWithValue("@AssessmentID", pAssessmentID)
         End With
         dtImages = OpenDataTable(cmdAttachment)

         dtImages.Columns.Add("FilePath", GetType(String))
         dtImages.Columns.Add("FullSizeFilePath", GetType(String))
         For Each drImage As DataRow In dtImages.Rows
            If Not IsNull(drImage("Attachment")) Then
               ' The disk name combines a hash of the content, the attachment ID and the original
               ' name, so the same attachment maps to the same file on every load and an existing
               ' file is reused.
               Dim strFileName As String = GetUniqueNameFromAttachmentRow(drImage)
               Dim strImageFile As String = Nothing
               Dim result As Boolean = SaveImageToFile(drImage("Attachment"), pImageDir, strFileName, pImageWidth, strImageFile)
               If result Then
                  drImage("Attachment") = Nothing     'clear it out to save memory (as it's no longer needed - everything we need is in the FilePath)
                  drImage("FilePath") = strImageFile
                  ' Path.Combine is used here while SaveImageToFile joins with a backslash; both
                  ' resolve to the same file under pImageDir.
                  drImage("FullSizeFilePath") = Path.Combine(pImageDir, strFileName)
                  ' Clearing the content and accepting changes leaves the row Unchanged with no
                  ' content, so the save step later neither forces it to Modified nor uploads it
                  ' again.
                  drImage.AcceptChanges()    'must be done due to a redim in the data table's .rows property type
               End If
            End If
         Next
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetHeaderImageDataTable", eErrorLevel.High)
      End Try
      Return dtImages
   End Function

   Function SaveSpecificationHeader(ByVal dtHeader As DataTable, ByVal dtImages As DataTable) As Boolean
      Dim blnReturn As Boolean = False
      Try
         Dim cmdHeader As New SqlClient.SqlCommand
         With cmdHeader
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_SAVE_AssessmentSpecHeader"
            ' Derived once and reused for every row, with each row overwriting all of the input
            ' values before executing.
            SqlClient.SqlCommandBuilder.DeriveParameters(cmdHeader)
         End With

         For Each drHeader As DataRow In dtHeader.Rows
            ' Deleted and unchanged rows are skipped, so only added or modified headers reach the
            ' save and the image linking below.
            If drHeader.RowState = DataRowState.Deleted Or drHeader.RowState = DataRowState.Unchanged Then Continue For
            'run the save header record
            With cmdHeader
               For intCount As Integer = 0 To .Parameters.Count - 1
                  If .Parameters(intCount).Direction = ParameterDirection.Input Then
                     Select Case .Parameters(intCount).ParameterName
                        Case "@AssessmentID"
                           .Parameters(intCount).Value = AssessmentID
                        Case "@UserID"
                           .Parameters(intCount).Value = UserID
                        Case Else
                           ' For any parameter not named above, a missing column raises an error,
                           ' which ends the whole save with False.
                           Dim fld As String = .Parameters(intCount).ParameterName.Replace("@", "")
                           .Parameters(intCount).Value = drHeader(fld)
                     End Select
                  End If
               Next

               Dim intSpecificationHeaderID As Integer
               Select Case drHeader.RowState
                  Case DataRowState.Added, DataRowState.Modified
                     ' The procedure returns the saved header's ID; 0 or less jumps to
                     ' ExitFunction and returns False, leaving earlier rows saved and no images
                     ' saved.
                     intSpecificationHeaderID = CType(.ExecuteScalar, Integer)
                     If intSpecificationHeaderID <= 0 Then GoTo ExitFunction    'failed!
                     'update the SpecificationHeaderMulti table with the new MultiSelectID and MultiSelectText values from this edit
                     Dim clearMulti As New clsTempData(UserID)
                     ' The temp selection is cleared for every saved header and refilled only for
                     ' multi-select headers, so the multi save below always sees just this
                     ' header's values.
                     clearMulti.ClearTempSelected()
                     If NullToZero(drHeader("Spec_SourceID")) = eSpecificationSourceID.MultiSelectLookup Then
                        ' IDs are comma-separated and texts semicolon-separated, paired by
                        ' position: "4, 9" with "Red; Blue" gives (4, Red) and (9, Blue). Pairs
                        ' are added only when both counts match, and Val turns a non-numeric ID
                        ' into 0.
                        Dim arrIDs() As String = ConvString(drHeader("MultiSelectID")).Split(",")
                        Dim arrText() As String = ConvString(drHeader("MultiSelectText")).Split(";")
                        If arrIDs.Length > 0 And arrIDs.Length = arrText.Length Then
                           For intMulti As Integer = 0 To arrIDs.Length - 1
                              clearMulti.AddTempSelected(CType(Val(arrIDs(intMulti).Trim), Integer), arrText(intMulti).Trim)
                           Next
                        End If
                     End If
                     ' Runs for every added or modified header, once the temp selection is
                     ' prepared, with the saved header ID and this user.
                     Dim cmdMultiSelect As New SqlClient.SqlCommand
                     With cmdMultiSelect
                        .Connection = myDb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "QAS_SAVE_AssessmentSpecHeaderMulti"
                        .Parameters.AddWithValue("@AssessmentSpecHeaderID", intSpecificationHeaderID)
                        .Parameters.AddWithValue("@UserID", UserID)
                        .ExecuteNonQuery()
                     End With
                  Case Else
                     ' For rows reaching this branch the stored ID is used, and a missing or zero
                     ' ID skips image linking for the row.
                     intSpecificationHeaderID = CType(NullToZero(drHeader("AssessmentSpecHeaderID")), Integer)
                     If intSpecificationHeaderID <= 0 Then Continue For
               End Select


               'update the sourceObjectIDs in the images table as necessary 
               '(as we didn't have the specification header ID until after saving!)
               If dtImages IsNot Nothing Then
                  ' Images added before the header existed carry its in-memory
                  ' SpecificationHeaderID in TempID; they are matched on that and given the saved
                  ' ID as SourceObjectID, but only where SourceObjectID is still empty or 0.
                  Dim drImages() As DataRow = dtImages.Select("TempID = " & drHeader("SpecificationHeaderID"))
                  If drImages.Length > 0 Then
                     For Each drImage As DataRow In drImages
                        If NullToZero(drImage("SourceObjectID")) = 0 Then drImage("SourceObjectID") = intSpecificationHeaderID
                     Next
                  End If
               End If
            End With
         Next

         'saves all images
         If dtImages IsNot Nothing Then
            ' Works on a copy, which keeps row states, so the caller's table keeps its temporary
            ' IDs and its FilePath column.
            Dim dtTempImages As DataTable = dtImages.Copy
            For Each drTempImage As DataRow In dtTempImages.Rows
               If Not drTempImage.RowState = DataRowState.Deleted Then 'we don't care abut saving things we're deleting another time
                  ' A temporary ID such as 1000003 is replaced by DBNull so that the attachment
                  ' save creates a new record with a real ID.
                  If drTempImage("AttachmentID") >= AttachmentIDSeed Then
                     'this is a new attachment being initially saved, therefore we want to clear the AttachmentID in the
                     'temp data table so a new unique one will be generated by the attachment save proc
                     drTempImage("AttachmentID") = System.DBNull.Value
                  ElseIf Not IsNull(drTempImage("Attachment")) Then
                     ' Stored attachments whose row still holds content are forced to Modified so
                     ' the save sends them; rows loaded through GetHeaderImageDataTable had their
                     ' content cleared and stay Unchanged.
                     If drTempImage.RowState = DataRowState.Unchanged Then drTempImage.SetModified()    'required to get the upload to do it's thing since we are using temp ids
                  End If
               End If
            Next
            'IMPORTANT: Must remove the FilePath column so we don't try and update a column that's not in the attachment table!
            dtTempImages.Columns.Remove("FilePath")

            Dim myAttachment As New clsAttachment(UserID)
            ' All image rows go in one call after every header save, since new images need their
            ' owner's saved ID first.
            myAttachment.SaveAttachments(dtTempImages)
         End If

         blnReturn = True
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin SaveSpecificationHeader", eErrorLevel.High)
      End Try
ExitFunction:
      ' Reached after a successful save, or by the jump when a header save fails, in which case
      ' the result is still False.
      Return blnReturn
   End Function

   ''' <summary>
   ''' Returns a command that lists the choices for a specification header based on its data type. A
   ''' stored lookup resolves to the procedure the lookup names, a custom lookup uses the custom
   ''' item combo, and any other type gives an empty command with no text. A Nothing result means
   ''' the stored lookup has no source procedure.
   ''' </summary>
   Function GetLookupCommand(ByVal intSpecificationHeaderID As Integer, Optional ByVal assessmentID As Integer? = Nothing) As SqlClient.SqlCommand
      Dim cmdReturn As New SqlClient.SqlCommand
      Try
         ' The instance's AssessmentID is used only when no argument is given and the property is
         ' not 0; otherwise assessmentID stays Nothing and is passed as Nothing.
         If assessmentID Is Nothing And Me.AssessmentID <> 0 Then assessmentID = Me.AssessmentID
         'get the datatype of the new requirement first
         Dim DataTypeCmd As New SqlClient.SqlCommand
         With DataTypeCmd
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_QRY_SpecificationHeader_GetDataLookupID"
            .Parameters.AddWithValue("@SpecificationHeaderID", intSpecificationHeaderID)
            ' The data type and lookup ID come back through output parameters; NullToZero turns
            ' unset outputs into 0, which falls into the do-nothing branch.
            .Parameters.Add("@DataTypeID", SqlDbType.Int).Direction = ParameterDirection.Output
            .Parameters.Add("@DataLookupID", SqlDbType.Int).Direction = ParameterDirection.Output
            .ExecuteNonQuery()
         End With
         Dim intDataTypeID As Integer = NullToZero(DataTypeCmd.Parameters("@DataTypeID").Value)
         Dim intDataLookupID As Integer = NullToZero(DataTypeCmd.Parameters("@DataLookupID").Value)
         Select Case intDataTypeID
            Case eDataType.Lookup
               With cmdReturn
                  .Connection = myDb.cnn
                  .CommandType = CommandType.StoredProcedure
                  .CommandText = "QRY_DataLookup_SourceCommand"
                  .Parameters.AddWithValue("@DataLookupID", intDataLookupID)
               End With
               ' cmdReturn is first used only to read the lookup's source procedure name, then
               ' replaced by a new command for that procedure.
               Dim strLookupDataSource As String = ConvString(cmdReturn.ExecuteScalar)
               If strLookupDataSource = "" Then
                  cmdReturn = Nothing
               Else
                  cmdReturn = New SqlClient.SqlCommand
                  With cmdReturn
                     .Connection = myDb.cnn
                     .CommandType = CommandType.StoredProcedure
                     .CommandText = strLookupDataSource
                     ' The source procedure's parameters are derived so that only @UserID and
                     ' @AssessmentID need to be known here; its other inputs are left unset.
                     SqlClient.SqlCommandBuilder.DeriveParameters(cmdReturn)
                     For intCount As Integer = 0 To .Parameters.Count - 1
                        If .Parameters(intCount).Direction = ParameterDirection.Input Then
                           Select Case .Parameters(intCount).ParameterName
                              Case "@UserID"
                                 .Parameters(intCount).Value = UserID
                              Case "@AssessmentID"
                                 .Parameters(intCount).Value = assessmentID
                           End Select
                        End If
                     Next
                  End With
               End If
            Case eDataType.CustomLookup
               With cmdReturn
                  .Connection = myDb.cnn
                  .CommandType = CommandType.StoredProcedure
                  ' The custom lookup ID is the same output value that, for stored lookups, names
                  ' a data lookup.
                  .CommandText = "QRY_CustomLookupItem_Combo"
                  .Parameters.AddWithValue("@CustomLookupID", intDataLookupID)
               End With
            Case Else
               'do nothing
         End Select


      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetLookupCommand", eErrorLevel.Medium)
      End Try
      Return cmdReturn
   End Function

   ''' <summary>
   ''' Writes pContent to pImageDir under pFileName if that file is absent, and for images wider
   ''' than pImageWidth also writes a scaled copy prefixed "t_". strImageFile returns the thumbnail
   ''' path when one applies and the full image path otherwise. Returns False for a Nothing
   ''' directory, an empty name, a non-image extension, or an error before the file is ready.
   ''' </summary>
   Private Function SaveImageToFile(ByVal pContent As Byte(), ByVal pImageDir As String, ByVal pFileName As String, ByVal pImageWidth As Integer, ByRef strImageFile As String) As Boolean
      Try
         If pImageDir Is Nothing Then Return False
         Dim strFileName As String = ConvString(pFileName)
         If strFileName.Length > 0 Then
            ' InStrRev gives the 1-based position of the last dot, which is the 0-based index just
            ' after it: for "a_5_photo.JPG" it is 10, and Substring(10) gives "JPG", lowered to
            ' "jpg"; a name without a dot yields the whole name.
            Dim strExtension As String = strFileName.Substring(InStrRev(strFileName, ".")).ToLower
            If strExtension = "jpg" Or strExtension = "jpeg" Or strExtension = "gif" Or strExtension = "bmp" Or strExtension = "png" Then

               If Not pImageDir.EndsWith("\") Then pImageDir &= "\"
               strImageFile = pImageDir & strFileName
               ' A file already on disk with this name is kept as is and never rewritten; since
               ' the names include a content hash, a matching name means matching content.
               If Not File.Exists(strImageFile) Then
                  'the file doesn't exist
                  'write the blob to disk
                  Dim fsImage As New FileStream(strImageFile, FileMode.Create, FileAccess.Write)
                  fsImage.Write(pContent, 0, pContent.Length)
                  fsImage.Close()
               End If
               ' Because the return value is set here, an error while making the thumbnail still
               ' returns True, with strImageFile pointing at the full image.
               SaveImageToFile = True     'return True as we have this image file available regardless of whether we saved it or not

               'Create the file info
               Dim fiFile As New FileInfo(strImageFile)

               'determine file format for thumbnails
               Dim ifSave As Imaging.ImageFormat = Imaging.ImageFormat.Jpeg
               ' Thumbnails keep the source format for gif, bmp and png; jpg, jpeg and any other
               ' extension are saved as JPEG.
               Select Case fiFile.Extension.ToLower
                  Case ".gif"
                     ifSave = Imaging.ImageFormat.Gif
                  Case ".bmp"
                     ifSave = Imaging.ImageFormat.Bmp
                  Case ".png"
                     ifSave = Imaging.ImageFormat.Png
               End Select

               Dim bmpFile As New Bitmap(fiFile.FullName)
               ' Only images wider than pImageWidth get a thumbnail; narrower ones keep
               ' strImageFile at the full image.
               If bmpFile.Width > pImageWidth Then
                  'resize the image
                  Dim strThumbFile As String = pImageDir & "t_" & strFileName
                  If Not File.Exists(strThumbFile) Then
                     ' The scale keeps the aspect ratio: a 1600×1200 image with pImageWidth 400
                     ' gives 0.25 and a 400×300 thumbnail. An existing thumbnail file is reused as
                     ' it is.
                     Dim scale As Single = pImageWidth / bmpFile.Width
                     Dim gfx As Graphics
                     Dim bmpThumb As Bitmap
                     bmpThumb = New Bitmap(CType(bmpFile.Width * scale, Integer), CType(bmpFile.Height * scale, Integer))
                     gfx = Graphics.FromImage(bmpThumb)
                     gfx.DrawImage(bmpFile, 0, 0, bmpThumb.Width + 1, bmpThumb.Height + 1)
                     gfx.Dispose()
                     bmpThumb.Save(strThumbFile, ifSave)
                     bmpThumb.Dispose()
                  End If
                  strImageFile = strThumbFile
               End If
               bmpFile.Dispose()
               bmpFile = Nothing
            End If
         End If
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin SaveImageToFile", eErrorLevel.Medium)
      End Try
   End Function

   ''' <summary>
   ''' Exports one attachment to pImageDir under its stored file name when it is an image and not
   ''' already on disk, then returns that path. Returns Nothing when the attachment is not found, is
   ''' not an image, or on error, and never makes a thumbnail.
   ''' </summary>
   Function DownloadImage(ByVal pAttachmentID As Integer, ByVal pImageDir As String) As String
      Dim strImageFile As String = Nothing
      Try
         Dim cmdAttachment As New SqlClient.SqlCommand
         With cmdAttachment
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QRY_Attachment_GetAttachment"
            .Parameters.AddWithValue("@AttachmentID", pAttachmentID)
         End With
         Dim dt As DataTable = OpenDataTable(cmdAttachment)
         If dt.Rows.Count > 0 Then
            Dim dr As DataRow = dt.Rows(0)
            Dim strFileName As String = ConvString(dr("AttachmentFileName"))
            Dim content As Byte() = dr("Attachment")

            If strFileName.Length > 0 Then
               Dim strExtension As String = strFileName.Substring(InStrRev(strFileName, ".")).ToLower
               If strExtension = "jpg" Or strExtension = "jpeg" Or strExtension = "gif" Or strExtension = "bmp" Or strExtension = "png" Then
                  If Not pImageDir.EndsWith("\") Then pImageDir &= "\"
                  strImageFile = pImageDir & strFileName
                  If Not File.Exists(strImageFile) Then
                     'can't find the file, export it from the database
                     'write the blob to disk
                     Dim fsImage As New FileStream(strImageFile, FileMode.Create, FileAccess.Write)
                     fsImage.Write(content, 0, content.Length)
                     fsImage.Close()
                  End If
               End If
            End If
         End If
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin DownloadImage", eErrorLevel.Medium)
         Return Nothing
      End Try

      Return strImageFile
   End Function

   ''' <summary>
   ''' Adds an unsaved header image to dtImages in memory and returns its temporary ID; nothing
   ''' reaches the database until SaveSpecificationHeader.
   ''' </summary>
   Function AddImage_Header(ByVal dtImages As DataTable, ByVal pSpecificationHeaderID As Integer, ByVal pAssessmentSpecHeaderID As Integer, ByVal pContent As Byte(), ByVal pFileName As String, ByVal pTitle As String) As Integer
      Try
         'first, get the proposed attachment id
         Dim intAttachmentID As Integer
         ' The next temporary ID follows the highest one in the table: with IDs 12, 1000000 and
         ' 1000001 the new one is 1000002, while a table holding only real IDs such as 57 starts
         ' at 1000000.
         Dim drImages() As DataRow = dtImages.Select("", "AttachmentID ASC")
         If drImages.Length > 0 Then
            If drImages(drImages.Length - 1)("AttachmentID") >= AttachmentIDSeed Then
               intAttachmentID = drImages(drImages.Length - 1)("AttachmentID") + 1
            Else
               intAttachmentID = AttachmentIDSeed
            End If
         Else
            intAttachmentID = AttachmentIDSeed
         End If

         Dim drNew As DataRow = dtImages.NewRow
         drNew("AttachmentID") = intAttachmentID
         drNew("AttachmentSourceID") = eCommonSource.SpecificationHeader
         drNew("TempID") = pSpecificationHeaderID    'we don't have a record id yet as we are still adding it - so we use the temp spec header id instead
         ' SourceObjectID is set now only when the header already exists in the database;
         ' otherwise the save fills it once the header ID is known.
         drNew("SourceObjectID") = IIf(pAssessmentSpecHeaderID > 0, pAssessmentSpecHeaderID, System.DBNull.Value)
         ' Without a title, the file name minus its last extension is used, so "report.final.png"
         ' becomes "report.final".
         If pTitle.Length > 0 Then
            drNew("AttachmentTitle") = pTitle
         Else
            'does the file name have an extension?
            If InStrRev(pFileName, ".") > 0 Then
               drNew("AttachmentTitle") = pFileName.Substring(0, InStrRev(pFileName, ".") - 1)
            Else
               drNew("AttachmentTitle") = pFileName
            End If
         End If
         drNew("AttachmentFileName") = pFileName
         drNew("Attachment") = pContent
         dtImages.Rows.Add(drNew)

         Return intAttachmentID
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin AddImage_Header", eErrorLevel.Medium)
         ' Returning Nothing from an Integer function gives 0, so 0 signals failure.
         Return Nothing
      End Try
   End Function
   ''' <summary>
   ''' Replaces the title, file name and content of the row with pAttachmentID in the in-memory
   ''' table, using the same title rule as AddImage_Header. The change reaches the database only
   ''' when the table is saved, and the result is 0 when no row has that ID.
   ''' </summary>
   Function ReplaceImage(ByVal dtImages As DataTable, ByVal pAttachmentID As Integer, ByVal pContent As Byte(), ByVal pFileName As String, ByVal pTitle As String) As Integer
      Try
         Dim strCriteria As String = "AttachmentID = '" & pAttachmentID & "'"
         Dim drImages() As DataRow = dtImages.Select(strCriteria)
         Dim drImage As DataRow
         If drImages.Length > 0 Then
            drImage = drImages(0)
         Else
            Return 0
         End If

         If pTitle.Length > 0 Then
            drImage("AttachmentTitle") = pTitle
         Else
            'does the file name have an extension?
            If InStrRev(pFileName, ".") > 0 Then
               drImage("AttachmentTitle") = pFileName.Substring(0, InStrRev(pFileName, ".") - 1)
            Else
               drImage("AttachmentTitle") = pFileName
            End If
         End If
         drImage("AttachmentFileName") = pFileName
         drImage("Attachment") = pContent

         Return True
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin ReplaceImage_Header", eErrorLevel.Medium)
      End Try

   End Function
   ''' <summary>
   ''' Temporary IDs were never stored, so they report success without a database call; real IDs are
   ''' deleted at once through clsAttachment rather than at the next save.
   ''' </summary>
   Function DeleteImage(ByVal pAttachmentID) As Boolean
      Try
         If pAttachmentID < AttachmentIDSeed Then
            Dim myAttachment As New clsAttachment(UserID)
            Return myAttachment.DeleteAttachment(pAttachmentID)
         Else
            Return True
         End If
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin DeleteImage_Header", eErrorLevel.Medium)
      End Try
   End Function


   ''' <summary>
   ''' Uses the instance's AssessmentQuestionID when no ID is passed, and returns Nothing on error.
   ''' </summary>
   Function GetAssessmentQuestion(Optional assessmentQuestionID As Integer? = Nothing) As DataTable
      Try
         Dim cmdQuestion As New SqlClient.SqlCommand
         With cmdQuestion
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_QRY_AssessmentQuestion_Select"
            .Parameters.AddWithValue("@UserID", UserID)
            .Parameters.AddWithValue("@AssessmentQuestionID", If(assessmentQuestionID, Me.AssessmentQuestionID))
         End With
         Return OpenDataTable(cmdQuestion)
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetAssessmentQuestions", eErrorLevel.High)
         Return Nothing
      End Try
   End Function

   Function GetAssessmentQuestions(ByVal intGroupAssessmentQuestionID As Integer, Optional ByVal assessmentID As Integer? = Nothing) As DataTable
      Dim dtQuestions As DataTable = Nothing
      Try
         Dim cmdQuestions As New SqlClient.SqlCommand
         Dim strCommandText As String

         With cmdQuestions
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            strCommandText = CType(myConfig.GetSetting(clsConfig.eOptionID.QASQuestionAdminCommand), String)
            If strCommandText = "0" Then
               strCommandText = "QAS_QRY_AssessmentQuestion_AdminList"
            End If
            .CommandText = strCommandText
            .Parameters.AddWithValue("@AssessmentID", If(assessmentID, Me.AssessmentID))
            .Parameters.AddWithValue("@AssessmentQuestionID", intGroupAssessmentQuestionID)
         End With
         dtQuestions = OpenDataTable(cmdQuestions)
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetAssessmentQuestions", eErrorLevel.High)
      End Try
      Return dtQuestions
   End Function

   Function GetLinkedSites(Optional ByVal assessmentID As Integer? = Nothing) As DataTable

      Try
         Dim _cnn As SqlClient.SqlConnection = myDb.cnn
         ' The Using block disposes the command once the table is read; an error returns Nothing.
         Using cmdQuestions = New SqlClient.SqlCommand("QAS_QRY_Assessment_LinkedSites", _cnn)
            With cmdQuestions
               .CommandType = CommandType.StoredProcedure
               .Parameters.AddWithValue("@UserID", UserID)
               .Parameters.AddWithValue("@AssessmentID", If(assessmentID, Me.AssessmentID))
            End With
            Return OpenDataTable(cmdQuestions)
         End Using
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetAssessmentQuestions", eErrorLevel.High)
      End Try
      Return Nothing
   End Function

   ''' <summary>
   ''' Question pool combo limited to the general QAS assessment type.
   ''' </summary>
   Function GetQuestionCommand() As SqlClient.SqlCommand
      Dim cmdQuestion As New SqlClient.SqlCommand
      Try
         With cmdQuestion
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_QRY_QuestionPool_Combo"
            .Parameters.AddWithValue("@AssessmentTypeID", eAssessmentTypeConstant.QAS_GENERAL)
         End With
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetQuestionCommand", eErrorLevel.Medium)
      End Try
      Return cmdQuestion
   End Function
   ''' <summary>
   ''' Delegates the deletion to clsAssessmentAdmin; an error returns False.
   ''' </summary>
   Function DeleteQuestion(ByVal intAssessmentQuestionID As Integer) As Boolean
      Dim blnReturn As Boolean = False
      Try
         Dim myAdmin As New clsAssessmentAdmin(UserID)
         blnReturn = myAdmin.DeleteAssessmentQuestion(intAssessmentQuestionID)
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin DeleteQuestion", eErrorLevel.Medium)
      End Try
      Return blnReturn
   End Function

   ''' <summary>
   ''' Default constraints are appended to the question before the list is read, so the returned
   ''' table includes them. The DefaultValue on AssessmentQuestionID makes rows added to the table
   ''' later carry this question's ID.
   ''' </summary>
   Function GetQuestionGuidance(Optional assessmentQuestionID As Integer? = Nothing) As DataTable
      Dim dtGuidance As DataTable = Nothing
      Try
         Dim myAdmin As New clsAssessmentAdmin(UserID)
         myAdmin.AppendDefaultConstraints(If(assessmentQuestionID, Me.AssessmentQuestionID))
         Dim cmdQuestion As New SqlClient.SqlCommand
         With cmdQuestion
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_QRY_AssessmentQuestionConstraint_AdminList"
            .Parameters.AddWithValue("@AssessmentQuestionID", If(assessmentQuestionID, Me.AssessmentQuestionID))
         End With
         dtGuidance = OpenDataTable(cmdQuestion)
         dtGuidance.Columns("AssessmentQuestionID").DefaultValue = If(assessmentQuestionID, Me.AssessmentQuestionID)
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetQuestionGuidance", eErrorLevel.High)
      End Try
      Return dtGuidance
   End Function

   ''' <summary>
   ''' The name joins the content hash, the attachment ID and the original name with "_". If
   ''' building it fails, a 32-character GUID without dashes is used, which has no extension, so
   ''' SaveImageToFile does not treat that file as an image.
   ''' </summary>
   Private Function GetUniqueNameFromAttachmentRow(ByVal row As DataRow) As String
      'ThoughtTracker Issue #TT646: We want to show the document name to the end 
      'user instead of some random filename.  Therefore, the filename cannot be 
      'unique, so we need to generate the unique filename based on something relatively
      'unique (and consistent) without requiring a DB trip each time to get the actual filename
      Try
         Return MD5Sum(NullToNothing(row("Attachment"))) & "_" & ConvString(row("AttachmentID")) & "_" & ConvString(row("AttachmentFileName"))
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetUniqueNameFromAttachmentRow", eErrorLevel.High)
         Return Guid.NewGuid.ToString.Replace("-", "")
      End Try
   End Function

   ''' <summary>
   ''' Same flow as GetHeaderImageDataTable, for the images attached to one assessment question.
   ''' </summary>
   Function GetQuestionImageDataTable(ByVal pAssessmentQuestionID As Integer, ByVal pImageDir As String, ByVal pImageWidth As Integer) As DataTable
      Dim dtImages As DataTable = Nothing
      Try
         Dim cmdAttachment As New SqlClient.SqlCommand
         With cmdAttachment
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_QRY_Attachment_QuestionList"
            .Parameters.AddWithValue("@AssessmentQuestionID", pAssessmentQuestionID)
         End With
         dtImages = OpenDataTable(cmdAttachment)

         dtImages.Columns.Add("FilePath", GetType(String))
         dtImages.Columns.Add("FullSizeFilePath", GetType(String))
         For Each drImage As DataRow In dtImages.Rows
            If Not IsNull(drImage("Attachment")) Then
               Dim strFileName As String = GetUniqueNameFromAttachmentRow(drImage)
               Dim strImageFile As String = Nothing
               Dim result As Boolean = SaveImageToFile(drImage("Attachment"), pImageDir, strFileName, pImageWidth, strImageFile)
               If result Then
                  drImage("Attachment") = Nothing     'clear it out to save memory (as it's no longer needed - everything we need is in the FilePath)
                  drImage("FilePath") = strImageFile
                  drImage("FullSizeFilePath") = Path.Combine(pImageDir, strFileName)
                  drImage.AcceptChanges()    'must be done due to a redim in the data table's .rows property type
               End If
            End If
         Next
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetQuestionImageDataTable", eErrorLevel.High)
      End Try
      Return dtImages
   End Function
   ''' <summary>
   ''' Same temporary ID scheme as AddImage_Header, applied to guidance images: TempID holds the
   ''' in-memory question constraint ID, and SourceObjectID holds the guidance ID when that already
   ''' exists.
   ''' </summary>
   Function AddImage_Guidance(ByVal dtImages As DataTable, ByVal pQuestionConstraintID As Integer, ByVal pGuidanceID As Integer, ByVal pContent As Byte(), ByVal pFileName As String, ByVal pTitle As String) As Integer
      'used as an intermediary procedure to use the temp data until we save the original guidance record
      Try
         'first, get the proposed attachment id
         Dim intAttachmentID As Integer
         Dim drImages() As DataRow = dtImages.Select("", "AttachmentID ASC")
         If drImages.Length > 0 Then
            If drImages(drImages.Length - 1)("AttachmentID") >= AttachmentIDSeed Then
               intAttachmentID = drImages(drImages.Length - 1)("AttachmentID") + 1
            Else
               intAttachmentID = AttachmentIDSeed
            End If
         Else
            intAttachmentID = AttachmentIDSeed
         End If

         Dim drNew As DataRow = dtImages.NewRow
         drNew("AttachmentID") = intAttachmentID
         drNew("AttachmentSourceID") = eCommonSource.Guidance
         drNew("TempID") = pQuestionConstraintID    'we don't have a record id yet as we are still adding it - so we use the temp question constraint id instead
         drNew("SourceObjectID") = IIf(pGuidanceID > 0, pGuidanceID, System.DBNull.Value)
         If pTitle.Length > 0 Then
            drNew("AttachmentTitle") = pTitle
         Else
            'does the file name have an extension?
            If InStrRev(pFileName, ".") > 0 Then
               drNew("AttachmentTitle") = pFileName.Substring(0, InStrRev(pFileName, ".") - 1)
            Else
               drNew("AttachmentTitle") = pFileName
            End If
         End If
         drNew("AttachmentFileName") = pFileName
         drNew("Attachment") = pContent
         dtImages.Rows.Add(drNew)

         Return intAttachmentID
      Catch ex As Exception
         ' On error the function ends without a return value, so the caller gets 0.
         ErrLog.WriteToErrLog(ex, "clsQASAdmin AddImage_Guidance", eErrorLevel.Medium)
      End Try
   End Function
   ''' <summary>
   ''' Saves one question row, then its guidance rows, then all images. A deleted question row
   ''' returns False with nothing saved. Without dtGuidance the method ends after the question save,
   ''' so dtImages is not saved in that case.
   ''' </summary>
   Function UpdateQuestion(ByVal drQuestion As DataRow, Optional ByVal dtGuidance As DataTable = Nothing, Optional ByVal dtImages As DataTable = Nothing, Optional assessmentID As Integer? = Nothing) As Boolean
      Dim blnReturn As Boolean = False
      Try
         Dim cmdSave As New SqlClient.SqlCommand
         With cmdSave
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_SAVE_AssessmentQuestion"
            SqlClient.SqlCommandBuilder.DeriveParameters(cmdSave)
         End With

         'save the question
         If drQuestion.RowState = DataRowState.Deleted Then GoTo Finish
         With cmdSave
            For intCount As Integer = 0 To .Parameters.Count - 1
               If .Parameters(intCount).Direction = ParameterDirection.Input Then
                  Select Case .Parameters(intCount).ParameterName
                     Case "@AssessmentID"
                        ' The argument wins over the instance property, as in the other assessment
                        ' fallbacks.
                        .Parameters(intCount).Value = If(assessmentID, Me.AssessmentID)
                     Case "@UserID"
                        .Parameters(intCount).Value = UserID
                     Case Else
                        Dim fld As String = .Parameters(intCount).ParameterName.Replace("@", "")
                        ' Every other input parameter reads the drQuestion column of the same
                        ' name, so a missing column ends the save with False.
                        .Parameters(intCount).Value = drQuestion(fld)
                  End Select
               End If
            Next

            Dim intAssessmentQuestionID As Integer = CType(.ExecuteScalar, Integer)
            If intAssessmentQuestionID <= 0 Then GoTo Finish    'failed, skip! (most probably due to duplicate question)
         End With

         If dtGuidance Is Nothing Then
            blnReturn = True
            GoTo Finish      'we are done
         End If

         'save each guidance
         cmdSave = New SqlClient.SqlCommand
         With cmdSave
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_SAVE_AssessmentQuestionConstraint"
            ' For guidance, every input except @UserID is read from the row's column of the same
            ' name.
            SqlClient.SqlCommandBuilder.DeriveParameters(cmdSave)
         End With
         For Each drWork As DataRow In dtGuidance.Rows
            ' Only deleted rows are skipped here; unchanged rows fill the parameters but are not
            ' executed, and they still take part in the image linking below.
            If drWork.RowState = DataRowState.Deleted Then Continue For
            With cmdSave
               For intCount As Integer = 0 To .Parameters.Count - 1
                  If .Parameters(intCount).Direction = ParameterDirection.Input Then
                     Dim fld As String
                     Select Case .Parameters(intCount).ParameterName
                        Case "@UserID"
                           .Parameters(intCount).Value = UserID
                        Case Else
                           fld = .Parameters(intCount).ParameterName.Replace("@", "")
                           .Parameters(intCount).Value = drWork(fld)
                     End Select
                  End If
               Next
               Dim intQuestionConstraintID As Integer
               Select Case drWork.RowState
                  Case DataRowState.Added, DataRowState.Modified
                     intQuestionConstraintID = CType(.ExecuteScalar, Integer)
                     ' A failed guidance save jumps to Finish with False; guidance saved before it
                     ' stays saved and no images are saved.
                     If intQuestionConstraintID <= 0 Then GoTo Finish    'failed!
                  Case Else
                     intQuestionConstraintID = CType(NullToZero(drWork("QuestionConstraintID")), Integer)
                     If intQuestionConstraintID <= 0 Then Continue For
               End Select

               'update the sourceObjectIDs in the images table as necessary 
               '(as we didn't have the guidance ID until after saving!)
               If dtImages IsNot Nothing Then
                  Dim cmdAssessmentID As New SqlClient.SqlCommand
                  With cmdAssessmentID
                     .Connection = myDb.cnn
                     .CommandType = CommandType.StoredProcedure
                     .CommandText = "QAS_QRY_AssessmentQuestionConstraint_GetGuidanceID"
                     .Parameters.AddWithValue("@QuestionConstraintID", intQuestionConstraintID)
                  End With
                  ' The guidance ID that images attach to is looked up from the saved constraint
                  ' ID; 0 means there is no guidance record, and no images are linked.
                  Dim intAssessmentQuestionGuidanceID As Integer = NullToZero(cmdAssessmentID.ExecuteScalar)
                  If intAssessmentQuestionGuidanceID > 0 Then
                     ' Images are matched on the row's own QuestionConstraintID, the value
                     ' AddImage_Guidance stored as TempID, and only those with an empty or 0
                     ' SourceObjectID are changed.
                     Dim drImages() As DataRow = dtImages.Select("TempID = " & drWork("QuestionConstraintID"))
                     If drImages.Length > 0 Then
                        For Each drImage As DataRow In drImages
                           If NullToZero(drImage("SourceObjectID")) = 0 Then drImage("SourceObjectID") = intAssessmentQuestionGuidanceID
                        Next
                     End If
                  End If
               End If
            End With
         Next

         'saves all images
         If dtImages IsNot Nothing Then
            ' As in SaveSpecificationHeader, the copy keeps the caller's temporary IDs and
            ' FilePath column while temporary IDs become DBNull for the save.
            Dim dtTempImages As DataTable = dtImages.Copy
            For Each drTempImage As DataRow In dtTempImages.Rows
               If Not drTempImage.RowState = DataRowState.Deleted Then 'we don't care abut saving 
                  If drTempImage("AttachmentID") >= AttachmentIDSeed Then
                     'this is a new attachment being initially saved, therefore we want to clear the AttachmentID in the
                     'temp data table so a new unique one will be generated by the attachment save proc
                     drTempImage("AttachmentID") = System.DBNull.Value
                  ElseIf Not IsNull(drTempImage("Attachment")) Then
                     If drTempImage.RowState = DataRowState.Unchanged Then drTempImage.SetModified()    'required to get the upload to do it's thing since we are using temp ids
                  End If
               End If
            Next
            'IMPORTANT: Must remove the FilePath column so we don't try and update a column that's not in the attachment table!
            dtTempImages.Columns.Remove("FilePath")
            Dim myAttachment As New clsAttachment(UserID)
            myAttachment.SaveAttachments(dtTempImages)
         End If
         blnReturn = True
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin UpdateQuestion", eErrorLevel.High)
      End Try
Finish:
      Return blnReturn
   End Function

   ''' <summary>
   ''' Adds a pool question under a section as a new assessment question, sending DBNull as its ID,
   ''' then appends its default constraints. The result is that append's result, or False if the
   ''' save returned no positive ID.
   ''' </summary>
   Function AddQuestion(ByVal intSectionID As Integer, ByVal intQuestionNumber As Integer, ByVal intQuestionID As Integer, Optional assessmentID As Integer? = Nothing) As Boolean
      Dim blnReturn As Boolean = False
      Try
         Dim cmdInsert As New SqlClient.SqlCommand
         With cmdInsert
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_SAVE_AssessmentQuestion"
            .Parameters.AddWithValue("@AssessmentQuestionID", System.DBNull.Value)
            .Parameters.AddWithValue("@AssessmentID", If(assessmentID, Me.AssessmentID))
            .Parameters.AddWithValue("@QuestionID", intQuestionID)
            .Parameters.AddWithValue("@ParentQuestionID", intSectionID)
            ' QuestionNo is capped at 255, so 300 is sent as 255.
            .Parameters.AddWithValue("@QuestionNo", Math.Min(intQuestionNumber, 255))
            .Parameters.AddWithValue("@UserID", UserID)
            Dim intNewAssessmentQuestionID As Integer = CType(.ExecuteScalar(), Integer)
            If intNewAssessmentQuestionID > 0 Then
               Dim myAdmin As New clsAssessmentAdmin(UserID)
               blnReturn = myAdmin.AppendDefaultConstraints(intNewAssessmentQuestionID)
            End If
         End With
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin AddQuestion", eErrorLevel.High)
      End Try
      Return blnReturn
   End Function

   ''' <summary>
   ''' Reuses the sign-off alert procedure only to get the assessment details and recipients, and
   ''' sends them a request to add strQuestion. Returns True even when no alert was sent because
   ''' either set was empty.
   ''' </summary>
   Function RequestNewQuestion(ByVal strQuestion As String, Optional assessmentID As Integer? = Nothing) As Boolean
      Dim blnReturn As Boolean = False
      Try

         Dim cmdAlert As New SqlClient.SqlCommand
         With cmdAlert
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_QRY_Assessment_SignOffAlert"
            .Parameters.AddWithValue("@AssessmentID", If(assessmentID, Me.AssessmentID))
         End With
         Dim _ds As DataSet = OpenDataSet(cmdAlert, False)
         If _ds.Tables.Count >= 2 Then
            Dim _dtAssessment As DataTable = _ds.Tables(0)
            Dim _dtRecipients As DataTable = _ds.Tables(1)
            If _dtAssessment.Rows.Count > 0 And _dtRecipients.Rows.Count > 0 Then
               Dim _drAssessment As DataRow = _dtAssessment.Rows(0)

               Dim _subject As String = "New Question requested for: " & _drAssessment("AssessmentName").ToString & " v" & _drAssessment("Version").ToString
               If _subject.Length > 255 Then _subject = _subject.Substring(0, 254)

               Dim _sbMessage As New StringBuilder
               With _sbMessage
                  .AppendLine("The following question has been requested to be added to this assessment:")
                  .AppendLine("Question      : " & strQuestion)
                  .AppendLine("Assessment    : " & _drAssessment("AssessmentName"))
                  .AppendLine("Version       : " & _drAssessment("Version"))
                  ' A missing stock code becomes an empty string here, not the "No SKU Entered"
                  ' text used by SendForSignOff.
                  .AppendLine("SKU           : " & UCase(ConvString(_drAssessment("StockCode"))))
                  .AppendLine("Description   : " & _drAssessment("Description"))
                  .AppendLine("Class         : " & _drAssessment("StockCodeSubGroup"))
                  .AppendLine("Requested by  : " & UserFullName)
               End With

               Dim _newAlert As New clsActiveAlert
               _newAlert.FormatSendTo(_dtRecipients)
               _newAlert.Subject = _subject
               _newAlert.Message = _sbMessage.ToString
               _newAlert.CreateAlert()
            End If
         End If
         blnReturn = True

      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin RequestNewQuestion", eErrorLevel.High)
      End Try
      Return blnReturn
   End Function
   ''' <summary>
   ''' As in GetAssessment, the query runs after the error handler, so its errors reach the caller.
   ''' </summary>
   Function GetStockCode(ByVal stockcodeID As Integer) As DataTable
      Dim cmdStockCode As New SqlClient.SqlCommand
      Try
         With cmdStockCode
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "PM_QRY_StockCode_Select"
            .Parameters.AddWithValue("@StockCodeID", stockcodeID)
         End With
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsTTAdmin GetStockCodeCommand", eErrorLevel.Medium)
      End Try
      Return OpenDataTable(cmdStockCode)
   End Function
   Function GetStockCodeCommand(Optional ByVal supplierID As Integer = 0, Optional showHiddenCodes As Boolean = True,
                                Optional showProcessedCodes As Boolean? = Nothing, Optional ByVal showAssessmentStockCodes As Boolean = True,
                                Optional ByVal stockCodeSubGroup As String = Nothing, Optional ByVal businessGroup As String = Nothing,
                                Optional searchText As String = Nothing, Optional customerID As Integer? = Nothing) As SqlClient.SqlCommand
      Dim cmdStockCode As New SqlClient.SqlCommand
      Try
         With cmdStockCode
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            ' A positive supplierID selects the supplier-scoped procedure; otherwise the
            ' configured procedure runs, with QAS_QRY_StockCode_Combo as its default.
            If supplierID > 0 Then
               .CommandText = "QAS_QRY_StockCodeSupplier_Combo"
            Else
               'allow users to optionally select a different command for the stock code combo
               .CommandText = myConfig.GetStringSetting(clsConfig.eOptionID.QASStockCodeComboCommand, "QAS_QRY_StockCode_Combo")
            End If

            ' Each argument is set only if the chosen procedure declares the matching parameter,
            ' so either procedure may accept any subset; showProcessedCodes and customerID left as
            ' Nothing are passed as Nothing.
            DeriveParameters(cmdStockCode)
            If cmdStockCode.Parameters.Contains("@UserID") Then cmdStockCode.Parameters("@UserID").Value = UserID
            If cmdStockCode.Parameters.Contains("@SupplierID") Then cmdStockCode.Parameters("@SupplierID").Value = supplierID
            If cmdStockCode.Parameters.Contains("@ShowHiddenStockCodes") Then cmdStockCode.Parameters("@ShowHiddenStockCodes").Value = showHiddenCodes
            If cmdStockCode.Parameters.Contains("@ShowProcessedStockCodes") Then cmdStockCode.Parameters("@ShowProcessedStockCodes").Value = showProcessedCodes
            If cmdStockCode.Parameters.Contains("@ShowAssessmentStockCodes") Then cmdStockCode.Parameters("@ShowAssessmentStockCodes").Value = showAssessmentStockCodes
            If cmdStockCode.Parameters.Contains("@StockCodeSubGroup") Then cmdStockCode.Parameters("@StockCodeSubGroup").Value = stockCodeSubGroup
            If cmdStockCode.Parameters.Contains("@BusinessGroup") Then cmdStockCode.Parameters("@BusinessGroup").Value = businessGroup
            If cmdStockCode.Parameters.Contains("@SearchText") Then cmdStockCode.Parameters("@SearchText").Value = searchText
            If cmdStockCode.Parameters.Contains("@CustomerID") Then cmdStockCode.Parameters("@CustomerID").Value = customerID
         End With
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetStockCodeCommand", eErrorLevel.Medium)
      End Try
      Return cmdStockCode
   End Function

   ''' <summary>
   ''' Supplier combo for one stock code, scoped to this user and returned without running it.
   ''' </summary>
   Function GetSupplierCommand(ByVal intStockCodeID As Integer) As SqlClient.SqlCommand
      Dim cmdSupplier As New SqlClient.SqlCommand
      Try
         With cmdSupplier
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_QRY_Supplier_StockCodeCombo"
            .Parameters.AddWithValue("@StockCodeID", intStockCodeID)
            .Parameters.AddWithValue("@UserID", UserID)
         End With
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetStockCodeSupplierCommand", eErrorLevel.Medium)
      End Try
      Return cmdSupplier
   End Function

   ''' <summary>
   ''' Returns the stock code's primary supplier ID, or 0 when there is none or the query fails.
   ''' </summary>
   Function GetPrimarySupplier(ByVal intStockCodeID As Integer) As Integer
      Try
         Dim _cmdPS As New SqlClient.SqlCommand
         With _cmdPS
            .Connection = myDb.cnn
            .CommandType = CommandType.StoredProcedure
            .CommandText = "QAS_QRY_PrimarySupplier_IndStockCode"
            .Parameters.AddWithValue("@StockCodeID", intStockCodeID)
         End With
         Return NullToZero(_cmdPS.ExecuteScalar)
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin GetPrimarySupplier", eErrorLevel.High)
         Return 0
      End Try

   End Function

   Function SavePrimarySupplier(ByVal intStockCodeID As Integer, ByVal intSupplierID As Integer?, ByVal intUserGroupID As Integer?) As Boolean
      Try
         Using _cmd As New SqlClient.SqlCommand("QAS_SAVE_PrimarySupplier", myDb.cnn) With {
            .CommandType = CommandType.StoredProcedure
         }
            DeriveParameters(_cmd)
            If _cmd.Parameters.Contains("@UserID") Then _cmd.Parameters("@UserID").Value = UserID
            _cmd.Parameters("@StockCodeID").Value = intStockCodeID
            _cmd.Parameters("@PrimarySupplierID").Value = intSupplierID
            If _cmd.Parameters.Contains("@PrimaryUserGroupID") Then _cmd.Parameters("@PrimaryUserGroupID").Value = intUserGroupID

            Dim intPriSupp As Integer = CType(_cmd.ExecuteScalar, Integer)
            If intPriSupp <= 0 Then
               'failed
               GoTo EndFunction
            End If
         End Using
         Return True
      Catch ex As Exception
         ErrLog.WriteToErrLog(ex, "clsQASAdmin SavePrimarySupplier", eErrorLevel.High)
      End Try
EndFunction:
      Return False
   End Function

   ''' <summary>
   ''' Kept for existing callers; it passes Nothing as the user group.
   ''' </summary>
   <Obsolete("Use SavePrimarySupplier with optional userGroupID instead")>
   Function SavePrimarySupplier(ByVal intStockCodeID As Integer, ByVal intSupplierID As Integer) As Boolean
      Return SavePrimarySupplier(intStockCodeID, intSupplierID, Nothing)
   End Function

End Class

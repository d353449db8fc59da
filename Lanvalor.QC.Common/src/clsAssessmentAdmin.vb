' Administers quality assessments and their child records (targets, headers, questions,
' constraints, schedules, footers, type links) by running stored procedures on the shared myDb.cnn
' connection, and sends the UserID fixed at construction to most of them. List methods return
' DataTables whose column defaults prepare rows the caller adds, and the matching Save methods
' send only added or modified rows, stopping at the first non-positive returned ID. Editing is
' guarded by record locks: new and copied assessments are checked out to the current user, and
' sign-off or rejection first takes over another user's lock. Most methods log errors to ErrLog
' and return False, Nothing or a fallback value instead of throwing.
Imports System.Data.SqlClient
Imports System.Text
Imports RentaRio.Lanvalor.QC.Reporting

Public Class clsAssessmentAdmin

    Private UserID As Integer

#Region " Initialisation "
    ''' <summary>
    ''' Lets the caller act for a given user instead of the logged-in one; every later call on this
    ''' instance uses that ID.
    ''' </summary>
    Public Sub New(ByVal pUserID As Integer)
        UserID = pUserID
    End Sub

    Public Sub New()
        ' Copies the logged-in user's ID when the instance is created, so a later change to myUser
        ' does not affect calls made through this instance.
        UserID = myUser.UserID
    End Sub

    ''' <summary>Returns the list of all the statuses from the database</summary>
    ''' <returns>datatable</returns>
    ''' <remarks></remarks>
    Public Function GetAssessmentStatusList() As DataTable
        ' The Using block disposes the command once the table is loaded. Any failure is logged and
        ' Nothing is returned, so callers must check for Nothing before binding the result.
        Try
            Using cmd As New SqlClient.SqlCommand("QRY_AssessmentStatus_List", myDb.cnn)
                cmd.CommandType = CommandType.StoredProcedure
                cmd.Parameters.AddWithValue("@UserID", UserID)
                Return OpenDataTable(cmd)
            End Using
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAssessmentStatusList", eErrorLevel.Medium)
            Return Nothing
        End Try
    End Function
#End Region

#Region " Enums "
    ' Database table references
    Public Enum eAssessmentCreationSourceID
        AssessmentAdminScreen = 1
        QASScreen = 2
    End Enum
    Public Enum eAssessmentStatus
        UnSpecified = 0
        New_Assesment = 1
        Shelved = 2
        Active = 3
        Archive = 4
        Pending_Sign_Off = 5
        Reject_Sign_Off = 6
        Partial_Sign_Off = 7
    End Enum
    ''' <summary>
    ''' UpdateRecordLock writes these codes into the current lock record as plain integers, so
    ''' changing a value changes what is stored in the database.
    ''' </summary>
    Public Enum eLockStatus
        CheckOut = 1
        SaveChanges = 51
        CheckIn = 101
        SendForSignOff = 110
        RejectedSignOff = 111 'Issue#2358
        UnArchived = 112
        PartialSignOff = 120
        SignedOff = 121   ' Formerly eAssessmentStatus.SignOff  Issue#2088
        UndoCheckOut = 151
        CheckOutTerminated = 201
    End Enum
#End Region

#Region " Assessment "

    Public Function ReflagAssessment(ByVal assessmentId As Integer) As Boolean
        ' The procedure's outcome is not inspected: True means only that no exception was raised,
        ' and a failure is logged and returns False.
        Try
            myDb.ExecuteNonQuery("SP_Assessment_Reset", New With {.AssessmentID = assessmentId}, 0)
            Return True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin ReflagAssessment", eErrorLevel.Low, , True)
            Return False
        End Try
    End Function

    Public Function GetAssessmentFormat(pAssessmentTypeID As Integer) As eAssessmentFormat
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_AssessmentType_GetAssessmentFormat"
            cmd.Parameters.AddWithValue("@AssessmentTypeID", pAssessmentTypeID)
            ' The scalar goes through NullToZero and CInt, then is cast straight to
            ' eAssessmentFormat; VB does not range-check an integer-to-enum cast. Any exception
            ' falls back to Standard.
            Return CType(CInt(NullToZero(cmd.ExecuteScalar)), eAssessmentFormat)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAssessmentFormat", eErrorLevel.High, , True)
            Return eAssessmentFormat.Standard  'default
        End Try
    End Function

    Public Function EnableBackfill(pAssessmentTypeID As Integer) As Boolean
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_AssessmentType_GetEnableBackfill"
            cmd.Parameters.AddWithValue("@AssessmentTypeID", pAssessmentTypeID)
            ' A result that IsNull reports as null means backfill is off. Otherwise CBool converts
            ' it, so a nonzero number or the text "True" gives True. Errors also give False.
            Dim obj As Object = cmd.ExecuteScalar
            If IsNull(obj) Then
                Return False
            End If
            Return CBool(obj)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin EnableBackfill", eErrorLevel.Low)
            Return False
        End Try
    End Function

    ''' <summary>Get all assessments</summary>
    ''' <returns>datatable</returns>
    ''' <remarks></remarks>
    Public Function GetAssessments(ByVal blnMyCheckOutsOnly As Boolean) As DataTable
        ' Starts as Nothing, so a failed load returns Nothing. If the load succeeds but a column
        ' below is missing, the exception is logged and the table comes back with only some
        ' defaults set.
        Dim myData As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Assessment_AdminList"
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.Parameters.AddWithValue("@OnlyMyCheckOuts", blnMyCheckOutsOnly)
            myData = OpenDataTable(cmd)
            ' These defaults affect only rows added to the returned table later. A grid's new row,
            ' for example, starts at version "1.0" with display 1 and both flags False, while
            ' loaded rows keep their database values.
            myData.Columns("Version").DefaultValue = "1.0"
            myData.Columns("AssessmentDisplay").DefaultValue = 1
            myData.Columns("TempSpec").DefaultValue = False
            myData.Columns("AutoExpire").DefaultValue = False
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAssessments", eErrorLevel.High)
        End Try

        Return myData

    End Function

    ''' <summary>Get all assessments for Multiple Action choice</summary>
    ''' <returns>datatable</returns>
    ''' <remarks></remarks>
    Public Function GetAssessments_MultipleAction(ByVal intActionID As Integer) As DataTable
        ' No column defaults are set here, so rows a caller adds to this table start empty.
        Dim myData As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Assessment_AdminListMultiple"
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.Parameters.AddWithValue("@ActionID", intActionID)
            myData = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAssessments_MultipleAction", eErrorLevel.High)
        End Try

        Return myData

    End Function

    ''' <summary>Save the assessment</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function SaveAssessment(ByVal dtAssessment As DataTable) As Boolean
        ' Stays False unless every added or modified row is saved with a positive returned ID.
        Dim blnSuccess As Boolean = False
        Try
            Dim dr As DataRow
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_Assessment"
            ' Parameters are prepared once and refilled for each row, so every row is sent with
            ' the same parameter set.
            DeriveParameters(cmd)
            For Each dr In dtAssessment.Rows
                ' Unchanged and deleted rows are skipped, so this method never removes anything.
                If Not (dr.RowState = DataRowState.Added) And Not (dr.RowState = DataRowState.Modified) Then
                    Continue For
                End If
                FillParameters(cmd, dr)
                ' Assigned after FillParameters, so a UserID or creation-source column in the row
                ' cannot override the current user or the admin-screen source.
                cmd.Parameters("@UserID").Value = UserID
                cmd.Parameters("@AssessmentCreationSourceID").Value = eAssessmentCreationSourceID.AssessmentAdminScreen
                Select Case dr.RowState
                    Case DataRowState.Added, DataRowState.Modified
                        ' Select Case True takes the first true case. A zero or negative ID ends
                        ' the method with False and leaves the rows saved before it in the
                        ' database. A positive ID on a newly added row checks that assessment out
                        ' to the current user; a modified row needs nothing more. CInt on a null
                        ' result throws, and the exception is caught and logged.
                        Dim intAssessmentID As Integer = CInt(cmd.ExecuteScalar)
                        Select Case True
                            Case Not intAssessmentID > 0
                                Exit Function
                            Case dr.RowState = DataRowState.Added
                                CheckOutAssessment(intAssessmentID)
                        End Select
                End Select
            Next
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin SaveAssessment", eErrorLevel.High)
        End Try

        Return blnSuccess

    End Function

    ''' <summary>Delete the assessment</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function DeleteAssessment(ByVal intAssessmentID As Integer) As Boolean
        ' True means the delete procedure ran without error. The number of rows removed is not
        ' checked.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_Assessment_Delete"
            cmd.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.ExecuteNonQuery()
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin DeleteAssessment", eErrorLevel.Medium)
        End Try

        Return blnSuccess

    End Function

    ''' <summary>copy assessment attachments from one assessment to another</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Friend Function CopyAttachments(ByVal sourceAssessmentID As Integer, destinationAssessmentID As Integer) As Boolean
        ' Used by both copy methods after the new assessment exists, because the procedure needs
        ' the destination ID. Only the source and destination IDs and the user are passed.
        Try
            Using cmd As New SqlClient.SqlCommand("APP_Attachment_AssessmentCopy", myDb.cnn)
                cmd.CommandType = CommandType.StoredProcedure
                cmd.Parameters.AddWithValue("@SourceAssessmentID", sourceAssessmentID)
                cmd.Parameters.AddWithValue("@NewAssessmentID", destinationAssessmentID)
                cmd.Parameters.AddWithValue("@UserID", UserID)
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsQASAdmin CopyAttachments", eErrorLevel.High)
            Return False
        End Try
    End Function

    ''' <summary>Copy the assessment without incrementing the version number</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function CopyToNewAssessment(ByVal intOriginalAssessmentID As Integer) As Boolean
        ' Order matters: the copy must return the new ID before attachments can be copied and the
        ' copy checked out. NewVersion False keeps the version number. A non-positive ID returns
        ' False with nothing else done. CopyAttachments' result is not checked, so True is
        ' returned even if only the attachment copy failed (that failure is logged there).
        Try
            Dim intNewAssessmentID As Integer = 0
            intNewAssessmentID = CInt(myDb.ExecuteScalar("APP_Assessment_Copy", New With {.AssessmentID = intOriginalAssessmentID, .UserID = Me.UserID, .NewVersion = False, .AssessmentCreationSourceID = eAssessmentCreationSourceID.AssessmentAdminScreen}))
            If intNewAssessmentID > 0 Then
                CopyAttachments(intOriginalAssessmentID, intNewAssessmentID)
                CheckOutAssessment(intNewAssessmentID)
                Return True
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin CopyToNewAssessment", eErrorLevel.High)
        End Try

        Return False

    End Function

    ''' <summary>Copy the assessment and increment the version number</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function CreateNewVersion(ByVal intOriginalAssessmentID As Integer, ByVal strNewVersion As String, ByVal blnTempSpec As Boolean, Optional ByVal pValidToDate As Date = #12:00:00 AM#, Optional rationale As String = Nothing) As Boolean
        ' The default pValidToDate, #12:00:00 AM#, is the minimum Date value. The copy is made
        ' with NewVersion True and the caller-supplied version string, which GetNewVersionNo can
        ' produce. The rationale goes both to the copy and, for temp specs, to the temp-spec
        ' update.
        Try
            Dim intNewAssessmentID As Integer = 0
            intNewAssessmentID = CInt(myDb.ExecuteScalar("APP_Assessment_Copy", New With {.AssessmentID = intOriginalAssessmentID, .UserID = Me.UserID, .NewVersion = True, .VersionNo = strNewVersion, .AssessmentCreationSourceID = eAssessmentCreationSourceID.AssessmentAdminScreen, .Rationale = rationale}))
            If intNewAssessmentID > 0 Then
                ' A temp-spec version gets its valid-to date and rationale recorded but no
                ' attachment copy. A normal version gets the source's attachments. Both paths then
                ' check out the new version to the current user.
                If blnTempSpec Then
                    myDb.ExecuteNonQuery("UP_Assessment_TempSpec", New With {.AssessmentID = intNewAssessmentID, .ValidTo = pValidToDate, .RationaleForExistence = rationale}, 0)
                Else
                    CopyAttachments(intOriginalAssessmentID, intNewAssessmentID)        ' blnTempSpec not supported
                End If
                CheckOutAssessment(intNewAssessmentID)
                Return True
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin CreateNewVersion", eErrorLevel.High)
        End Try

        Return False

    End Function

    ''' <summary>Get the version number of the new version being created</summary>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Public Function GetNewVersionNo(ByVal intOriginalAssessmentID As Integer, Optional ByVal blnTempSpec As Boolean = False) As String
        ' Builds the next version string from the current one. Nothing is returned when the
        ' current version has no dot and is not numeric, and also on any error.
        Dim strNewVersionNo As String = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Assessment_GetVersion"
            cmd.Parameters.AddWithValue("@AssessmentID", intOriginalAssessmentID)
            Dim strVersion As String = ConvString(cmd.ExecuteScalar)
            ' InStrRev counts from 1, so inti - 1 is the length of the part before the last dot,
            ' and Substring(inti) starts just after it. For "3.2": inti = 2, strRoot = "3",
            ' strTemp = "2".
            If InStrRev(strVersion, ".") > 0 Then
                Dim inti As Integer = InStrRev(strVersion, ".")
                Dim strRoot As String = strVersion.Substring(0, inti - 1)
                Dim strTemp As String = strVersion.Substring(inti)
                ' A normal version bumps the part before the last dot and resets the tail, so
                ' "3.2" becomes "4.0". A non-numeric root such as "A.2" restarts at "1.0".
                If Not blnTempSpec Then
                    If IsNumeric(strRoot) Then
                        strNewVersionNo = CStr(Val(strRoot) + 1) + ".0"
                    Else
                        strNewVersionNo = "1.0"
                    End If
                Else
                    ' A temp spec bumps only the part after the last dot, so "3.2" becomes "3.3"
                    ' and "1.2.3" becomes "1.2.4". A non-numeric tail such as "3.x" becomes "3.1".
                    If IsNumeric(strTemp) Then
                        strNewVersionNo = strRoot + "." + CStr(Val(strTemp) + 1)
                    Else
                        strNewVersionNo = strRoot + ".1"
                    End If
                End If
            Else
                ' With no dot, "3" becomes FormatNumber(4, 1), which is "4.0" with the current
                ' culture's decimal separator, or "3.1" for a temp spec.
                If IsNumeric(strVersion) Then
                    If Not blnTempSpec Then
                        strNewVersionNo = FormatNumber(Val(strVersion) + 1, 1)
                    Else
                        strNewVersionNo = strVersion + ".1"
                    End If
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetNewVersionNo", eErrorLevel.Low)
        End Try

        Return strNewVersionNo

    End Function

    ''' <summary>Get the command listing the user's assessments of the given type</summary>
    ''' <returns>SqlCommand</returns>
    ''' <remarks></remarks>
    Public Function GetMyAssessmentsCommand(ByVal intAssessmentType As Integer,
                                            Optional hideExternallyControlledAssessments As Boolean = False) As SqlClient.SqlCommand
        ' The command is built but not executed; the caller runs it, for example to fill a combo,
        ' and owns disposing it. If setup throws, the partly set-up command is still returned
        ' after logging.
        Dim cmd As New SqlClient.SqlCommand
        Try
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Assessment_AdminComboUser"
            cmd.Parameters.AddWithValue("@AssessmentTypeID", intAssessmentType)
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.Parameters.AddWithValue("@hideExternal", hideExternallyControlledAssessments)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetMyAssessmentsCommand", eErrorLevel.Medium)
        End Try
        Return cmd

    End Function

    ''' <summary>Get the command listing the system assessments of the given type</summary>
    ''' <returns>SqlCommand</returns>
    ''' <remarks></remarks>
    Public Function GetSysAssessmentsCommand(ByVal intAssessmentType As Integer) As SqlClient.SqlCommand
        ' Unlike GetMyAssessmentsCommand, no @UserID is added, so the procedure receives only the
        ' type. The caller executes the returned command.
        Dim cmd As New SqlClient.SqlCommand
        Try
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Assessment_AdminComboSys"
            cmd.Parameters.AddWithValue("@AssessmentTypeID", intAssessmentType)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetSysAssessmentsCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetFilteredAssessments(ByVal assessmentTypeID As Integer,
                                           ByVal assessmentStatus As eAssessmentStatus,
                                           ByVal isTempSpec As Boolean,
                                           ByVal content As clsReportFilterContent,
                                           ByVal searchText As String) As DataTable

        Try

            ' A non-empty search is wrapped in % wildcards, so "pump" is sent as "%pump%". An
            ' empty or null search is sent as Nothing, which SqlClient treats as not supplied, so
            ' the procedure's default applies.
            If Not String.IsNullOrEmpty(searchText) Then
                searchText = "%" & searchText & "%"
            Else
                searchText = Nothing
            End If

            Dim isFilterApplied As Boolean = False
            ' ApplyFilter runs before the list query, and @IsFilterApplied tells the procedure
            ' whether it did. When content is Nothing or has no filter, the flag stays False.
            If Not content Is Nothing Then
                If content.IsFilterApplied Then
                    Dim reportManipulator As New clsReportFilter(UserID)
                    reportManipulator.ApplyFilter(content)
                    isFilterApplied = True
                End If
            End If

            ' The Using block disposes the command even on the early Return inside it. Any failure
            ' is logged and returns Nothing.
            Using cmd As New SqlClient.SqlCommand("QRY_Assessment_ComboFiltered", myDb.cnn)
                cmd.CommandType = CommandType.StoredProcedure
                cmd.Parameters.AddWithValue("@UserID", UserID)
                cmd.Parameters.AddWithValue("@AssessmentTypeID", assessmentTypeID)
                cmd.Parameters.AddWithValue("@AssessmentStatusID", assessmentStatus)
                cmd.Parameters.AddWithValue("@IsTempSpec", isTempSpec)
                cmd.Parameters.AddWithValue("@IsFilterApplied", isFilterApplied)
                cmd.Parameters.AddWithValue("@SearchText", searchText)
                Return OpenDataTable(cmd)
            End Using

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetFilteredAssessments", eErrorLevel.Medium)
            Return Nothing
        End Try

    End Function

    ''' <summary>Get the command listing all assessments of the given type</summary>
    ''' <returns>SqlCommand</returns>
    ''' <remarks></remarks>
    Public Function GetAllAssessmentsCommand(ByVal intAssessmentType As Integer,
                                             Optional ByVal blnExcludeUnusedAssessments As Boolean = False,
                                             Optional ByVal DateFrom As DateTime? = Nothing,
                                             Optional ByVal DateTo As DateTime? = Nothing) As SqlClient.SqlCommand
        ' The command is returned unexecuted for the caller to bind.
        Dim cmd As New SqlClient.SqlCommand
        Try
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Assessment_AdminComboAll"
            With cmd
                .Parameters.AddWithValue("@AssessmentTypeID", intAssessmentType)
                .Parameters.AddWithValue("@ExcludeUnusedAssessments", blnExcludeUnusedAssessments)
                ' A date left at Nothing goes in with a Nothing value, which SqlClient treats as
                ' not supplied, so the procedure's default is used for that bound.
                .Parameters.AddWithValue("@DateFrom", DateFrom)
                .Parameters.AddWithValue("@DateTo", DateTo)
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAllAssessmentsCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function

    Public Function GetTypeSourceCommand(ByVal intAssessmentID As Integer) As SqlClient.SqlCommand
        Dim cmd As New SqlClient.SqlCommand
        Try
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_AssessmentTarget_SourceCommand"
            With cmd
                .Parameters.AddWithValue("@AssessmentID", intAssessmentID)
                Dim strCmdName As String = ConvString(.ExecuteScalar)
                ' An empty name makes the method return Nothing, so callers must check before
                ' executing.
                If strCmdName = "" Then
                    cmd = Nothing
                Else
                    ' cmd is replaced here, so the first command is no longer referenced. If an
                    ' exception occurs later, whichever command cmd holds at that point is
                    ' returned after logging.
                    cmd = New SqlClient.SqlCommand
                    cmd.Connection = myDb.cnn
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.CommandText = strCmdName

                    ' SqlCommandBuilder.DeriveParameters asks the server for the procedure's
                    ' parameter list, which costs a server round trip each time this method runs.
                    SqlClient.SqlCommandBuilder.DeriveParameters(cmd)
                    ' Only input parameters are considered, and only @UserID is filled. Any other
                    ' inputs are left without a value for the caller to set before executing.
                    For j As Integer = 0 To cmd.Parameters.Count - 1
                        If cmd.Parameters(j).Direction <> ParameterDirection.Input Then Continue For
                        Dim strValue As String = cmd.Parameters(j).ParameterName
                        Select Case strValue
                            Case "@UserID" : cmd.Parameters(j).Value = UserID
                        End Select
                    Next
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetTypeSourceCommand", eErrorLevel.Medium)
        End Try
        Return cmd

    End Function

    Public Function GetAssessmentGUID(ByVal intAssessmentID As Integer) As Guid
        Dim obj As Object
        Dim result As New Guid
        Try
            Using cmd As New SqlClient.SqlCommand
                cmd.Connection = myDb.cnn
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = "QRY_Assessment_GetGUID"
                With cmd
                    .Parameters.AddWithValue("@AssessmentID", intAssessmentID)
                    obj = .ExecuteScalar
                    ' No row gives New Guid. A DBNull result fails the CType cast and is caught,
                    ' which also leaves result at New Guid.
                    result = If(obj Is Nothing, New Guid, CType(obj, Guid))
                End With
            End Using
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAssessmentGUID", eErrorLevel.Low)
        End Try
        Return result
    End Function

    ''' <summary>Is the assessment's lock controlled externally?</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function IsControlledExternally(AssessmentID As Object) As Boolean

        ' AssessmentID is typed Object and passed straight through as the parameter value, so both
        ' Integer and boxed IDs are accepted.
        Dim blnResult As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand()

            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Assessment_IsControlledExternally"

            cmd.Parameters.AddWithValue("@AssessmentID", AssessmentID)
            ' The scalar is turned into text and parsed. Boolean.TryParse accepts "True" or
            ' "False" in any case, and CStr(True) gives "True". Anything that does not parse, and
            ' any error, gives False.
            If Not Boolean.TryParse(CStr(cmd.ExecuteScalar()), blnResult) Then
                blnResult = False
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin IsControlledExternally", eErrorLevel.Medium)
        End Try

        Return blnResult

    End Function

    ''' <summary>Is the assessment checked out?</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function IsCheckedOut(intAssessmentID As Object) As Boolean
        ' Any current lock row counts, whichever user holds it. Errors give False, which
        ' CheckOutAssessment then reads as not checked out.
        Dim blnResult As Boolean = False
        Try
            Dim dt As DataTable
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_RecordLock_ObjectCurrent"
            cmd.Parameters.AddWithValue("@ObjectName", "QMS_Assessment")
            ' CInt converts the Object argument, so a non-numeric value throws here and the method
            ' returns False after logging.
            cmd.Parameters.AddWithValue("@RowGUID", GetAssessmentGUID(CInt(intAssessmentID)))
            dt = OpenDataTable(cmd)
            If dt.Rows.Count > 0 Then
                blnResult = True
            End If
            dt.Dispose()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin IsCheckedOut", eErrorLevel.Medium)
        End Try

        Return blnResult
    End Function

    ''' <summary>Is the assessment checked out by this user?</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function IsCheckedOutByMe(intAssessmentID As Object) As Boolean
        ' Returns True as soon as one current lock row belongs to this instance's UserID. For
        ' example, with locks held by users 7 and 9, an instance for user 9 gets True and one for
        ' user 12 gets False.
        Dim blnResult As Boolean = False
        Try
            Dim dt As DataTable
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_RecordLock_ObjectCurrent"
            cmd.Parameters.AddWithValue("@ObjectName", "QMS_Assessment")
            cmd.Parameters.AddWithValue("@RowGUID", GetAssessmentGUID(CInt(intAssessmentID)))
            dt = OpenDataTable(cmd)
            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    ' dr("UserID") is an Object, so this comparison is late-bound. A DBNull UserID
                    ' would throw and be caught, leaving False.
                    If dr("UserID") = UserID Then
                        blnResult = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin IsCheckedOutByMe", eErrorLevel.Medium)
        End Try

        Return blnResult

    End Function

    ''' <summary>Create check out record for the assessment</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function CheckOutAssessment(ByVal intAssessmentID As Integer) As Boolean

        ' Nothing is written and False is returned when the assessment is controlled externally or
        ' already has any current lock. That includes a lock held by this same user, so a repeat
        ' checkout also returns False.
        Dim blnSuccess As Boolean = False
        Try
            If IsControlledExternally(intAssessmentID) Then Return blnSuccess
            If IsCheckedOut(intAssessmentID) Then Return blnSuccess
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "APP_RecordLock_CheckOut"
            cmd.Parameters.AddWithValue("@ObjectName", "QMS_Assessment")
            ' The GUID is looked up again here rather than reused from IsCheckedOut; the lock is
            ' written against that GUID and this instance's UserID.
            cmd.Parameters.AddWithValue("@RowGUID", GetAssessmentGUID(intAssessmentID))
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.ExecuteNonQuery()
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin CheckOutAssessment", eErrorLevel.Medium)
        End Try

        Return blnSuccess

    End Function

    ''' <summary>Create a check out record for the assessment and set the lock status</summary>
    Public Sub AddCompleteRecordLock(assessmentId As Integer, lockStatus As eLockStatus)
        Try
            ' Unlike CheckOutAssessment, there is no external-control or existing-lock check
            ' before the call. Errors are logged and not reported back, since this is a Sub.
            myDb.ExecuteNonQuery("UP_Assessment_AddLockStatus", New With {.AssessmentID = assessmentId, .LockStatus = lockStatus, .UserID = Me.UserID}, 0)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin AddCompleteRecordLock", eErrorLevel.Medium)
        End Try
    End Sub

    ''' <summary>Terminate the check out lock for the assessment</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function CheckIn(ByVal assessmentId As Integer) As Boolean
        ' Writes CheckIn to the current lock chosen by GetCurrentRecordLockID. When no lock
        ' exists, nothing is written and True is still returned.
        Return UpdateRecordLock(assessmentId, eLockStatus.CheckIn)
    End Function

    ''' <summary>
    ''' Picks the lock that status updates act on: the current user's own lock if there is one,
    ''' otherwise the first current lock returned. For rows (user 7, lock 40) and (user 9, lock 41):
    ''' user 9 gets 41, user 12 gets 40, and no rows give 0.
    ''' </summary>
    Private Function GetCurrentRecordLockID(intAssessmentID As Integer) As Integer
        Dim intResult As Integer = 0
        Try
            Dim dt As DataTable
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_RecordLock_ObjectCurrent"
            cmd.Parameters.AddWithValue("@ObjectName", "QMS_Assessment")
            cmd.Parameters.AddWithValue("@RowGUID", GetAssessmentGUID(intAssessmentID))
            dt = OpenDataTable(cmd)
            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    If dr("UserID") = UserID Then
                        intResult = CInt(dr("RecordLockID"))
                        Exit For
                    End If
                Next
                ' Only reached when no row matched the current user. Falling back to the first row
                ' is what lets sign-off and rejection terminate another user's lock.
                If intResult = 0 Then
                    intResult = CInt(dt.Rows(0)("RecordLockID"))
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin SaveCheckOut", eErrorLevel.Medium)
        End Try

        Return intResult
    End Function


    ''' <summary>Save the current state of the assessment with a check out record</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function UpdateRecordLock(ByVal intAssessmentID As Integer, ByVal pLockStatus As eLockStatus) As Boolean

        Dim blnSuccess As Boolean = False
        Try
            ' A zero lock ID means nothing is updated, yet the method still returns True. Only an
            ' exception gives False.
            Dim intLockID As Integer = GetCurrentRecordLockID(intAssessmentID)
            If intLockID > 0 Then
                Dim cmd As New SqlClient.SqlCommand
                cmd.Connection = myDb.cnn
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = "UP_RecordLock_Status"
                cmd.Parameters.AddWithValue("@RecordLockID", intLockID)
                ' The enum is converted to its integer code, which is the value stored.
                cmd.Parameters.AddWithValue("@LockStatus", CInt(pLockStatus))
                cmd.ExecuteNonQuery()
            End If
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin UpdateRecordLock", eErrorLevel.Medium)
        End Try

        Return blnSuccess

    End Function

    ''' <summary>Update the status of the assessment</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function UpdateAssessmentStatus(ByVal intAssessmentID As Integer, ByVal pAssessmentStatus As eAssessmentStatus) As Boolean

        ' The status is written before the shelved alert is raised. Alert_Shelved logs its own
        ' failures, and its result is ignored, so an alert failure does not change the True
        ' returned here.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_Assessment_Status"
            cmd.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
            cmd.Parameters.AddWithValue("@AssessmentStatusID", CInt(pAssessmentStatus))
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.ExecuteNonQuery()
            If pAssessmentStatus = eAssessmentStatus.Shelved Then
                Alert_Shelved(intAssessmentID)
            End If
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin UpdateAssessmentStatus", eErrorLevel.Medium)
        End Try

        Return blnSuccess

    End Function

    ''' <summary>Get the status of the assessment</summary>
    ''' <returns>enum</returns>
    ''' <remarks></remarks>
    Public Function GetAssessmentStatus(ByVal intAssessmentID As Integer) As eAssessmentStatus

        ' Status starts at the enum's zero value, UnSpecified, so an exception also returns
        ' UnSpecified. A positive value is cast without a range check, so an ID with no enum
        ' member comes back as that bare number.
        Dim workingId As Integer
        Dim Status As eAssessmentStatus
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Assessment_GetAssessmentStatus"
            cmd.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
            workingId = CInt(NullToZero(cmd.ExecuteScalar))
            If workingId > 0 Then
                Status = CType(workingId, eAssessmentStatus)
            Else
                Status = eAssessmentStatus.UnSpecified
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAssessmentStatus", eErrorLevel.Medium)
        End Try

        Return Status

    End Function

    ''' <summary>Create an alert for the Shelved status</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Private Function Alert_Shelved(ByVal intAssessmentID As Integer) As Boolean
        ' Expects two result sets: the first holds the assessment's name and version, the second
        ' the recipients. No assessment row or no recipients means no alert is created, and the
        ' function ends without a Return, so it gives False.
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Assessment_AlertShelved"
            cmd.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
            Dim dsAlert As DataSet = OpenDataSet(cmd, False)
            Dim dt As DataTable = dsAlert.Tables(0)
            If dt.Rows.Count > 0 Then
                Dim sb As New StringBuilder
                Dim dr As DataRow = dt.Rows(0)
                sb.AppendLine("The following assessment has been shelved:")
                sb.AppendLine("Assessment: " & dr("AssessmentName"))
                sb.AppendLine("Version: " & dr("Version"))
                ' Date.Now is this machine's local time when the alert is built, not a time read
                ' from the database.
                sb.AppendLine("Date shelved: " & Date.Now)
                Dim dtSendTo As DataTable = dsAlert.Tables(1)
                If dtSendTo.Rows.Count > 0 Then
                    Dim ca As New clsActiveAlert
                    ' FormatSendTo receives the recipient table before Subject and Message are
                    ' set, and CreateAlert's result becomes this method's result.
                    ca.FormatSendTo(dtSendTo)
                    ca.Subject = "Assessment Shelved Alert"
                    ca.Message = sb.ToString
                    Return ca.CreateAlert()
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin UpdateAssessmentStatus", eErrorLevel.Low)
        End Try

    End Function

    ''' <summary>Determine if this assessment can be checked out</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function CanAssessmentBeCheckedOut(ByVal assessmentID As Integer) As Boolean

        ' Checks run in order and the first one that decides wins. Any current lock refuses, even
        ' for a level 1 user. Level 1 users and users allowed to check out active assessments are
        ' then accepted. Everyone else is refused only when the assessment is Active, requires
        ' sign-off and has no linked active version. For example, an Active sign-off assessment
        ' with one linked active version can be checked out.
        Dim user As New clsUser

        If IsCheckedOut(assessmentID) Then
            Return False
        ElseIf user.GetUserLevel(UserID) = 1 Then
            Return True
        ElseIf user.CanCheckOutActiveAssessments(UserID) Then
            Return True
        ElseIf GetAssessmentStatus(assessmentID) = eAssessmentStatus.Active And AssessmentRequireSignOff(assessmentID) And GetLinkedActiveAssessmentCount(assessmentID) = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>Does this assessment require sign off?</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function AssessmentRequireSignOff(ByVal intAssessmentID As Integer) As Boolean

        Try
            Dim blnResult As Boolean = False
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Assessment_GetRequireSignOff"
            cmd.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
            ' CBool of a Nothing result gives False. A DBNull throws and is logged, and the
            ' function then ends without a Return, so it also gives False.
            blnResult = CBool(cmd.ExecuteScalar)
            Return blnResult
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin AssessmentRequireSignOff", eErrorLevel.Medium)
        End Try

    End Function

    Public Function IsReadyForFinalSignOff(assessmentID As Integer) As Boolean

        Try
            Dim blnResult As Boolean = False
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Assessment_IsReadyForFinalSignOff"
            ' Parameters are set by name after DeriveParameters, so the procedure must declare
            ' @AssessmentID and @UserID. A missing name throws, and the method ends with False.
            DeriveParameters(cmd)
            cmd.Parameters("@AssessmentID").Value = assessmentID
            cmd.Parameters("@UserID").Value = UserID
            blnResult = CBool(cmd.ExecuteScalar)
            Return blnResult
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin IsReadyForFinalSignOff", eErrorLevel.Medium)
        End Try

    End Function

    ''' <summary>Sign off on this assessment</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function SignOffAssessment(ByVal intAssessmentID As Integer, Optional ByVal strComments As String = "") As Boolean

        Dim blnSuccess As Boolean = False
        Try
            ' And evaluates both calls. When another user holds the lock, that lock is marked
            ' CheckOutTerminated first, because CheckOutAssessment refuses while any current lock
            ' exists. As this user holds no lock, GetCurrentRecordLockID picks the first current
            ' lock.
            If Not IsCheckedOutByMe(intAssessmentID) And IsCheckedOut(intAssessmentID) Then
                UpdateRecordLock(intAssessmentID, eLockStatus.CheckOutTerminated)
            End If
            ' Checked again after the termination, so the current user takes the checkout before
            ' any status change.
            If Not IsCheckedOutByMe(intAssessmentID) Then
                CheckOutAssessment(intAssessmentID)
            End If
            ' Full sign-off sets the status to Active, records the sign-off with the comments and
            ' the signing user, then marks the lock SignedOff. When the assessment is not ready,
            ' it becomes Partial_Sign_Off and the lock is marked PartialSignOff.
            If IsReadyForFinalSignOff(intAssessmentID) Then 'Can do full signoff.
                ' If the status update fails, no sign-off is recorded and the lock is left alone.
                ' The method still returns True, because blnSuccess reflects only the absence of
                ' an exception.
                If UpdateAssessmentStatus(intAssessmentID, eAssessmentStatus.Active) Then
                    Dim cmd As New SqlClient.SqlCommand
                    cmd.Connection = myDb.cnn
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.CommandText = "UP_Assessment_SignOff"
                    cmd.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
                    ' ZeroLenToNull is applied to the comments; the default argument is "".
                    cmd.Parameters.AddWithValue("@SignOff_Comments", ZeroLenToNull(strComments))
                    cmd.Parameters.AddWithValue("@UserID", UserID)
                    cmd.ExecuteNonQuery()
                    UpdateRecordLock(intAssessmentID, eLockStatus.SignedOff)
                End If
            Else
                UpdateAssessmentStatus(intAssessmentID, eAssessmentStatus.Partial_Sign_Off)
                UpdateRecordLock(intAssessmentID, eLockStatus.PartialSignOff)
            End If
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin SignOffAssessment", eErrorLevel.High)
        End Try

        Return blnSuccess

    End Function

    ''' <summary>Reject sign off of this assessment</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function RejectSignOff(ByVal intAssessmentID As Integer, ByVal strComments As String) As Boolean

        ' Takes over the lock the same way as SignOffAssessment, then records the rejection only
        ' if the status change to Reject_Sign_Off succeeds.
        Dim blnSuccess As Boolean = False
        Try
            If Not IsCheckedOutByMe(intAssessmentID) And IsCheckedOut(intAssessmentID) Then
                UpdateRecordLock(intAssessmentID, eLockStatus.CheckOutTerminated)
            End If
            If Not IsCheckedOutByMe(intAssessmentID) Then
                CheckOutAssessment(intAssessmentID)
            End If
            If UpdateAssessmentStatus(intAssessmentID, eAssessmentStatus.Reject_Sign_Off) Then
                ' The lock is marked RejectedSignOff before the sign-off procedure runs and
                ' CheckIn after it, so the same lock receives two status writes in turn.
                UpdateRecordLock(intAssessmentID, eLockStatus.RejectedSignOff)
                Dim cmd As New SqlClient.SqlCommand
                cmd.Connection = myDb.cnn
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = "UP_Assessment_SignOff"
                cmd.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
                cmd.Parameters.AddWithValue("@SignOff_Comments", ZeroLenToNull(strComments))
                ' Uses the same procedure as sign-off, but @UserID is sent as DBNull, so only the
                ' comments and the assessment ID carry values.
                cmd.Parameters.AddWithValue("@UserID", DBNull.Value)
                cmd.ExecuteNonQuery()
                UpdateRecordLock(intAssessmentID, eLockStatus.CheckIn)
            End If
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin RejectSignOff", eErrorLevel.High)
        End Try

        Return blnSuccess

    End Function

#End Region

#Region " Assessment Targets "

    ''' <summary>Get all assessment targets for the given assessment</summary>
    ''' <returns>datatable</returns>
    ''' <remarks></remarks>
    Public Function GetAssessmentTargets(ByVal intAssessmentID As Integer) As DataTable

        ' The AssessmentID default lets rows added in the grid belong to this assessment without
        ' the caller setting it.
        Dim myData As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_AssessmentTarget_AdminList"
            cmd.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
            myData = OpenDataTable(cmd)
            myData.Columns("AssessmentID").DefaultValue = intAssessmentID
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAssessmentTargets", eErrorLevel.High)
        End Try

        Return myData

    End Function

    ''' <summary>Save the assessment target</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function SaveAssessmentTarget(ByVal dtTargets As DataTable) As Boolean
        ' Parameters are rebuilt from the table's columns for every row. Lookup_ columns are
        ' skipped so they are not sent as arguments. Unchanged rows still build parameters but are
        ' not executed.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            Dim dr As DataRow
            Dim dc As DataColumn
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_AssessmentTarget"
            For Each dr In dtTargets.Rows
                If dr.RowState = DataRowState.Deleted Then Continue For
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@UserID", UserID)
                For Each dc In dtTargets.Columns
                    If dc.ColumnName.StartsWith("Lookup_") Then Continue For
                    cmd.Parameters.AddWithValue("@" & dc.ColumnName, dr(dc.ColumnName))
                Next
                Select Case dr.RowState
                    Case DataRowState.Added, DataRowState.Modified
                        Dim intAssessmentTargetID As Integer = CInt(cmd.ExecuteScalar)
                        ' A zero or negative returned ID stops the loop and returns False; targets
                        ' saved before it stay saved.
                        If Not intAssessmentTargetID > 0 Then Exit Function
                End Select
            Next
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin SaveAssessmentTarget", eErrorLevel.High)
        End Try

        Return blnSuccess

    End Function

    ''' <summary>Delete the assessment target</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function DeleteAssessmentTarget(ByVal intAssessmentTargetID As Integer) As Boolean

        ' True means the procedure ran without error. The deletion runs immediately, separate from
        ' any Save call.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_AssessmentTarget_Delete"
            cmd.Parameters.AddWithValue("@AssessmentTargetID", intAssessmentTargetID)
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.ExecuteNonQuery()
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin DeleteAssessmentTarget", eErrorLevel.Medium)
        End Try

        Return blnSuccess

    End Function

#End Region

#Region " Assessment Header "

    ''' <summary>Get all assessment headers for the given assessment type</summary>
    ''' <returns>datatable</returns>
    ''' <remarks></remarks>
    Public Function GetAssessmentHeader(ByVal intAssessmentTypeID As Integer, ByVal intAssessmentID As Integer) As DataTable

        ' A positive assessment ID narrows the list to that assessment's headers. Zero or less
        ' sends DBNull, giving the headers of the assessment type alone.
        Dim myData As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentHeader_AdminList"
                .Parameters.AddWithValue("@AssessmentTypeID", intAssessmentTypeID)
                If intAssessmentID > 0 Then
                    .Parameters.AddWithValue("@AssessmentID", intAssessmentID)
                Else
                    .Parameters.AddWithValue("@AssessmentID", DBNull.Value)
                End If
            End With
            myData = OpenDataTable(cmd)
            myData.Columns("AssessmentTypeID").DefaultValue = intAssessmentTypeID
            ' IIf evaluates both branches and returns Object, so the default is either the ID or
            ' DBNull, matching the parameter sent above.
            myData.Columns("AssessmentID").DefaultValue = IIf(intAssessmentID > 0, intAssessmentID, DBNull.Value)
            myData.Columns("ResponseRequired").DefaultValue = False
            myData.Columns("ClearForNewCheck").DefaultValue = True
            myData.Columns("Hide").DefaultValue = False
            myData.Columns("HideFromReports").DefaultValue = False
            ' AllowMultiSelect, MatchRepeatCheck and VariableItem are set only when the procedure
            ' returns them. The other columns here are required, and a missing one throws and is
            ' logged.
            If myData.Columns.Contains("AllowMultiSelect") Then
                myData.Columns("AllowMultiSelect").DefaultValue = False
            End If
            myData.Columns("AllowEdit").DefaultValue = True
            If myData.Columns.Contains("MatchRepeatCheck") Then
                myData.Columns("MatchRepeatCheck").DefaultValue = False
            End If
            myData.Columns("AllowCopy").DefaultValue = False
            If myData.Columns.Contains("VariableItem") Then
                myData.Columns("VariableItem").DefaultValue = False
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAssessmentHeader", eErrorLevel.High)
        End Try

        Return myData

    End Function

    ''' <summary>Save the assessment header</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function SaveAssessmentHeader(ByVal dtHeader As DataTable) As Boolean
        ' Unlike the target and constraint saves, every column, including any Lookup_ column, is
        ' sent as a parameter. The table's columns therefore have to match the procedure's
        ' parameters, or SQL Server rejects the call.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            Dim dr As DataRow
            Dim dc As DataColumn
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_AssessmentHeader"
            For Each dr In dtHeader.Rows
                If dr.RowState = DataRowState.Deleted Then Continue For
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@UserID", UserID)
                For Each dc In dtHeader.Columns
                    cmd.Parameters.AddWithValue("@" & dc.ColumnName, dr(dc.ColumnName))
                Next
                Select Case dr.RowState
                    Case DataRowState.Added, DataRowState.Modified
                        Dim intAssessmentHeaderID As Integer = CInt(cmd.ExecuteScalar)
                        ' Stops at the first non-positive header ID and returns False; earlier
                        ' rows stay saved.
                        If Not intAssessmentHeaderID > 0 Then Exit Function
                End Select
            Next
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin SaveAssessmentHeader", eErrorLevel.High)
        End Try

        Return blnSuccess

    End Function

    ''' <summary>Delete the assessment header</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function DeleteAssessmentHeader(ByVal intAssessmentHeaderID As Integer) As Boolean

        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_AssessmentHeader_Delete"
            cmd.Parameters.AddWithValue("@AssessmentHeaderID", intAssessmentHeaderID)
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.ExecuteNonQuery()
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin DeleteAssessmentHeader", eErrorLevel.Medium)
        End Try

        Return blnSuccess

    End Function

#End Region

#Region " Assessment Question "

    ''' <summary>Get list of parent questions for given assessment</summary>
    ''' <returns>SqlCommand</returns>
    ''' <remarks></remarks>
    Public Function GetParentQuestionsCommand(ByVal intAssessmentID As Integer) As SqlClient.SqlCommand

        ' Returned unexecuted for the caller to bind; only @AssessmentID is set.
        Dim cmd As New SqlClient.SqlCommand
        Try
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_AssessmentQuestion_ParentCombo"
            cmd.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetParentQuestionsCommand", eErrorLevel.Medium)
        End Try

        Return cmd

    End Function

    ''' <summary>
    ''' A null assessmentQuestionId is set as the parameter value, which SqlClient treats as not
    ''' supplied, so the procedure's default applies.
    ''' </summary>
    Public Function GetAssessmentQuestions(assessmentId As Integer, Optional ByVal assessmentQuestionId As Integer? = Nothing) As DataTable

        Dim myData As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_AssessmentQuestion_AdminList"
                ' The parameter list is derived from the server, so @AssessmentQuestionID is set
                ' only when the procedure declares it, while @AssessmentID must exist or the call
                ' throws.
                SqlCommandBuilder.DeriveParameters(cmd)
                .Parameters("@AssessmentID").Value = assessmentId
                If .Parameters.Contains("@AssessmentQuestionID") Then
                    .Parameters("@AssessmentQuestionID").Value = assessmentQuestionId
                End If
            End With
            myData = OpenDataTable(cmd)
            myData.Columns("AssessmentID").DefaultValue = assessmentId
            ' New rows default to parent-question level and to this assessment.
            myData.Columns("QuestionLevelID").DefaultValue = eAssessmentQuestionLevel.Parent_Question
            ' Looping over the returned columns sets the False default only on flags that are
            ' present, so a missing flag column causes no error.
            For Each dc As DataColumn In myData.Columns
                Select Case dc.ColumnName
                    Case "HasSamples",
                         "ResponseRequired",
                         "Hide",
                         "BackfillResponse",
                         "UpdateOverallQAFlag",
                         "ChartQuestion",
                         "HideFromReports",
                         "IsQuestionGroup"
                        dc.DefaultValue = False
                End Select
            Next
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAssessmentQuestions", eErrorLevel.High)
        End Try

        Return myData

    End Function

    ''' <summary>
    ''' Both IDs are nullable and go through NothingToDBNull. The procedure's scalar is converted
    ''' with CBool. An error returns False, the same answer as a rejected parent change.
    ''' </summary>
    Public Function IsSafeFromRecursion(assessmentQuestionID As Integer?, newParentAssessmentQuestionID As Integer?) As Boolean

        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_AssessmentQuestion_IsSafeFromRecursion"
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.Parameters.AddWithValue("@AssessmentQuestionID", SystemGlobals.NothingToDBNull(assessmentQuestionID))
            cmd.Parameters.AddWithValue("@NewParentID", SystemGlobals.NothingToDBNull(newParentAssessmentQuestionID))
            Return CBool(cmd.ExecuteScalar())
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin IsSafeFromRecursion", eErrorLevel.Low)
            Return False
        End Try

    End Function

    ''' <summary>Save the assessment Question</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function SaveAssessmentQuestion(ByVal dtQuestions As DataTable) As Boolean
        ' Follows the same flow as SaveAssessment: parameters are prepared once, refilled for each
        ' added or modified row, and @UserID is set after FillParameters so the row cannot
        ' override it.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            Dim dr As DataRow
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_AssessmentQuestion"
            DeriveParameters(cmd)
            For Each dr In dtQuestions.Rows
                If Not (dr.RowState = DataRowState.Added) And Not (dr.RowState = DataRowState.Modified) Then
                    Continue For
                End If
                FillParameters(cmd, dr)
                cmd.Parameters("@UserID").Value = UserID
                Select Case dr.RowState
                    Case DataRowState.Added, DataRowState.Modified
                        Dim intAssessmentQuestionID As Integer = CInt(cmd.ExecuteScalar)
                        Select Case True
                            Case Not intAssessmentQuestionID > 0
                                Exit Function
                            ' A newly added question whose DataTypeID is 10 also gets
                            ' AppendDefaultConstraints. NullToZero is applied to DataTypeID first,
                            ' and And evaluates both parts. A non-positive ID exits first because
                            ' Select Case True takes the first true case.
                            Case (dr.RowState = DataRowState.Added) And
                                 (NullToZero(dr("DataTypeID")) = 10)
                                AppendDefaultConstraints(intAssessmentQuestionID)
                        End Select
                End Select
            Next
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin SaveAssessmentQuestion", eErrorLevel.High)
        End Try

        Return blnSuccess

    End Function

    ''' <summary>Delete the assessment Question</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function DeleteAssessmentQuestion(ByVal intAssessmentQuestionID As Integer) As Boolean

        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_AssessmentQuestion_Delete"
            cmd.Parameters.AddWithValue("@AssessmentQuestionID", intAssessmentQuestionID)
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.ExecuteNonQuery()
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin DeleteAssessmentQuestion", eErrorLevel.Medium)
        End Try

        Return blnSuccess

    End Function

    ''' <summary>Append the default questions for the assessment</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function AppendDefaultQuestions(ByVal intAssessmentID As Integer) As Boolean

        ' True means the procedure ran without error; the number of questions added is not
        ' reported.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "APP_AssessmentQuestion_DefaultQuestions"
            cmd.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
            cmd.ExecuteNonQuery()
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin AppendDefaultQuestions", eErrorLevel.Medium)
        End Try

        Return blnSuccess

    End Function

#End Region

#Region " Question Constraints "

    ''' <summary>Get all constraints for the given assessment question</summary>
    ''' <returns>datatable</returns>
    ''' <remarks></remarks>
    Public Function GetQuestionConstraints(ByVal intQuestionID As Integer) As DataTable

        ' The AssessmentQuestionID default ties new constraint rows to this question.
        Dim myData As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_AssessmentQuestionConstraint_AdminList"
            cmd.Parameters.AddWithValue("@AssessmentQuestionID", intQuestionID)
            myData = OpenDataTable(cmd)
            myData.Columns("AssessmentQuestionID").DefaultValue = intQuestionID
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetQuestionConstraints", eErrorLevel.High)
        End Try

        Return myData

    End Function

    ''' <summary>Save the question constraints</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function SaveQuestionConstraints(ByVal dtConstraints As DataTable) As Boolean
        ' Unlike the other saves, parameters are derived from the server once and only their
        ' values change per row. Extra columns in the table are therefore ignored instead of being
        ' sent.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            Dim dr As DataRow
            Dim dc As DataColumn
            Dim pm As SqlClient.SqlParameter
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_AssessmentQuestionConstraint"
            SqlCommandBuilder.DeriveParameters(cmd)
            For Each dr In dtConstraints.Rows
                If dr.RowState = DataRowState.Deleted Then Continue For
                For Each pm In cmd.Parameters
                    ' Every value is reset to Nothing before each row, so no value carries over
                    ' from the previous row. A parameter the row does not supply is then treated
                    ' by SqlClient as not supplied, and the procedure's default applies.
                    pm.Value = Nothing
                Next
                cmd.Parameters("@UserID").Value = UserID
                For Each dc In dtConstraints.Columns
                    ' Only columns whose "@" + name matches a derived parameter are copied, so
                    ' Lookup_ or display columns need no special handling here.
                    If cmd.Parameters.Contains("@" & dc.ColumnName) Then
                        cmd.Parameters("@" & dc.ColumnName).Value = dr(dc.ColumnName)
                    End If
                Next
                Select Case dr.RowState
                    Case DataRowState.Added, DataRowState.Modified
                        Dim intQuestionConstraintID As Integer = CInt(cmd.ExecuteScalar)
                        If Not intQuestionConstraintID > 0 Then Exit Function
                End Select
            Next
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin SaveQuestionConstraints", eErrorLevel.High)
        End Try

        Return blnSuccess

    End Function

    ''' <summary>Delete the question constraint</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function DeleteQuestionConstraint(ByVal intQuestionConstraintID As Integer) As Boolean

        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_AssessmentQuestionConstraint_Delete"
            cmd.Parameters.AddWithValue("@QuestionConstraintID", intQuestionConstraintID)
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.ExecuteNonQuery()
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin DeleteQuestionConstraint", eErrorLevel.Medium)
        End Try

        Return blnSuccess

    End Function

    ''' <summary>append the default constraints for the question</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function AppendDefaultConstraints(ByVal intQuestionID As Integer) As Boolean

        ' Called by SaveAssessmentQuestion right after a qualifying question is inserted, so the
        ' question ID already exists.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "APP_AssessmentQuestionConstraint_CustomLookup"
            cmd.Parameters.AddWithValue("@AssessmentQuestionID", intQuestionID)
            cmd.ExecuteNonQuery()
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin AppendDefaultConstraints", eErrorLevel.Medium)
        End Try

        Return blnSuccess

    End Function

#End Region

#Region " Assessment Constraints "

    ''' <summary>Get all assessment constraints for the given assessment</summary>
    ''' <returns>datatable</returns>
    ''' <remarks></remarks>
    Public Function GetAssessmentConstraints(ByVal intAssessmentID As Integer) As DataTable

        ' The AssessmentID default ties rows added in the grid to this assessment.
        Dim myData As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_AssessmentConstraint_AdminList"
            cmd.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
            myData = OpenDataTable(cmd)
            myData.Columns("AssessmentID").DefaultValue = intAssessmentID
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAssessmentConstraints", eErrorLevel.High)
        End Try

        Return myData

    End Function

    ''' <summary>Save the assessment constraints</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function SaveAssessmentConstraints(ByVal dt As DataTable) As Boolean
        ' Same per-row rebuild as SaveAssessmentTarget: Lookup_ columns are skipped, deleted rows
        ' are skipped, and the loop stops with False at the first non-positive ID.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            Dim dr As DataRow
            Dim dc As DataColumn
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_AssessmentConstraint"
            For Each dr In dt.Rows
                If dr.RowState = DataRowState.Deleted Then Continue For
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@UserID", UserID)
                For Each dc In dt.Columns
                    If dc.ColumnName.StartsWith("Lookup_") Then Continue For
                    cmd.Parameters.AddWithValue("@" & dc.ColumnName, dr(dc.ColumnName))
                Next
                Select Case dr.RowState
                    Case DataRowState.Added, DataRowState.Modified
                        Dim intAssessmentConstraintID As Integer = CInt(cmd.ExecuteScalar)
                        If Not intAssessmentConstraintID > 0 Then Exit Function
                End Select
            Next
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin SaveAssessmentConstraints", eErrorLevel.High)
        End Try

        Return blnSuccess

    End Function

    ''' <summary>Delete the assessment constraint</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function DeleteAssessmentConstraint(ByVal intAssessmentConstraintID As Integer) As Boolean

        ' True means the procedure ran without error.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_AssessmentConstraint_Delete"
            cmd.Parameters.AddWithValue("@AssessmentConstraintID", intAssessmentConstraintID)
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.ExecuteNonQuery()
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin DeleteAssessmentConstraint", eErrorLevel.Medium)
        End Try

        Return blnSuccess

    End Function

#End Region

#Region " Assessment Schedule "

    ''' <summary>Get all assessment Schedule for the given assessment</summary>
    ''' <returns>datatable</returns>
    ''' <remarks></remarks>
    Public Function GetAssessmentSchedule(ByVal intAssessmentID As Integer) As DataTable

        ' Also fills Lookup_ScheduleDays with readable day names built from the digit string in
        ' ScheduleDays.
        Dim myData As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_AssessmentSchedule_AdminList"
            cmd.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
            myData = OpenDataTable(cmd)
            myData.Columns("AssessmentID").DefaultValue = intAssessmentID
            '22986
            For Each o As Object In myData.Rows
                If Not IsNull(o("ScheduleDays")) Then
                    o("Lookup_ScheduleDays") = o("ScheduleDays")
                    ' Each digit 0-6 is replaced with a space and its DayOfWeek name, then
                    ' trimmed. For "135": "1" gives "Monday35", "3" gives "Monday Wednesday5", and
                    ' "5" gives "Monday Wednesday Friday". Day names contain no digits, so later
                    ' replacements leave earlier names intact.
                    For I As Integer = 0 To 6
                        o("Lookup_ScheduleDays") = o("Lookup_ScheduleDays").ToString _
                            .Replace(I.ToString, " " + CType(I, DayOfWeek).ToString) _
                            .Trim
                    Next
                    ' AcceptChanges keeps the derived lookup text from marking the row Modified.
                    ' Without it, SaveAssessmentSchedule would resend every row that has days.
                    o.AcceptChanges()
                End If
            Next
            ' 22986 end
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAssessmentSchedule", eErrorLevel.High)
        End Try

        Return myData

    End Function

    ''' <summary>Save the assessment Schedule</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function SaveAssessmentSchedule(ByVal dt As DataTable) As Boolean
        ' Lookup_ columns are skipped, so the readable day text from GetAssessmentSchedule is
        ' never sent.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            Dim dr As DataRow
            Dim dc As DataColumn
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_AssessmentSchedule"
            For Each dr In dt.Rows
                If dr.RowState = DataRowState.Deleted Then Continue For
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@UserID", UserID)
                For Each dc In dt.Columns
                    If dc.ColumnName.StartsWith("Lookup_") Then Continue For
                    Select Case dc.ColumnName
                        ' Issue#2283 begin
                        Case "ScheduleDays"
                            ' Reverses the lookup mapping on ScheduleDays itself: each day name is
                            ' replaced with its DayOfWeek number, so "Monday Friday" is sent as "1
                            ' 5". A value that already holds digits passes through unchanged.
                            If Not IsNull(dr("ScheduleDays")) Then
                                Dim returnValue As String = CStr(dr("ScheduleDays"))
                                For I As Integer = 0 To 6
                                    Dim searchValue As String = (CType(I, DayOfWeek).ToString)
                                    returnValue = returnValue.Replace(searchValue, CStr(I))
                                Next
                                cmd.Parameters.AddWithValue("@" & dc.ColumnName, returnValue)
                            Else
                                cmd.Parameters.AddWithValue("@" & dc.ColumnName, dr(dc.ColumnName))
                            End If
                            ' Issue#2283 end
                        Case Else
                            cmd.Parameters.AddWithValue("@" & dc.ColumnName, dr(dc.ColumnName))
                    End Select
                Next
                Select Case dr.RowState
                    Case DataRowState.Added, DataRowState.Modified
                        Dim intAssessmentScheduleID As Integer = CInt(cmd.ExecuteScalar)
                        ' Stops at the first non-positive schedule ID and returns False; earlier
                        ' rows stay saved.
                        If Not intAssessmentScheduleID > 0 Then Exit Function
                End Select
            Next
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin SaveAssessmentSchedule", eErrorLevel.High)
        End Try

        Return blnSuccess

    End Function

    ''' <summary>Delete the assessment Schedule</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function DeleteAssessmentSchedule(ByVal intAssessmentScheduleID As Integer) As Boolean

        ' True means the procedure ran without error.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_AssessmentSchedule_Delete"
            cmd.Parameters.AddWithValue("@AssessmentScheduleID", intAssessmentScheduleID)
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.ExecuteNonQuery()
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin DeleteAssessmentSchedule", eErrorLevel.Medium)
        End Try

        Return blnSuccess

    End Function

#End Region

#Region " Assessment History "

    ''' <summary>Get all the history versions of the given assessment</summary>
    ''' <returns>datatable</returns>
    ''' <remarks></remarks>
    Public Function GetAssessmentHistory(ByVal intSysAssessmentID As Integer) As DataTable

        ' The history is looked up by @Sys_AssessmentID rather than @AssessmentID, together with
        ' the current user.
        Dim myData As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Assessment_History"
            cmd.Parameters.AddWithValue("@Sys_AssessmentID", intSysAssessmentID)
            cmd.Parameters.AddWithValue("@UserID", UserID)
            myData = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAssessmentHistory", eErrorLevel.High)
        End Try

        Return myData

    End Function

    Public Function GetAssessmentPendingSignOff(ByVal intTypeID As Integer) As DataTable

        Dim myData As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Assessment_AdminListSignOff"
            cmd.Parameters.AddWithValue("@AssessmentTypeID", intTypeID)
            myData = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAssessmentPendingSignOff", eErrorLevel.High)
        End Try

        Return myData

    End Function

    ''' <summary>Get linked active assessment count for the given assessment</summary>
    ''' <returns>integer</returns>
    ''' <remarks></remarks>
    Public Function GetLinkedActiveAssessmentCount(ByVal intAssessmentID As Integer) As Integer

        ' A null result is passed through NullToZero, and errors also give 0, which
        ' CanAssessmentBeCheckedOut reads the same as having no linked active version.
        Dim intCount As Integer = 0
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Assessment_GetLinkedActive"
            cmd.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
            intCount = CInt(NullToZero(cmd.ExecuteScalar))
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetLinkedActiveAssessmentCount", eErrorLevel.Low)
        End Try

        Return intCount

    End Function

#End Region

#Region " Assessment Question Constraints "

    ''' <summary>Get all question sample constraints for the given assessment question</summary>
    ''' <returns>datatable</returns>
    ''' <remarks></remarks>
    Public Function GetQuestionSampleConstraints(ByVal intQuestionID As Integer) As DataTable

        ' The AssessmentQuestionID default ties new sample-constraint rows to this question.
        Dim myData As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_AssessmentSampleConstraint_AdminList"
            cmd.Parameters.AddWithValue("@AssessmentQuestionID", intQuestionID)
            myData = OpenDataTable(cmd)
            myData.Columns("AssessmentQuestionID").DefaultValue = intQuestionID
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetQuestionSampleConstraints", eErrorLevel.High)
        End Try

        Return myData

    End Function

    ''' <summary>Save the sample constraint for the given assessment question</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function SaveQuestionSampleConstraints(ByVal dtConstraints As DataTable) As Boolean
        ' Every column is sent as a parameter, with no Lookup_ filtering, so the table's columns
        ' must match the procedure's parameters.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            Dim dr As DataRow
            Dim dc As DataColumn
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_AssessmentSampleConstraint"
            For Each dr In dtConstraints.Rows
                If dr.RowState = DataRowState.Deleted Then Continue For
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@UserID", UserID)
                For Each dc In dtConstraints.Columns
                    cmd.Parameters.AddWithValue("@" & dc.ColumnName, dr(dc.ColumnName))
                Next
                Select Case dr.RowState
                    Case DataRowState.Added, DataRowState.Modified
                        Dim intSampleConstraintID As Integer = CInt(cmd.ExecuteScalar)
                        If Not intSampleConstraintID > 0 Then Exit Function
                End Select
            Next
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin SaveQuestionSampleConstraints", eErrorLevel.High)
        End Try

        Return blnSuccess

    End Function

    ''' <summary>Delete the sample constraint for the given assessment question</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function DeleteQuestionSampleConstraint(ByVal intSampleConstraintID As Integer) As Boolean

        ' True means the procedure ran without error.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_AssessmentSampleConstraint_Delete"
            cmd.Parameters.AddWithValue("@SampleConstraintID", intSampleConstraintID)
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.ExecuteNonQuery()
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin DeleteQuestionSampleConstraint", eErrorLevel.Medium)
        End Try

        Return blnSuccess

    End Function

#End Region

#Region " Assessment Footer "

    ''' <summary>Get all assessment footers for the given assessment type</summary>
    ''' <returns>datatable</returns>
    ''' <remarks></remarks>
    Public Function GetAssessmentFooter(ByVal intAssessmentTypeID As Integer) As DataTable

        ' Footers belong to the assessment type, not to a single assessment. Unlike
        ' GetAssessmentHeader, AllowMultiSelect is required here, and a missing column throws and
        ' is logged.
        Dim myData As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_AssessmentFooter_AdminList"
            cmd.Parameters.AddWithValue("@AssessmentTypeID", intAssessmentTypeID)
            myData = OpenDataTable(cmd)
            myData.Columns("AssessmentTypeID").DefaultValue = intAssessmentTypeID
            myData.Columns("ResponseRequired").DefaultValue = False
            myData.Columns("ClearForNewCheck").DefaultValue = True
            myData.Columns("Hide").DefaultValue = False
            myData.Columns("HideFromReports").DefaultValue = False
            myData.Columns("AllowMultiSelect").DefaultValue = False
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAssessmentFooter", eErrorLevel.High)
        End Try

        Return myData

    End Function

    ''' <summary>Save the assessment footer</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function SaveAssessmentFooter(ByVal dtFooter As DataTable) As Boolean
        ' All columns are sent, as in SaveAssessmentHeader, and the loop stops with False at the
        ' first non-positive footer ID.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            Dim dr As DataRow
            Dim dc As DataColumn
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_AssessmentFooter"
            For Each dr In dtFooter.Rows
                If dr.RowState = DataRowState.Deleted Then Continue For
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@UserID", UserID)
                For Each dc In dtFooter.Columns
                    cmd.Parameters.AddWithValue("@" & dc.ColumnName, dr(dc.ColumnName))
                Next
                Select Case dr.RowState
                    Case DataRowState.Added, DataRowState.Modified
                        Dim intAssessmentFooterID As Integer = CInt(cmd.ExecuteScalar)
                        If Not intAssessmentFooterID > 0 Then Exit Function
                End Select
            Next
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin SaveAssessmentFooter", eErrorLevel.High)
        End Try

        Return blnSuccess

    End Function

    ''' <summary>Delete the assessment footer</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function DeleteAssessmentFooter(ByVal intAssessmentFooterID As Integer) As Boolean

        ' True means the procedure ran without error.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_AssessmentFooter_Delete"
            cmd.Parameters.AddWithValue("@AssessmentFooterID", intAssessmentFooterID)
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.ExecuteNonQuery()
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin DeleteAssessmentFooter", eErrorLevel.Medium)
        End Try

        Return blnSuccess

    End Function

#End Region

#Region " AssessmentType Multi "

    ''' <summary>Get all assessment Multi records</summary>
    ''' <returns>datatable</returns>
    ''' <remarks></remarks>
    Public Function GetAssessmentTypeMulti(ByVal intAssessmentID As Integer) As DataTable

        ' The AssessmentID default ties new type-link rows to this assessment.
        Dim myData As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_AssessmentTypeMulti_AdminList"
            cmd.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
            myData = OpenDataTable(cmd)
            myData.Columns("AssessmentID").DefaultValue = intAssessmentID
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAssessmentTypeMulti", eErrorLevel.High)
        End Try

        Return myData

    End Function

    ''' <summary>Save the assessment Multi records</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function SaveAssessmentTypeMulti(ByVal dt As DataTable) As Boolean
        ' Lookup_ columns are skipped. Each added or modified row must return a positive ID, or
        ' the method returns False with earlier rows already saved.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            Dim dr As DataRow
            Dim dc As DataColumn
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_AssessmentTypeMulti"
            For Each dr In dt.Rows
                If dr.RowState = DataRowState.Deleted Then Continue For
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@UserID", UserID)
                For Each dc In dt.Columns
                    If dc.ColumnName.StartsWith("Lookup_") Then Continue For
                    cmd.Parameters.AddWithValue("@" & dc.ColumnName, dr(dc.ColumnName))
                Next
                Select Case dr.RowState
                    Case DataRowState.Added, DataRowState.Modified
                        Dim intQuestionConstraintID As Integer = CInt(cmd.ExecuteScalar)
                        If Not intQuestionConstraintID > 0 Then Exit Function
                End Select
            Next
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin SaveAssessmentTypeMulti", eErrorLevel.High)
        End Try

        Return blnSuccess

    End Function

    ''' <summary>Delete the assessment Multi records</summary>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function DeleteAssessmentTypeMulti(ByVal intAssessmentTypeMultiID As Integer) As Boolean

        ' True means the procedure ran without error.
        Dim blnSuccess As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_AssessmentTypeMulti_Delete"
            cmd.Parameters.AddWithValue("@AssessmentTypeMultiID", intAssessmentTypeMultiID)
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.ExecuteNonQuery()
            blnSuccess = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin DeleteAssessmentTypeMulti", eErrorLevel.Medium)
        End Try
        Return blnSuccess
    End Function
#End Region

#Region "Assessment Target Type"
    'Issue 2325

    Public Function GetAssessmentTargetTypeHasID(Optional ByVal AssessmentID As Integer = 0, Optional ByVal AssessmentTargetTypeID As Integer = 0) As Boolean
        ' Starts True, so a call with both arguments zero runs no query and returns True. An
        ' exception also leaves it True.
        Dim blnResult As Boolean = True

        If Not (AssessmentID = 0 And AssessmentTargetTypeID = 0) Then
            Try
                Dim cmd As New SqlClient.SqlCommand
                cmd.Connection = myDb.cnn
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = "QRY_AssessmentTargetType_GetHasID"
                ' Only the nonzero arguments are sent, so the procedure receives one or both IDs,
                ' and any it does not receive fall back to its own defaults.
                If Not AssessmentID = 0 Then _
                    cmd.Parameters.AddWithValue("@AssessmentID", AssessmentID)
                If Not AssessmentTargetTypeID = 0 Then _
                    cmd.Parameters.AddWithValue("@AssessmentTargetTypeID", AssessmentTargetTypeID)
                ' CBool of a Nothing result gives False. A DBNull throws and is logged, leaving
                ' the initial True.
                blnResult = CBool(cmd.ExecuteScalar)
                cmd = Nothing
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "clsAssessmentAdmin GetAssessmentTargetTypeHasID", eErrorLevel.Medium)
            End Try
        End If

        Return blnResult
    End Function
#End Region

End Class

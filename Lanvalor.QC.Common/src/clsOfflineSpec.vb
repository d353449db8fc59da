''' <summary>
''' Reads and records the offline specification report file for an assessment, and reads and saves
''' which stock codes take part in offline specs, all through stored procedures on the shared
''' myDb.cnn connection. The assessment-based methods first turn the numeric assessment ID into a
''' GUID with SetAssessmentGUID and keep it in AssessmentGUID. Every later procedure call in that
''' flow passes that GUID, so GetAssessmentLastUpdate only gives a meaningful answer after one of
''' them has run. GetOfflineSpec fills SpecLocation and LastSpecUpdate as a side effect.
''' DownloadNewSpec hands the actual file transfer to a method loaded at run time and marks the file
''' downloaded only after it reports success. Errors are logged through ErrLog and come back as
''' Nothing, False or a fixed number instead of being thrown.
''' </summary>
Public Class clsOfflineSpec

#Region "Variables"
    ''' <summary>
    ''' Used by nothing in this class beyond being set by the constructors.
    ''' </summary>
    Private UserID As Integer
    ''' <summary>
    ''' Shared state between calls: it is overwritten by each SetAssessmentGUID and read by every
    ''' GUID-based procedure call that follows.
    ''' </summary>
    Public AssessmentGUID As Guid
    ''' <summary>
    ''' Only set when GetOfflineSpec finds both a file and a last-update value; otherwise it keeps
    ''' whatever it held before.
    ''' </summary>
    Public SpecLocation As String
    Public LastSpecUpdate As Date
#End Region

#Region "Public Properties"

#End Region

#Region "Constructor Functions"
    Public Sub New(ByVal pUserID As Integer)
        UserID = pUserID
    End Sub
    ''' <summary>
    ''' Takes the user ID from the global myUser at construction time, so later changes to myUser do
    ''' not affect this instance.
    ''' </summary>
    Public Sub New()
        UserID = myUser.UserID
    End Sub
#End Region

#Region "Instance Functions"

    ''' <summary>
    ''' Returns the report file name, or Nothing if there is no row, either column is null, or any
    ''' step throws. Only the first row of the result is read.
    ''' </summary>
    Public Function GetOfflineSpec(intAssessmentID As Integer) As String
        Try
            SetAssessmentGUID(intAssessmentID)

            Dim cmdSpecInfo As New SqlClient.SqlCommand
            With cmdSpecInfo
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SYNC_OfflineSpec_GetSpecReportFile"
                .Parameters.AddWithValue("@AssessmentGUID", AssessmentGUID)
            End With

            Dim dt As DataTable = OpenDataTable(cmdSpecInfo)

            If dt.Rows.Count > 0 Then
                Dim dr As DataRow = dt.Rows(0)

                ' Or evaluates both sides, so both columns are read even when the first is null.
                ' Both values must be present before either field is updated.
                If IsNull(dr.Item("SpecReportFile")) Or IsNull(dr.Item("LastUpdate")) Then
                    Return Nothing
                Else
                    SpecLocation = ConvString(dr.Item("SpecReportFile"))
                    ' The raw value is assigned straight to the Date field. That is safe here only
                    ' because the null case was excluded above.
                    LastSpecUpdate = dr.Item("LastUpdate")
                    Return SpecLocation
                End If

            Else
                Return Nothing
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsOfflineSpec GetOfflineSpec", eErrorLevel.High)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A failure here is only logged at low level, so AssessmentGUID keeps its previous value and
    ''' callers go on using it.
    ''' </summary>
    Public Sub SetAssessmentGUID(intAssessmentID As Integer)
        Try
            Dim objCommand As New SqlClient.SqlCommand
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Assessment_GetGUID"
                .Parameters.AddWithValue("@AssessmentID", intAssessmentID)


                ' ExecuteScalar returns the first column of the first row, which is converted to a
                ' Guid on assignment.
                AssessmentGUID = .ExecuteScalar()
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsOfflineSpec SetAssessmentGUID", eErrorLevel.Low)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the AssessmentGUID already stored, so SetAssessmentGUID (directly or through another
    ''' method) must run first. A non-date result or an error returns Nothing, which for Date is its
    ''' default value, not a null.
    ''' </summary>
    Public Function GetAssessmentLastUpdate() As Date
        Try
            Dim objCommand As New SqlClient.SqlCommand
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Assessment_GetLastUpdate"
                .Parameters.AddWithValue("@AssessmentGUID", AssessmentGUID)


                Dim objResult As Object = .ExecuteScalar()
                If IsDate(objResult) Then
                    Return objResult
                Else
                    Return Nothing
                End If

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsOfflineSpec GetAssessmentLastUpdate", eErrorLevel.Low)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns True as soon as the procedure runs without throwing. Nothing from its result is
    ''' checked.
    ''' </summary>
    Public Function RequestNewSpec(intAssessmentID As Integer) As Boolean
        Try
            ' The GUID is always looked up again here, so the field follows intAssessmentID.
            SetAssessmentGUID(intAssessmentID)

            Dim cmdSyncAssessment As New SqlClient.SqlCommand
            With cmdSyncAssessment
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SYNC_OfflineSpec_RequestNewSpec"
                .Parameters.AddWithValue("@AssessmentGUID", AssessmentGUID)
                .ExecuteNonQuery()
            End With


            Return True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsOfflineSpec RequestNewSpec", eErrorLevel.Low)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gets the GUID, asks the dynamically loaded download routine to fetch strSpecFile, and
    ''' records the download only if that routine reports success.
    ''' </summary>
    Public Function DownloadNewSpec(intAssessmentID As Integer, strSpecFile As String) As Boolean

        Try
            SetAssessmentGUID(intAssessmentID)

            'Call the SyncGlobals.DownloadOfflineSpec(AssessmentGUID, SpecFile) function
            Dim funcParams() As Object = New Object(1) {}
            funcParams.SetValue(AssessmentGUID, 0)
            funcParams.SetValue(strSpecFile, 1)


            ' Starts False, so if RunModuleCode does not set it, nothing is marked and False is
            ' returned.
            Dim blnSuccess As Boolean
            RunModuleCode("Lanvalor.Sync.Common.dll", "SyncGlobals", "DownloadOfflineSpec", funcParams, blnSuccess)
            If blnSuccess Then
                'mark it downloaded
                Dim cmdSyncAssessment As New SqlClient.SqlCommand
                With cmdSyncAssessment
                    .Connection = myDb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "SYNC_OfflineSpec_FileDownloaded"
                    .Parameters.AddWithValue("@AssessmentGUID", AssessmentGUID)
                    .Parameters.AddWithValue("@SpecReportFile", strSpecFile)
                    .ExecuteNonQuery()
                End With
            End If

            Return blnSuccess
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsOfflineSpec DownloadNewSpec", eErrorLevel.High)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing if the query throws. The caller must check for that before using the table.
    ''' </summary>
    Public Function GetOfflineSpecStockCodes(intStockCodeLevel As Integer) As DataTable
        Dim dt As DataTable = Nothing
        Try

            Dim cmdStockCodes As New SqlClient.SqlCommand
            With cmdStockCodes
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SYNC_OfflineSpecStockCode_AdminList"
                .Parameters.AddWithValue("@StockCodeLevel", intStockCodeLevel)
            End With

            dt = OpenDataTable(cmdStockCodes)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsOfflineSpec GetOfflineSpecStockCodes", eErrorLevel.High)
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' Only rows whose OfflineSpecStockCodeID is negative are sent. -1 saves the item as selected
    ''' and -2 saves it as not selected. Rows already stored (ID 0 or more) are skipped.
    ''' </summary>
    Public Function SaveOfflineSpecStockCodes(intStockCodeLevel As Integer, dtStockCodes As DataTable) As Boolean
        Dim blnSucess As Boolean = False
        Try

            Dim objCommand As New SqlClient.SqlCommand
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SYNC_OfflineSpecStockCode_Save"

                ' The three variable parameters are added once and reused. Each row only
                ' overwrites their values before the command runs again.
                With objCommand
                    .Parameters.AddWithValue("@StockCodeLevel", intStockCodeLevel)
                    .Parameters.Add("@StockCodeGroup", SqlDbType.NVarChar)
                    .Parameters.Add("@StockCodeID", SqlDbType.Int)
                    .Parameters.Add("@Selected", SqlDbType.Bit)
                    For Each dr As DataRow In dtStockCodes.Rows
                        If NullToZero(dr.Item("OfflineSpecStockCodeID")) >= 0 Then

                            'only process changes (-1 & -2) (selected / not selected)
                        Else
                            ' The level decides which key is sent. For example, with level 1 a row
                            ' with StockCodeSubGroup "A" and ID -1 sends @StockCodeGroup "A",
                            ' @StockCodeID null and @Selected True. Levels other than 0 to 2 leave
                            ' the values from the previous row unchanged.
                            Select Case intStockCodeLevel
                                Case 0
                                    .Parameters("@StockCodeGroup").Value = dr.Item("BusinessGroup")
                                    .Parameters("@StockCodeID").Value = DBNull.Value
                                Case 1
                                    .Parameters("@StockCodeGroup").Value = dr.Item("StockCodeSubGroup")
                                    .Parameters("@StockCodeID").Value = DBNull.Value
                                Case 2
                                    .Parameters("@StockCodeGroup").Value = DBNull.Value
                                    .Parameters("@StockCodeID").Value = dr.Item("StockCodeID")
                            End Select

                            Select Case dr.Item("OfflineSpecStockCodeID")
                                Case -2
                                    .Parameters("@Selected").Value = False
                                Case -1
                                    .Parameters("@Selected").Value = True
                                Case Else
                                    Stop
                            End Select

                            objCommand.ExecuteScalar()

                        End If

                    Next


                End With

                ' Reached only if every row was sent without an exception. An exception partway
                ' leaves the earlier rows saved and returns False.
                blnSucess = True

            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsOfflineSpec SaveOfflineSpecStockCodes", eErrorLevel.High)
        End Try

        Return blnSucess
    End Function

    ''' <summary>
    ''' Returns -1 when the procedure yields null or no row, the stored level otherwise, and 0 if
    ''' the call throws, so 0 can mean either level 0 or a failure.
    ''' </summary>
    Public Function GetSelectedStockCodeLevel() As Integer
        Try
            Dim objCommand As New SqlClient.SqlCommand
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SYNC_OfflineSpecStockCode_GetStockCodeLevel"

                Dim objResult As Object = .ExecuteScalar()
                If IsNull(objResult) Then
                    Return -1
                Else
                    Return NullToZero(objResult)
                End If

            End With


        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsOfflineSpec GetSelectedStockCodeLevel", eErrorLevel.Low)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Builds the status command without running it, so the caller executes it and owns the result.
    ''' </summary>
    Public Function GetSpecStockCodeStatusCommand() As SqlClient.SqlCommand
        Dim objCommand As New SqlClient.SqlCommand
        Try
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SYNC_OfflineSpecStockCode_Status"

            End With


        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsOfflineSpec GetSpecStockCodeStatusCommand", eErrorLevel.Medium)
        End Try

        Return objCommand

    End Function

#End Region

End Class

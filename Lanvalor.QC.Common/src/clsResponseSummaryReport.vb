' Builds the response summary report and the alert email text that goes with it. InitialiseReport
' first fills the user's temp selection, either from an explicit list of response IDs or through a
' stored procedure driven by the date range, assessment and filter properties. It then checks the
' size of that selection against configured limits, loads the main table and adds an attachments
' sub-report, all from procedures keyed on UserID. The temp selection keyed on UserID is the state
' these steps share, so it must be filled before anything reads it; FillSelectedQAFlag fills the
' same selection from QA flags instead. ExportToPDF builds the PDF through the base class and then
' merges alert rows into an email subject and body by substituting placeholders.
Imports System.Data.SqlClient
Imports System.Text
Imports RentaRio.Lanvalor.QC.Reporting

Public Class clsResponseSummaryReport
    Inherits QCReport

    ''' <summary>
    ''' Set only through ResponseIDs; True means a non-empty explicit list is in force, which makes
    ''' InitialiseReport write those IDs into the temp selection and skip the procedure fill.
    ''' </summary>
    Private _isUsingSpecificIDs As Boolean = False
    Private _responseIDs As List(Of Integer)

    Public Sub New()
        ShowAttachments = False
        ReportsContainingAttachments = Reports.ResponseSummaryReport.ReportsContainingAttachments
    End Sub

#Region "Properties"

    Public Property AssessmentId() As Integer
    Public Property FillTempSelected() As Boolean = True
    Public Property TimeSpecified() As Boolean = False
    Public Property AlertPeriod As Integer = 0

    ''' <summary>
    ''' The setter copies the sequence into a new list once, so later changes to the caller's
    ''' sequence are not seen; an empty sequence is stored but, like Nothing, leaves the flag False,
    ''' so the report falls back to the procedure fill.
    ''' </summary>
    Public Property ResponseIDs() As IEnumerable(Of Integer)
        Get
            Return _responseIDs
        End Get
        Set
            If Value Is Nothing Then
                _responseIDs = Nothing
                _isUsingSpecificIDs = False
            Else
                _responseIDs = Value.ToList()
                _isUsingSpecificIDs = _responseIDs.Count > 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' A value set explicitly on the base always wins. Otherwise the warehouse is used only when a
    ''' build date is recorded and either the range spans more than 48 hours or it ends no later
    ''' than the last build. For example, with a build at noon, a one-hour range ending at 11:00
    ''' uses the warehouse, while one ending at 13:00 goes direct. With no build date the result is
    ''' False, so this getter never returns Nothing.
    ''' </summary>
    Public Overrides Property UseDataWarehouse() As Boolean?
        Get
            If MyBase.UseDataWarehouse.HasValue Then
                Return MyBase.UseDataWarehouse.Value
            Else
                ' Work out based upon the number of days and when the last build was done
                Dim lastBuild As DateTime? = New clsConfig().LastWarehouseBuildDate()
                If lastBuild.HasValue Then
                    'Is it more that 2 days ago?
                    If (DateTo - DateFrom).TotalHours > 48 Then
                        Return True
                    Else
                        'Is the request period newer than the built data?
                        If DateTo > lastBuild.Value Then
                            Return False 'work direct
                        Else
                            Return True
                        End If
                    End If
                Else
                    Return False
                End If
            End If
        End Get
        Set(value As Boolean?)
            MyBase.UseDataWarehouse = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Failures are stored in OutputInfo and logged rather than thrown, so callers must check
    ''' OutputInfo. The too-much-data early return leaves Rpt without any data or sub-reports.
    ''' </summary>
    Protected Overrides Sub InitialiseReport()
        Try
            Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")
            Dim cmdFillTemp As New SqlCommand
            Dim cmdSelectData As SqlCommand

            ' An explicit list replaces whatever the temp selection held. FillTempSelected stays
            ' False on this object afterwards, so later runs also skip the procedure fill.
            If _isUsingSpecificIDs Then
                'store them in temp table
                Dim tempdata = New clsTempData(UserID, Nothing)
                tempdata.ClearTempSelected()
                For Each id In ResponseIDs
                    tempdata.AddTempSelected(id, Nothing)
                Next
                FillTempSelected = False
            End If
            'fill temp by calling existing stored procedure
            If FillTempSelected Then
                With cmdFillTemp
                    .Connection = SystemGlobals.myDb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "RPT_ResponseSummary_FillSelected"
                    ' Optional parameters are sent only when set, so an empty type list or an
                    ' AssessmentId of zero or less leaves those filters to the procedure's own
                    ' defaults.
                    If Len(AssessmentTypeIdList) > 0 Then
                        .Parameters.AddWithValue("@AssessmentTypeID_LIST", AssessmentTypeIdList)
                    End If
                    If AssessmentId > 0 Then
                        .Parameters.AddWithValue("@AssessmentID", AssessmentId)
                    End If
                    .Parameters.AddWithValue("@DateFrom", DateFrom)
                    ' Without a time, DateTo is widened by LocalizationFunctions.EndOfDate so the
                    ' whole last day is included; the data procedure below applies the same rule,
                    ' so both calls see the same range.
                    If Not TimeSpecified = True Then
                        .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(DateTo))
                    Else
                        .Parameters.AddWithValue("@DateTo", DateTo)
                    End If

                    .Parameters.AddWithValue("@AlertPeriod", AlertPeriod)
                    .Parameters.AddWithValue("@UserID", UserID)
                    .Parameters.AddWithValue("@FilterApplied", IsFilterApplied)
                    .Parameters.AddWithValue("@HideEmptyChecks", HideEmptyChecks)
                    .ExecuteNonQuery()
                End With
            End If

            'Check turnover - If reports from datawarehouse are enabled and the number of selected checks is over the warehouse checks limit (if set) then error
            Dim config As New clsConfig

            ' Only a service that is not a web app skips the size check; every other caller is
            ' limited whenever UseDataWarehouse comes out True.
            If Not SystemGlobals.IsWebApp And SystemGlobals.IsService Then
                ' Service only: no restrictions
            Else
                If UseDataWarehouse.GetValueOrDefault(config.GetBooleanSetting(clsConfig.eOptionID.UseReportWarehouse)) Then
                    Dim tempdata As New clsTempData(UserID, Nothing)
                    Dim nChecks As Integer = tempdata.CountTempSelected()
                    Dim maxChecks As Integer
                    If UseDataWarehouse.Value Then
                        ' Via warehouse
                        maxChecks = config.GetIntegerSetting(clsConfig.eOptionID.MaximumDataWareHouseChecksAllowed, 0)
                    Else
                        ' Direct,
                        maxChecks = config.GetIntegerSetting(clsConfig.eOptionID.MaximumDirectReportChecksAllowed, 0)
                    End If
                    ' A limit of zero, the default when the setting is unset, turns the check off.
                    ' With a limit of 500 and 620 selected rows, the message reads "620 checks
                    ' found. Only 500 allowed." and the method returns before any report data is
                    ' loaded.
                    If maxChecks > 0 Then
                        If nChecks > maxChecks Then
                            OutputInfo.FailureType = ReportFailureType.TooMuchData
                            OutputInfo.Message = String.Concat(nChecks.ToString(), " checks found. Only ", maxChecks.ToString(), " allowed.")
                            Return
                        End If
                    End If
                End If
            End If

            ' The data procedure name is configurable, and a stored value of "0" also falls back
            ' to RPT_ResponseSummary.
            Dim cmd As String = config.GetStringSetting(clsConfig.eOptionID.QCSummaryReportCommand, "RPT_ResponseSummary")
            cmdFillTemp = New SqlCommand
            'retrieve data from temp table in correct sort order
            With cmdFillTemp
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                If (cmd <> "0") Then
                    .CommandText = cmd
                Else
                    .CommandText = "RPT_ResponseSummary"
                End If

                ' DeriveParameters asks the server for the procedure's parameters, so a configured
                ' replacement must declare @DateFrom, @DateTo and @UserID or the indexed
                ' assignments below throw; @ShowAttachments is set only when declared.
                SqlCommandBuilder.DeriveParameters(cmdFillTemp)
                ' This raises the timeout to at least 150 seconds and keeps any longer timeout
                ' already set.
                If .CommandTimeout < 150 Then .CommandTimeout = 150 'slow
                .Parameters("@DateFrom").Value = DateFrom
                If Not TimeSpecified = True Then
                    .Parameters("@DateTo").Value = LocalizationFunctions.EndOfDate(DateTo)
                Else
                    .Parameters("@DateTo").Value = DateTo
                End If
                .Parameters("@UserID").Value = UserID
                If .Parameters.Contains("@ShowAttachments") Then
                    .Parameters("@ShowAttachments").Value = ShowAttachments
                End If

            End With
            Dim ex As Exception = Nothing
            ' OpenDataTable reports failure through its ex argument, and rethrowing routes it into
            ' the Catch and OutputInfo. The FilterText column added next has the same default on
            ' every row, which is empty when no filter is applied.
            Dim dt1 As DataTable = DataFunctions.OpenDataTable(cmdFillTemp, ex)
            If ex IsNot Nothing Then Throw ex

            'Add filter text to table. It will be displayed on the report if the filter is enabled.
            dt1.Columns.Add(New DataColumn With {.ColumnName = "FilterText",
                                                .DataType = GetType(String),
                                                .DefaultValue = IIf(IsFilterApplied, FilterText, String.Empty)
                                                })

            Rpt.ReportDataTable = dt1 ' Let the report object clean the dataset up.
            Rpt.ReportName = "ResponseSummaryReport"

            ' The attachments sub-report is keyed only on UserID, so it reads from the same
            ' per-user selection as the main table.
            cmdSelectData = New SqlCommand
            With cmdSelectData
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_ResponseSummary_Attachments"
                .Parameters.AddWithValue("@UserId", UserID)
            End With

            Dim sr2 As New clsSubReport(DataFunctions.OpenDataTable(cmdSelectData), "ResponseSummaryReport_SubImages")
            Rpt.SubReports.Add(sr2)
            ' AndAlso means Rpt.InitialiseReport is called here only for explicit ID lists, and
            ' Field3 is hidden only when that call returns True and the field exists.
            If _isUsingSpecificIDs AndAlso Rpt.InitialiseReport() Then
                ' Get the report to turn off the field containing the time.
                ' This only works by trial and error and is dependent on the order fields are added.
                Dim f = Rpt.ExistingField("Field3")
                If f IsNot Nothing Then
                    f.Visible = False
                End If
            End If
        Catch ex As Exception
            OutputInfo.FillFrom(ex)
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponseSummaryReport InitialiseReport", eErrorLevel.High, "", False, 0)
        End Try
    End Sub

    Public Function FillSelectedQAFlag(ByVal qaFlagId As Integer) As Boolean
        Dim cmd As SqlCommand
        Try
            'get all qa flags to summary temp table
            cmd = New SqlCommand
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "APP_TEMP_SelectedItem_QAFlag"
                .Parameters.AddWithValue("@UserID", UserID)
                If Not (qaFlagId = 0) Then
                    .Parameters.AddWithValue("@QAFlagID", qaFlagId)
                End If
                .ExecuteNonQuery()
            End With
            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponseSummaryReport FillSelectedQAFlag", eErrorLevel.High, "", False, 0)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Passes empty subject and message strings to the overload and discards the texts it produces,
    ''' so only the PDF result reaches the caller.
    ''' </summary>
    Public Overrides Function ExportToPDF(ByVal strFile As Object) As Boolean
        Dim a As String = String.Empty
        Dim b As String = String.Empty
        Return Me.ExportToPDF(strFile, b, a)
    End Function

    ''' <summary>
    ''' The PDF is produced first, and the alert rows read afterwards become the email text returned
    ''' through the ByRef arguments. Those arguments are left unchanged when no rows come back or
    ''' when the first row has neither Subject nor MessageBody.
    ''' </summary>
    Public Overloads Function ExportToPDF(ByVal strFile As Object, ByRef strCustomSubject As String, Optional ByRef strCustomMessage As String = "") As Boolean
        Dim pdfCreated As Boolean = False
        Dim failedGood As Boolean = False
        Dim footer As String = Nothing

        Try
            pdfCreated = MyBase.ExportToPDF(strFile)

            With OutputInfo
                ' Exit Function returns False, the default result, and leaves OutputInfo as the
                ' base export set it.
                If Not (pdfCreated) AndAlso .FailureType = ReportFailureType.TooMuchData Then
                    'error already set from PDF Export
                    failedGood = False
                    Exit Function
                End If
            End With

            'Now get dataset that will form the body of the email
            Dim cmdData As New SqlCommand

            With cmdData
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Response_SummaryAlert"
                .Parameters.AddWithValue("@UserID", UserID)
            End With

            Dim dt As DataTable = DataFunctions.OpenDataTable(cmdData)

            If dt.Rows.Count > 0 Then

                Dim dr As DataRow = dt.Rows(0)

                If SystemGlobals.IsNull(dr("Subject")) And SystemGlobals.IsNull(dr("MessageBody")) Then
                    Return pdfCreated 'avoid multiple emails
                End If

                If Not SystemGlobals.IsNull(dr("Subject")) Then
                    strCustomSubject = SystemGlobals.ConvString(dr("Subject"))
                End If

                If Not SystemGlobals.IsNull(dr("MessageBody")) Then
                    strCustomMessage = SystemGlobals.ConvString(dr("MessageBody"))
                End If

                ' Seeding responseId from the first row stops that row from flushing an empty
                ' message.
                Dim responseId As Integer = SystemGlobals.ConvInteger(dr("ResponseID"), 0)

                Dim strCustomMessageSum As New StringBuilder

                ' When ResponseID changes, the finished message for the previous response is
                ' appended with a separator and the new row's MessageBody template takes its
                ' place. Rows for responses 7, 7 and 9 give the message for 7 with both rows
                ' applied, a dashed line, then the message for 9. A row with AssessmentHeaderID
                ' 12, HeaderText "Temp" and ResponseText "5" turns "[Header(12)]: [Response(12)]"
                ' into "Temp: 5".
                For Each dr In dt.Rows
                    If responseId <> CInt(dr("ResponseID")) Then
                        If Not SystemGlobals.IsNull(strCustomMessage) Then
                            strCustomMessageSum.AppendLine(strCustomMessage)
                            strCustomMessageSum.AppendLine("-----------------")
                        End If
                        If Not SystemGlobals.IsNull(dr("MessageBody")) Then
                            strCustomMessage = SystemGlobals.ConvString(dr("MessageBody"))
                        End If
                    End If
                    For Each dc As DataColumn In dt.Columns
                        ' Each placeholder is filled by the first row that reaches it and is gone
                        ' for later rows. The subject is never reset between responses, so it
                        ' keeps the values from the earliest rows.
                        strCustomSubject = strCustomSubject.Replace("[System(" & dc.ColumnName & ")]", SystemGlobals.ConvString(dr(dc.ColumnName)))
                        strCustomMessage = strCustomMessage.Replace("[System(" & dc.ColumnName & ")]", SystemGlobals.ConvString(dr(dc.ColumnName)))
                    Next

                    strCustomSubject = strCustomSubject.Replace("[Header(" & SystemGlobals.ConvString(dr("AssessmentHeaderID")) & ")]", SystemGlobals.ConvString(dr("HeaderText")))
                    strCustomMessage = strCustomMessage.Replace("[Header(" & SystemGlobals.ConvString(dr("AssessmentHeaderID")) & ")]", SystemGlobals.ConvString(dr("HeaderText")))

                    strCustomSubject = strCustomSubject.Replace("[Response(" & SystemGlobals.ConvString(dr("AssessmentHeaderID")) & ")]", SystemGlobals.ConvString(dr("ResponseText")))
                    strCustomMessage = strCustomMessage.Replace("[Response(" & SystemGlobals.ConvString(dr("AssessmentHeaderID")) & ")]", SystemGlobals.ConvString(dr("ResponseText")))

                    responseId = SystemGlobals.ConvInteger(dr("ResponseID"), 0)
                    ' Only the last row's footer survives, and it is appended once after all
                    ' messages.
                    footer = SystemGlobals.ConvString(dr("MessageFooter"))
                Next
                If Not SystemGlobals.IsNull(strCustomMessage) Then
                    strCustomMessageSum.AppendLine(strCustomMessage)
                End If
                If Len(footer) > 0 Then
                    strCustomMessageSum.AppendLine(footer)
                End If
                strCustomMessage = strCustomMessageSum.ToString

            End If

            Return pdfCreated 'resend original email

        Catch ex As Exception
            ' The error goes to OutputInfo and the log, and the final Return then gives False.
            OutputInfo.FillFrom(ex)
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponseSummaryReport ExportToPDF", eErrorLevel.High, "", False, 0)
            failedGood = False
        Finally
            ' Finally clears the hourglass on every exit, including the early Exit Function.
            SystemGlobals.Hourglass(False)
        End Try

        Return failedGood

    End Function

End Class

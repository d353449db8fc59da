' Builds the question response report for the current user. InitialiseReport first runs a
' procedure that fills that user's responses. Except when running as a service outside the web
' app, it then trims them by colour through ApplyRemainingFilters and counts what is left against
' a configured limit. If the limit is not exceeded, it runs the report procedure, loads the report
' layout and hands the resulting table to Rpt. The ShowGreen, ShowAmber and ShowRed flags go to
' both the trimming and the report procedures, so they must be set before InitialiseReport runs.
Imports System.Data.SqlClient

Public Class clsQuestionResponseReport
    Inherits QCReport

    Dim _AssessmentTypeId As Integer
    Dim _AssessmentId As Integer
    Dim _ShowGreen As Boolean
    Dim _ShowAmber As Boolean
    Dim _ShowRed As Boolean

    ''' <summary>
    ''' All three colours start switched on, so a caller that sets nothing gets every response.
    ''' </summary>
    Sub New()
        ShowGreen = True
        ShowAmber = True
        ShowRed = True
    End Sub

    Public Property AssessmentTypeId As Integer
        Get
            Return _AssessmentTypeId
        End Get
        Set(ByVal value As Integer)
            _AssessmentTypeId = value
        End Set
    End Property


    ''' <summary>
    ''' Sent only to the fill procedure, not to the final report query.
    ''' </summary>
    Public Property AssessmentId As Integer
        Get
            Return _AssessmentId
        End Get
        Set(ByVal value As Integer)
            _AssessmentId = value
        End Set
    End Property

    Public Property ShowGreen As Boolean
        Get
            Return _ShowGreen
        End Get
        Set(ByVal value As Boolean)
            _ShowGreen = value
        End Set
    End Property

    Public Property ShowAmber As Boolean
        Get
            Return _ShowAmber
        End Get
        Set(ByVal value As Boolean)
            _ShowAmber = value
        End Set
    End Property

    Public Property ShowRed As Boolean
        Get
            Return _ShowRed
        End Get
        Set(ByVal value As Boolean)
            _ShowRed = value
        End Set
    End Property

    Protected Overrides Sub InitialiseReport()
        Try

            Dim cmd As New SqlClient.SqlCommand
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_QuestionResponse_FillResponses"
                .Parameters.AddWithValue("@UserID", UserID)
                ' Only the first assessment type in the filter is used. An empty list throws here,
                ' and the error is logged and rethrown below.
                .Parameters.AddWithValue("@AssessmentTypeID", ReportFilterContent.AssessmentTypeIDs(0))
                .Parameters.AddWithValue("@AssessmentID", AssessmentId)
                .ExecuteNonQuery()
            End With

            Dim cfg As New clsConfig()
            Dim limitObj As Object
            ' The limit check is skipped only when running as a service that is not the web app.
            If SystemGlobals.IsWebApp Or Not SystemGlobals.IsService Then
                ' A UseDataWarehouse value set on the report overrides the configured setting. The
                ' setting is used only when it is unset.
                Dim useWarehouse As Boolean = UseDataWarehouse.GetValueOrDefault(cfg.GetBooleanSetting(clsConfig.eOptionID.UseReportWarehouse))
                Dim temp As New clsTempData(UserID, Nothing)
                ' Must run before the count so that the limit applies to the colour-filtered
                ' selection. Its errors are swallowed, so a failure leaves the count unfiltered.
                ApplyRemainingFilters()
                Dim cnt As Integer = temp.CountTempSelected()
                If useWarehouse Then
                    limitObj = cfg.GetIntegerSetting(clsConfig.eOptionID.MaximumDataWareHouseChecksAllowed, 0)
                Else
                    limitObj = cfg.GetIntegerSetting(clsConfig.eOptionID.MaximumDirectReportChecksAllowed, 0)
                End If

                ' A limit of 0 disables the check. For example, with a limit of 500 and 620
                ' selected, the message reads "620 checks found. Only 500 allowed." The method
                ' returns without setting a report table.
                If limitObj > 0 AndAlso cnt > limitObj Then
                    OutputInfo.FailureType = ReportFailureType.TooMuchData
                    OutputInfo.Message = cnt.ToString() + " checks found. Only " + limitObj.ToString() + " allowed."
                    Return
                End If
            End If

            Dim SPName As String = cfg.GetSetting(clsConfig.eOptionID.QuestionResponseReportCommand)

            Dim qr_cmd As New SqlClient.SqlCommand
            With qr_cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                ' A setting of "0" selects the default procedure name.
                If SPName <> "0" Then
                    .CommandText = SPName
                Else
                    .CommandText = "RPT_QuestionResponse"
                End If

                .Parameters.AddWithValue("@DateFrom", ReportFilterContent.DateFrom)
                .Parameters.AddWithValue("@DateTo", ReportFilterContent.DateTo)
                .Parameters.AddWithValue("@UserID", UserID)
                .Parameters.AddWithValue("@ShowGreen", ShowGreen)
                .Parameters.AddWithValue("@ShowAmber", ShowAmber)
                .Parameters.AddWithValue("@ShowRed", ShowRed)
                .Parameters.AddWithValue("@AssessmentTypeID", ReportFilterContent.AssessmentTypeIDs(0))
            End With

            Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")
            Dim dtReport As DataTable = DataFunctions.OpenDataTable(qr_cmd)


            ' The column's default value puts the filter description on every row, or an empty
            ' string when no filter is applied.
            dtReport.Columns.Add(New DataColumn() With {.ColumnName = "FilterText", .DataType = GetType(String), .DefaultValue = IIf(IsFilterApplied, FilterText, String.Empty)})
            Rpt.ReportDataTable = dtReport
            Rpt.ReportName = "QuestionResponseReport"

        Catch ex As Exception
            ' Errors are logged and rethrown, so a report without data is not shown or exported.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsQuestionResponseReport InitialiseReport", eErrorLevel.High, "", False, 0)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Removes from the user's selection the responses excluded by the colour flags. Errors are
    ''' logged but not rethrown, so the report carries on with the untrimmed selection.
    ''' </summary>
    Private Sub ApplyRemainingFilters()
        Try

            Dim Fill_cmd As New SqlClient.SqlCommand
            With Fill_cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_QuestionResponse_RemoveSelected"
                .Parameters.AddWithValue("@UserID", UserID)
                .Parameters.AddWithValue("@ShowGreen", ShowGreen)
                .Parameters.AddWithValue("@ShowAmber", ShowAmber)
                .Parameters.AddWithValue("@ShowRed", ShowRed)
                ' The parameter here is named @AssessmentType, not @AssessmentTypeID as in the
                ' other two procedures.
                .Parameters.AddWithValue("@AssessmentType", ReportFilterContent.AssessmentTypeIDs(0))
                .ExecuteNonQuery()
            End With

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsQuestionResponseReport RemoveSelect", eErrorLevel.High, "", False, 0)
        End Try
    End Sub
End Class

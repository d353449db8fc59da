' Builds the specification report for one assessment. InitialiseReport loads the report
' definition, fills the main table and attaches sub-reports for targets, headers, questions and
' constraints, each filled by a procedure keyed on AssessmentId. Question formulas are rewritten
' into user form before being attached. GetAssessmentLastUpdate separately reads an assessment's
' last change time, using Date.MinValue when there is none.
Imports System.Data.SqlClient
Public Class clsSpecificationReport
    Inherits QCReport

    Public Sub New()
        ' You can add other initialisation code here
    End Sub

#Region "Properties"

    Public Property AssessmentId() As Integer

    ''' <summary>
    ''' Every read sets the base spec's return type to Assessment, so filters built from it select
    ''' assessments.
    ''' </summary>
    Public Overrides ReadOnly Property ReportFilterSpec() As clsReportFilterSpec
        Get
            Dim filterSpec = MyBase.ReportFilterSpec
            filterSpec.ReturnFilterType = ReportFilterType.Assessment
            Return filterSpec
        End Get
    End Property

    Public Property ReportLogoFile As String

#End Region

    ''' <summary>
    ''' AssessmentId and ReportLogoFile must be set before this runs; sub-reports are added in the
    ''' order targets, headers, questions, constraints.
    ''' </summary>
    Protected Overrides Sub InitialiseReport()
        Try

            Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")
            Dim cmd As New SqlCommand

            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "RPT_Specification_Assessment"
            cmd.Parameters.AddWithValue("@AssessmentID", AssessmentId)
            Rpt.ReportDataTable = DataFunctions.OpenDataTable(cmd)
            Rpt.ReportName = "SpecificationReport"

            cmd = New SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "RPT_Specification_TargetSub"
            cmd.Parameters.AddWithValue("@AssessmentID", AssessmentId)
            Dim sr4 As New clsSubReport(DataFunctions.OpenDataTable(cmd), "SpecificationReport_SubTarget")
            Rpt.SubReports.Add(sr4)

            cmd = New SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "RPT_Specification_HeaderSub"
            cmd.Parameters.AddWithValue("@AssessmentID", AssessmentId)
            Dim sr1 As New clsSubReport(DataFunctions.OpenDataTable(cmd), "SpecificationReport_SubHeader")
            Rpt.SubReports.Add(sr1)

            cmd = New SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "RPT_Specification_QuestionSub"
            cmd.Parameters.AddWithValue("@AssessmentID", AssessmentId)
            Dim questionDataTable As DataTable = DataFunctions.OpenDataTable(cmd)
            ' Both formula columns are rewritten in place before the table is handed to the
            ' sub-report.
            ConvertFormulaInDataTable(questionDataTable, "ResponseFormula")
            ConvertFormulaInDataTable(questionDataTable, "ScoreFormula")
            Dim sr3 As New clsSubReport(questionDataTable, "SpecificationReport_SubQuestions")
            Rpt.SubReports.Add(sr3)

            cmd = New SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "RPT_Specification_ConstraintSub"
            cmd.Parameters.AddWithValue("@AssessmentID", AssessmentId)
            Dim sr5 As New clsSubReport(DataFunctions.OpenDataTable(cmd), "SpecificationReport_SubConstraints")
            Rpt.SubReports.Add(sr5)

            Rpt.ReportLogoFile = ReportLogoFile

        Catch ex As Exception
            ' Errors are logged and then passed on to the caller.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsSpecificationReport InitialiseReport", eErrorLevel.High, "", False, 0)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' An empty logoFileName keeps whatever ReportLogoFile already holds. Any exception from the
    ''' parameterless GetReport is logged and becomes Nothing.
    ''' </summary>
    <Obsolete("ReportLogo should be set using default Company")>
    Public Overloads Function GetReport(ByVal logoFileName As String) As C1.C1Report.C1Report
        'This function needed for remote call to get a Specification report from an app server to a client
        Try
            If logoFileName <> String.Empty Then
                ReportLogoFile = logoFileName
            End If

            Return Me.GetReport()

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsSpecificationReport GetReport", eErrorLevel.High, "", False, 0)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A date-like scalar is returned as a date; Nothing, DBNull, a non-date or an error all give
    ''' Date.MinValue, so callers cannot tell "no value" from a failure.
    ''' </summary>
    Public Function GetAssessmentLastUpdate(assessmentGuid As Guid) As DateTime

        Try
            Dim cmd As New SqlCommand With {
                .Connection = SystemGlobals.myDb.cnn,
                .CommandType = CommandType.StoredProcedure,
                .CommandText = "QRY_Assessment_GetLastUpdate"
            }
            cmd.Parameters.AddWithValue("@AssessmentGUID", assessmentGuid)
            Dim retVal = cmd.ExecuteScalar()
            If IsDate(retVal) Then
                Return CDate(retVal)
            End If

            Return Date.MinValue

        Catch ex As Exception
            ' Log it and just return min date
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsSpecificationReport.OfflineSpecLastUpdated", eErrorLevel.Medium, "", False, 0)
            Return Date.MinValue
        End Try

    End Function

    'This method was made to rewrite each formula column after a refactor of formula fields
    Private Sub ConvertFormulaInDataTable(questionDataTable As DataTable, columnToModify As String)
        ' One builder serves the whole column. Null or empty values, and conversions that return
        ' empty, leave the stored text as it was; a missing column makes dr(columnToModify) throw.
        Dim formulaBuilder As New clsFormulaBuilder(UserID, AssessmentId)

        For Each dr As DataRow In questionDataTable.Rows
            Dim formula As String = SystemGlobals.ConvString(dr(columnToModify))
            If Not String.IsNullOrEmpty(formula) Then
                formula = formulaBuilder.ConvertToUserFormula(formula)
                If Not String.IsNullOrEmpty(formula) Then
                    dr(columnToModify) = formula
                End If
            End If
        Next
    End Sub

End Class

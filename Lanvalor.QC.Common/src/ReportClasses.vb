' Two QCReport subclasses build corrective action reports by overriding InitialiseReport. Each one
' runs stored procedures with the current UserID, a date range and filter values. It then loads
' the layouts from CommonReports.xml and binds the main DataTable to Rpt. The detail report adds
' audit trail and attachment image subreports, while the performance report draws a doughnut chart
' and places it as a picture in a report field. In both classes any exception is written to ErrLog
' at high level and then thrown again.
Imports C1.C1Report
Imports C1.C1Excel

Public Class clsCorrectiveActionDetailReport
    Inherits QCReport

    Enum eFilterBy
        User = 1
        [Group] = 2
        Supplier = 3
    End Enum

    Public Property FilterBy As eFilterBy
    Public Property FilterId As Integer
    Public Property ShowOsOnly As Boolean

    Protected Overrides Sub InitialiseReport()
        Try
            Dim sCmd As New SqlClient.SqlCommand
            With sCmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_CorrectiveActionDetail"
                .Parameters.AddWithValue("@UserID", UserID)
                .Parameters.AddWithValue("@DateFrom", DateFrom)
                ' DateFrom is passed as it stands, but DateTo goes through EndOfDate first; the
                ' chart query below does the same, so both queries cover the same range.
                .Parameters.AddWithValue("@DateTo", EndOfDate(DateTo))
                .Parameters.AddWithValue("@FilterBy", CInt(FilterBy))
                .Parameters.AddWithValue("@FilterID", FilterId)
                .Parameters.AddWithValue("@OutstandingOnly", ShowOsOnly)
            End With

            ' The layout file is loaded before the data table and report name are set on Rpt.
            Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

            Rpt.ReportDataTable = OpenDataTable(sCmd)
            Rpt.ReportName = "CADetailReport"

            'Audit Trail
            sCmd = New SqlClient.SqlCommand
            With sCmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_CorrectiveActionDetail_AuditTrail"
                .Parameters.AddWithValue("@UserID", UserID)
            End With
            ' The audit trail and image subreport procedures get only @UserID, not the dates or
            ' filters the main query uses.
            Dim sRpt As New clsSubReport(OpenDataTable(sCmd), "CADetailReport_SubAuditTrail")
            Rpt.SubReports.Add(sRpt)

            'images
            sCmd = New SqlClient.SqlCommand
            With sCmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_CorrectiveActionDetail_AttachmentImages"
                .Parameters.AddWithValue("@UserID", UserID)
            End With
            sRpt = New clsSubReport(OpenDataTable(sCmd), "CADetailReport_SubImages")
            Rpt.SubReports.Add(sRpt)

        Catch ex As Exception
            ' The error is logged and rethrown, so a partly set up report is not shown or exported.
            ErrLog.WriteToErrLog(ex, "clsCorrectiveActionDetailReport InitialiseReport", eErrorLevel.High, "", False, 0)
            Throw
        End Try

    End Sub

End Class  'clsCorrectiveActionDetailReport

Public Class clsCorrectiveActionPerformanceReport :  Inherits QCReport

    ''' <summary>
    ''' A value above zero turns on the matching filter and sends the ID and text lists; zero or
    ''' less sends only the type and leaves both lists out.
    ''' </summary>
    Public ReportFilterID_FilterBy As Integer
    Public ReportFilterID2_FilterBy As Integer

    ''' <summary>
    ''' These lists are read only when their filter type is above zero, so they must be set before
    ''' the report starts whenever that filter is on.
    ''' </summary>
    Public ReportFilterIDs As List(of Integer)
    Public ReportFilterText As List(Of String)
     Public ReportFilter2IDs As List(Of Integer)
    Public ReportFilter2Text As List(Of String)
    ''' <summary>
    ''' These joined string lists are filled while the main command is built and reused by the chart
    ''' command, so the main command must be built first.
    ''' </summary>
    Private ReportFilterIDStrings As List(Of String)
    Private ReportFilter2IDStrings As List(Of String)


    Public Sub New()
        'default constructor
    End Sub

    Public Sub New(ByVal userId As Integer)
        MyBase.New(userId)
    End Sub

    Public Overrides ReadOnly Property ReportFilterSpec() As clsReportFilterSpec
        Get
            Dim filterSpec As clsReportFilterSpec = MyBase.ReportFilterSpec
            ' The base filter spec is returned with its ReturnFilterType set to CorrectiveAction.
            filterSpec.ReturnFilterType = ReportFilterType.CorrectiveAction
            Return filterSpec
        End Get
    End Property

    Protected Overrides Sub InitialiseReport()
        Try
            Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

            Dim sCmd As New SqlClient.SqlCommand
            With sCmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_CorrectiveActionPerformance"
                .Parameters.AddWithValue("@UserID", UserID)
                .Parameters.AddWithValue("@DateFrom", DateFrom)
                .Parameters.AddWithValue("@DateTo", EndOfDate(DateTo))

                'Filter Params
                .Parameters.AddWithValue("@CAFilterTypeID1", ReportFilterID_FilterBy)
                If ReportFilterID_FilterBy > 0 Then
                    ' Each ID becomes a string and the strings are joined with commas, so IDs 3, 7
                    ' and 12 are sent as "3,7,12"; the texts are joined the same way.
                    ReportFilterIDStrings = ReportFilterIDs.ConvertAll(Function([int]) CStr([int]))
                    .Parameters.AddWithValue("@CAFilterID1_LIST", String.Join(",", ReportFilterIDStrings.ToArray))
                    .Parameters.AddWithValue("@CAFilterText1_LIST", String.Join(",", ReportFilterText.ToArray))
                End If

                .Parameters.AddWithValue("@CAFilterTypeID2", ReportFilterID2_FilterBy)
                If ReportFilterID2_FilterBy > 0 Then
                    ReportFilter2IDStrings = ReportFilter2IDs.ConvertAll(Function([int]) CStr([int]))
                    .Parameters.AddWithValue("@CAFilterID2_LIST", String.Join(",", ReportFilter2IDStrings.ToArray))
                    .Parameters.AddWithValue("@CAFilterText2_LIST", String.Join(",", ReportFilter2Text.ToArray))
                End If
            End With
            Dim dt As DataTable = OpenDataTable(sCmd)
            Rpt.ReportDataTable = dt
            Rpt.ReportName = "CorrectiveActionPerformanceReport"
            
            'create subreports
            Dim sCmd2 As New SqlClient.SqlCommand
            With sCmd2
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_CorrectiveActionPerformance_SubChart "
                .Parameters.AddWithValue("@UserID", UserID)
                .Parameters.AddWithValue("@DateFrom", DateFrom)
                .Parameters.AddWithValue("@DateTo", EndOfDate(DateTo))
                'Filter Params
                .Parameters.AddWithValue("@CAFilterTypeID1", ReportFilterID_FilterBy)
                ' The chart query gets the same filter types and ID lists as the main query but no
                ' text lists.
                If ReportFilterID_FilterBy > 0 Then
                    .Parameters.AddWithValue("@CAFilterID1_LIST", String.Join(",", ReportFilterIDStrings.ToArray))
                End If
                .Parameters.AddWithValue("@CAFilterTypeID2", ReportFilterID2_FilterBy)
                If ReportFilterID2_FilterBy > 0 Then
                    .Parameters.AddWithValue("@CAFilterID2_LIST", String.Join(",", ReportFilter2IDStrings.ToArray))
                End If

            End With
            Dim dtChart As DataTable = OpenDataTable(sCmd2)

            'create subreport chart
            Dim chth As New Infragistics.Win.UltraWinChart.UltraChart
            FormatWinChart(chth)

            With chth
                'setup custom palette for Green..Orange..Red colours
                .ColorModel.CustomPalette = New Color() {Color.ForestGreen, Color.Orange, Color.Red}

                .Legend.Visible = True
                Dim fnt As New Font("Verdana", 14)
                .Legend.Font = fnt
                .Legend.SpanPercentage = 30
                .Legend.BorderThickness = 0
                .BorderStyle = BorderStyle.FixedSingle
            End With

            ' With no chart rows the chart is not filled and fldChart gets no picture.
            If dtChart.Rows.Count = 0 Then
                chth.DataSource = Nothing
            Else
                'Fill & save chart as an image
                FillChartFromTable(dtChart, chth, Infragistics.UltraChart.Shared.Styles.ChartType.DoughnutChart, "Label", "NumberOfCAs", 0)

                'add applicable fields to Report here, do any formatting etc...
                If Rpt.InitialiseReport Then
                 
                    ' The field must exist in the loaded layout under this name.
                    Dim fldChart As C1.C1Report.Field = Rpt.Report.Fields.Item("fldChart")
                    chth.DoughnutChart.Labels.Visible = False
                    chth.DoughnutChart.OthersCategoryPercent = 0.0
                    ' The chart is sized to a fifth of the field, so a field 5000 wide and 2000
                    ' high gives a chart 1000 by 400.
                    chth.Width = CInt(fldChart.Width / 5)
                    chth.Height = CInt(fldChart.Height / 5)
                    chth.DoughnutChart.InnerRadius = 99
                    ' The field is not allowed to grow, so the picture is held to the field's
                    ' size.
                    fldChart.CanGrow = False
                    fldChart.Picture = ImageViaStream(chth, Nothing)

                End If
            End If

        Catch ex As Exception
            ' As in the detail report, the error is logged and rethrown so a partly built report
            ' goes no further.
            ErrLog.WriteToErrLog(ex, "clsCorrectiveActionPerformanceReport InitialiseReport", eErrorLevel.High, "", False, 0)
            Throw
        End Try

    End Sub

End Class  'clsCorrectiveActionPerformanceReport

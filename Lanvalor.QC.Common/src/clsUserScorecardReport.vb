' Builds the user scorecard report on top of QCReport. InitialiseReport runs a fill procedure for
' the user, then runs the RPT_Scorecard query with the date range and the report-by, date-grouping
' and detail-grouping choices. It loads the report definition from CommonReports.xml, binds the
' query result, and relabels the title and header fields to match the choices. The list of allowed
' report-by choices is built lazily once per instance. It feeds both AllowedReportByItems for
' selection and the title text for lookup-based choices. GroupDetailBy is stored as the single
' entry of the inherited GroupByIDs list.
Imports RentaRio.Lanvalor.QC.Reporting
Imports LanvaLorStorage.Core
Imports System.Data.SqlClient
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

Public Class clsUserScorecardReport
    Inherits QCReport
    Public Sub New()
        MyBase.New()
        ' Both constructors default the detail grouping to 2, which labels lblGroupBy with the
        ' stock-code caption.
        GroupDetailBy = 2
    End Sub
    Public Sub New(userId As Integer)
        MyBase.new(userId)
        GroupDetailBy = 2
    End Sub

    Private _reportByItems As List(Of ByItem) = Nothing
    ''' <summary>
    ''' The list is built on first access and then cached, so later changes to the hide-user setting
    ''' or to the lookups are not seen by this instance.
    ''' </summary>
    Private ReadOnly Property ReportByItems As List(Of ByItem)
        Get
            If _reportByItems Is Nothing Then
                LoadReportByItems()
            End If
            Return _reportByItems
        End Get
    End Property

#Region "report-by & groupby properties"
    Public Property ReportBy As eReportBy
    Public Property GroupDatesBy As eGroupDatesBy
    ''' <summary>
    ''' The getter gives the first entry of GroupByIDs, or 0 if the list is empty. The setter
    ''' replaces the whole list with one element, which drops any other IDs.
    ''' </summary>
    Public Property GroupDetailBy As Integer
        Get
            Return GroupByIDs.FirstOrDefault()
        End Get
        Set(value As Integer)
            GroupByIDs = New List(Of Integer) From {value}
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Columns are added without a type, so they hold text. AcceptChanges leaves the returned rows
    ''' marked as unchanged.
    ''' </summary>
    Public Function AllowedReportByItems() As DataTable
        Dim dt = New DataTable()
        dt.Columns.Add("ReportByID")
        dt.Columns.Add("ReportBy")

        For Each by In ReportByItems
            dt.Rows.Add(by.ById, by.Name)
        Next

        dt.AcceptChanges()
        Return dt
    End Function


    ''' <summary>
    ''' The resulting order is User (unless the setting hides it), Location, Region, then whichever
    ''' of lookups 53 and 54 the user's lookup query returns, in the query's row order.
    ''' </summary>
    Private Sub LoadReportByItems()
        _reportByItems = New List(Of ByItem)
        Dim config As New clsConfig()
        If Not config.GetBooleanSetting(clsConfig.eOptionID.HideUserSummariesFromReports) Then
            _reportByItems.Add(New ByItem() With {.ById = 1, .Name = myResources.LookupResource("CAP_User")})
        End If
        _reportByItems.Add(New ByItem() With {.ById = 2, .Name = myResources.LookupResource("CAP_Location")})
        _reportByItems.Add(New ByItem() With {.ById = 3, .Name = myResources.LookupResource("CAP_Region")})

        Dim dlook = New clsDataLookup(UserID)
        Dim dtLookups = OpenDataTable(dlook.GetCommand("QRY_DataLookup_Combo"))
        ' These IDs match eReportBy.SupplierSite and eReportBy.Store, so each lookup ID can serve
        ' directly as a ReportBy value.
        Dim allowedLookups = New List(Of Integer) From {53, 54}
        For Each row As DataRow In dtLookups.Rows
            Dim dlookID = CInt(row("DataLookupID"))
            If allowedLookups.Contains(dlookID) Then
                _reportByItems.Add(New ByItem() With {.ById = dlookID, .Name = CStr(row("DataLookup"))})
            End If
        Next

    End Sub


    Private Structure ByItem
        Public ById As Integer
        Public Name As String
    End Structure

    ''' <summary>
    ''' Returns Nothing when ReportBy is not in the allowed list, for example when User is hidden or
    ''' a lookup was not returned.
    ''' </summary>
    Private Function ReportByName() As String
        Return (From x In ReportByItems Where x.ById = ReportBy Select x.Name) _
            .FirstOrDefault()
    End Function

    Public Enum eReportBy
        User = 1
        Location = 2
        Region = 3
        SupplierSite = 53
        Store = 54
    End Enum

    Public Enum eGroupDatesBy
        Day = 1
        Week = 2
        Total = 3
    End Enum

    Public Overrides Property IsGroupingRequired As Boolean = True

    Public Function AllowedGroupByCommand() As SqlCommand
        Dim f As New clsReportFilter(UserID)
        Return f.GetFilterByCommand(ReportFilterType.Response, False)
    End Function

    ''' <summary>
    ''' The fill procedure runs at once with ExecuteNonQuery. The report query only runs later, at
    ''' OpenDataTable, after the fill has completed for this user.
    ''' </summary>
    Protected Overrides Sub InitialiseReport()
        Try
            Dim cmd = New SqlCommand With {
                .Connection = myDb.cnn,
                .CommandType = CommandType.StoredProcedure,
                .CommandText = "RPT_Scorecard_FillSelected"
                }
            With cmd
                .Parameters.AddWithValue("@UserID", UserID)
                .ExecuteNonQuery()
            End With

            cmd = New SqlCommand With {
                .Connection = myDb.cnn,
                .CommandType = CommandType.StoredProcedure,
                .CommandText = "RPT_Scorecard"
                }
            With cmd
                .Parameters.AddWithValue("@UserID", UserID)
                .Parameters.AddWithValue("@DateFrom", DateFrom)
                .Parameters.AddWithValue("@DateTo", DateTo)
                ' Enums are sent as their numbers. For example, Store sends 54 and Week sends 2.
                .Parameters.AddWithValue("@ReportBy", CInt(ReportBy))
                .Parameters.AddWithValue("@GroupDatesBy", CInt(GroupDatesBy))
                .Parameters.AddWithValue("@GroupDetailBy", GroupDetailBy)
            End With

            ' The definition and data table must be set before Rpt.InitialiseReport. If that call
            ' returns False, every label is left untouched.
            Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")
            Rpt.ReportDataTable = OpenDataTable(cmd)

            Rpt.ReportName = "UserScorecardReport"
            If Not Rpt.InitialiseReport() Then
                Return
            End If

            ' The title is read with Fields rather than ExistingField, so the layout must contain
            ' lblTitle. The labels below are optional. For Region, the title becomes the
            ' upper-cased region caption, a space, then the layout's own title text.
            Dim field = Rpt.Report.Fields("lblTitle")
            Select Case ReportBy
                Case eReportBy.User
                    field.Text = myResources.LookupResource("CAP_User").ToUpper & " " & field.Text
                Case eReportBy.Location
                    field.Text = myResources.LookupResource("CAP_Location").ToUpper & " " & field.Text
                Case eReportBy.Region
                    field.Text = myResources.LookupResource("CAP_Region").ToUpper & " " & field.Text
                Case Else
                    ' Lookup-based choices use the lookup's own name. If that name is not found,
                    ' the title keeps its layout text.
                    Dim byName = ReportByName()
                    If byName IsNot Nothing Then
                        field.Text = byName.ToUpper & " " & field.Text
                    End If
            End Select

            field = Rpt.ExistingField("lblGroupBy")
            If field IsNot Nothing Then
                ' Only values 1 to 5 get a caption. Any other GroupDetailBy leaves the layout's
                ' text.
                Select Case GroupDetailBy
                    Case 1
                        field.Text = myResources.LookupResource("CAP_Supplier")
                    Case 2
                        field.Text = myResources.LookupResource("CAP_StockCode")
                    Case 3
                        field.Text = myResources.LookupResource("CAP_StockCodeArea")
                    Case 4
                        field.Text = myResources.LookupResource("CAP_StockCodeGroup")
                    Case 5
                        field.Text = myResources.LookupResource("CAP_StockCodeSubGroup")
                End Select
            End If

            field = Rpt.ExistingField("lblReportBy1")
            If field IsNot Nothing Then
                ' Region falls to Case Else here, so Location and Region both show the location
                ' caption.
                Select Case ReportBy
                    Case eReportBy.User
                        field.Text = myResources.LookupResource("CAP_Name").ToUpper & ": "
                    Case eReportBy.Store
                        field.Text = myResources.LookupResource("CAP_Store").ToUpper & ": "
                    Case eReportBy.SupplierSite
                        field.Text = myResources.LookupResource("CAP_SupplierSite").ToUpper & ": "
                    Case Else
                        field.Text = myResources.LookupResource("CAP_Location").ToUpper & ": "
                End Select
            End If

            field = Rpt.ExistingField("lblReportBy2")
            If field IsNot Nothing Then
                ' The second header column shows location for the User report and region for every
                ' other choice.
                Select Case ReportBy
                    Case eReportBy.User
                        field.Text = myResources.LookupResource("CAP_Location").ToUpper & ": "
                    Case Else
                        field.Text = myResources.LookupResource("CAP_Region").ToUpper & ": "
                End Select
            End If

        Catch ex As Exception
            ' Errors are logged and rethrown to the caller.
            ErrLog.WriteToErrLog(ex, "clsUserScorecardReport InitialiseReport", eErrorLevel.High, "", False, 0)
            Throw
        End Try
    End Sub

End Class

Imports System.Data.SqlClient

Public Class clsResponseComparisonReport
    Inherits QCReport

    Sub New(UserID As Integer)
        Me.UserID = UserID
    End Sub

    Dim _responseIDs As List(Of Integer)

    Public Property ResponseIDs As IEnumerable(Of Integer)
        Get
            Return _responseIDs
        End Get
        Set(value As IEnumerable(Of Integer))
            ' Nothing is treated as an empty list, which still clears the user's temporary
            ' selection.
            If value Is Nothing Then
                value = Enumerable.Empty(Of Integer)()
            End If
            _responseIDs = value.ToList

            'Clear out any existing row in this method and add alternate rows so single/1st will go in column 3 (Paste1) and double/2nd will go in column 2 (not Copy1 or Original) (ENG-1387)
            Dim tData As New clsTempData(UserID, Nothing)
            tData.ClearTempSelected()

            Dim i As Integer = 0 'assuming we only have 3 or fewer rows!

            ' Only the first three IDs are stored, numbered "1" to "3" in order. Any further IDs
            ' stay in ResponseIDs but never reach the report.
            For Each id In _responseIDs.Take(3)
                i += 1
                tData.AddTempSelected(id, CStr(i))
            Next

        End Set
    End Property


    ''' <summary>
    ''' The stored procedures read the temporary selection by UserID, so ResponseIDs must be set
    ''' before this runs.
    ''' </summary>
    Protected Overrides Sub InitialiseReport()

        'create the report here as the whole report is populated by storred procedures
        'based on the useridentifier in the tempselected value
        'but they need to be populated from the tempselected records


        Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "ResponseComparison.xml")

        'Load the Reponse data
        Dim cmd = New SqlCommand
        cmd.Connection = SystemGlobals.myDb.cnn
        cmd.CommandType = CommandType.StoredProcedure
        cmd.CommandText = "RPT_Comparison_Response"
        cmd.Parameters.AddWithValue("@UserID", UserID)
        Rpt.ReportDataTable = DataFunctions.OpenDataTable(cmd)
        Rpt.ReportName = "ComparisonReport"

        'Headers
        cmd = New SqlCommand
        cmd.Connection = SystemGlobals.myDb.cnn
        cmd.CommandType = CommandType.StoredProcedure
        cmd.CommandText = "RPT_Comparison_ResponseHeader"
        cmd.Parameters.AddWithValue("@UserID", UserID)
        ' The subreport names must match subreport field names in the layout, or their data is
        ' never attached.
        Dim subreportHeader As New clsSubReport(DataFunctions.OpenDataTable(cmd), "ComparisonReport_SubHeader")
        Rpt.SubReports.Add(subreportHeader)

        'Questions
        cmd = New SqlCommand
        cmd.Connection = SystemGlobals.myDb.cnn
        cmd.CommandType = CommandType.StoredProcedure
        cmd.CommandText = "RPT_Comparison_ResponseQuestion"
        cmd.Parameters.AddWithValue("@UserID", UserID)
        Dim subreportQuestions As New clsSubReport(DataFunctions.OpenDataTable(cmd), "ComparisonReport_SubQuestions")
        Rpt.SubReports.Add(subreportQuestions)

    End Sub

End Class

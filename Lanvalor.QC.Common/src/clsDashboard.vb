Public Class clsDashboard
    Private UserID As Integer

    Public Sub New(pUserID As Integer)
        UserID = pUserID
    End Sub

    Public Sub New()
        ' SystemGlobals.myUser must already be set, or this constructor throws.
        UserID = SystemGlobals.myUser.UserID
    End Sub

    ''' <summary>
    ''' Builds the command but does not run it. It is returned even if setup throws.
    ''' </summary>
    Public Function GetDashboardReportCommand() As SqlClient.SqlCommand
        Dim result As New SqlClient.SqlCommand

        Try
            With result
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_DashboardReport_Combo"
                .Parameters.AddWithValue("@UserID", UserID)
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsDashboard GetDashboardReportCommand", eErrorLevel.Medium)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns Nothing if the query fails.
    ''' </summary>
    Public Function GetSelectedReports() As DataTable
        Dim result As DataTable = Nothing

        Try

            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "QRY_DashboardReport_SelectedList"
            myCMD.Parameters.AddWithValue("@UserID", UserID)
            result = DataFunctions.OpenDataTable(myCMD)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsDashboard GetSelectedReports", eErrorLevel.High)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' The scalar is passed through SystemGlobals.NullToZero before use. 0 is also returned if the
    ''' call throws, so callers cannot tell a failure from a zero result.
    ''' </summary>
    Public Function GetMaxResponseID() As Integer
        Dim result As Integer = 0

        Try

            Dim myCMD As New SqlClient.SqlCommand
            myCMD.Connection = SystemGlobals.myDb.cnn
            myCMD.CommandType = CommandType.StoredProcedure
            myCMD.CommandText = "QRY_Dashboard_MaxResponseID"
            result = SystemGlobals.NullToZero(myCMD.ExecuteScalar)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsDashboard GetMaxResponseID", eErrorLevel.High)
        End Try
        Return result
    End Function

End Class

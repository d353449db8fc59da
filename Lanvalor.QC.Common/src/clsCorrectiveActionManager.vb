' Runs the overdue corrective action escalation procedure whenever an instance is created, then
' builds stored procedure commands on the shared connection in SystemGlobals.myDb, each carrying
' the instance's user ID. GetCorrectiveActionData returns the corrective action list as a DataSet,
' optionally narrowed by a report filter's dates. GetLookupDataCommand first asks the database
' which stored procedure serves a view, then derives that procedure's parameters and fills them
' from the public filter fields, so callers must set those fields before calling it. Failures are
' logged through SystemGlobals.ErrLog and turned into Nothing or False rather than thrown.
Option Strict On

Imports System.Data.SqlClient

Public Class clsCorrectiveActionManager

    Private UserID As Integer

    'filter related fields
    Public ReportFilterID As Integer
    ''' <summary>
    ''' These fields and ReportFilterID are read only by GetLookupDataCommand, and only when the
    ''' derived procedure has a parameter of the same name.
    ''' </summary>
    Public FilterID As Integer
    Public FilterText As String
    Public DateFrom As Date
    Public DateTo As Date


    Public Sub New(ByVal pUserID As Integer)
        UserID = pUserID

        'Check For Overdue Corrective Action and escalate if necesary.
        EscalateCorrectiveActions()

    End Sub

    '19705 Ensure that the CorrectiveAction Module performs a UserId of System; Not bound by Secuirty Ids/Roles...So everyone sees the same thing...
    Public Sub New()
        UserID = SystemGlobals.myUser.UserID   ' System User
        'Check For Overdue Corrective Action and escalate if necesary.
        EscalateCorrectiveActions()

    End Sub
    'Check For Overdue Corrective Action and escalate if necesary.
    Private Sub EscalateCorrectiveActions()
        Dim mySqlCmd As SqlCommand

        ' Errors are logged and swallowed, so a failed escalation never stops construction.
        Try
            mySqlCmd = New SqlCommand
            mySqlCmd.Connection = SystemGlobals.myDb.cnn
            mySqlCmd.CommandType = CommandType.StoredProcedure
            mySqlCmd.CommandText = "APP_CorrectiveAction_Escalation"
            mySqlCmd.ExecuteNonQuery()
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveActionManager UpdateTaskSchedule", eErrorLevel.Medium, "", False, 0)
        End Try

    End Sub

    Public Function GetCorrectiveActionData(Optional ByVal filter As clsReportFilterContent = Nothing) As DataSet
        Dim mySqlCmd As SqlCommand
        ' These locals shadow the public DateFrom and DateTo fields, which this method leaves
        ' untouched.
        Dim DateFrom As Nullable(Of Date) = Nothing
        Dim DateTo As Nullable(Of Date) = Nothing
        Dim IsFilterApplied As Boolean = False

        ' Date.MinValue and Date.MaxValue less one second count as open bounds and stay Nothing,
        ' so a filter with DateFrom = Date.MinValue and DateTo = Date.MaxValue.AddSeconds(-1)
        ' sends no dates but still sets @IsFilterApplied.
        If filter IsNot Nothing Then
            Dim clsFilter As clsReportFilter = New clsReportFilter(UserID, filter.FilterSpec.ReturnFilterType)
            clsFilter.ApplyFilter(filter, Nothing, Nothing)

            'Convert the dates to nullable if they are set in the filter.
            If filter.DateFrom > Date.MinValue Then
                DateFrom = filter.DateFrom
            End If
            If filter.DateTo < Date.MaxValue.AddSeconds(-1) Then
                DateTo = filter.DateTo
            End If
            IsFilterApplied = True
        End If

        mySqlCmd = New SqlCommand("QRY_CorrectiveAction_List", SystemGlobals.myDb.cnn)
        mySqlCmd.CommandType = CommandType.StoredProcedure
        Using mySqlCmd
            With mySqlCmd
                .Parameters.AddWithValue("@UserID", UserID)
                .Parameters.AddWithValue("@DateFrom", DateFrom)
                .Parameters.AddWithValue("@DateTo", DateTo)
                .Parameters.AddWithValue("@IsFilterApplied", IsFilterApplied)
                ' The Using block disposes the command once OpenDataSet returns.
                Return DataFunctions.OpenDataSet(mySqlCmd, False)
            End With
        End Using
    End Function

    Public Function GetLookupComboCommand() As SqlCommand
        Dim mySqlCmd As SqlCommand = New SqlCommand

        Try
            mySqlCmd.Connection = SystemGlobals.myDb.cnn
            mySqlCmd.CommandType = CommandType.StoredProcedure
            mySqlCmd.CommandText = "QRY_CorrectiveActionManager_Combo"
            mySqlCmd.Parameters.AddWithValue("@UserID", UserID)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveActionManager GetLookupComboCommand", eErrorLevel.Medium, "", False, 0)
        End Try

        ' If setup fails the command is still returned, possibly without its connection, text or
        ' parameter.
        Return mySqlCmd
    End Function

    Public Function GetLookupDataCommand(ByVal intViewID As Integer) As SqlCommand
        Dim mySqlCmd As SqlCommand = New SqlCommand

        Dim strSourceCmd As String
        Dim intCount As Integer

        Try
            mySqlCmd.Connection = SystemGlobals.myDb.cnn
            mySqlCmd.CommandType = CommandType.StoredProcedure
            mySqlCmd.CommandText = "QRY_CorrectiveActionManager_SourceCommand"

            With mySqlCmd
                .Parameters.AddWithValue("@CAMViewID", intViewID)

                ' The scalar result is taken as the name of the stored procedure that supplies the
                ' view's data.
                strSourceCmd = SystemGlobals.ConvString(.ExecuteScalar)
            End With

            ' An empty or missing name means the view has no source, and the caller receives
            ' Nothing.
            If strSourceCmd = "" Then
                mySqlCmd = Nothing
            Else
                mySqlCmd = New SqlCommand

                ' Set up the command Object
                mySqlCmd.Connection = SystemGlobals.myDb.cnn
                mySqlCmd.CommandType = CommandType.StoredProcedure
                mySqlCmd.CommandText = strSourceCmd

                ' DeriveParameters asks the server for the procedure's parameter list; the loop
                ' then fills only the names it recognises, leaving any others without a value.
                SqlCommandBuilder.DeriveParameters(mySqlCmd)

                For intCount = 0 To mySqlCmd.Parameters.Count - 1
                    Select Case mySqlCmd.Parameters(intCount).ParameterName
                        Case "@UserID"
                            mySqlCmd.Parameters(intCount).Value = UserID
                        Case "@ReportFilterID"
                            mySqlCmd.Parameters(intCount).Value = ReportFilterID
                        Case "@FilterID"
                            mySqlCmd.Parameters(intCount).Value = FilterID
                        Case "@FilterText"
                            mySqlCmd.Parameters(intCount).Value = FilterText
                        Case "@DateFrom"
                            ' These are the public fields, not nullable, so an unset field is sent
                            ' as the default Date.
                            mySqlCmd.Parameters(intCount).Value = DateFrom
                        Case "@DateTo"
                            mySqlCmd.Parameters(intCount).Value = DateTo
                    End Select
                Next
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveActionManager GetLookupDataCommand", eErrorLevel.Medium, "", False, 0)
            ' Any failure, including a procedure name the server cannot resolve, yields Nothing.
            mySqlCmd = Nothing
        End Try

        Return mySqlCmd
    End Function


    Public Function GetEnableDateFilter(ByVal intViewID As Integer) As Boolean
        Dim mySqlCmd As SqlCommand = New SqlCommand

        Try
            mySqlCmd.Connection = SystemGlobals.myDb.cnn
            mySqlCmd.CommandType = CommandType.StoredProcedure
            mySqlCmd.CommandText = "QRY_CorrectiveActionManager_EnableDateFilter "

            With mySqlCmd
                .Parameters.AddWithValue("@CAMViewID", intViewID)
                ' A missing result converts to False; a failed call or an unconvertible value is
                ' logged and also gives False.
                Return CBool(.ExecuteScalar)
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveActionManager GetEnableDateFilter", eErrorLevel.Medium, "", False, 0)
        End Try

        Return False
    End Function

End Class

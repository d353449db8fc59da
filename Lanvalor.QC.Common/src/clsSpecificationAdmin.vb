''' <summary>
''' Manages specification headers and the per-assessment spec headers attached to them, through
''' stored procedures run on the shared myDb.cnn connection. The read methods return DataTables from
''' OpenDataTable. The caller edits those tables and hands them back to the matching Save method,
''' which walks the rows, sends only Added or Modified ones, and stops at the first row whose
''' procedure returns an ID of zero or less. UserID is fixed at construction, either from the
''' argument or from the signed-in user, and is sent with each save and delete. Every data method
''' logs exceptions to ErrLog and reports failure as Nothing or False instead of throwing.
''' </summary>
Public Class clsSpecificationAdmin
    Dim UserID As Integer
    Sub New(ByVal pUserID As Integer)
        UserID = pUserID
    End Sub
    Sub New()
        ' Reads the ID from SystemGlobals.myUser, so myUser must already be populated before this
        ' constructor runs.
        UserID = SystemGlobals.myUser.UserID
    End Sub
    Public Function GetSpecificationHeader(ByVal intAssessmentTypeID As Integer) As DataTable
        Dim dt As DataTable = Nothing
        Try

            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_SpecificationHeader_AdminList"
            cmd.Parameters.AddWithValue("@AssessmentTypeID", intAssessmentTypeID)
            dt = OpenDataTable(cmd)

            ' These defaults make rows added to the returned table carry the requested assessment
            ' type and start with both hide flags False, so SaveSpecificationHeader sends those
            ' columns filled in. If a named column is missing, the resulting exception is logged
            ' and the table is returned without the remaining defaults.
            dt.Columns("AssessmentTypeID").DefaultValue = intAssessmentTypeID
            dt.Columns("Hide").DefaultValue = False
            dt.Columns("HideFromReports").DefaultValue = False

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsSpecificationAdmin GetSpecificationHeader", eErrorLevel.High)
        End Try
        Return dt
    End Function
    Public Function SaveSpecificationHeader(ByVal dt As DataTable) As Boolean
        Dim bolStatus As Boolean = False
        Try


            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_SpecificationHeader"
            ' The one command object is reused for every row, so its parameters are cleared and
            ' rebuilt from the current row on each pass.
            For Each dr As DataRow In dt.Rows
                If dr.RowState <> DataRowState.Deleted Then
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@UserID", UserID)
                    For Each dc As DataColumn In dt.Columns
                        ' Columns prefixed Lookup_ are left out, which lets the table carry extra
                        ' columns. Every other column becomes a parameter named "@" plus the
                        ' column name, so each of those columns must match a parameter of
                        ' SAVE_SpecificationHeader.
                        If Not dc.ColumnName.StartsWith("Lookup_") Then
                            cmd.Parameters.AddWithValue("@" + dc.ColumnName, dr(dc.ColumnName))
                        End If
                    Next
                    ' Unchanged rows still have their parameters built but are never executed.
                    If dr.RowState = DataRowState.Added OrElse dr.RowState = DataRowState.Modified Then 'Saves provided at least one value is supplied
                        ' The jump skips bolStatus = True, so the method returns False. No
                        ' transaction wraps the loop, so rows executed before the failing one are
                        ' not undone here.
                        If CInt(cmd.ExecuteScalar) <= 0 Then GoTo AbortSave
                    End If
                End If
            Next
            bolStatus = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsSpecificationAdmin SaveSpecificationHeader", eErrorLevel.High)
        End Try
AbortSave:
        Return bolStatus
    End Function
    ''' <summary>
    ''' Runs at once against the given ID and does not touch any DataTable. Deleted rows in the Save
    ''' methods' tables are skipped, so deletion is done only through this call.
    ''' </summary>
    Public Function DeleteSpecificationHeader(ByVal intSpecificationHeaderID As Integer) As Boolean
        Dim bolStatus As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_SpecificationHeader_Delete"
            cmd.Parameters.AddWithValue("@SpecificationHeaderID", intSpecificationHeaderID)
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.ExecuteNonQuery()
            bolStatus = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsSpecificationAdmin DeleteSpecificationHeader", eErrorLevel.Medium)
        End Try
        Return bolStatus
    End Function
    Public Function GetAssessmentSpecHeader(ByVal intAssessmentID As Integer) As DataTable
        Dim dt As DataTable = Nothing
        Try

            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_AssessmentSpecHeader_AdminList"
            cmd.Parameters.AddWithValue("@AssessmentID", intAssessmentID)
            ' Supplies the rows that SaveAssessmentSpecHeader later takes back as dtHeader.
            dt = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsSpecificationAdmin GetAssessmentSpecHeader", eErrorLevel.High)
        End Try
        Return dt
    End Function
    Public Function GetAssessmentSpecHeaderMulti(ByVal intAssessmentSpecHeaderID As Integer) As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_AssessmentSpecHeaderMulti_AdminList"
            cmd.Parameters.AddWithValue("@AssessmentSpecHeaderID", intAssessmentSpecHeaderID)
            dt = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsSpecificationAdmin GetAssessmentSpecHeaderMulti", eErrorLevel.High)
        End Try
        Return dt
    End Function
    Public Function SaveAssessmentSpecHeader(ByVal intAssessmentID As Integer, ByVal dtHeader As DataTable) As Boolean
        Dim bolStatus As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_AssessmentSpecHeader"
            ' DeriveParameters asks the server for the procedure's parameter list once, before the
            ' loop, and the same parameter objects are refilled for each row. Every input
            ' parameter other than @AssessmentID and @UserID therefore needs a dtHeader column of
            ' the same name; otherwise dr(strParam) throws and the whole save returns False.
            SqlClient.SqlCommandBuilder.DeriveParameters(cmd)
            For Each dr As DataRow In dtHeader.Rows
                If dr.RowState <> DataRowState.Deleted Then
                    'Add AssessmentID and UserID parameters to header command - applies to all rows
                    Dim X As Integer
                    For X = 0 To cmd.Parameters.Count - 1
                        ' The Input filter excludes the @RETURN_VALUE parameter that
                        ' DeriveParameters adds, since it has no matching column.
                        If cmd.Parameters(X).Direction = ParameterDirection.Input Then
                            Select Case cmd.Parameters(X).ParameterName
                                Case "@AssessmentID"
                                    cmd.Parameters(X).Value = intAssessmentID
                                Case "@UserID"
                                    cmd.Parameters(X).Value = UserID
                                Case Else
                                    ' For example, the parameter "@Spec_SourceID" reads the row's
                                    ' "Spec_SourceID" column.
                                    Dim strParam As String = cmd.Parameters(X).ParameterName.Replace("@", "")
                                    cmd.Parameters(X).Value = dr(strParam)
                            End Select
                        End If
                    Next
                    If dr.RowState = DataRowState.Added OrElse dr.RowState = DataRowState.Modified Then 'Saves provided at least one value is supplied
                        ' The first column of the first result row is taken as the header ID. A
                        ' DBNull result fails the implicit Integer conversion, and that exception
                        ' is logged.
                        Dim intAssessmentSpecHeaderID As Integer = cmd.ExecuteScalar
                        If intAssessmentSpecHeaderID <= 0 Then
                            GoTo AbortSave
                        Else
                            Dim tmp As New clsTempData(UserID)
                            ' ClearTempSelected runs for each saved row before the optional
                            ' AddTempSelected calls. The SAVE_AssessmentSpecHeaderMulti call below
                            ' runs whether or not anything was added.
                            Call tmp.ClearTempSelected()
                            If SystemGlobals.NullToZero(dr("Spec_SourceID")) = -1 Then               'Multi-select  
                                ' The two comma-separated lists are paired by position. For
                                ' example, IDs "3, 7" and texts "Red, Blue" become (3, "Red") and
                                ' (7, "Blue") after trimming.
                                Dim IDs() As String = SystemGlobals.ConvString(dr("MultiSelectID")).Split(",")
                                Dim Texts() As String = SystemGlobals.ConvString(dr("MultiSelectText")).Split(",")
                                'Save multi-selects
                                If IDs.Length > 0 And IDs.Length = Texts.Length Then
                                    For Y As Integer = 0 To IDs.Length - 1
                                        ' Val reads leading digits and yields 0 when there are
                                        ' none, e.g. "12x" gives 12 and "x" gives 0.
                                        Call tmp.AddTempSelected(CInt(Val(IDs(Y).Trim)), Texts(Y).Trim)
                                    Next
                                End If
                            End If
                            Dim cmdHM As New SqlClient.SqlCommand
                            cmdHM.Connection = myDb.cnn
                            cmdHM.CommandType = CommandType.StoredProcedure
                            cmdHM.CommandText = "SAVE_AssessmentSpecHeaderMulti"
                            ' This call uses the header ID just returned, so it runs only after
                            ' the header row itself has saved successfully.
                            cmdHM.Parameters.AddWithValue("@AssessmentSpecHeaderID", intAssessmentSpecHeaderID)
                            cmdHM.Parameters.AddWithValue("@UserID", UserID)
                            cmdHM.ExecuteNonQuery()
                        End If
                    Else

                        Dim intAssessmentSpecHeaderID As Integer = SystemGlobals.NullToZero(dr("AssessmentSpecHeaderID"))

                    End If
                End If
            Next
            bolStatus = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsSpecificationAdmin SaveAssessmentSpecHeader", eErrorLevel.High)
        End Try
AbortSave:
        Return bolStatus
    End Function
End Class

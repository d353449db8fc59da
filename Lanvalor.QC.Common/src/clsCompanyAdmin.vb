' Data access for companies on behalf of one user: every call runs a stored procedure through myDb
' and passes UserID. Failures are logged and reported as False or Nothing rather than thrown.
' Save(DataTable) walks the changed and deleted rows and dispatches them to Delete or to
' Save(DataRow). Save(DataRow) maps the row's columns onto the procedure's parameters and writes
' the returned ID back into the row.
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports System.Reflection
Imports System.Data.SqlClient

Public Class clsCompanyAdmin

#Region "Constructor"

    Private _userID As Integer = Nothing
    Public Property UserID() As Integer
        Get
            Return _userID
        End Get
        Private Set(ByVal value As Integer)
            _userID = value
        End Set
    End Property

    Public Sub New(ByVal userID As Integer)
        Me.UserID = userID
    End Sub

    Public Sub New()
        If SystemGlobals.myUser IsNot Nothing Then
            ' Without a current user, UserID stays 0.
            UserID = myUser.UserID
        End If
    End Sub

#End Region

#Region "Queries"

    Public Function HasCompanies(Optional ByVal includeHidden As Boolean = False) As Boolean
        Try
            ' Any exception, including one from a Nothing result, counts as having no companies.
            Return (GetCompanyListDT(includeHidden).Rows.Count > 0)
        Catch
            Return False
        End Try
    End Function

    Public Function GetCompanyListDT(Optional ByVal showHidden As Boolean = False) As DataTable
        Try
            Dim dt As DataTable = myDb.ExecuteQuery("QRY_Company_AdminList", New With {.UserID = UserID, .ShowHidden = showHidden}, 0)
            ' Gives new rows, such as those clsCompany creates with NewRow, a Hide of False
            ' instead of DBNull.
            dt.Columns("Hide").DefaultValue = False
            Return dt
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, MethodBase.GetCurrentMethod.Name, eErrorLevel.Medium, "", False, 0)
            Return Nothing
        End Try
    End Function

#End Region

#Region "Modifications"

    Public Function Delete(ByVal companyID As Integer) As Boolean
        Try
            myDb.ExecuteNonQuery("UP_Company_Delete", New With {.UserID = UserID, .CompanyID = companyID}, 0)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, MethodBase.GetCurrentMethod.Name, eErrorLevel.Medium, "", False, 0)
            Return False
        End Try
        Return True
    End Function

    Public Function Save(ByVal dataRow As DataRow) As Boolean
        Dim cmd As New SqlCommand
        Try
            Dim Result As Integer
            Dim companyID As Integer = Nothing
            If Not IsNull(dataRow("CompanyID")) Then companyID = CInt(dataRow("CompanyID"))
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_Company"
            ' Asks the server for SAVE_Company's parameters. The loop then fills only those that
            ' match a column name, e.g. column CompanyName fills @CompanyName.
            SqlCommandBuilder.DeriveParameters(cmd)

            For Each dc As DataColumn In dataRow.Table.Columns
                If cmd.Parameters.Contains("@" & dc.ColumnName) Then
                    cmd.Parameters("@" & dc.ColumnName).Value = dataRow(dc.ColumnName)
                End If
            Next

            ' Set after the loop so it overrides any UserID column in the row.
            cmd.Parameters("@UserID").Value = UserID

            ' The scalar result is taken as the company ID and written back. AcceptChanges then
            ' marks the row Unchanged, so a later table save skips it.
            Result = CInt(cmd.ExecuteScalar)

            dataRow("CompanyID") = Result
            dataRow.AcceptChanges()
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, MethodBase.GetCurrentMethod.Name, eErrorLevel.Medium, "", False, 0)
            Return False
        Finally
            cmd.Dispose()
        End Try
        Return True
    End Function

    Public Function Save(ByVal dt As DataTable) As Boolean
        Dim companys As New List(Of clsCompany)
        Dim Result As Boolean = True
        ' Deleted rows are included explicitly, and their CompanyID is readable only from the
        ' Original version. One failure does not stop the loop; it only makes the overall result
        ' False.
        For Each dr As DataRow In dt.Select(Nothing, Nothing, DataViewRowState.CurrentRows Or DataViewRowState.Deleted)
            If dr.RowState = DataRowState.Deleted Then
                If Delete(CInt(dr("CompanyID", DataRowVersion.Original))) Then
                    dr.AcceptChanges()
                Else
                    Result = False
                End If
            ElseIf dr.RowState <> DataRowState.Unchanged Then
                If Not Save(dr) Then
                    Result = False
                End If
            End If
        Next
        Return Result
    End Function

#End Region

#Region "Included in other area"

    Function DefaultCompany() As clsCompany
        Dim companyID As Integer = Nothing
        Try
            companyID = CInt(NullToZero(myDb.ExecuteScalar("QRY_Company_Default", New With {.UserID = UserID})))
            ' NullToZero turns a missing default into 0, and comparing with Nothing tests for that
            ' 0, so no company object is built.
            If companyID = Nothing Then Return Nothing
            Return New clsCompany(UserID, companyID)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, MethodBase.GetCurrentMethod.Name, eErrorLevel.Medium, "", False, 0)
            Return Nothing
        End Try
    End Function

#End Region

End Class

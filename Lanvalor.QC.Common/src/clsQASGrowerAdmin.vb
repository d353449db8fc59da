''' <summary>
''' Manages a supplier's growers through stored procedures run on the shared connection myDB.cnn.
''' The constructor keeps the caller's user ID, which DeleteGrower and SaveApprovals pass on, and
''' reads that user's level through clsUser. GetGrowers loads growers and their approvals as two
''' related tables, while GetApprovals, SaveGrower and SaveApprovals each read or write one grower's
''' data. Every method catches its exceptions and logs them instead of throwing.
''' </summary>
Public Class clsQASGrowerAdmin

  Private UserID As Integer
  Private UserLevel As Integer

  Public Sub New(ByVal pUserID As Integer)
    UserID = pUserID
    Dim oUser As New clsUser
    UserLevel = oUser.GetUserLevel(pUserID)
  End Sub

  Public Function GetGrowers(ByVal supplierID As String) As DataSet
    ' The result stays Nothing if the command fails. A failure after OpenDataSet returns, such as
    ' a missing second result set, leaves the opened dataset as the result.
    GetGrowers = Nothing

    Try
      Dim sqlComm As New SqlClient.SqlCommand
      sqlComm.Connection = myDB.cnn
      sqlComm.CommandType = CommandType.StoredProcedure
      sqlComm.CommandText = "QAS_QRY_Grower_AdminList"
      sqlComm.Parameters.AddWithValue("@SupplierID", supplierID)
      GetGrowers = OpenDataSet(sqlComm, False)
      GetGrowers.Tables(0).TableName = "Growers"
      GetGrowers.Tables(1).TableName = "Approvals"

      ' The relation lets each Growers row reach its Approvals rows by UserGroupID. By default it
      ' also adds constraints, so an approval whose UserGroupID has no grower row makes Add throw.
      ' That error is logged, and the dataset is returned without the relation.
      GetGrowers.Relations.Add("GrowerApprovals", GetGrowers.Tables("Growers").Columns("UserGroupID"),
                               GetGrowers.Tables("Approvals").Columns("UserGroupID"))

    Catch ex As Exception
      ErrLog.WriteToErrLog(ex, "clsQASGrowerAdmin GetGrowers", eErrorLevel.High, "", False, 0)
    End Try

  End Function

  Public Function SaveGrower(ByVal growerID As Integer, ByVal supplierID As Integer, ByVal growerCode As String,
                             ByVal growerName As String, ByVal hide As Boolean) As Boolean

    Try
      Dim sqlComm As New SqlClient.SqlCommand
      sqlComm.Connection = myDB.cnn
      sqlComm.CommandType = CommandType.StoredProcedure
      sqlComm.CommandText = "PM_SAVE_UserGroup"
      sqlComm.Parameters.AddWithValue("@UserGroupID", growerID)
      sqlComm.Parameters.AddWithValue("@GroupTypeID", 1)
      sqlComm.Parameters.AddWithValue("@GroupCode", growerCode)
      sqlComm.Parameters.AddWithValue("@GroupName", growerName)
      sqlComm.Parameters.AddWithValue("@SupplierID", supplierID)
      sqlComm.Parameters.AddWithValue("@Hide", hide)
      ' The first scalar is read as a number, with Null becoming 0. A returned 17 gives True,
      ' while Null, 0 or a negative value gives False.
      Dim user As Single = NullToZero(sqlComm.ExecuteScalar)

      If user <= 0 Then
        SaveGrower = False
      Else
        SaveGrower = True
      End If

    Catch ex As Exception
      ' No value is assigned on this path, so the function returns the Boolean default False.
      ErrLog.WriteToErrLog(ex, "clsQASGrowerAdmin SaveGrower", eErrorLevel.High, "", False, 0)
    End Try

  End Function

  Public Function DeleteGrower(ByVal growerID As Integer) As Boolean

    Try
      'Grower (Harvest Crew) has a delete UDF
      Dim oTTAdmin As New clsTTAdmin(UserID)
      ' Deletion goes through the harvest crew list handler, acting as this object's user.
      DeleteGrower = oTTAdmin.DeleteListItem(clsTTAdmin.eTTList.HarvestCrew, growerID)

    Catch ex As Exception
      ErrLog.WriteToErrLog(ex, "clsQASGrowerAdmin DeleteGrower", eErrorLevel.Medium, "", False, 0)
      DeleteGrower = False
    End Try

  End Function

  Public Function GetApprovals(ByVal supplierID As Integer, ByVal growerID As Integer) As DataTable

    GetApprovals = Nothing

    Try
      Dim sqlComm As New SqlClient.SqlCommand
      sqlComm.Connection = myDB.cnn
      sqlComm.CommandType = CommandType.StoredProcedure
      sqlComm.CommandText = "QAS_QRY_Assessment_SupplierGrowerList"
      sqlComm.Parameters.AddWithValue("@SupplierID", supplierID)
      sqlComm.Parameters.AddWithValue("@UserGroupID", growerID)

      GetApprovals = OpenDataTable(sqlComm)

    Catch ex As Exception
      ErrLog.WriteToErrLog(ex, "clsQASGrowerAdmin GetApprovals", eErrorLevel.High, "", False, 0)
    End Try

  End Function

  Public Function SaveApprovals(ByVal growerID As Integer, ByVal assessmentList As String) As Boolean

    Try
      Dim sqlComm As New SqlClient.SqlCommand
      sqlComm.Connection = myDB.cnn
      sqlComm.CommandType = CommandType.StoredProcedure
      sqlComm.CommandText = "QAS_SAVE_AssessmentSpecHeader_GrowerApprovals"
      ' Success is reported by the procedure's RETURN value rather than a result set. It is read
      ' after ExecuteNonQuery, once output values are filled.
      sqlComm.Parameters.Add("@RETURN_VALUE", SqlDbType.Int)
      sqlComm.Parameters("@RETURN_VALUE").Direction = ParameterDirection.ReturnValue
      sqlComm.Parameters.AddWithValue("@UserGroupID", growerID)
      sqlComm.Parameters.AddWithValue("@AssessmentID_LIST", assessmentList)
      sqlComm.Parameters.AddWithValue("@UserID", UserID)
      sqlComm.ExecuteNonQuery()
      ' Null becomes 0, so only a positive return counts as saved. An exception leaves the default
      ' False.
      Dim result As Single = NullToZero(sqlComm.Parameters("@RETURN_VALUE").Value)

      If result <= 0 Then
        SaveApprovals = False
      Else
        SaveApprovals = True
      End If

    Catch ex As Exception
      ErrLog.WriteToErrLog(ex, "clsQASGrowerAdmin SaveApprovals", eErrorLevel.High, "", False, 0)
    End Try

  End Function

End Class

' Manages per-user scratch rows in the database: a selection list of IDs with optional text,
' response header values, user settings, and cleanup by transaction. Each method calls a stored
' procedure through SystemGlobals.myDb and supplies its values as an anonymous object that holds
' the user ID and, for the selection methods, the transaction ID given at construction. The four
' selection procedure names are built from TempTable, so changing that field before a call sends
' ClearTempSelected, AddTempSelected, CountTempSelected and ListTempSelected to other procedures.
' Errors are logged and turned into False, 0 or Nothing.
Imports RentaRio.Lanvalor.QC.Infrastructure
Imports System.Data.SqlClient
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

Public Class clsTempData

    Private UserID As Integer

    ''' <summary>
    ''' Forms the middle of the procedure names; the default gives APP_TEMP_Selected and
    ''' QRY_TEMP_Selected_Count.
    ''' </summary>
    Public TempTable As String = "TEMP_Selected"
    Private _transactionId As Guid?

    Public Sub New(pUserID As Integer, Optional ByVal transactionId As Guid? = Nothing)
        UserID = pUserID
        _transactionId = transactionId
    End Sub
    ''' <summary>
    ''' Leaves the transaction ID unset, so ClearTransactions does nothing for objects built this
    ''' way.
    ''' </summary>
    Public Sub New()
        UserID = SystemGlobals.myUser.UserID
    End Sub
    Public Sub ClearTempSelected()
        Try
            SystemGlobals.myDb.ExecuteNonQuery("DEL_" & TempTable, New With {.UserID = UserID, .TransactionId = _transactionId})
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTempData ClearTempSelected")
        End Try
    End Sub

    Public Function AddTempSelected(ID As Integer, Optional strText As String = Nothing) As Boolean
        Dim myDbl As Boolean
        myDbl = False
        Try
            SystemGlobals.myDb.ExecuteNonQuery("APP_" & TempTable, New With {.UserID = UserID, .SelectedID = ID, .SelectedText = strText, .TransactionID = _transactionId})
            myDbl = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTempData AddTempSelected")
        End Try
        Return myDbl
    End Function

    Public Function CountTempSelected() As Integer
        Dim myI As Integer
        myI = 0
        Try
            ' An error, or a null scalar converted by CInt, gives 0.
            myI = CInt(SystemGlobals.myDb.ExecuteScalar("QRY_" & TempTable & "_Count", New With {.UserID = UserID, .TransactionId = _transactionId}))
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTempData CountTempSelected")
        End Try
        Return myI
    End Function
    Public Function ListTempSelected() As String
        Dim myRows As DataTable
        Dim myRow As DataRow
        Dim myStr As String
        myStr = Nothing
        Try
            myRows = SystemGlobals.myDb.ExecuteQuery("QRY_" & TempTable & "_List", New With {.UserID = UserID, .TransactionId = _transactionId})
            ' Joins the third column of each row with commas, so values A and B give "A, B", and
            ' no rows give Nothing. VB treats an empty string as equal to Nothing, so an empty
            ' first value is replaced by the next one instead of leaving a leading comma.
            For Each myRow In myRows.Rows
                If myStr = Nothing Then
                    myStr = SystemGlobals.ConvString(myRow.Item(2))
                Else
                    myStr = myStr & ", " & SystemGlobals.ConvString(myRow.Item(2))
                End If

            Next
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTempData ListTempSelected")
        End Try
        Return myStr
    End Function

    Public Function AddTempResponseHeader(intValue1 As Integer, intValue2 As Integer, intValue3 As Integer) As Boolean
        Dim myDbl As Boolean
        myDbl = False
        Try
            SystemGlobals.myDb.ExecuteNonQuery("APP_TEMP_ResponseHeader", New With {.UserID = UserID, .AssessmentHeaderID = intValue1, .Header_SourceID = intValue2, .AssessmentTargetTypeID = intValue3})
            myDbl = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTempData AddTempResponseHeader")
        End Try
        Return myDbl
    End Function

    Public Function GetTempResponseCompanyID() As Integer
        Dim myI As Integer
        Dim o As Object
        Try
            ' Sends only the user ID, not the transaction ID, and a null or non-numeric result
            ' becomes 0.
            o = SystemGlobals.myDb.ExecuteScalar("QRY_TEMP_Selected_CompanyID", New With {.UserID = UserID})
            If IsNumeric(o) Then
                myI = CInt(o)
            Else
                myI = 0
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTempData AddTempResponseHeader")
            myI = 0
        End Try
        Return myI
    End Function
    Public Function AddTempUserSetting(key As String, value As Object) As Boolean
        Try
            SystemGlobals.myDb.ExecuteNonQuery("APP_TEMP_UserSetting", New With {.UserID = UserID, .key = key, .value = value})
            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTempData AddTempUserSetting")
            Return False
        End Try
    End Function

    Public Sub ClearTransactions()
        Try
            ' Runs only for a set, non-empty transaction ID, so an object built without one, or
            ' with Guid.Empty, skips the call.
            If Not _transactionId.HasValue Then Return
            If _transactionId = Guid.Empty Then Return
            SystemGlobals.myDb.ExecuteNonQuery("APP_TEMP_ClearTransaction", New With {.TransactionID = _transactionId}, 300)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTempData ClearTransactions", eErrorLevel.Low)
        End Try
    End Sub
End Class

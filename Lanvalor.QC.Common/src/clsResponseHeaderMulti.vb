''' <summary>
''' This class has the functionality for managing response header and footer multis
''' No session storage / state is needed – everything is stored in the database
''' The routines are here to loosely group functionality within the library
''' </summary>
Public Class clsResponseHeaderMulti

#Region "Variables"

#End Region

#Region "Constructor Functions"

#End Region

#Region "Instance Functions"
    ''' <summary>
    ''' Deletes an item from the response header multi
    ''' </summary>
    Public Function DeleteHeaderItem(ByVal intHeaderMultiID As Integer) As Boolean
        ' True means the procedure ran without raising an error. The affected row count is not
        ' read, and any exception is logged at Medium level and gives False.
        Dim blnSucess As Boolean = False
        Try
            Dim objCommand As New SqlClient.SqlCommand
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "UP_ResponseHeaderMulti_Delete"
                .Parameters.AddWithValue("@ResponseHeaderMultiID", intHeaderMultiID)
                .ExecuteNonQuery()
                blnSucess = True
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponseHeaderMulti DeleteHeaderItem", eErrorLevel.Medium)
        End Try

        Return blnSucess
    End Function
    ''' <summary>
    ''' Deletes an item from the response footer multi
    ''' </summary>
    Public Function DeleteFooterItem(ByVal intFooterMultiID As Integer) As Boolean
        ' Same contract for footer items: only an exception gives False.
        Dim blnSucess As Boolean = False
        Try
            Dim objCommand As New SqlClient.SqlCommand
            With objCommand
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "UP_ResponseFooterMulti_Delete"
                .Parameters.AddWithValue("@ResponseFooterMultiID", intFooterMultiID)
                .ExecuteNonQuery()

                blnSucess = True
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponseHeaderMulti DeleteFooterItem", eErrorLevel.Medium)
        End Try

        Return blnSucess
    End Function

#End Region
End Class

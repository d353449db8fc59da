' Builds, but does not run, a QRY_Hotsheet_List command that passes intPrevDays as @Days; the
' caller owns the command.
Imports System.Data.SqlClient

Public Class clsHotsheetView

  Sub New()
  End Sub

  Public Function GetHotsheetCommand(intPrevDays As Integer) As SqlCommand
    Dim cmd As New SqlClient.SqlCommand
    Try
      With cmd
        .Connection = SystemGlobals.myDb.cnn
        .CommandType = CommandType.StoredProcedure
        .CommandText = "QRY_Hotsheet_List"
      End With
      cmd.Parameters.AddWithValue("@Days", intPrevDays)
    Catch ex As Exception
      ' On failure the partly set-up command is still returned.
      SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTaskView GetHotsheetCommand", eErrorLevel.Medium, "", False, 0)
    End Try
    Return cmd
  End Function
End Class

' Loads one instrument's settings in the constructor through the QRY_Instrument_GetInstrument
' stored procedure, then gets a reading by running the module routine named in its
' semicolon-separated command text. GetReadingObject returns whatever that routine produces, and
' GetReadingValue reduces it to one value according to ReturnType. Every failure is logged and
' turned into Nothing rather than thrown. If the constructor finds no row, CommandText stays
' Nothing, so a later GetReadingObject ends in its catch block and returns Nothing.
Imports LanvaLorStorage.Core
Imports System.Data.SqlClient


Public Class clsInstrument

    Public InstrumentName As String
    Public DataTypeID As Integer
    Public ReturnType As eReturnType
    Enum eReturnType
        SingleValue = 1
        DataTable = 2
    End Enum

    Private InstrumentID As Integer
    Private CommandText As String

    Public Sub New(pInstrumentID As Integer)
        Try
            Dim cmd As New SqlCommand
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Instrument_GetInstrument"
                .Parameters.AddWithValue("@InstrumentID", pInstrumentID)
            End With
            Dim dt As DataTable = OpenDataTable(cmd)
            If dt.Rows.Count > 0 Then
                InstrumentID = pInstrumentID
                With dt.Rows(0)
                    InstrumentName = CType(.Item("InstrumentName"), String)
                    DataTypeID = CType(.Item("DataTypeID"), Integer)
                    ' The stored number is cast straight to the enum. A value other than 1 or 2
                    ' matches neither branch in GetReadingValue, which then returns Nothing.
                    ReturnType = CType(.Item("ReturnType"), eReturnType)
                    CommandText = ConvString(.Item("CommandText"))
                End With
            End If
        Catch ex As System.Exception
            ErrLog.WriteToErrLog(ex, "clsInstrument New", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    Public Function GetReadingObject() As Object
        Try
            ' Only the first three parts are passed on, and any further parts are ignored. For
            ' example, "A;B;C;D" runs with A, B and C. Fewer than three parts is logged as an
            ' invalid action.
            Dim parts() As String = CommandText.Split(";")
            If parts.Length >= 3 Then
                Dim Outvar As Object = Nothing
                ' Outvar starts as Nothing, and whatever it holds after the call is returned.
                RunModuleCode(parts(0), parts(1), parts(2), Nothing, Outvar)
                Return Outvar
            Else
                ErrLog.WriteToErrLog(Nothing, "clsInstrument GetReading", eErrorLevel.Low, _
                    "Invalid action for InstrumentID " & InstrumentID, True, 0)
                Return Nothing
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsInstrument GetReading", eErrorLevel.High, "", False, 0)
            Return Nothing
        End Try
    End Function

    Public Function GetReadingValue() As Object
        Try
            ' Assigning the function name makes every path that falls through return Nothing: an
            ' unknown ReturnType, a Nothing object, or an empty table.
            GetReadingValue = Nothing
            If ReturnType = eReturnType.SingleValue Then
                Return GetReadingObject()
            ElseIf ReturnType = eReturnType.DataTable Then
                ' If the object is not a DataTable, the CType below throws, and the catch block
                ' logs it and returns Nothing.
                Dim obj = GetReadingObject()
                If obj IsNot Nothing Then
                    Dim dt As DataTable = CType(obj, DataTable)
                    ' With 3 rows this returns row index 2, column 0.
                    If dt.Rows.Count > 0 Then
                        'assumes that the last entry is the latest - this may not be a valid assumption!
                        Return dt.Rows(dt.Rows.Count - 1)(0)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsInstrument GetReadingValue", eErrorLevel.Medium, "", False, 0)
            Return Nothing
        End Try
    End Function

End Class

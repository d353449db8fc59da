Module AppGlobals
    Public MyApp As String
    Public myConfig As Lanvalor.TT.Common.clsConfig


    Private blnInitialised As Boolean = False
    ''' <summary>
    ''' Only the first call sets MyApp and myConfig; later calls return at once.
    ''' </summary>
    Public Sub InitialiseModule()
        If blnInitialised Then Exit Sub

        MyApp = My.Application.Info.Description
        myConfig = New Lanvalor.TT.Common.clsConfig   'Config Data

        blnInitialised = True
    End Sub
End Module

''' <summary>
''' The QA result a stock batch must have before it is booked into production (compared with
''' clsStockBatch.QAStatus, an APP_QAStatus ID): passed means checked.
''' </summary>
Public Enum eQAResult
    Passed = Lanvalor.TT.StockControl.eQAStatus.Checked
End Enum

''' <summary>
''' APP_ProductionStatus IDs of a job line (PM_ProductionJobLine.Status): 1 planned, 2 started,
''' 3 paused, 4 stopped (pallets complete or line down), 5 closed.
''' </summary>
Public Enum eProductionLineStatus
    Planned = 1
    Started = 2
    Paused = 3
    Down = 4
    Closed = 5
End Enum

''' <summary>
''' The status frmProductionJobSelect gives a planned job line when the operator starts it. A number, not an
''' enum: clsColumnList.AddFieldValue writes an enum by its name.
''' </summary>
Public NotInheritable Class ePPJStatus
    Public Const Progressing As Integer = eProductionLineStatus.Started
End Class

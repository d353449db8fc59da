''' <summary>
''' Two view modes: sales status or stock.
''' </summary>
Public Enum eViewMode
    SalesStatus
    StockView

End Enum

''' <summary>
''' The QA status a batch must have to be dispatched (compared with clsStockBatch.QAStatus, an
''' APP_QAStatus ID): released means checked.
''' </summary>
Public Enum QA_Status
    QA_Released = Lanvalor.TT.StockControl.eQAStatus.Checked
End Enum

''' <summary>
''' How a scales port is set up: the active entry is the first scales (ScalesCOMPort), the value
''' SystemFunctions.SetScaleSettings takes for it.
''' </summary>
Public Enum eEditMode
    ActiveComboEntry = 1
End Enum

Module AppGlobals
    Public myConfig As Common.clsConfig
    Public MyApp As String
    Private blnInitialised As Boolean = False
    Public Sub InitialiseModule()
        If blnInitialised Then
            Exit Sub
        End If

        ' Text comes from the assembly's description attribute.
        MyApp = My.Application.Info.Description
        myConfig = New Common.clsConfig
        blnInitialised = True

    End Sub

End Module

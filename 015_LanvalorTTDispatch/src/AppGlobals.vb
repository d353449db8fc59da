''' <summary>
''' Two view modes: sales status or stock.
''' </summary>
Public Enum eViewMode
    SalesStatus
    StockView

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

    End Sub

End Module

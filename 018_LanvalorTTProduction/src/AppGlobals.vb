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

''' <summary>
''' Holds the shared config object and app description; InitialiseModule fills both once, so call it
''' before reading them.
''' </summary>
Module AppGlobals
    Public myConfig As Common.clsConfig

    Private blnInitialised As Boolean = False

    Public Sub InitialiseModule()
        Const PROCEDURE_TAG As String = "Init()"

        ' Repeat calls return here, keeping the first clsConfig instance.
        If blnInitialised Then Exit Sub

        MyApp = My.Application.Info.Description
        myConfig = New Common.clsConfig
        blnInitialised = True

    End Sub

    Public MyApp As String
End Module

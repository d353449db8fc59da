' Holds the application name and shared configuration, set up once by InitialiseModule; later
' calls return early.
Imports Lanvalor.TT.Common
Module AppGlobals

    Public MyApp As String
    Public myConfig As clsConfig
    Private blnInitialised As Boolean = False

    Public Sub InitialiseModule()

        If blnInitialised Then Exit Sub

        MyApp = My.Application.Info.Description
        myConfig = New clsConfig
        blnInitialised = True

    End Sub

End Module

' Holds the application description and one shared configuration object, created on the first
' InitialiseModule call; later calls return without rebuilding either.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports System.Data.Sql
Imports System.Data.SqlClient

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

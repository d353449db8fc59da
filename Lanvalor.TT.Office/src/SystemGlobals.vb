''' <summary>
''' Shared process-wide values: application path and description, assembly version, and a reusable
''' SQL text field.
''' </summary>
Public Module SystemGlobals

    Public AppPath As String
    Public myVersion As Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
    Public MyApp As String
    Public SQL As String

End Module

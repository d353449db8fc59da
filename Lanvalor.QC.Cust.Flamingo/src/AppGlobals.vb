''' <summary>
''' Members of a Module are reachable by name from anywhere in the namespace without
''' qualification.
''' </summary>
Module AppGlobals
    '----------------------------------------------------------------------------------------------
    ' Application-specific global data, variables & functions shared throughout the application.
    '
    ' These settings should be default for this application - all settings can be overriden by placing
    ' a setting with the same name in the [Configuration] file.
    '
    ' Make sure that the code called within InitialiseModule() sets all defaults for the
    ' application. Initialisation settings from the [Configuration] file will be applied
    ' after, and will override these defaults.
    '
    ' NB The Lanvalor solution assembly "AssemblyInfo.vb" file sets the global DLL properties.
    '----------------------------------------------------------------------------------------------

    Dim blnInitialised As Boolean = False

    ''' <summary>
    ''' Defaults added here must come after the guard so they are applied once, before
    ''' [Configuration] overrides.
    ''' </summary>
    Sub InitialiseModule()
        ' Set up the application-specific global variables.

        ' Do this stuff only once
        If blnInitialised Then Exit Sub

    End Sub

End Module

Namespace My

    ''' <summary>My.Settings, the access MySettings.Designer.vb's auto-save handler uses.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty
        ''' <summary>
        ''' Returns the shared MySettings.Default instance, so every My.Settings access reads and
        ''' writes the same settings object.
        ''' </summary>
        Friend ReadOnly Property Settings() As Global.Lanvalor.Sync.DBModify.My.MySettings
            Get
                Return Global.Lanvalor.Sync.DBModify.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

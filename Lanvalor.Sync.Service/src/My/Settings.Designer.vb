Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The service's application settings (app.config applicationSettings); SyncService reads
    ''' RegistryKey and EventLogSource by name through Item when appSettings lacks them.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.System.Configuration.SettingsProvider(GetType(Global.System.Configuration.LocalFileSettingsProvider))>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("LanvalorSyncService")>
        Public ReadOnly Property ServiceName() As String
            Get
                Return CType(Me("ServiceName"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public ReadOnly Property RegistryKey() As String
            Get
                Return CType(Me("RegistryKey"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Lanvalor Sync Service")>
        Public ReadOnly Property EventLogSource() As String
            Get
                Return CType(Me("EventLogSource"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.Lanvalor.Sync.Service.My.MySettings
            Get
                Return Global.Lanvalor.Sync.Service.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

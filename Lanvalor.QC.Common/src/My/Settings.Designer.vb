Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "14.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property ServerName() As String
            Get
                Return CType(Me("ServerName"),String)
            End Get
            Set
                Me("ServerName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property DatabaseName() As String
            Get
                Return CType(Me("DatabaseName"),String)
            End Get
            Set
                Me("DatabaseName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property AuthenticationMode() As Integer
            Get
                Return CType(Me("AuthenticationMode"),Integer)
            End Get
            Set
                Me("AuthenticationMode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property DBUserName() As String
            Get
                Return CType(Me("DBUserName"),String)
            End Get
            Set
                Me("DBUserName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property DBPassword() As String
            Get
                Return CType(Me("DBPassword"),String)
            End Get
            Set
                Me("DBPassword") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("30")>  _
        Public Property ConnectionTimeout() As Integer
            Get
                Return CType(Me("ConnectionTimeout"),Integer)
            End Get
            Set
                Me("ConnectionTimeout") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ServerInitialised() As Boolean
            Get
                Return CType(Me("ServerInitialised"),Boolean)
            End Get
            Set
                Me("ServerInitialised") = value
            End Set
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public ReadOnly Property ClearErrorLogOnStartup() As Boolean
            Get
                Return CType(Me("ClearErrorLogOnStartup"),Boolean)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public ReadOnly Property ShowBackgroundImage() As Boolean
            Get
                Return CType(Me("ShowBackgroundImage"),Boolean)
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("8.25")>  _
        Public Property FontSize() As Single
            Get
                Return CType(Me("FontSize"),Single)
            End Get
            Set
                Me("FontSize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property AutoHideToolbar() As Boolean
            Get
                Return CType(Me("AutoHideToolbar"),Boolean)
            End Get
            Set
                Me("AutoHideToolbar") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("100")>  _
        Public Property PreviewZoom() As Integer
            Get
                Return CType(Me("PreviewZoom"),Integer)
            End Get
            Set
                Me("PreviewZoom") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property StartupAction() As String
            Get
                Return CType(Me("StartupAction"),String)
            End Get
            Set
                Me("StartupAction") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Dashboard_Panel1_ID() As Integer
            Get
                Return CType(Me("Dashboard_Panel1_ID"),Integer)
            End Get
            Set
                Me("Dashboard_Panel1_ID") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Dashboard_Panel1_Display() As Integer
            Get
                Return CType(Me("Dashboard_Panel1_Display"),Integer)
            End Get
            Set
                Me("Dashboard_Panel1_Display") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Dashboard_Panel2_ID() As Integer
            Get
                Return CType(Me("Dashboard_Panel2_ID"),Integer)
            End Get
            Set
                Me("Dashboard_Panel2_ID") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Dashboard_Panel2_Display() As Integer
            Get
                Return CType(Me("Dashboard_Panel2_Display"),Integer)
            End Get
            Set
                Me("Dashboard_Panel2_Display") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Dashboard_Panel3_ID() As Integer
            Get
                Return CType(Me("Dashboard_Panel3_ID"),Integer)
            End Get
            Set
                Me("Dashboard_Panel3_ID") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Dashboard_Panel3_Display() As Integer
            Get
                Return CType(Me("Dashboard_Panel3_Display"),Integer)
            End Get
            Set
                Me("Dashboard_Panel3_Display") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Dashboard_Panel4_ID() As Integer
            Get
                Return CType(Me("Dashboard_Panel4_ID"),Integer)
            End Get
            Set
                Me("Dashboard_Panel4_ID") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Dashboard_Panel4_Display() As Integer
            Get
                Return CType(Me("Dashboard_Panel4_Display"),Integer)
            End Get
            Set
                Me("Dashboard_Panel4_Display") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Dashboard_AutoRefresh() As Boolean
            Get
                Return CType(Me("Dashboard_AutoRefresh"),Boolean)
            End Get
            Set
                Me("Dashboard_AutoRefresh") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property UserActionsUpdate() As Date
            Get
                Return CType(Me("UserActionsUpdate"),Date)
            End Get
            Set
                Me("UserActionsUpdate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property SpellCheckEnabled() As Boolean
            Get
                Return CType(Me("SpellCheckEnabled"),Boolean)
            End Get
            Set
                Me("SpellCheckEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property SeparateCommentSection() As Boolean
            Get
                Return CType(Me("SeparateCommentSection"),Boolean)
            End Get
            Set
                Me("SeparateCommentSection") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property DefaultAttachmentLocation() As String
            Get
                Return CType(Me("DefaultAttachmentLocation"),String)
            End Get
            Set
                Me("DefaultAttachmentLocation") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Online_ServerName() As String
            Get
                Return CType(Me("Online_ServerName"),String)
            End Get
            Set
                Me("Online_ServerName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("LanvalorQC")>  _
        Public Property Online_DatabaseName() As String
            Get
                Return CType(Me("Online_DatabaseName"),String)
            End Get
            Set
                Me("Online_DatabaseName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property Online_AuthenticationMode() As Integer
            Get
                Return CType(Me("Online_AuthenticationMode"),Integer)
            End Get
            Set
                Me("Online_AuthenticationMode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Online_DBUserName() As String
            Get
                Return CType(Me("Online_DBUserName"),String)
            End Get
            Set
                Me("Online_DBUserName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Online_DBPassword() As String
            Get
                Return CType(Me("Online_DBPassword"),String)
            End Get
            Set
                Me("Online_DBPassword") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("30")>  _
        Public Property Online_ConnectionTimeout() As Integer
            Get
                Return CType(Me("Online_ConnectionTimeout"),Integer)
            End Get
            Set
                Me("Online_ConnectionTimeout") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Online_ServerInitialised() As Boolean
            Get
                Return CType(Me("Online_ServerInitialised"),Boolean)
            End Get
            Set
                Me("Online_ServerInitialised") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property EnableDiagnostics() As Boolean
            Get
                Return CType(Me("EnableDiagnostics"),Boolean)
            End Get
            Set
                Me("EnableDiagnostics") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property AdvancedFindFilter() As Boolean
            Get
                Return CType(Me("AdvancedFindFilter"),Boolean)
            End Get
            Set
                Me("AdvancedFindFilter") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.Lanvalor.QC.Common.My.MySettings
            Get
                Return Global.Lanvalor.QC.Common.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

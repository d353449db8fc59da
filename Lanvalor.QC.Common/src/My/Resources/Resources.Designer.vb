Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Lanvalor.QC.Common.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string named CAP_Location.
        '''</summary>
        Friend ReadOnly Property CAP_Location() As String
            Get
                Return ResourceManager.GetString("CAP_Location", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string named CAP_Region.
        '''</summary>
        Friend ReadOnly Property CAP_Region() As String
            Get
                Return ResourceManager.GetString("CAP_Region", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string named CAP_User.
        '''</summary>
        Friend ReadOnly Property CAP_User() As String
            Get
                Return ResourceManager.GetString("CAP_User", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string named CAP_Week.
        '''</summary>
        Friend ReadOnly Property CAP_Week() As String
            Get
                Return ResourceManager.GetString("CAP_Week", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string named EL_Error.
        '''</summary>
        Friend ReadOnly Property EL_Error() As String
            Get
                Return ResourceManager.GetString("EL_Error", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string named EL_High.
        '''</summary>
        Friend ReadOnly Property EL_High() As String
            Get
                Return ResourceManager.GetString("EL_High", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string named EL_Low.
        '''</summary>
        Friend ReadOnly Property EL_Low() As String
            Get
                Return ResourceManager.GetString("EL_Low", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string named EL_Medium.
        '''</summary>
        Friend ReadOnly Property EL_Medium() As String
            Get
                Return ResourceManager.GetString("EL_Medium", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string named EL_Severity.
        '''</summary>
        Friend ReadOnly Property EL_Severity() As String
            Get
                Return ResourceManager.GetString("EL_Severity", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string named EL_Unknown.
        '''</summary>
        Friend ReadOnly Property EL_Unknown() As String
            Get
                Return ResourceManager.GetString("EL_Unknown", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string named EULABody.
        '''</summary>
        Friend ReadOnly Property EULABody() As String
            Get
                Return ResourceManager.GetString("EULABody", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string named EULAHeader.
        '''</summary>
        Friend ReadOnly Property EULAHeader() As String
            Get
                Return ResourceManager.GetString("EULAHeader", resourceCulture)
            End Get
        End Property
    End Module
End Namespace

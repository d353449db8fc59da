Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The T-SQL scripts the installer (clsDBInstaller) runs on the device's SQL Server, from
    ''' InstallerScripts.resx. &lt;INSTALLDIR&gt; in RestoreMobileDB is replaced by the program folder.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module InstallerScripts

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Lanvalor.Sync.DBModify.InstallerScripts", GetType(InstallerScripts).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property RestoreMobileDB() As String
            Get
                Return ResourceManager.GetString("RestoreMobileDB")
            End Get
        End Property

        Friend ReadOnly Property CreateLogins() As String
            Get
                Return ResourceManager.GetString("CreateLogins")
            End Get
        End Property

        Friend ReadOnly Property SetRecoveryModel() As String
            Get
                Return ResourceManager.GetString("SetRecoveryModel")
            End Get
        End Property
    End Module
End Namespace

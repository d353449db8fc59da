Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.ServiceProcess

''' <summary>
''' Installs the service (installutil) under the name RemoveThisService uninstalls:
''' LanvalorSyncService, running as LocalSystem and started automatically.
''' </summary>
<RunInstaller(True)>
Public Class SyncServiceInstaller
    Inherits Installer

    Private ReadOnly _processInstaller As New ServiceProcessInstaller
    Private ReadOnly _serviceInstaller As New ServiceInstaller

    Public Sub New()
        _processInstaller.Account = ServiceAccount.LocalSystem
        _serviceInstaller.ServiceName = My.Settings.ServiceName
        _serviceInstaller.DisplayName = "Lanvalor Sync Service"
        _serviceInstaller.StartType = ServiceStartMode.Automatic
        Installers.Add(_processInstaller)
        Installers.Add(_serviceInstaller)
    End Sub
End Class

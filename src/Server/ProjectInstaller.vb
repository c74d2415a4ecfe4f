Imports System.Configuration.Install
Imports System.ServiceProcess

''' <summary>
''' Installs and uninstalls the service "Core Messenger Server" (display name the same), run by
''' the program named in the install context's assemblypath, which Service.Main sets to itself.
''' </summary>
Public Class ProjectInstaller
    Inherits Installer

    Private ServiceProcessInstaller As New ServiceProcessInstaller
    Private ServiceInstaller As New ServiceInstaller

    Public Sub New()
        MyBase.New()

        ServiceProcessInstaller.Account = ServiceAccount.LocalSystem
        ServiceInstaller.ServiceName = "Core Messenger Server"
        ServiceInstaller.DisplayName = "Core Messenger Server"
        ServiceInstaller.StartType = ServiceStartMode.Automatic
        Installers.AddRange(New Installer() {ServiceProcessInstaller, ServiceInstaller})
    End Sub
End Class

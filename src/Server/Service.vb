Imports System.ServiceProcess
Imports System.Configuration.Install
Imports Microsoft.Win32
Imports System.Reflection

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class Service
    Inherits System.ServiceProcess.ServiceBase

    'Standard New() Handle service startup ' termination events, and continues with server module exectuion

    Sub New()
        ' The base constructor runs first, then InitializeComponent sets the service name and the
        ' shutdown flag, and only after that is InitializeService called.
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add initialization code after the call to InitializeComponent

        InitializeService()
    End Sub

    'UserService overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Dispose still runs even if disposing the component
        ' container throws.
        Try
            ' components is checked for Nothing because InitializeComponent never creates it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        ' 
        ' Service
        ' 
        Me.CanShutdown = True
        Me.ServiceName = "Core Messenger Server"

    End Sub

    'service startup

    Protected Overrides Sub OnStart(ByVal args() As String)
        ' The service controller's args are not passed on to StartService.
        StartService()
    End Sub

    'service shutdown

    Protected Overrides Sub OnStop()
        StopService()
    End Sub

    'main service process

    <MTAThread()> _
    <System.Diagnostics.DebuggerNonUserCode()> _
    Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' Any argument at all takes this branch. Only the first argument is read, lowercased, so
        ' "-INSTALL" also matches, and any other word neither installs nor uninstalls.
        If My.Application.CommandLineArgs.Count > 0 Then
            Try
                ' The executable's own location goes into the install context as an /assemblypath
                ' switch, so the service is registered against this file.
                Dim installArgs() As String = {String.Format("/assemblypath={0}", System.Reflection.Assembly.GetExecutingAssembly().Location)}
                Dim command As String = My.Application.CommandLineArgs(0).ToLower()

                Using installer As New TransactedInstaller()
                    Using serviceInstaller As New ProjectInstaller()
                        installer.Installers.Add(serviceInstaller)
                        serviceInstaller.Context = New InstallContext(Nothing, installArgs)

                        If command = "-install" Then
                            ' The service is registered before any setting is written, so if
                            ' Install throws, no registry values are created.
                            serviceInstaller.Install(New Hashtable())
                            ' Both ports get fixed defaults, 38000 here and 38001 on the next
                            ' line.
                            WriteRegKey(ServerKey, "ServicePort", 38000)
                            WriteRegKey(ServerKey, "ExtendPort", 38001)
                            WriteRegKey(ServerKey, "FileStorage", My.Application.Info.DirectoryPath & ".\Core Messenger Server Storage")
                            WriteRegKey(ServerKey, "ConnectionString", "server=;database=;uid=;pwd=")
                            WriteRegKey(ServerKey, "MessengerVersion", "")
                            WriteRegKey(ServerKey, "MessengerURL", "")
                            WriteRegKey(ServerKey, "ManagerID", "")
                            WriteRegKey(ServerKey, "ManagerPassword", "")
                        ElseIf command = "-uninstall" Then
                            ' The service is unregistered first, and only then is the whole
                            ' settings key removed.
                            serviceInstaller.Uninstall(Nothing)
                            DeleteRegKey(ServerKey)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
                Environment.ExitCode = 1
            End Try
            ' Leaving here keeps an install or uninstall run from ever reaching ServiceBase.Run.
            Exit Sub
        End If

        'Run the service if a command line parameter is not specified

        ServicesToRun = New System.ServiceProcess.ServiceBase() {New Service()}
        ' Run blocks while the service controller drives the instance, calling OnStart and OnStop.
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

End Class

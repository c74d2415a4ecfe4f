' Stand-in for the Windows service control manager (System.ServiceProcess) where Windows is not to be had.
' A service is registered under HKLM\SYSTEM\CurrentControlSet\Services\<name> (DisplayName, ImagePath);
' a running service keeps "<process id> <status>" in <temp>/services/<name in lower case>.state
' (service names are case-insensitive, and the registry keeps its key names in lower case); a controller
' reads its status from that file and from whether that process still lives.
Imports System.ComponentModel
Imports System.IO
Imports Microsoft.Win32
Imports Mono.Unix
Imports Mono.Unix.Native

Namespace System.ServiceProcess

    ''' <summary>
    ''' Only four states exist here; the real enumeration also has ContinuePending, PausePending and
    ''' Paused.
    ''' </summary>
    Public Enum ServiceControllerStatus
        Stopped = 1
        StartPending = 2
        StopPending = 3
        Running = 4
    End Enum

    Public Enum ServiceAccount
        LocalService = 0
        NetworkService = 1
        LocalSystem = 2
        User = 3
    End Enum

    Public Enum ServiceStartMode
        Automatic = 2
        Manual = 3
        Disabled = 4
    End Enum

    Public Class TimeoutException
        Inherits Exception

        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

    Friend Module ServiceRegistry
        Public Const ServicesKey As String = "SYSTEM\CurrentControlSet\Services"

        Private Function StateFile(ByVal Name As String) As String
            Return Path.Combine(Path.GetTempPath(), "services", Name.ToLowerInvariant() & ".state")
        End Function

        Public Sub WriteState(ByVal Name As String, ByVal Status As ServiceControllerStatus)
            Directory.CreateDirectory(Path.GetDirectoryName(StateFile(Name)))
            ' Written aside and renamed, so a controller never reads a half-written file.
            File.WriteAllText(StateFile(Name) & ".new", Process.GetCurrentProcess().Id & " " & CInt(Status))
            Syscall.rename(StateFile(Name) & ".new", StateFile(Name))
        End Sub

        ' The recorded status holds while the recorded process lives; without it the service is stopped.
        Public Function ReadState(ByVal Name As String, ByRef ProcessId As Integer) As ServiceControllerStatus
            Try
                Dim Fields() As String = File.ReadAllText(StateFile(Name)).Split(" "c)
                ProcessId = CInt(Fields(0))
                If Not Process.GetProcessById(ProcessId).HasExited Then Return CType(CInt(Fields(1)), ServiceControllerStatus)
            Catch
            End Try
            Return ServiceControllerStatus.Stopped
        End Function
    End Module

    Public Class ServiceBase
        Inherits Component

        Public Property ServiceName As String
        ''' <summary>
        ''' Nothing here reads CanShutdown, whereas Windows calls OnShutdown at system shutdown when
        ''' it is set.
        ''' </summary>
        Public Property CanShutdown As Boolean

        Protected Overridable Sub OnStart(ByVal args() As String)
        End Sub

        Protected Overridable Sub OnStop()
        End Sub

        ' Runs the services in this process until SIGTERM (a controller's Stop) or SIGINT arrives.
        Public Shared Sub Run(ByVal ServicesToRun() As ServiceBase)
            Dim Signals() As UnixSignal = {New UnixSignal(Signum.SIGTERM), New UnixSignal(Signum.SIGINT)}
            For Each Service As ServiceBase In ServicesToRun
                WriteState(Service.ServiceName, ServiceControllerStatus.StartPending)
                Service.OnStart(New String() {})
                WriteState(Service.ServiceName, ServiceControllerStatus.Running)
            Next
            UnixSignal.WaitAny(Signals)
            For Each Service As ServiceBase In ServicesToRun
                WriteState(Service.ServiceName, ServiceControllerStatus.StopPending)
                Service.OnStop()
                WriteState(Service.ServiceName, ServiceControllerStatus.Stopped)
            Next
        End Sub
    End Class

    Public Class ServiceController
        Inherits Component

        Public ReadOnly Property ServiceName As String

        Public Sub New(ByVal Name As String)
            ServiceName = Name
        End Sub

        Private Function ServiceKey() As RegistryKey
            Dim Key As RegistryKey = Registry.LocalMachine.OpenSubKey(ServicesKey & "\" & ServiceName)
            If Key Is Nothing Then Throw New InvalidOperationException("Service " & ServiceName & " was not found.")
            Return Key
        End Function

        Public ReadOnly Property DisplayName As String
            Get
                Return CStr(ServiceKey().GetValue("DisplayName", ServiceName))
            End Get
        End Property

        ''' <summary>
        ''' Read afresh on each access here; the real Status is cached until Refresh is called.
        ''' </summary>
        Public ReadOnly Property Status As ServiceControllerStatus
            Get
                ServiceKey()
                Return ReadState(ServiceName, 0)
            End Get
        End Property

        Public Sub Start()
            ' Starts another process even when the service already runs, whereas the real Start
            ' throws InvalidOperationException.
            Process.Start(CStr(ServiceKey().GetValue("ImagePath"))).Dispose()
        End Sub

        Public Sub [Stop]()
            Dim ProcessId As Integer
            ' A stopped or unregistered service is silently ignored here; the real Stop throws
            ' InvalidOperationException.
            If ReadState(ServiceName, ProcessId) <> ServiceControllerStatus.Stopped Then Syscall.kill(ProcessId, Signum.SIGTERM)
        End Sub

        Public Sub WaitForStatus(ByVal Desired As ServiceControllerStatus, ByVal Timeout As TimeSpan)
            Dim Limit As Date = Now.Add(Timeout)
            While Status <> Desired
                If Now > Limit Then Throw New TimeoutException("The service did not reach " & Desired.ToString() & " in time.")
                Threading.Thread.Sleep(200)
            End While
        End Sub

        Public Shared Function GetServices() As ServiceController()
            Dim Services As New List(Of ServiceController)
            Dim Key As RegistryKey = Registry.LocalMachine.OpenSubKey(ServicesKey)
            If Key IsNot Nothing Then
                For Each Name As String In Key.GetSubKeyNames()
                    Services.Add(New ServiceController(Name))
                Next
            End If
            Return Services.ToArray()
        End Function
    End Class

    Public Class ServiceProcessInstaller
        Inherits Configuration.Install.Installer

        ''' <summary>
        ''' Account is stored but unused here; Windows runs the service under that account.
        ''' </summary>
        Public Property Account As ServiceAccount
    End Class

    ' Records the service for later processes (name, display name, the install context's assemblypath).
    Public Class ServiceInstaller
        Inherits Configuration.Install.Installer

        Public Property ServiceName As String
        Public Property DisplayName As String
        Public Property StartType As ServiceStartMode

        Public Overrides Sub Install(ByVal stateSaver As IDictionary)
            Dim Key As RegistryKey = Registry.LocalMachine.CreateSubKey(ServicesKey & "\" & ServiceName)
            Key.SetValue("DisplayName", DisplayName)
            Key.SetValue("ImagePath", Context.Parameters("assemblypath"))
            ' Nothing reads Start here, so an Automatic service is not started at boot as it is on
            ' Windows.
            Key.SetValue("Start", CInt(StartType))
            Key.Close()
        End Sub

        Public Overrides Sub Uninstall(ByVal savedState As IDictionary)
            Registry.LocalMachine.DeleteSubKeyTree(ServicesKey & "\" & ServiceName)
        End Sub
    End Class

End Namespace

Namespace System.Configuration.Install

    Public Class InstallContext
        Public ReadOnly Property Parameters As New Specialized.StringDictionary

        ' Takes "/name=value" or "-name=value" switches; a switch without a value counts as "true".
        Public Sub New(ByVal LogFilePath As String, ByVal CommandLine() As String)
            If CommandLine Is Nothing Then Return
            For Each Argument As String In CommandLine
                Dim Switch As String = Argument.TrimStart("/"c, "-"c)
                Dim Equal As Integer = Switch.IndexOf("="c)
                If Equal < 0 Then
                    Parameters(Switch) = "true"
                Else
                    Parameters(Switch.Substring(0, Equal)) = Switch.Substring(Equal + 1)
                End If
            Next
        End Sub
    End Class

    Public Class InstallerCollection
        Inherits ObjectModel.Collection(Of Installer)

        Public Sub AddRange(ByVal Value() As Installer)
            For Each Item As Installer In Value
                Add(Item)
            Next
        End Sub
    End Class

    Public Class Installer
        Inherits Component

        Public ReadOnly Property Installers As New InstallerCollection
        Public Property Context As InstallContext

        Public Overridable Sub Install(ByVal stateSaver As IDictionary)
            For Each Child As Installer In Installers
                Child.Context = Context
                Child.Install(stateSaver)
            Next
        End Sub

        Public Overridable Sub Uninstall(ByVal savedState As IDictionary)
            For Index As Integer = Installers.Count - 1 To 0 Step -1
                Installers(Index).Context = Context
                Installers(Index).Uninstall(savedState)
            Next
        End Sub
    End Class

    Public Class TransactedInstaller
        Inherits Installer
    End Class

End Namespace

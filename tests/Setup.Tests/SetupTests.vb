' Drives the setup form through its private install and uninstall handlers and then checks the
' real results on the machine: program files, shortcuts, registry keys, the registered service and
' the firewall list. Each test gets its own Form_Main, shown in the constructor and disposed
' afterwards. Before each press, a test sets the shared Isinstall flag to pick the mode. The
' outcome is read back through IsCurrent and the form's own controls.
Imports System.IO
Imports System.Reflection
Imports System.ServiceProcess
Imports Microsoft.Win32

''' <summary>
''' Presses the setup program's buttons through Form_Main's own handlers. It installs for real:
''' into ProgramFiles, the program group, the registry, the service stand-in and the firewall list.
''' </summary>
Public Class SetupTests
    Implements IDisposable

    Private Shared ReadOnly ProgramFolder As String = My.Computer.FileSystem.SpecialDirectories.ProgramFiles & ".\Core Messenger Server"
    Private Shared ReadOnly ProgramGroup As String = My.Computer.FileSystem.SpecialDirectories.Programs & ".\코어 메신저 서버"
    ''' <summary>
    ''' The firewall list is a text file three folders above the test output folder. Each entry is a
    ''' line that starts with a program path followed by "|".
    ''' </summary>
    Private Shared ReadOnly FirewallList As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../stubs/cmd/bin/firewall.txt")
    Private Const SettingsKey As String = "Software\Soltato\Core Messenger Server"
    Private Const UninstallKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\코어 메신저 서버"
    ''' <summary>
    ''' xUnit creates a new instance of the test class for each test, so every test starts with a
    ''' fresh form.
    ''' </summary>
    Private ReadOnly Setup As New Form_Main

    Public Sub New()
        Setup.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The uninstall test shows that uninstall turns this timer on, so it is switched off
        ' before the form is disposed.
        Setup.Timer_End.Enabled = False
        Setup.Dispose()
    End Sub

    Private Sub Press(ByVal Name As String)
        ' Finds the private instance handler by its exact name and calls it with the form as its
        ' single argument. A misspelled name makes GetMethod return Nothing, and the call then
        ' fails.
        GetType(Form_Main).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Setup, {Setup})
    End Sub

    Private Shared Function FirewallAllows(ByVal Program As String) As Boolean
        ' A missing list counts as "not allowed". Because the "|" is part of the prefix, an entry
        ' such as "...Server.exe.bak|" does not match "...Server.exe".
        Return File.Exists(FirewallList) AndAlso File.ReadAllLines(FirewallList).Any(Function(Entry) Entry.StartsWith(Program & "|"))
    End Function

    ' I1
    <Fact>
    Public Sub InstallPutsFilesShortcutsRegistryServiceAndFirewallInPlace()
        ' Install mode must be chosen before the press, because the handler reads this shared
        ' flag.
        Isinstall = True
        Press("Button_Install_ControlClick")

        Assert.Equal(CurrentInfo.Complete, IsCurrent)
        Assert.Equal(File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../src/Server/bin/Core Messenger Server.exe")), File.ReadAllBytes(ProgramFolder & "\Core Messenger Server.exe"))
        Assert.True(File.Exists(ProgramFolder & "\Core Messenger Server Manager.exe"))
        Assert.True(File.Exists(ProgramFolder & "\Core Messenger.mdb"))
        Assert.Contains("Core Messenger Server Manager.exe", File.ReadAllText(ProgramGroup & "\코어 메신저 서버.lnk"))
        Assert.Contains("-uninstall", File.ReadAllText(ProgramGroup & "\코어 메신저 서버 제거.lnk"))
        Assert.EndsWith(" -uninstall", CStr(Registry.LocalMachine.OpenSubKey(UninstallKey).GetValue("UninstallString")))
        Assert.Equal(38000, Registry.LocalMachine.OpenSubKey(SettingsKey).GetValue("ServicePort"))
        Assert.Contains(ServiceController.GetServices(), Function(Service) Service.DisplayName = "Core Messenger Server")
        Assert.True(FirewallAllows(ProgramFolder & "\Core Messenger Server.exe"))
        Assert.True(Setup.Check_01.Checked)
    End Sub

    ' I2
    <Fact>
    Public Sub UninstallStopsTheServiceAndRemovesEverything()
        Isinstall = True
        Press("Button_Install_ControlClick")
        Dim Service As New ServiceController("Core Messenger Server")
        ' Starting the service first means uninstall has to stop a running service. WaitForStatus
        ' throws if the service is not running within 30 seconds.
        Service.Start()
        Service.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(30))

        Isinstall = False
        Press("Button_UnInstall_ControlClick")

        Assert.Equal(ServiceControllerStatus.Stopped, New ServiceController("Core Messenger Server").Status)
        Assert.False(Directory.Exists(ProgramFolder))
        Assert.False(Directory.Exists(ProgramGroup))
        Assert.Null(Registry.LocalMachine.OpenSubKey(UninstallKey))
        Assert.False(FirewallAllows(ProgramFolder & "\Core Messenger Server.exe"))
        Assert.DoesNotContain(ServiceController.GetServices(), Function(Registered) Registered.DisplayName = "Core Messenger Server")
        ' After uninstall, the end timer is left running with a 3000 ms interval.
        Assert.True(Setup.Timer_End.Enabled)
        Assert.Equal(3000, Setup.Timer_End.Interval)
    End Sub

    ' I3
    <Fact>
    Public Sub FailedStepShowsItsErrorAndRollsBack()
        ' A file where the program folder belongs: the folder cannot be made.
        If Directory.Exists(ProgramFolder) Then Directory.Delete(ProgramFolder, True)
        ' Ensures Program Files exists, so the empty file below can be written at the program
        ' folder's path.
        Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.ProgramFiles & ".\")
        ' An empty file now sits where the folder belongs, so creating the folder must fail.
        File.WriteAllText(ProgramFolder, "")
        Try
            Isinstall = True
            Press("Button_Install_ControlClick")

            Assert.Equal("프로그램 폴더 생성을 실패 했습니다.", Setup.Label_02.Text)
            Assert.Equal(CurrentInfo.Fail, IsCurrent)
            ' The temporary folder named by ProgramID is gone, which shows the failed install was
            ' rolled back.
            Assert.False(Directory.Exists(My.Computer.FileSystem.SpecialDirectories.Temp & ".\" & ProgramID))
            Assert.Null(Registry.LocalMachine.OpenSubKey(UninstallKey))
        Finally
            ' Runs even when an assertion fails, so the blocking file never outlives this test.
            File.Delete(ProgramFolder)
        End Try
    End Sub
End Class

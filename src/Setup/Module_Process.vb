' Helpers for a setup program: dragging a borderless window, a delay that keeps the UI responsive,
' building shortcuts by reflection, shutting down the installed service and its processes, and
' adding or removing firewall exceptions through netsh. ProcessKill relies on the constants
' declared further down, and it runs its steps in order: stop the service, run the service
' executable's uninstall, then kill any leftover processes. Almost every failure is swallowed.
' Only the two firewall functions report an outcome, as a Boolean.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Diagnostics
Imports System.ServiceProcess
Imports System.Reflection

Module Module_Process
#Region "DLL Import"
    ''/// <summary>
    ''/// DLL Libaray를 호출합니다.
    ''/// </summary>

    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, _
    ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Private Declare Function ReleaseCapture Lib "user32" Alias "ReleaseCapture" () As Integer

    ''' <summary>
    ''' ReleaseCapture drops the mouse capture. Then &amp;HA1 (WM_NCLBUTTONDOWN) with &amp;H2
    ''' (HTCAPTION) makes Windows treat the press as a click on the title bar, so the window follows
    ''' the mouse.
    ''' </summary>
    Public Sub ControlDrag(ByVal Handle As Integer)
        ReleaseCapture()
        SendMessage(Handle, &HA1, &H2, 0)
    End Sub

    Public Enum CurrentInfo
        Normal = 0
        Installing = 1
        Complete = 2
        Fail = 3
    End Enum

    ''' <summary>
    ''' Reads the GuidAttribute of the assembly that holds Form_Main. New Guid(...).ToString() turns
    ''' it into the standard lowercase hyphenated form. The (0) index throws while the module is
    ''' initialised if the attribute is absent.
    ''' </summary>
    Public ProgramID As String = New Guid(CType(My.Forms.Form_Main.GetType().Assembly.GetCustomAttributes(GetType(GuidAttribute), False)(0), GuidAttribute).Value).ToString()
    Public IsCurrent As CurrentInfo
    Public Isinstall As Boolean = True
#End Region

#Region "속도 조정"
    ''' <summary>
    ''' Polls the clock until more than DelayTime milliseconds have passed, calling DoEvents so the
    ''' form keeps painting and other handlers can run meanwhile. For example, Delay(500) returns on
    ''' the first check where the elapsed time exceeds 500 ms.
    ''' </summary>
    Public Sub Delay(ByVal DelayTime As Single)

        Dim mTime As Date = Now

        While Not (Now.Subtract(mTime).TotalMilliseconds > DelayTime)
            Application.DoEvents()
        End While
    End Sub
#End Region

#Region "바로가기 만들기"
    ''' <summary>
    ''' Loads the assembly named by Resource_UI.RuntimeLibrary and drives the WSH shortcut types
    ''' through reflection, so there is no compile-time reference to them. Any failure leaves no
    ''' shortcut and raises nothing to the caller.
    ''' </summary>
    Public Sub CreateShortCut(ByVal ShortCutFilename As String, ByVal TargetPath As String, ByVal IconLocation As String, ByVal Argument As String)

        '// 바로가기 만들기
        Try
            Dim mAssembly As System.Reflection.Assembly = System.Reflection.Assembly.Load(Resource_UI.RuntimeLibrary)
            Dim t As Type, o As Object, args() As Object, vObject As Object

            o = mAssembly.CreateInstance("IWshRuntimeLibrary.WshShellClass")

            args = New Object() {ShortCutFilename}
            ' CreateShortcut returns the shortcut object. Its properties are then set through the
            ' IWshShortcut interface type, and nothing is written to disk until Save runs.
            vObject = o.GetType.GetMethod("CreateShortcut").Invoke(o, args)

            t = mAssembly.GetType("IWshRuntimeLibrary.IWshShortcut")
            t.GetProperty("TargetPath").SetValue(vObject, TargetPath, Nothing)
            t.GetProperty("IconLocation").SetValue(vObject, IconLocation, Nothing)
            t.GetProperty("Arguments").SetValue(vObject, Argument, Nothing)
            t.GetMethod("Save").Invoke(vObject, Nothing)          '// 바로가기 저장하기
        Catch : End Try
    End Sub
#End Region

#Region "프로세서 종료"
    Public Sub ProcessKill()
        Dim sc As ServiceProcess.ServiceController

        ' Each block is guarded by its constant, so blanking a constant skips that step.
        If ServiceName <> "" Then
            Try
                sc = New ServiceProcess.ServiceController(ServiceName)
                If sc.Status = ServiceProcess.ServiceControllerStatus.Running Then
                    sc.Stop()
                    ' This waits at most 20 s. A timeout throws into the empty Catch, and the
                    ' Finally still disposes the controller.
                    sc.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, New TimeSpan(0, 0, 20))
                End If
            Catch
            Finally
                ' sc stays Nothing when the ServiceController constructor throws, so the check
                ' avoids disposing a missing object.
                If sc IsNot Nothing Then sc.Dispose()           '// 클래스 소멸
            End Try
        End If

        If ServiceFile <> "" Then
            Try
                ' Asks the service executable in the program folder to uninstall itself. If it
                ' cannot be started, the error is ignored.
                System.Diagnostics.Process.Start(My.Computer.FileSystem.SpecialDirectories.ProgramFiles + ".\" + ProgramFolder + "\" + ServiceFile, "-uninstall")
            Catch : End Try
            ' Gives the uninstall half a second to act before any matching processes are killed.
            Delay(500) '// 0.5초 대기

            Try
                ' ProcessName has no extension, so the name is cut before the last dot.
                Dim Process As String = Mid(ServiceFile, 1, InStrRev(ServiceFile, ".") - 1)
                ' With ServiceFile "Core Messenger Server.exe" the name compared is "Core
                ' Messenger Server". Every process with that name is killed, and the loop waits up
                ' to 5 s for each one.
                For Each oProcess As Process In System.Diagnostics.Process.GetProcesses
                    If (oProcess.ProcessName = Process) Then
                        oProcess.Kill()
                        oProcess.WaitForExit(5000)
                    End If
                Next
            Catch : End Try
        End If

        If ProgramFile <> "" Then
            Try
                ' Same as for the service: "Core Messenger Server Manager.exe" becomes "Core
                ' Messenger Server Manager". A name without a dot gives Mid a negative length,
                ' which lands in the empty Catch.
                Dim Process As String = Mid(ProgramFile, 1, InStrRev(ProgramFile, ".") - 1)
                For Each oProcess As Process In System.Diagnostics.Process.GetProcesses
                    If (oProcess.ProcessName = Process) Then
                        oProcess.Kill()
                        oProcess.WaitForExit(5000)
                    End If
                Next
            Catch : End Try
        End If
    End Sub
#End Region

    Public Const ProgramVersion As String = "2.1.0.0"                   '// 프로그램 버젼
    Public Const ProgramCompany As String = "Soltato"                  '// 회사 이름
    Public Const ProgramSite As String = "www.soltato.example"                 '// 회사명 사이트
    Public Const ProgramName As String = "코어 메신저 서버"     '// 프로그램 명
    Public Const LinkGroup As String = "코어 메신저 서버"
    Public Const LinkName As String = "코어 메신저 서버"

    ''' <summary>
    ''' ProcessKill combines these: ProgramFolder sits under Program Files, ProgramFile and
    ''' ServiceFile are matched against process names once the extension is removed, and ServiceName
    ''' selects the Windows service.
    ''' </summary>
    Public Const ProgramFolder As String = "Core Messenger Server"
    Public Const ProgramFile As String = "Core Messenger Server Manager.exe"
    Public Const ServiceName As String = "Core Messenger Server"
    Public Const ServiceFile As String = "Core Messenger Server.exe"
    Public Const FirewallFile As String = "Core Messenger Server.exe"

    ''' <summary>
    ''' Quotes are stripped from both arguments so they cannot break the quoting in the command. The
    ''' command is typed into a hidden cmd.exe, and closing stdin lets cmd exit after running it.
    ''' The result is True whenever the process ran, whatever netsh reported; False comes only from
    ''' an exception.
    ''' </summary>
    Public Function RegisterFirewall(ByVal ProgramName As String, ByVal ProgramPath As String) As Boolean
        Dim TString As String = "netsh firewall add allowedprogram ""{1}"" ""{0}"" ENABLE"

        Try
            Dim Command As String = String.Format(TString, Replace(ProgramName, """", ""), Replace(ProgramPath, """", ""))

            Dim oStartInfo As New System.Diagnostics.ProcessStartInfo()
            With oStartInfo
                .CreateNoWindow = True
                .FileName = "cmd.exe"
                .UseShellExecute = False
                .RedirectStandardInput = True
                .RedirectStandardOutput = True
                .RedirectStandardError = True
            End With

            Dim oProcess As New System.Diagnostics.Process()
            With oProcess
                .EnableRaisingEvents = False
                .StartInfo = oStartInfo
                .Start()
                .StandardInput.Write(Command & System.Environment.NewLine)
                .StandardInput.Close()
            End With

            ' Both outputs are read before WaitForExit, but neither string is examined.
            Dim sStdOutput As String = oProcess.StandardOutput.ReadToEnd()
            Dim sStdError As String = oProcess.StandardError.ReadToEnd()

            oProcess.WaitForExit()
            oProcess.Close()

            Return True
        Catch
            Return False
        End Try
    End Function

    Public Function UnRegisterFirewall(ByVal ProgramName As String, ByVal ProgramPath As String) As Boolean
        ' Only {1}, the program path, appears in the delete command. ProgramName goes through
        ' String.Format but is never placed into the text.
        Dim TString As String = "netsh firewall delete allowedprogram ""{1}"""

        Try
            Dim Command As String = String.Format(TString, Replace(ProgramName, """", ""), Replace(ProgramPath, """", ""))

            Dim oStartInfo As New System.Diagnostics.ProcessStartInfo()
            With oStartInfo
                .CreateNoWindow = True
                .FileName = "cmd.exe"
                .UseShellExecute = False
                .RedirectStandardInput = True
                .RedirectStandardOutput = True
                .RedirectStandardError = True
            End With

            Dim oProcess As New System.Diagnostics.Process()
            With oProcess
                .EnableRaisingEvents = False
                .StartInfo = oStartInfo
                .Start()
                .StandardInput.Write(Command & System.Environment.NewLine)
                .StandardInput.Close()
            End With

            Dim sStdOutput As String = oProcess.StandardOutput.ReadToEnd()
            Dim sStdError As String = oProcess.StandardError.ReadToEnd()

            oProcess.WaitForExit()
            oProcess.Close()

            Return True
        Catch
            Return False
        End Try
    End Function

End Module

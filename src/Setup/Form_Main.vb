Imports System.IO
Imports System.Windows.forms
Imports Microsoft.Win32

Public Class Form_Main
    Private Sub Label_Title_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_Title.MouseMove, Label_Title.MouseMove
        ' The form has no border, so the title panel and label serve as the drag handles.
        If e.Button = Windows.Forms.MouseButtons.Left Then ControlDrag(Me.Handle)
    End Sub
    Private Sub Timer_End_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_End.Tick
        Me.Close()
    End Sub
    Private Sub Button_Close_ControlClick(ByVal sender As System.Object) Handles Button_Close.ControlClick
        Me.Close()
    End Sub
    Private Sub Button_Min_ControlClick(ByVal sender As System.Object) Handles Button_Min.ControlClick
        WindowState = FormWindowState.Minimized
    End Sub
    ''' <summary>
    ''' The label acts as the check box caption, so clicking it toggles the box.
    ''' </summary>
    Private Sub Label_04_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label_04.Click
        Check_01.Checked = Not Check_01.Checked
    End Sub
    Private Sub Form_Main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Installing means the user closed mid-install, so everything done so far is rolled back.
        ' Complete may launch the manager. The End after this block always ends the whole process,
        ' whatever the state.
        Select Case IsCurrent    '마지막 값 설정 
            Case CurrentInfo.Installing    '서버 설치 중이면

                Rollback()    '롤백 
            Case CurrentInfo.Complete    '서버 설치 완료했으면 
                If Check_01.Checked = True Then
                    Try
                        ' The manager is launched only when the box is ticked, and a failed launch
                        ' is ignored.
                        Process.Start(My.Computer.FileSystem.SpecialDirectories.ProgramFiles & ".\" & ProgramFolder & "\" & ProgramFile)
                    Catch
                    End Try
                End If
        End Select
        End    '끝 
    End Sub
    Private Sub Form_Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both button panels sit at the same spot and start hidden, so only the one for the
        ' current mode is shown.
        If Isinstall = True Then    '설치이면 
            Panel_Install.Visible = True    '버튼 보여주기 
            Label_01.Text = "코어 메신저 서버 설치를 시작합니다."
            Label_02.Text = "설치는 단계별로 자동으로 진행됩니다."
            Label_04.Text = "코어 메신저 서버를 실행합니다."
        Else    '제거이면 
            Panel_UnInstall.Visible = True    '버튼 보여주기 
            Label_01.Text = "코어 메신저 서버 제거를 시작합니다."
            Label_02.Text = "제거는 단계별로 자동으로 진행됩니다."
        End If
    End Sub
    '설치
    Private Sub Install()
        '앱 생성 및 리소스 확장
        Label_06.Text = "임시 폴더를 제거 합니다." '상황 표시
        DisplayProgress(0)    '프로그레스 표시 
        Try '기존꺼 제거 
            ' The folder may not exist yet, so a failure here is ignored.
            My.Computer.FileSystem.DeleteDirectory(My.Computer.FileSystem.SpecialDirectories.Temp & ".\" & ProgramID, FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch
        End Try
        Delay(300.0)    '조금 기다림
        Label_06.Text = "임시 폴더를 생성 합니다." '상황 표시 
        DisplayProgress(10)    '프로그레스 표시 
        Try '만들기 
            My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.Temp & ".\" & ProgramID)
        Catch
            DisplayError("임시 폴더 생성을 실패 했습니다.")
            Exit Sub    '실패 했으면 끝 
        End Try
        Delay(300.0)    '조금 기다림 
        Label_06.Text = "프로그램 폴더를 생성 합니다." '상황 표시 
        DisplayProgress(20)    '프로그레스 표시 
        Try    '만들기 
            My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.ProgramFiles & ".\" & ProgramFolder)
        Catch
            DisplayError("프로그램 폴더 생성을 실패 했습니다.")
            Exit Sub    '실패 했으면 끝
        End Try
        Delay(300.0)    '조금 기다림 
        Label_06.Text = "파일을 확장 합니다." '상황 표시 
        DisplayProgress(30)    '프로그레스 표시 
        Try    '파일 확장 
            ' Writes with append False, so a file already there is replaced.
            My.Computer.FileSystem.WriteAllBytes(My.Computer.FileSystem.SpecialDirectories.Temp & ".\" & ProgramID & "\" & ServiceFile, Resource_UI.Core_Messenger_Server, False)
        Catch
            DisplayError("파일을 확장할 수 없습니다.")
            Exit Sub    '실패 했으면 끝
        End Try
        Try    '파일 확장 
            My.Computer.FileSystem.WriteAllBytes(My.Computer.FileSystem.SpecialDirectories.Temp & ".\" & ProgramID & "\" & ProgramFile, Resource_UI.Core_Messenger_Server_Manager, False)
        Catch
            DisplayError("파일을 확장할 수 없습니다.")
            Exit Sub    '실패 했으면 끝
        End Try
        Try    '파일 확장 
            My.Computer.FileSystem.WriteAllBytes(My.Computer.FileSystem.SpecialDirectories.Temp & ".\" & ProgramID & "\Core Messenger.mdb", Resource_UI.Core_Messenger, False)
        Catch
            DisplayError("파일을 확장할 수 없습니다.")
            Exit Sub    '실패 했으면 끝
        End Try
        '복사 및 바로가기 생성
        Delay(300.0)    '조금 기다림 
        Label_06.Text = "파일을 복사 합니다." '상황 표시 
        DisplayProgress(40)    '프로그레스 표시 
        Try    '설치 폴더로 복사 
            ' Overwrite is True, so files from an earlier install are replaced.
            My.Computer.FileSystem.CopyDirectory(My.Computer.FileSystem.SpecialDirectories.Temp & ".\" & ProgramID, My.Computer.FileSystem.SpecialDirectories.ProgramFiles & ".\" & ProgramFolder, True)
        Catch
            DisplayError("파일을 복사할 수 없습니다.")
            Exit Sub    '실패 했으면 끝
        End Try
        Delay(300.0)    '조금 기다림 
        Label_06.Text = "프로그램 그룹을 생성 합니다." '상황 표시 
        DisplayProgress(50)    '프로그레스 표시 
        Try    '프로그램 그룹 생성 
            My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.Programs & ".\" & LinkGroup)
        Catch
            DisplayError("프로그램 그룹을 생성할 수 없습니다.")
            Exit Sub    '실패 했으면 끝
        End Try
        Delay(300.0)    '조금 기다림 
        Label_06.Text = "바로가기를 생성 합니다." '상황 표시 
        DisplayProgress(60)    '프로그레스 표시 
        Try    '바로 가기 생성
            ' Shortcut failures are not fatal, and install goes on without them.
            CreateShortCut(My.Computer.FileSystem.SpecialDirectories.Programs & ".\" & LinkGroup & "\" & LinkName & ".lnk", My.Computer.FileSystem.SpecialDirectories.ProgramFiles & ".\" & ProgramFolder & "\" & ProgramFile, My.Computer.FileSystem.SpecialDirectories.ProgramFiles & ".\" & ProgramFolder & "\" & ProgramFile, "") '프로그램 그룹에 바로가기
        Catch
        End Try
        Delay(300.0)    '조금 기다림 
        Label_06.Text = "바탕화면 바로가기를 생성 합니다." '상황 표시 
        DisplayProgress(70)    '프로그레스 표시 
        Try    '바로 가기 생성
            CreateShortCut(My.Computer.FileSystem.SpecialDirectories.Desktop & ".\" & LinkName & ".lnk", My.Computer.FileSystem.SpecialDirectories.ProgramFiles & ".\" & ProgramFolder & "\" & ProgramFile, My.Computer.FileSystem.SpecialDirectories.ProgramFiles & ".\" & ProgramFolder & "\" & ProgramFile, "") '바탕화면 바로가기
        Catch
        End Try
        '레지스트리 설정
        Delay(300.0)    '조금 기다림 
        Label_06.Text = "임시 폴더를 제거 합니다." '상황 표시 
        DisplayProgress(80)    '프로그레스 표시 
        Try '제거 
            My.Computer.FileSystem.DeleteDirectory(My.Computer.FileSystem.SpecialDirectories.Temp & ".\" & ProgramID, FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch
        End Try
        Delay(300.0)    '조금 기다림 
        Label_06.Text = "제거 관리자 레지스트리를 생성 합니다." '상황 표시 
        DisplayProgress(90)    '프로그레스 표시 
        ' This is the text after the last backslash, so "C:\a\setup.exe" gives "setup.exe". With
        ' no backslash, InStrRev gives 0 and the whole path is kept.
        Dim ModuleName As String = Mid(Application.ExecutablePath, InStrRev(Application.ExecutablePath, "\") + 1)    '모듈 이름 가져오기 
        Try    '파일 복사 
            My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & ".\" & ProgramFolder)
            ' The installer copies itself to the user's application data, and the uninstall entry
            ' and shortcut point at that copy.
            My.Computer.FileSystem.CopyFile(Application.ExecutablePath, My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & ".\" & ProgramFolder & "\" & ModuleName, True)
            ' Writing under LocalMachine needs administrator rights. Any failure in this block is
            ' swallowed and install goes on. SetValue creates the key if it does not exist yet.
            Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & ProgramName, "DisplayIcon", My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & ".\" & ProgramFolder & "\" & ModuleName)
            Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & ProgramName, "DisplayName", ProgramName)
            Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & ProgramName, "DisplayVersion", ProgramVersion)
            Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & ProgramName, "Publisher", ProgramCompany)
            Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & ProgramName, "UninstallString", Chr(34) & My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & ".\" & ProgramFolder & "\" & ModuleName & Chr(34) & " -uninstall")
            Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & ProgramName, "URLInfoAbout", "www.soltato.com")
        Catch
        End Try
        Delay(300.0)    '조금 기다림 
        Label_06.Text = "제거 관리자를 생성 합니다." '상황 표시 
        DisplayProgress(100)    '프로그레스 표시 
        Try '제거 관리자 바로 가기 생성 
            CreateShortCut(My.Computer.FileSystem.SpecialDirectories.Programs & ".\" & LinkGroup & "\" & LinkName & " 제거.lnk", My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & ".\" & ProgramFolder & "\" & ModuleName, My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & ".\" & ProgramFolder & "\" & ModuleName, "-uninstall")
        Catch
        End Try
        '메신저 서버 실행
        Delay(300.0)    '조금 기다림 
        If (ServiceFile <> "") Then '파일이 있으면 
            Try   ' 실행 
                ' The server's own install step is started here, and its failure is ignored.
                Process.Start(My.Computer.FileSystem.SpecialDirectories.ProgramFiles & ".\" & ProgramFolder & "\" & ServiceFile, "-install")
            Catch
            End Try
            Delay(300.0)    '조금 기다림 
        End If
        '방화벽 등록
        If (FirewallFile <> "") Then '파일이 있으면 
            RegisterFirewall(ProgramName, My.Computer.FileSystem.SpecialDirectories.ProgramFiles & ".\" & ProgramFolder & "\" & FirewallFile) '방화벽 등록
            Delay(300.0)    '조금 기다림
        End If
        '리소스 정리 
        Label_01.Text = "코어 메신저 서버 설치를 완료 했습니다."
        Label_02.Text = "설치 관리자를 종료합니다."
        Label_06.Visible = False
        Label_07.Visible = False
        ' The box starts ticked, so closing launches the manager unless the user clears it.
        Check_01.Visible = True
        Check_01.Checked = True
        Label_04.Visible = True
        Panel_Progress.Visible = False
        ' This is set only after every fatal step has passed. Each failure goes through
        ' DisplayError, which leaves Fail instead.
        IsCurrent = CurrentInfo.Complete    '성공 했음 설정
    End Sub
    '실패 관련 메소드
    Private Sub DisplayError(ByVal Message As String)
        Label_01.Text = "코어 메신저 서버 설치중 오류가 발생 했습니다." '설정한 메세지 설정 
        Label_02.Text = Message    '인수 메시지 설정
        Label_03.Text = "설치를 취소 합니다." '롤백 메세지 설정
        Label_06.Visible = False    '프로그레스 안보이게
        Label_07.Visible = False    '프로그레스 안보이게
        Panel_Progress.Visible = False    '프로그레스 안보이게
        ' Every caller does Exit Sub right after this. The rollback sets Fail, so a later close
        ' does not roll back again.
        Rollback()    '롤백 호출 
    End Sub
    Private Sub DisplayProgress(ByVal Percent As Integer)
        ' The bar is 100 pixels wide and starts fully hidden at Left -100. For 30 percent, Left
        ' becomes -70 and 30 pixels show.
        Picture_Progress.Left = -100 + Percent    '정해진 값으로 프로그레스 설정
        Label_07.Text = Percent.ToString & "%"    '정해진 값으로 프로그레스 텍스트 설정
        ' Install runs on the UI thread, so without this the labels and bar would not repaint
        ' until it returns. It also lets a close click through mid-install, and FormClosing
        ' answers that with a rollback.
        Application.DoEvents()    '메세지 처리 
    End Sub
    Private Sub Rollback()
        '부가적으로 설치한것을 롤백하는것이므로 예외처리
        If (FirewallFile <> "") Then '파일있으면 
            UnRegisterFirewall(ProgramName, My.Computer.FileSystem.SpecialDirectories.ProgramFiles & ".\" & ProgramFolder & "\" & FirewallFile) '방화벽에서 제거
        End If
        ' Each step has its own Try, so one failure does not stop the rest of the rollback.
        Try    '제거 관리자 및 레지스트리 제거 
            Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & ProgramName)
        Catch
        End Try
        Try    '프로그램 정보 제거 
            Registry.CurrentUser.DeleteSubKeyTree("Software\Soltato\Core Messenger Server")
        Catch
        End Try
        Try    '바로가기 제거  
            ' The shortcut group is removed both from the all-users start menu and from the
            ' current user's Programs folder, since either may hold it.
            My.Computer.FileSystem.DeleteDirectory("C:\ProgramData\Microsoft\Windows\Start Menu\Programs\" & LinkGroup, FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch
        End Try
        Try    '바로가기 제거  
            My.Computer.FileSystem.DeleteDirectory(My.Computer.FileSystem.SpecialDirectories.Programs & ".\" & LinkGroup, FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch
        End Try
        Try    '바로가기 제거  
            My.Computer.FileSystem.DeleteFile(My.Computer.FileSystem.SpecialDirectories.Desktop & ".\" & LinkName & ".lnk")
        Catch
        End Try
        Try    '폴더 제거  
            ' The program folder is removed only after the firewall rule, registry and shortcuts.
            My.Computer.FileSystem.DeleteDirectory(My.Computer.FileSystem.SpecialDirectories.ProgramFiles & ".\" & ProgramFolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch
        End Try
        Try    '임시 폴더 제거 
            My.Computer.FileSystem.DeleteDirectory(My.Computer.FileSystem.SpecialDirectories.Temp & ".\" & ProgramID, FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch
        End Try
        ' With Fail, FormClosing neither rolls back nor launches anything.
        IsCurrent = CurrentInfo.Fail    '실패했음을 설정
        '롤백 끝
    End Sub
    '버튼 클릭 
    Private Sub Button_Install_ControlClick(ByVal sender As System.Object) Handles Button_Install.ControlClick
        Label_06.Text = "설치를 준비중입니다.." '상황 메세지 표시 
        Label_07.Text = "0%"
        Picture_Progress.Left = -100 '진행바 초기화
        Panel_Install.Visible = False
        Application.DoEvents()    '메세지 처리 
        Delay(500.0)    '에세지가 정신이없어서 애니 매끄럽지 않으므로 조금 기다림
        ProcessKill()
        ' Leftovers from an earlier install are cleared first. Rollback sets IsCurrent to Fail, so
        ' Installing must be assigned after this call.
        Rollback()

        '실행하고 있는건 종료 후 , 이전 검색해 지워서
        IsCurrent = CurrentInfo.Installing
        Install()  '설치 
    End Sub
    Private Sub Button_UnInstall_ControlClick(ByVal sender As System.Object) Handles Button_UnInstall.ControlClick
        '화면 조정
        Label_06.Visible = False    '프로그레스 안보이게
        Label_07.Visible = False    '프로그레스 안보이게
        Panel_Progress.Visible = False    '프로그레스 안보이게
        Panel_UnInstall.Visible = False
        Application.DoEvents()    '메세지 처리 
        Delay(500.0)    '에세지가 정신이없어서 애니 매끄럽지 않으므로 조금 기다림 
        ProcessKill()
        Rollback()

        '리소스 정리 
        Label_01.Text = "코어 메신저 서버 제거를 완료 했습니다."
        Label_02.Text = "설치 관리자를 종료합니다."
        ' Timer_End fires after 3000 ms and closes the form. IsCurrent is Fail after Rollback, so
        ' closing does nothing more.
        Timer_End.Enabled = True
    End Sub
End Class

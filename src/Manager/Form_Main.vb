Imports System.ServiceProcess

''' <summary>
''' Holds the form's handlers: the load reads ServerInfo into the eight text boxes, Ok_Button_Click
''' checks them and writes them to the registry, and the Control menu starts or stops the Windows
''' service and then calls DisplayServiceStatus to refresh the menu items and status label.
''' </summary>
Public Class Form_Main
    ' 폼 종료 시 처리할 코드입니다.
    Private Sub Form_Main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' When ShowQuestionBox returns False, the close is cancelled and the window stays open.
        ' Every close path goes through here: the close button, the Exit menu item and Alt+F4.
        If ShowQuestionBox("코어 메신저 서버 관리자", "프로그램을 종료합니다.", False) = False Then
            e.Cancel = True
            Exit Sub
        End If

        ' The End statement stops the whole process at once, right after the form has been
        ' disposed, so nothing queued after the close runs.
        Me.Dispose()
        End
    End Sub

    ' 폼이 로드되면 실행할 코드입니다.
    Private Sub Form_Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Reparenting the label onto the title picture lets its transparent background show the
        ' title-bar image. Its location then counts from PictureBox_Title, which sits at (0,0), so
        ' the label stays where it was.
        Label_Title.Parent = PictureBox_Title
        ' Initialize runs before the ServerInfo reads below. Moving those reads above this call
        ' would show whatever ServerInfo held beforehand.
        Initialize()

        ' 현재 서버 환경 설정 항목을 표시합니다.
        TextBox1.Text = ServerInfo.ConnectionString
        TextBox2.Text = ServerInfo.FileStorageFolder
        ' The port is shown as text, and the save takes it only as a whole number.
        TextBox3.Text = ServerInfo.ServicePort
        TextBox4.Text = ServerInfo.MessengerURL
        TextBox5.Text = ServerInfo.MessengerVersion
        TextBox6.Text = ServerInfo.ExtendPort
        ' The text shown here is what Ok_Button_Click passes to EncryptData when saving.
        TextBox7.Text = ServerInfo.ManagerPassword
        TextBox8.Text = ServerInfo.ManagerID
        ' Both service menu items start disabled in the designer, and this call is what first
        ' enables one of them.
        DisplayServiceStatus()
    End Sub

    ' 최소화 버튼에 마우스를 눌렀을 때 처리할 코드입니다.
    Private Sub PictureBox_Min_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Min.MouseDown
        ' Shows the pressed image. MouseUp or MouseLeave later puts back the normal image.
        PictureBox_Min.Image = Resource_Messenger.최소화3
    End Sub

    ' 최소화 버튼에 마우스 Hover 발생했을 때 처리할 코드입니다.
    Private Sub PictureBox_Min_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Min.MouseHover
        PictureBox_Min.Image = Resource_Messenger.최소화2
    End Sub

    ' 최소화 버튼에 마우스 Leave 발생했을 때 처리할 코드입니다.
    Private Sub PictureBox_Min_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Min.MouseLeave
        PictureBox_Min.Image = Resource_Messenger.최소화1
    End Sub

    ' 최소화 버튼에 마우스를 눌렀다 땠을 때 처리할 코드입니다.
    Private Sub PictureBox_Min_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Min.MouseUp
        ' Minimizing happens on MouseUp, not Click. The control that got MouseDown captures the
        ' mouse, so releasing the button outside the picture still minimizes.
        PictureBox_Min.Image = Resource_Messenger.최소화1
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ' 화면 상단에서 마우스 왼쪽 단추를 누르고 드레그 했을 때 폼을 해당 위치로 이동합니다.
    Private Sub Label_Title_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label_Title.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Dragging only runs while the left button is held during the move.
            ControlDrag(Me.Handle)
        End If
    End Sub

    ''' <summary>
    ''' This handler is needed as well as the label's, because the label covers part of the title
    ''' picture and takes the mouse events over its own area.
    ''' </summary>
    Private Sub PictureBox_Title_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Title.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ControlDrag(Me.Handle)
        End If
    End Sub

    ' 닫기 버튼에 마우스를 눌렀을 때 처리할 코드입니다.
    Private Sub PictureBox_Close_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Close.MouseDown
        PictureBox_Close.Image = Resource_Messenger.닫기3
    End Sub

    ' 닫기 버튼에 마우스 Hover 발생했을 때 처리할 코드입니다.
    Private Sub PictureBox_Close_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Close.MouseHover
        PictureBox_Close.Image = Resource_Messenger.닫기2
    End Sub

    ' 닫기 버튼에 마우스 Leave 발생했을 때 처리할 코드입니다.
    Private Sub PictureBox_Close_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Close.MouseLeave
        PictureBox_Close.Image = Resource_Messenger.닫기1
    End Sub

    ' 닫기 버튼에 마우스를 눌렀다 땠을 때 처리할 코드입니다.
    Private Sub PictureBox_Close_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Close.MouseUp
        PictureBox_Close.Image = Resource_Messenger.닫기1
        ' Close raises FormClosing, so the confirmation question is asked here too.
        Me.Close()
    End Sub

    ' 제목표시줄 더블클릭 시 처리할 코드입니다.
    Private Sub PictureBox_Icon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Passes Nothing for both arguments, which PictureBox_Close_MouseUp never reads.
        Call PictureBox_Close_MouseUp(Nothing, Nothing)
    End Sub

    ' 텍스트박스 컨트롤의 배경 색상이 바뀌도록 합니다.
    ' 날짜 : 2014-04-28, 2014-04-30, 2014-05-01, 2014-05-09, 2014-05-10, 2014-05-12
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        ' Draws a box around the borderless TextBox1, which sits at (5,5) inside the 21-pixel-high
        ' panel. It draws with CreateGraphics rather than e.Graphics, so the Graphics object has
        ' to be disposed at the end.
        Dim graphics = Panel1.CreateGraphics()

        ' A child's Enabled reads False while its parent panel is disabled. Panel1 is disabled in
        ' the designer, so this takes the WhiteSmoke branch.
        If TextBox1.Enabled = True Then
            graphics.FillRectangle(Brushes.White, 0, 0, Panel1.Width, Panel1.Height)
            ' The text box gets the same colour as the fill, so the panel and text box look like
            ' one field.
            TextBox1.BackColor = Color.White
        Else
            graphics.FillRectangle(Brushes.WhiteSmoke, 0, 0, Panel1.Width, Panel1.Height)
            TextBox1.BackColor = Color.WhiteSmoke
        End If

        ' The border is drawn last so the fill does not cover it. It follows the panel's
        ' ClientRectangle, so anchoring that resizes the panel also resizes the border.
        ControlPaint.DrawBorder(graphics, Panel1.ClientRectangle, Color.FromArgb(213, 223, 229), ButtonBorderStyle.Solid)
        graphics.Dispose()
    End Sub

    ' 텍스트박스 컨트롤의 배경 색상이 바뀌도록 합니다.
    ' 날짜 : 2014-04-28, 2014-04-30, 2014-05-01, 2014-05-09, 2014-05-10, 2014-05-12
    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        ' Same drawing as Panel1. Panel2 is enabled, and TextBox2 is only ReadOnly, which does not
        ' change Enabled, so it gets the white fill.
        Dim graphics = Panel2.CreateGraphics()

        If TextBox2.Enabled = True Then
            graphics.FillRectangle(Brushes.White, 0, 0, Panel2.Width, Panel2.Height)
            TextBox2.BackColor = Color.White
        Else
            graphics.FillRectangle(Brushes.WhiteSmoke, 0, 0, Panel2.Width, Panel2.Height)
            TextBox2.BackColor = Color.WhiteSmoke
        End If

        ControlPaint.DrawBorder(graphics, Panel2.ClientRectangle, Color.FromArgb(213, 223, 229), ButtonBorderStyle.Solid)
        graphics.Dispose()
    End Sub

    ' 텍스트박스 컨트롤의 배경 색상이 바뀌도록 합니다.
    ' 날짜 : 2014-04-28, 2014-04-30, 2014-05-01, 2014-05-09, 2014-05-10, 2014-05-12
    Private Sub Panel3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint
        ' Same drawing as Panel1. Panel3 is enabled, so the service-port box is white.
        Dim graphics = Panel3.CreateGraphics()

        If TextBox3.Enabled = True Then
            graphics.FillRectangle(Brushes.White, 0, 0, Panel3.Width, Panel3.Height)
            TextBox3.BackColor = Color.White
        Else
            graphics.FillRectangle(Brushes.WhiteSmoke, 0, 0, Panel3.Width, Panel3.Height)
            TextBox3.BackColor = Color.WhiteSmoke
        End If

        ControlPaint.DrawBorder(graphics, Panel3.ClientRectangle, Color.FromArgb(213, 223, 229), ButtonBorderStyle.Solid)
        graphics.Dispose()
    End Sub

    ' 텍스트박스 컨트롤의 배경 색상이 바뀌도록 합니다.
    ' 날짜 : 2014-04-28, 2014-04-30, 2014-05-01, 2014-05-09, 2014-05-10, 2014-05-12
    Private Sub Panel4_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel4.Paint
        ' Same drawing as Panel1. Panel4 is disabled in the designer, so the URL box is
        ' WhiteSmoke.
        Dim graphics = Panel4.CreateGraphics()

        If TextBox4.Enabled = True Then
            graphics.FillRectangle(Brushes.White, 0, 0, Panel4.Width, Panel4.Height)
            TextBox4.BackColor = Color.White
        Else
            graphics.FillRectangle(Brushes.WhiteSmoke, 0, 0, Panel4.Width, Panel4.Height)
            TextBox4.BackColor = Color.WhiteSmoke
        End If

        ControlPaint.DrawBorder(graphics, Panel4.ClientRectangle, Color.FromArgb(213, 223, 229), ButtonBorderStyle.Solid)
        graphics.Dispose()
    End Sub

    ' 텍스트박스 컨트롤의 배경 색상이 바뀌도록 합니다.
    ' 날짜 : 2014-04-28, 2014-04-30, 2014-05-01, 2014-05-09, 2014-05-10, 2014-05-12
    Private Sub Panel5_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel5.Paint
        ' Same drawing as Panel1. Panel5 is disabled, so the version box is WhiteSmoke.
        Dim graphics = Panel5.CreateGraphics()

        If TextBox5.Enabled = True Then
            graphics.FillRectangle(Brushes.White, 0, 0, Panel5.Width, Panel5.Height)
            TextBox5.BackColor = Color.White
        Else
            graphics.FillRectangle(Brushes.WhiteSmoke, 0, 0, Panel5.Width, Panel5.Height)
            TextBox5.BackColor = Color.WhiteSmoke
        End If

        ControlPaint.DrawBorder(graphics, Panel5.ClientRectangle, Color.FromArgb(213, 223, 229), ButtonBorderStyle.Solid)
        graphics.Dispose()
    End Sub

    ' 텍스트박스 컨트롤의 배경 색상이 바뀌도록 합니다.
    ' 날짜 : 2014-05-22
    Private Sub Panel6_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel6.Paint
        ' Same drawing as Panel1. Panel6 is enabled, so the extension-port box is white.
        Dim graphics = Panel6.CreateGraphics()

        If TextBox6.Enabled = True Then
            graphics.FillRectangle(Brushes.White, 0, 0, Panel6.Width, Panel6.Height)
            TextBox6.BackColor = Color.White
        Else
            graphics.FillRectangle(Brushes.WhiteSmoke, 0, 0, Panel6.Width, Panel6.Height)
            TextBox6.BackColor = Color.WhiteSmoke
        End If

        ControlPaint.DrawBorder(graphics, Panel6.ClientRectangle, Color.FromArgb(213, 223, 229), ButtonBorderStyle.Solid)
        graphics.Dispose()
    End Sub

    ' 텍스트박스 컨트롤의 배경 색상이 바뀌도록 합니다.
    ' 날짜 : 2014-10-10
    Private Sub Panel7_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel7.Paint
        ' Same drawing as Panel1. Panel7 is disabled, so the password box is WhiteSmoke.
        Dim graphics = Panel7.CreateGraphics()

        If TextBox7.Enabled = True Then
            graphics.FillRectangle(Brushes.White, 0, 0, Panel7.Width, Panel7.Height)
            TextBox7.BackColor = Color.White
        Else
            graphics.FillRectangle(Brushes.WhiteSmoke, 0, 0, Panel7.Width, Panel7.Height)
            TextBox7.BackColor = Color.WhiteSmoke
        End If

        ControlPaint.DrawBorder(graphics, Panel7.ClientRectangle, Color.FromArgb(213, 223, 229), ButtonBorderStyle.Solid)
        graphics.Dispose()
    End Sub

    ' 텍스트박스 컨트롤의 배경 색상이 바뀌도록 합니다.
    ' 날짜 : 2014-10-10
    Private Sub Panel8_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel8.Paint
        ' Same drawing as Panel1. Panel8 is disabled, so the ID box is WhiteSmoke.
        Dim graphics = Panel8.CreateGraphics()

        If TextBox8.Enabled = True Then
            graphics.FillRectangle(Brushes.White, 0, 0, Panel8.Width, Panel8.Height)
            TextBox8.BackColor = Color.White
        Else
            graphics.FillRectangle(Brushes.WhiteSmoke, 0, 0, Panel8.Width, Panel8.Height)
            TextBox8.BackColor = Color.WhiteSmoke
        End If

        ControlPaint.DrawBorder(graphics, Panel8.ClientRectangle, Color.FromArgb(213, 223, 229), ButtonBorderStyle.Solid)
        graphics.Dispose()
    End Sub

    ' 끝내기 버튼을 클릭하면 프로그램을 종료합니다.
    Private Sub MainMenu_끝내기_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainMenu_끝내기.Click
        ' Goes through FormClosing, so the user is still asked to confirm.
        Me.Close()
    End Sub

    ' 마우스가 올라왔을 때 처리할 코드입니다.
    Private Sub Ok_Button_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ok_Button.MouseHover
        ' Swaps to the dimmed image while the pointer is over the button. MouseLeave restores the
        ' normal image.
        Ok_Button.Image = Resource_Messenger.메인화면_확인_흐림
    End Sub

    ' 마우스가 벗어났을 때 처리할 코드입니다.
    Private Sub Ok_Button_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ok_Button.MouseLeave
        Ok_Button.Image = Resource_Messenger.메인화면_확인
    End Sub

    ' 확인 링크를 클릭하면 환경설정을 저장합니다.
    ' 날짜 : 2014-09-07
    Private Sub LinkLabel_Ok_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel_Ok.LinkClicked
        ' Forwards its own LinkClicked arguments, which Ok_Button_Click never reads.
        Call Ok_Button_Click(sender, e)
    End Sub

    ' 확인 버튼을 클릭하면 환경설정을 저장합니다.
    Private Sub Ok_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ok_Button.Click
        ' 입력이 완료된 상태인지 확인합니다.
        If Trim(TextBox1.Text) = "" Then
            ' Each check shows a message and returns at the first failure, so nothing is written
            ' to the registry unless every check passes. Only blank-after-Trim input is rejected,
            ' and a port that is not a whole number.
            ShowMessageBox(Me, "코어 메신저 서버 관리자", "데이터베이스 연결 문자열이 없습니다.\n연결 문자열을 입력해 주세요.", "", True)
            Exit Sub
        End If

        If Trim(TextBox2.Text) = "" Then
            ShowMessageBox(Me, "코어 메신저 서버 관리자", "파일 스토리지 폴더가 없습니다.\n폴더를 선택해 주세요.", "", True)
            Exit Sub
        End If

        If Not Integer.TryParse(TextBox3.Text, Nothing) Then
            ShowMessageBox(Me, "코어 메신저 서버 관리자", "메신저 서비스 포트가 없습니다.\n메신저 서비스 포트를 입력해 주세요.", "", True)
            Exit Sub
        End If

        If Not Integer.TryParse(TextBox6.Text, Nothing) Then
            ShowMessageBox(Me, "코어 메신저 서버 관리자", "확장 서비스 포트가 없습니다.\n확장 서비스 포트를 입력해 주세요.", "", True)
            Exit Sub
        End If

        ' The URL and version must be filled together or left empty together. With URL "x" and a
        ' blank version, this test passes and the next one stops the save. With both blank, both
        ' tests pass and empty values are saved.
        If Trim(TextBox4.Text) = "" And Trim(TextBox5.Text) <> "" Then
            ShowMessageBox(Me, "코어 메신저 서버 관리자", "메신저 업데이트 URL이 없습니다.\n업데이트 URL을 입력해 주세요.", "", True)
            Exit Sub
        End If

        If Trim(TextBox4.Text) <> "" And Trim(TextBox5.Text) = "" Then
            ShowMessageBox(Me, "코어 메신저 서버 관리자", "메신저 업데이트 버전이 없습니다.\n업데이트 버전을 입력해 주세요.", "", True)
            Exit Sub
        End If

        ' The ID and password follow the same both-or-neither rule as the URL and version.
        If Trim(TextBox8.Text) = "" And Trim(TextBox7.Text) <> "" Then
            ShowMessageBox(Me, "코어 메신저 서버 관리자", "관리자 아이디가 없습니다.\n관리자 아이디를 입력해 주세요.", "", True)
            Exit Sub
        End If

        If Trim(TextBox8.Text) <> "" And Trim(TextBox7.Text) = "" Then
            ShowMessageBox(Me, "코어 메신저 서버 관리자", "관리자 비밀번호가 없습니다.\n관리자 비밀번호를 입력해 주세요.", "", True)
            Exit Sub
        End If

        ' 환경설정 변경사항을 레지스트리에 적용합니다.
        WriteRegKey(ServerKey, "ConnectionString", Trim(TextBox1.Text))
        WriteRegKey(ServerKey, "FileStorage", Trim(TextBox2.Text))
        ' The port checks above let only whole numbers through, so Val reads the whole text. The
        ' text fields are written trimmed.
        WriteRegKey(ServerKey, "ServicePort", Val(TextBox3.Text))
        WriteRegKey(ServerKey, "ExtendPort", Val(TextBox6.Text))
        WriteRegKey(ServerKey, "MessengerURL", Trim(TextBox4.Text))
        WriteRegKey(ServerKey, "MessengerVersion", Trim(TextBox5.Text))
        WriteRegKey(ServerKey, "ManagerID", Trim(TextBox8.Text))
        ' Only the password goes through EncryptData. The other seven values are written as the
        ' administrator typed them.
        WriteRegKey(ServerKey, "ManagerPassword", EncryptData(Trim(TextBox7.Text)))

        ' This message is shown only after all eight WriteRegKey calls have returned.
        ShowMessageBox(Me, "코어 메신저 서버 관리자", "서버 설정 항목을 저장했습니다.", "", True)
    End Sub

    ' 폴더선택창을 보여줍니다.
    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        ' TextBox2 is ReadOnly, so this dialog is the only way the storage folder changes in this
        ' form.
        With FolderBrowserDialog1
            .Description = "파일 스토리지 폴더를 선택해 주세요." & vbNewLine & "폴더가 없으면 [새 폴더 만들기]를 클릭하세요."
            .SelectedPath = Trim(TextBox2.Text)
            ' The dialog's result is ignored. On Cancel, SelectedPath keeps the value set just
            ' above, so the trimmed previous text is written back.
            .ShowDialog()
            TextBox2.Text = .SelectedPath
        End With
    End Sub

    ' 코어 메신저 서버 서비스를 시작합니다.
    Private Sub MainMenu_서비스시작_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainMenu_서비스시작.Click
        ' The Status read is inside the Try, so a service name that does not exist ends in the
        ' error message instead of crashing the form.
        Dim myController As New System.ServiceProcess.ServiceController("Core Messenger Server")
        Try
            ' Nothing is sent unless the service is Stopped. In any other state, the handler only
            ' refreshes the display.
            If myController.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                ' 서비스를 비동기적으로 시작합니다.
                myController.Start()
                ' 서비스 시작 중 메시지를 표시합니다.
                Label_Status.Text = "서비스 시작 중입니다."
                ' DoEvents lets the status label repaint before WaitForStatus blocks the UI thread
                ' for up to 30 seconds.
                Application.DoEvents()
                ' 시작 명령이 내려진 후 30초 동안 서비스 상태값이 Running으로 변경되길 기다립니다.
                ' Running 상태값을 얻으면 제어권을 반환합니다.
                ' Running 상태값을 얻지 못하고 30초 경과한 후 제어권을 반환합니다.
                myController.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, New TimeSpan(0, 0, 30))
            End If
        Catch ex As Exception
            ' This message also appears when the 30 seconds run out, because WaitForStatus throws
            ' System.ServiceProcess.TimeoutException in that case.
            ShowMessageBox(Me, "코어 메신저 서버 관리자", "서비스 시작중 오류가 발생했습니다.\n서비스를 시작할 수 없습니다.", "", True)
        End Try

        ' The controller is disposed and the display refreshed even after a failure, so the menu
        ' items follow the service's real state.
        myController.Dispose()
        DisplayServiceStatus()
    End Sub

    ' 코어 메신저 서버 서비스를 중지합니다.
    Private Sub MainMenu_서비스중지_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainMenu_서비스중지.Click
        ' Same flow as starting, but for the Running-to-Stopped change.
        Dim myController As New System.ServiceProcess.ServiceController("Core Messenger Server")
        Try
            If myController.Status = ServiceProcess.ServiceControllerStatus.Running Then
                ' 서비스를 비동기적으로 중지합니다.
                myController.Stop()
                ' 서비스 중지 중 메시지를 표시합니다.
                Label_Status.Text = "서비스 중지 중입니다."
                ' DoEvents lets the label repaint before the blocking wait.
                Application.DoEvents()
                ' 중지 명령이 내려진 후 30초 동안 서비스 상태값이 Stopped로 변경되길 기다립니다.
                ' Stopped 상태값을 얻으면 제어권을 반환합니다.
                ' Stopped 상태값을 얻지 못하고 30초 경과한 후 제어권을 반환합니다.
                myController.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, New TimeSpan(0, 0, 30))
            End If
        Catch ex As Exception
            ' This message is also reached when WaitForStatus times out.
            ShowMessageBox(Me, "코어 메신저 서버 관리자", "서비스 중지중 오류가 발생했습니다.\n서비스를 중지할 수 없습니다.", "", True)
        End Try

        myController.Dispose()
        ' DisplayServiceStatus runs after the Try, so the label and menus are refreshed whether
        ' the stop succeeded or failed.
        DisplayServiceStatus()
    End Sub

    ' 코어 메신저 서버 서비스 상태를 확인하고 표시합니다.
    Private Sub DisplayServiceStatus()
        ' This matches on DisplayName across all installed services, while the start and stop
        ' handlers open the service by that same string. If no service matches, the menu items and
        ' label keep their current values, which are both items disabled at load.
        For Each service In ServiceProcess.ServiceController.GetServices()
            If service.DisplayName = "Core Messenger Server" Then
                ' In the pending states and any others, the menu items keep their previous Enabled
                ' values, so a second start or stop cannot be chosen while one is in progress.
                Select Case service.Status

                    Case ServiceControllerStatus.Running
                        MainMenu_서비스시작.Enabled = False
                        MainMenu_서비스중지.Enabled = True
                        Label_Status.Text = "서비스가 시작 되었습니다."

                    Case ServiceControllerStatus.Stopped
                        MainMenu_서비스시작.Enabled = True
                        MainMenu_서비스중지.Enabled = False
                        Label_Status.Text = "서비스가 중지 되었습니다."

                    Case ServiceControllerStatus.StartPending
                        Label_Status.Text = "서비스 시작 중입니다."

                    Case ServiceControllerStatus.StopPending
                        Label_Status.Text = "서비스 중지 중입니다."
                End Select
                ' Stops at the first matching service.
                Exit For
            End If
        Next
    End Sub
End Class

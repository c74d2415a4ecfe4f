' Tests the server manager window by calling its private event handlers through reflection. The
' Form_Main under test loads the settings written by running the server executable with -install.
' xUnit builds a new instance for each test, so the constructor wipes the settings key and
' reinstalls before every test, and Dispose closes any message boxes left open. A modal dialog
' blocks the handler that opens it, so WhenShown must be armed before that handler is called; its
' timer then answers the dialog from inside the modal loop. LastMessage and ReadSetting read back
' what a handler showed or saved.
Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' Drives Form_Main through its own handlers, with the settings that the server's "-install"
''' writes and the server registered with the service stand-in.
''' </summary>
Public Class ManagerTests
    Implements IDisposable

    ''' <summary>
    ''' Resolved from the test binary folder, three levels up, into the server project's build
    ''' output; it must be updated if either output folder moves.
    ''' </summary>
    Private Shared ReadOnly ServerExe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../src/Server/bin/Core Messenger Server.exe"))
    Private ReadOnly Manager As Form_Main

    Public Sub New()
        ' Deleting the key first means every test starts from install defaults, not from values
        ' saved by an earlier test.
        DeleteRegKey(ServerKey)
        ' WaitForExit makes the install finish before Form_Main reads the settings, and the
        ' opening state checked in M1 depends on that.
        Process.Start(New ProcessStartInfo("mono", """" & ServerExe & """ -install") With {.UseShellExecute = False}).WaitForExit()
        Manager = New Form_Main
        ' Shown so that Visible and the closing question in M5 behave as they would for a real
        ' window.
        Manager.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToArray takes a snapshot because closing a form removes it from OpenForms while the list
        ' is being enumerated.
        For Each Shown As Form In Application.OpenForms.OfType(Of Form_MessageBox).ToArray()
            Shown.Close()
        Next
        ' The window is hidden, not closed, so its closing handler and question box are not
        ' triggered here.
        Manager.Hide()
    End Sub

    Private Sub Handle(ByVal Name As String)
        ' Handlers are private instance methods taking (sender, e). A misspelled name makes
        ' GetMethod return Nothing, so the call throws NullReferenceException. An exception inside
        ' the handler arrives wrapped in TargetInvocationException.
        GetType(Form_Main).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Manager, {Manager, EventArgs.Empty})
    End Sub

    ' Answers the next box or dialog of type T once it shows, from inside its modal loop.
    Private Shared Sub WhenShown(Of T As Form)(ByVal Answer As Action(Of T))
        ' A Windows Forms timer ticks on the UI thread, so it keeps firing while ShowDialog runs
        ' its own message loop.
        Dim Watch As New Timer With {.Interval = 100}
        AddHandler Watch.Tick, Sub()
                                   ' Only modal forms count, and LastOrDefault takes the newest,
                                   ' so a message box left open by an earlier step is not picked.
                                   Dim Shown As T = Application.OpenForms.OfType(Of T).LastOrDefault(Function(Open) Open.Modal)
                                   If Shown Is Nothing Then Return
                                   ' Stopped before answering so the callback runs once; if no
                                   ' matching form ever appears, the timer keeps ticking.
                                   Watch.Stop()
                                   Answer(Shown)
                               End Sub
        Watch.Start()
    End Sub

    Private Shared Function LastMessage() As String
        Dim Shown As Form_MessageBox = Application.OpenForms.OfType(Of Form_MessageBox).LastOrDefault()
        ' The two labels are joined by "|", so a box with an empty second line compares equal to
        ' "text|", as in M2.
        Return If(Shown Is Nothing, Nothing, Shown.Description_Label1.Text & "|" & Shown.Description_Label2.Text)
    End Function

    Private Shared Function ReadSetting(ByVal Name As String) As Object
        ' Throws NullReferenceException if the key is missing, which the constructor's install
        ' prevents.
        Return Registry.LocalMachine.OpenSubKey(ServerKey).GetValue(Name)
    End Function

    Private Sub FillForm()
        ' Every value differs from the install defaults so a save shows in the registry; the
        ' password holds a space to check that it is kept as typed.
        Manager.TextBox1.Text = "server=localhost;database=coremessenger;uid=messenger;pwd=messenger"
        Manager.TextBox2.Text = "/tmp/storage"
        Manager.TextBox3.Text = "38200"
        Manager.TextBox6.Text = "38201"
        Manager.TextBox4.Text = "http://localhost/update"
        Manager.TextBox5.Text = "2.2"
        Manager.TextBox8.Text = "admin"
        Manager.TextBox7.Text = "pass word"
    End Sub

    ' M1
    <Fact>
    Public Sub OpensWithStoredSettingsAndServiceState()
        Assert.Equal("server=;database=;uid=;pwd=", Manager.TextBox1.Text)
        Assert.EndsWith(".\Core Messenger Server Storage", Manager.TextBox2.Text)
        Assert.Equal("38000", Manager.TextBox3.Text)
        Assert.Equal("38001", Manager.TextBox6.Text)
        Assert.Equal("", Manager.TextBox7.Text)
        Assert.Equal("서비스가 중지 되었습니다.", Manager.Label_Status.Text)
        Assert.True(Manager.MainMenu_서비스시작.Enabled)
        Assert.False(Manager.MainMenu_서비스중지.Enabled)
    End Sub

    ' M2
    <Fact>
    Public Sub SaveWritesTheEightValuesWithThePasswordEncrypted()
        FillForm()
        Handle("Ok_Button_Click")

        Assert.Equal("서버 설정 항목을 저장했습니다.|", LastMessage())
        Assert.Equal("server=localhost;database=coremessenger;uid=messenger;pwd=messenger", ReadSetting("ConnectionString"))
        Assert.Equal("/tmp/storage", ReadSetting("FileStorage"))
        Assert.Equal(38200, CInt(ReadSetting("ServicePort")))
        Assert.Equal(38201, CInt(ReadSetting("ExtendPort")))
        Assert.Equal("http://localhost/update", ReadSetting("MessengerURL"))
        Assert.Equal("2.2", ReadSetting("MessengerVersion"))
        Assert.Equal("admin", ReadSetting("ManagerID"))
        ' The stored password must differ from the typed one. Reloading through Initialize is
        ' expected to give the plain text back, so it was saved in a reversible form.
        Assert.NotEqual("pass word", ReadSetting("ManagerPassword"))
        Initialize()
        Assert.Equal("pass word", ServerInfo.ManagerPassword)
    End Sub

    <Fact>
    Public Sub SaveStopsAtEachMissingFieldOrHalfFilledPairAndWritesNothing()
        ' TextBox1 gets a single space, so a whitespace-only value must count as missing too.
        Dim Cases As New List(Of Tuple(Of Action, String)) From {
            Tuple.Create(Of Action, String)(Sub() Manager.TextBox1.Text = " ", "데이터베이스 연결 문자열이 없습니다.|연결 문자열을 입력해 주세요."),
            Tuple.Create(Of Action, String)(Sub() Manager.TextBox2.Text = "", "파일 스토리지 폴더가 없습니다.|폴더를 선택해 주세요."),
            Tuple.Create(Of Action, String)(Sub() Manager.TextBox3.Text = "", "메신저 서비스 포트가 없습니다.|메신저 서비스 포트를 입력해 주세요."),
            Tuple.Create(Of Action, String)(Sub() Manager.TextBox6.Text = "", "확장 서비스 포트가 없습니다.|확장 서비스 포트를 입력해 주세요."),
            Tuple.Create(Of Action, String)(Sub() Manager.TextBox4.Text = "", "메신저 업데이트 URL이 없습니다.|업데이트 URL을 입력해 주세요."),
            Tuple.Create(Of Action, String)(Sub() Manager.TextBox5.Text = "", "메신저 업데이트 버전이 없습니다.|업데이트 버전을 입력해 주세요."),
            Tuple.Create(Of Action, String)(Sub() Manager.TextBox8.Text = "", "관리자 아이디가 없습니다.|관리자 아이디를 입력해 주세요."),
            Tuple.Create(Of Action, String)(Sub() Manager.TextBox7.Text = "", "관리자 비밀번호가 없습니다.|관리자 비밀번호를 입력해 주세요.")}

        For Each TestCase In Cases
            ' Refilled on each pass so that only the one field blanked by the current case is
            ' empty.
            FillForm()
            TestCase.Item1.Invoke()
            Handle("Ok_Button_Click")
            Assert.Equal(TestCase.Item2, LastMessage())
            ' The connection string still holds the install default, which shows that nothing was
            ' saved even though the other seven fields were filled.
            Assert.Equal("server=;database=;uid=;pwd=", ReadSetting("ConnectionString"))
        Next
    End Sub

    ' M3
    <Fact>
    Public Sub SearchButtonFillsTheStorageFieldFromTheFolderDialog()
        ' A new folder with a unique name, so the expected path cannot come from an earlier run.
        Dim Chosen As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "manager-storage-" & Guid.NewGuid().ToString("N"))).FullName
        ' Armed before the handler because the folder dialog blocks. The test relies on the dialog
        ' showing as a modal Form with an accept button, and sets SelectedPath on the dialog
        ' component before accepting.
        WhenShown(Of Form)(Sub(Dialog)
                               Manager.FolderBrowserDialog1.SelectedPath = Chosen
                               Dialog.AcceptButton.PerformClick()
                           End Sub)

        Handle("SearchButton_Click")

        Assert.Equal(Chosen, Manager.TextBox2.Text)
    End Sub

    ' M4
    <Fact>
    Public Sub ControlMenuStartsAndStopsTheInstalledService()
        ' Port 38120 keeps the started service off the 38100 and 38110 that the server tests
        ' listen on; Flush makes the value readable by the service process.
        WriteRegKey(ServerKey, "ServicePort", 38120)
        Registry.LocalMachine.OpenSubKey(ServerKey).Flush()

        Handle("MainMenu_서비스시작_Click")
        Assert.Equal("서비스가 시작 되었습니다.", Manager.Label_Status.Text)
        Assert.False(Manager.MainMenu_서비스시작.Enabled)
        Assert.True(Manager.MainMenu_서비스중지.Enabled)

        Handle("MainMenu_서비스중지_Click")
        Assert.Equal("서비스가 중지 되었습니다.", Manager.Label_Status.Text)
        Assert.True(Manager.MainMenu_서비스시작.Enabled)
    End Sub

    ' M5
    <Fact>
    Public Sub ClosingAsksFirstAndCancellingKeepsTheWindowOpen()
        Dim Asked As String = Nothing
        ' Closing the question box without choosing anything is taken as a cancel.
        WhenShown(Of Form_QuetionBox)(Sub(Box)
                                          Asked = Box.Description_Label1.Text
                                          Box.Close()
                                      End Sub)

        ' Close runs the closing handler, which shows the modal question; WhenShown answers it, so
        ' Close returns.
        Manager.Close()

        Assert.Equal("프로그램을 종료합니다.", Asked)
        Assert.False(Manager.IsDisposed)
        Assert.True(Manager.Visible)
    End Sub
End Class

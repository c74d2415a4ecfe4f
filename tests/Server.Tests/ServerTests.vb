' Exercises the server end to end. Installation and the service are tested by running the server
' executable as a separate process; the protocol is tested through MessengerClient connections to
' the server that ServerFixture runs in this process. xUnit builds a new instance for each test,
' so the constructor reseeds the database before every test. Tests log in with Crypt1, then
' encrypt each request with the Crypt object matched to its code. Receive must be given that same
' object, because the Crypt test expects any other object to decrypt to empty text.
Imports System.IO
Imports System.ServiceProcess
Imports Microsoft.Win32

<Collection("Server")>
Public Class ServerTests
    Public Sub New()
        ServerFixture.ResetDatabase()
    End Sub

    Private Shared Function RunServer(ByVal Arguments As String) As Process
        ' The executable path is quoted because it contains spaces; the caller decides whether to
        ' wait for the process.
        Dim Info As New ProcessStartInfo("mono", """" & ServerFixture.ServerExe & """ " & Arguments) With {.UseShellExecute = False}
        Return Process.Start(Info)
    End Function

    Private Shared Function ReadSetting(ByVal Name As String) As Object
        Dim Key As RegistryKey = Registry.LocalMachine.OpenSubKey(ServerKey)
        ' A missing key gives Nothing instead of throwing, which S2 relies on after uninstalling.
        Return If(Key Is Nothing, Nothing, Key.GetValue(Name))
    End Function

    Private Shared Function IsServiceRegistered() As Boolean
        ' Matched by display name across all services on the machine.
        Return ServiceController.GetServices().Any(Function(Service) Service.DisplayName = "Core Messenger Server")
    End Function

    ' S1
    <Fact>
    Public Sub InstallWritesDefaultSettingsAndRegistersService()
        ' Deleting first proves the checked values come from this install, not from the fixture's
        ' WriteSettings.
        DeleteRegKey(ServerKey)
        RunServer("-install").WaitForExit()

        Assert.Equal(38000, ReadSetting("ServicePort"))
        Assert.Equal("server=;database=;uid=;pwd=", ReadSetting("ConnectionString"))
        Assert.EndsWith(".\Core Messenger Server Storage", CStr(ReadSetting("FileStorage")))
        Assert.True(IsServiceRegistered())
    End Sub

    ' S2
    <Fact>
    Public Sub UninstallRemovesSettingsAndService()
        RunServer("-install").WaitForExit()
        ' The key is removed before uninstalling, so the uninstall must cope with settings that
        ' are already gone and still unregister the service.
        DeleteRegKey(ServerKey)
        RunServer("-uninstall").WaitForExit()

        Assert.Null(ReadSetting("ServicePort"))
        Assert.False(IsServiceRegistered())
    End Sub

    ' S3
    <Fact>
    Public Sub ServiceStartsLoggedOutListensAndStopsOnSigterm()
        Dim Storage As String = Path.Combine(Path.GetTempPath(), "messenger-service-" & Guid.NewGuid().ToString("N"))
        ' Every member is marked logged in, so the check below can show that starting the service
        ' sets them all back to 0.
        ServerFixture.Execute("Update TB_Member Set UserState = '1'")
        RunServer("-install").WaitForExit()
        ' Written after -install, so the service uses port 38110 and a new storage folder instead
        ' of the install defaults, away from the fixture's server on 38100.
        ServerFixture.WriteSettings(ServerFixture.TestPort + 10, Storage)

        Dim Controller As New ServiceController("Core Messenger Server")
        Controller.Start()
        ' WaitForStatus throws if the state is not reached within 30 seconds, which fails the
        ' test.
        Controller.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(30))

        Assert.True(Directory.Exists(Storage))
        ' The maximum over all rows is "0" only if every member was reset.
        Assert.Equal("0", ServerFixture.QueryValue("Select Max(UserState) From TB_Member"))
        Using Client As New MessengerClient(ServerFixture.TestPort + 10)
            Assert.Equal("1", Client.Login("alice", "a1")(0))
        End Using

        Controller.Stop()
        Controller.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(30))
        ' With the service stopped, nothing listens on 38110, so the TcpClient constructor throws
        ' before Dispose is reached.
        Assert.Throws(Of Net.Sockets.SocketException)(Sub() Call New MessengerClient(ServerFixture.TestPort + 10).Dispose())
    End Sub

    ' S4
    <Fact>
    Public Sub LoginAnswersWithProfileGroupsMembersAndPushesPresence()
        Using Bob As New MessengerClient, Alice As New MessengerClient
            ' Bob logs in first so that he is online to receive Alice's presence push.
            Bob.Login("bob", "b1")
            ' The ID is sent in upper case, yet the second answer field is "alice", so the ID is
            ' matched ignoring case and returned as stored.
            Dim Answer() As String = Alice.Login("ALICE", "a1")

            Assert.Equal({"1", "alice", "Alice", "Staff"}, Answer.Take(4))
            Assert.Contains("2.1", Answer)
            Assert.Contains("http://localhost/update", Answer)
            ' The extended port 38101 and alice's group 10, joined by Chr(3).
            Assert.Contains("38101" & Chr(3) & "10", Answer)
            Assert.Equal("1", ServerFixture.QueryValue("Select UserState From TB_Member Where LoginID = 'alice'"))
            ' Bob gets alice's ID, state 1, and the address and port she sent at login.
            Assert.Equal("alice" & Chr(2) & "1" & Chr(2) & "127.0.0.1" & Chr(2) & "40000", Bob.Receive("AE", Crypt1)(1))
        End Using
    End Sub

    <Fact>
    Public Sub LoginRefusesUnknownIdWrongPasswordAndDisabledAccount()
        Using Client As New MessengerClient
            ' The refused ID is echoed after the result, and the same connection can try again
            ' after each refusal.
            Assert.Equal({"0", "nobody"}, Client.Login("nobody", "x"))
            Assert.Equal({"2", "alice"}, Client.Login("alice", "wrong"))
            Assert.Equal({"3", "carol"}, Client.Login("carol", "c1"))

            ' Still not logged in: a data request is dropped unanswered.
            Client.Send("AA", "", Crypt2)
            Assert.Null(Client.Receive("AA", Crypt2, 1000))
        End Using
    End Sub

    <Fact>
    Public Sub SecondLoginOfOneIdTellsTheFirstConnection()
        Using First As New MessengerClient, Second As New MessengerClient
            First.Login("alice", "a1")
            Assert.Equal("1", Second.Login("alice", "a1")(0))

            ' The first connection is told by an AR packet, and its requests then go unanswered.
            Assert.NotNull(First.Receive("AR", Crypt1))
            First.Send("AA", "", Crypt2)
            Assert.Null(First.Receive("AA", Crypt2, 1000))
        End Using
    End Sub

    ' S5
    <Fact>
    Public Sub LogoutAndDisconnectTellTheOthers()
        Using Bob As New MessengerClient
            Bob.Login("bob", "b1")
            Using Alice As New MessengerClient
                Alice.Login("alice", "a1")
                ' Discards alice's login notice, so the next AE read is the one sent when she goes
                ' offline.
                Bob.Receive("AE", Crypt1)
            End Using
            ' Leaving the Using closed Alice's socket without a logout packet, and Bob still gets
            ' state 0.
            Assert.Equal("alice" & Chr(2) & "0", Bob.Receive("AE", Crypt1)(1))

            Using Alice As New MessengerClient
                Alice.Login("alice", "a1")
                Bob.Receive("AE", Crypt1)
                ' An explicit AC logout gives Bob the same notice and resets UserState in the
                ' database.
                Alice.Send("AC", "", Crypt1)
                Assert.Equal("alice" & Chr(2) & "0", Bob.Receive("AE", Crypt1)(1))
            End Using
            Assert.Equal("0", ServerFixture.QueryValue("Select UserState From TB_Member Where LoginID = 'alice'"))
        End Using
    End Sub

    ' S6
    <Fact>
    Public Sub StateAndNickNameChangesArePushed()
        Using Bob As New MessengerClient, Alice As New MessengerClient
            Bob.Login("bob", "b1")
            Alice.Login("alice", "a1")
            ' The login notice is read with Crypt1, the object it was sent with; the pushes after
            ' it come under Crypt2 and must be read with that.
            Bob.Receive("AE", Crypt1)

            ' State 2 is pushed together with the address and port kept from login.
            Alice.Send("AE", "2", Crypt2)
            Assert.Equal({"1", "alice" & Chr(2) & "2" & Chr(2) & "127.0.0.1" & Chr(2) & "40000"}, Bob.Receive("AE", Crypt2))
            Alice.Send("AD", "Busy bee", Crypt2)
            Assert.Equal({"1", "alice" & Chr(2) & "Busy bee"}, Bob.Receive("AD", Crypt2))

            Assert.Equal("2", ServerFixture.QueryValue("Select UserState From TB_Member Where LoginID = 'alice'"))
            Assert.Equal("Busy bee", ServerFixture.QueryValue("Select UserNickName From TB_Member Where LoginID = 'alice'"))
        End Using
    End Sub

    ' S7
    <Fact>
    Public Sub UserListProfileImagePasswordLinksAndUnreadCount()
        Using Alice As New MessengerClient
            Alice.Login("alice", "a1")

            Alice.Send("AG", "", Crypt2)
            ' The answer holds sections split by Chr(3): company groups first, then members.
            Dim Lists() As String = Split(Alice.Receive("AG", Crypt2)(1), Chr(3))
            Assert.StartsWith("10" & Chr(2) & "Sales", Lists(0))
            Assert.Contains("bob" & Chr(2) & "Bob", Lists(1))

            ' Stores a profile image, which the profile answer for alice then carries as field 7,
            ' counting from 0.
            Alice.Send("BL", "photo-data", Crypt2)
            Assert.Equal("1", Alice.Receive("BL", Crypt2)(0))
            Alice.Send("AP", "alice", Crypt2)
            Assert.Equal("photo-data", Split(Alice.Receive("AP", Crypt2)(1), Chr(2))(7))

            ' The old and new passwords are split by Chr(3). A wrong old password gives 2 and
            ' leaves the password unchanged; the right one gives 1 and updates the row.
            Alice.Send("BM", "wrong" & Chr(3) & "new", Crypt2)
            Assert.Equal("2", Alice.Receive("BM", Crypt2)(0))
            Alice.Send("BM", "a1" & Chr(3) & "new", Crypt2)
            Assert.Equal("1", Alice.Receive("BM", Crypt2)(0))
            Assert.Equal("new", ServerFixture.QueryValue("Select UserPassword From TB_Member Where LoginID = 'alice'"))

            ' Adds a link as name and URL, each followed by Chr(3). The answer lists every link as
            ' type, name and URL: the shared type-0 link first, then alice's own link as type 1.
            Alice.Send("BN", "Wiki" & Chr(3) & "http://localhost/wiki" & Chr(3), Crypt2)
            Assert.Equal({"1", "0" & Chr(3) & "Home" & Chr(3) & "http://localhost/" & Chr(3) & "1" & Chr(3) & "Wiki" & Chr(3) & "http://localhost/wiki" & Chr(3)}, Alice.Receive("BN", Crypt2))

            ' An unread memo inserted directly makes the unread count answered to AA equal 1.
            ServerFixture.Execute("Insert Into TB_GetMemoBox (MemoID, DestinationID, SenderID, ReadFlag) Values ('m9', 'alice', 'bob', '0')")
            Alice.Send("AA", "", Crypt2)
            Assert.Equal({"1", "1"}, Alice.Receive("AA", Crypt2))
        End Using
    End Sub

    ' S8
    <Fact>
    Public Sub PrivateGroupsAreCreatedRenamedAndDeleted()
        Using Alice As New MessengerClient
            Alice.Login("alice", "a1")

            Alice.Send("CA", "Team", Crypt2)
            ' The answer is the new group ID and name split by Chr(2); creating the same name
            ' again gives 2.
            Dim Created() As String = Split(Alice.Receive("CA", Crypt2)(1), Chr(2))
            Assert.Equal("Team", Created(1))
            Alice.Send("CA", "Team", Crypt2)
            Assert.Equal("2", Alice.Receive("CA", Crypt2)(0))

            ' A rename takes the group ID, the old name and the new name.
            Alice.Send("CB", Created(0) & Chr(2) & "Team" & Chr(2) & "Crew", Crypt2)
            Assert.Equal("1", Alice.Receive("CB", Crypt2)(0))
            Assert.Equal("Crew", ServerFixture.QueryValue("Select GroupName From TB_PrivateGroup Where GroupID = " & CInt(Created(0))))

            ' With a friend in the group, a delete answers 2; once the friend row is gone, the
            ' delete answers 1 and the table is empty.
            ServerFixture.Execute("Insert Into TB_PrivateFriend (LoginID, GroupID, FriendID) Values ('alice', " & CInt(Created(0)) & ", 'bob')")
            Alice.Send("CC", Created(0), Crypt2)
            Assert.Equal("2", Alice.Receive("CC", Crypt2)(0))
            ServerFixture.Execute("Delete From TB_PrivateFriend")
            Alice.Send("CC", Created(0), Crypt2)
            Assert.Equal("1", Alice.Receive("CC", Crypt2)(0))
            Assert.Null(ServerFixture.QueryValue("Select GroupID From TB_PrivateGroup"))
        End Using
    End Sub

    ' S9
    <Fact>
    Public Sub PrivateFriendsAreAddedMovedAndRemoved()
        Using Alice As New MessengerClient
            Alice.Login("alice", "a1")

            Alice.Send("DA", "5" & Chr(2) & "bob", Crypt2)
            ' The answer echoes group and friend; adding the same pair again gives 2.
            Assert.Equal({"1", "5" & Chr(2) & "bob"}, Alice.Receive("DA", Crypt2))
            Alice.Send("DA", "5" & Chr(2) & "bob", Crypt2)
            Assert.Equal("2", Alice.Receive("DA", Crypt2)(0))

            ' A move takes the old group, the friend and the new group; the row's GroupID becomes
            ' 6.
            Alice.Send("DC", "5" & Chr(2) & "bob" & Chr(2) & "6", Crypt2)
            Assert.Equal("1", Alice.Receive("DC", Crypt2)(0))
            Assert.Equal("6", ServerFixture.QueryValue("Select GroupID From TB_PrivateFriend Where FriendID = 'bob'"))

            ' A removal names the group that the friend is in now.
            Alice.Send("DB", "6" & Chr(2) & "bob", Crypt2)
            Assert.Equal("1", Alice.Receive("DB", Crypt2)(0))
            Assert.Null(ServerFixture.QueryValue("Select ID From TB_PrivateFriend"))
        End Using
    End Sub

    ' S10
    <Fact>
    Public Sub ChatMessagesTypingLeavingAndFileWorkAreRelayed()
        Using Bob As New MessengerClient, Alice As New MessengerClient
            Bob.Login("bob", "b1")
            Alice.Login("alice", "a1")

            ' Fields are room, sender, members split by Chr(3), then text; the Korean words check
            ' that non-ASCII text survives UTF-8 encoding and encryption unchanged.
            Dim Message As String = "room1" & Chr(2) & "alice" & Chr(2) & "alice" & Chr(3) & "bob" & Chr(2) & "Hello 안녕"
            Alice.Send("AQ", Message, Crypt3)
            Assert.Equal({"1", Message}, Bob.Receive("AQ", Crypt3))
            Alice.Send("BF", "room1" & Chr(2) & "typing" & Chr(2) & "bob", Crypt3)
            ' Typing is relayed with the sender put ahead of the room and the text.
            Assert.Equal({"1", "alice" & Chr(2) & "room1" & Chr(2) & "typing"}, Bob.Receive("BF", Crypt3))
            Alice.Send("BE", "room1" & Chr(2) & "bob", Crypt3)
            Assert.Equal({"1", "alice" & Chr(2) & "room1"}, Bob.Receive("BE", Crypt3))
            Alice.Send("RA", "room1" & Chr(2) & "file.txt" & Chr(2) & "bob", Crypt3)
            Assert.Equal("1", Bob.Receive("RA", Crypt3)(0))

            ' The sender gets no copy of its own message.
            Assert.Null(Alice.Receive("AQ", Crypt3, 500))
        End Using
    End Sub

    ' S11
    <Fact>
    Public Sub MemosAreSentListedReadAndDeleted()
        Using Bob As New MessengerClient, Alice As New MessengerClient
            Bob.Login("bob", "b1")
            Alice.Login("alice", "a1")

            ' Memo fields are ID, sender, recipients each ended by Chr(3), font, body, an empty
            ' field, title and a flag; the sender gets an AZ confirmation and bob gets an AS push.
            Alice.Send("AS", Join({"m1", "alice", "bob" & Chr(3), "font", "Memo body", "", "Title", "0"}, Chr(2)), Crypt2)
            Assert.Equal("1", Alice.Receive("AZ", Crypt2)(0))
            Assert.StartsWith("m1" & Chr(2) & "alice" & Chr(2) & "bob", Bob.Receive("AS", Crypt2)(1))

            Bob.Send("AW", "", Crypt2)
            ' The list comes as several AW packets: one with result 0, then an entry for m1, then
            ' one with result 4.
            Assert.Equal("0", Bob.Receive("AW", Crypt2)(0))
            Assert.StartsWith("m1" & Chr(2) & "alice", Bob.Receive("AW", Crypt2)(1))
            Assert.Equal("4", Bob.Receive("AW", Crypt2)(0))

            Bob.Send("AN", "m1", Crypt2)
            Assert.Equal({"1", "m1" & Chr(2) & "Memo body"}, Bob.Receive("AN", Crypt2))
            ' Marking the memo read pushes an AA packet carrying the new unread count, 0.
            Bob.Send("AK", "m1", Crypt2)
            Assert.Equal({"1", "0"}, Bob.Receive("AA", Crypt2))

            Alice.Send("AX", "", Crypt2)
            ' Discards the first AX packet, which comes ahead of the entries, before reading m1.
            Alice.Receive("AX", Crypt2)
            Assert.StartsWith("m1" & Chr(2) & "bob", Alice.Receive("AX", Crypt2)(1))
            Alice.Send("AO", "m1", Crypt2)
            Assert.Equal({"1", "m1" & Chr(2) & "Memo body"}, Alice.Receive("AO", Crypt2))

            ' A forward carries the same fields minus the final flag and reaches alice as an
            ' ordinary AS memo.
            Bob.Send("AT", Join({"m2", "bob", "alice" & Chr(3), "font", "Forwarded", "", "Fw"}, Chr(2)), Crypt2)
            Assert.Equal("1", Bob.Receive("AZ", Crypt2)(0))
            Assert.StartsWith("m2" & Chr(2) & "bob", Alice.Receive("AS", Crypt2)(1))
            ' A memo's sender is the user who sends it, whatever its sender field says.
            Bob.Send("AS", Join({"m3", "alice", "alice" & Chr(3), "font", "Reply", "", "Re", "0"}, Chr(2)), Crypt2)
            Assert.StartsWith("m3" & Chr(2) & "bob", Alice.Receive("AS", Crypt2)(1))

            Bob.Send("AI", "m1", Crypt2)
            Assert.Equal("1", Bob.Receive("AI", Crypt2)(0))
            ' Only its sender takes a memo out of the sent box.
            Bob.Send("AJ", "m1" & Chr(2) & "bob", Crypt2)
            Assert.Equal("1", Bob.Receive("AJ", Crypt2)(0))
            ' Bob did not send m1, so its sent-box row stays.
            Assert.Equal("m1", ServerFixture.QueryValue("Select MemoID From TB_SendMemoBox Where MemoID = 'm1'"))
            ' Alice sent m1, so her request removes it; afterwards neither box holds m1.
            Alice.Send("AJ", "m1" & Chr(2) & "bob", Crypt2)
            Assert.Equal("1", Alice.Receive("AJ", Crypt2)(0))
            Assert.Null(ServerFixture.QueryValue("Select MemoID From TB_GetMemoBox Where MemoID = 'm1'"))
            Assert.Null(ServerFixture.QueryValue("Select MemoID From TB_SendMemoBox Where MemoID = 'm1'"))
        End Using
    End Sub

    ' S12
    <Fact>
    Public Sub MemoAttachmentsUploadResumeCancelAndDownload()
        ' Indices 0 to 20000 give 20001 bytes, and the fixed seed makes the content the same on
        ' every run.
        Dim Content(20000) As Byte
        Call New Random(7).NextBytes(Content)
        Dim Size As String = Content.Length.ToString()

        ' A first upload is cut off after one chunk by a dropped connection; on a new connection it
        ' resumes from what is stored.
        Using Dropped As New MessengerClient
            Dropped.Login("alice", "a1")
            ' Mode 1 starts an upload with the memo ID, file name and full size; the server
            ' answers with a BI packet carrying the offset it already holds.
            Dropped.Send("BH", "1" & Chr(2) & "m5" & Chr(2) & "data.bin" & Chr(2) & Size, Crypt4)
            Assert.Equal({"1", "m5" & Chr(2) & "data.bin" & Chr(2) & "0"}, Dropped.Receive("BI", Crypt4))
            ' 8000 raw bytes, Base64 encoded; the answer's offset grows by the raw count, not the
            ' encoded length.
            Dropped.Send("BI", "m5" & Chr(2) & "data.bin" & Chr(2) & Convert.ToBase64String(Content, 0, 8000), Crypt4)
            Assert.Equal({"1", "m5" & Chr(2) & "data.bin" & Chr(2) & "8000"}, Dropped.Receive("BI", Crypt4))
        End Using

        Using Alice As New MessengerClient
            Alice.Login("alice", "a1")
            Alice.Send("BH", "1" & Chr(2) & "m5" & Chr(2) & "data.bin" & Chr(2) & Size, Crypt4)
            ' The new connection resumes at 8000, the bytes kept from the dropped one.
            Assert.Equal({"1", "m5" & Chr(2) & "data.bin" & Chr(2) & "8000"}, Alice.Receive("BI", Crypt4))
            Alice.Send("BI", "m5" & Chr(2) & "data.bin" & Chr(2) & Convert.ToBase64String(Content, 8000, Content.Length - 8000), Crypt4)
            ' This chunk brings the stored bytes to 20001, the full size, and the test expects no
            ' further BI answer.
            Assert.Null(Alice.Receive("BI", Crypt4, 500))

            Dim Downloaded As New List(Of Byte)
            ' Mode 1 opens the download; each BK request names the offset to read from, and field
            ' 2 of the answer is a Base64 chunk.
            Alice.Send("BJ", "1" & Chr(2) & "m5" & Chr(2) & "data.bin", Crypt4)
            Do
                Alice.Send("BK", "m5" & Chr(2) & "data.bin" & Chr(2) & Downloaded.Count, Crypt4)
                Dim Answer() As String = Alice.Receive("BK", Crypt4)
                Assert.Equal("1", Answer(0))
                Dim Chunk() As Byte = Convert.FromBase64String(Split(Answer(1), Chr(2))(2))
                ' An empty chunk would make the loop run forever, so it fails the test instead.
                Assert.NotEmpty(Chunk)
                Downloaded.AddRange(Chunk)
            Loop While Downloaded.Count < Content.Length
            Assert.Equal(Content, Downloaded.ToArray())
            ' The download closed itself at the end of the file.
            Alice.Send("BK", "m5" & Chr(2) & "data.bin" & Chr(2) & "0", Crypt4)
            ' Result 2 with the ID and name shows the download is no longer open.
            Assert.Equal({"2", "m5" & Chr(2) & "data.bin"}, Alice.Receive("BK", Crypt4))

            ' A cancelled upload leaves no file; a download of a missing file answers 3.
            Alice.Send("BH", "1" & Chr(2) & "m6" & Chr(2) & "gone.bin" & Chr(2) & "100", Crypt4)
            Alice.Receive("BI", Crypt4)
            ' Mode 2 cancels the upload of m6; the download that follows finds no file and answers
            ' 3 with only the memo ID.
            Alice.Send("BH", "2" & Chr(2) & "m6" & Chr(2) & "gone.bin", Crypt4)
            Alice.Send("BJ", "1" & Chr(2) & "m6" & Chr(2) & "gone.bin", Crypt4)
            Assert.Equal({"3", "m6"}, Alice.Receive("BK", Crypt4))
        End Using
    End Sub

    ' S13
    <Fact>
    Public Sub ChatLogsAreSavedListedReadAndDeleted()
        Using Alice As New MessengerClient, Bob As New MessengerClient
            Alice.Login("alice", "a1")
            Bob.Login("bob", "b1")

            ' Log fields are room, user, members split by Chr(3), title and text.
            Alice.Send("BA", Join({"room1", "alice", "alice" & Chr(3) & "bob", "Chat with Bob", "log text"}, Chr(2)), Crypt2)
            Alice.Send("BB", "", Crypt2)
            ' Like the memo list, the answer comes as result 0, then an entry, then result 4.
            Assert.Equal("0", Alice.Receive("BB", Crypt2)(0))
            Dim Entry() As String = Split(Alice.Receive("BB", Crypt2)(1), Chr(2))
            ' The stored log ID is the room name followed by "-" and a suffix; field 4 is the
            ' title.
            Assert.StartsWith("room1-", Entry(0))
            Assert.Equal("Chat with Bob", Entry(4))
            Assert.Equal("4", Alice.Receive("BB", Crypt2)(0))

            Alice.Send("AY", Entry(0), Crypt2)
            Assert.Equal({"1", Entry(0) & Chr(2) & "log text"}, Alice.Receive("AY", Crypt2))
            Alice.Send("BC", Entry(0), Crypt2)
            Assert.Equal("1", Alice.Receive("BC", Crypt2)(0))
            Assert.Null(ServerFixture.QueryValue("Select DialogID From TB_DialogBox"))

            ' A chat log goes into the box of the user who saves it, whatever its user field says.
            Bob.Send("BA", Join({"room2", "alice", "alice" & Chr(3) & "bob", "Chat with Alice", "log text"}, Chr(2)), Crypt2)
            Bob.Send("BB", "", Crypt2)
            Assert.Equal("0", Bob.Receive("BB", Crypt2)(0))
            ' Alice's log was deleted above, so the only row left is bob's, stored under his ID
            ' despite the user field.
            Assert.Equal("bob", ServerFixture.QueryValue("Select UserID From TB_DialogBox"))
        End Using
    End Sub

    ' S14
    <Fact>
    Public Sub AdministratorLogsInAndUsesTheDatabaseConsole()
        Using Admin As New MessengerClient
            ' Before the administrator login the console is closed.
            Admin.Send("MA", "", Crypt4)
            Assert.Null(Admin.Receive("MA", Crypt4, 500))
            Admin.Send("MX", "admin" & Chr(2) & "wrong", Crypt4)
            ' The admin login outcome is in the payload, 2 for refused and 1 for accepted, while
            ' the result digit is 1 both times.
            Assert.Equal({"1", "2"}, Admin.Receive("MX", Crypt4))
            Admin.Send("MX", "admin" & Chr(2) & "secret", Crypt4)
            Assert.Equal({"1", "1"}, Admin.Receive("MX", Crypt4))

            Admin.Send("MA", "", Crypt4)
            Assert.Equal("1", Admin.Receive("MA", Crypt4)(1))
            ' Database console answers are checked in the payload, not in the result digit.
            Admin.Send("ME", "Select LoginID From TB_Member Order by LoginID", Crypt4)
            Assert.Equal("1", Admin.Receive("ME", Crypt4)(1))
            Admin.Send("MH", "", Crypt4)
            Assert.Equal("1", Admin.Receive("MH", Crypt4)(1))
            Admin.Send("MG", "0", Crypt4)
            ' Ordering by LoginID makes "alice" the value expected back for "0".
            Assert.Equal("alice", Admin.Receive("MG", Crypt4)(1))
            Admin.Send("MC", "", Crypt4)
            Assert.Equal("1", Admin.Receive("MC", Crypt4)(1))
            Admin.Send("MD", "Update TB_Member Set UserTel = '123'", Crypt4)
            Assert.Equal("1", Admin.Receive("MD", Crypt4)(1))
            Admin.Send("MF", "Select Count(*) From TB_Member Where UserTel = '123'", Crypt4)
            ' All three seeded members match, so the update touched every row.
            Assert.Equal("3", Admin.Receive("MF", Crypt4)(1))
            Admin.Send("MB", "", Crypt4)
            Assert.Equal("1", Admin.Receive("MB", Crypt4)(1))
        End Using
    End Sub

    <Fact>
    Public Sub PacketsSharingOneReadAreAllHandledAndKeepAliveGetsNoAnswer()
        Using Alice As New MessengerClient
            Alice.Login("alice", "a1")

            ' Three packets go out in one write: NA with no payload, then AA and AP. The server
            ' must split them on ChrW(127) and handle each one.
            Alice.SendRaw("MCNA" & ChrW(127) & "MCAA" & Crypt2.EncryptData("") & ChrW(127) & "MCAP" & Crypt2.EncryptData("bob") & ChrW(127))
            Assert.Equal("1", Alice.Receive("AA", Crypt2)(0))
            Assert.StartsWith("bob" & Chr(2) & "Bob", Alice.Receive("AP", Crypt2)(1))
            ' NA gets no answer within the half second.
            Assert.Null(Alice.Receive("NA", Crypt2, 500))
        End Using
    End Sub

    <Fact>
    Public Sub UnknownPacketClosesTheConnection()
        Using Client As New MessengerClient
            ' The text does not start with "MC"; the half-second sleep gives the server time to
            ' close the socket.
            Client.SendRaw("XX" & ChrW(127))
            Threading.Thread.Sleep(500)
            Assert.False(Client.Connected)
        End Using
    End Sub

    <Fact>
    Public Sub CryptRoundTripsTextAndTurnsEmptyOrDamagedInputIntoEmptyText()
        Dim Encrypted As String = Crypt1.EncryptData("id" & Chr(2) & "비밀" & Chr(3))

        ' Neither delimiter may appear in ciphertext, since it travels inside packets and
        ' Chr(2)-separated fields.
        Assert.DoesNotContain(CStr(ChrW(127)), Encrypted)
        Assert.DoesNotContain(CStr(Chr(2)), Encrypted)
        Assert.Equal("id" & Chr(2) & "비밀" & Chr(3), Crypt1.DecryptData(Encrypted))
        ' Each Crypt object yields different ciphertext, and one object cannot read another's
        ' output.
        Assert.NotEqual(Encrypted, Crypt2.EncryptData("id" & Chr(2) & "비밀" & Chr(3)))
        Assert.Equal("", Crypt1.DecryptData(""))
        ' Input that is not ciphertext decrypts to empty text instead of throwing.
        Assert.Equal("", Crypt1.DecryptData("not encrypted"))
        Assert.Equal("", Crypt2.DecryptData(Encrypted))
    End Sub
End Class

' Sets up the server that the server tests share and supplies the helpers they use. The
' constructor writes the settings first, then initializes and starts the server inside the test
' process, so it reads the test port, storage folder and database; Dispose stops it.
' ResetDatabase, Execute and QueryValue open a new database connection on each call.
' MessengerClient speaks the packet protocol over TCP: it buffers bytes up to each ChrW(127)
' delimiter and holds finished packets until a Receive for their code claims them.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports Microsoft.Win32

''' <summary>
''' Points the server's settings at the test database and a test port, fills the database with a
''' few members and runs the server in this process, as the service does.
''' </summary>
Public Class ServerFixture
    Implements IDisposable

    ''' <summary>
    ''' WriteSettings puts the extended port one above this, at 38101, which S4 expects in the login
    ''' answer.
    ''' </summary>
    Public Const TestPort As Integer = 38100
    ''' <summary>
    ''' The MESSENGER_TEST_DB environment variable, when set, replaces the default connection
    ''' string.
    ''' </summary>
    Public Shared ReadOnly TestConnectionString As String = If(Environment.GetEnvironmentVariable("MESSENGER_TEST_DB"), "server=localhost;database=coremessenger_test;uid=messenger;pwd=messenger")
    ''' <summary>
    ''' Made unique per run by a GUID, so storage left by earlier runs is never reused.
    ''' </summary>
    Public Shared ReadOnly StorageFolder As String = Path.Combine(Path.GetTempPath(), "messenger-test-" & Guid.NewGuid().ToString("N"))
    Public Shared ReadOnly ServerExe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../src/Server/bin/Core Messenger Server.exe"))

    Public Sub New()
        ' Order matters: the settings are written before InitializeService and StartService so
        ' that the server reads the test values.
        WriteSettings(TestPort, StorageFolder)
        InitializeService()
        StartService()
    End Sub

    Public Shared Sub WriteSettings(ByVal Port As Integer, ByVal Storage As String)
        WriteRegKey(ServerKey, "ServicePort", Port)
        WriteRegKey(ServerKey, "ExtendPort", Port + 1)
        WriteRegKey(ServerKey, "FileStorage", Storage)
        WriteRegKey(ServerKey, "ConnectionString", TestConnectionString)
        WriteRegKey(ServerKey, "MessengerVersion", "2.1")
        WriteRegKey(ServerKey, "MessengerURL", "http://localhost/update")
        WriteRegKey(ServerKey, "ManagerID", "Admin")
        ' Stored encrypted. S14 logs in as "admin" with "secret" against ManagerID "Admin", so
        ' that test expects the ID to be matched without regard to case.
        WriteRegKey(ServerKey, "ManagerPassword", EncryptData("secret"))
        ' Flush writes the values out so that a separately started service process, as in S3,
        ' reads them.
        Registry.LocalMachine.OpenSubKey(ServerKey).Flush()
    End Sub

    ' Empties every table and adds alice, bob and the disabled carol, all logged out.
    Public Shared Sub ResetDatabase()
        ' Every table is emptied, not only the seeded ones, so memos, friends, groups and logs
        ' from one test never reach the next.
        For Each TableName As String In {"TB_Member", "TB_CompanyGroup", "TB_CompanyPosition", "TB_MemberLink", "TB_PrivateGroup", "TB_PrivateFriend", "TB_SendMemoBox", "TB_SendDetailMemoBox", "TB_GetMemoBox", "TB_DialogBox"}
            Execute("Delete From " & TableName)
        Next
        Execute("Insert Into TB_CompanyPosition (PositionID, PositionName, PositionOrder) Values (1, 'Staff', 1)")
        Execute("Insert Into TB_CompanyGroup (GroupID, GroupName, ParentGroupID, GroupOrder) Values (10, 'Sales', 0, 1)")
        ' carol has IsUse '0'; the login test expects result 3 for her.
        Execute("Insert Into TB_Member (LoginID, UserPassword, UserName, GroupID, PositionID, IsUse) Values ('alice', 'a1', 'Alice', 10, 1, '1'), ('bob', 'b1', 'Bob', 10, 1, '1'), ('carol', 'c1', 'Carol', 10, 1, '0')")
        ' One link of type '0' with an empty LoginID; S7 expects it listed ahead of alice's own
        ' link.
        Execute("Insert Into TB_MemberLink (LinkType, LoginID, Link, LinkUrl) Values ('0', '', 'Home', 'http://localhost/')")
    End Sub

    Public Shared Sub Execute(ByVal Query As String)
        Dim Database As New Class_Database
        Database.Connect()
        ' The query is the assertion message, so a failing statement names itself.
        Assert.True(Database.Execute(Query), Query)
        Database.Disconnect()
    End Sub

    Public Shared Function QueryValue(ByVal Query As String) As String
        Dim Database As New Class_Database
        Database.Connect()
        Database.ExecuteRead(Query)
        ' Returns the first column of the first row, or Nothing when there are no rows; tests use
        ' Nothing to show that a row is gone.
        QueryValue = If(Database.ReadNext(), Database.Read(0), Nothing)
        Database.Disconnect()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        StopService()
    End Sub
End Class

''' <summary>
''' xUnit creates one ServerFixture for all test classes marked Collection("Server") and runs their
''' tests one at a time, so they share one running server.
''' </summary>
<CollectionDefinition("Server")>
Public Class ServerCollection
    Implements ICollectionFixture(Of ServerFixture)
End Class

''' <summary>
''' A messenger client: sends "MC" + code + encrypted payload + ChrW(127) and reads the server's
''' "MS" + code + result digit + encrypted payload packets.
''' </summary>
Public Class MessengerClient
    Implements IDisposable

    Private ReadOnly Client As TcpClient
    ''' <summary>
    ''' Holds complete packets that no Receive has claimed yet; a packet with another code waits
    ''' here for a later call.
    ''' </summary>
    Private ReadOnly Received As New List(Of String)
    ''' <summary>
    ''' Holds the bytes of a packet whose ChrW(127) has not arrived, kept across reads so that a
    ''' packet split over two reads is rebuilt.
    ''' </summary>
    Private ReadOnly Pending As New List(Of Byte)

    Public Sub New(Optional ByVal Port As Integer = ServerFixture.TestPort)
        Client = New TcpClient("127.0.0.1", Port)
    End Sub

    Public Sub SendRaw(ByVal Text As String)
        Dim Buffer() As Byte = Encoding.UTF8.GetBytes(Text)
        Client.GetStream().Write(Buffer, 0, Buffer.Length)
    End Sub

    Public Sub Send(ByVal Code As String, ByVal Payload As String, ByVal Crypt As Class_Crypt)
        ' The encrypted payload must not contain ChrW(127), or the packet would be cut there; the
        ' Crypt test checks this.
        SendRaw("MC" & Code & Crypt.EncryptData(Payload) & ChrW(127))
    End Sub

    ' Waits for the next packet with this code; returns its result digit and decrypted payload.
    Public Function Receive(ByVal Code As String, ByVal Crypt As Class_Crypt, Optional ByVal TimeoutMs As Integer = 5000) As String()
        Dim Limit As Date = Now.AddMilliseconds(TimeoutMs)
        Do
            For Each Packet As String In Received
                If Packet.StartsWith("MS" & Code) Then
                    Received.Remove(Packet)
                    ' "MS" and the code fill positions 1 to 4, position 5 is the result digit and
                    ' the rest is payload: "MSAB1xyz" gives {"1", decrypted "xyz"}. Return comes
                    ' right after Remove, so the enumeration never continues over the changed
                    ' list.
                    Return {Mid(Packet, 5, 1), Crypt.DecryptData(Mid(Packet, 6))}
                End If
            Next
            ' Buffered packets are checked before the deadline, so one that was already read is
            ' returned even when late; Nothing means no packet with this code arrived in time.
            If Now > Limit Then Return Nothing
            ReadPackets(Limit)
        Loop
    End Function

    Private Sub ReadPackets(ByVal Limit As Date)
        ' The read waits only for the time left, and at least 1 ms, because a receive timeout of 0
        ' means waiting forever.
        Client.ReceiveTimeout = CInt(Math.Max(1, (Limit - Now).TotalMilliseconds))
        Dim Buffer(65535) As Byte
        Dim Size As Integer
        Try
            Size = Client.GetStream().Read(Buffer, 0, Buffer.Length)
        Catch ex As IOException
            Return
        End Try
        ' A read of 0 bytes means the server closed the connection; the short sleep keeps Receive
        ' from spinning until its deadline.
        If Size = 0 Then Threading.Thread.Sleep(50)
        For Index As Integer = 0 To Size - 1
            ' Byte 127 cannot occur inside a multibyte UTF-8 sequence, so splitting on it before
            ' decoding never cuts a character.
            If Buffer(Index) = 127 Then
                Received.Add(Encoding.UTF8.GetString(Pending.ToArray()))
                Pending.Clear()
            Else
                Pending.Add(Buffer(Index))
            End If
        Next
    End Sub

    Public Function Login(ByVal ID As String, ByVal Password As String) As String()
        ' The fields are ID, password, client address and port, joined by Chr(2) and encrypted
        ' with Crypt1. The tests expect the first answer field to be the result: 1 for success, 0
        ' for an unknown ID, 2 for a wrong password, 3 for a disabled account.
        Send("AB", ID & Chr(2) & Password & Chr(2) & "127.0.0.1" & Chr(2) & "40000", Crypt1)
        ' If no answer arrives, Receive returns Nothing and indexing it throws, which fails the
        ' test.
        Return Split(Receive("AB", Crypt1)(1), Chr(2))
    End Function

    Public ReadOnly Property Connected As Boolean
        Get
            ' A read poll is true both when data waits and when the peer has closed, so readable
            ' with nothing available means closed. The wait is 1000 microseconds.
            Return Not (Client.Client.Poll(1000, SelectMode.SelectRead) AndAlso Client.Client.Available = 0)
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Client.Close()
    End Sub
End Class

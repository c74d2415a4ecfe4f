' Runs the server. InitializeService must come first, since it builds the queues, events,
' dictionaries and the Class_Process instance that the rest uses. StartService then starts four
' background workers and an asynchronous accept loop whose callback re-arms itself and hands each
' socket to a new Class_User. Each worker empties its queue under a lock and dispatches each
' packet by the characters at positions 3 and 4 of its text. StopService clears ServiceRunning,
' which workers check at least every 500 ms, and closes the listener and all users.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' The server's core: Class_User queues each packet on one of four queues and sets its event; one
''' worker per queue takes the packets in order and calls the Class_Process handler for the code.
''' StartService loads the settings, makes the storage folder, logs everyone out and listens on
''' ServicePort; StopService ends the listener, the workers and the users' sockets.
''' </summary>
Public Module Module_Server
    ''' <summary>
    ''' One queued packet: the connection it arrived on and its text. Because it is a Structure, it
    ''' is copied into and out of the queue.
    ''' </summary>
    Public Structure ProcessInfoType
        Public ProcessClass As Class_User
        Public ProcessBuffer As String
    End Structure

    ''' <summary>
    ''' These are public so Class_User can enqueue. Queue(Of T) is not thread-safe, so each access
    ''' must hold SyncLock on the queue itself, the lock ProcessWork takes.
    ''' </summary>
    Public ProcessQueue1 As Queue(Of ProcessInfoType)
    Public ProcessQueue2 As Queue(Of ProcessInfoType)
    Public ProcessQueue3 As Queue(Of ProcessInfoType)
    Public ProcessQueue4 As Queue(Of ProcessInfoType)

    ''' <summary>
    ''' Several Sets before the worker wakes count as one, which is why the worker empties its whole
    ''' queue on each wake-up.
    ''' </summary>
    Public ProcessEvent1 As AutoResetEvent
    Public ProcessEvent2 As AutoResetEvent
    Public ProcessEvent3 As AutoResetEvent
    Public ProcessEvent4 As AutoResetEvent

    Public UserClassList As Dictionary(Of String, Class_User)
    ''' <summary>
    ''' Keyed by memo id, file name and mode, as Class_Memo builds the key. Class_Memo.Close locks
    ''' it before removing an entry.
    ''' </summary>
    Public MemoClassList As Dictionary(Of String, Class_Memo)

    ''' <summary>
    ''' Each is keyed by SHA-256 of its own phrase, so text encrypted by one cannot be read by
    ''' another, and that DecryptData gives "".
    ''' </summary>
    Public Crypt1 As New Class_Crypt("Core Messenger Login")
    Public Crypt2 As New Class_Crypt("Core Messenger Data")
    Public Crypt3 As New Class_Crypt("Core Messenger Dialog")
    Public Crypt4 As New Class_Crypt("Core Messenger File")

    Private ServerProcess As Class_Process
    Private ServerListener As TcpListener
    Private ProcessThreads As List(Of Thread)
    ''' <summary>
    ''' Read by the workers without a lock. After StopService clears it, a worker stops once its
    ''' current wait and handlers finish.
    ''' </summary>
    Private ServiceRunning As Boolean

    Public Function GetMessengerVersion() As String
        Return ServerInfo.MessengerVersion
    End Function

    Public Function GetMessengerURL() As String
        Return ServerInfo.MessengerURL
    End Function

    ''' <summary>
    ''' Calling this again replaces every queue and dictionary, dropping anything queued or
    ''' registered.
    ''' </summary>
    Public Sub InitializeService()
        ProcessQueue1 = New Queue(Of ProcessInfoType)
        ProcessQueue2 = New Queue(Of ProcessInfoType)
        ProcessQueue3 = New Queue(Of ProcessInfoType)
        ProcessQueue4 = New Queue(Of ProcessInfoType)
        ProcessEvent1 = New AutoResetEvent(False)
        ProcessEvent2 = New AutoResetEvent(False)
        ProcessEvent3 = New AutoResetEvent(False)
        ProcessEvent4 = New AutoResetEvent(False)
        UserClassList = New Dictionary(Of String, Class_User)
        MemoClassList = New Dictionary(Of String, Class_Memo)
        ServerProcess = New Class_Process
    End Sub

    Public Sub StartService()
        ' The registry settings load first, since the storage folder and ServicePort below come
        ' from ServerInfo.
        Initialize()
        ServerProcess.ProcessCreateFolder()
        ' Done before the listener opens, so no client can log in before the reset.
        ServerProcess.ProcessAllLogout()

        ServiceRunning = True
        ProcessThreads = New List(Of Thread)
        StartProcessThread(ProcessQueue1, ProcessEvent1)
        StartProcessThread(ProcessQueue2, ProcessEvent2)
        StartProcessThread(ProcessQueue3, ProcessEvent3)
        StartProcessThread(ProcessQueue4, ProcessEvent4)

        ServerListener = New TcpListener(IPAddress.Any, ServerInfo.ServicePort)
        ServerListener.Start()
        ServerListener.BeginAcceptSocket(AddressOf AcceptComplete, Nothing)
    End Sub

    Public Sub StopService()
        ServiceRunning = False
        ' Stopping the listener completes the pending accept. Its EndAcceptSocket then throws
        ' inside AcceptComplete, which swallows the error and does not re-arm.
        ServerListener.Stop()

        For Each ProcessThread As Thread In ProcessThreads
            ' Waits at most 5 s per worker. Workers are background threads, so one that is still
            ' busy does not keep the process alive.
            ProcessThread.Join(5000)
        Next

        SyncLock UserClassList
            For Each TempUser As Class_User In UserClassList.Values
                TempUser.Close()
            Next
        End SyncLock
    End Sub

    Private Sub AcceptComplete(ByVal ar As IAsyncResult)
        Try
            Dim AcceptSocket As Socket = ServerListener.EndAcceptSocket(ar)

            ' Re-armed before Class_User is built, so the next client can be accepted while this
            ' one is set up.
            ServerListener.BeginAcceptSocket(AddressOf AcceptComplete, Nothing)
            Dim TempUser As New Class_User(AcceptSocket)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub StartProcessThread(ByVal ProcessQueue As Queue(Of ProcessInfoType), ByVal ProcessEvent As AutoResetEvent)
        ' The lambda captures this queue and event, so each thread serves exactly one pair.
        Dim ProcessThread As New Thread(Sub() ProcessWork(ProcessQueue, ProcessEvent))

        ProcessThread.IsBackground = True
        ProcessThread.Start()
        ProcessThreads.Add(ProcessThread)
    End Sub

    ' Waits on the queue's event and hands every queued packet, in order, to its handler.
    Private Sub ProcessWork(ByVal ProcessQueue As Queue(Of ProcessInfoType), ByVal ProcessEvent As AutoResetEvent)
        Dim ProcessInfo As ProcessInfoType

        While ServiceRunning
            ' The 500 ms limit lets the loop re-check ServiceRunning even when no packet arrives.
            ProcessEvent.WaitOne(500)
            Do
                ' The lock is held only for the dequeue; the handler runs unlocked so Class_User
                ' can keep queueing. Exit Do inside SyncLock still releases the lock.
                SyncLock ProcessQueue
                    If ProcessQueue.Count = 0 Then Exit Do
                    ProcessInfo = ProcessQueue.Dequeue()
                End SyncLock
                ' A handler's exception drops only that packet. Without the catch it would escape
                ' the worker thread, and an unhandled exception on a thread ends the process.
                Try
                    ProcessPacket(ProcessInfo)
                Catch ex As Exception
                End Try
            Loop
        End While
    End Sub

    Private Sub ProcessPacket(ByVal ProcessInfo As ProcessInfoType)
        ' Mid counts from 1: for a buffer "xxAB…" it gives "AB" and calls ProcessLogin. A buffer
        ' under 3 characters gives "", and that or any unlisted code matches no case, so the
        ' packet is ignored.
        Select Case Mid(ProcessInfo.ProcessBuffer, 3, 2)
            Case "AB" : ServerProcess.ProcessLogin(ProcessInfo)
            Case "AC" : ServerProcess.ProcessLogout(ProcessInfo)
            Case "AA" : ServerProcess.ProcessRefreshCheck(ProcessInfo)
            Case "AD" : ServerProcess.ProcessChangeMyNickName(ProcessInfo)
            Case "AE" : ServerProcess.ProcessChangeMyState(ProcessInfo)
            Case "AG" : ServerProcess.ProcessRefreshUserListInfo(ProcessInfo)
            Case "AI" : ServerProcess.ProcessReceiveMemoDelete(ProcessInfo)
            Case "AJ" : ServerProcess.ProcessSendMemoDelete(ProcessInfo)
            Case "AK" : ServerProcess.ProcessMemoReceiveCheck(ProcessInfo)
            Case "AN" : ServerProcess.ProcessReceiveMemoData(ProcessInfo)
            Case "AO" : ServerProcess.ProcessSendMemoData(ProcessInfo)
            Case "AP" : ServerProcess.ProcessProfile(ProcessInfo)
            Case "AS" : ServerProcess.ProcessSendMemo(ProcessInfo)
            Case "AT" : ServerProcess.ProcessMemoRelay(ProcessInfo)
            Case "AW" : ServerProcess.ProcessReceiveMemoList(ProcessInfo)
            Case "AX" : ServerProcess.ProcessSendMemoList(ProcessInfo)
            Case "AY" : ServerProcess.ProcessDialogData(ProcessInfo)
            Case "BA" : ServerProcess.ProcessDialogSave(ProcessInfo)
            Case "BB" : ServerProcess.ProcessDialogList(ProcessInfo)
            Case "BC" : ServerProcess.ProcessDialogDelete(ProcessInfo)
            Case "BL" : ServerProcess.ProcessProfileImage(ProcessInfo)
            Case "BM" : ServerProcess.ProcessPasswordChange(ProcessInfo)
            Case "BN" : ServerProcess.ProcessLinkUpdate(ProcessInfo)
            Case "CA" : ServerProcess.ProcessCreatePrivateGroup(ProcessInfo)
            Case "CB" : ServerProcess.ProcessRenamePrivateGroup(ProcessInfo)
            Case "CC" : ServerProcess.ProcessDeletePrivateGroup(ProcessInfo)
            Case "DA" : ServerProcess.ProcessCreatePrivateUser(ProcessInfo)
            Case "DB" : ServerProcess.ProcessDeletePrivateUser(ProcessInfo)
            Case "DC" : ServerProcess.ProcessReplacePrivateUser(ProcessInfo)
            Case "AQ", "AV", "BD", "BG" : ServerProcess.ProcessSendMessage(ProcessInfo)
            Case "BE" : ServerProcess.ProcessMultiDialogExit(ProcessInfo)
            Case "BF" : ServerProcess.ProcessMessageInput(ProcessInfo)
            Case "RA", "RB", "SA", "SB" : ServerProcess.ProcessRequestFileWork(ProcessInfo)
            Case "BH" : ServerProcess.ProcessMemoFileInfo(ProcessInfo)
            Case "BI" : ServerProcess.ProcessMemoFileData(ProcessInfo)
            Case "BJ" : ServerProcess.ProcessMemoDownFileInfo(ProcessInfo)
            Case "BK" : ServerProcess.ProcessMemoDownFileData(ProcessInfo)
            Case "MX" : ServerProcess.ManagerLogIn(ProcessInfo)
            Case "MA" : ServerProcess.ManagerDatabaseConnect(ProcessInfo)
            Case "MB" : ServerProcess.ManagerDatabaseDisConnect(ProcessInfo)
            Case "MC" : ServerProcess.ManagerDatabaseClose(ProcessInfo)
            Case "MD" : ServerProcess.ManagerDatabaseExecute(ProcessInfo)
            Case "ME" : ServerProcess.ManagerDatabaseExecuteRead(ProcessInfo)
            Case "MF" : ServerProcess.ManagerDatabaseExecuteCount(ProcessInfo)
            Case "MG" : ServerProcess.ManagerDatabaseRead(ProcessInfo)
            Case "MH" : ServerProcess.ManagerDatabaseReadNext(ProcessInfo)
        End Select
    End Sub
End Module

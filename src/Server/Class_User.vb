' Wraps one accepted client socket. It receives bytes asynchronously, joins them into packets
' ended by character 127, and hands each packet to one of four shared queues in Module_Server
' according to its four-character command, with some commands allowed only when IsLogin or IsAdmin
' is set. Each receive callback starts the next receive, so reading goes on until the peer
' disconnects, an error occurs or a packet is rejected. Each of those ends in SocketClose, which
' drops the database link, clears both flags and queues an MCAC packet for this user on queue 1.
' Outgoing text goes through SendData with an MS prefix and the same 127 terminator.
Imports System.Net.Sockets
Imports System.Text

Public Class Class_User
    ''' <summary>
    ''' Holds every byte received since the last complete batch of packets; it is resized to exactly
    ''' TotalReceiveBufferSize on each receive.
    ''' </summary>
    Private TotalReceiveBuffer() As Byte
    Private TotalReceiveBufferSize As Integer
    ''' <summary>
    ''' Scratch buffer of 32768 bytes that each BeginReceive fills; ReceiveComplete copies its
    ''' contents out before the next receive reuses it.
    ''' </summary>
    Private InternalReceiveBuffer(32767) As Byte
    ' Room for the largest packet: a 16 MiB MEDIUMTEXT field, encrypted and Base64-encoded.
    Private Const MaxReceiveBufferSize As Integer = 33554432

    Private UserSocket As Socket

    Public UserID As String
    Public UserIP As String
    Public UserPort As Integer

    Public IsLogin As Boolean
    Public IsAdmin As Boolean

    Public Database As Class_Database


    Public Sub New(ByVal AcceptSocket As Socket)
        UserSocket = AcceptSocket

        ' Receiving starts inside the constructor, so ReceiveComplete can run on another thread
        ' before the caller has set UserID, UserIP or Database.
        UserSocket.BeginReceive(InternalReceiveBuffer, 0, InternalReceiveBuffer.Length, SocketFlags.None, AddressOf ReceiveComplete, Nothing)
    End Sub

    Private Sub ReceiveComplete(ByVal ar As IAsyncResult)
        Try
            Dim ReceiveBufferSize As Integer = UserSocket.EndReceive(ar)

            ' A zero-byte read means the peer closed the connection.
            If (ReceiveBufferSize = 0) Then
                Me.SocketClose()
                Exit Sub
            End If

            TotalReceiveBufferSize += ReceiveBufferSize
            ' The size is checked before the array grows, so a client that never sends a
            ' terminator is cut off once the total passes the limit.
            If (TotalReceiveBufferSize > MaxReceiveBufferSize) Then
                Me.SocketClose()
                Exit Sub
            End If
            ReDim Preserve TotalReceiveBuffer(TotalReceiveBufferSize - 1)

            Array.Copy(InternalReceiveBuffer, 0, TotalReceiveBuffer, TotalReceiveBufferSize - ReceiveBufferSize, ReceiveBufferSize)

            ' Only the last byte of this chunk is checked; if the chunk ends partway through a
            ' packet, the bytes stay buffered and the next receive appends to them.
            If (InternalReceiveBuffer(ReceiveBufferSize - 1) = 127) Then
                Dim ReceiveBuffer As String = Encoding.UTF8.GetString(TotalReceiveBuffer)

                Dim PackBuffer As String() = Split(ReceiveBuffer, ChrW(127))

                Dim ProcessInfo As Module_Server.ProcessInfoType

                ' Because the data ends with 127, Split always leaves an empty final element,
                ' which the loop skips. For example, "MCAAx" 127 "MCNA" 127 splits into three
                ' parts, and only parts 0 and 1 are dispatched.
                For IndexOfPack As Integer = 0 To PackBuffer.Length - 2
                    ProcessInfo.ProcessClass = Me
                    ProcessInfo.ProcessBuffer = PackBuffer(IndexOfPack)

                    ' A packet shorter than four characters gives a shortened code and falls to a
                    ' Case Else, which closes the connection.
                    Select Case (Mid(ProcessInfo.ProcessBuffer, 1, 2))
                        Case "MC"
                            Select Case (Mid(ProcessInfo.ProcessBuffer, 3, 2))
                                Case "AB", "AC"
                                    SyncLock Module_Server.ProcessQueue1
                                        Module_Server.ProcessQueue1.Enqueue(ProcessInfo)
                                    End SyncLock

                                    Module_Server.ProcessEvent1.Set()
                                Case "AA", "AD", "AE", "AG", "AI", "AJ", "AK", "AN", "AO", "AP", "AS", "AT", "AW", "AX", "AY", "BA", "BB", "BC", "CA", "CB", "CC", "DA", "DB", "DC", "BL", "BM", "BN"
                                    ' A gated command sent before login is dropped without closing
                                    ' the connection.
                                    If (IsLogin = True) Then
                                        SyncLock Module_Server.ProcessQueue2
                                            Module_Server.ProcessQueue2.Enqueue(ProcessInfo)
                                        End SyncLock

                                        Module_Server.ProcessEvent2.Set()
                                    End If
                                Case "NA"
                                    SyncLock Module_Server.ProcessQueue2
                                        Module_Server.ProcessQueue2.Enqueue(ProcessInfo)
                                    End SyncLock

                                    Module_Server.ProcessEvent2.Set()
                                Case "AQ", "AV", "BD", "BE", "BF", "BG", "RA", "RB", "SA", "SB"
                                    If (IsLogin = True) Then
                                        SyncLock Module_Server.ProcessQueue3
                                            Module_Server.ProcessQueue3.Enqueue(ProcessInfo)
                                        End SyncLock

                                        Module_Server.ProcessEvent3.Set()
                                    End If
                                Case "BH", "BI", "BJ", "BK"
                                    If (IsLogin = True) Then
                                        SyncLock Module_Server.ProcessQueue4
                                            Module_Server.ProcessQueue4.Enqueue(ProcessInfo)
                                        End SyncLock

                                        Module_Server.ProcessEvent4.Set()
                                    End If
                                Case "MA", "MB", "MC", "MD", "ME", "MF", "MG", "MH"
                                    If (IsAdmin = True) Then
                                        SyncLock Module_Server.ProcessQueue4
                                            Module_Server.ProcessQueue4.Enqueue(ProcessInfo)
                                        End SyncLock

                                        Module_Server.ProcessEvent4.Set()
                                    End If
                                Case "MX"
                                    SyncLock Module_Server.ProcessQueue4
                                        Module_Server.ProcessQueue4.Enqueue(ProcessInfo)
                                    End SyncLock

                                    Module_Server.ProcessEvent4.Set()
                                ' An unknown command closes the socket and returns at once, so
                                ' later packets in the same batch are never queued and no new
                                ' receive is started.
                                Case Else
                                    Me.SocketClose()
                                    Exit Sub
                            End Select
                        Case Else
                            Me.SocketClose()
                            Exit Sub
                    End Select
                Next

                ' Resetting the count makes the next ReDim Preserve shrink the array to the new
                ' chunk's size, which discards the packets already dispatched.
                TotalReceiveBufferSize = 0
            End If

            UserSocket.BeginReceive(InternalReceiveBuffer, 0, InternalReceiveBuffer.Length, SocketFlags.None, AddressOf ReceiveComplete, Nothing)
        Catch ex As Exception
            ' Any exception, for example from EndReceive on a socket that is already closed, also
            ' ends in SocketClose.
            Me.SocketClose()
        End Try
    End Sub

    Public Sub SendData(ByVal Data As String)
        Try
            ' Every outgoing message is framed the way incoming ones are read: a two-letter
            ' prefix, then the text, then the 127 terminator.
            Dim SendBuffer As Byte() = Encoding.UTF8.GetBytes("MS" & Data & ChrW(127))
            ' Send errors are swallowed, so a failed send is never reported to the caller.
            UserSocket.BeginSend(SendBuffer, 0, SendBuffer.Length, SocketFlags.None, AddressOf SendComplete, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SendComplete(ByVal ar As IAsyncResult)
        Try
            UserSocket.EndSend(ar)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closes the socket first, so that no further receive can complete, and then releases the
    ''' database and clears both permission flags.
    ''' </summary>
    Private Sub SocketClose()
        Me.Close()

        If (Database IsNot Nothing) Then
            Database.Disconnect()
            Database = Nothing
        End If

        IsLogin = False
        IsAdmin = False

        SyncLock Module_Server.ProcessQueue1
            Dim ProcessInfo As Module_Server.ProcessInfoType

            ProcessInfo.ProcessClass = Me
            ' The disconnect is reported as a synthetic MCAC packet on queue 1, the same queue
            ' that client MCAB and MCAC packets use, so that worker handles it in order with them.
            ProcessInfo.ProcessBuffer = "MCAC"

            Module_Server.ProcessQueue1.Enqueue(ProcessInfo)
        End SyncLock

        Module_Server.ProcessEvent1.Set()
    End Sub

    Public Sub Close()
        UserSocket.Close()
    End Sub
End Class
